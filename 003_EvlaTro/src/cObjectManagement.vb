''' <summary>
''' Manages versioned items in a tree. It checks for name clashes among a node's children, reads and
''' sets locks, and saves edits either in place or by branching a copy into the current view
''' version. It also creates items together with their per-version view rows. Branching runs
''' Save_Node_Data, then Duplicate_Object, then Add_Object_With_Parent, and then copies attachments,
''' test parameters, steps, relations and shortcuts from the old row id to the new one. Every method
''' traps runtime errors with On Error GoTo Err_ and also checks the shared oErr count after each
''' data-layer call. On failure it pushes one record naming itself and still returns whatever result
''' it had set, so callers must check oErr after each call.
''' </summary>
Friend Class cObjectManagement
    ''' <summary>
    ''' Written as ClassName into every error record this class pushes.
    ''' </summary>
    Private Const CLASS_NAME As String = "cMain"
    ''' <summary>
    ''' Shared helper used by all methods for null handling, splitting keys into type and id, and
    ''' default-value lookups.
    ''' </summary>
    Dim oFuncs As New cGlobal
    ''' <summary>
    ''' Returns an empty string when no visible child of ObjID has this type and name, otherwise one
    ''' line per clash naming the clashing version. A nonzero originalCurrentNodeID excludes the
    ''' node being edited, matched by either its row id or its original id, so it does not clash
    ''' with itself. When bGetCurrentNodeID is True, ObjID is first resolved through the view for
    ''' the global view version.
    ''' </summary>
    Public Function Check_Node_Children_By_Type_N_Name(ByRef oParams As cParams, ByVal ObjID As Integer, ByVal verView As Integer, ByVal node_type As String, ByVal depentandVer As String, ByVal sObjName As String, Optional ByVal originalCurrentNodeID As Integer = 0, Optional ByRef bGetCurrentNodeID As Boolean = False) As String

        On Error GoTo Err_

        Dim rec As New ADODB.Recordset
        Dim oDataLayer As New cDataLayer
        Dim sMessage As String = ""
        ' Obj_version is requested so the rows can be sorted by version below.
        Dim sFields_n_Values As String = "obj_name , o.ID , v.original_id ,o.Obj_version "
        ' Trims the name and doubles single quotes because the data layer embeds it in SQL text;
        ' for example O'Neil becomes O''Neil.
        Dim sTrimStringForSql As String = Trim(Replace(sObjName, "'", "''"))
        ' Test executions are checked against all versions rather than only the dependent ones.
        If node_type = "T_EXEC" Then
            depentandVer = ""
        End If
        If bGetCurrentNodeID = True Then
            rec = oDataLayer.Get_Objects_Ver_View_ByID(oParams, ObjID, oParams.gViewVersion, False)
            If oErr.getNoOfErr > 0 Then GoTo Err_

            ' Replaces the caller's id with the ID column of the row visible in the view version,
            ' so the child lookup uses that row.
            ObjID = rec.Fields("ID").Value
        End If

        ' The type is passed already quoted as an SQL literal, with its own quotes doubled.
        rec = oDataLayer.Get_Object_Children_By_ID(oParams, ObjID, verView, sTrimStringForSql, "'" & Replace(node_type, "'", "''") & "'", "", sFields_n_Values, depentandVer, True, False, False)
        If oErr.getNoOfErr > 0 Then
            GoTo Err_
        End If

        If originalCurrentNodeID > 0 Then
            ' For example, 57 hides both the row with ID 57 and any row whose original_id is 57,
            ' so earlier versions of the edited node are also ignored.
            rec.Filter = "ID<>" & originalCurrentNodeID & " And original_id<>" & originalCurrentNodeID
        End If
        ' RecordCount counts only the rows left after the filter.
        If rec.RecordCount <> 0 Then
            ' Ascending order lists the clashing versions oldest first in the message.
            rec.Sort = "Obj_version ASC"
            While Not rec.EOF
                Dim sObjVerStr As String = oFuncs.HandleNullVar(rec.Fields("Obj_version_str").Value)
                ' With no node to exclude, every remaining row is a clash; otherwise the ElseIf
                ' repeats the filter test row by row.
                If originalCurrentNodeID = 0 Then
                    If sMessage <> "" Then sMessage = sMessage & vbCrLf
                    sMessage = sMessage & Replace("An item with the same name you specified already exists in version <Version> . Please specify a different name.", "<Version>", sObjVerStr)
                ElseIf originalCurrentNodeID <> rec.Fields("ID").Value And originalCurrentNodeID <> rec.Fields("original_id").Value Then
                    If sMessage <> "" Then sMessage = sMessage & vbCrLf
                    sMessage = sMessage & Replace("An item with the same name you specified already exists in version <Version> . Please specify a different name.", "<Version>", sObjVerStr)
                End If
                rec.MoveNext()
            End While

        End If

