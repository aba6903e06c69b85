' Stand-in for Microsoft's ADO COM library (ADODB): the Connection, Recordset, Command, Fields and
' enums that the project calls, handed on to Npgsql over the local PostgreSQL. Each recordset keeps
' its rows in a DataTable; a DataView serves Filter, Sort and Find. SQL Server syntax that PostgreSQL
' can't parse is rewritten here (see SqlServerDialect); the functions it lacks are in sqlserver.sql.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace ADODB

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum FilterGroupEnum
        adFilterNone = 0
    End Enum

    Public Enum AffectEnum
        adAffectCurrent = 1
    End Enum

    Public Enum ConnectOptionEnum
        adConnectUnspecified = -1
    End Enum

    Public Class Connection
        Private mConn As NpgsqlConnection
        Private mTrans As NpgsqlTransaction

        Public Property ConnectionString As String = ""
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If mConn IsNot Nothing AndAlso mConn.State = ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        ' Reads the OLE DB keys that cConnection builds (Data Source, Initial Catalog, User ID,
        ' password) and opens that database on PostgreSQL.
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            ' Real ADO raises an error when Open is called on a connection that is already open.
            ' Here the old NpgsqlConnection is simply replaced, and Options is ignored.
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim ole As New System.Data.Common.DbConnectionStringBuilder()
            ole.ConnectionString = Me.ConnectionString
            Dim pg As New NpgsqlConnectionStringBuilder()
            If ole.ContainsKey("Data Source") Then pg.Host = CStr(ole("Data Source"))
            If ole.ContainsKey("Initial Catalog") Then pg.Database = CStr(ole("Initial Catalog"))
            pg.Username = If(UserID <> "", UserID, If(ole.ContainsKey("User ID"), CStr(ole("User ID")), Nothing))
            pg.Password = If(Password <> "", Password, If(ole.ContainsKey("password"), CStr(ole("password")), Nothing))
            pg.Enlist = False
            mConn = New NpgsqlConnection(pg.ConnectionString)
            mConn.Open()
        End Sub

        Public Sub Close()
            ' Real ADO raises an error if Close is called while a transaction is pending. This
            ' stub drops the transaction and closes anyway.
            If State = ObjectStateEnum.adStateClosed Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            mTrans = Nothing
            mConn.Close()
        End Sub

        Public Function BeginTrans() As Integer
            mTrans = mConn.BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            mTrans.Commit()
            mTrans = Nothing
        End Sub

        Public Sub RollbackTrans()
            mTrans.Rollback()
            mTrans = Nothing
        End Sub

        ' Runs one statement. Inside a transaction a savepoint guards it, so that a failed
        ' statement leaves the transaction usable, as SQL Server does.
        Friend Function Run(ByVal sql As String, Optional ByVal Parameters As Object() = Nothing) As DataTable
            If State = ObjectStateEnum.adStateClosed Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Using cmd As New NpgsqlCommand(SqlServerDialect.Rewrite(sql), mConn, mTrans)
                If Parameters IsNot Nothing Then
                    For i As Integer = 0 To Parameters.Length - 1
                        cmd.Parameters.AddWithValue("p" & i, Parameters(i))
                    Next
                End If
                If mTrans IsNot Nothing Then mTrans.Save("stmt")
                Try
                    Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                        Dim table As DataTable = Nothing
                        If reader.FieldCount > 0 Then
                            table = New DataTable()
                            For i As Integer = 0 To reader.FieldCount - 1
                                Dim name As String = reader.GetName(i)
                                Dim n As Integer = 1
                                While table.Columns.Contains(name)
                                    n += 1
                                    name = reader.GetName(i) & "_" & n
                                End While
                                ' A void result, as a function of no value returns, is typed DBNull.
                                Dim type As Type = reader.GetFieldType(i)
                                table.Columns.Add(name, If(type Is GetType(DBNull), GetType(Object), type))
                            Next
                            Dim values(reader.FieldCount - 1) As Object
                            While reader.Read()
                                reader.GetValues(values)
                                table.Rows.Add(values)
                            End While
                            table.AcceptChanges()
                        End If
                        Return table
                    End Using
                Catch
                    If mTrans IsNot Nothing Then mTrans.Rollback("stmt")
                    Throw
                End Try
            End Using
        End Function
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String

        ' Parameters holds the values of the "?" placeholders in CommandText, in order.
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Parameters As Object = Nothing) As Recordset
            Dim rs As New Recordset()
            ' RecordsAffected is never set, unlike in ADO, which returns the number of affected
            ' rows in it.
            rs.Open(CommandText, ActiveConnection, Parameters:=Parameters)
            Return rs
        End Function
    End Class

    Public Class Recordset
        Private mView As DataView
        Private mPos As Integer
        ' After Delete the cursor stays on the deleted row's place, so the next MoveNext stays too.
        Private mDeleted As Boolean
        Private mFields As Fields

        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property ActiveConnection As Connection

        ' Statements that return no rows leave the recordset closed, as in ADO.
        Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1, Optional ByVal Parameters As Object() = Nothing)
            ' ADO also accepts a connection string here and opens a connection from it. This stub
            ' accepts only a Connection object, so any other value fails the cast.
            If ActiveConnection IsNot Nothing Then Me.ActiveConnection = CType(ActiveConnection, Connection)
            ' CursorType, LockType, Options and CursorLocation are ignored, because every
            ' recordset is a static in-memory copy. RecordCount is therefore always the row count,
            ' where ADO gives -1 for a forward-only server cursor. Reopening an open recordset
            ' replaces its rows, where ADO raises an error. Parameters is an extra argument that
            ' ADO's Open does not have.
            Dim table As DataTable = Me.ActiveConnection.Run(CStr(Source), Parameters)
            If table Is Nothing Then
                mView = Nothing
                Return
            End If
            mView = New DataView(table)
            mFields = New Fields(Me)
            mPos = 0
        End Sub

        Public Sub Close()
            View()
            mView = Nothing
        End Sub

        Private Function View() As DataView
            If mView Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return mView
        End Function

        Friend ReadOnly Property Table As DataTable
            Get
                Return View().Table
            End Get
        End Property

        Friend Function CurrentRow() As DataRowView
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return mView(mPos)
        End Function

        Public ReadOnly Property Fields As Fields
            Get
                View()
                Return mFields
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return View().Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return mPos >= View().Count
            End Get
        End Property

        Public Sub MoveFirst()
            View()
            mPos = 0
            mDeleted = False
        End Sub

        Public Sub MoveLast()
            mPos = View().Count - 1
            mDeleted = False
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            If Not mDeleted Then mPos += 1
            mDeleted = False
        End Sub

        ' A criteria string in ADO's filter syntax, or 0 (adFilterNone) to show every row.
        Public Property Filter As Object
            Get
                Return If(View().RowFilter = "", CObj(FilterGroupEnum.adFilterNone), View().RowFilter)
            End Get
            Set(ByVal value As Object)
                ' ADO also takes bookmark arrays and the other FilterGroupEnum constants. Here any
                ' value that is not a string clears the filter, and a string is parsed by
                ' DataView.RowFilter's rules instead of ADO's.
                If TypeOf value Is String Then
                    View().RowFilter = CStr(value)
                Else
                    View().RowFilter = ""
                End If
                MoveFirst()
            End Set
        End Property

        Public Property Sort As String
            Get
                Return View().Sort
            End Get
            Set(ByVal value As String)
                ' ADO allows Sort only with a client-side cursor, but this stub sorts any
                ' recordset.
                View().Sort = value
                MoveFirst()
            End Set
        End Property

        ' Moves forward from the current row to the first one that meets the criteria, or to EOF.
        Public Sub Find(ByVal Criteria As String)
            ' ADO's Find also takes SkipRows, direction and start arguments and allows only a
            ' single-column comparison. This one always searches forward from the current row and
            ' accepts any DataTable.Select expression.
            Dim matches As New HashSet(Of DataRow)(View().Table.Select(Criteria))
            While Not EOF AndAlso Not matches.Contains(mView(mPos).Row)
                mPos += 1
            End While
        End Sub

        Public Sub Delete(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            ' Real ADO removes the row from the data source when the recordset is updatable in
            ' immediate mode, and raises an error on a read-only one. Here only the in-memory
            ' DataRow is marked deleted, and the database is untouched.
            CurrentRow().Delete()
            mDeleted = True
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields
        Private ReadOnly mRs As Recordset

        Friend Sub New(ByVal rs As Recordset)
            mRs = rs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mRs.Table.Columns.Count
            End Get
        End Property

        ' By name, without regard to case, or by position.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim col As DataColumn
                If TypeOf Index Is String Then
                    col = mRs.Table.Columns(CStr(Index))
                Else
                    col = mRs.Table.Columns(CInt(Index))
                End If
                If col Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & CStr(Index))
                Return New Field(mRs, col)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly mRs As Recordset
        Private ReadOnly mCol As DataColumn

        Friend Sub New(ByVal rs As Recordset, ByVal col As DataColumn)
            mRs = rs
            mCol = col
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mCol.ColumnName
            End Get
        End Property

        ' Writes stay in the recordset's own rows.
        Public Property Value As Object
            Get
                Return mRs.CurrentRow()(mCol.Ordinal)
            End Get
            Set(ByVal v As Object)
                mRs.CurrentRow()(mCol.Ordinal) = If(v, DBNull.Value)
            End Set
        End Property
    End Class

    ' The parts of SQL Server's syntax that PostgreSQL can't parse, rewritten outside quoted text.
    Friend Module SqlServerDialect
        Private ReadOnly SelectWord As New Regex("\bselect\b(\s+distinct\b)?", RegexOptions.IgnoreCase)
        Private ReadOnly AliasItem As New Regex("^(\s*)([A-Za-z_]\w*)\s*=(?![=<>])\s*(.+?)\s*$", RegexOptions.Singleline)
        Private ReadOnly ConvertDate As New Regex("convert\s*\(\s*smalldatetime\s*,\s*'([^']*)'\s*,\s*103\s*\)", RegexOptions.IgnoreCase)
        Private ReadOnly ExecProc As New Regex("^\s*exec\s+(\w+)\s*(.*?)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private ReadOnly Bracketed As New Regex("\[(\w+)\]")
        Private ReadOnly Placeholder As New Regex("\?")
        Private ReadOnly FromWord As New Regex("\G\bfrom\b", RegexOptions.IgnoreCase)

        Public Function Rewrite(ByVal sql As String) As String
            sql = ConvertDate.Replace(sql, AddressOf DateLiteral)
            Dim m As Match = ExecProc.Match(sql)
            If m.Success Then sql = "select " & m.Groups(1).Value & "(" & m.Groups(2).Value & ")"
            sql = OutsideQuotes(sql, Function(s) Bracketed.Replace(s, "$1"))
            Dim n As Integer = 0
            sql = OutsideQuotes(sql, Function(s) Placeholder.Replace(s, Function(q)
                                                                            n += 1
                                                                            Return "@p" & (n - 1)
                                                                        End Function))
            Dim starts As New List(Of Integer)
            For Each w As Match In SelectWord.Matches(sql)
                If Not InQuote(sql, w.Index) Then starts.Add(w.Index + w.Length)
            Next
            For k As Integer = starts.Count - 1 To 0 Step -1
                sql = RewriteSelectList(sql, starts(k))
            Next
            Return sql
        End Function

        Private Function DateLiteral(ByVal m As Match) As String
            Dim text As String = m.Groups(1).Value.Trim()
            Dim fmt As String = "DD/MM/YYYY"
            If text.Contains(" ") Then fmt &= If(text.Split(":"c).Length > 2, " HH24:MI:SS", " HH24:MI")
            Return "to_timestamp('" & text & "','" & fmt & "')::timestamp"
        End Function

        Private Function InQuote(ByVal sql As String, ByVal pos As Integer) As Boolean
            Return sql.Substring(0, pos).Count(Function(c) c = "'"c) Mod 2 = 1
        End Function

        Private Function OutsideQuotes(ByVal sql As String, ByVal f As Func(Of String, String)) As String
            Dim parts() As String = sql.Split("'"c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = f(parts(i))
            Next
            Return String.Join("'", parts)
        End Function

        ' Splits the select list that starts at pos on its top-level commas, up to FROM or the
        ' closing bracket, and turns each "alias = expr" into "expr as alias".
        Private Function RewriteSelectList(ByVal sql As String, ByVal pos As Integer) As String
            Dim depth As Integer = 0, quoted As Boolean = False, itemStart As Integer = pos, i As Integer = pos
            Dim items As New List(Of String)
            While i < sql.Length
                Dim c As Char = sql(i)
                If c = "'"c Then
                    quoted = Not quoted
                ElseIf Not quoted Then
                    If c = "("c Then
                        depth += 1
                    ElseIf c = ")"c Then
                        depth -= 1
                        If depth < 0 Then Exit While
                    ElseIf depth = 0 AndAlso c = ","c Then
                        items.Add(sql.Substring(itemStart, i - itemStart))
                        itemStart = i + 1
                    ElseIf depth = 0 AndAlso FromWord.IsMatch(sql, i) Then
                        Exit While
                    End If
                End If
                i += 1
            End While
            items.Add(sql.Substring(itemStart, i - itemStart))
            For k As Integer = 0 To items.Count - 1
                Dim m As Match = AliasItem.Match(items(k))
                If m.Success Then items(k) = m.Groups(1).Value & m.Groups(3).Value & " as " & m.Groups(2).Value & " "
            Next
            Return sql.Substring(0, pos) & String.Join(",", items) & sql.Substring(i)
        End Function
    End Module

End Namespace
