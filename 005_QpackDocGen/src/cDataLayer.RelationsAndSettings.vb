Imports System.Runtime.InteropServices


Partial Class cDataLayer

    ''' <summary>
    ''' Returns parameter history rows, each with the description of its reference value, as a
    ''' disconnected recordset. sIDs is pasted straight into an IN list, so it must already be valid
    ''' SQL list text such as "3,5". bIDAsExceID picks the column that sIDs is matched against. On
    ''' any error the function returns Nothing, and one entry is pushed onto oErr.
    ''' </summary>
    Public Function Get_TEST_RUN_PARAMS_HISTORY(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sIDs As String, ByVal bIDAsExceID As Boolean) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim sQry As String
        ' In this branch sIDs are matched against TEST_EXEC.Test_Exec_id. All joins are inner
        ' joins, so a history row appears only when its Param_Value matches a code in the
        ' reference table that its parameter names.
        If bIDAsExceID Then
            sQry = " select S.description,H.Test_Run_Case_ID " & _
        ",P.Param_Name  from TEST_EXEC E " & _
        ",TEST_RUN_CASES C " & _
        ", TEST_RUN_PARAMS_HISTORY H" & _
         ",  SYS_REF_VALUES S" & _
          ",PROJECT_TEST_PARAMS P " & _
        " where E.Test_Exec_id in (" & sIDs & ") and E.ID=C.ExecutionSet_id " & _
        " and H.Test_Run_Case_ID=C.ID " & _
         " and H.Param_ID=P.ID " & _
          " and P.Ref_table=S.table_code " & _
         " and S.code=H.Param_Value "
        Else
            ' In this branch sIDs are matched against Test_case_id, and C.ExecutionSet_id is added
            ' so rows from different executions of one case can be told apart. The columns come in
            ' a different order than in the other branch, so read them by name.
            sQry = " select S.description,C.ExecutionSet_id" & _
            ",P.Param_Name,H.Test_Run_Case_ID " & _
                    " from TEST_EXEC E" & _
                    " ,TEST_RUN_CASES C ," & _
                    " TEST_RUN_PARAMS_HISTORY H," & _
                    "  SYS_REF_VALUES S," & _
                    "PROJECT_TEST_PARAMS P " & _
                    " where E.Test_case_id in ( " & sIDs & ")" & _
                    " and E.ID=C.ExecutionSet_id " & _
                    " and H.Test_Run_Case_ID=C.ID " & _
                    " and H.Param_ID=P.ID " & _
                    " and P.Ref_table=S.table_code " & _
                    " and S.code=H.Param_Value "
        End If
        ' The recordset is opened client-side. Clearing ActiveConnection on the next line leaves a
        ' disconnected recordset that the caller can still read after the connection is reused or
        ' closed.
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        ' This is assigned only after the disconnect. If Open or the disconnect raises an error,
        ' control jumps to the handler first and the function returns Nothing.
        Get_TEST_RUN_PARAMS_HISTORY = rs
