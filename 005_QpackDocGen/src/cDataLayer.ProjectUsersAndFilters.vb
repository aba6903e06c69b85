' Three ADODB lookups: the group a user holds in the project that owns a version, a quoted
' comma-separated list of object types for an entity, and a filter row joined to its project's
' object row. Each method builds its SQL by concatenating numeric arguments and opens a
' client-side read-only recordset on the caller's connection. All three end in the same handler,
' which fills and pushes the passed cErr with class, method and a note. Failures are reported
' through oErr rather than raised, so the return value alone does not show an error.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports System.Data.SqlClient

Partial Friend Class cDataLayer

    '-----------------------------------------------------------------------------------------------------------
    '   Function    : Get_PROJECT_USERS
    '   Description : get Group_id for relevant Version_ID
    '-----------------------------------------------------------------------------------------------------------
    Function Get_PROJECT_USERS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lUserID As Integer, ByVal lVersionID As Integer) As Integer
        On Error GoTo ErrHand
        Dim RsTemp As ADODB.Recordset
        Dim sSQL As String

        RsTemp = New ADODB.Recordset
        ' A client-side cursor makes RecordCount return the real row count, which the check below
        ' relies on.
        RsTemp.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' check if all users in group -> return all users '
        sSQL = "select group_id from PROJECT_USERS " & _
                " where project_id=(select distinct project_id from project_version where version_id=" & lVersionID & ") and user_id=" & lUserID

        RsTemp.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        ' With no matching row the function returns 0, the Integer default.
        If RsTemp.RecordCount > 0 Then
            ' Only the first row's group_id is used.
            Get_PROJECT_USERS = RsTemp.Fields("group_id").Value
        End If

        RsTemp.ActiveConnection = Nothing


' Normal completion also falls through into this handler, so it always runs. It pushes an entry
' only when this call raised an error.
ErrHand:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1 records a fixed text in place of the stack trace. Every other number
            ' records the stack trace and the name of the failing member.
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString & ". " &
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_PROJECT_USERS"
            ' The full query is kept in the note so the logged entry shows exactly what was sent.
            oErr.UserDesc = Trace & ", note:Fail to Get from PROJECT_USERS. SQL query is:" & vbCrLf & sSQL
            oErr.Time = Now
            oErr.Push()
        End If
        RsTemp = Nothing
    End Function

    Public Function GetEntity(ByRef oErr As InfraStructure.cErr, oConn As ADODB.Connection, wEntity As Long) As String
        On Error GoTo ErrHand
        Dim rs As ADODB.Recordset
        Dim cObjTypes As String = ""
        rs = New ADODB.Recordset
        GetEntity = ""
        ' An entity below 1 returns the empty string without querying. Exit Function also skips
        ' the handler.
        If wEntity < 1 Then Exit Function ' return empty string if no valid Entity
        Dim sSQL As String = "SELECT * FROM Obj_type_constraint WHERE entity_id=" & wEntity
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        While Not rs.EOF
            ' should already have one or more values   
            If cObjTypes <> "" Then cObjTypes += ","
            ' Both parent and child types are added, quoted, for every row, so values may repeat.
            ' For example, rows (A,B) and (B,C) give 'A','B','B','C'.
            cObjTypes = cObjTypes & "'" & rs.Fields("ObjType_parent").Value & "','" & rs.Fields("ObjType_child").Value & "'" ' insert in both values in case of possible dupplicate
            rs.MoveNext()
        End While
        ' For entity 7, 'MR' is appended even when no rows were found, in which case the result is
        ' just 'MR'.
        If wEntity = 7 Then
            If cObjTypes <> "" Then cObjTypes += ","
            cObjTypes += "'MR'" ' Add MR type in case of MR
        End If
        ' If an error occurs before this line, the result stays the empty string set at the start.
        GetEntity = cObjTypes ' "IN extract from obj_constraint table based on current Entity
ErrHand:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString & ". " &
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetEntity"
            oErr.UserDesc = Trace & ", note:GetEntity"
            oErr.Time = Now
            oErr.Push()
        End If
        rs = Nothing
    End Function


    '-----------------------------------------------------------------------------------------------------------
    '   Function    : Get_FILTERS
    '   Description : Get a specific filter by it's ID
    '-----------------------------------------------------------------------------------------------------------
    Function Get_FILTERS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lFilterID As Integer) As ADODB.Recordset
        On Error GoTo ErrHand
        Dim RsTemp As ADODB.Recordset
        Dim sSQL As String

        RsTemp = New ADODB.Recordset
        RsTemp.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' The inner join means no row comes back when the filter does not exist or its Project_id
        ' has no OBJECTS row.
        sSQL = "select F.*,O.Is_Solution from FILTERS F,OBJECTS O " & _
                " Where F.ID=" & lFilterID & " And F.Project_id=O.ID"

        RsTemp.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

        ' The caller receives this recordset. It is disconnected on the next line, so the caller
        ' reads it offline. On an earlier error the function returns Nothing.
        Get_FILTERS = RsTemp

        RsTemp.ActiveConnection = Nothing

ErrHand:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString & ". " &
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_FILTERS"
            oErr.UserDesc = Trace & ", note:Fail to Get from FILTERS. SQL query is:" & vbCrLf & sSQL
            oErr.Time = Now
            oErr.Push()
        End If
        ' Clearing the local reference does not affect the recordset already handed to the caller.
        RsTemp = Nothing
    End Function

End Class
