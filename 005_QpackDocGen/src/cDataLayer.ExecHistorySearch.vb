Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo
Imports MSXML2
Imports InfraStructure


Partial Friend Class cDataLayer

    ''' <summary>
    ''' Builds and runs one query with one row per test case result in each run of an execution:
    ''' TEST_EXEC ties each execution to its test cases, and TEST_RUN_CASES holds the result of that
    ''' pair in a run. Filters from the XML in sXML and the optional ID lists narrow the rows. The
    ''' result is a disconnected recordset with the newest run first. On any failure the error goes
    ''' onto oErr and the function returns Nothing, because the return value is only assigned after
    ''' rs.Open succeeds. lProjectID is not read. Run parameter IDs that get columns are appended to
    ''' the caller's sRunParameterIDs.
    ''' </summary>
    Public Function Get_Search_Exec_History_Tests_Filter(ByRef oErr As cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Long, ByVal sXML As String, ByVal verView As Long, ByVal sTestCaseIDs As String, ByVal sExecIDs As String, ByVal sExecGroupIDs As String, Optional ByVal sSecondXML As String = "", Optional ByRef sRunParameterIDs As String = "", Optional ByVal sSolutionProjects As String = "") As ADODB.Recordset
        On Error GoTo ErrHandler
        Dim sSQL As String
        Dim rs As New ADODB.Recordset
        Dim doc As New MSXML2.DOMDocument
        Dim oNode As MSXML2.IXMLDOMNode

        Dim sField, sCmpField, sOperatorCode, sValue As String
        Dim sFilterFromSQL As String
        Dim sFilterExec As String
        Dim sFieldForSearch As String
        Dim sFieldName As String
        Dim sUpdateValue As String
        Dim nParentGroupCount As Integer
        Dim nFieldsCount As Integer
        Dim i As Integer
        Dim arrSpliped() As String
        Dim sParamName, sRunParamPrefix, sSelectFieldForInparam, sTestCaseSQL, sPID As String
        Dim sFilterGroupID As String
        ' sPID is the list of view versions that VE.View_version must be in: the single verView,
        ' or the solution's project list as formatted by SqlIdList.
        If sSolutionProjects = "" Then
            sPID = verView
        Else
            sPID = SqlIdList(sSolutionProjects)
        End If

        ' The three ID filters below are optional. An empty argument leaves its fragment empty, so
        ' it adds nothing when it is concatenated into the query later.
        If sTestCaseIDs <> "" Then
            sTestCaseSQL = " And E.Test_case_id in (" & SqlIdList(sTestCaseIDs) & ")"
        End If
        If sExecIDs <> "" Then
            sFilterExec = " And E.Test_exec_id in (" & SqlIdList(sExecIDs) & ")"
        End If
        If sExecGroupIDs <> "" Then
            ' Keeps executions whose parent original ID is the original ID of one of the listed
            ' groups, which selects the members of those groups.
            sFilterGroupID = " And E.Test_exec_id in  (Select distinct V1.ID from Objects_ver_view V1,Objects_ver_view V2 where  V2.ID in (" & SqlIdList(sExecGroupIDs) & ") And V2.Original_id=V1.Parent_original_id)"
        End If
        ' A client-side cursor is what allows rs.ActiveConnection to be set to Nothing after the
        ' open, so the caller gets a recordset detached from oConn.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' If sXML does not parse, selectSingleNode("/Filter") returns Nothing. The hasChildNodes
        ' call then raises, and control goes to ErrHandler.
        doc.loadXML(sXML)

        ' This starting value survives only when a field name matches no case in the first Select
        ' below. The branches that read sFieldForSearch are entered only for names that the first
        ' Select sets, so this value never reaches the SQL.
        sFieldForSearch = " Step_defect_id = case RS.Defect_id " & _
                                " when 0 then Null when Null then Null " & _
                                " else RS.Defect_id " & _
                                " end "

        ' This is the select list, FROM and WHERE without the word "Select". The run-parameter
        ' columns have to come before it, so the keyword is added when the query is assembled
        ' after the filter loop. The step columns are constants, so the rows carry the same column
        ' names as the runs query below. RC.ExecutionSet_id=E.id ties each run-case row to its own
        ' execution/test pair. Action_type 'LINK' rows of the view are excluded.
        sSQL = " OE.Obj_name as Exec_name,OE.Obj_status as Exec_status,OE.ID as Exec_id , " & _
               "OC.Obj_name as Test_name,RC.TestCase_status as Test_status,OC.ID as Test_id , " & _
        "R.Run_name as Run_name,R.Status as Run_status,R.Run_version as Run_version,R.Created_date as Run_date,R.ID as Run_id ,U.User_name as Run_by " & _
        ",R.Cycle, '' as Step_expected,'' as Step_description , '' as Step_id , 0 as Step_order ,0 as Step_Run_ID, " & _
         " '' as Step_defect_id, '' as Step_status ,'' as Step_actual, " & _
               " RC.ID as Test_Run_Case_ID " & _
               "  from TEST_EXEC E , OBJECTS OE , OBJECTS_VER_VIEW VE , OBJECTS OC , TEST_RUN R , Users U ,TEST_RUN_CASES RC " & _
               " Where E.Test_exec_id=OE.ID " & _
               " And OE.ID=VE.ID " & _
               " And VE.View_version in (" & sPID & ")" & _
               " And VE.Action_type<>'LINK'" & _
               " And E.Test_case_id=OC.ID " & _
               " And E.Test_exec_id=R.TestExec_id " & _
               " And R.ID=RC.Test_run_id " & _
               " And RC.ExecutionSet_id=E.id " & _
               " And R.User_id=U.ID "


        'Get the Fields List 
        If doc.selectSingleNode("/Filter").hasChildNodes Then
            ' Each Field node is one filter. Its Name attribute first picks the column to compare
            ' and then picks how the SQL is built.
            For Each oNode In doc.selectNodes("/Filter/Field")
                sField = oNode.selectSingleNode("@Name").text

                ' Generate the Query 
                Select Case sField
                    Case "Cycle"
                        sFieldForSearch = "R.Cycle"
                    Case "Run Status"
                        sFieldForSearch = "R.Status"
                    Case "Run Version"
                        sFieldForSearch = "R.Run_version"
                    Case "Step Status"
                        sFieldForSearch = "RS.Step_status"
                    Case "Run Date"
                        sFieldForSearch = "R.Created_date"
                    Case "Run By"
                        sFieldForSearch = "R.User_id"
                    Case "Test Run Status"
                        sFieldForSearch = "RC.TestCase_status"
                    Case "Test Parameters"
                        sFieldForSearch = "RC.ID"
                    Case "Run Parameters"
                        sFieldForSearch = "R.ID"
                    Case "Execution Name"
                        sFieldForSearch = "OE.Obj_name"

                End Select

                ' The XML layout read here is Field > Group[@ID=n] > Search[@ID=m]. Nodes are
                ' looked up by ID from 1 up to the node count, so IDs must run 1, 2, 3... without
                ' gaps. A missing ID makes selectSingleNode return Nothing, and reading .text on
                ' it raises.
                Select Case sField

                    ' For each group, this adds " AND (RC.ID in (select max(C.ID) ... And (cond1
                    ' OR cond2) group by Test_Case_ID))". The status conditions filter the rows
                    ' first, so the max is the highest run-case ID per test case among rows with a
                    ' matching status. Groups are always joined with AND; the group's own
                    ' @Condition is not read here.
                    Case "Last Test Run Status"
                        For nParentGroupCount = 1 To oNode.selectNodes("Group").length
                            sFilterFromSQL = "Group[@ID='" & nParentGroupCount & "']/"
                            ' Add the And Condition between the Search Items
                            sSQL = sSQL & " AND ("
                            For nFieldsCount = 1 To oNode.selectNodes(sFilterFromSQL & "Search").length
                                sCmpField = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Condition").text
                                sOperatorCode = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Operator").text
                                sValue = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/.").text

                                ' Get the operator
                                sOperatorCode = oFuncs.GetRefCode(oErr, sOperatorCode, "REF_FILTER_OPERATORS")
                                ' Errors from GetRefCode are already recorded in oErr. The jump
                                ' reaches ErrHandler with Err.Number still 0, so nothing more is
                                ' pushed, and the function returns Nothing.
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If

                                ' The search value is translated through REF_T_RUN_STATUS before
                                ' it is compared with C.TestCase_status.
                                sValue = oFuncs.GetRefCode(oErr, sValue, "REF_T_RUN_STATUS")
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If

                                ' The first search of a group opens the subquery and the bracket
                                ' around the status conditions. Later searches are preceded by the
                                ' connector from their own @Condition.
                                If nFieldsCount = 1 Then
                                    sSQL = sSQL & "RC.ID in ( select max(C.ID) from TEST_EXEC T,TEST_RUN_CASES C where T.ID=C.ExecutionSet_id And ( "
                                End If
                                If nFieldsCount > 1 Then
                                    sSQL = sSQL & " " & SqlConnector(sCmpField)
                                End If

                                ' Single quotes in the value are doubled, so a value such as O'K
                                ' becomes 'O''K' in the SQL literal.
                                sSQL = sSQL & " C.TestCase_status " & sOperatorCode & " '" & Replace(sValue, "'", "''") & "'"


                                ' After the last search of the group, this closes the bracket
                                ' around the status conditions. The subquery and the " AND ("
                                ' bracket are closed after the loop.
                                If nFieldsCount = oNode.selectNodes(sFilterFromSQL & "Search").length Then
                                    sSQL = sSQL & ")"
                                End If

                            Next

                            sSQL = sSQL & " group by Test_Case_ID))"
                        Next

                    ' The text is read through an absolute path, so it always comes from the first
                    ' Field with this name in the document. "Yes" keeps only test cases that have
                    ' a step with a positive Defect_id in any run. Any other value adds nothing.
                    Case "Show Only Tests With Reported Defects"
                        sValue = oNode.selectSingleNode("/Filter/Field[@Name='" & "Show Only Tests With Reported Defects" & "']").text

                        If sValue = "Yes" Then
                            sSQL = sSQL & " And E.Test_case_id in (Select distinct Test_case_id from TEST_RUN_STEPS  Where Defect_id is not null and Defect_id>0)"
                        End If

                    ' Builds the nested brackets " AND ((s1 AND s2) OR (s3))". Groups after the
                    ' first are joined by their own @Condition, and searches after the first by
                    ' theirs. The @Condition of the first group and of the first search in each
                    ' group are read but not used as connectors.
                    Case "Cycle", "Run Status", "Run Version", "Step Status", "Run Date", "Run By", "Test Run Status", "Test Parameters", "Run Parameters", "Execution Name"

                        For nParentGroupCount = 1 To oNode.selectNodes("Group").length
                            sFilterFromSQL = "Group[@ID='" & nParentGroupCount & "']/"

                            If nParentGroupCount = 1 Then
                                sSQL = sSQL & " AND ("
                            Else
                                ' SqlConnector raises error 5 for anything other than AND or OR,
                                ' which ends the whole query build in ErrHandler.
                                sSQL = sSQL & " " & SqlConnector(oNode.selectSingleNode(sFilterFromSQL & "@Condition").text) & " "
                            End If
                            ' Add the And Condition between the Search Items
                            sSQL = sSQL & "("
                            For nFieldsCount = 1 To oNode.selectNodes(sFilterFromSQL & "Search").length
                                sCmpField = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Condition").text
                                sOperatorCode = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Operator").text
                                sValue = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/.").text
                                ' Each Search needs the Condition, Operator, Type and FieldName
                                ' attributes, because every one of them is read with .text, which
                                ' raises when the attribute is absent.
                                sUpdateValue = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Type").text

                                ' Get the operator
                                sOperatorCode = oFuncs.GetRefCode(oErr, sOperatorCode, "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If

                                sFieldName = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@FieldName").text

                                If nFieldsCount > 1 Then
                                    sSQL = sSQL & " " & SqlConnector(sCmpField) & " "
                                End If
                                ' The comparison text comes whole from
                                ' Get_Filter_Value_For_ExecHistory. It receives the column chosen
                                ' above, the translated operator, the raw value, the field name
                                ' and the search's FieldName, and its result is appended
                                ' unchanged.
                                sSQL = sSQL & oFuncs.Get_Filter_Value_For_ExecHistory(oErr, oConn, verView, sFieldForSearch, sOperatorCode, sValue, sField, sFieldName, True)
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If
                                ' For "Run Parameters", a numeric FieldName is collected as a
                                ' parameter ID. Each collected ID that is found later gets its own
                                ' result column.
                                If sField = "Run Parameters" Then
                                    If sFieldName <> "" And IsNumeric(sFieldName) Then
                                        If sSelectFieldForInparam <> "" Then
                                            sSelectFieldForInparam = sSelectFieldForInparam & ","
                                        End If
                                        sSelectFieldForInparam = sSelectFieldForInparam & sFieldName
                                    End If
                                End If

                            Next

                            ' This closes the bracket of this group. After the last group, the
                            ' next step also closes the " AND (" opened by the first group.
                            sSQL = sSQL & ")"  ' close the outer Bracket

                            If nParentGroupCount = oNode.selectNodes("Group").length Then
                                sSQL = sSQL & ")"
                            End If

                        Next
                End Select

            Next

        End If


        ' For each parameter ID that gTestParameters' shared recordset gTRSestParameters holds,
        ' this adds a column "[Param_name]=(subquery)," before the select list. The subquery gives
        ' the description of the value recorded for that run in the parameter's reference table.
        ' For example, FieldName 12 whose row is found adds "[name]=(... H.Param_ID=12 ...
        ' S.table_code='ref'),". The trailing comma is needed because the fixed columns follow it.
        If sSelectFieldForInparam <> "" Then
            sSelectFieldForInparam = oFuncs.Get_Distinct_Values(sSelectFieldForInparam, ",", "")

            arrSpliped = Split(sSelectFieldForInparam, ",")

            For i = LBound(arrSpliped) To UBound(arrSpliped)
                ' Filtering the shared recordset by ID tests whether the parameter exists. An ID
                ' with no row gets no column and is not added to sRunParameterIDs.
                gRSTestParameters.Filter = "ID=" & arrSpliped(i)
                If gRSTestParameters.RecordCount > 0 Then
                    If sRunParameterIDs <> "" Then
                        sRunParameterIDs = sRunParameterIDs & ","
                    End If
                    sRunParameterIDs = sRunParameterIDs & arrSpliped(i)
                    sParamName = "[" & gRSTestParameters.Fields("Param_name").Value & "]"
                    sRunParamPrefix = sRunParamPrefix & sParamName & "=(Select description from SYS_REF_VALUES S,EXECUTION_SET_PARAMS_HISTORY H " & _
                                        " Where H.Test_Run_ID=R.ID And H.Param_ID=" & arrSpliped(i) & " And " & _
                                        " H.Param_Value=S.code And S.table_code='" & gRSTestParameters.Fields("Ref_Table").Value & "')"
                    sRunParamPrefix = sRunParamPrefix & ","

                End If
            Next
            ' This clears the filter so later readers of gRSTestParameters see every row again.
            gRSTestParameters.Filter = ADODB.FilterGroupEnum.adFilterNone
            ReDim arrSpliped(0)
        End If
        ' The query is assembled in this order: keyword, parameter columns, fixed list with FROM
        ' and joins plus the filter conditions, then the ID filters. Every part after the keyword
        ' starts with " And", or is empty.
        sSQL = " Select " & sRunParamPrefix & sSQL & sTestCaseSQL & sFilterGroupID & sFilterExec

        ' sSecondXML is appended verbatim, and the three ID filters are repeated after it so they
        ' also apply to the text it adds. Its text must therefore end at a point where " And ..."
        ' is valid.
        If sSecondXML <> "" Then
            sSQL = sSQL & sSecondXML & sTestCaseSQL & sFilterGroupID & sFilterExec
        End If


        ' The single ORDER BY comes last, after any text from sSecondXML, so it sorts all the
        ' rows.
        sSQL = sSQL & " order by R.Created_date desc"

        ' The return value holds the same recordset object, so disconnecting rs below also
        ' disconnects the returned recordset. Setting rs to Nothing at the end only drops the
        ' local variable.
        rs.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        ' Return the recordset
        Get_Search_Exec_History_Tests_Filter = rs

        rs.ActiveConnection = Nothing

' On success, control falls through here with Err.Number 0 and nothing is pushed. On failure,
' UserDesc records the SQL built so far and the input XML.
ErrHandler:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1 skips reading the exception's stack and target method.
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Search_Exec_History_Tests_Filter"
            oErr.UserDesc = "Fail to Get objects. SQL query is:" & vbNewLine & sSQL & vbNewLine & sXML
            oErr.Time = Now
            oErr.Push()
        End If

        rs = Nothing
        doc = Nothing
        oNode = Nothing
    End Function

    ''' <summary>
    ''' This is the run-level counterpart of the tests query: one row per run of an execution, with
    ''' the test and step columns filled by constants. sTestCaseIDs keeps executions that contain
    ''' any of those test cases, through TEST_EXEC. There is no sSecondXML here. Errors follow the
    ''' same pattern as the tests query: they are pushed to oErr and the function returns Nothing.
    ''' lProjectID is not read.
    ''' </summary>
    Public Function Get_Search_Exec_History_Runs_Filter(ByRef oErr As cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Long, ByVal sXML As String, ByVal verView As Long, ByVal sTestCaseIDs As String, ByVal sExecIDs As String, ByVal sExecGroupIDs As String, Optional ByRef sRunParameterIDs As String = "", Optional ByVal sSolutionProjects As String = "") As ADODB.Recordset
        On Error GoTo ErrHandler
        Dim sSQL As String
        Dim rs As New ADODB.Recordset
        Dim doc As New MSXML2.DOMDocument
        Dim oNode As MSXML2.IXMLDOMNode

        Dim sField, sCmpField, sOperatorCode, sValue As String
        Dim sFilterFromSQL As String
        Dim sFilterExec As String
        Dim sFieldForSearch As String
        Dim sUpdateValue As String

        Dim nParentGroupCount As Integer
        Dim nFieldsCount As Integer
        Dim i As Integer
        Dim arrSpliped() As String
        Dim sParamName, sRunParamPrefix, sSelectFieldForInparam, sPID As String
        Dim sFilterGroupID As String
        Dim sFieldName As String
        Dim sTestCaseSQL As String
        If sSolutionProjects = "" Then
            sPID = verView
        Else
            sPID = SqlIdList(sSolutionProjects)
        End If


        ' This query has no TEST_EXEC join, so the test-case filter is expressed as a subquery on
        ' TEST_EXEC that selects execution IDs.
        If sTestCaseIDs <> "" Then
            sTestCaseSQL = " And OE.ID in (Select distinct test_exec_id From TEST_EXEC where test_case_id in (" & SqlIdList(sTestCaseIDs) & "))"
        End If
        If sExecIDs <> "" Then
            sFilterExec = " And OE.ID in (" & SqlIdList(sExecIDs) & ")"
        End If
        If sExecGroupIDs <> "" Then
            sFilterGroupID = " And OE.ID in  (Select distinct V1.ID from Objects_ver_view V1,Objects_ver_view V2 where  V2.ID in (" & SqlIdList(sExecGroupIDs) & ") And V2.Original_id=V1.Parent_original_id)"
        End If

        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        doc.loadXML(sXML)

        ' The column names match the tests query, so callers can read rows from either query in
        ' the same way; the order of the step columns differs.
        sSQL = " OE.Obj_name as Exec_name,OE.Obj_status as Exec_status,OE.ID as Exec_id , " & _
               "'' as Test_name,'' as Test_status,'' as Test_id , " & _
        "R.Run_name as Run_name,R.Status as Run_status,R.Run_version as Run_version,R.Created_date as Run_date,R.ID as Run_id ,U.User_name as Run_by " & _
        ",R.Cycle, '' as Step_expected ,'' as Step_description , '' as Step_id , 0 as Step_order , " & _
         " '' as Step_defect_id, '' as Step_status ,'' as Step_actual ,0 as Step_Run_ID, " & _
               " 0 as Test_Run_Case_ID " & _
               " from  OBJECTS OE , OBJECTS_VER_VIEW VE , TEST_RUN R , Users U " & _
               "Where OE.ID=VE.ID " & _
               " And VE.View_version in (" & sPID & ")" & _
               " And VE.Action_type<>'LINK'" & _
               " And OE.ID=R.TestExec_id " & _
               " And R.User_id=U.ID "


        'Get the Fields List 
        If doc.selectSingleNode("/Filter").hasChildNodes Then
            For Each oNode In doc.selectNodes("/Filter/Field")
                sField = oNode.selectSingleNode("@Name").text

                ' Generate the Query 
                Select Case sField
                    Case "Cycle"
                        sFieldForSearch = "R.Cycle"
                    Case "Run Status"
                        sFieldForSearch = "R.Status"
                    Case "Run Version"
                        sFieldForSearch = "R.Run_version"
                    Case "Run Date"
                        sFieldForSearch = "R.Created_date"
                    Case "Run By"
                        sFieldForSearch = "R.User_id"
                    Case "Run Parameters"
                        sFieldForSearch = "R.ID"
                    Case "Execution Name"
                        sFieldForSearch = "OE.Obj_name"
                End Select

                ' Only run-level field names build SQL here. Names such as "Step Status", "Test
                ' Run Status" or "Last Test Run Status" are skipped without an error.
                Select Case sField
                    Case "Cycle", "Run Status", "Run Version", "Run Date", "Run By", "Run Parameters", "Execution Name"

                        For nParentGroupCount = 1 To oNode.selectNodes("Group").length
                            sFilterFromSQL = "Group[@ID='" & nParentGroupCount & "']/"

                            If nParentGroupCount = 1 Then
                                sSQL = sSQL & " AND ("
                            Else
                                ' Groups after the first are joined by their own Condition
                                ' attribute, giving " AND ((...) OR (...))".
                                sSQL = sSQL & " " & SqlConnector(oNode.selectSingleNode(sFilterFromSQL & "@Condition").text) & " "
                            End If
                            ' Add the And Condition between the Search Items
                            sSQL = sSQL & "("
                            For nFieldsCount = 1 To oNode.selectNodes(sFilterFromSQL & "Search").length
                                sCmpField = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Condition").text
                                sOperatorCode = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Operator").text
                                sValue = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/.").text
                                sUpdateValue = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@Type").text

                                ' Get the operator
                                sOperatorCode = oFuncs.GetRefCode(oErr, sOperatorCode, "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If

                                sFieldName = oNode.selectSingleNode(sFilterFromSQL & "Search[@ID='" & nFieldsCount & "']/@FieldName").text

                                If nFieldsCount > 1 Then
                                    sSQL = sSQL & " " & SqlConnector(sCmpField) & " "
                                End If
                                ' The condition text for each search comes whole from
                                ' Get_Filter_Value_For_ExecHistory and is appended unchanged.
                                sSQL = sSQL & oFuncs.Get_Filter_Value_For_ExecHistory(oErr, oConn, verView, sFieldForSearch, sOperatorCode, sValue, sField, sFieldName, True)
                                If oErr.getNoOfErr > 0 Then
                                    GoTo ErrHandler
                                End If

                                If sField = "Run Parameters" Then
                                    If sFieldName <> "" And IsNumeric(sFieldName) Then
                                        If sSelectFieldForInparam <> "" Then
                                            sSelectFieldForInparam = sSelectFieldForInparam & ","
                                        End If
                                        sSelectFieldForInparam = sSelectFieldForInparam & sFieldName
                                    End If


                                End If

                            Next

                            sSQL = sSQL & ")"  ' close the outer Bracket

                            If nParentGroupCount = oNode.selectNodes("Group").length Then
                                sSQL = sSQL & ")"
                            End If

                        Next
                End Select

            Next

        End If

        ' Builds the same run-parameter columns as the tests query and appends each found ID to
        ' sRunParameterIDs.
        If sSelectFieldForInparam <> "" Then
            sSelectFieldForInparam = oFuncs.Get_Distinct_Values(sSelectFieldForInparam, ",", "")

            arrSpliped = Split(sSelectFieldForInparam, ",")

            For i = LBound(arrSpliped) To UBound(arrSpliped)

                gRSTestParameters.Filter = "ID=" & arrSpliped(i)

                If gRSTestParameters.RecordCount > 0 Then
                    If sRunParameterIDs <> "" Then
                        sRunParameterIDs = sRunParameterIDs & ","
                    End If
                    sRunParameterIDs = sRunParameterIDs & arrSpliped(i)

                    sParamName = "[" & gRSTestParameters.Fields("Param_name").Value & "]"
                    sRunParamPrefix = sRunParamPrefix & sParamName & "=(Select description from SYS_REF_VALUES S,EXECUTION_SET_PARAMS_HISTORY H " & _
                                        " Where H.Test_Run_ID=R.ID And H.Param_ID=" & arrSpliped(i) & " And " & _
                                        " H.Param_Value=S.code And S.table_code='" & gRSTestParameters.Fields("Ref_Table").Value & "')"
                    sRunParamPrefix = sRunParamPrefix & ","

                End If
            Next
            ReDim arrSpliped(0)
        End If

        ' The keyword, then the parameter columns with their trailing comma, then the fixed list
        ' and filters, and then the ID filters, each of which starts with " And".
        sSQL = " Select " & sRunParamPrefix & sSQL & sTestCaseSQL & sFilterGroupID & sFilterExec
        sSQL = sSQL & " order by R.Created_date desc"

        ' Opens on a client cursor, then disconnects. The returned reference is the same object.
        rs.Open(sSQL, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' Return the recordset
        Get_Search_Exec_History_Runs_Filter = rs
        rs.ActiveConnection = Nothing

ErrHandler:
        If Err.Number Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Search_Exec_History_Runs_Filter"
            oErr.UserDesc = "Fail to Get objects. SQL query is:" & vbNewLine & sSQL & vbNewLine & sXML
            oErr.Time = Now
            oErr.Push()
        End If

        ' Unlike the tests query, the filter on the shared recordset is cleared here after the
        ' handler, so it is cleared on success and on error alike.
        gRSTestParameters.Filter = ADODB.FilterGroupEnum.adFilterNone
        rs = Nothing
        doc = Nothing
        oNode = Nothing
    End Function

    ''' <summary>
    ''' Turns a Condition attribute into a SQL connector. The text is trimmed and upper-cased, so "
    ''' or " becomes "OR". Anything else, including an empty string, raises error 5, which the
    ''' caller's On Error sends to its handler.
    ''' </summary>
    Private Function SqlConnector(ByVal sCondition As String) As String
        Dim sUpper As String = UCase(Trim(sCondition))
        If sUpper <> "AND" And sUpper <> "OR" Then
            Err.Raise(5, CLASS_NAME, "Invalid filter condition: " & sCondition)
        End If
        Return sUpper
    End Function
End Class
