#Region "Imports"

#End Region

Partial Friend Class cDataLayer
#Region "Constants"

#End Region
#Region "Class Objects"
#End Region


    ''' <summary>
    ''' Returns the active internal users who belong to groups of type groupType that are attached
    ''' to the project. The UNION adds every internal user with status SYSTEM_ACTIVE whatever the
    ''' project; for those rows User_Fname stands in for the group name and group id. UNION removes
    ''' duplicate rows, and the whole result is sorted by user_name. The quotes in groupType are
    ''' doubled; Project_id is an Integer and goes in as a number.
    ''' </summary>
    Public Function Get_Users_By_ProjectID_GroupType(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal Project_id As Integer, ByVal groupType As String) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset
        Dim sSql As String
        oRS = New ADODB.Recordset   'data set

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        sSql = "select distinct u.ID,user_status,User_name,User_Lname,User_Fname,Group_name, p.group_id,Display_name " & _
                " from users u,groups g,project_users p , project_groups pg" & _
                " where (g.id=p.group_id " & _
                "       and p.user_id=u.id " & _
                "       and g.Group_type='" & Replace(groupType, "'", "''") & "'" & _
                "       and pg.project_id=" & Project_id & _
                "       and pg.Group_id=g.ID " & _
                "       and u.user_status='ACTIVE'" & _
                "       and u.user_type='INT') Union " & _
                " select distinct ID,user_status,User_name,User_Lname,User_Fname,User_Fname as group_name, User_Fname as group_id,Display_name " & _
                " from users where user_status='SYSTEM_ACTIVE' " & _
                "          and user_type='INT'" & _
                " order by user_name "

        ' The client cursor set above allows RecordCount and the later disconnect from oConn.
        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_Users_By_ProjectID_GroupType = oRS

        oRS.ActiveConnection = Nothing
' On success this is reached with Err.Number 0. On failure the error is pushed with the SQL, and
' the function returns Nothing because its value is never assigned.
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Users_By_ProjectID_GroupType"
            oErr.UserDesc = Trace & ", note:Fail to Get from users. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function

    ''' <summary>
    ''' Returns the code whose description is sDescription, or an empty string when no row matches
    ''' or on error. With sRef_Table set, only that reference table is searched. Otherwise
    ''' Sys_ref_values is joined to Obj_type through the object type's category table, or through
    ''' its status table when bStatusCode is set. The category table wins when both flags are set.
    ''' With neither flag, Obj_type is joined with no condition, so any table's row with that
    ''' description can match.
    ''' </summary>
    Public Function Get_Ref_Code(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sDescription As String, Optional ByVal bStatusCode As Boolean = False, Optional ByVal bCategoryCode As Boolean = False, Optional ByVal sObjType As String = "", Optional ByVal sRef_Table As String = "") As String
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset
        Dim sSql As String
        Dim sAnd As String
        oRS = New ADODB.Recordset
        sSql = ""
        sAnd = ""
        Get_Ref_Code = ""
        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        If sRef_Table = "" Then
            If bCategoryCode = True Then
                sAnd = " And T.Obj_type='" & Replace(sObjType, "'", "''") & "' And T.Ref_category=V.Table_code"
            ElseIf bStatusCode = True Then
                sAnd = " And T.Obj_type='" & Replace(sObjType, "'", "''") & "' And T.Ref_status=V.Table_code"
            End If
            sSql = " select V.code " & _
                   " From  Sys_ref_values V,Obj_type T " & _
                   " Where V.Description='" & Replace(sDescription, "'", "''") & "'" & sAnd
        Else
            sSql = " select code " & _
                   " From  Sys_ref_values " & _
                   " Where Description='" & Replace(sDescription, "'", "''") & "' And Table_code='" & Replace(sRef_Table, "'", "''") & "'"
        End If
        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        ' With a client cursor, RecordCount is the real row count. When there are several matches,
        ' the code comes from the first row returned.
        If oRS.RecordCount > 0 Then
            Get_Ref_Code = oRS.Fields("code").Value
        End If

        oRS.ActiveConnection = Nothing

Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Ref_Code"
            oErr.UserDesc = Trace & ", note:Failed to get obj tye data. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function


    ''' <summary>
    ''' projID is inserted into the query as is, so it may be one ID or a comma list such as "3,8".
    ''' Lock_ind and Active_Ind become 'Yes' or 'No', and any other value gives NULL. The version
    ''' strings read "major.minor", so 2 and 5 give "2.5". The left join leaves Base_version_str
    ''' NULL for versions without a base. Rows are sorted by project, then version.
    ''' </summary>
    Public Function Get_Project_Versions(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal projID As String) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String
        Dim Active_Ind_Str As String
        Dim Lock_ind_str As String
        oRS = New ADODB.Recordset   'data set

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Lock_ind_str = "Lock_ind_str = case p.Lock_ind " & _
                    " when 0 then 'No' " & _
                    " when 1 then 'Yes' end "

        Active_Ind_Str = "Active_Ind = case p.Active_Ind " & _
                         " when 0 then 'No' " & _
                         " when 1 then 'Yes' end "

        sSql = " select p.*," & Lock_ind_str & "," & Active_Ind_Str & _
               ", (cast (p.ver_major as varchar) + '.' + cast(p.ver_minor as varchar)) as Obj_version_str , " & _
               " (cast (p1.ver_major as varchar) + '.' + cast(p1.ver_minor as varchar)) as Base_version_str " & _
               " from project_version p " & _
               " left outer join project_version p1 " & _
               " ON p.Base_version=p1.Version_id " & _
               " where p.project_id in (" & projID & ") order by p.project_id,p.version_id "

        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_Project_Versions = oRS

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Project_Versions"
            oErr.UserDesc = Trace & ", note:Fail to Get from OBJECTS. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function

    ''' <summary>
    ''' Returns the project rows of a solution version. These are the versions listed in Solutions
    ''' for solutionID and lSolutionVersion, plus the version whose own Version_id is
    ''' lSolutionVersion. Sorting Is_solution descending puts solution rows first, then projects by
    ''' name. full_name reads like "Name (1.3)", and Version_status is 'Active' only when Active_ind
    ''' is 1.
    ''' </summary>
    Public Function Get_Solutions_Projects(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal solutionID As Integer, ByVal lSolutionVersion As Integer) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String
        oRS = New ADODB.Recordset   'data set
        Dim action As String = ""
        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        sSql = " select O.*,project_version=V.Version_id , V.Lock_ind ,V.Version_id ,'' as action_type" & _
                " ,o.id as original_id , (cast (ver_major as varchar) + '.' + cast(ver_minor as varchar)) as Obj_version_str, o.obj_version as original_version" & _
                " , (O.obj_name + ' (' + cast (ver_major as varchar) + '.' + cast(ver_minor as varchar) + ')')" & _
                " as full_name  ,Version_status=Case V.Active_ind when 1 then 'Active' else 'Inactive' end" & _
                " from Objects O , Project_Version V" & _
                " where  O.ID=V.project_id" & _
                " and (V.Version_id in (select project_version from Solutions where Solution_id=" & solutionID & " and Solution_version=" & lSolutionVersion & ") Or V.Version_id=" & lSolutionVersion & ")" & _
                " order by O.Is_solution desc,O.Obj_name Asc"


        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_Solutions_Projects = oRS

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Solutions_Projects"
            oErr.UserDesc = Trace & ", note:Fail to Get objects. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function
    Public Function Get_Defects_VerField_By_View_Version(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal verView As Integer, ByVal FieldName As String) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String
        Dim Version_Case_Str As String
        oRS = New ADODB.Recordset   'data set

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Version_Case_Str = " Version = case " & FieldName & _
    " when '' then '0.0.0.0' " & _
    " else isnull(" & FieldName & ",'0.0.0.0') end "
        sSql = "SELECT distinct " & Version_Case_Str & " FROM DEFECTS D," & _
                " DEFECTS_VER_VIEW DV , OBJECTS_VER_VIEW OV " & _
                " WHERE OV.View_version =" & verView & _
                " And OV.Action_type<>'DEL' And OV.ID=DV.Obj_id " & _
                " And DV.View_version=" & verView & _
                " And DV.Action_type<>'DEL' And DV.ID=D.ID "

        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_Defects_VerField_By_View_Version = oRS

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Defects_VerField_By_View_Version"
            oErr.UserDesc = Trace & ", note:Failed to get Defect Details. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function
    Public Function Get_TEST_RUN_Versions(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String
        Dim Version_Case_Str As String
        oRS = New ADODB.Recordset   'data set

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Version_Case_Str = " Version = case run_version " & _
    " when '' then '0.0.0.0' " & _
    " else isnull(run_version,'0.0.0.0') end "
        sSql = "SELECT distinct " & Version_Case_Str & " FROM TEST_RUN "

        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_TEST_RUN_Versions = oRS

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_TEST_RUN_Versions"
            oErr.UserDesc = Trace & ", note:Failed to get Defect Details. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function
    ''' <summary>
    ''' Returns one two-element array {Obj_type, Default_Desc} per OBJ_TYPE row. On an empty table
    ''' MoveFirst raises, so the handler records the error and the function returns Nothing. A NULL
    ''' Default_Desc cannot be assigned to a String, so it also ends in the handler.
    ''' </summary>
    Public Function GetObjType(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection) As String()()
        On Error GoTo Handler
        Dim i As Integer = 0
        Dim arObjType()() As String
        Dim oRS As ADODB.Recordset   'data set
        Dim ObjType As String
        Dim DefaultDesc As String
        Dim sSql As String
        oRS = New ADODB.Recordset   'data set
        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        sSql = "select Obj_type, Default_Desc from OBJ_TYPE"
        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        oRS.MoveFirst()

        ' The array is sized from RecordCount before the loop. That count is exact with the client
        ' cursor, so i stays within range.
        ReDim arObjType(oRS.RecordCount - 1)
        While Not oRS.EOF
            ObjType = oRS.Fields("obj_type").Value
            DefaultDesc = oRS.Fields("Default_Desc").Value
            arObjType(i) = New String(1) {ObjType, DefaultDesc}
            oRS.MoveNext()
            i = i + 1
        End While
        oRS.ActiveConnection = Nothing
        GetObjType = arObjType
    Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetObjType"
            oErr.UserDesc = Trace & ", note:Failed. Procedure: GetObjType" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
    End Function
    ''' <summary>
    ''' Filters is appended verbatim as the WHERE clause of "select * from objects". An empty string
    ''' returns every object.
    ''' </summary>
    Public Function FilterGetFromTable(ByRef oErr As InfraStructure.cErr, ByRef Filters As String, ByRef oConn As ADODB.Connection) As ADODB.Recordset
        On Error GoTo Handler
        Dim sSQL As String
        Dim oRS As ADODB.Recordset
        oRS = New ADODB.Recordset   'data set
        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        sSQL = "select * from objects"
        If Filters <> "" Then
            sSQL = sSQL & " WHERE " & Filters
        End If

        oRS.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        FilterGetFromTable = oRS
        oRS.ActiveConnection = Nothing
    Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "FilterGetFromTable"
            oErr.UserDesc = Trace & ", note:Failed. FilterGetFromTable" & vbCrLf & sSQL
            oErr.Time = Now
            oErr.Push()
        End If
    End Function

    ''' <summary>
    ''' Returns ITEM_DATA rows with their reference table joined. The flags add conditions that are
    ''' joined with AND: filter items, history items, custom fields. sProjectIDs adds "project_id in
    ''' (...)". For example, onlyFilter with sProjectIDs "4" gives " where IsFilter=1 " plus " and
    ''' project_id in (4)". IsSelected is a constant 'Yes', or 'No' when noIsSelected is set.
    ''' </summary>
    Public Function Get_All_Item_Data(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, Optional ByVal onlyFilter As Boolean = False, Optional ByVal onlyHistory As Boolean = False, Optional ByVal onlyCustomFields As Boolean = False, Optional ByVal sProjectIDs As String = "", Optional ByVal noIsSelected As Boolean = False) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String
        Dim objTYpe_desc_str As String
        Dim f_type_str As String
        Dim sWhere As String
        Dim sWhereProject As String
        Dim IsSelected As String
        oRS = New ADODB.Recordset   'data set
        sSql = ""
        sWhere = ""
        sWhereProject = ""
        objTYpe_desc_str = ""
        f_type_str = ""
        IsSelected = ""
        If noIsSelected Then
            IsSelected = " 'No' as IsSelected "
        Else
            IsSelected = " 'Yes' as IsSelected "
        End If
        ' When the table description contains a "<!code!>" marker, the first marker is replaced by
        ' the REF_OBJ_TYPE description of that code. For "A <!XY!> B", '<!' is at 3 and '!>' is at
        ' 7. STUFF removes 7+2-3=6 characters from position 3, which is "<!XY!>". SUBSTRING from 5
        ' with length 7-3-2=2 yields the code "XY". Without a marker, the description is returned
        ' as is, with NULL shown as ''.
        objTYpe_desc_str = " Table_description = CASE PATINDEX('%<!%', " & _
        "ISNULL(S.description,'')) WHEN 0 THEN " & _
    "ISNULL(S.description,'')" & _
    " ELSE " & _
    "STUFF(S.description, " & _
    "PATINDEX('%<!%', S.description), " & _
   "PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description), " & _
    "(select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description , PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) END "

        f_type_str = " Field_type = CASE Is_custom " & _
  " WHEN 1 THEN 'Custom' " & _
  " ELSE 'System' END"
        If onlyFilter = True Then
            sWhere = " where IsFilter=1 "
        End If
        If onlyHistory = True Then
            If sWhere = "" Then
                sWhere = " where IsHistory=1 "
            Else
                sWhere = sWhere + " and IsHistory=1"
            End If
        End If
        If onlyCustomFields = True Then
            If sWhere = "" Then
                sWhere = " where Is_custom=1 "
            Else
                sWhere = sWhere + " and Is_custom=1 "
            End If
        End If
        ' The project filter opens the WHERE itself when no flag has added one, and otherwise is
        ' joined with "and".
        If sProjectIDs <> "" Then
            If sWhere = "" Then
                sWhereProject = " where project_id in (" & sProjectIDs + ")"
            Else
                sWhereProject = " and project_id in (" & sProjectIDs + ")"
            End If
        End If
        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        sSql = "SELECT D.* ," & IsSelected & "," & objTYpe_desc_str & "," & f_type_str & _
                " from ITEM_DATA D " & _
                " left outer join SYS_REF_TABLES S " & _
                " ON D.Ref_table=S.Table_name " & sWhere & sWhereProject

        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_All_Item_Data = oRS

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_All_Item_Data"
            oErr.UserDesc = Trace & ", note:Fail to Get items data. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing

    End Function

    ''' <summary>
    ''' Returns the object rows shown as tree nodes for the view versions in sVersions. Each row
    ''' also carries the counts of freeze-state transitions that the user's group is denied and
    ''' granted. A node is returned only when its parent's row exists in the same versions (V2 and
    ''' O2) and its original object exists (O1). Optional lists restrict the object types and IDs.
    ''' sTreeview_Type, or sSelect when it is given, chooses the remaining columns.
    ''' </summary>
    Public Function Get_Treeview_Nodes _
    (ByRef oErr As InfraStructure.cErr, _
    ByRef oConn As ADODB.Connection, _
    ByVal sVersions As String, _
    Optional ByVal sObjTypes As String = "", _
    Optional ByVal bGetDeleted As Boolean = False, _
    Optional ByVal sSelect As String = "", _
    Optional ByRef sTreeview_Type As String = "GENERAL", _
    Optional ByVal sIDList As String = "", _
    Optional ByVal bIncludeHead As Boolean = False, _
    Optional ByVal bGetDistinct As Boolean = False _
    ) As ADODB.Recordset

        On Error GoTo Handler

        Dim oRS As ADODB.Recordset = New ADODB.Recordset
        Dim lGroupID As Integer
        Dim sQry As String
        Dim AndDeleted As String
        Dim sSelectFields As String
        Dim sProjectUsers As String
        Dim sDistinct As String
        sQry = ""
        sSelectFields = ""
        AndDeleted = ""
        sDistinct = ""
        Get_Treeview_Nodes = Nothing
        ' The group lookup runs only when sVersions is a single number. For a list, lGroupID stays
        ' 0, and both counts are computed for group 0.
        If IsNumeric(sVersions) Then

            lGroupID = Get_PROJECT_USERS(oErr, oConn, gUserID, sVersions)
            If oErr.getNoOfErr > 0 Then GoTo Handler

        End If

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' Each subquery counts the process-flow rows from the object's current status on the
        ' screen controls of its type. Both count only rows whose status value is marked
        ' Is_freeze. FreezedCount counts permission 0 for the group, and UnFreezedCount counts
        ' permission 1.
        sProjectUsers = ",(select count(g.permission) from" & _
                " screen_controls s,process_flow p ,group_process_flow g," & _
                "sys_ref_values r" & _
                " where s.obj_type=O.Obj_type and s.show_processflow=1 and s.id=p.ctrl_id and from_val=O.Obj_status and g.Process_flow_id=p.id and" & _
                " group_id=" & lGroupID & _
                " and s.ref_table=r.table_code" & _
                " and r.code=O.Obj_status" & _
                " and r.Is_freeze=1" & _
                " and g.permission=0) as FreezedCount" & _
                " ,(select count(g.permission) from" & _
                " screen_controls s,process_flow p ,group_process_flow g," & _
                "sys_ref_values r" & _
                " where s.obj_type=O.Obj_type and s.show_processflow=1 and s.id=p.ctrl_id and from_val=O.Obj_status and g.Process_flow_id=p.id and" & _
                " group_id=" & lGroupID & _
                " and s.ref_table=r.table_code" & _
                " and r.code=O.Obj_status" & _
                " and r.Is_freeze=1" & _
                " and g.permission=1) as UnFreezedCount "
        ' bGetDeleted returns only view rows with action 'DEL'. Otherwise deleted objects and
        ' deleted view rows are excluded, and 'HEAD_VER' rows are excluded as well unless
        ' bIncludeHead is set.
        If bGetDeleted Then
            AndDeleted = "V.action_type = 'DEL'"
        Else
            AndDeleted = "O.obj_status <> 'DEL' AND V.action_type <> 'DEL'"
            If bIncludeHead = False Then
                AndDeleted += " AND V.action_type <>'HEAD_VER'"
            End If
        End If

        If bGetDistinct Then
            sDistinct = "distinct"
        End If

        ' User_Prefix is O.Obj_key when the type has no prefix, and otherwise the prefix, a dash
        ' and the ID, so "T" and 42 give "T-42". A custom sSelect replaces the default treeview
        ' columns, adds Text_Color and Is_Bold, and does not add Parent_original_id.
        If sSelect = "" Then
            sQry = "SELECT " & sDistinct & " User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END, O.Obj_status,V.Parent_original_id, V.action_type, " & oFuncs.Set_Select_QRY_For_Treeview(sTreeview_Type)
        Else
            sQry = "SELECT " & sDistinct & " User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END, O.Obj_status, V.action_type, O.Text_Color,O.Is_Bold," & sSelect
        End If
        sQry = sQry & sProjectUsers & _
            " FROM OBJECTS O, OBJECTS_VER_VIEW V, OBJECTS_VER_VIEW V2, OBJECTS O1, OBJECTS O2, OBJ_TYPE T " & _
            "WHERE " & AndDeleted & " AND O.ID=V.ID AND V.view_version IN (" & sVersions & ") " & _
            "AND O1.ID = V.Original_id " & _
            "AND V2.original_id = V.parent_original_id " & _
            "AND V2.view_version IN (" & sVersions & ") " & _
            "AND O2.ID = V2.ID " & _
            "AND T.obj_type = O.obj_type"

        ' sObjTypes and sIDList are inserted into IN lists as is, so type names must already be
        ' quoted, as in 'A','B'.
        If sObjTypes <> "" Then
            sQry = sQry & " AND O.obj_type IN (" + sObjTypes + ")"
        End If

        If sIDList <> "" Then
            sQry = sQry & " AND O.ID IN (" + sIDList + ")"
        End If

        oRS.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Get_Treeview_Nodes = oRS

        oRS.ActiveConnection = Nothing