' Success falls through into this label too. Err.Number is 0 then, so nothing is pushed.
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1 is treated as a custom message raised by the system, so no exception
            ' stack or target site is read. Trace is not declared in this method.
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_TEST_RUN_PARAMS_HISTORY"
            ' The full SQL text goes into UserDesc, so the logged entry shows the exact IDs that
            ' were pasted in.
            oErr.UserDesc = "Fail to Get from TEST_RUN_PARAMS_HISTORY. SQL query is:" & vbNewLine & sQry

            oErr.Time = Now
            oErr.Push()
        End If
        ' This releases only the local variable. The recordset returned as the function result is
        ' still held by the caller.
        rs = Nothing
    End Function
    ''' <summary>
    ''' Returns test parameters with a readable description of their reference table. A positive
    ''' lProjectID limits the rows to that project. With the default 0, or any negative value,
    ''' parameters of every project are returned.
    ''' </summary>
    Public Function Get_PROJECT_TEST_PARAMS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, Optional ByVal lProjectID As Long = 0) As ADODB.Recordset
      Dim  sConQry As String
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass

        ' When no project is given, sConQry stays Nothing. VB concatenates Nothing as an empty
        ' string, so the query simply has no WHERE clause.
        If lProjectID > 0 Then sConQry = " where Project_ID=" & lProjectID
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim sQry As String
        ' ref_table_desc replaces the first "<!code!>" marker in S.description with that code's
        ' REF_OBJ_TYPE description. For "Select <!REQ!> item", "<!" is at 8 and "!>" is at 13.
        ' STUFF removes 13+2-8=7 characters from position 8, and SUBSTRING takes 13-8-2=3
        ' characters from position 10, giving "REQ". With no marker, the description is used
        ' unchanged, and it becomes '' when the left join finds no SYS_REF_TABLES row.
        sQry = "SELECT P.*," & _
               "ref_table_desc= " & _
 " CASE PATINDEX('%<!%', ISNULL(S.description,'')) WHEN 0" & _
 " THEN ISNULL(S.description,'') ELSE STUFF(S.description," & _
 " PATINDEX('%<!%', S.description), PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description)," & _
 " (select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description ," & _
 " PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) END " & _
                " From PROJECT_TEST_PARAMS P " & _
                " left outer join SYS_REF_TABLES S " & _
                " On P.Ref_table=S.Table_name " & sConQry
        ' In this method the result is assigned before the disconnect. An error raised while
        ' disconnecting therefore still returns the recordset, and an oErr entry is pushed as
        ' well.
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_PROJECT_TEST_PARAMS = rs
        rs.ActiveConnection = Nothing
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_PROJECT_TEST_PARAMS"
            oErr.UserDesc = "Failed to get from PROJECT_TEST_PARAMS. SQL query is:" & vbNewLine & sQry

            oErr.Time = Now
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Lists the relations whose source item belongs to the projects in sProjectID, which is a
    ''' comma-separated list pasted into IN. Each row gives the target's name, key, status
    ''' description and version string. sObjType optionally restricts the source item's type.
    ''' </summary>
    Public Function Get_OBJECT_RELATIONS_For_Items(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sProjectID As String, Optional ByVal sObjType As String = "") As ADODB.Recordset
        Dim  sAndItemQureClause As String
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        ' Single quotes are doubled, so a type such as O'X becomes 'O''X'. An empty sObjType
        ' leaves the clause as Nothing, which adds no type filter.
        If sObjType <> "" Then sAndItemQureClause = " and O.Obj_type='" & Replace(sObjType, "'", "''") & "'"
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim sQry As String
        sQry = " SELECT O1.Obj_name as Target_name,O1.Obj_key as Target_key,O.Obj_key as Source_key, v1.description as Target_status," & _
             " cast(p1.ver_major as varchar) + '.' + cast(p1.ver_minor as varchar) + '.' + cast(o1.Obj_ver_release as varchar) + '.' + cast(o1.Obj_ver_build as varchar) as Target_version" & _
                " FROM OBJECT_RELATIONS R , OBJECTS O , SYS_REF_VALUES V , OBJECTS O1,project_version p, project_version p1 ,SYS_REF_VALUES V1,OBJ_TYPE T1 " & _
               " Where O.obj_key = r.Obj_source" & sAndItemQureClause & " and O.Project_id in (" & sProjectID & ") and V.Code=R.Link_type " & _
                   " and V.table_code='REF_LINK_TYPE' and R.Obj_target=O1.Obj_key and p.version_id=O.Obj_version and p1.version_id=O1.Obj_version " & _
                    " and O1.Obj_type=T1.Obj_type and v1.table_code=T1.Ref_status and o1.obj_status=v1.code"
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_OBJECT_RELATIONS_For_Items = rs
        rs.ActiveConnection = Nothing
