Option Strict Off
Option Explicit On

''' <summary>
''' Each public method builds one SQL statement by joining strings, runs it on oParams.oConn, and
''' returns a disconnected recordset, a single value, a filled value object or a success flag. Every
''' method handles errors the same way: On Error sends any failure to L0. L0 is also reached on
''' normal completion. Only a nonzero Err.Number copies the error text, class, method name, failing
''' SQL and time onto oErr and calls Push, so callers see a default return value rather than an
''' exception.
''' </summary>
Friend Class cDataLayer
    ''' <summary>
    ''' Copied into oErr.ClassName in every error block, so a pushed error names this class together
    ''' with the method and the SQL text.
    ''' </summary>
    Private Const CLASS_NAME As String = "cDataLayer"
    ''' <summary>
    ''' Helper object created by the constructor. It supplies the HandleNull* field readers,
    ''' Format_Date for SQL date text and the treeview select list, so any method that uses it
    ''' depends on New having run first.
    ''' </summary>
    Private oFuncs As cGlobal
    ''' <summary>
    ''' Returns group_id from the first project_users row for this project and user. If no row
    ''' matches, reading a field on an empty recordset raises an ADO error, which goes to L0, and
    ''' the function returns the Integer default 0 after the error is pushed.
    ''' </summary>
    Public Function Get_User_Group(ByRef oParams As cParams, ByVal Project_id As Integer, ByVal sgUserLoggedInID As Integer) As Integer
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        ' A client-side cursor lets the recordset be detached from the connection later with
        ' ActiveConnection = Nothing and still be read. Every query method in this class relies on
        ' that.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "select * from project_users where project_id=" & Project_id & " and user_id=" & sgUserLoggedInID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' Only the first row is read. If a user has several rows for the same project, the one
        ' returned depends on the row order the server produces.
        Get_User_Group = rs.Fields("group_id").Value
        rs.ActiveConnection = Nothing