Handler:
        ' The handler also runs when oErr holds any error, such as one from Get_PROJECT_USERS. In
        ' that case Err.Number is 0, so Trace takes the custom-message text and a second entry
        ' naming this method is pushed.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Treeview_Nodes"
            oErr.UserDesc = Trace & ", note:Failed to get treeview nodes. SQL query is:" & vbCrLf & sQry
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing

    End Function

    ''' <summary>
    ''' Returns the ID of the first user whose User_name equals sUserName, which is placed in the
    ''' SQL text as given. The result is 0 when there is no match or on error, because an unassigned
    ''' Integer result is 0.
    ''' </summary>
    Public Function Get_USERS_By_Name(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sUserName As String) As Integer
        On Error GoTo Handler
        Dim oRS As ADODB.Recordset   'data set
        Dim sSql As String

        oRS = New ADODB.Recordset   'data set

        oRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        sSql = "select ID from users " & _
                " where User_name='" & sUserName & "'"


        oRS.Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If oRS.RecordCount > 0 Then
            Get_USERS_By_Name = oRS.Fields("ID").Value
        End If

        oRS.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                'message is customer, not system defined
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_USERS_By_Name"
            oErr.UserDesc = Trace & ", note:Fail to Get from users. SQL query is:" & vbCrLf & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRS = Nothing
    End Function

End Class