Err_:
        ' Normal completion also falls through to this label, so the test logs only when a runtime
        ' error or a callee's oErr entry is present.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Check_Node_Children_By_Type_N_Name"
            oErr.UserDesc = "Fail to get node children"
            oErr.Time = Now()
            oErr.Push()
        End If

        ' Assigned after the error block, so messages built before a failure are still returned.
        Check_Node_Children_By_Type_N_Name = sMessage

        oDataLayer = Nothing
        rec = Nothing

    End Function
    ''' <summary>
    ''' Returns the lock_user of the object as seen in lVerView, or -999 when the lookup returns an
    ''' object with an empty key. When an error occurs before the assignment, it returns the Integer
    ''' default 0.
    ''' </summary>
    Public Function Get_Lock_User(ByRef oParams As cParams, ByVal Obj_id As Integer, ByVal lVerView As Integer) As Integer
        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim oObjectVO As New cObjectVO

        oObjectVO = oDataLayer.Get_Objects_byPK(oParams, Obj_id, lVerView, True, False, False)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        ' An empty obj_key is how this code detects that no row was found for the id and version.
        If oObjectVO.obj_key = "" Then
            Get_Lock_User = -999
        Else
            Get_Lock_User = oObjectVO.lock_user
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Lock_User"
            oErr.UserDesc = "Fail to get lock user"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oObjectVO = Nothing

    End Function
    ''' <summary>
    ''' Saves in place when the object already belongs to lVerView, or when saveWithOutBranch,
    ''' forced updating or bHandleHistoryOnly applies; that path returns 0. Otherwise iSavingMode
    ''' decides the outcome. With -1 the item is branched into a new row and the new id is returned.
    ''' With -2 the existing row is updated anyway and -2 is returned. Any other value saves nothing
    ''' and is returned unchanged.
    ''' </summary>
    Public Function Save_Node_Data(ByRef oParams As cParams, ByVal objVO As cObjectVO, ByVal parentID As Integer, ByVal lVerView As Integer, _
                                    Optional ByVal saveWithOutBranch As Boolean = False, Optional ByVal iSavingMode As Short = 0, Optional ByVal bHandleHistoryOnly As Boolean = False, Optional ByVal bSendEmailNotif As Boolean = True) As Integer
        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim Force_history As Boolean
        Dim Force_updating As Boolean
        Dim objID As Integer
        Dim strNewComment As String
        Dim shortMessageStatus() As String
        Dim oHistoryManager As New cHistoryManager

        objID = objVO.ID
        ' Sets both force flags from the object type and the action type; see
        ' Force_Handling_By_ObjType.
        Force_Handling_By_ObjType(objVO.obj_type, Force_updating, Force_history, objVO.Action_type)
        If oErr.getNoOfErr > 0 Then GoTo Err_
        ' The new comment is held aside because objVO.Obj_comment is blanked and restored around
        ' the row update.
        strNewComment = objVO.Obj_comment

        If (objVO.Obj_version = lVerView Or saveWithOutBranch Or Force_updating Or bHandleHistoryOnly = True) Then
            If Force_history Then
                ' With forced history, a copy of the stored object goes to the temp store before
                ' its row is overwritten.
                oDataLayer.Ins_Copied_Object_Temp_BySP(oParams, objID)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
            ' The comment is kept off the object row in these cases; it is restored and passed to
            ' Handle_History further on.
            If objVO.lock_user = oParams.gNotLockedUserID Or Force_history Then
                objVO.Obj_comment = ""
            End If
            If bHandleHistoryOnly <> True Then
                ' Skipped when only history is handled, so the row stays as stored.
                Dim boolResult As Boolean = oDataLayer.Upd_Objects_byPK(oParams, objID, objVO)
                If oErr.getNoOfErr > 0 Then GoTo Err_
                ' A False result with no oErr entry is turned into error 1 so the Err_ block logs
                ' it.
                If boolResult = False Then
                    Err.Description = "Fail update object : " & objID
                    Err.Number = 1
                    GoTo Err_
                End If
            End If
            ' History is written only for unlocked objects or under forced history, matching the
            ' condition that blanked the comment.
            If objVO.lock_user = oParams.gNotLockedUserID Or Force_history Then
                objVO.Obj_comment = strNewComment
                oHistoryManager.Handle_History(oParams, objVO, objVO.obj_type, Nothing, bSendEmailNotif)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
        Else
            Dim boolResult As Boolean
            Select Case iSavingMode
                ' Branching order: duplicate into a new row, copy the old temp data to the new id,
                ' unlock and clear the temp data of the old id, rebuild the key, write history,
                ' then prefix that history entry's comment.
                Case -1
                    objVO.Obj_comment = ""
                    ' sourceID 0 selects Duplicate_Object's path for the same item, so old view
                    ' rows are repointed to the new id that becomes this method's result.
                    Save_Node_Data = Duplicate_Object(oParams, objVO, parentID, 0, 0)
                    ' Exit Select leaves the branch and falls through to Err_, which logs the
                    ' error; the result keeps whatever was set.
                    If oErr.getNoOfErr > 0 Then Exit Select
                    oDataLayer.Ins_Copied_Object_Temp(oParams, Save_Node_Data, objID)
                    If oErr.getNoOfErr > 0 Then Exit Select
                    oDataLayer.Upd_Lock_User(oParams, CStr(objID), oParams.gNotLockedUserID)
                    If oErr.getNoOfErr > 0 Then Exit Select
                    oDataLayer.Del_Object_Temp(oParams, CStr(objID))
                    If oErr.getNoOfErr > 0 Then Exit Select
                    ' The key has the form type-id, for example T_CASE and 812 give T_CASE-812.
                    objVO.obj_key = objVO.obj_type & "-" & Save_Node_Data
                    objVO.Obj_comment = strNewComment
                    oHistoryManager.Handle_History(oParams, objVO, objVO.obj_type, Nothing, bSendEmailNotif)
                    If oErr.getNoOfErr > 0 Then Exit Select
                    strNewComment = "Item branched!"
                    ' For example, the comment "fixed typo" becomes "Item branched!", a line
                    ' break, then "fixed typo".
                    If objVO.Obj_comment <> "" Then strNewComment = strNewComment & vbCrLf & objVO.Obj_comment
                    oDataLayer.Upd_Sys_History_Comment_ByID(oParams, Save_Node_Data, "OBJECTS", strNewComment)
                    If oErr.getNoOfErr > 0 Then Exit Select
                    ' When the item is locked by a user, the new row gets its own temp copy, made
                    ' from itself.
                    If objVO.lock_user <> oParams.gNotLockedUserID Then
                        oDataLayer.Ins_Copied_Object_Temp(oParams, Save_Node_Data, Save_Node_Data)
                        If oErr.getNoOfErr > 0 Then Exit Select
                    End If

                ' Here history is written before the update and the comment is blanked afterwards,
                ' so the comment goes to history but not onto the row.
                Case -2
                    If objVO.lock_user = oParams.gNotLockedUserID Then
                        oHistoryManager.Handle_History(oParams, objVO, objVO.obj_type, Nothing, bSendEmailNotif)
                        If oErr.getNoOfErr > 0 Then Exit Select
                        objVO.Obj_comment = ""
                    End If

                    boolResult = oDataLayer.Upd_Objects_byPK(oParams, objID, objVO)
                    If oErr.getNoOfErr > 0 Then Exit Select
                    ' As in the in-place path, a False update is turned into error 1. Exit Select
                    ' then reaches Err_ with the result still 0.
                    If boolResult = False Then
                        Err.Description = "Fail update object : " & objID
                        Err.Number = 1
                        Exit Select
                    End If
                    Save_Node_Data = iSavingMode
                Case Else
                    Save_Node_Data = iSavingMode
            End Select
        End If