' L0 is reached on success as well, because execution simply falls through. Err.Number is 0 in
' that case, so the reporting block runs only after a real failure.
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_User_Group"
            oErr.UserDesc = "Fail to get user group. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        ' Releases only the local reference. For methods that return the recordset, the function
        ' result still holds the same object.
        rs = Nothing
    End Function
    ''' <summary>
    ''' Lists screen controls joined to this group's control rights. Only controls with
    ''' show_permission = 1 and rights marked 'RO' are kept. Rows are ordered by form, entity and
    ''' control name so a caller can walk them form by form. On failure the function returns
    ''' Nothing.
    ''' </summary>
    Public Function Get_Group_Permission_By_GroupID(ByRef oParams As cParams, ByVal group_id As Long) As ADODB.Recordset
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "select *   from SCREEN_CONTROLS as s, GROUP_CONTROLS as g  where s.id=g.Control_id and  g.Group_id = " & group_id & " and s.show_permission=1  and g.Permission='RO' order by frm_name, Entity_id, control_name "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The result is assigned before detaching, but it is the same recordset object, so the
        ' caller receives it already disconnected.
        Get_Group_Permission_By_GroupID = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Group_Permission_By_GroupID"
            oErr.UserDesc = "Fail to get group permission data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the child rows of the object whose version-view row ID is ObjID. The filters are
    ''' optional: object types, version-action status, a custom column list, a list of view
    ''' versions, sort order, and inclusion of HEAD_VER rows. Children must also have obj_name equal
    ''' to sObjName.
    ''' </summary>
    Public Function Get_Object_Children_By_ID(ByRef oParams As cParams, ByVal ObjID As Integer, ByVal viewVer As Integer, ByVal sObjName As String, Optional ByVal where_str As String = "", Optional ByVal in_status As String = "", Optional ByVal select_str As String = "", Optional ByVal dependant_versions As String = "", Optional ByVal alphaBetaOrder As Boolean = True, Optional ByVal MRD_Application As Boolean = False, Optional ByVal bIncludeHeadVersion As Boolean = False) As ADODB.Recordset
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        Dim order_by_str As String
        Dim SQL_QRY As String
        rs = New ADODB.Recordset
        Dim where_version As String
        Dim status_str As String
        Dim type_str As String
        ' where_str goes inside IN ( ) exactly as given, so the caller must pass a comma list that
        ' is already quoted. For example, "'A','B'" becomes " and o.obj_type in ('A','B')". An
        ' empty string applies no type filter.
        If where_str <> "" Then
            type_str = " and o.obj_type in (" & where_str & ")"
        End If
        ' Sort order is chosen in this priority. MRD_Application sorts by Obj_order then name,
        ' ignoring alphaBetaOrder. Otherwise rows sort by type and name, with Obj_order placed
        ' between them when alphaBetaOrder is False.
        If MRD_Application Then
            order_by_str = " order by o.Obj_order,o.obj_name "
        Else
            If alphaBetaOrder = True Then
                order_by_str = " order by o.obj_type,o.obj_name "
            Else
                order_by_str = " order by o.obj_type,o.Obj_order,o.obj_name "
            End If
        End If
        ' An empty in_status drops rows deleted either on the object or in the version view. A
        ' supplied value is wrapped in one pair of quotes, so "X" gives in ('X') and several
        ' values must be passed as X','Y. In that branch the object's own obj_status is not
        ' checked.
        If in_status = "" Then
            status_str = " and o.obj_status<>'DEL' and v.action_type<>'DEL'"
        Else
            status_str = " and v.action_type in ('" & in_status & "')"
        End If
        ' HEAD_VER version rows are excluded in both status branches unless bIncludeHeadVersion is
        ' True.
        If Not bIncludeHeadVersion Then
            status_str = status_str & " and v.action_type<>'HEAD_VER'"
        End If
        ' The default column list adds version-view and parent columns. A custom select_str is
        ' prefixed with "O.", so it must start with a column of O. It is selected DISTINCT, which
        ' is why the ORDER BY is dropped: SQL Server rejects ORDER BY items that are not in a
        ' DISTINCT select list.
        If select_str = "" Then
            SQL_QRY = "Select O.*,V.Action_type,V.Original_id,o.ID as child_objId,V1.id as parent_objid ,O1.Obj_status as parent_sts ,o2.obj_version as original_version , V.Parent_Original_id "
        Else
            SQL_QRY = "Select distinct O." & select_str
            order_by_str = ""
        End If
        SQL_QRY = SQL_QRY & " , (cast (p.ver_major as varchar) + '.' + cast(p.ver_minor as varchar) + '.' +   cast(o.obj_ver_release as varchar) + '.' +  cast(o.obj_ver_build as varchar)) as Obj_version_str "
        ' A dependant_versions comma list such as "4,5" replaces the single viewVer and yields
        ' v.view_version in (4,5).
        If dependant_versions = "" Then
            where_version = " and v.view_version=" & viewVer
        Else
            where_version = " and v.view_version in (" & dependant_versions & ")"
        End If
        ' The parent row V1 must come from the same view version as each child row V, so a child
        ' is matched only with its parent in that version.
        where_version = where_version & " and v1.view_version=v.view_version "
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' V1.id = ObjID is the parent's version row. Children are rows whose Parent_Original_id
        ' equals the parent's original_id, minus rows that are their own parent. O1 gives
        ' parent_sts, O2 gives the original object's version and P gives the major and minor
        ' numbers. sObjName is placed between quotes without escaping.
        SQL_QRY = SQL_QRY & " from Objects o ,objects_ver_view v , objects_ver_view v1, Objects O1 , Project_version P , Objects O2 where  V1.id=" & ObjID & " and V1.original_id=V.Parent_Original_id  and V.Parent_Original_id<>V.original_id  and o.id=v.id  and O1.id=V1.id  and o.obj_version=p.version_id  and o2.id=v.original_id  and o.obj_name='" & sObjName & "'" & where_version & type_str & status_str & order_by_str
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Object_Children_By_ID = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_Children_By_ID"
            oErr.UserDesc = "Fail to Get objects. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Loads one object row into a new cObjectVO. With depandOnVersion it joins the version view
    ''' for verView and adds parent data and attachment, step and defect counts. Without it, only
    ''' the OBJECTS row is read and placeholder values fill the other columns.
    ''' </summary>
    Public Function Get_Objects_byPK(ByRef oParams As cParams, ByVal pID As Integer, ByVal verView As Integer, Optional ByVal depandOnVersion As Boolean = True, Optional ByVal bWithDeletedObj As Boolean = False, Optional ByRef bGetPinEditInd As Boolean = False) As cObjectVO
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        Dim oObjectVO As cObjectVO
        rs = New ADODB.Recordset
        oObjectVO = New cObjectVO
        Dim SQL_QRY As String
        Dim statusConstrain As String
        SQL_QRY = ""
        statusConstrain = ""
        ' statusConstrain is used only by the non-versioned query. The versioned query always
        ' excludes deleted objects and deleted or LINK version rows, whatever bWithDeletedObj
        ' says.
        If Not bWithDeletedObj Then
            statusConstrain = " and o.obj_status<>'DEL' "
        End If
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' The four indicator columns are scalar subqueries. They count the object's non-deleted
        ' attachments in verView, its steps with step_no above 0, and its non-deleted defects in
        ' verView. Defects are split by whether their status has is_complete = 1 or 0 in
        ' REF_DEFECT_STATUS. Parent key and name come from the object whose original_id matches
        ' this row's Parent_original_id in the same version.
        If depandOnVersion Then
            SQL_QRY = " select O.*,V.Original_id,V.Action_type,V1.id as parent_objid,O2.Obj_key as Parent_key,O2.Obj_name as Parent_name, O1.obj_version as original_version ,attachInd=(select distinct count(a.id) from attachments_ver_view a where a.obj_id=" & pID & " and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='OBJECT'),stepInd=(select distinct count(a.id) from steps a where a.obj_id=" & pID & " and a.obj_type='T_CASE' and step_no > 0),defectComInd=(select distinct count(a.id) from defects_ver_view a,sys_ref_values s ,defects d where a.obj_id=" & pID & " and a.view_version =" & verView & " and a.action_type<>'DEL' and s.table_code='REF_DEFECT_STATUS' and s.code=d.defect_status and s.is_complete=1 and a.id=d.id ),defectNotComInd=(select distinct count(a.id) from defects_ver_view a,sys_ref_values s ,defects d where a.obj_id=" & pID & " and a.view_version =" & verView & " and a.action_type<>'DEL' and s.table_code='REF_DEFECT_STATUS' and s.code=d.defect_status and s.is_complete=0 and a.id=d.id ) from OBJECTS O , OBJECTS O1 , OBJECTS O2 , OBJECTS_VER_VIEW V  left outer join OBJECTS_VER_VIEW V1  ON V.Parent_original_id=V1.Original_id  and v1.view_version=" & verView & " where o.ID=  " & pID & " and o.id=v.id  and V1.ID=O2.ID  and v.view_version=" & verView & " and v.original_id=o1.id  and v.action_type<>'DEL' and v.action_type<>'LINK' and o.obj_status<>'DEL' "
        Else
            ' Supplies the same column names as the versioned query, using '0', '' and -1 as
            ' fillers, so the field-reading block below works for both branches. A value of -1 in
            ' the indicator fields shows the counts were not computed.
            SQL_QRY = " select o.*, '0' as Original_id ,'' as Action_type,'0' as parent_objid ,'' as Parent_key,'' as Parent_name ,'0' as original_version ,-1 as attachInd,-1 as stepInd ,-1 as defectComInd,-1 as defectNotComInd  from objects o where o.ID=  " & pID & statusConstrain
        End If

        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' When no row matches, the function still returns the freshly created cObjectVO with its
        ' default values, not Nothing.
        If rs.RecordCount > 0 Then
            oObjectVO.Approved_by = oFuncs.HandleNullVar(rs.Fields("Approved_by").Value)
            oObjectVO.Assigned_to = oFuncs.HandleNullNum(rs.Fields("Assigned_to").Value)
            oObjectVO.Created_by = oFuncs.HandleNullNum(rs.Fields("Created_by").Value)
            ' HandleNullDate receives True only for Created_date and Updated_date, and False for
            ' Due_date, Start_date, CS8 and CS9. Keep that split when adding date fields.
            oObjectVO.Created_date = oFuncs.HandleNullDate(rs.Fields("Created_date").Value, True)
            oObjectVO.ID = oFuncs.HandleNullNum(rs.Fields("ID").Value)
            oObjectVO.Obj_description = oFuncs.HandleNullVar(rs.Fields("Obj_description").Value)
            oObjectVO.obj_key = oFuncs.HandleNullVar(rs.Fields("Obj_key").Value)
            oObjectVO.obj_name = oFuncs.HandleNullVar(rs.Fields("Obj_name").Value)
            oObjectVO.obj_priority = oFuncs.HandleNullVar(rs.Fields("obj_priority").Value)
            oObjectVO.obj_status = oFuncs.HandleNullVar(rs.Fields("Obj_status").Value)
            oObjectVO.obj_type = oFuncs.HandleNullVar(rs.Fields("Obj_type").Value)
            oObjectVO.Obj_version = oFuncs.HandleNullNum(rs.Fields("Obj_Version").Value)
            oObjectVO.Updated_by = oFuncs.HandleNullNum(rs.Fields("Updated_by").Value)
            oObjectVO.Updated_date = oFuncs.HandleNullDate(rs.Fields("Updated_date").Value, True)
            oObjectVO.lock_user = oFuncs.HandleNullNum(rs.Fields("Lock_user").Value)
            oObjectVO.Obj_ver_release = oFuncs.HandleNullNum(rs.Fields("Obj_ver_release").Value)
            oObjectVO.Obj_ver_build = oFuncs.HandleNullNum(rs.Fields("Obj_ver_build").Value)
            oObjectVO.Due_date = oFuncs.HandleNullDate(rs.Fields("Due_date").Value, False)
            oObjectVO.Start_date = oFuncs.HandleNullDate(rs.Fields("Start_date").Value, False)
            oObjectVO.Project_id = oFuncs.HandleNullNum(rs.Fields("project_id").Value)
            oObjectVO.Obj_category = oFuncs.HandleNullVar(rs.Fields("Obj_category").Value)
            oObjectVO.obj_Chart = oFuncs.HandleNullVar(rs.Fields("obj_Chart").Value)
            oObjectVO.obj_DBChart = oFuncs.HandleNullVar(rs.Fields("obj_DBChart").Value)
            oObjectVO.obj_NetChart = oFuncs.HandleNullVar(rs.Fields("obj_NetChart").Value)
            oObjectVO.Version_label = oFuncs.HandleNullVar(rs.Fields("Version_label").Value)
            oObjectVO.Original_id = oFuncs.HandleNullNum(rs.Fields("Original_id").Value)
            oObjectVO.Action_type = oFuncs.HandleNullVar(rs.Fields("Action_type").Value)
            oObjectVO.Parent_ID = oFuncs.HandleNullNum(rs.Fields("Parent_objID").Value)
            oObjectVO.Parent_key = oFuncs.HandleNullVar(rs.Fields("Parent_key").Value)
            oObjectVO.Parent_name = oFuncs.HandleNullVar(rs.Fields("Parent_name").Value)
            oObjectVO.Original_version = oFuncs.HandleNullNum(rs.Fields("original_version").Value)
            oObjectVO.Effort_estimation = oFuncs.HandleNullNum(rs.Fields("Effort_estimation").Value)
            oObjectVO.Earned_value = oFuncs.HandleNullNum(rs.Fields("Earned_value").Value)
            oObjectVO.CS1 = oFuncs.HandleNullVar(rs.Fields("CS1").Value)
            oObjectVO.CS2 = oFuncs.HandleNullVar(rs.Fields("CS2").Value)
            oObjectVO.CS3 = oFuncs.HandleNullVar(rs.Fields("CS3").Value)
            oObjectVO.CS4 = oFuncs.HandleNullVar(rs.Fields("CS4").Value)
            oObjectVO.CS5 = oFuncs.HandleNullVar(rs.Fields("CS5").Value)
            oObjectVO.CS6 = oFuncs.HandleNullVar(rs.Fields("CS6").Value)
            oObjectVO.CS7 = oFuncs.HandleNullVar(rs.Fields("CS7").Value)
            ' CS8 and CS9 are the only date-typed custom fields. Upd_Objects_byPK and Ins_Objects
            ' also pass them through Format_Date rather than quoting them as text.
            oObjectVO.CS8 = oFuncs.HandleNullDate(rs.Fields("CS8").Value, False)
            oObjectVO.CS9 = oFuncs.HandleNullDate(rs.Fields("CS9").Value, False)
            oObjectVO.CS10 = oFuncs.HandleNullVar(rs.Fields("CS10").Value)
            oObjectVO.CS11 = oFuncs.HandleNullVar(rs.Fields("CS11").Value)
            oObjectVO.CS12 = oFuncs.HandleNullVar(rs.Fields("CS12").Value)
            oObjectVO.CS13 = oFuncs.HandleNullVar(rs.Fields("CS13").Value)
            oObjectVO.CS14 = oFuncs.HandleNullVar(rs.Fields("CS14").Value)
            oObjectVO.CS15 = oFuncs.HandleNullVar(rs.Fields("CS15").Value)
            oObjectVO.Obj_order = oFuncs.HandleNullNum(rs.Fields("Obj_order").Value)
            oObjectVO.PF_Parent = oFuncs.HandleNullNum(rs.Fields("PF_Parent").Value)
            ' These four values come from the computed indicator columns: real counts in the
            ' versioned query, -1 in the other one.
            oObjectVO.Attachments_fill_ref = oFuncs.HandleNullNum(rs.Fields("attachInd").Value)
            oObjectVO.Steps_fill_ref = oFuncs.HandleNullNum(rs.Fields("stepInd").Value)
            oObjectVO.Defect_complete_fill_ref = oFuncs.HandleNullNum(rs.Fields("defectComInd").Value)
            oObjectVO.Defect_not_complete_fill_ref = oFuncs.HandleNullNum(rs.Fields("defectNotComInd").Value)
            ' Set to 1 whenever a row was found. It does not depend on any column.
            oObjectVO.Desc_Filled_Ind = 1
            oObjectVO.Notif_Parent = oFuncs.HandleNullNum(rs.Fields("Notif_Parent").Value)
            oObjectVO.Obj_comment = oFuncs.HandleNullVar(rs.Fields("Obj_comment").Value)
            ' pinEdit_Ind comes from the O.* or o.* columns and is read only when the caller asks
            ' for it.
            If bGetPinEditInd Then oObjectVO.pinEdit_Ind = oFuncs.HandleNullNum(rs.Fields("pinEdit_Ind").Value)
        End If
        ' The result is taken before the error block. Clearing oObjectVO afterwards drops only the
        ' local reference. If an error occurs before this line, the function returns Nothing.
        Get_Objects_byPK = oObjectVO
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Objects_byPK"
            oErr.UserDesc = "Fail to Get from OBJECTS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
        oObjectVO = Nothing
    End Function
    ''' <summary>
    ''' Creates the cGlobal helper held in oFuncs. It is called from New so the helper exists before
    ''' any method runs.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        oFuncs = New cGlobal
    End Sub
    ''' <summary>
    ''' Runs the initialiser that creates oFuncs. Methods such as Get_Objects_byPK call oFuncs
    ''' without checking it, so this must run first.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Releases the helper by clearing oFuncs.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        oFuncs = Nothing
    End Sub
    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each quote. For example,
    ''' it's becomes it''s. Nothing gives "". Non-strings are converted with CStr first, so numbers
    ''' and dates follow CStr's text form.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return Replace(CStr(value), "'", "''")
    End Function
    ''' <summary>
    ''' Runs the stored procedure ins_obj_temp with ObjID through Recordset.Open. Nothing is read
    ''' from the recordset it opens.
    ''' </summary>
    Public Function Ins_Copied_Object_Temp_BySP(ByRef oParams As cParams, ByVal ObjID As Integer) As String
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " exec ins_obj_temp " & ObjID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copied_Object_Temp_BySP"
            oErr.UserDesc = "Fail to get copy from OBJECTS to OBJECT_TEMP . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Writes every editable field of VO back to the OBJECTS row with ID pID and returns True if
    ''' the statement ran. On failure the Boolean default False is returned after the error is
    ''' pushed.
    ''' </summary>
    Public Function Upd_Objects_byPK(ByRef oParams As cParams, ByVal pID As Integer, ByRef VO As cObjectVO) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        ' Text fields go through SqlText inside quotes, and description and name carry the N
        ' prefix for Unicode. Numeric fields are concatenated bare. Dates come from
        ' oFuncs.Format_Date and are also unquoted, so Format_Date must return a complete SQL date
        ' expression. Obj_key is overwritten too, so VO must carry the current key.
        SQL_QRY = "update OBJECTS set Approved_by = '" & SqlText(VO.Approved_by) & "', Assigned_to = " & VO.Assigned_to & ", Obj_description = N'" & SqlText(VO.Obj_description) & "', Obj_key = '" & SqlText(VO.obj_key) & "', Obj_name = N'" & SqlText(VO.obj_name) & "', obj_priority = '" & SqlText(VO.obj_priority) & "', Obj_status = '" & SqlText(VO.obj_status) & "', Obj_category = '" & SqlText(VO.Obj_category) & "', Due_date = " & oFuncs.Format_Date(oParams, VO.Due_date, "") & ", Start_date = " & oFuncs.Format_Date(oParams, VO.Start_date, "") & ", Updated_by = '" & SqlText(VO.Updated_by) & "', Obj_Version = '" & SqlText(VO.Obj_version) & "', Obj_Ver_release = " & VO.Obj_ver_release & ", Obj_Ver_build = " & VO.Obj_ver_build & ", Lock_user = " & VO.lock_user & ", Obj_comment = '" & SqlText(VO.Obj_comment) & "',obj_chart = '" & SqlText(VO.obj_Chart) & "',obj_DBchart = '" & SqlText(VO.obj_DBChart) & "',obj_Netchart = '" & SqlText(VO.obj_NetChart) & "',Version_label = '" & SqlText(VO.Version_label) & "',Effort_estimation=" & VO.Effort_estimation & ",Earned_value=" & VO.Earned_value & ",CS1 = '" & SqlText(VO.CS1) & "',CS2 = '" & SqlText(VO.CS2) & "',CS3 = '" & SqlText(VO.CS3) & "',CS4 = '" & SqlText(VO.CS4) & "',CS5 = '" & SqlText(VO.CS5) & "',CS6 = '" & SqlText(VO.CS6) & "',CS7 = '" & SqlText(VO.CS7) & "',CS8 = " & oFuncs.Format_Date(oParams, VO.CS8, "") & ",CS9 = " & oFuncs.Format_Date(oParams, VO.CS9, "") & ",CS10 = '" & SqlText(VO.CS10) & "',CS11 = '" & SqlText(VO.CS11) & "',CS12 = '" & SqlText(VO.CS12) & "',CS13 = '" & SqlText(VO.CS13) & "',CS14 = '" & SqlText(VO.CS14) & "',CS15 = '" & SqlText(VO.CS15) & "',Obj_order=" & VO.Obj_order & " Where ID = " & pID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' Reached only if Open did not raise. Any failure jumps past this line to L0.
        Upd_Objects_byPK = True
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Objects_byPK"
            oErr.UserDesc = "Fail to update OBJECTS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns history-flagged item data for a project. Each ITEM_DATA row is joined to its
    ''' PROJECT_HISTORY entry for the project. Items stored under project_id 0 are included
    ''' alongside the project's own, and only entries with show_ind = 1 are kept.
    ''' </summary>
    Public Function Get_Item_Data_By_ProjectID(ByRef oParams As cParams, ByVal Project_id As Integer) As ADODB.Recordset
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = "SELECT * from ITEM_DATA d ,PROJECT_HISTORY p  where d.id=p.item_data  and p.project_id=" & Project_id & " and d.project_id in(0," & Project_id & ") and p.show_ind=1"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Item_Data_By_ProjectID = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Item_Data_By_ProjectID"
            oErr.UserDesc = "Fail to Get project items data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads an object's row from OBJECT_TEMP, the copy made by Ins_Copied_Object_Temp, with its
    ''' version-view data for verView. It also computes the same attachment, step and defect counts
    ''' as Get_Objects_byPK, and returns them in a cObjectVO.
    ''' </summary>
    Public Function Get_Old_Obj_Data(ByRef oParams As cParams, ByVal Obj_id As Integer, ByVal verView As Integer) As cObjectVO
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        ' The value object is created first, so an empty match still returns an object rather than
        ' Nothing.
        Get_Old_Obj_Data = New cObjectVO
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        ' The parent row V1 must exist in the same view version. Rows whose own or parent version
        ' row is a LINK are excluded, so a linked copy is never returned here.
        SQL_QRY = "SELECT T.* ,V.Original_id,V.Action_type,V1.id as parent_objid,V.parent_original_id, O.obj_version as original_version , attachInd=(select distinct count(a.id) from attachments_ver_view a where a.obj_id=" & Obj_id & " and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='OBJECT'),stepInd=(select distinct count(a.id) from steps a where a.obj_id=" & Obj_id & " and a.obj_type='T_CASE' and step_no > 0),defectComInd=(select distinct count(a.id) from defects_ver_view a,sys_ref_values s ,defects d where a.obj_id=" & Obj_id & " and a.view_version =" & verView & " and a.action_type<>'DEL' and s.table_code='REF_DEFECT_STATUS' and s.code=d.defect_status and s.is_complete=1 and a.id=d.id ),defectNotComInd=(select distinct count(a.id) from defects_ver_view a,sys_ref_values s ,defects d where a.obj_id=" & Obj_id & " and a.view_version =" & verView & " and a.action_type<>'DEL' and s.table_code='REF_DEFECT_STATUS' and s.code=d.defect_status and s.is_complete=0 and a.id=d.id ) from object_temp T , OBJECTS_VER_VIEW V ,OBJECTS O, OBJECTS_VER_VIEW V1  where T.ID=" & Obj_id & " and T.id=V.id  and V.original_id=O.id  and V.parent_original_id=V1.Original_id  and V.view_version=" & verView & " and V1.view_version=" & verView & " and V.Action_type<>'LINK' and V1.Action_type<>'LINK'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        ' With no rows, the code jumps to L1. This skips the field reads, which would raise an
        ' error on an empty recordset, and skips the error block, so an empty cObjectVO is
        ' returned without a pushed error.
        If rs.RecordCount = 0 Then
            GoTo L1
        End If
        Get_Old_Obj_Data.Original_version = oFuncs.HandleNullNum(rs.Fields("Original_version").Value)
        Get_Old_Obj_Data.Action_type = oFuncs.HandleNullVar(rs.Fields("Action_type").Value)
        Get_Old_Obj_Data.Original_id = oFuncs.HandleNullNum(rs.Fields("Original_id").Value)
        Get_Old_Obj_Data.Parent_ID = oFuncs.HandleNullNum(rs.Fields("parent_objid").Value)
        Get_Old_Obj_Data.Approved_by = oFuncs.HandleNullVar(rs.Fields("Approved_by").Value)
        Get_Old_Obj_Data.Assigned_to = oFuncs.HandleNullNum(rs.Fields("Assigned_to").Value)
        Get_Old_Obj_Data.Created_by = oFuncs.HandleNullNum(rs.Fields("Created_by").Value)
        Get_Old_Obj_Data.Created_date = oFuncs.HandleNullDate(rs.Fields("Created_date").Value, True)
        Get_Old_Obj_Data.Due_date = oFuncs.HandleNullDate(rs.Fields("Due_date").Value, False)
        Get_Old_Obj_Data.Start_date = oFuncs.HandleNullDate(rs.Fields("Start_date").Value, False)
        Get_Old_Obj_Data.ID = oFuncs.HandleNullNum(rs.Fields("ID").Value)
        Get_Old_Obj_Data.lock_user = oFuncs.HandleNullNum(rs.Fields("Lock_user").Value)
        Get_Old_Obj_Data.Obj_category = oFuncs.HandleNullVar(rs.Fields("Obj_category").Value)
        Get_Old_Obj_Data.Obj_comment = oFuncs.HandleNullVar(rs.Fields("Obj_comment").Value)
        Get_Old_Obj_Data.Obj_description = oFuncs.HandleNullVar(rs.Fields("Obj_description").Value)
        Get_Old_Obj_Data.obj_key = oFuncs.HandleNullVar(rs.Fields("Obj_key").Value)
        Get_Old_Obj_Data.obj_name = oFuncs.HandleNullVar(rs.Fields("Obj_name").Value)
        Get_Old_Obj_Data.obj_priority = oFuncs.HandleNullVar(rs.Fields("obj_priority").Value)
        Get_Old_Obj_Data.obj_status = oFuncs.HandleNullVar(rs.Fields("Obj_status").Value)
        Get_Old_Obj_Data.obj_type = oFuncs.HandleNullVar(rs.Fields("Obj_type").Value)
        Get_Old_Obj_Data.Obj_ver_build = oFuncs.HandleNullNum(rs.Fields("Obj_ver_build").Value)
        Get_Old_Obj_Data.Obj_ver_release = oFuncs.HandleNullNum(rs.Fields("Obj_ver_release").Value)
        Get_Old_Obj_Data.Obj_version = oFuncs.HandleNullVar(rs.Fields("Obj_Version").Value)
        Get_Old_Obj_Data.Project_id = oFuncs.HandleNullNum(rs.Fields("Project_id").Value)
        Get_Old_Obj_Data.Updated_by = oFuncs.HandleNullNum(rs.Fields("Updated_by").Value)
        Get_Old_Obj_Data.Updated_date = oFuncs.HandleNullDate(rs.Fields("Updated_date").Value, True)
        Get_Old_Obj_Data.obj_Chart = oFuncs.HandleNullVar(rs.Fields("obj_Chart").Value)
        Get_Old_Obj_Data.obj_DBChart = oFuncs.HandleNullVar(rs.Fields("obj_DBChart").Value)
        Get_Old_Obj_Data.obj_NetChart = oFuncs.HandleNullVar(rs.Fields("obj_NetChart").Value)
        Get_Old_Obj_Data.Version_label = oFuncs.HandleNullVar(rs.Fields("Version_label").Value)
        Get_Old_Obj_Data.Effort_estimation = oFuncs.HandleNullNum(rs.Fields("Effort_estimation").Value)
        Get_Old_Obj_Data.Earned_value = oFuncs.HandleNullNum(rs.Fields("Earned_value").Value)
        Get_Old_Obj_Data.CS1 = oFuncs.HandleNullVar(rs.Fields("CS1").Value)
        Get_Old_Obj_Data.CS2 = oFuncs.HandleNullVar(rs.Fields("CS2").Value)
        Get_Old_Obj_Data.CS3 = oFuncs.HandleNullVar(rs.Fields("CS3").Value)
        Get_Old_Obj_Data.CS4 = oFuncs.HandleNullVar(rs.Fields("CS4").Value)
        Get_Old_Obj_Data.CS5 = oFuncs.HandleNullVar(rs.Fields("CS5").Value)
        Get_Old_Obj_Data.CS6 = oFuncs.HandleNullVar(rs.Fields("CS6").Value)
        Get_Old_Obj_Data.CS7 = oFuncs.HandleNullVar(rs.Fields("CS7").Value)
        Get_Old_Obj_Data.CS8 = oFuncs.HandleNullDate(rs.Fields("CS8").Value, False)
        Get_Old_Obj_Data.CS9 = oFuncs.HandleNullDate(rs.Fields("CS9").Value, False)
        Get_Old_Obj_Data.CS10 = oFuncs.HandleNullVar(rs.Fields("CS10").Value)
        Get_Old_Obj_Data.CS11 = oFuncs.HandleNullVar(rs.Fields("CS11").Value)
        Get_Old_Obj_Data.CS12 = oFuncs.HandleNullVar(rs.Fields("CS12").Value)
        Get_Old_Obj_Data.CS13 = oFuncs.HandleNullVar(rs.Fields("CS13").Value)
        Get_Old_Obj_Data.CS14 = oFuncs.HandleNullVar(rs.Fields("CS14").Value)
        Get_Old_Obj_Data.CS15 = oFuncs.HandleNullVar(rs.Fields("CS15").Value)
        Get_Old_Obj_Data.Obj_order = oFuncs.HandleNullNum(rs.Fields("Obj_order").Value)
        Get_Old_Obj_Data.PF_Parent = oFuncs.HandleNullNum(rs.Fields("PF_Parent").Value)
        Get_Old_Obj_Data.Attachments_fill_ref = oFuncs.HandleNullNum(rs.Fields("attachInd").Value)
        Get_Old_Obj_Data.Steps_fill_ref = oFuncs.HandleNullNum(rs.Fields("stepInd").Value)
        Get_Old_Obj_Data.Defect_complete_fill_ref = oFuncs.HandleNullNum(rs.Fields("defectComInd").Value)
        Get_Old_Obj_Data.Defect_not_complete_fill_ref = oFuncs.HandleNullNum(rs.Fields("defectNotComInd").Value)
        Get_Old_Obj_Data.Notif_Parent = oFuncs.HandleNullNum(rs.Fields("Notif_Parent").Value)
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Old_Obj_Data"
            oErr.UserDesc = "Fail to Get object temp. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
