Imports ADODB
Imports System.Globalization
Imports System.Windows.Forms
Imports MSXML2


Partial Friend Class cDataLayer

    ''' <summary>
    ''' Normalizes a comma-separated ID list so it can be placed directly inside an SQL IN (...)
    ''' clause. Each piece is trimmed, parsed as a Long and written back in invariant form, so " 12,
    ''' 007 ,+3" becomes "12,7,3". Duplicates are kept. An empty string fails because Split returns
    ''' one empty element. So does a blank entry such as "1,,2", a non-numeric piece, or a value
    ''' outside the Long range; each of these throws ArgumentException.
    ''' </summary>
    Private Function ToIdList(ByVal sIDs As String) As String
        Dim aParts() As String = sIDs.Split(","c)
        Dim lId As Long
        For i As Integer = 0 To aParts.Length - 1
            If Not Long.TryParse(aParts(i).Trim(), lId) Then
                Throw New ArgumentException("Invalid ID list: " & sIDs)
            End If
            ' Writing the parsed number back, not the raw text, drops whitespace, leading zeros
            ' and a plus sign, so only digits and an optional minus sign reach the query text.
            aParts(i) = lId.ToString(CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", aParts)
    End Function

    ''' <summary>
    ''' Allows only the two logical connectors that the filter XML may supply between searches and
    ''' groups. Nothing is treated as an empty string, and input is trimmed and upper-cased, so " or
    ''' " returns "OR". Anything else, including an empty string, throws ArgumentException.
    ''' </summary>
    Private Function ToSqlCondition(ByVal sCondition As String) As String
        Dim sNormalized As String = If(sCondition, "").Trim().ToUpperInvariant()
        Select Case sNormalized
            Case "AND", "OR"
                Return sNormalized
            Case Else
                Throw New ArgumentException("Invalid filter condition: " & sCondition)
        End Select
    End Function

    ''' <summary>
    ''' Returns the rows of OBJECTS_VER_VIEW for the given object IDs at one view version, joined to
    ''' OBJECTS, as a disconnected client-side recordset. selectedAllColumns switches between a
    ''' short column set and a full one with parent and prefix data. On any error, including a bad
    ''' ID list thrown by ToIdList, control jumps to Handler, the error is pushed onto oErr, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function Get_Objects_By_ObjStr(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal ObjID As String, ByVal verView As Integer, Optional ByVal selectedAllColumns As Boolean = False, Optional ByRef sWithoutActionType As String = "", Optional ByVal sQry As String = "", Optional ByVal bGetLinks As Boolean = False, Optional ByVal bGetHead As Boolean = False) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRs As New ADODB.Recordset
        Dim sSql As String = ""
        Dim sActionTypeCond As String = ""

        ' The normalized list replaces the caller's text, so a malformed list stops here before
        ' any SQL is built.
        ObjID = ToIdList(ObjID)

        ' The excluded action type is quoted as a string literal, with single quotes doubled so
        ' the value cannot end the literal early.
        If sWithoutActionType <> "" Then
            sActionTypeCond = " and V.action_type<>'" & Replace(sWithoutActionType, "'", "''") & "' "
        End If

        ' The short form adds obj_type from OBJECTS. Obj_Index and Level are aliases of
        ' Action_type and view_version, so callers can read either name. Deleted rows ('DEL') are
        ' excluded in both forms.
        If Not selectedAllColumns Then
            sSql = " SELECT V.*,O.obj_type  ,V.Action_type as Obj_Index,V.view_version as Level " & _
                    " FROM OBJECTS_VER_VIEW V , OBJECTS O WHERE V.id in (" & ObjID & ") and V.view_version=" & verView & " and V.id=O.id " & _
                    " and V.action_type<>'DEL'"

            If Not bGetLinks Then
                sSql &= " and V.action_type<>'LINK'"
            End If
        Else
            ' The full form left-joins V1, the parent's version row at the same view version,
            ' matched through parent_original_id, to expose parent_objid. User_Prefix is computed
            ' per object: when the type's User_Prefix is empty it is Obj_key; otherwise it is the
            ' prefix plus "-" plus the object ID, e.g. prefix 'REQ' and ID 42 give 'REQ-42'.
            sSql = " SELECT O.*,V.view_version,V.Action_type,V.original_id,V.parent_original_id,V1.ID as parent_objid , User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END  ,V.Action_type as Obj_Index,V.view_version as Level " & _
                 " FROM OBJECTS O , OBJECTS_VER_VIEW V left outer join OBJECTS_VER_VIEW V1  " & _
                 " On V.parent_original_id=V1.Original_id  and V1.view_version=" & verView & " , OBJ_TYPE T  WHERE V.id in (" & ObjID & ") and V.view_version=" & verView & " and V.id=O.id " & _
                    " and V.action_type<>'DEL' and T.Obj_type=O.Obj_type "

            If Not bGetLinks Then
                ' isnull keeps objects whose parent join found no row. Without it, NULL<>'LINK'
                ' would be unknown and those rows would be dropped.
                sSql &= " and V.action_type<>'LINK' and isnull(V1.action_type,'')<>'LINK'"

            End If
            ' HEAD_VER rows are filtered only in the full-columns form; in the short form bGetHead
            ' has no effect.
            If Not bGetHead Then
                sSql &= " and V.action_type<>'HEAD_VER'"
            End If
        End If

        ' Both extras are appended after every built condition. sQry goes in verbatim, so it must
        ' start with its own connector, such as " and ...", or with a trailing clause such as "
        ' order by ...".
        sSql &= sActionTypeCond
        sSql &= sQry

        ' A client-side cursor with batch-optimistic locking is what allows the recordset to be
        ' detached below and still be read and edited offline.
        oRs.CursorLocation = [ADODB].CursorLocationEnum.adUseClient
        oRs.Open(sSql, oConn, [ADODB].CursorTypeEnum.adOpenKeyset, [ADODB].LockTypeEnum.adLockBatchOptimistic)
        Get_Objects_By_ObjStr = oRs
        ' Setting ActiveConnection to Nothing detaches the recordset, so it stays usable after
        ' oConn is closed. The return value was already assigned and refers to the same object.
        oRs.ActiveConnection = Nothing

' Reached both after an error and by normal fall-through; Err.Number 0 means success, so nothing
' is logged. Error number 1 is treated as a system-made message and gets no stack trace. Setting
' oRs to Nothing afterwards clears only the local variable, not the returned recordset.
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Objects_By_ObjStr"
            oErr.UserDesc = Trace & ", note:Failed to get OBJECTS_VER_VIEW. SQL query is:" & vbNewLine & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRs = Nothing
    End Function

    ''' <summary>
    ''' Reads the grid column definitions stored for one form and grid name as a detached recordset.
    ''' GroupOn repeats frm_name under a second column name for callers that group on it.
    ''' </summary>
    Public Function Get_SYS_GRID_COLUMNS(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal sFrmName As String, ByVal sGrdName As String) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRs As New ADODB.Recordset
        Dim sSql As String, WithOutActionType As String
        oRs.CursorLocation = [ADODB].CursorLocationEnum.adUseClient
        ' Both names are embedded as quoted literals with single quotes doubled.
        sSql = "select *,frm_name as GroupOn from SYS_GRID_COLUMNS  Where frm_name='" & Replace(sFrmName, "'", "''") & "' and grd_name='" & Replace(sGrdName, "'", "''") & "'" & WithOutActionType
        oRs.Open(sSql, oConn, [ADODB].CursorTypeEnum.adOpenKeyset, [ADODB].LockTypeEnum.adLockBatchOptimistic)
        Get_SYS_GRID_COLUMNS = oRs
        oRs.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_SYS_GRID_COLUMNS"
            oErr.UserDesc = Trace & ", note:Fail to Get from SYS_GRID_COLUMNS. SQL query is:" & vbNewLine & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRs = Nothing
    End Function
    ''' <summary>
    ''' Reads ITEM_DATA rows for a project, optionally narrowed to one Obj_type and to a set of
    ''' column names. sColName goes into the IN (...) list as given, so the caller passes an
    ''' already-quoted, comma-separated list such as "'A','B'".
    ''' </summary>
    Public Function Get_ITEM_DATA(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Integer, Optional ByVal sType As String = "", Optional ByVal sColName As String = "") As ADODB.Recordset
        On Error GoTo Handler
        Dim oRs As New ADODB.Recordset
        Dim sSql As String, sType1 As String = "", sColName1 As String = ""
        Dim sProjectID As String = ""

        If sType <> "" Then
            sType1 = " And Obj_type='" & Replace(sType, "'", "''") & "'"
        End If

        If sColName <> "" Then
            sColName1 = " And Column_name in (" & sColName & ")"
        End If

        ' Scalar subquery that resolves the Project_id to match. If object lProjectID is an
        ' MRD_PROJECT, the ID of the MRD_MANAGER object is used; for any other type, lProjectID
        ' itself is used. For example, project 15 of type MRD_PROJECT with manager object 3
        ' matches Project_id=3. If no object has ID lProjectID, the subquery yields NULL and no
        ' rows match.
        sProjectID = "(select id=case obj_type when 'MRD_PROJECT' then (select id from objects where obj_type='MRD_MANAGER') else " & lProjectID & " END from objects where id=" & lProjectID & ")"

        oRs.CursorLocation = [ADODB].CursorLocationEnum.adUseClient

        sSql = "select * from ITEM_DATA  Where Project_id=" & sProjectID & sType1 & sColName1

        oRs.Open(sSql, oConn, [ADODB].CursorTypeEnum.adOpenKeyset, [ADODB].LockTypeEnum.adLockBatchOptimistic)
        Get_ITEM_DATA = oRs
        oRs.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_ITEM_DATA"
            oErr.UserDesc = Trace & ", note:Fail to Get from SYS_GRID_COLUMNS. SQL query is:" & vbNewLine & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRs = Nothing
    End Function

    ''' <summary>
    ''' Builds and runs the step-level execution history query. It joins executions, test cases,
    ''' runs, users, run cases, run steps and steps, restricts them by view versions, optional ID
    ''' lists and an XML filter, and returns rows with the newest run first. For each referenced run
    ''' parameter found in the shared gRSTestParameters recordset, it adds one computed column and
    ''' appends that parameter's ID to the ByRef sRunParameterIDs.
    ''' </summary>
    Public Function Get_Search_Exec_History_Steps_Filter(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Long, ByVal sXML As String, ByVal verView As Long, ByVal sTestCaseIDs As String, ByVal sExecIDs As String, ByVal sExecGroupIDs As String, Optional ByRef sRunParameterIDs As String = "", Optional ByVal sSolutionProjects As String = "") As ADODB.Recordset
        On Error GoTo Handler
        Dim oRs As New ADODB.Recordset
        Dim xmlDoc As MSXML2.DOMDocument
        Dim xmlNodeIterator As MSXML2.IXMLDOMNode
        Dim sItemName As String, sCondition As String, sOperator As String, sValue As String, sType As String, sFieldName As String
        Dim iGroupsCount As Integer, iSearchGroupsCount As Integer, sTempGroup As String
        Dim SQL As String, sTemp As String
        Dim j As Integer
        Dim ArrRunParam() As String
        Dim sParamsQuery As String
        Dim sTempPrm_Name As String, sTempPrm_Val As String
        Dim sVerField As String, sVerFieldPrarams As String
        Dim sSolutionProjectsTemp As String

        Dim sExecIDsWhere As String, sExecGroupIDsWhere As String, sTestCaseIDsWhere As String

        xmlDoc = New MSXML2.DOMDocument
        ' Executions are matched against the listed solution projects as view versions, or only
        ' against verView when no list is given.
        If sSolutionProjects = "" Then
            sSolutionProjectsTemp = CStr(verView)
        Else
            sSolutionProjectsTemp = ToIdList(sSolutionProjects)
        End If

        If sTestCaseIDs <> "" Then
            sTestCaseIDsWhere = " And E.Test_case_id in (" & ToIdList(sTestCaseIDs) & ")"
        End If

        If sExecIDs <> "" Then
            sExecIDsWhere = " And E.Test_exec_id in (" & ToIdList(sExecIDs) & ")"
        End If
        ' Group IDs select the executions whose Parent_original_id equals a group's Original_id,
        ' that is, the children of those groups.
        If sExecGroupIDs <> "" Then
            sExecGroupIDsWhere = " And E.Test_exec_id in  (Select distinct V1.ID from Objects_ver_view V1,Objects_ver_view V2 where  V2.ID in (" & ToIdList(sExecGroupIDs) & ") And V2.Original_id=V1.Parent_original_id)"
        End If


        oRs.CursorLocation = [ADODB].CursorLocationEnum.adUseClient
        ' If the XML cannot be loaded or has no Filter root, selectSingleNode("/Filter") returns
        ' Nothing, the hasChildNodes call below raises an error, and control goes to Handler.
        xmlDoc.loadXML(sXML)
        ' A defect ID of 0 becomes NULL; a NULL ID falls to the else branch and stays NULL.
        sVerFieldPrarams = " Step_defect_id = case RS.Defect_id " & _
                           " when 0 then Null" & _
                           " when Null then Null " & _
                           " else RS.Defect_id " & _
                           " end "

        ' This text deliberately has no SELECT keyword. The parameter columns built later are
        ' placed before it, so it can be completed only at the final assembly step. Linked
        ' execution copies are skipped, and only steps owned by T_CASE objects are joined.
        SQL = " OE.Obj_name as Exec_name,OE.Obj_status as Exec_status,OE.ID as Exec_id ," & _
            " OC.Obj_name as Test_name , RC.ID as Test_Run_Case_ID , RC.TestCase_status as Test_status,OC.ID as Test_id ," & _
            " R.Run_name as Run_name,R.Status as Run_status,R.Run_version as Run_version,R.Created_date as Run_date,R.ID as Run_id ,U.User_name as Run_by ,R.Cycle," & _
            " S.Expected_res as Step_expected,S.Description as Step_description , S.ID as Step_id , S.Step_no as Step_order , " & _
            " RS.Actual_results as Step_actual, RS.Step_status as Step_status ,RS.ID as Step_Run_ID," & sVerFieldPrarams & _
            " from TEST_EXEC E , OBJECTS OE , OBJECTS_VER_VIEW VE , OBJECTS OC , TEST_RUN R , Users U ,TEST_RUN_CASES RC, TEST_RUN_STEPS RS , STEPS S  " & _
            " Where E.Test_exec_id=OE.ID  And OE.ID=VE.ID  And VE.View_version in (" & sSolutionProjectsTemp & ")" & _
            " And VE.Action_type<>'LINK' And E.Test_case_id=OC.ID  And E.Test_exec_id=R.TestExec_id  And R.ID=RC.Test_run_id  And RC.ExecutionSet_id=E.id " & _
            " And R.ID=RS.Test_run_id  And RS.Test_case_id=OC.ID  And R.User_id=U.ID  And RS.Step_id=S.ID  And S.Obj_type='T_CASE'"

        ' Expected shape: /Filter/Field[@Name] holding Group[@ID] elements, each holding
        ' Search[@ID] elements with Condition, Operator, Type and FieldName attributes and the
        ' value as text. Group and Search IDs are looked up by counter, so they must run 1, 2, 3
        ' without gaps. A gap makes selectSingleNode return Nothing and raises an error.
        If xmlDoc.selectSingleNode("/Filter").hasChildNodes Then
            For Each xmlNodeIterator In xmlDoc.selectNodes("/Filter/Field")
                sItemName = xmlNodeIterator.selectSingleNode("@Name").text
                Select Case sItemName
                    Case "Cycle"
                        sVerField = "R.Cycle"
                    Case "Run Status"
                        sVerField = "R.Status"
                    Case "Run Version"
                        sVerField = "R.Run_version"
                    Case "Step Status"
                        sVerField = "RS.Step_status"
                    Case "Run Date"
                        sVerField = "R.Created_date"
                    Case "Run By"
                        sVerField = "R.User_id"
                    Case "Test Run Status"
                        sVerField = "RC.TestCase_status"
                    Case "Test Parameters"
                        sVerField = "RC.ID"
                    Case "Run Parameters"
                        sVerField = "R.ID"
                    Case "Execution Name"
                        sVerField = "OE.Obj_name"
                End Select
                Select Case sItemName
                    ' Each group adds its own AND clause, keeping a run case only if it is the
                    ' highest C.ID per test case among run cases whose status matches the group's
                    ' searches. Operator and value are first translated to codes through the
                    ' reference tables. The first search's Condition is ignored; later searches
                    ' are joined by theirs. Two searches give roughly "AND (RC.ID in (select
                    ' max(C.ID) ... And ( C.TestCase_status op 'x' OR C.TestCase_status op 'y')
                    ' group by Test_Case_ID))".
                    Case "Last Test Run Status"
                        For iGroupsCount = 1 To xmlNodeIterator.selectNodes("Group").length 'All Groups
                            sTempGroup = "Group[@ID='" & iGroupsCount & "']/"
                            SQL = SQL & " AND ("
                            For iSearchGroupsCount = 1 To xmlNodeIterator.selectNodes(sTempGroup & "Search").length
                                sCondition = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@Condition").text
                                sOperator = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@Operator").text
                                sValue = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/.").text
                                sOperator = oFuncs.GetRefCode(oErr, sOperator, "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then GoTo Handler
                                sValue = oFuncs.GetRefCode(oErr, sValue, "REF_T_RUN_STATUS")
                                If oErr.getNoOfErr > 0 Then GoTo Handler

                                If iSearchGroupsCount = 1 Then
                                    SQL = SQL & "RC.ID in ( select max(C.ID) from TEST_EXEC T,TEST_RUN_CASES C where T.ID=C.ExecutionSet_id And ( "
                                End If
                                If iSearchGroupsCount > 1 Then
                                    SQL = SQL & " " & ToSqlCondition(sCondition)
                                End If

                                SQL = SQL & " C.TestCase_status " & sOperator & " '" & Replace(sValue, "'", "''") & "'"

                                ' Closes the "And (" that the first search opened, once the last
                                ' search of the group is written.
                                If iSearchGroupsCount = xmlNodeIterator.selectNodes(sTempGroup & "Search").length Then SQL = SQL & ")"
                            Next 'iSearchGroupsCount loop
                            SQL = SQL & " group by Test_Case_ID))"
                        Next 'iGroupsCount
                    Case "Show Only Tests With Reported Defects"
                        ' Reads the field's own text through an absolute path. "Yes" keeps only
                        ' test cases where some run step has a defect ID above 0; any other value
                        ' adds nothing.
                        sValue = xmlNodeIterator.selectSingleNode("/Filter/Field[@Name='Show Only Tests With Reported Defects']").text
                        If sValue = "Yes" Then

                            SQL &= " And E.Test_case_id in (Select distinct Test_case_id from TEST_RUN_STEPS  Where Defect_id is not null and Defect_id>0)"

                        End If
                    ' The first group opens " AND (" and later groups are joined by their own
                    ' Condition attribute. Each group is wrapped in parentheses, and the outer
                    ' bracket closes after the last group. Two groups give " AND ((p1 OR p2) AND
                    ' (p3))". Each predicate text comes from Get_Filter_Value_For_ExecHistory.
                    Case "Cycle", "Run Status", "Run Version", "Step Status", "Run Date", "Run By", "Test Run Status", "Test Parameters", "Run Parameters", "Work Plan Status", "Execution Name"
                        For iGroupsCount = 1 To xmlNodeIterator.selectNodes("Group").length 'All Groups
                            sTempGroup = "Group[@ID='" & iGroupsCount & "']/"

                            If iGroupsCount = 1 Then
                                SQL &= " AND ("
                            Else
                                SQL &= " " & ToSqlCondition(xmlNodeIterator.selectSingleNode(sTempGroup & "@Condition").text) & " "
                            End If
                            SQL &= "("
                            For iSearchGroupsCount = 1 To xmlNodeIterator.selectNodes(sTempGroup & "Search").length
                                sCondition = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@Condition").text
                                sOperator = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@Operator").text
                                sValue = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/.").text
                                sType = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@Type").text

                                sOperator = oFuncs.GetRefCode(oErr, sOperator, "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then GoTo Handler
                                sFieldName = xmlNodeIterator.selectSingleNode(sTempGroup & "Search[@ID='" & iSearchGroupsCount & "']/@FieldName").text
                                If iSearchGroupsCount > 1 Then SQL = SQL & " " & ToSqlCondition(sCondition) & " "
                                SQL = SQL & oFuncs.Get_Filter_Value_For_ExecHistory(oErr, oConn, verView, sVerField, sOperator, sValue, sItemName, sFieldName, True)
                                If oErr.getNoOfErr > 0 Then GoTo Handler

                                ' For Run Parameters, a numeric FieldName is a parameter ID. IDs
                                ' are gathered in sTemp, e.g. searches on 4, 9 and 4 give "4,9,4",
                                ' and are later turned into output columns.
                                If sItemName = "Run Parameters" Then
                                    If sFieldName <> "" And IsNumeric(sFieldName) Then
                                        If sTemp <> "" Then sTemp = sTemp & ","
                                        sTemp = sTemp & sFieldName
                                    End If
                                End If

                            Next 'iSearchGroupsCount loop
                            SQL = SQL & ")"
                            If iGroupsCount = xmlNodeIterator.selectNodes("Group").length Then SQL = SQL & ")" ' OrCloseBracket
                        Next 'iGroupsCount
                End Select
            Next
        End If

        ' The collected IDs go through Get_Distinct_Values and are then checked one by one against
        ' gRSTestParameters. Each ID found adds a column named after Param_name in brackets,
        ' holding the ref-value description of that run's recorded parameter value. Parameter 9
        ' named Browser yields "[Browser]=(Select ...),". The trailing comma is needed because the
        ' base column list follows directly. The Filter set here stays on the shared recordset
        ' after the method returns.
        If sTemp <> "" Then
            sTemp = oFuncs.Get_Distinct_Values(sTemp, ",", "")
            ArrRunParam = Split(sTemp, ",")
            For j = LBound(ArrRunParam) To UBound(ArrRunParam)
                gRSTestParameters.Filter = "ID=" & ArrRunParam(j)
                If gRSTestParameters.RecordCount > 0 Then
                    If sRunParameterIDs <> "" Then sRunParameterIDs = sRunParameterIDs & ","
                    sRunParameterIDs = sRunParameterIDs & ArrRunParam(j)
                    sTempPrm_Name = "[" & gRSTestParameters.Fields("Param_name").Value & "]"
                    sTempPrm_Val = sTempPrm_Name & "=(Select description from SYS_REF_VALUES S,EXECUTION_SET_PARAMS_HISTORY H " & _
                    " Where H.Test_Run_ID=R.ID And H.Param_ID=" & ArrRunParam(j) & " And " & _
                    " H.Param_Value=S.code And S.table_code='" & gRSTestParameters.Fields("Ref_Table").Value & "')"

                    sParamsQuery = sParamsQuery & sTempPrm_Val & ","
                End If
            Next
            ReDim ArrRunParam(0)
        End If

        ' Final order: SELECT, parameter columns, base columns with FROM and WHERE, XML filter
        ' clauses, then the ID restrictions built at the start.
        SQL = " Select " & sParamsQuery & SQL & sTestCaseIDsWhere & sExecGroupIDsWhere & sExecIDsWhere

        SQL = SQL & " order by R.Created_date desc"

        oRs.Open(SQL, oConn, [ADODB].CursorTypeEnum.adOpenKeyset, [ADODB].LockTypeEnum.adLockBatchOptimistic)
        Get_Search_Exec_History_Steps_Filter = oRs
        oRs.ActiveConnection = Nothing
Handler:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Search_Exec_History_Steps_Filter"
            ' The message carries both the generated SQL and the raw filter XML, so a malformed
            ' filter can be reproduced from the log.
            oErr.UserDesc = "Fail to Get objects. SQL query is:" & vbNewLine & SQL & vbNewLine & sXML
            oErr.Time = Now
            oErr.Push()
        End If
        oRs = Nothing
        xmlDoc = Nothing
        xmlNodeIterator = Nothing
    End Function

    ''' <summary>
    ''' Reads reference values, only those with Show_ind=1 unless bGetAll is True, sorted by table,
    ''' item order and description. It returns a detached recordset, or Nothing after an error has
    ''' been pushed onto oErr.
    ''' </summary>
    Public Function GetAll_Sys_Ref_Values(ByRef oErr As InfraStructure.cErr, ByRef oConn As ADODB.Connection, Optional ByVal bGetAll As Boolean = False) As ADODB.Recordset
        On Error GoTo Handler
        Dim oRs As New ADODB.Recordset
        Dim sSql As String, sWhere As String = ""
        If bGetAll = False Then
            sWhere = " where Show_ind=1 "
        End If
        oRs.CursorLocation = [ADODB].CursorLocationEnum.adUseClient
        ' In description, the first "<!code!>" marker is replaced by the description of that code
        ' in REF_OBJ_TYPE. For "New <!REQ!> item", '<!' is at position 5 and '!>' at 10. STUFF
        ' removes 10+2-5=7 characters from position 5, which is the whole marker, and SUBSTRING
        ' takes 10-5-2=3 characters from position 7, giving "REQ" as the lookup code. Descriptions
        ' without a marker are returned as they are, with NULL turned into an empty string.
        sSql = "SELECT S.table_code, S.ref_language, S.code, S.Is_default, S.User_def_code, S.Updated_date, S.Show_ind, S.is_complete, S.is_active, S.Item_Order,S.Is_freeze,S.Earned_value, " & _
                " description=CASE PATINDEX('%<!%', ISNULL(S.description,'')) WHEN 0 THEN ISNULL(S.description,'') ELSE " & _
                " STUFF(S.description, PATINDEX('%<!%', S.description), PATINDEX('%!>%', S.description)+2-PATINDEX('%<!%', S.description), (select description from sys_ref_values where table_code='REF_OBJ_TYPE' and code=SUBSTRING(S.description , PATINDEX('%<!%', S.description)+2,PATINDEX('%!>%', S.description)-PATINDEX('%<!%', S.description)-2))) END " & _
                " FROM SYS_REF_VALUES S " & sWhere & " order by table_code,item_order,description"
        oRs.Open(sSql, oConn, [ADODB].CursorTypeEnum.adOpenKeyset, [ADODB].LockTypeEnum.adLockBatchOptimistic)
        ' Here the recordset is detached before it is assigned as the return value; both names
        ' refer to the same object, so the order does not matter.
        oRs.ActiveConnection = Nothing
        GetAll_Sys_Ref_Values = oRs
Handler:
        If Err.Number <> 0 Then
            ' Unlike the other methods, the SQL text is added to Description as well as to
            ' UserDesc.
            oErr.Description = Err.Description & "  SQL: " & sSql
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetAll_Sys_Ref_Values"
            oErr.UserDesc = "Fail to Get from SYS_REF_VALUES. SQL query is:" & vbNewLine & sSql
            oErr.Time = Now
            oErr.Push()
        End If
        oRs = Nothing
    End Function

End Class