' Unlike the other handlers here, this one records no Trace text.
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_OBJECT_RELATIONS_For_Items"
            oErr.UserDesc = "Failed to get object relations. SQL query is:" & vbNewLine & sQry
            oErr.Time = Now
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' Runs any SQL text the caller supplies exactly as given and returns the rows as a
    ''' disconnected recordset. The UserDesc text always says "users", whatever the query was.
    ''' </summary>
    Public Function Get_RS_By_Query(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sQry As String) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
    
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_RS_By_Query = rs
        rs.ActiveConnection = Nothing
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_RS_By_Query"
            oErr.UserDesc = Trace & ", note:Fail to Get from users. SQL query is:" & vbNewLine & sQry

            oErr.Time = Now
            oErr.Push()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns OBJECT_RELATIONS rows where sObjKey is the source, the target, or either one, as
    ''' chosen by the two flags. The key is sent as a command parameter, not pasted into the SQL
    ''' text.
    ''' </summary>
    Public Function Get_Object_Relations_By_ObjectKey(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sObjKey As String, ByVal bAsSource As Boolean, ByVal bAsTarget As Boolean) As ADODB.Recordset
        Dim sAndSourceClause As String
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' With both flags set, the clause becomes "WHERE Obj_Source in (?) Or Obj_Target in (?)".
        ' With only bAsTarget set, it is "WHERE Obj_Target in (?)". With neither set, there is no
        ' WHERE, so every relation row comes back.
        If bAsSource Then sAndSourceClause = " WHERE Obj_Source in (?)"
        If bAsTarget Then
            If sAndSourceClause = "" Then
                sAndSourceClause = " WHERE Obj_Target in (?)"
            Else
                sAndSourceClause &= " Or Obj_Target in (?)"
            End If
        End If
        ' The clause variable is reused to hold the whole statement, so the error entry logs the
        ' complete SQL. Because the key is bound as one parameter value, IN (?) matches that
        ' single string. A comma-separated list would not be split into several keys.
        sAndSourceClause = "Select * from OBJECT_RELATIONS " & sAndSourceClause
        ' The key is passed as the value of each "?".
        rs.Open(sAndSourceClause, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic, Parameters:=New Object() {sObjKey, sObjKey})
        Get_Object_Relations_By_ObjectKey = rs
        rs.ActiveConnection = Nothing
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_Relations_By_ObjectKey"
            oErr.UserDesc = "Failed to get object relations. SQL query is:" & vbNewLine & sAndSourceClause
            oErr.Time = Now
            ' This method marks its errors Critical, while Get_RS_By_Query leaves Severity unset.
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns every RISK_SETTINGS row for one project as a disconnected recordset. There is no
    ''' guard on lProjectID, so 0 simply queries Project_id=0.
    ''' </summary>
    Public Function Get_RISK_SETTINGS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Long) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        Dim sQry As String = ""
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        sQry = " select * From RISK_SETTINGS where Project_id=" & lProjectID
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_RISK_SETTINGS = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_RISK_SETTINGS"
            oErr.UserDesc = Trace & ", note:Failed to get RISK_SETTINGS data. SQL query is:" & vbNewLine & sQry
            oErr.Time = Now
            oErr.Push()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the user's definitions at every scope that applies to the version. For version 12 in
    ''' project 3, rows match Project_ID in (0,3) and Version_ID in (0,12). The query does not rank
    ''' these scopes, so one setting can come back several times, once per level.
    ''' </summary>
    Public Function Get_SYS_DEFINITIONS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lUserID As Long, ByVal lVersion As Long) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim sQry As String
        sQry = "Select * FROM SYS_DEFINITIONS WHERE User_ID=" & lUserID & " AND Project_ID in " & _
        "(0,(select Project_id from Project_Version where version_id=" & lVersion & ")) AND Version_ID in " & _
        "(0," & lVersion & ")"
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_SYS_DEFINITIONS = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_SYS_DEFINITIONS"
            oErr.UserDesc = "Failed to Get from SYS_DEFINITIONS. SQL query is:" & vbNewLine & sQry

            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function


    ''' <summary>
    ''' Returns relation rows together with the related item's name, type, key, display prefix and
    ''' original IDs, covering both objects and defects. sObjKey is a quoted, comma-separated key
    ''' list pasted into IN. bBoth gives both directions, bAsSource alone treats the keys as
    ''' sources, and with neither flag set the keys are treated as targets.
    ''' </summary>
    Public Function Get_OBJECT_RELATIONS_By_Multi_Keys(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sObjKey As String, ByVal bAsSource As Boolean, ByVal bBoth As Boolean) As ADODB.Recordset
        Dim sFilter As String
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        ' In the source direction the related item is Obj_Target. The first SELECT covers targets
        ' that are OBJECTS, and the UNION adds targets that are DEFECTS.
        If bBoth Or bAsSource Then
            ' Related_Prefix is the key when the type's User_Prefix is empty, and otherwise the
            ' prefix, a dash and the numeric ID, so REQ with ID 42 becomes "REQ-42".
            ' Parent_original_id is the smallest value among version rows whose action is neither
            ' LINK nor DEL.
            sFilter = " Select R.*  ,O1.Obj_name as Name ,O1.Obj_type as ObjType,O1.Obj_key as ItemKey" & _
            " ,Related_Prefix= Case T.User_Prefix WHEN '' THEN O1.Obj_key ELSE T.User_Prefix + '-' + CAST(O1.ID AS Varchar) END" & _
              " ,Parent_original_id=(select min(Parent_original_id) from OBJECTS_VER_VIEW V where V.ID=O1.ID   " & _
              " And V.Action_type<>'LINK' And V.Action_type<>'DEL') " & _
            " ,Original_id=(select distinct Original_id from OBJECTS_VER_VIEW V where V.ID=O1.ID) " & _
             " from OBJECT_RELATIONS R,OBJECTS O1 ,PROJECT_VERSION P ,OBJ_TYPE T where R.Obj_Source in (" & sObjKey & ") and O1.Obj_key=R.Obj_Target " & _
                " and O1.Obj_version=P.Version_id " & _
                 " and T.Obj_type=O1.Obj_type "

            ' A defect is joined through its version-view row at the version it was reported in.
            ' DV.Obj_id gives the object O1, whose Original_id becomes Parent_original_id here.
            ' The prefix comes from the OBJ_TYPE row for 'DEFECT'. UNION also removes duplicate
            ' rows across the parts.
            sFilter = sFilter & " union " & _
            " Select R.*  ,D.Defect_name as Name ,'DEFECT' as ObjType,D.Defect_key as ItemKey" & _
             " ,Related_Prefix= Case T.User_Prefix WHEN '' THEN D.Defect_key ELSE T.User_Prefix + '-' + CAST(D.ID AS Varchar) END" & _
                 " ,Parent_original_id=(select distinct Original_id from OBJECTS_VER_VIEW V where V.ID=O1.ID) " & _
             " ,Original_id=(select distinct Original_id from DEFECTS_VER_VIEW V where V.ID=D.ID) " & _
              " from OBJECT_RELATIONS R,DEFECTS D ,OBJECTS O1 ,PROJECT_VERSION P ,OBJ_TYPE T,DEFECTS_VER_VIEW DV" & _
             " where R.Obj_Source in (" & sObjKey & ") and D.Defect_key=R.Obj_Target " & _
             " and DV.ID=D.ID  and DV.View_version=D.Reported_view and DV.Obj_id=O1.ID " & _
                " and D.Reported_view=P.Version_id " & _
                 " and T.Obj_type='DEFECT'"
        End If
        ' This mirrors the source branch with Obj_Source and Obj_Target swapped, so here the
        ' related item is the relation's source.
        If bBoth Or Not bAsSource Then
            ' The separator is added only when a source part already exists, so a target-only
            ' query starts directly with Select.
            If sFilter <> "" Then sFilter &= " Union "
            sFilter = sFilter & " Select R.*  ,O1.Obj_name as Name ,O1.Obj_type as ObjType,O1.Obj_key as ItemKey" & _
            " ,Related_Prefix= Case T.User_Prefix WHEN '' THEN O1.Obj_key ELSE T.User_Prefix + '-' + CAST(O1.ID AS Varchar) END" & _
            " ,Parent_original_id=(select min(Parent_original_id) from OBJECTS_VER_VIEW V where V.ID=O1.ID And V.Action_type<>'LINK' And V.Action_type<>'DEL') " & _
              " ,Original_id=(select distinct Original_id from OBJECTS_VER_VIEW V where V.ID=O1.ID) " & _
               " from OBJECT_RELATIONS R,OBJECTS O1 ,PROJECT_VERSION P,OBJ_TYPE T  where R.Obj_Target in (" & sObjKey & ") and O1.Obj_key=R.Obj_Source " & _
                " and O1.Obj_version=P.Version_id " & _
                 " and T.Obj_type=O1.Obj_type "
            sFilter = sFilter & " Union " & _
           " Select R.*  ,D.Defect_name as Name ,'DEFECT' as ObjType,D.Defect_key as ItemKey" & _
            " ,Related_Prefix= Case T.User_Prefix WHEN '' THEN D.Defect_key ELSE T.User_Prefix + '-' + CAST(D.ID AS Varchar) END" & _
                        " ,Parent_original_id=(select distinct Original_id from OBJECTS_VER_VIEW V where V.ID=O1.ID) " & _
            " ,Original_id=(select distinct Original_id from DEFECTS_VER_VIEW V where V.ID=D.ID) " & _
             " from OBJECT_RELATIONS R,DEFECTS D ,OBJECTS O1 ,PROJECT_VERSION P,OBJ_TYPE T ,DEFECTS_VER_VIEW DV " & _
              " where R.Obj_Target in (" & sObjKey & ") and D.Defect_key=R.Obj_Source " & _
                " and DV.ID=D.ID  and DV.View_version=D.Reported_view and DV.Obj_id=O1.ID " & _
                 " and D.Reported_view=P.Version_id " & _
                 " and T.Obj_type='DEFECT'"
        End If
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' sFilter is never empty at this point. When bBoth is false, exactly one of bAsSource and
        ' Not bAsSource is true, so at least one branch always builds the query.
        rs.Open(sFilter, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_OBJECT_RELATIONS_By_Multi_Keys = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_OBJECT_RELATIONS_By_Multi_Keys"
            ' Unlike most methods here, no SQL text is added to the description.
            oErr.UserDesc = "Failed to get object relations."
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Maps original IDs to the keys of objects and defects that exist in the given versions. Every
    ''' row is Obj_key plus Original_id. All three arguments are pasted into IN lists, so an empty
    ''' one produces "in ()", which SQL Server rejects; that error is then pushed onto oErr.
    ''' </summary>
    Public Function Get_OBJECTS_VER_VIEW_ByOriginalID(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sVersions As String, ByVal sDefectIDs As String, ByVal sObjectIDs As String) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        Dim sQry As String
        sQry = "Select O.Obj_key,V.Original_id " & _
        " From OBJECTS O,OBJECTS_VER_VIEW V " & _
        " Where O.ID=V.ID " & _
        " And V.Original_id in (" & sObjectIDs & ")" & _
        " And V.View_version in (" & sVersions & ")" & _
        " Union " & _
        " Select D.Defect_key as Obj_key,V.Original_id " & _
        " From DEFECTS D,DEFECTS_VER_VIEW V " & _
        " Where D.ID=V.ID " & _
        " And V.Original_id in (" & sDefectIDs & ")" & _
        " And V.View_version in (" & sVersions & ")"

        ' The object and defect halves are merged by UNION, so an identical key and original ID
        ' pair appears only once.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_OBJECTS_VER_VIEW_ByOriginalID = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_OBJECTS_VER_VIEW_ByOriginalID"
            oErr.UserDesc = "Failed to get object relations."
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Like Get_OBJECTS_VER_VIEW_ByOriginalID, but it searches the other versions of the same
    ''' projects as sVersions. If sVersions is "5,6" and their project has versions 4, 5 and 6, only
    ''' rows in version 4 are returned. itemCount tells how many of versions 5 and 6 contain that
    ''' same ID.
    ''' </summary>
    Public Function Get_OBJECTS_VER_VIEW_ByOriginalID_In_Other_Versions(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sVersions As String, ByVal sDefectIDs As String, ByVal sObjectIDs As String) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        Dim sQry As String
        sQry = "Select distinct O.Obj_key,V.Original_id, " & _
        " itemCount=(select count(View_version) from OBJECTS_VER_VIEW where ID=V.ID and View_version in (" & sVersions & ")) " & _
        " From OBJECTS O,OBJECTS_VER_VIEW V " & _
        " Where O.ID=V.ID " & _
        " And V.Original_id in (" & sObjectIDs & ")" & _
        " And V.View_version in ( select distinct version_id from project_version Where Project_id in " & _
        "( select distinct project_id from project_version where version_id in (" & sVersions & "))) And V.View_version not in (" & sVersions & ")" & _
        " Union " & _
        " Select distinct D.Defect_key as Obj_key,V.Original_id, " & _
        " itemCount=(select count(View_version) from DEFECTS_VER_VIEW where ID=V.ID and View_version in (" & sVersions & ")) " & _
        " From DEFECTS D,DEFECTS_VER_VIEW V " & _
        " Where D.ID=V.ID " & _
        " And V.Original_id in (" & sDefectIDs & ")" & _
        " And V.View_version in ( select distinct version_id from project_version Where Project_id in " & _
        "( select distinct project_id from project_version where version_id in (" & sVersions & "))) And V.View_version not in (" & sVersions & ")"

        ' Because of DISTINCT and UNION, a key found in several of the other versions, with the
        ' same itemCount, is returned once.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_OBJECTS_VER_VIEW_ByOriginalID_In_Other_Versions = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_OBJECTS_VER_VIEW_ByOriginalID_In_Other_Versions"
            oErr.UserDesc = "Failed to get object relations."
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function
    ''' <summary>
    ''' For the given quoted keys, this finds the copies that lie outside every version of the
    ''' projects that own sVersions. Rows are grouped by Original_id, the highest ID in each group
    ''' is kept, and that row's key is returned with the largest original_id recorded for it.
    ''' Objects and defects are handled the same way and joined by UNION.
    ''' </summary>
    Public Function Get_OBJECTS_VER_VIEW_ByOriginalID_For_Branch(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sVersions As String, ByVal sObjectKeys As String) As ADODB.Recordset
        On Error GoTo errHandler
        Dim rs As ADODB.Recordset
        rs = New ADODB.RecordsetClass
        Dim sQry As String
        sQry = "Select obj_key as ItemKey,Original_id=(Select max(original_id) from objects_ver_view where id=OS.ID) " & _
        "From OBJECTS OS  " & _
        "Where OS.ID in ( " & _
        "Select max(V.ID)  " & _
        "From OBJECTS O,OBJECTS_VER_VIEW V  " & _
        "Where O.ID=V.ID  " & _
        "And O.Obj_key in (" & sObjectKeys & ")" & _
        " And V.View_version not in ( select distinct version_id from project_version " & _
        "Where Project_id in ( select distinct project_id from project_version where version_id in (" & sVersions & "))) " & _
        "group by V.Original_id )" & _
        " Union  " & _
        "Select defect_key as ItemKey,Original_id=(Select max(original_id) from defects_ver_view where id=OS.ID) " & _
        "From DEFECTS OS  " & _
        "Where OS.ID in ( " & _
        "Select max(V.ID)  " & _
        "From DEFECTS D,DEFECTS_VER_VIEW V  " & _
        "Where D.ID=V.ID  " & _
        "And D.Defect_key in (" & sObjectKeys & ")" & _
        " And V.View_version not in ( select distinct version_id from project_version " & _
        "Where Project_id in ( select distinct project_id from project_version where version_id in (" & sVersions & "))) " & _
        "group by V.Original_id )"

        ' As in the other readers here, the recordset is opened client-side and detached before it
        ' is returned. On failure the function returns Nothing, and a Critical entry is pushed
        ' onto oErr.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sQry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        rs.ActiveConnection = Nothing
        Get_OBJECTS_VER_VIEW_ByOriginalID_For_Branch = rs
errHandler:
        If Err.Number <> 0 Then
            'Display the errors if happen
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_OBJECTS_VER_VIEW_ByOriginalID_For_Branch"
            oErr.UserDesc = "Failed to get object relations."
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        rs = Nothing
    End Function
End Class
