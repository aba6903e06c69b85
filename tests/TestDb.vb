Imports System.Xml

''' <summary>
''' The test database: the settings that the programs read from qpack.xml, and a way to load rows.
''' </summary>
Public Module TestDb
    Private ReadOnly Settings As XmlDocument = LoadSettings()

    Private Function LoadSettings() As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(IO.Path.Combine(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName, "qpack.xml"))
        Return doc
    End Function

    Public Function Param(ByVal name As String) As String
        Return Settings.SelectSingleNode("/root/DB/Param[@Name='" & name & "']/@Value").Value
    End Function

    ''' <summary>An open connection made the way the programs make theirs.</summary>
    Public Function Open() As ADODB.Connection
        Dim oErr As New InfraStructure.cErr
        Dim conn As ADODB.Connection = New InfraStructure.cConnection().GetConn(Param("DB"), Param("User"), Param("Pass"), Param("Server"), "SQLSERVER", "", "ADO", oErr)
        conn.Open()
        Return conn
    End Function

    ''' <summary>Runs statements of test data.</summary>
    Public Sub Exec(ByVal ParamArray statements() As String)
        Dim conn As ADODB.Connection = Open()
        Dim cmd As New ADODB.Command With {.ActiveConnection = conn}
        For Each sql As String In statements
            cmd.CommandText = sql
            cmd.Execute()
        Next
        conn.Close()
    End Sub

    ''' <summary>The first column of the first row of a query.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Dim conn As ADODB.Connection = Open()
        Dim rs As New ADODB.Recordset
        rs.Open(sql, conn)
        Scalar = If(rs.EOF, Nothing, rs.Fields(0).Value)
        conn.Close()
    End Function
    ''' <summary>
    ''' Empties the tables and loads what every test stands on: project 1 with version 1 (1.0),
    ''' users 5 (alice), 6 (bob) and 7 (carol), the object types and their status values.
    ''' </summary>
    Public Sub BaseData(ByVal ParamArray more() As String)
        Exec({"do $$ declare t text; begin for t in select tablename from pg_tables where schemaname = 'public' loop execute 'truncate ' || t; end loop; end $$",
              "insert into project_version (version_id, project_id, ver_major, ver_minor) values (1, 1, 1, 0)",
              "insert into users (id, user_name) values (5, 'alice'), (6, 'bob'), (7, 'carol')",
              "insert into obj_type (obj_type, ref_status, ref_category) values ('PROJECT', '', ''), ('PRD', '', ''), ('MR', '', ''), ('DEFECT', '', ''), ('REQ', 'REF_REQ_STATUS', 'REF_REQ_CAT')",
              "insert into obj_type_tabs (obj_type, tab_name, tab_order) values ('PRD', 'General', 1), ('MR', 'General', 1), ('REQ', 'General', 1)",
              "insert into sys_ref_values (table_code, code, description) values ('REF_REQ_STATUS', 'NEW', 'New'), ('REF_REQ_STATUS', 'DONE', 'Done'), ('REF_REQ_CAT', 'FUNC', 'Functional')"}.Concat(more).ToArray())
    End Sub
End Module