Err_:

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Save_Node_Data"
            oErr.UserDesc = "Fail to save prop data"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oHistoryManager = Nothing

        ReDim shortMessageStatus(0)

    End Function
    ''' <summary>
    ''' Force_updating starts True only for action type HEAD_VER. ACTION_ITEM always forces updating
    ''' without history. The listed MRD types force both. Any other type keeps the HEAD_VER-based
    ''' updating and gets no forced history. For example, a RISK with HEAD_VER gives updating True
    ''' and history False.
    ''' </summary>
    Private Sub Force_Handling_By_ObjType(ByVal objType As String, ByRef Force_updating As Boolean, ByRef Force_history As Boolean, ByVal actionType As String)
        If actionType = "HEAD_VER" Then
            Force_updating = True
        Else
            Force_updating = False
        End If
        Select Case objType

            Case "ACTION_ITEM"
                Force_updating = True
                Force_history = False

            Case "MRD_PROJECT", "MR", "MR_FOLDER", "MRD_CHAPTER_1", "MRD_CHAPTER_2", "MRD_CHAPTER_3", "MRD_CHAPTER_4", "MRD_CHAPTER_5", "MRD_CONST_FOLDER", "MRD_CONSTRAINT", "MRD_MR_CHAPTER", "MRD_PERSONA", "MRD_PERSONA_TYPE", "MRD_RATIONAL", "MRD_SOURCE", "MRD_TARGET_CUSTOMER", "MRD_TARGET_MARKET", "MRD_RATIONAL_FOLDER", "MRD_MR_COMPONENTS", "MRD_CHAPTER_7", "MRD_GENERAL"
                Force_updating = True
                Force_history = True

            Case Else
                Force_history = False
        End Select
    End Sub
    ''' <summary>
    ''' Creates a new row version of objVO in the current view version and returns its id, or 0 on
    ''' failure. With sourceID 0 the item is branched from its own key: the old id is passed as
    ''' oldObjID, so existing view rows, attachments, defects, sources and shortcuts are repointed
    ''' or copied to the new id. With a nonzero sourceID it copies from that object, possibly in
    ''' another project: attachments are copied record by record, and test executions get a fresh
    ''' NO_RUN record.
    ''' </summary>
    Private Function Duplicate_Object(ByRef oParams As cParams, ByRef objVO As cObjectVO, ByVal parentID As Long, Optional ByVal sourceID As Long = 0, Optional ByVal projectSourceID As Long = 0) As Long
        On Error GoTo Err_

        Dim shigh_version As Double
        Dim newVersion As Integer
        Dim oDataLayer As New cDataLayer
        Dim sDepVers As String
        Dim Obj_id As Integer
        Dim oViewVO As New cViewVO
        Dim oTestExecVO As New cTestExecVO
        Dim sErrMessage As String
        Dim sObjType As String

        ' Computed once and passed to every view-row update below, so they all apply to the same
        ' set of versions.
        sDepVers = oFuncs.Get_Dependant_Version_String(oParams, True, 0)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        oViewVO.View_version = oParams.gViewVersion
        objVO.Obj_version = oParams.gViewVersion
        objVO.Obj_ver_build = 0
        objVO.Obj_ver_release = 0
        objVO.Updated_by = oParams.gUserLoggedInID
        objVO.Start_date = Today
        ' Due date is the start date plus Int(effort - 0.01) hours, floored at zero. Effort 8
        ' gives 7 hours, effort 0.5 gives 0, and effort 0 gives Int(-0.01) = -1, which is raised
        ' to 0.
        shigh_version = IIf(Int(objVO.Effort_estimation - 0.01) < 0, 0, Int(objVO.Effort_estimation - 0.01))
        objVO.Due_date = DateAdd(DateInterval.Hour, shigh_version, objVO.Start_date)
        ' The type comes from the key rather than objVO.obj_type, and decides which extra data is
        ' copied.
        sObjType = oFuncs.Get_Object_Type(objVO.obj_key)
        If oErr.getNoOfErr > 0 Then
            GoTo Err_
        End If

        If sourceID = 0 Then
            Obj_id = oFuncs.Get_Object_ID(objVO.obj_key)
            oViewVO.Obj_id = Obj_id
            objVO.Created_by = objVO.Created_by * -1
            ' Passing the old id makes Add_Object_With_Parent update its view rows, not insert new
            ' ones. bSetCFDefaultValues False keeps the item's custom field values.
            newVersion = Add_Object_With_Parent(oParams, objVO, parentID, Obj_id, True, True, False)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            ' sourceID 0 makes Duplicate_Attachments only repoint attachment view rows to the new
            ' id; no files are copied.
            Duplicate_Attachments(oParams, oViewVO, newVersion, sDepVers, 0, projectSourceID, "OBJECT")
            If oErr.getNoOfErr > 0 Then GoTo Err_
            If sObjType = "T_CASE" Or sObjType = "T_UNIT" Then
                Duplicate_Test_Params(oParams, newVersion, Obj_id, projectSourceID, False, "")
                If oErr.getNoOfErr > 0 Then GoTo Err_
                ' Steps are always read and written under type T_CASE, for test units as well.
                Duplicate_Steps(oParams, newVersion, Obj_id, "T_CASE", projectSourceID)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
            If sObjType = "T_CASE" Then
                oDataLayer.Upd_Test_Exec_TestCase_By_TestCase(oParams, Obj_id, newVersion, sDepVers)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
            oDataLayer.Upd_Defects_Ver_View_By_ObjID(oParams, newVersion, Obj_id, sDepVers)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            oViewVO.obj_type = "OBJECT"
            oDataLayer.Upd_Source_Ver_View_By_ObjID(oParams, oViewVO, newVersion)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            ' Relations are copied between keys of the form type-id, for example T_CASE-40 to
            ' T_CASE-812.
            Duplicate_Object_Relations(oParams, sObjType & "-" & Obj_id, sObjType & "-" & newVersion)
            If oErr.getNoOfErr > 0 Then GoTo Err_

            oDataLayer.Ins_Copy_User_Shortcut(oParams, oParams.gProjectID, oParams.gUserLoggedInID, Obj_id, sObjType, newVersion)
            If oErr.getNoOfErr > 0 Then GoTo Err_

        Else
            ' Attachments are then read from the source object's id.
            oViewVO.Obj_id = sourceID
            objVO.Created_by = oParams.gUserLoggedInID
            ' oldObjID 0 inserts fresh view rows, and bGetSpecialFlow True assigns new status,
            ' assignee and earned value.
            newVersion = Add_Object_With_Parent(oParams, objVO, parentID, 0, True, True, False)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            Duplicate_Attachments(oParams, oViewVO, newVersion, sDepVers, sourceID, projectSourceID, "OBJECT")
            If oErr.getNoOfErr > 0 Then GoTo Err_

            If sObjType = "T_CASE" Or sObjType = "T_UNIT" Then
                Duplicate_Test_Params(oParams, newVersion, sourceID, projectSourceID, False, "")
                If oErr.getNoOfErr > 0 Then GoTo Err_
                Duplicate_Steps(oParams, newVersion, sourceID, "T_CASE", projectSourceID)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
            If sObjType = "T_EXEC" Then
                ' In SOLUTION mode a test execution from another project cannot be copied;
                ' Err.Raise jumps to Err_ with the message naming the execution.
                If projectSourceID <> oParams.gProjectID And projectSourceID > 0 And oParams.gMainMode = "SOLUTION" Then
                    sErrMessage = Replace(MSG_CANOT_COPY_EXEC, "<ExecName>", objVO.obj_name)
                    Err.Raise(vbObjectError + 1, CLASS_NAME, sErrMessage)
                Else
                    oTestExecVO.Test_Exec_ID = newVersion
                    oTestExecVO.Status = "NO_RUN"
                    oTestExecVO.Status_change_by = oParams.gUserLoggedInID
                    oTestExecVO.Status_change_date = oFuncs.Format_Date(oParams, Now(), "")
                    ' The copy starts as NO_RUN, stamped with the current user and date, and is
                    ' filled from the source execution.
                    oDataLayer.Ins_Copied_Test_Exec(oParams, oTestExecVO, sourceID)
                    If oErr.getNoOfErr > 0 Then GoTo Err_
                End If
            End If
        End If
        ' Reached only without error; any earlier jump leaves the result at 0.
        Duplicate_Object = newVersion

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Duplicate_Object"
            oErr.UserDesc = "Fail to update object"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oViewVO = Nothing
        oTestExecVO = Nothing

    End Function
    ''' <summary>
    ''' Reads the steps of sourceID and inserts each one under newObjID. For steps whose
    ''' step_command is not blank, it also copies the attachment from STEP-&lt;old id&gt; to
    ''' STEP-&lt;new id&gt;. A single cSTEPSVO is reused, with every copied field overwritten on
    ''' each row. On error the loop stops and Err_ logs it, while steps already inserted remain.
    ''' </summary>
    Private Sub Duplicate_Steps(ByRef oParams As cParams, ByVal newObjID As Long, ByVal sourceID As Long, ByVal objType As String, ByVal lSourceProjectID As Long)
        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim newStepID As Integer
        Dim oAttach As New cFTP
        Dim sstep As New cSTEPSVO
        Dim rec As New ADODB.Recordset

        rec = oDataLayer.Get_Steps_By_ObjId(oParams, sourceID, objType)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        sstep.Obj_id = newObjID
        sstep.obj_type = objType
        sstep.Created_by = oParams.gUserLoggedInID
        Do While Not rec.EOF
            ' Quotes are doubled because the data layer builds SQL from these values.
            sstep.Command_params = Replace(oFuncs.HandleNullVar(rec.Fields("Command_params").Value), "'", "''")
            sstep.Description = Replace(oFuncs.HandleNullVar(rec.Fields("Description").Value), "'", "''")
            sstep.Expected_res = Replace(oFuncs.HandleNullVar(rec.Fields("Expected_res").Value), "'", "''")
            sstep.SQL_Query = Replace(oFuncs.HandleNullVar(rec.Fields("SQL_Query").Value), "'", "''")
            sstep.step_command = Replace(oFuncs.HandleNullVar(rec.Fields("step_command").Value), "'", "''")
            sstep.Step_no = oFuncs.HandleNullNum(rec.Fields("Step_no").Value)
            newStepID = oDataLayer.Ins_Steps(oParams, sstep, "")
            If oErr.getNoOfErr > 0 Then Exit Do
            If Trim(sstep.step_command) <> "" Then
                ' The file name is the raw step_command from the record, not the quote-doubled
                ' copy, and it is looked up in the source project's store.
                oAttach.Copy_Attachment(oParams, lSourceProjectID, "STEP-" & newStepID, "STEP-" & rec.Fields("ID").Value, rec.Fields("step_command").Value)
                If oErr.getNoOfErr > 0 Then Exit Do
            End If
            rec.MoveNext()
        Loop

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Duplicate_Steps"
            oErr.UserDesc = "Fail to duplicate steps "
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oAttach = Nothing
        rec = Nothing
        sstep = Nothing

    End Sub
    ''' <summary>
    ''' When the source project is the current one (0 counts as current), the data layer copies the
    ''' parameters, limited by sOnlyParamsIDs, and their instances directly. Across projects, each
    ''' source parameter is matched by name and reference table to the current project's
    ''' definitions, and a missing one is created. bDuplicateSteps True skips linking parameters to
    ''' the new object in the cross-project path and skips the instance copy in the same-project
    ''' path.
    ''' </summary>
    Private Sub Duplicate_Test_Params(ByRef oParams As cParams, ByVal newObjID As Long, ByVal sourceID As Long, ByVal lSourceProjectID As Long, Optional ByVal bDuplicateSteps As Boolean = False, Optional ByVal sOnlyParamsIDs As String = "")

        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim recPrjRef As ADODB.Recordset
        Dim sParamID As Integer
        Dim recSourceParams As New ADODB.Recordset
        recPrjRef = New ADODB.Recordset
        Dim oTestParamVO As New cTestParamsVO

        If lSourceProjectID = 0 Then lSourceProjectID = oParams.gProjectID
        If lSourceProjectID <> oParams.gProjectID Then
            recSourceParams = oDataLayer.Get_TEST_PARAMS_byTestID(oParams, sourceID)
            If oErr.getNoOfErr > 0 Then GoTo Err_

            recPrjRef = oDataLayer.Get_PROJECT_TEST_PARAMS(oParams, oParams.gProjectID)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            Do While Not recSourceParams.EOF()
                ' Narrows the current project's parameter list to the one matching this source
                ' parameter's name and table.
                recPrjRef.Filter = "Param_Name='" & recSourceParams.Fields("Param_name").Value & "' And Ref_Table='" & recSourceParams.Fields("Ref_Table").Value & "'"
                If recPrjRef.RecordCount > 0 Then
                    sParamID = recPrjRef.Fields("ID").Value
                Else
                    oTestParamVO.Parameter_Name = recSourceParams.Fields("Param_name").Value
                    oTestParamVO.Project_id = oParams.gProjectID
                    oTestParamVO.Ref_table_code = recSourceParams.Fields("Ref_Table").Value
                    oDataLayer.Ins_PROJECT_TEST_PARAMS(oParams, oTestParamVO)
                    If oErr.getNoOfErr > 0 Then Exit Do
                    ' Re-read after the insert so the new definition's id can be found with the
                    ' same filter.
                    recPrjRef = oDataLayer.Get_PROJECT_TEST_PARAMS(oParams, oParams.gProjectID)
                    If oErr.getNoOfErr > 0 Then Exit Do
                    recPrjRef.Filter = "Param_Name='" & recSourceParams.Fields("Param_name").Value & "' And Ref_Table='" & recSourceParams.Fields("Ref_Table").Value & "'"
                    If recPrjRef.RecordCount > 0 Then sParamID = recPrjRef.Fields("ID").Value
                End If
                ' The matched or newly created parameter id is linked to the new object.
                If bDuplicateSteps = False Then
                    oDataLayer.Ins_TEST_PARAMS(oParams, newObjID, CStr(sParamID))
                    If oErr.getNoOfErr > 0 Then Exit Do
                End If
                recSourceParams.MoveNext()
            Loop
        Else
            ' The 0 argument and sOnlyParamsIDs are passed straight to the data layer's copy.
            oDataLayer.Ins_Copied_TEST_PARAM(oParams, newObjID, sourceID, 0, sOnlyParamsIDs)
            If oErr.getNoOfErr > 0 Then GoTo Err_

            If bDuplicateSteps = False Then
                oDataLayer.Ins_Copied_TEST_INSTANCE(oParams, newObjID, sourceID, 0)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Duplicate_Test_Params"
            oErr.UserDesc = "Fail to duplicate test parameters "
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        recSourceParams = Nothing
        recPrjRef = Nothing
        oTestParamVO = Nothing

    End Sub
    ''' <summary>
    ''' With sourceID 0, existing attachment view rows for viewVO.Obj_id are repointed to newObjID.
    ''' Otherwise each attachment of the source is read in the version that the source project has,
    ''' copied as a file when its type is FILE, inserted as a new attachment, and given a view row
    ''' for the current view version. The caller's viewVO is modified: obj_type is always set, and
    ''' in the copy path it ends up holding the last attachment's values.
    ''' </summary>
    Public Sub Duplicate_Attachments(ByRef oParams As cParams, ByRef viewVO As cViewVO, ByVal newObjID As Long, _
            ByVal depentantVer As String, ByVal sourceID As Long, ByVal projectSourceID As Long, ByVal objType As String)
        On Error GoTo Err_

        Dim newAttachID As Integer
        Dim oDataLayer As New cDataLayer
        Dim oAttach As New cATTACHMENTSVO
        Dim iVersion As Integer
        Dim oFTP As New cFTP
        Dim rec As New ADODB.Recordset

        viewVO.obj_type = objType

        If sourceID = 0 Then
            oDataLayer.Upd_Attachments_Ver_View_By_ObjID(oParams, viewVO, newObjID, depentantVer)
            If oErr.getNoOfErr > 0 Then GoTo Err_
        Else
            If oParams.gProjectID <> projectSourceID Then
                ' A source in another project is read in that project's version within the
                ' solution, not in the current view version.
                iVersion = oFuncs.Get_Project_Version_in_Solution(oParams.sArrSolutionVersions, projectSourceID)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            Else
                iVersion = oParams.gViewVersion
            End If
            rec = oDataLayer.Get_Attachments_By_ObjId(oParams, viewVO.Obj_id, objType, iVersion, False)
            If oErr.getNoOfErr > 0 Then GoTo Err_

            While Not rec.EOF
                ' Quotes are doubled for the SQL insert, but Attach_name stays raw until the file
                ' copy below has used it.
                oAttach.Attach_description = Replace(rec.Fields("Attach_description").Value, "'", "''")
                oAttach.Attach_name = rec.Fields("attach_name").Value
                oAttach.Attach_type = rec.Fields("Attach_type").Value
                oAttach.Obj_id = newObjID
                oAttach.obj_type = rec.Fields("Obj_type").Value
                If oAttach.Attach_type = "FILE" Then
                    ' The file is copied from <type>-<source id> to <type>-<new id> in the source
                    ' project's store.
                    oFTP.Copy_Attachment(oParams, projectSourceID, objType & "-" & newObjID, objType & "-" & rec.Fields("obj_id").Value, oAttach.Attach_name)
                    If oErr.getNoOfErr > 0 Then Exit While
                End If
                ' Quotes in the name are doubled only after the file copy, so the copy uses the
                ' real name.
                oAttach.Attach_name = Replace(rec.Fields("attach_name").Value, "'", "''")
                newAttachID = oDataLayer.Ins_Attachments(oParams, oAttach, "")
                If oErr.getNoOfErr > 0 Then Exit While
                viewVO.ID = newAttachID

                viewVO.View_version = oParams.gViewVersion
                ' The new attachment is its own original, and its view row is for the current view
                ' version.
                viewVO.Original_id = newAttachID
                viewVO.Obj_id = oAttach.Obj_id
                viewVO.Action_type = ""
                viewVO.obj_type = oAttach.obj_type
                oDataLayer.Ins_By_Table_Ver_View(oParams, viewVO, "ATTACHMENTS_VER_VIEW", depentantVer)
                If oErr.getNoOfErr > 0 Then Exit While
                rec.MoveNext()
            End While
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Duplicate_Attachments"
            oErr.UserDesc = "Fail to duplicate attachments "
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oAttach = Nothing
        oFTP = Nothing
        rec = Nothing

    End Sub
    ''' <summary>
    ''' Reads relations with sourceKey at either end and recreates each one with that end replaced
    ''' by targetKey, keeping link type, comment and score. For example, with sourceKey A, a
    ''' relation A to B becomes target to B, and B to A becomes B to target. The source relations
    ''' are left in place.
    ''' </summary>
    Public Sub Duplicate_Object_Relations(ByRef oParams As cParams, ByVal sourceKey As String, ByVal targetKey As String)
        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim rec As New ADODB.Recordset

        rec = oDataLayer.Get_Object_Relations_By_ObjectKey(oParams, sourceKey, True, True)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        Do While Not rec.EOF
            If rec.Fields("Obj_source").Value = sourceKey Then
                oDataLayer.Ins_Object_Relations(oParams, targetKey, rec.Fields("Obj_target").Value, rec.Fields("Link_type").Value, rec.Fields("Comment").Value, rec.Fields("Score").Value)
                If oErr.getNoOfErr > 0 Then Exit Do
            Else
                oDataLayer.Ins_Object_Relations(oParams, rec.Fields("Obj_source").Value, targetKey, rec.Fields("Link_type").Value, rec.Fields("Comment").Value, rec.Fields("Score").Value)
                If oErr.getNoOfErr > 0 Then Exit Do
            End If
            rec.MoveNext()
        Loop

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Duplicate_Object_Relations"
            oErr.UserDesc = "Fail to duplicate object relations "
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        rec = Nothing
    End Sub
    ''' <summary>
    ''' Inserts the object row, adds type-specific extras, then writes view rows, and returns the
    ''' new row id, or 0 on failure. A new item (oldObjID 0) gets a view row at its own version plus
    ''' DUPLICATE rows for every later project version, except test executions. HEAD_VER items get
    ''' HEAD_VER rows for every listed version. When oldObjID is set, the existing view rows are
    ''' updated to point to the new id.
    ''' </summary>
    Public Function Add_Object_With_Parent(ByRef oParams As cParams, ByRef objVO As cObjectVO, ByVal Parent_ID As Long, _
                Optional ByVal oldObjID As Long = 0, Optional ByVal bSendNotifications As Boolean = True, Optional ByVal bGetSpecialFlow As Boolean = True, Optional ByVal bSetCFDefaultValues As Boolean = True) As Long
        On Error GoTo Err_

        Dim aAction_Arr() As String
        Dim lUserId As Integer
        Dim lVerID As Integer
        Dim i As Short
        Dim lNotifParentID As Integer
        Dim sObjType As String
        Dim oDataLayer As New cDataLayer
        Dim oProcessFlow As cProcessFlow
        Dim lPFParentID As Integer
        Dim oViewVO As New cViewVO
        oProcessFlow = New cProcessFlow

        sObjType = objVO.obj_type
        ' Status, assignee, process-flow parent and earned value defaults apply only to new items
        ' (oldObjID 0) with bGetSpecialFlow set. The MRD application type uses the project as
        ' both parents.
        If oldObjID = 0 And bGetSpecialFlow = True Then
            If oParams.gApplicationType = APPLICATIONTYPE_MRD Then
                lPFParentID = oParams.gProjectID
                lNotifParentID = oParams.gProjectID
            Else
                lPFParentID = oFuncs.Get_PF_ParentID(oParams, Parent_ID, sObjType)
                If oErr.getNoOfErr > 0 Then GoTo Err_
                lNotifParentID = oFuncs.Get_Notif_ParentID(oParams, Parent_ID, sObjType)
                If oErr.getNoOfErr > 0 Then GoTo Err_
            End If
            ' lUserId, passed to the status lookup, becomes the assignee. When it equals
            ' gCreatorUserID, the logged-in user is assigned instead.
            objVO.obj_status = oFuncs.Get_Default_Status_By_ObjType(oParams, sObjType, lPFParentID, lUserId)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            If lUserId = oParams.gCreatorUserID Then
                lUserId = oParams.gUserLoggedInID
            End If
            objVO.Assigned_to = lUserId
            objVO.PF_Parent = lPFParentID
            ' Earned value follows from the default status just set.
            objVO.Earned_value = oFuncs.Get_Earned_Value(oParams, sObjType, objVO.obj_status, 0)
            If oErr.getNoOfErr > 0 Then GoTo Err_
        End If

        If bSetCFDefaultValues Then
            oFuncs.Get_Default_Custom_Field_Value(oParams, objVO, sObjType)
            If oErr.getNoOfErr > 0 Then GoTo Err_
        End If

        ' These values are set after the custom field defaults, so they override them for RISK.
        If sObjType = "RISK" Then
            objVO.CS3 = "1"
            objVO.CS4 = "1"
            objVO.CS5 = "1"
            objVO.CS6 = "1"
            objVO.CS11 = "1"
            objVO.CS12 = "1"
            objVO.CS13 = "1"
            objVO.CS14 = "1"
        End If

        ' Every later step keys off the id returned here.
        lVerID = oDataLayer.Ins_Objects(oParams, objVO, "")
        If oErr.getNoOfErr > 0 Then GoTo Err_

        Select Case sObjType
            Case "T_EXEC"
                ' A new test execution starts with cycle 1.
                oDataLayer.Ins_Test_Exec_Cycle(oParams, lVerID, 1)
            Case "MR"
                ' Adds the MR's default children beneath the new row; each child goes back through
                ' this method.
                Add_Objects_To_MR(oParams, objVO, lVerID)
        End Select

        ' One check covers both type branches above.
        If oErr.getNoOfErr > 0 Then GoTo Err_

        oViewVO.View_version = objVO.Obj_version
        ' View rows reference the parent's original id. When the lookup returns 0, the parent id
        ' itself is used.
        oViewVO.Parent_original_id = oDataLayer.Get_Objects_Ver_View_OriginalID(oParams, Parent_ID)
        If oErr.getNoOfErr > 0 Then GoTo Err_
        If oViewVO.Parent_original_id = 0 Then oViewVO.Parent_original_id = Parent_ID

        ' The comma-separated version list drives the extra view rows. For example, with "3,4,5"
        ' and view version 4, a plain new item gets a row at objVO.Obj_version and a DUPLICATE row
        ' at version 5 only.
        aAction_Arr = Split(oParams.sCurrentProjectVersionIDs, ",")
        If oldObjID = 0 Then
            If objVO.Action_type = "HEAD_VER" Then
                oViewVO.Original_id = lVerID
                oViewVO.ID = lVerID
                oViewVO.Action_type = "HEAD_VER"
                For i = LBound(aAction_Arr) To UBound(aAction_Arr)
                    ' HEAD_VER entries are passed through Get_Object_ID before use as a version,
                    ' unlike the direct comparisons in the other branches.
                    oViewVO.View_version = oFuncs.Get_Object_ID(aAction_Arr(i))
                    If oErr.getNoOfErr > 0 Then GoTo Err_
                    oDataLayer.Ins_Objects_Ver_View(oParams, oViewVO, Parent_ID)
                    If oErr.getNoOfErr > 0 Then GoTo Err_
                Next
            Else
                oViewVO.Original_id = lVerID
                oViewVO.ID = lVerID
                oViewVO.Action_type = ""
                ' The row at the item's own version is written with parent 0, while the DUPLICATE
                ' rows use Parent_ID.
                oDataLayer.Ins_Objects_Ver_View(oParams, oViewVO, 0)
                If oErr.getNoOfErr > 0 Then GoTo Err_
                oViewVO.Action_type = "DUPLICATE"
                ' Test executions get no rows in later versions.
                If sObjType <> "T_EXEC" Then
                    For i = LBound(aAction_Arr) To UBound(aAction_Arr)
                        If aAction_Arr(i) > oParams.gViewVersion Then
                            oViewVO.View_version = aAction_Arr(i)
                            oDataLayer.Ins_Objects_Ver_View(oParams, oViewVO, Parent_ID)
                            If oErr.getNoOfErr > 0 Then GoTo Err_
                        End If
                    Next
                End If
            End If
        Else
            ' Keeps the item's original id, so the item's history stays linked across the new row
            ' id.
            oViewVO.Original_id = objVO.Original_id
            oViewVO.ID = oldObjID
            oViewVO.Action_type = "UPD"
            oDataLayer.Upd_Objects_Ver_View_ByPK(oParams, oViewVO, lVerID)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            oViewVO.Action_type = "DUPLICATE"
            For i = LBound(aAction_Arr) To UBound(aAction_Arr)
                ' The list entry is a string compared with the numeric view version; only later
                ' versions are repointed.
                If aAction_Arr(i) > oParams.gViewVersion Then
                    oViewVO.View_version = aAction_Arr(i)
                    oDataLayer.Upd_Objects_Ver_View_ByPK(oParams, oViewVO, lVerID)
                    If oErr.getNoOfErr > 0 Then GoTo Err_
                End If
            Next
        End If

        Add_Object_With_Parent = lVerID

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Add_Object_With_Parent"
            oErr.UserDesc = "Fail to add new object"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oViewVO = Nothing
        oProcessFlow = Nothing
        ReDim aAction_Arr(0)

    End Function
    ''' <summary>
    ''' For each default child type configured for MR, fills objVO with that type's template text,
    ''' default category, display name, type and order, then adds it under parentID. The caller's
    ''' object is modified in place, so fields the loop does not set are carried from the MR. A
    ''' child type without a template keeps the description left by the previous iteration or by the
    ''' MR.
    ''' </summary>
    Private Sub Add_Objects_To_MR(ByRef oParams As cParams, ByVal objVO As cObjectVO, ByVal parentID As Long)
        On Error GoTo Err_

        Dim oDataLayer As cDataLayer
        Dim sChildType As String
        Dim recTemplate As New ADODB.Recordset
        Dim rec As New ADODB.Recordset
        oDataLayer = New cDataLayer

        rec = oDataLayer.Get_Obj_Type_Default_Creation(oParams, "MR")
        If oErr.getNoOfErr > 0 Then GoTo Err_

        Do While Not rec.EOF
            sChildType = rec.Fields("child_type").Value
            recTemplate = oDataLayer.Get_Template(oParams, oParams.gMRDManagerID, sChildType, False)
            If oErr.getNoOfErr > 0 Then Exit Do
            ' The description is replaced only when a template exists for this child type under
            ' the MRD manager.
            If recTemplate.RecordCount > 0 Then
                objVO.Obj_description = recTemplate.Fields("Template_format").Value
            End If
            objVO.Obj_category = oFuncs.Get_Default_Category_By_ObjType(oParams, sChildType)
            If oErr.getNoOfErr > 0 Then Exit Do
            objVO.obj_name = oFuncs.GetRefDescription(oParams, sChildType, "REF_OBJ_TYPE")
            If oErr.getNoOfErr > 0 Then Exit Do
            objVO.obj_type = sChildType
            objVO.Obj_order = rec.Fields("child_order").Value
            ' Recursion stops when a child's type is not itself MR.
            Add_Object_With_Parent(oParams, objVO, parentID, 0, True, True, True)
            If oErr.getNoOfErr > 0 Then Exit Do

            rec.MoveNext()
        Loop

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Add_Objects_To_MR"
            oErr.UserDesc = "Fail to add default objects to MR"
            oErr.Time = Now()
            oErr.Push()
        End If

        rec = Nothing
        recTemplate = Nothing
        oDataLayer = Nothing
    End Sub
    ''' <summary>
    ''' Returns an empty string when the item can still be deleted, and always for PROJECT and
    ''' MRD_PROJECT keys. Otherwise it returns a message when the object read at the version has an
    ''' empty status. A version of 0 means the current view version.
    ''' </summary>
    Public Function Check_Object_Delete(ByRef oParams As cParams, ByVal obj_key As String, Optional ByVal lVersion As Long = 0) As String
        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim obj_id As Integer
        Dim obj_type As String
        Dim oTraceVO As cObjectVO
        Dim rec As New ADODB.Recordset
        oTraceVO = New cObjectVO
        Check_Object_Delete = ""
        obj_type = oFuncs.Get_Object_Type(obj_key)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        If obj_type = "PROJECT" Or obj_type = "MRD_PROJECT" Then Exit Function
        obj_id = oFuncs.Get_Object_ID(obj_key)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        If lVersion = 0 Then lVersion = oParams.gViewVersion
        oTraceVO = oDataLayer.Get_Objects_byPK(oParams, obj_id, lVersion, True, False, False)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        ' An empty status is taken as the row no longer being present at this version.
        If oTraceVO.obj_status = "" Then
            Check_Object_Delete = "This item is already deleted by another user."
            Exit Function
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Check_Object_Delete"
            oErr.UserDesc = "Fail to get object data from DB"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
        oTraceVO = Nothing
        rec = Nothing

    End Function
    ''' <summary>
    ''' Runs the caller's path query and returns a message when it yields fewer than lCount rows.
    ''' For example, lCount 3 with 2 rows returned gives the message. An empty query returns an
    ''' empty string without reaching the database.
    ''' </summary>
    Public Function Check_Target_Path(ByRef oParams As cParams, ByVal qryStr As String, ByVal lCount As Short) As String

        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim lPathCount As Short

        Check_Target_Path = ""
        If qryStr = "" Then GoTo Err_

        lPathCount = oDataLayer.Get_Object_Path_RecordCount(oParams, qryStr)
        If oErr.getNoOfErr > 0 Then GoTo Err_

        If lPathCount < lCount Then
            Check_Target_Path = "This item is already moved by another user."
            GoTo Err_
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Check_Target_Path"
            oErr.UserDesc = "check target path"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing

    End Function
    ''' <summary>
    ''' Sets lock_user on one object, or on the object and all its children when withObjChildren is
    ''' True. Unlocking to gNotLockedUserID also deletes the temp rows of the same objects. When the
    ''' logged-in user locks a single object, its description is stored in the temp row and
    ''' pinEditInd is cleared. A lock by another user, or on a subtree, changes only the lock.
    ''' </summary>
    Public Sub Lock_Object(ByRef oParams As cParams, ByVal Obj_id As Long, ByVal lock_user As Long, _
                 Optional ByVal withObjChildren As Boolean = False, Optional ByVal bUseLocalConn As Boolean = True, Optional ByVal sObjDescription As String = "")

        On Error GoTo Err_

        Dim oDataLayer As New cDataLayer
        Dim sPathStr As String = Nothing

        If withObjChildren Then
            ' The children are returned as a path string, which is then passed to the lock and
            ' temp-row calls in place of a single id.
            sPathStr = oFuncs.Get_All_Children(oParams, Obj_id, -1, -1, False, False, Nothing, True)
            If oErr.getNoOfErr > 0 Then GoTo Err_
            oDataLayer.Upd_Lock_User(oParams, sPathStr, lock_user)
        Else
            oDataLayer.Upd_Lock_User(oParams, Obj_id, lock_user)
        End If
        ' One check covers both lock branches.
        If oErr.getNoOfErr > 0 Then GoTo Err_
        If lock_user = oParams.gNotLockedUserID Then
            If withObjChildren Then
                oDataLayer.Del_Object_Temp(oParams, sPathStr)
            Else
                oDataLayer.Del_Object_Temp(oParams, Obj_id)
            End If
        Else
            If withObjChildren = False And lock_user = oParams.gUserLoggedInID Then
                ' Quotes are doubled because the description is embedded in SQL by the data layer.
                sObjDescription = Replace(sObjDescription, "'", "''")
                oDataLayer.Upd_OBJECT_TEMP_Description(oParams, Obj_id, sObjDescription)
                If oErr.getNoOfErr > 0 Then GoTo Err_
                oDataLayer.Upd_OBJECTS_pinEditInd(oParams, Obj_id, 0)
            End If
        End If

Err_:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Lock_Object"
            oErr.UserDesc = "Fail to lock user"
            oErr.Time = Now()
            oErr.Push()
        End If

        oDataLayer = Nothing
    End Sub
End Class