' L1 is placed after the error block so the no-row exit only releases the recordset.
L1:
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the next change number for an object in a given table: the largest change_no in
    ''' sys_history plus one. For example, a stored maximum of 4 gives 5.
    ''' </summary>
    Public Function Get_History_Max_Change_No(ByRef oParams As cParams, ByVal Table_name As String, ByVal Obj_id As Integer) As Integer
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = "SELECT max(change_no) as change_no from sys_history  where obj_id=" & Obj_id & " and tableChanged='" & Table_name & "'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' An aggregate without GROUP BY returns one row even when nothing matches. The result for
        ' an object with no history therefore depends on how HandleNullNum treats the NULL
        ' maximum, not on the Else branch.
        If rs.RecordCount > 0 Then
            Get_History_Max_Change_No = oFuncs.HandleNullNum(rs.Fields("change_no").Value) + 1
        Else
            Get_History_Max_Change_No = 1
        End If
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_History_Max_Change_No"
            oErr.UserDesc = "Fail to Get max change number. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Deletes OBJECT_TEMP rows. Obj_id is a comma list placed inside IN ( ), so "3,7" removes IDs
    ''' 3 and 7. An empty string makes the SQL invalid, and that error is pushed.
    ''' </summary>
    Public Sub Del_Object_Temp(ByRef oParams As cParams, ByVal Obj_id As String)
        On Error GoTo L0
        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " delete  from OBJECT_TEMP where id in (" & Obj_id & ")"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Del_Object_Temp"
            oErr.UserDesc = "Fail to delete from OBJECT_TEMP. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Sub
    ''' <summary>
    ''' Inserts one SYS_HISTORY row from VO. Get_History_Max_Change_No gives the next Change_no for
    ''' a table and object pair, and this method stores whatever number VO carries.
    ''' </summary>
    Public Sub Ins_Sys_History(ByRef oParams As cParams, ByRef VO As cSYS_HISTORYVO)
        On Error GoTo L0
        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        ' Free-text columns use N'...' with SqlText. Change_no, Obj_id, Project_id and
        ' UserChangedBy are placed as bare numbers.
        Dim SQL_QRY As String = " insert into SYS_HISTORY ( Change_no,ChangeComment,FieldName,NewValue,Obj_id,obj_Version,OriginalValue,Project_id,TableChanged,UserChangedBy,Column_name) values  (" & VO.Change_no & " ,N'" & SqlText(VO.ChangeComment) & "' ,N'" & SqlText(VO.FieldName) & "' ,N'" & SqlText(VO.NewValue) & "' ," & VO.Obj_id & " ,'" & SqlText(VO.Obj_version) & "' ,N'" & SqlText(VO.OriginalValue) & "' ," & VO.Project_id & " ,'" & SqlText(VO.TableChanged) & "' ," & VO.UserChangedBy & " ,'" & SqlText(VO.Column_name) & "' )"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Sys_History"
            oErr.UserDesc = "Fail to insert into SYS_HISTORY. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Sub
    ''' <summary>
    ''' Copies the editable columns of OBJECTS row sourceObjID into OBJECT_TEMP under the ID
    ''' targetObjID. Get_Old_Obj_Data reads this copy back, Upd_OBJECT_TEMP_Description edits it and
    ''' Del_Object_Temp removes it. Obj_key, obj_type and the created and updated columns are not
    ''' copied.
    ''' </summary>
    Public Function Ins_Copied_Object_Temp(ByRef oParams As cParams, ByVal targetObjID As Long, ByVal sourceObjID As Long) As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into object_temp (id, project_id, obj_name, obj_description,obj_status, obj_version, obj_priority, obj_category, obj_comment, approved_by, assigned_to, due_date, lock_user, obj_ver_release, obj_ver_build,start_date,obj_chart,obj_DBchart,obj_Netchart,Effort_estimation,Earned_value, CS1,CS2,CS3,CS4,CS5,CS6,CS7,CS8,CS9,CS10,CS11,CS12,CS13,CS14,CS15)  select " & targetObjID & ", project_id, obj_name, obj_description,obj_status,obj_version, obj_priority, obj_category, obj_comment, approved_by, assigned_to, due_date, lock_user, Obj_ver_release , Obj_ver_build, Start_date, obj_Chart, obj_DBChart, obj_NetChart,Effort_estimation,Earned_value,  CS1,CS2,CS3,CS4,CS5,CS6,CS7,CS8,CS9,CS10,CS11,CS12,CS13,CS14,CS15  From objects  where id =" & sourceObjID
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            ' Assigning Nothing to a Long gives 0.
            Ins_Copied_Object_Temp = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copied_Object_Temp"
            oErr.UserDesc = "Fail to insert into OBJECT_TEMP. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Sets the same comment on every SYS_HISTORY row for this object and table, across all change
    ''' numbers, not only the latest.
    ''' </summary>
    Public Sub Upd_Sys_History_Comment_ByID(ByRef oParams As cParams, ByVal Obj_id As Long, ByVal TableChanged As String, ByVal ChangeComment As String)
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = "update SYS_HISTORY  set ChangeComment =N'" & SqlText(ChangeComment) & "' where Obj_id =" & Obj_id & " And TableChanged='" & SqlText(TableChanged) & "'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Sys_History_Comment_ByID"
            oErr.UserDesc = "Fail to update change comment. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Sets Lock_user on each OBJECTS row whose ID is in the comma list Obj_id. For example, "5,9"
    ''' with lock_user 12 marks both rows.
    ''' </summary>
    Public Sub Upd_Lock_User(ByRef oParams As cParams, ByVal Obj_id As String, ByVal lock_user As Long)
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = "update objects  set Lock_user = " & lock_user & " where ID in (" & Obj_id & ")"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Lock_User"
            oErr.UserDesc = "Fail to update lock user number. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Copies every TEST_EXEC row of sourceTestExec into a new execution VO.Test_Exec_ID. Each copy
    ''' keeps its test case, order and assignee, while status, status author and status date are
    ''' replaced with VO's values.
    ''' </summary>
    Public Function Ins_Copied_Test_Exec(ByRef oParams As cParams, ByRef VO As cTestExecVO, ByVal sourceTestExec As Long) As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        ' VO.Status is quoted but not escaped. Status_change_by and Status_change_date are
        ' inserted as raw text, so their string forms must already be valid SQL at that position.
        Dim SQL_QRY As String = " insert into TEST_EXEC ( TC_order,Test_Case_Id,Test_Exec_Id,Status,Status_change_by,Status_change_date,Assigned_to)" & _
"             select TC_order,Test_Case_Id," & VO.Test_Exec_ID & " ,'" & _
VO.Status & "'," & _
VO.Status_change_by & "," & _
VO.Status_change_date & " , Assigned_to" & _
"           from TEST_EXEC" & _
"           where Test_exec_Id=" & sourceTestExec
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copied_Test_Exec"
            oErr.UserDesc = "Fail to copy TEST_EXEC . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Returns the project's test parameters, each with a display text for its reference table
    ''' taken from SYS_REF_TABLES. A parameter with no matching table still appears because of the
    ''' outer join.
    ''' </summary>
    Public Function Get_PROJECT_TEST_PARAMS(ByRef oParams As cParams, ByVal lProjectID As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        ' If the description holds a <!code!> marker, the marker is replaced by the REF_OBJ_TYPE
        ' description for that code. For "All <!X!> items", '<!' is at 5 and '!>' at 8, so 8+2-5 =
        ' 5 characters from position 5 are replaced, and the code read is 1 character from 7, "X".
        ' Text without a marker is returned as is, and a NULL description becomes ''.
        SQL_QRY = "SELECT P.*,ref_table_desc= " & _
" CASE PATINDEX('%<!%', ISNULL(S.description,'')) WHEN 0 THEN ISNULL(S.description,'') " & _
"ELSE STUFF(S.description, PATINDEX('%<!%', S.description), PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description), (select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description , PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) " & _
"END " & _
" From PROJECT_TEST_PARAMS P " & _
" left outer join SYS_REF_TABLES S " & _
" On P.Ref_table=S.Table_name " & _
" where Project_ID=" & lProjectID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_PROJECT_TEST_PARAMS = rs
        rs.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_PROJECT_TEST_PARAMS"
            oErr.UserDesc = "Failed to get from PROJECT_TEST_PARAMS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns one row per test parameter per visible reference value of that parameter's reference
    ''' table. A parameter with no shown values in SYS_REF_VALUES produces no row. Rows are sorted
    ''' by parameter name, then value description.
    ''' </summary>
    Public Function Get_TEST_PARAMS_byTestID(ByRef oParams As cParams, ByVal lTestID As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = " Select p.*,code,description" & _
" from test_params t,project_test_params p,sys_ref_values s " & _
" Where t.param_id = p.ID " & _
" and t.test_id=" & lTestID & _
" and p.ref_table=s.table_code and s.Show_ind=1 " & _
" order by p.param_name,description "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_TEST_PARAMS_byTestID = rs
        rs.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_TEST_PARAMS_byTestID"
            oErr.UserDesc = "Failed to get from TEST_PARAMS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Adds a project test parameter. The name and reference table code are quoted with SqlText,
    ''' and Project_id is bare.
    ''' </summary>
    Public Sub Ins_PROJECT_TEST_PARAMS(ByRef oParams As cParams, ByRef VO As cTestParamsVO)
        On Error GoTo L0
        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into PROJECT_TEST_PARAMS (Param_Name,Project_ID,Ref_Table) values ('" & SqlText(VO.Parameter_Name) & "' ," & VO.Project_id & ",'" & SqlText(VO.Ref_table_code) & "' )"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_PROJECT_TEST_PARAMS"
            oErr.UserDesc = "Fail to insert into PROJECT_TEST_PARAMS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Sub
    ''' <summary>
    ''' Links the test case to each project parameter in the comma list sParamIDs that it is not
    ''' already linked to. Repeating a call adds nothing new. For example, with "4,5" and parameter
    ''' 4 already linked, only 5 is inserted.
    ''' </summary>
    Public Function Ins_TEST_PARAMS(ByRef oParams As cParams, ByVal lTestCaseID As Long, ByVal sParamIDs As String) As Long
        On Error GoTo L0
        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String
        SQL_QRY = " insert into TEST_PARAMS (Test_ID,Param_ID)" & _
"         select distinct " & lTestCaseID & ",ID" & _
"        from PROJECT_TEST_PARAMS" & _
"        where ID in (" & sParamIDs & ")" & _
"       and ID not in (select distinct param_id from TEST_PARAMS where Test_ID=" & lTestCaseID & ")"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_TEST_PARAMS"
            oErr.UserDesc = "Fail to copy TEST_PARAMS version view. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Copies parameter links from sourceTestID to newTestID, skipping parameters the new test
    ''' already has. sOnlyParams can limit the copy to a comma list of IDs.
    ''' </summary>
    Public Function Ins_Copied_TEST_PARAM(ByRef oParams As cParams, ByVal newTestID As Long, ByVal sourceTestID As Long, Optional ByVal lParamID As Long = 0, Optional ByVal sOnlyParams As String = "") As Long
        On Error GoTo L0

        Dim filedToCheck As String
        ' filedToCheck is either the column name Param_id or, when lParamID is above 0, that
        ' number as text. In the number case each source link row yields a row carrying the
        ' constant, and the not-in and only-params checks test the constant instead of the column.
        If lParamID > 0 Then
            filedToCheck = lParamID
        Else
            filedToCheck = "Param_id"
        End If
        Dim onlyParametersStr As String
        ' Left empty when sOnlyParams is empty, so no extra filter is added.
        If sOnlyParams <> "" Then
            onlyParametersStr = " and " & filedToCheck & " in (" & sOnlyParams & ")"
        End If
        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into TEST_PARAMS ( Test_id,Param_id)" &
"      select " & newTestID & "," & filedToCheck &
"    from TEST_PARAMS " &
"    where Test_ID=" & sourceTestID &
"    and " & filedToCheck & " not in (select Param_id from TEST_PARAMS where Test_ID=" & newTestID & ")" & onlyParametersStr

        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copied_TEST_PARAM"
            oErr.UserDesc = "Fail to copy test params. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Copies the non-deleted TEST_INSTANCE rows of sourceTestID to newTestID with new IDs. When
    ''' lParamID is above 0, every copy gets that parameter ID instead of its own.
    ''' </summary>
    Public Function Ins_Copied_TEST_INSTANCE(ByRef oParams As cParams, ByVal newTestID As Long, ByVal sourceTestID As Long, Optional ByVal lParamID As Long = 0) As Long
        On Error GoTo L0

        Dim filedToCheck As String
        If lParamID > 0 Then
            filedToCheck = lParamID
        Else
            filedToCheck = "Param_id"
        End If

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        ' New IDs are the table's current maximum ID plus the row number. For example, with
        ' maximum 100, three rows get 101, 102 and 103. The rows come from the same table, so the
        ' maximum is never NULL when there is anything to copy.
        Dim SQL_QRY As String = " insert into TEST_INSTANCE (ID, Test_id,Param_id,Instance_No,Param_Value)" & _
"     select (select max(ID) from TEST_INSTANCE) + row_number() over (order by ID), " & newTestID & "," & filedToCheck & ",Instance_No,Param_Value" & _
"    from TEST_INSTANCE" & _
"    where Test_ID=" & sourceTestID & _
"   and Status<>'DEL'" & _
"  group by  ID,Test_id,Param_id,Instance_No,Param_Value "

        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copied_TEST_INSTANCE"
            oErr.UserDesc = "Fail to copy defects version view. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Moves attachment version rows of type VO.obj_type from VO.Obj_id to newObjID in the view
    ''' versions listed in dependantVer, a comma list. Returns True when the statement ran.
    ''' </summary>
    Public Function Upd_Attachments_Ver_View_By_ObjID(ByRef oParams As cParams, ByRef VO As cViewVO, ByVal newObjID As Long, ByVal dependantVer As String) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "update ATTACHMENTS_VER_VIEW set  obj_id=" & newObjID & " Where obj_id = " & VO.Obj_id & " and view_version in (" & dependantVer & ") and obj_type='" & VO.obj_type & "'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Upd_Attachments_Ver_View_By_ObjID = True
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Attachments_Ver_View_By_ObjID"
            oErr.UserDesc = "Fail to update ATTACHMENTS_VER_VIEW. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns attachments linked to any object in the comma list sObjIDs for the given type and
    ''' view versions. Each row carries its version-view data and the owning object as Parent_id.
    ''' </summary>
    Public Function Get_Attachments_By_ObjId(ByRef oParams As cParams, ByVal sObjIDs As String, ByVal obj_type As String, ByVal verView As String, Optional ByVal bUniqeAttach As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim uniqueAttachStr As String
        ' With bUniqeAttach, attachments that any object outside the list also uses under the same
        ' type are dropped, so only attachments owned solely by these objects remain.
        If bUniqeAttach Then
            uniqueAttachStr = " and A.id not in " & _
  " (select distinct id from ATTACHMENTS_VER_VIEW " & _
  "  where obj_id not in (" & sObjIDs & ")" & _
  "  and obj_type='" & obj_type & "')"
        End If
        Dim SQL_QRY As String = " select A.*,V.Original_id,V.action_type , V.obj_id as Parent_id  " & _
" from ATTACHMENTS A , ATTACHMENTS_VER_VIEW V " & _
" where V.obj_id in (" & sObjIDs & ") and A.id=V.id " & _
" and V.obj_type='" & obj_type & "' and V.view_version in (" & verView & ")" & uniqueAttachStr
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_Attachments_By_ObjId = rs
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Attachments_By_ObjId"
            oErr.UserDesc = "Fail to Get from ATTACHMENTS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Inserts an attachment row and returns its ID. On failure it returns 0.
    ''' </summary>
    Public Function Ins_Attachments(ByRef oParams As cParams, ByRef VO As cATTACHMENTSVO, Optional ByVal SchemaName As String = "") As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        Dim rs1 As ADODB.Recordset
        rs1 = New ADODB.Recordset
        cmd.ActiveConnection = oParams.oConn
        Dim sSql1 As String
        Dim SQL_QRY As String = " insert into ATTACHMENTS ( Attach_name,Attach_path,Attach_type,Attach_description,Obj_id,Obj_type) values  (N'" & SqlText(VO.Attach_name) & "' ,'" & SqlText(VO.Attach_path) & "' ,'" & SqlText(VO.Attach_type) & "' ,N'" & SqlText(VO.Attach_description) & "' ," & VO.Obj_id & ",'" & SqlText(VO.obj_type) & "' )"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
        rs1.ActiveConnection = oParams.oConn
        ' The new ID is taken as the highest ATTACHMENTS ID stored for the same Obj_id, read right
        ' after the insert.
        sSql1 = "Select max(ID) as MAX_ID from ATTACHMENTS where Obj_id=" & VO.Obj_id
        rs1.Open(sSql1, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs1.ActiveConnection = Nothing
        Ins_Attachments = rs1.Fields("MAX_ID").Value
L0:
        If Err.Number Then
            Ins_Attachments = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Attachments"
            oErr.UserDesc = "Fail to insert into NOTIFICATIONS_ADMIN. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
        rs1 = Nothing
    End Function
    ''' <summary>
    ''' Inserts version-view rows into the table named by sTable from VO's ID, original ID, action
    ''' type, object and type. VO.Action_type and VO.obj_type are quoted without escaping.
    ''' </summary>
    Public Function Ins_By_Table_Ver_View(ByRef oParams As cParams, ByRef VO As cViewVO, ByVal sTable As String, Optional ByVal sVersions As String = "") As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        Dim SQL_QRY As String
        Dim sFrom As String
        ' Version numbers are looked up in DEFECTS_VER_VIEW for obj_type DEFECT and in
        ' OBJECTS_VER_VIEW for any other type.
        If VO.obj_type = "DEFECT" Then
            sFrom = "DEFECTS_VER_VIEW"
        Else
            sFrom = "OBJECTS_VER_VIEW"
        End If
        cmd.ActiveConnection = oParams.oConn
        ' With sVersions, one row is written for each listed version in which VO.Obj_id has a row
        ' in the source view, and VO.View_version is ignored. Without it, a single row uses
        ' VO.View_version.
        If sVersions <> "" Then
            SQL_QRY = " insert into " & sTable & " ( ID,View_Version, Original_id, Action_type,Obj_id,obj_type) select distinct  " & VO.ID & ", View_version ," & VO.Original_id & " ,'" & VO.Action_type & "'," & VO.Obj_id & ",'" & VO.obj_type & "' from " & sFrom & " where View_version in (" & sVersions & ") and id=" & VO.Obj_id
        Else
            SQL_QRY = " insert into " & sTable & " ( ID,View_Version, Original_id, Action_type,Obj_id,obj_type) values ( " & VO.ID & "," & VO.View_version & "," & VO.Original_id & " ,'" & VO.Action_type & "'," & VO.Obj_id & ",'" & VO.obj_type & "' )"
        End If
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            Ins_By_Table_Ver_View = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_By_Table_Ver_View"
            oErr.UserDesc = "Fail to insert into " & sTable & " . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Returns the steps with step_no above 0 for the objects in the comma list ObjID of the given
    ''' type, in step order. It includes creator and updater user names through outer joins, so
    ''' steps by unknown users still appear.
    ''' </summary>
    Public Function Get_Steps_By_ObjId(ByRef oParams As cParams, ByVal ObjID As String, ByVal obj_type As String) As ADODB.Recordset
        On Error GoTo L0

        Dim sConvDate As String
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        ' Updated_date is blanked whenever Updated_by is NULL, so a step never edited shows no
        ' update date even if the column holds one.
        sConvDate = " Updated_date = case  when S.Updated_by is Null then Null " & _
        " else S.Updated_date " & _
        " end "
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "select S.ID,S.Obj_id,S.Obj_type,S.step_no,S.Expected_res,S.Description,S.Sql_query,S.Step_command,S.Created_date,S.Created_by,S.Command_params,S.Updated_by," & sConvDate & ",U2.User_name as Created_by_name,U1.User_name as Updated_by_name  " & _
  " from STEPS S left outer join USERS U1  " & _
  " ON S.Updated_by=U1.ID " & _
  " left outer join USERS U2 " & _
  " ON U2.ID=S.Created_by " & _
  " where Obj_id in (" & ObjID & ") and obj_type = '" & obj_type & "' and step_no > 0 " & _
  " order by step_no"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Steps_By_ObjId = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Steps_By_ObjId"
            oErr.UserDesc = "Fail to Get from STEPS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Inserts a step and returns its ID, or 0 on failure. Text fields go through SqlText without
    ''' the N prefix, and Obj_id, Step_no and Created_by are bare.
    ''' </summary>
    Public Function Ins_Steps(ByRef oParams As cParams, ByRef VO As cSTEPSVO, Optional ByVal SchemaName As String = "") As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        Dim rs1 As ADODB.Recordset
        Dim sSql1 As String
        rs1 = New ADODB.Recordset
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into STEPS ( description,Expected_res,Obj_id,SQL_Query,step_command,obj_type, step_no, created_by,Command_params) values  ('" & SqlText(VO.Description) & "' ,'" & SqlText(VO.Expected_res) & "' ," & VO.Obj_id & " ,'" & SqlText(VO.SQL_Query) & "' ,'" & SqlText(VO.step_command) & "' ,'" & SqlText(VO.obj_type) & "' , " & VO.Step_no & ", " & VO.Created_by & ",'" & SqlText(VO.Command_params) & "' )"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
        ' The new ID is taken as the highest STEPS ID created by the same user, read right after
        ' the insert.
        sSql1 = "Select max(ID) as MAX_ID from STEPS  where created_by=" & VO.Created_by
        rs1.Open(sSql1, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs1.ActiveConnection = Nothing
        Ins_Steps = rs1.Fields("MAX_ID").Value
L0:
        If Err.Number Then
            Ins_Steps = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Steps"
            oErr.UserDesc = "Fail to insert into STEPS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
        rs1 = Nothing
    End Function
    ''' <summary>
    ''' Moves defect version rows from oldObjID to newObjID in the view versions listed in
    ''' dependantVer. Returns True when the statement ran.
    ''' </summary>
    Public Function Upd_Defects_Ver_View_By_ObjID(ByRef oParams As cParams, ByVal newObjID As Long, ByVal oldObjID As Long, ByVal dependantVer As String) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "update DEFECTS_VER_VIEW set  obj_id=" & newObjID & " Where Obj_id = " & oldObjID & " and view_version in (" & dependantVer & ")"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Upd_Defects_Ver_View_By_ObjID = True
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Defects_Ver_View_By_ObjID"
            oErr.UserDesc = "Fail to update DEFECTS_VER_VIEW. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Moves SOURCE_VER_VIEW rows of type VO.obj_type from VO.Obj_id to newObjID, in the single
    ''' version VO.View_version only.
    ''' </summary>
    Public Function Upd_Source_Ver_View_By_ObjID(ByRef oParams As cParams, ByRef VO As cViewVO, ByVal newObjID As Long) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "update SOURCE_VER_VIEW set  obj_id=" & newObjID & " Where Obj_id = " & VO.Obj_id & " and view_version=" & VO.View_version & " and obj_type='" & VO.obj_type & "'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Upd_Source_Ver_View_By_ObjID = True
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Source_Ver_View_By_ObjID"
            oErr.UserDesc = "Fail to update SOURCE_VER_VIEW. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Gives the new object the same shortcut the user has on the old one in this project. If the
    ''' user has no shortcut on lObjectID, nothing is inserted and the function still returns True.
    ''' </summary>
    Public Function Ins_Copy_User_Shortcut(ByRef oParams As cParams, ByVal lProjectID As Long, ByVal lUserID As Long, ByVal lObjectID As Long, ByVal sObjectType As String, ByVal lNewObjectID As Long) As Boolean
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = "INSERT INTO USER_SHORTCUT (Proj_id, user_id, Obj_id, Obj_type) select " & lProjectID & "," & lUserID & "," & lNewObjectID & ",'" & sObjectType & "' from USER_SHORTCUT " & _
" where Proj_id=" & lProjectID & " and user_id=" & lUserID & " and Obj_id=" & lObjectID & " and Obj_type='" & sObjectType & "'"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
        Ins_Copy_User_Shortcut = True

L0:
        If Err.Number Then
            Ins_Copy_User_Shortcut = False
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Copy_User_Shortcut"
            oErr.UserDesc = "Failed to copy and insert into USER_SHORTCUT. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Points test executions at newTestID instead of oldTestID and resets their Status to
    ''' 'NO_RUN'. Only executions belonging to T_EXEC objects that are active, not deleted or
    ''' linked, in the listed view versions are changed.
    ''' </summary>
    Public Function Upd_Test_Exec_TestCase_By_TestCase(ByRef oParams As cParams, ByVal oldTestID As Long, ByVal newTestID As Long, ByVal dependantVer As String) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " update TEST_EXEC " & _
" set test_case_id = " & newTestID & " , Status='NO_RUN'" & _
" where test_exec_id in " & _
"   (select distinct O.id from OBJECTS O,OBJECTS_VER_VIEW V" & _
"    Where o.id=v.id and o.obj_type='T_EXEC' and v.view_version in (" & dependantVer & ") and v.action_type<>'LINK' and v.action_type<>'DEL') and test_case_id=" & oldTestID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Upd_Test_Exec_TestCase_By_TestCase = True
        rs.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Test_Exec_TestCase_By_TestCase"
            oErr.UserDesc = "Fail to update TEST_EXEC number. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns OBJECT_RELATIONS rows for an object key, with empty placeholder columns ObjType
    ''' through Target_Prefix added to each row.
    ''' </summary>
    Public Function Get_Object_Relations_By_ObjectKey(ByRef oParams As cParams, ByVal sObjKey As String, Optional ByVal bAsSource As Boolean = True, Optional bBoth As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "SELECT *, '' as ObjType, '' as Name , " & _
"'' as Project_name , '' as Obj_version_str ,'' as Parent_original_id, " & _
"'' As Source_Prefix, '' As Target_Prefix  " & _
"FROM OBJECT_RELATIONS "
        ' bBoth takes precedence and matches the key on either side. Otherwise bAsSource chooses
        ' between matching Obj_Source and matching Obj_Target. sObjKey is quoted without escaping.
        If Not bBoth Then
            If bAsSource Then
                SQL_QRY = SQL_QRY & " WHERE Obj_Source='" & sObjKey & "'"
            Else
                SQL_QRY = SQL_QRY & " WHERE Obj_Target='" & sObjKey & "'"
            End If
        Else
            SQL_QRY = SQL_QRY & " WHERE (Obj_Source='" & sObjKey & "' " & _
                                       " OR Obj_Target='" & sObjKey & "')"
        End If
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Object_Relations_By_ObjectKey = rs
        rs.ActiveConnection = Nothing
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_Relations_By_ObjectKey"
            oErr.UserDesc = "Failed to get object relations. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Adds a relation between two object keys. Text goes through SqlText and iScore is bare.
    ''' Returns True on success and False after pushing any error.
    ''' </summary>
    Public Function Ins_Object_Relations(ByRef oParams As cParams, ByVal sSource As String, ByVal sTarget As String, ByVal sLinkType As String, ByVal sComment As String, ByVal iScore As Integer) As Boolean
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = "INSERT INTO OBJECT_RELATIONS ( Obj_Source, Obj_Target, Link_Type, Comment,Score) VALUES ('" & SqlText(sSource) & "','" & SqlText(sTarget) & "','" & SqlText(sLinkType) & "','" & SqlText(sComment) & "'," & iScore & ")"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
        Ins_Object_Relations = True
L0:
        If Err.Number Then
            Ins_Object_Relations = False
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Object_Relations"
            oErr.UserDesc = "Failed to insert into OBJECT_RELATIONS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Returns the users to notify for workflow steps, with email, item and object type. The first
    ''' part takes notifications addressed to single users. The second expands notifications
    ''' addressed to anything other than USER by treating notif_id as a group and listing that
    ''' group's members in lProjectID.
    ''' </summary>
    Public Function Get_All_WORKFLOW_NOTIF_UsersIDs(ByRef oParams As cParams, ByVal lProjectID As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' Only the group branch filters by lProjectID. UNION removes duplicate rows, so a user
        ' reached both directly and through a group appears once per distinct combination of
        ' values.
        Dim SQL_QRY As String = " select distinct W.PF_ID,W.Notif_id as User_ID ,U.User_email,W.Item_id,S.Obj_type from WORKFLOW_NOTIF W , USERS U , PROCESS_FLOW P , SCREEN_CONTROLS S " & _
" where W.Notif_type='USER'" & _
" and U.ID=W.Notif_id " & _
" and W.PF_ID=P.ID " & _
" and P.Ctrl_id=S.ID " & _
" union " & _
" select distinct w.PF_ID , p.User_ID ,u.user_email,W.Item_id,S.Obj_type " & _
" from WORKFLOW_NOTIF W,PROJECT_USERS P, USERS U , PROCESS_FLOW F , SCREEN_CONTROLS S " & _
" where p.project_id=" & lProjectID & " and p.group_id=w.notif_id " & _
" and w.notif_type<>'USER' and u.id=p.user_id " & _
" and W.PF_ID=F.ID " & _
" and F.Ctrl_id=S.ID "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_All_WORKFLOW_NOTIF_UsersIDs = rs

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_All_WORKFLOW_NOTIF"
            oErr.UserDesc = "Fail to Get from WORKFLOW_NOTIF. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the workflow transitions a group may perform, each with its form, control, from and
    ''' to values and ID, sorted by control and target value. Only rows with permission = 1 are
    ''' included.
    ''' </summary>
    Public Function Get_Process_Flow_Params_By_Group(ByRef oParams As cParams, ByVal group_id As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "select frm_name,control_name,from_val, to_val, entity_id, assign_id, obj_type ,f.Transition_name,f.id as PF_ID " & _
" from groups as g, group_process_flow as p, screen_controls s, process_flow f " & _
" where g.id=p.group_id and  p.process_flow_id = f.id and  f.ctrl_id=s.id and p.group_id = " & group_id & " and p.permission=1 order by control_name,to_val"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Process_Flow_Params_By_Group = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Process_Flow_Params_By_Group"
            oErr.UserDesc = "Fail to get process flow data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Inserts an object and returns its new ID, or 0 on failure. Name and description use N'...'
    ''' with SqlText, dates come from Format_Date, and numbers, including Obj_version and
    ''' pinEdit_Ind, are placed bare.
    ''' </summary>
    Public Function Ins_Objects(ByRef oParams As cParams, ByRef VO As cObjectVO, Optional ByVal SchemaName As String = "") As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        Dim rs1 As ADODB.Recordset
        rs1 = New ADODB.Recordset
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into OBJECTS ( Obj_name,Obj_status,Obj_type,Obj_Version,  obj_description,Due_date,Start_date, Lock_user,obj_priority,Obj_category,Created_by,project_id, obj_comment,assigned_to,obj_ver_release,obj_ver_build,Version_label,Effort_estimation,Earned_value,CS1,CS2,CS3,CS4,CS5,CS6,CS7,CS8,CS9,CS10,CS11,CS12,CS13,CS14,CS15,Obj_order,PF_parent,Notif_Parent,pinEdit_Ind) values  (N'" & SqlText(VO.obj_name) & "' ,'" & SqlText(VO.obj_status) & "' ,'" & SqlText(VO.obj_type) & "' ," & VO.Obj_version & " ,N'" & SqlText(VO.Obj_description) & "' , " & oFuncs.Format_Date(oParams, VO.Due_date, "") & " , " & oFuncs.Format_Date(oParams, VO.Start_date, "") & " ," & VO.lock_user & ",'" & SqlText(VO.obj_priority) & "' ,'" & SqlText(VO.Obj_category) & "' ," & VO.Created_by & " ," & VO.Project_id & ",'" & SqlText(VO.Obj_comment) & "'," & VO.Assigned_to & "," & VO.Obj_ver_release & "," & VO.Obj_ver_build & ",'" & SqlText(VO.Version_label) & "'," & VO.Effort_estimation & "," & VO.Earned_value
        SQL_QRY = SQL_QRY & ",'" & SqlText(VO.CS1) & "','" & SqlText(VO.CS2) & "','" & SqlText(VO.CS3) & "','" & SqlText(VO.CS4) & "','" & SqlText(VO.CS5) & "','" & SqlText(VO.CS6) & "','" & SqlText(VO.CS7) & "', " & oFuncs.Format_Date(oParams, VO.CS8, "") & " , " & oFuncs.Format_Date(oParams, VO.CS9, "") & " ,'" & SqlText(VO.CS10) & "','" & SqlText(VO.CS11) & "','" & SqlText(VO.CS12) & "','" & SqlText(VO.CS13) & "','" & SqlText(VO.CS14) & "','" & SqlText(VO.CS15) & "'," & VO.Obj_order & "," & VO.PF_Parent & "," & VO.Notif_Parent & "," & VO.pinEdit_Ind & ")"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        ' Ins_Objects briefly holds the creator ID with its sign removed, so -12 becomes 12. That
        ' value is the creator filter for the ID lookup that follows.
        Ins_Objects = VO.Created_by
        If Ins_Objects < 0 Then Ins_Objects = Ins_Objects * -1
        ' The new ID is taken as the highest OBJECTS ID created by that user, read right after the
        ' insert.
        Dim sSql1 As String = "Select max(ID) as MAX_ID from OBJECTS where created_by=" & Ins_Objects
        rs1.Open(sSql1, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        cmd.ActiveConnection = Nothing
        rs1.ActiveConnection = Nothing
        Ins_Objects = rs1.Fields("MAX_ID").Value
L0:
        If Err.Number Then
            Ins_Objects = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Objects"
            oErr.UserDesc = "Fail to insert into OBJECTS. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
        rs1 = Nothing
    End Function
    ''' <summary>
    ''' Adds a cycle number to an execution set. The Long result is 0 on failure.
    ''' </summary>
    Public Function Ins_Test_Exec_Cycle(ByRef oParams As cParams, ByVal execSetID As Long, ByVal Cycle_number As Long) As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String = " insert into TEST_EXEC_CYCLE(execution_set_id,cycle_number ) values  (" & execSetID & " ," & Cycle_number & ")"
        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            Ins_Test_Exec_Cycle = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Test_Exec_Cycle"
            oErr.UserDesc = "Fail to insert into TEST_EXEC_CYCLE. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Returns the original_id recorded in the version view for ObjID, or 0 when ObjID has no
    ''' version row. If several differ, the first row read is used.
    ''' </summary>
    Public Function Get_Objects_Ver_View_OriginalID(ByRef oParams As cParams, ByVal ObjID As Long) As Long
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " select distinct Original_id " & _
"  from OBJECTS_VER_VIEW " & _
" where id=" & ObjID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        If rs.RecordCount > 0 Then
            Get_Objects_Ver_View_OriginalID = rs.Fields("Original_id").Value
        End If
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Objects_Ver_View_OriginalID"
            oErr.UserDesc = "Fail to Get item original id from OBJECTS_VER_VIEW . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Inserts one OBJECTS_VER_VIEW row built from VO.
    ''' </summary>
    Public Function Ins_Objects_Ver_View(ByRef oParams As cParams, ByRef VO As cViewVO, Optional ByVal parentID As Long = 0) As Long
        On Error GoTo L0

        Dim cmd As ADODB.Command
        cmd = New ADODB.Command
        cmd.ActiveConnection = oParams.oConn
        Dim SQL_QRY As String
        ' With parentID, the row is written only if the parent original has a non-deleted row in
        ' VO.View_version. The select is filtered to that one version, so DISTINCT yields at most
        ' one row, and none when the parent is absent or deleted there.
        If parentID > 0 Then
            SQL_QRY = " insert into OBJECTS_VER_VIEW ( ID,View_Version, Original_id, Action_type,Parent_original_id)" & _
" select distinct  " & VO.ID & ", View_Version ," & VO.Original_id & " ,'" & VO.Action_type & "'," & VO.Parent_original_id & "" & _
"  from OBJECTS_VER_VIEW  " & _
" where original_id=" & parentID & _
" and view_version=" & VO.View_version & _
" and action_type<>'DEL'"
        Else
            SQL_QRY = " insert into OBJECTS_VER_VIEW ( ID,View_Version, Original_id, Action_type,Parent_original_id) values  (" & VO.ID & "," & VO.View_version & "," & VO.Original_id & " ,'" & VO.Action_type & "'," & VO.Parent_original_id & " )"
        End If


        cmd.CommandText = SQL_QRY
        cmd.Execute()
        cmd.ActiveConnection = Nothing
L0:
        If Err.Number Then
            Ins_Objects_Ver_View = Nothing
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Ins_Objects_Ver_View"
            oErr.UserDesc = "Fail to insert into OBJECTS_VER_VIEW. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        cmd = Nothing
    End Function
    ''' <summary>
    ''' Renames the version-view row VO.ID in VO.View_version to NewID and sets its action type.
    ''' Rows marked DEL are left untouched.
    ''' </summary>
    Public Function Upd_Objects_Ver_View_ByPK(ByRef oParams As cParams, ByRef VO As cViewVO, ByVal NewID As Long) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        Dim sAction As String
        ' A LINK row keeps LINK as its action type. Any other row takes VO.Action_type, which is
        ' quoted without escaping.
        sAction = " Action_type=case when Action_type='LINK' then 'LINK' Else '" & VO.Action_type & "' End "
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "update OBJECTS_VER_VIEW set " & sAction & ",ID=" & NewID & " Where ID = " & VO.ID & " and view_version=" & VO.View_version & " and Action_type<>'DEL'"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Upd_Objects_Ver_View_ByPK = True
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_Objects_Ver_View_ByPK"
            oErr.UserDesc = "Fail to update OBJECTS_VER_VIEW. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' With a project ID above 0, returns workflow assignments for the project's transitions, with
    ''' their form and object type, optionally limited to one assignee. With lProjectID 0 or less,
    ''' it only lists WORKFLOW_ASSIGN rows for assign_id, for example to test whether any exist.
    ''' </summary>
    Public Function Get_Workflow_Assign_By_ProjID_AssignID(ByRef oParams As cParams, ByVal lProjectID As Long, ByVal assign_id As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        If lProjectID > 0 Then
            SQL_QRY = "SELECT w.Item_id,w.Assign_id,p.id,p.From_val,p.To_val,s.frm_name,s.Entity_id,s.obj_type FROM process_flow p, WORKFLOW_ASSIGN w , screen_controls s Where p.proj_id=" & lProjectID & " And p.id=w.PF_ID " & " And p.Ctrl_id=s.id "
            If assign_id > 0 Then SQL_QRY = SQL_QRY & " And w.Assign_id=" & assign_id
        Else
            SQL_QRY = "SELECT Assign_id FROM WORKFLOW_ASSIGN  where Assign_id=" & assign_id
        End If
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Workflow_Assign_By_ProjID_AssignID = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Workflow_Assign_By_ProjID_AssignID"
            oErr.UserDesc = "Fail to Get from work flow special . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the lock_user value of the OBJECTS row with ID m_ObjID. If no row exists, the field
    ''' read raises an error and the function returns 0 after the error is pushed.
    ''' </summary>
    Public Function Get_Lock_Status(ByRef oParams As cParams, ByVal m_ObjID As String) As Integer
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "SELECT * FROM OBJECTS WHERE ID=" & m_ObjID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Lock_Status = rs.Fields("lock_user").Value
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Obj_Type_Data"
            oErr.UserDesc = "Failed to get obj tye data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns every object type with its tab definitions, one row per tab, ordered by type and tab
    ''' order. Types without tabs are left out by the inner join.
    ''' </summary>
    Public Function Get_Obj_Type_Data(ByRef oParams As cParams) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " select o.obj_type,o.Default_Desc, o.User_Prefix, tab_name,tab_order,Edit_type , " & _
" lock_image_id,unlock_image_id,system_lock_image_id, " & _
" default_entity, ref_category, ref_status,o.is_activity " & _
" from obj_type o , obj_type_tabs t " & _
" Where o.Obj_type = t.Obj_type  " & _
" order by  o.obj_type,tab_order "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Obj_Type_Data = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Obj_Type_Data"
            oErr.UserDesc = "Failed to get obj tye data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns ITEM_DATA rows with a constant IsSelected column, a display text for the reference
    ''' table and a Custom or System label. Optional flags narrow the result to filter, history or
    ''' custom fields and to a list of projects.
    ''' </summary>
    Public Function Get_All_Item_Data(ByRef oParams As cParams, Optional ByVal onlyFilter As Boolean = False, Optional ByVal onlyHistory As Boolean = False, Optional ByVal onlyCustomFields As Boolean = False, Optional ByVal sProjectIDs As String = "", Optional ByVal noIsSelected As Boolean = False) As ADODB.Recordset
        On Error GoTo L0
        Dim sWhere As String
        Dim Table_description As String
        Dim Field_type As String
        Dim isSelectedStr As String
        Dim sProjectConstrain As String

        ' IsSelected is the same literal on every row, 'No' when noIsSelected is True and 'Yes'
        ' otherwise.
        If noIsSelected Then
            isSelectedStr = " 'No' as IsSelected "
        Else
            isSelectedStr = " 'Yes' as IsSelected "
        End If

        ' Uses the same <!code!> replacement as Get_PROJECT_TEST_PARAMS to build Table_description
        ' from SYS_REF_TABLES.
        Table_description = " Table_description = " & _
"CASE PATINDEX('%<!%', ISNULL(S.description,'')) WHEN 0 THEN ISNULL(S.description,'') " & _
"ELSE STUFF(S.description, PATINDEX('%<!%', S.description), PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description), (select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description , PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) " & _
"END "

        Field_type = " Field_type = " & _
"CASE Is_custom  WHEN 1 THEN 'Custom'  ELSE 'System' END"
        ' Each flag adds its condition with WHERE if it is the first and AND otherwise. For
        ' example, onlyFilter and onlyCustomFields together give " where IsFilter=1  and
        ' Is_custom=1 ".
        If onlyFilter Then sWhere = " where IsFilter=1 "
        If onlyHistory Then
            If sWhere = "" Then
                sWhere = " where IsHistory=1 "
            Else
                sWhere = sWhere & " and IsHistory=1"
            End If
        End If
        If onlyCustomFields Then
            If sWhere = "" Then
                sWhere = " where Is_custom=1 "
            Else
                sWhere = sWhere & " and Is_custom=1 "
            End If
        End If

        ' sProjectIDs is a comma list and is joined the same way. For example, "0,3" on its own
        ' gives " where project_id in (0,3)".
        If sProjectIDs <> "" Then
            If sWhere = "" Then
                sProjectConstrain = " where project_id in (" & sProjectIDs & ")"
            Else
                sProjectConstrain = " and project_id in (" & sProjectIDs & ")"
            End If

        End If

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        SQL_QRY = "SELECT D.* ," & isSelectedStr & "," & Table_description & "," & Field_type & " from ITEM_DATA D " & _
            " left outer join SYS_REF_TABLES S " & _
            " ON D.Ref_table=S.Table_name " & sWhere & sProjectConstrain
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_All_Item_Data = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_All_Item_Data"
            oErr.UserDesc = "Fail to Get items data. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns default-creation rows in type and child order, for one object type or, when objType
    ''' is empty, for all types.
    ''' </summary>
    Public Function Get_Obj_Type_Default_Creation(ByRef oParams As cParams, Optional ByVal objType As String = "") As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim constrainStr As String
        If objType <> "" Then constrainStr = " where obj_type='" & objType & "'"
        Dim SQL_QRY As String
        SQL_QRY = "select *  from OBJ_TYPE_DEFAULT_CREATION " & constrainStr & " order by obj_type,child_order "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Obj_Type_Default_Creation = rs
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Obj_Type_Default_Creation"
            oErr.UserDesc = "Fail to Get from OBJ_TYPE_DEFAULT_CREATION. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the templates for a project and object type, or every template row when
    ''' bGetAllTemplates is True. In that case both other arguments are ignored.
    ''' </summary>
    Public Function Get_Template(ByRef oParams As cParams, ByVal lProjectID As Long, ByVal sObjectType As String, Optional ByVal bGetAllTemplates As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        If bGetAllTemplates Then
            SQL_QRY = " SELECT * FROM OBJ_TYPE_TEMPLATE "
        Else
            SQL_QRY = " SELECT *  FROM OBJ_TYPE_TEMPLATE  WHERE (Proj_id=" & lProjectID & ")" & "  AND (Obj_type='" & sObjectType & "')"
        End If
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_Template = rs
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Template"
            oErr.UserDesc = "Failed to Get details from OBJ_TYPE_TEMPLATE table. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns every version-view row that shares ObjID's original_id in the listed view versions,
    ''' ordered by version, so one object can be traced across versions.
    ''' </summary>
    Public Function Get_Objects_Ver_View_ByID(ByRef oParams As cParams, ByVal ObjID As Long, ByVal sViewVer As String, Optional ByVal bGetParentID As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        Dim s As String
        s = ""
        ' Parent_id is the version row of the parent original in the same version. Both it and the
        ' original_id subquery must yield at most one value, or SQL Server raises a subquery
        ' error.
        If bGetParentID Then
            s = ",Parent_id=(select distinct V1.ID from OBJECTS_VER_VIEW V1 " & _
" where V1.Original_id=V.Parent_original_id" & _
" and V1.View_version=V.View_version) "
        End If
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " select V.* " & s & " from  OBJECTS_VER_VIEW V " & _
" where V.original_id=  " & _
" ( select distinct original_id from OBJECTS_VER_VIEW where id=" & ObjID & ")" & _
" and V.view_version in (" & sViewVer & ")" & _
" order by view_version "
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_Objects_Ver_View_ByID = rs

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Objects_Ver_View_ByID"
            oErr.UserDesc = "Fail to Get from OBJECTS_VER_VIEW . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns reference values ordered by table, item order and description. Unless bGetAll is
    ''' True, only rows with Show_ind = 1 are returned.
    ''' </summary>
    Public Function GetAll_Sys_Ref_Values(ByRef oParams As cParams, Optional ByVal bGetAll As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        Dim sCons As String
        rs = New ADODB.Recordset
        If Not bGetAll Then sCons = " where Show_ind=1 "
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' description goes through the same <!code!> replacement used for table descriptions, so a
        ' value can embed the description of a REF_OBJ_TYPE code.
        Dim SQL_QRY As String = "SELECT S.table_code, S.ref_language, S.code, S.Is_default, S.User_def_code, S.Updated_date, S.Show_ind, S.is_complete, S.is_active, S.Item_Order,S.Is_freeze,S.Earned_value, " & _
" description=" & _
"CASE PATINDEX('%<!%', ISNULL(S.description,'')) WHEN 0 THEN ISNULL(S.description,'') " & _
"ELSE  STUFF(S.description, PATINDEX('%<!%', S.description), PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description), (select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description , PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) " & _
"END " & _
" FROM SYS_REF_VALUES S " & sCons & " order by table_code,item_order,description"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        GetAll_Sys_Ref_Values = rs

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetAll_Sys_Ref_Values"
            oErr.UserDesc = "Fail to Get from SYS_REF_VALUES. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns the USERS row with ID lID, as a disconnected recordset that is empty when no user
    ''' matches.
    ''' </summary>
    Public Function Get_USERS_byPK(ByRef oParams As cParams, ByVal lID As Long) As ADODB.Recordset
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = " SELECT U.*  FROM USERS U  WHERE ID=" & lID
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_USERS_byPK = rs

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_USERS_byPK"
            oErr.UserDesc = "Failed to Get details from USERS table. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Runs a query supplied by the caller and returns its total_objects column from the first row.
    ''' The query must alias a column with that name and return at least one row, or an error is
    ''' pushed and 0 is returned.
    ''' </summary>
    Public Function Get_Object_Path_RecordCount(ByRef oParams As cParams, ByVal sqlQry As String) As Integer
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sqlQry, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_Object_Path_RecordCount = rs.Fields("total_objects").Value

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_Path_RecordCount"
            oErr.UserDesc = "SQL query is:" & vbCrLf & sqlQry
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns treeview nodes from the listed view versions, with a display prefix, status, version
    ''' action and two counts of workflow permission for the current user group. Object types, ID
    ''' lists, deleted rows and HEAD_VER rows can be filtered by the optional arguments.
    ''' </summary>
    Public Function Get_Treeview_Nodes(ByRef oParams As cParams, ByVal sVersions As String, Optional ByVal sObjTypes As String = "", Optional ByVal bGetDeleted As Boolean = False, Optional ByVal sSelect As String = "", Optional ByVal sTreeview_Type As String = "GENERAL", Optional ByVal sIDList As String = "", Optional ByVal bIncludeHead As Boolean = False) As ADODB.Recordset
        On Error GoTo L0

        Dim sFrozenGroupSubQuery As String
        Dim rs As ADODB.Recordset
        Dim sWhere As String
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        Dim sSelectClause As String
        ' FreezedCount and UnFreezedCount count this group's process-flow rights with permission 0
        ' and 1 on transitions leaving the object's current status. Only statuses whose reference
        ' value has Is_freeze = 1 are counted, so both are 0 for other statuses. The group comes
        ' from oParams.gUserGroup.
        sFrozenGroupSubQuery = ",(select count(g.permission) from screen_controls s,process_flow p ,group_process_flow g,sys_ref_values r where s.obj_type=O.Obj_type and s.show_processflow=1 and s.id=p.ctrl_id and from_val=O.Obj_status and g.Process_flow_id=p.id and group_id=" & oParams.gUserGroup & " and s.ref_table=r.table_code and r.code=O.Obj_status and r.Is_freeze=1 and g.permission=0) as FreezedCount " & _
                           ",(select count(g.permission) from screen_controls s,process_flow p ,group_process_flow g,sys_ref_values r where s.obj_type=O.Obj_type and s.show_processflow=1 and s.id=p.ctrl_id and from_val=O.Obj_status and g.Process_flow_id=p.id and group_id=" & oParams.gUserGroup & " and s.ref_table=r.table_code and r.code=O.Obj_status and r.Is_freeze=1 and g.permission=1) as UnFreezedCount "
        ' bGetDeleted returns only rows with version action DEL. Otherwise deleted objects and DEL
        ' rows are excluded, and HEAD_VER rows are excluded too unless bIncludeHead is True.
        If bGetDeleted Then
            sWhere = "V.action_type = 'DEL'"
        Else
            sWhere = "O.obj_status <> 'DEL' AND V.action_type <> 'DEL'"
            If Not bIncludeHead Then
                sWhere = sWhere & " AND V.action_type <>'HEAD_VER'"
            End If
        End If
        ' User_Prefix is the object key when the type's prefix is empty, and otherwise the prefix,
        ' a dash and the object ID. For example, prefix AB and ID 42 give AB-42. A custom sSelect
        ' replaces the column list from oFuncs and adds Text_Color and Is_Bold.
        If sSelect = "" Then
            sSelectClause = "SELECT User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END, O.Obj_status,V.Parent_original_id, V.action_type, " & oFuncs.Set_Select_QRY_For_Treeview(sTreeview_Type)
        Else
            sSelectClause = "SELECT User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END, O.Obj_status, V.action_type, O.Text_Color,O.Is_Bold," & sSelect
        End If
        ' V2 must be the parent original's row in one of the listed versions. A node whose parent
        ' has no row in sVersions is therefore left out.
        SQL_QRY = sSelectClause & sFrozenGroupSubQuery & _
" FROM OBJECTS O, OBJECTS_VER_VIEW V, OBJECTS_VER_VIEW V2, OBJECTS O1, OBJECTS O2, OBJ_TYPE T" & _
" WHERE " & sWhere & _
" AND O.ID=V.ID AND V.view_version IN (" & sVersions & ")" & _
" AND O1.ID = V.Original_id AND V2.original_id = V.parent_original_id AND V2.view_version IN (" & sVersions & ")" & _
" AND O2.ID = V2.ID AND T.obj_type = O.obj_type"
        If sObjTypes <> "" Then SQL_QRY = SQL_QRY & " AND O.obj_type IN (" & sObjTypes & ")"
        If sIDList <> "" Then SQL_QRY = SQL_QRY & " AND O.ID IN (" & sIDList & ")"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_Treeview_Nodes = rs
L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Treeview_Nodes"
            oErr.UserDesc = "Failed to get treeview nodes. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Sets a Unicode description on the OBJECT_TEMP copy, but only while the OBJECTS row has
    ''' pinEdit_Ind = 1.
    ''' </summary>
    Public Sub Upd_OBJECT_TEMP_Description(ByRef oParams As cParams, ByVal lID As Long, ByVal sDescription As String)
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String
        ' When pinEdit_Ind is not 1, the subquery yields no row, the ID comparison with NULL
        ' matches nothing, and the update changes no rows without raising an error.
        SQL_QRY = "update OBJECT_TEMP set  Obj_description=N'" & SqlText(sDescription) & "' where ID =" & lID & " and id =(select id from objects where id=" & lID & " and pinEdit_Ind=1)"
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_OBJECT_TEMP_Description"
            oErr.UserDesc = "Fail to update OBJECT_TEMP . SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Sets pinEdit_Ind on one object. Leaving out the value clears it to 0, which also stops
    ''' Upd_OBJECT_TEMP_Description from writing to that object's temp copy.
    ''' </summary>
    Public Sub Upd_OBJECTS_pinEditInd(ByRef oParams As cParams, ByVal Obj_id As Long, Optional ByVal pinEditInd As Long = 0)
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim SQL_QRY As String = "update objects  set pinEdit_Ind = " & pinEditInd & " where ID =" & Obj_id
        rs.Open(SQL_QRY, oParams.oConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing

L0:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Upd_OBJECTS_pinEditInd"
            oErr.UserDesc = "Fail to update lock user number. SQL query is:" & vbCrLf & SQL_QRY
            oErr.Time = Now()
            oErr.Push()
        End If
        rs = Nothing
    End Sub
End Class
