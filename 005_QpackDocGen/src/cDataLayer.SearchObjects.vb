Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class cDataLayer

#Region "Search, Read"

    ''' <summary>
    ''' Builds one SQL SELECT over OBJECTS and its joined user, reference, type, version and project
    ''' rows, with a WHERE clause built from the filter XML in sXML. It adds one UNION branch per
    ''' "Filter By Item" entry, opens the result as a client-side keyset recordset and disconnects
    ''' it before returning it. When it fails, it records the error in oErr and returns Nothing. The
    ''' early exits for filter type 3 also return Nothing, but record no error.
    ''' </summary>
    Public Function Get_Search_Objects_Filter(ByRef oErr As InfraStructure.cErr, ByVal oConn As ADODB.Connection, ByVal lProjectID As Integer, ByVal sXML As String, ByVal verView As Integer, ByVal strEntity As String, Optional ByVal bGetObjDescription As Boolean = True, Optional ByVal oFilterType As Integer = 0, Optional ByVal bGetLinkedItem As Boolean = True, Optional ByVal bIncludeHeadVersion As Boolean = False, Optional ByVal lSolutionID As Integer = 0) As Recordset
        On Error GoTo ErrHandler
        Dim bIsMRD As Boolean
        ' Suffix 1 to 4 of the MO/MV/M aliases for the MRD entity found in the current filter
        ' field: 1 Constraint, 2 Persona, 3 Rational, 4 Source.
        Dim lngCount1 As Short
        Dim sIDList As String, strprojIds As String

        Dim oRs As New ADODB.Recordset
        Dim verixml As New MSXML2.DOMDocument
        Dim oXMLNode As MSXML2.IXMLDOMNode, oXMLElement As MSXML2.IXMLDOMNode
        ' Passed to Get_All_Children. It stays -1 unless the filter has a "Show Descendents" field
        ' whose text is "No", which sets it to 1.
        Dim lngResponse As Short
        Dim i As Short, j As Short
        Dim iCnt As Integer
        Dim iCount As Integer
        Dim sSource() As String, sProjects() As String
        Dim sFieldName As String, sPName As String, sType As String
        Dim sField As String, sOperator As String, sCondition As String, sType_V As String
        Dim sPID As String, sValue As String, sOf As String
        Dim sQry As String, sOrderBy As String
        Dim sSelCols As String, sPIDStr As String

        Dim sFldsHist As String = ""
        Dim sWhr As String = ""
        Dim sOrder_fields As String = ""
        Dim sSelOp As String = ""
        Dim sGrpFlds As String = ""
        Dim sChangeCondn As String = ""
        Dim sFolderCondn As String = ""
        Dim sSQLStr As String = ""
        Dim strEntType As String = ""

        ' One flag per MRD entity, in the same order as lngCount1 minus one. Each flag that is set
        ' adds its own join tables after the field loop.
        Dim bolMRD(3) As Boolean
        Dim sMrdFrom As String = ""
        Dim sRel As String = ""

        Dim rPrjSet As ADODB.Recordset
        Dim rsSolProjects As ADODB.Recordset
        rPrjSet = New ADODB.Recordset
        rsSolProjects = New ADODB.Recordset

        Dim sTypeStr As String = ""
        Dim type_object As String = ""
        Dim sRunFlds As String = ""
        ' The function keeps this value unless it reaches the assignment after oRs.Open, so every
        ' error or early-exit path returns Nothing.
        Get_Search_Objects_Filter = Nothing

        ' Execute the filter based on the current version when the link is clicked.
        If oFilterType = 3 Then
            ' Filter type 3 takes the view version from the project of the first "Item Type"
            ' search entry. Exit For below stops after that first entry.
            iCnt = InStr(1, sXML, "<Field Name=""Item Type""")
            If iCnt > 0 Then
                verixml.loadXML(sXML)
                If Not verixml.selectSingleNode("/Filter/Field[@Name=""Item Type""]").hasChildNodes Then
                Else
                    For Each oXMLElement In verixml.selectNodes("/Filter/Field[@Name='Item Type']/Search")
                        sIDList = oXMLElement.selectSingleNode("@PID").text
                        Exit For
                    Next
                End If
            End If

            ' With no usable project ID, it jumps straight to Cleanup, so ErrHandler is skipped
            ' and no error is recorded.
            If sIDList = "0" Or sIDList = "" Then GoTo Cleanup
            ' A comma list keeps only its first ID. For example "12,15" gives iCnt = 3 and Left(…,
            ' 2) = "12". A leading comma (iCnt = 1) leaves the list unchanged.
            iCnt = InStr(1, sIDList, ",")
            If iCnt > 1 Then
                sIDList = Left(sIDList, iCnt - 1)
            End If

            rPrjSet = Get_Project_Versions(oErr, oConn, sIDList)

            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            If rPrjSet.RecordCount > 0 Then
                ' Only the first row's Version_id is used. It becomes verView for every version
                ' condition below.
                strprojIds = rPrjSet.Fields("Version_id").Value
            End If

            If strprojIds = "" Then GoTo Cleanup
            verView = strprojIds
        End If

        ' rPrjSet is reused here and now holds the item data that every Get_Filter_Value call
        ' receives.
        rPrjSet = Get_All_Item_Data(oErr, oConn, True, False, False, "", False)

        If oErr.getNoOfErr > 0 Then
            GoTo ErrHandler
        End If
        If lSolutionID > 0 Then
            ' The solution's projects recordset is later narrowed with its Filter property, by ID
            ' or by full_name, and is turned into ID and version lists.
            rsSolProjects = Get_Solutions_Projects(oErr, oConn, lSolutionID, verView)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        End If

        lngResponse = -1
        ' A client-side cursor lets RecordCount be read and lets the recordset be detached from
        ' the connection before it is returned.
        oRs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' These templates use alias suffix 1. The MRD join step copies them with "1" replaced by
        ' 2, 3 or 4, so each entity field gets its own M/MV/MO table set.
        sChangeCondn = ",OBJ_MR_CHILDREN M1, OBJECTS_VER_VIEW MV1,OBJECTS MO1 "

        sFolderCondn = " and M1.Original_id = OV.Original_id " &
            " and MV1.Original_id = M1.Child_original_ID " &
            " and MO1.ID = MV1.ID " &
            " AND MV1.view_version=" & verView

        ' For T_CASE objects, this column holds the testcase_status of the test_run_cases row with
        ' the highest id among the executions of that test case, or 'NO_RUN' if none exists. For
        ' other types it is empty.
        sRunFlds = ",Last_Run_Status=case o.obj_type when 'T_CASE' then  isnull((select testcase_status from test_run_cases where id=(select max(r.id) from test_exec e,test_run_cases r where e.id=r.executionset_id and e.Test_Case_ID=o.id )), 'NO_RUN') else '' end "

        'Select the Traceability column for MRD Coverage reports
        If oFilterType = 3 Then sGrpFlds = ",'' as Parent_name ,Traceability = CASE (SELECT count(*) FROM OBJECT_RELATIONS WHERE Obj_target = O.Obj_key) WHEN 0 THEN 'Not Covered' ELSE 'Covered' END"

        ' Starting at -1 puts the first "Filter By Item" entry at index 0. With no such entries,
        ' both arrays keep a single empty element, which yields one SELECT with no item
        ' restriction.
        iCount = -1

        ReDim sSource(0), sProjects(0)
        verixml.loadXML(sXML)
        iCnt = InStr(1, sXML, "<Field Name=""Filter By Item""")

        If iCnt > 0 Then
            If Not verixml.selectSingleNode("/Filter/Field[@Name='Filter By Item']").hasChildNodes Then
            Else
                ' Each Search entry becomes its own UNION branch. Its Key attribute names the item
                ' and its PID attribute names its project.
                For Each oXMLElement In verixml.selectNodes("/Filter/Field[@Name='Filter By Item']/Search")
                    ' A State of 0 means the connection is closed. It is reopened because
                    ' Get_All_Children and Get_Object_ID receive it.
                    If oConn.State = 0 Then oConn.Open()

                    sFieldName = oXMLElement.selectSingleNode("@Key").text
                    sPName = oXMLElement.selectSingleNode("@PID").text
                    sType = oXMLElement.selectSingleNode("@Key").text
                    iCount = iCount + 1
                    If iCount > 0 Then
                        ' The arrays grow together, so sSource(n) and sProjects(n) always describe
                        ' the same branch.
                        ReDim Preserve sSource(iCount), sProjects(iCount)
                    End If

                    iCnt = InStr(1, sXML, "<Field Name=""Show Descendents""")
                    If iCnt > 0 Then
                        oXMLNode = verixml.selectSingleNode("/Filter/Field[@Name='Show Descendents']")
                        If oXMLNode.selectSingleNode(".").text = "No" Then lngResponse = 1
                    End If
                    If lSolutionID > 0 Then
                        ' In solution mode the entry's project row supplies the project version
                        ' for the child lookup. If no solution project has that ID, sSource stays
                        ' empty for this branch.
                        rsSolProjects.Filter = "ID=" & sPName
                        If rsSolProjects.RecordCount > 0 Then
                            sSource(iCount) = " AND O.ID IN(" & oFuncs.Get_All_Children(oErr, oConn, oFuncs.Get_Object_ID(oErr, sFieldName), rsSolProjects.Fields("project_version").Value, strEntity, lngResponse, False, False, Nothing, True) & ")"
                        End If
                    Else
                        sSource(iCount) = " AND O.ID IN(" & oFuncs.Get_All_Children(oErr, oConn, oFuncs.Get_Object_ID(oErr, sFieldName), verView, strEntity, lngResponse, False, False, Nothing, True) & ")"
                    End If
                    ' An empty child list would produce "IN()", which is not valid SQL. It becomes
                    ' IN(-1) so the statement still parses.
                    If sSource(iCount) = " AND O.ID IN()" Then sSource(iCount) = " AND O.ID IN(-1)"
                    ' This subquery returns the selected item's name, which fills the FilterBy
                    ' column of this branch.
                    sProjects(iCount) = "(select obj_name from objects where id=" & oFuncs.Get_Object_ID(oErr, sFieldName) & ")"
                Next
            End If

        End If

        sSQLStr = " ,O.CS43 as Relations,User_Prefix=Case T.User_Prefix WHEN '' THEN O.Obj_key ELSE T.User_Prefix + '-' + CAST(O.ID AS Varchar) END, U1.User_name as Lock_user_name, OV.Action_type" & _
            ", OV.Original_id as Ver_Obj_id , U2.User_name as Created_by_name, OV.Parent_original_id" & _
            ",O1.obj_name as Project_name" & _
            ",  U3.User_name as Assigned_to_name" & _
            ",  U4.User_name as Updated_by_name" & _
            ",  S.description as status_desc" & _
            " ,S1.description as category_desc" & _
            " , (cast (P.ver_major as varchar) + '.' + cast(P.ver_minor as varchar) + '.' +  cast(O.obj_ver_release as varchar) + '.' +  cast(O.obj_ver_build as varchar)) as Obj_version_str" & _
            " , AttachInd=case when (select distinct count(a.id) from attachments_ver_view a where a.obj_id=O.ID and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='OBJECT') =0 then 0 else 1 end" & _
            ", StepInd=case when (select distinct count(a.id) from steps a where a.obj_id=o.id and a.obj_type='T_CASE' and step_no > 0) =0 then 0 else 1 end" & _
            ", DefectInd=case when (select distinct count(a.id) from defects_ver_view a,sys_ref_values s ,defects d where a.obj_id=o.id and a.view_version =" & verView & " and a.action_type<>'DEL' and s.table_code='REF_DEFECT_STATUS' and s.code=d.defect_status and s.is_complete=0 and a.id=d.id ) =0 then 0 else 1 end" & _
            ", SourceInd=case when (select distinct count(a.id) from source_ver_view a where a.obj_id=O.ID and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='OBJECT') =0 then 0 else 1 end" & _
            ", IsHead=case when OV.Action_type='HEAD_VER' then 'Yes' else 'No' end" & _
            sGrpFlds & sRunFlds

        ' The inner joins drop objects that lack a status or category reference row, a type, a
        ' project version, a version-view row or a project object. The USERS joins are outer, so
        ' objects without a lock, creator, assignee or updater still appear.
        sSQLStr = sSQLStr & " FROM OBJECTS O " & _
                " left outer join USERS U1 ON U1.ID=O.Lock_user " & _
                " left outer join USERS U2 ON U2.ID=O.Created_by " & _
                " left outer join USERS U3 ON U3.ID=O.Assigned_to " & _
                " left outer join USERS U4 ON U4.ID=O.Updated_by " & _
                " inner join SYS_REF_VALUES S ON S.code=O.obj_status " & _
                " inner join SYS_REF_VALUES S1 ON S1.code=O.obj_category " & _
                " inner join OBJ_TYPE T ON O.Obj_type=T.Obj_type" & _
                " inner join PROJECT_VERSION P ON O.obj_version=P.Version_id " & _
                " inner join OBJECTS_VER_VIEW OV ON OV.ID=O.ID " & _
                " inner join OBJECTS O1 ON O.Project_ID=O1.ID "
        ' The base condition excludes the project, MRD-project and solution container types and
        ' deleted objects. It also ties status and category to the reference tables named by the
        ' object's type.
        sWhr = "  WHERE (T.ref_status=S.table_code " & _
                " AND T.ref_category=S1.table_code " & _
                " AND O.Obj_type <>'PROJECT'" & _
                " AND O.Obj_type <>'_PROJ_MRD'" & _
                " AND O.Obj_type <>'SOLUTION'" & _
                " AND O.Obj_status<>'DEL') AND OV.Action_type<>'DEL'"

        'Support for solutions filter
        If lSolutionID > 0 Then
            ' Solution mode picks its projects in one of three ways. With no Project field and the
            ' current project being the solution itself, it uses all solution projects. With no
            ' Project field and a different current project, it uses only that project. Otherwise
            ' it uses the IDs from each Project search PID.
            iCnt = InStr(1, sXML, "<Field Name=""Project"">")
            If iCnt = 0 And lSolutionID = lProjectID Then
                sWhr = sWhr & " AND O.Project_id IN (" & oFuncs.Get_Solution_Project_String(oErr, rsSolProjects) & ")"
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            ElseIf iCnt = 0 And lSolutionID <> lProjectID Then
                sWhr = sWhr & " AND O.Project_id=" & lProjectID
            Else
                'The following block is executed when some project is selected from project field in filter conditions
                sWhr = sWhr & " AND O.Project_id IN (0"
                For Each oXMLElement In verixml.selectNodes("/Filter/Field[@Name='Project']/Search")
                    sWhr = sWhr & "," & Get_Sql_Id_List(oXMLElement.selectSingleNode("@PID").text)
                Next
                sWhr = sWhr & ")"
            End If
            ' In solution mode the view version may be any of the solution projects' versions, not
            ' just verView.
            sWhr = sWhr & " AND OV.View_version IN (" & oFuncs.Get_Solution_Project_Version_String(oErr, rsSolProjects) & ")"
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        Else
            sWhr = sWhr & " AND O.Project_id=" & lProjectID
            sWhr = sWhr & " AND OV.View_version=" & verView
        End If

        ' Types 5, 7 and 8 return only HEAD_VER rows. Type 9 excludes HEAD_VER rows and linked
        ' rows. Every other type excludes HEAD_VER rows unless bIncludeHeadVersion is set.
        Select Case oFilterType
            Case 5, 7, 8
                sWhr = sWhr & " AND OV.Action_type = 'HEAD_VER'"
            Case 9
                sWhr = sWhr & " AND OV.Action_type<>'HEAD_VER'"
                bGetLinkedItem = False
            Case Else
                If bIncludeHeadVersion = False Then
                    sWhr = sWhr & " AND OV.Action_type<>'HEAD_VER'"
                End If
        End Select

        If Not bGetLinkedItem Then
            sWhr = sWhr & " AND OV.Action_type<>'LINK'"
        End If

        'Adding conditions to the Filter
        If verixml.selectSingleNode("/Filter").hasChildNodes Then
            ' Each Field element is handled by its Name. The names with empty Case bodies add
            ' nothing to the WHERE clause here; "Project" is read only by the solution block and
            ' the history block.
            For Each oXMLElement In verixml.selectNodes("/Filter/Field")
                sField = oXMLElement.selectSingleNode("@Name").text

                Select Case sField
                    Case "Cycle", "Grid Level Type"

                    Case "Include No Run Tests", "Execution Name", "Show Only Tests With Reported Defects"
                    Case "Run By", "Run Date", "Run Parameters", "Run Status", "Run Version", "Step Status", "Test Parameters", "Test Run Status"


                    ' Item Type entries are ORed together. An entry whose PID is neither "0" nor
                    ' "All" is also limited to those projects. For example, entry 1 (PID "4", REQ)
                    ' and entry 2 (PID All, T_CASE) give " AND ((O.Project_id IN (4) AND
                    ' O.Obj_type='REQ') OR O.Obj_type='T_CASE')".
                    Case "Item Type"
                        If oXMLElement.hasChildNodes Then
                            sWhr = sWhr & " AND ("
                            For i = 1 To oXMLElement.selectNodes("Search").length
                                If i > 1 Then
                                    sWhr &= " OR "
                                End If
                                ' Entries are looked up by their ID attribute, so IDs must run 1
                                ' to n. A missing ID makes selectSingleNode return Nothing, and
                                ' reading .text then raises an error that goes to ErrHandler.
                                If oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@PID").text <> "0" And oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@PID").text <> "All" Then
                                    sWhr = sWhr & "(O.Project_id IN (" & Get_Sql_Id_List(oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@PID").text) & ") AND "
                                End If
                                sWhr = sWhr & "O.Obj_type='" & Replace(oXMLElement.selectSingleNode("Search[@ID='" & i & "']/.").text, "'", "''") & "'"
                                If oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@PID").text <> "0" And oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@PID").text <> "All" Then
                                    sWhr = sWhr & ")"
                                End If
                            Next
                            sWhr = sWhr & ")"
                        End If
                    ' Each Group becomes one ANDed subquery on OBJECT_DISCUSSION, with that
                    ' group's comment tests joined by each search's Condition. For example, Like
                    ' "foo", then OR Not Like "bar", gives "comment Like N'%foo%' OR comment Not
                    ' Like N'%bar%'".
                    Case "Find In Discussion"
                        For i = 1 To oXMLElement.selectNodes("Group").length
                            sOf = "Group[@ID='" & i & "']/"
                            sWhr = sWhr & " AND ("
                            For j = 1 To oXMLElement.selectNodes(sOf & "Search").length
                                sCondition = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Condition").text
                                sOperator = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Operator").text
                                sValue = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/.").text
                                If j = 1 Then
                                    sWhr = sWhr & "OV.Original_id in (select distinct Original_id from  OBJECT_DISCUSSION where "
                                End If
                                If j > 1 Then
                                    sWhr = sWhr & " " & Get_Sql_Condition(sCondition)
                                End If
                                ' Values are wrapped in % and quotes are doubled, so the text is
                                ' matched as a substring anywhere in the comment.
                                sWhr = sWhr & " comment " & Get_Sql_Like_Operator(sOperator) & " N'%" & Replace(sValue, "'", "''") & "%'"
                                If j = oXMLElement.selectNodes(sOf & "Search").length Then
                                    sWhr = sWhr & ")"
                                End If
                            Next
                            sWhr = sWhr & ")"
                        Next

                    Case "Project"

                    Case "Order By"
                        ' Column names are restricted to letters, digits and underscores and
                        ' prefixed with "O.". Directions must be ASC, DESC or empty.
                        If oXMLElement.hasChildNodes Then
                            For i = 1 To oXMLElement.selectNodes("Search").length
                                If i > 1 Then
                                    sOrder_fields &= ", "
                                End If
                                sOrder_fields = sOrder_fields & "O." & Get_Sql_Column_Name(oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@By").text)
                                sOrder_fields = sOrder_fields & " " & Get_Sql_Sort_Direction(oXMLElement.selectSingleNode("Search[@ID='" & i & "']/@Type").text)
                            Next
                        End If


                    ' Generic fields nest three levels of parentheses. Groups are joined by each
                    ' group's Condition, searches within a group by each search's Condition, and
                    ' each search holds its project/type limits plus the condition text from
                    ' Get_Filter_Value. The result looks like " AND (((a) OR (b)) AND ((c)))".
                    Case Else

                        For i = 1 To oXMLElement.selectNodes("Group").length
                            sOf = "Group[@ID='" & i & "']/"
                            If i = 1 Then
                                sWhr = sWhr & " AND ("
                            Else
                                sWhr = sWhr & " " & Get_Sql_Condition(oXMLElement.selectSingleNode(sOf & "@Condition").text) & " "
                            End If
                            sWhr = sWhr & "("
                            For j = 1 To oXMLElement.selectNodes(sOf & "Search").length
                                sCondition = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Condition").text
                                sPID = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@PID").text
                                sOperator = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Operator").text
                                sValue = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/.").text
                                sType_V = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Type").text
                                ' The operator text from the XML is mapped to its code in
                                ' REF_FILTER_OPERATORS before Get_Filter_Value uses it.
                                sOperator = Get_Ref_Code(oErr, oConn, sOperator, False, False, "", "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                                If j > 1 Then
                                    sWhr = sWhr & " " & Get_Sql_Condition(sCondition) & " "
                                End If
                                sWhr = sWhr & "("
                                ' "All" means no project or type limit. Otherwise each limit is
                                ' ANDed in front of the field condition.
                                If sPID <> "All" Then sWhr = sWhr & "O.Project_id IN (" & Get_Sql_Id_List(sPID) & ") AND "
                                If sType_V <> "All" Then sWhr = sWhr & "O.Obj_type='" & Replace(sType_V, "'", "''") & "' AND "

                                Select Case sField
                                    Case "Custom Fields"
                                        sFieldName = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@FieldName").text
                                        ' Get_Filter_Value receives project 0 when the PID is
                                        ' "All" or a comma list, and the single numeric ID
                                        ' otherwise.
                                        sWhr = sWhr & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, IIf(sPID = "All" Or InStr(sPID, ",") > 0, 0, Val(sPID)), "OBJECTS", sFieldName, sOperator, sValue, sType_V, verView, "O", "", "", 0) & ")"
                                    ' For MRD entity fields, the condition tests the name column
                                    ' of that entity's own MO alias and also requires the alias
                                    ' row to have the entity's type. The matching joins are added
                                    ' after the field loop.
                                    Case "Constraint", "Source", "Persona", "Rational"

                                        Select Case sField
                                            Case "Constraint"
                                                strEntType = "MRD_CONSTRAINT"
                                                bolMRD(0) = True
                                                lngCount1 = 1
                                            Case "Persona"
                                                strEntType = "MRD_PERSONA_TYPE"
                                                bolMRD(1) = True
                                                lngCount1 = 2
                                            Case "Rational"
                                                strEntType = "MRD_RATIONAL"
                                                bolMRD(2) = True
                                                lngCount1 = 3
                                            Case "Source"
                                                strEntType = "MRD_SOURCE"
                                                bolMRD(3) = True
                                                lngCount1 = 4
                                        End Select

                                        bIsMRD = True

                                        If sPID <> "All" Then
                                            ' CInt takes the PID as one numeric project ID here.
                                            ' Of the two closing parentheses, one closes this
                                            ' condition and the other closes the "(" opened for
                                            ' the search.
                                            sWhr = sWhr & "(" & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, CInt(sPID), "OBJECTS", sField, sOperator, sValue, sType_V, verView, "O", "", "MO" & lngCount1 & ".Obj_name", 0) & _
                                                " And MO" & lngCount1 & ".Obj_type='" & strEntType & "'" & "))"
                                        Else
                                            sWhr = sWhr & "(" & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, 0, "OBJECTS", sField, sOperator, sValue, sType_V, verView, "O", "", "MO" & lngCount1 & ".Obj_name", 0) & _
                                                " And MO" & lngCount1 & ".Obj_type='" & strEntType & "'" & "))"
                                        End If

                                    Case Else
                                        If sPID <> "All" Then
                                            sWhr = sWhr & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, CInt(sPID), "OBJECTS", sField, sOperator, sValue, sType_V, verView, "O", "", "", 0) & ")"
                                        Else
                                            sWhr = sWhr & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, 0, "OBJECTS", sField, sOperator, sValue, sType_V, verView, "O", "", "", 0) & ")"

                                        End If
                                End Select


                                ' Each Get_Filter_Value call can report failure through oErr only,
                                ' so it is checked after every search entry.
                                If oErr.getNoOfErr > 0 Then GoTo ErrHandler

                            Next
                            sWhr = sWhr & ")"
                            ' The last group also closes the " AND (" opened by the first group.
                            If i = oXMLElement.selectNodes("Group").length Then
                                sWhr = sWhr & ")"
                            End If
                        Next
                End Select
            Next
        End If

        'Join conditions for the MRD entities
        If bIsMRD = True Then
            If bolMRD(0) = True Then
                sRel = sFolderCondn
                sMrdFrom = sChangeCondn

            End If
            If bolMRD(1) = True Then
                sRel = sRel & Replace(sFolderCondn, "1.", "2.")
                sMrdFrom = sMrdFrom & Replace(sChangeCondn, "1", "2")
            End If
            If bolMRD(2) = True Then
                sRel = sRel & Replace(sFolderCondn, "1.", "3.")
                sMrdFrom = sMrdFrom & Replace(sChangeCondn, "1", "3")
            End If
            If bolMRD(3) = True Then
                sRel = sRel & Replace(sFolderCondn, "1.", "4.")
                sMrdFrom = sMrdFrom & Replace(sChangeCondn, "1", "4")
            End If
            sSQLStr = sSQLStr & sMrdFrom
            sWhr = sWhr & sRel
        End If
        ' Outside solution mode, only objects whose version lies in 1..verView are kept.
        If lSolutionID = 0 Then sWhr = sWhr & " and  O.Obj_version >0 and O.Obj_version<=" & verView
        'The following block builds the filter for History pages
        sFldsHist = ""
        ' History filters become a SYS_HISTORY subquery of object IDs. Its project list is picked
        ' the same three ways as in solution mode, but here a Project field's values are matched
        ' to solution projects by full_name.
        iCnt = InStr(1, sXML, "<History Name")
        If iCnt Then
            ' The leading 0 keeps the IN list valid even if no project is appended.
            sFldsHist = "SELECT Obj_Id FROM SYS_HISTORY WHERE Project_Id IN (0"
            If lSolutionID > 0 Then
                iCnt = InStr(1, sXML, "<Field Name=""Project"">")
                If iCnt = 0 And lSolutionID = lProjectID Then
                    sFldsHist = sFldsHist & "," & oFuncs.Get_Solution_Project_String(oErr, rsSolProjects)
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                ElseIf iCnt = 0 And lSolutionID <> lProjectID Then
                    sFldsHist = sFldsHist & "," & lProjectID
                Else
                    For Each oXMLElement In verixml.selectNodes("/Filter/Field[@Name='Project']/Search")
                        rsSolProjects.Filter = "full_name='" & oXMLElement.selectSingleNode(".").text & "'"
                        If rsSolProjects.RecordCount > 0 Then sFldsHist = sFldsHist & "," & rsSolProjects.Fields("ID").Value
                    Next
                End If
            Else
                sFldsHist = sFldsHist & "," & lProjectID
            End If
            sFldsHist = sFldsHist & ")"
            For Each oXMLElement In verixml.selectNodes("/Filter/History")
                sField = oXMLElement.selectSingleNode("@Name").text
                If sField = "Old Value" Or sField = "New Value" Or sField = "Date Changed" Then
                    For i = 1 To oXMLElement.selectNodes("Group").length
                        sOf = "Group[@ID='" & i & "']/"
                        If i = 1 Then
                            sFldsHist = sFldsHist & " AND ("
                        Else
                            sFldsHist = sFldsHist & " " & Get_Sql_Condition(oXMLElement.selectSingleNode(sOf & "@Condition").text) & " "
                        End If
                        sFldsHist = sFldsHist & "("
                        For j = 1 To oXMLElement.selectNodes(sOf & "Search").length
                            If j > 1 Then sFldsHist = sFldsHist & " " & Get_Sql_Condition(oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Condition").text) & " "
                            sFldsHist = sFldsHist & "(TableChanged='OBJECTS'"
                            ' Date Changed uses the mapped operator code. Old Value and New Value
                            ' also restrict FieldName and only test Like or Not Like.
                            If sField = "Date Changed" Then
                                sSelOp = Get_Ref_Code(oErr, oConn, oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Operator").text, False, False, "", "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                            Else
                                sFldsHist = sFldsHist & " AND FieldName='" & Replace(oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@FieldName").text, "'", "''") & "'"
                                If oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Operator").text = "Not Equals" Then
                                    sSelOp = "Not Like"
                                Else
                                    sSelOp = "Like"
                                End If
                            End If
                            type_object = oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@Type").text
                            sFldsHist = sFldsHist & " AND " & oFuncs.Get_Filter_Value(oErr, oConn, rPrjSet, lProjectID, "OBJECTS", oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/@FieldName").text, sSelOp, oXMLElement.selectSingleNode(sOf & "Search[@ID='" & j & "']/.").text, type_object, verView, "", sField, "", 0) & ")"
                            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                            ' Every non-empty Type from a history search is collected, and the
                            ' outer query is then limited to those object types.
                            If type_object <> "" Then
                                If sTypeStr <> "" Then sTypeStr &= ","
                                sTypeStr = sTypeStr & "'" & Replace(type_object, "'", "''") & "'"
                            End If
                        Next
                        ' Old Value groups skip history rows whose OriginalValue is "...".
                        If sField = "Old Value" Then sFldsHist = sFldsHist & " AND OriginalValue Not Like '...'"
                        sFldsHist = sFldsHist & ")"
                        If i = oXMLElement.selectNodes("Group").length Then
                            sFldsHist = sFldsHist & ")"
                        End If
                    Next
                Else
                    ' Changed By entries are ORed user IDs, each looked up by user name.
                    If sField = "Changed By" Then
                        If oXMLElement.hasChildNodes Then
                            sFldsHist &= " AND (TableChanged='OBJECTS' AND ("
                            For i = 1 To oXMLElement.selectNodes("Search").length
                                If i > 1 Then
                                    sFldsHist &= " OR "
                                End If
                                sFldsHist = sFldsHist & "UserChangedBy=" & Get_USERS_By_Name(oErr, oConn, oXMLElement.selectSingleNode("Search[@ID='" & i & "']/.").text)
                            Next
                            sFldsHist = sFldsHist & "))"
                        End If
                    End If
                End If
            Next
            If sTypeStr <> "" Then sTypeStr = " And O.Obj_type in (" & sTypeStr & ")"
            ' The history subquery and any type limit are ANDed onto the main condition, so only
            ' objects with matching history rows remain.
            sWhr = sWhr & " AND O.ID IN (" & sFldsHist & ")" & sTypeStr
        End If

        ' Without Order By fields, the newest object IDs come first.
        If sOrder_fields <> "" Then sOrderBy = " ORDER BY " & sOrder_fields Else sOrderBy = " ORDER BY o.id desc "

        ' bGetObjDescription selects every OBJECTS column. Otherwise the grid column list is used.
        If bGetObjDescription Then
            sSelCols = "O.*"
        Else
            sSelCols = oFuncs.Set_Select_Qry_For_Grid("OBJECTS", "O", False, False)
        End If

        sQry = ""

        ' Every branch shares the columns, joins and WHERE clause and differs only in FilterBy and
        ' its item restriction. UNION removes duplicate rows across branches, and the single ORDER
        ' BY sorts the combined result.
        For iCount = 0 To UBound(sSource)
            If iCount > 0 Then sQry = sQry & " UNION "

            ' When the branch has no Filter By Item, FilterBy shows the object's project name.
            sPIDStr = IIf(sProjects(iCount) <> "", sProjects(iCount), "O1.Obj_Name")

            sQry = sQry & "SELECT FilterBy=" & sPIDStr & ", " & sSelCols & sSQLStr & sWhr & sSource(iCount)

        Next
        ' The full statement is kept in sWhr so that ErrHandler can put it in the error
        ' description.
        sWhr = sQry & sOrderBy
        oRs.Open(sWhr, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        Get_Search_Objects_Filter = oRs
        ' The recordset is detached from the connection, and the caller receives it already
        ' filled.
        oRs.ActiveConnection = Nothing

ErrHandler:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                mGlobal.Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                mGlobal.Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Search_Objects_Filter"

            ' The description includes the SQL built so far and the input XML, so a failed query
            ' can be reproduced.
            oErr.UserDesc = mGlobal.Trace & ", note:Fail to Get objects. SQL query is:" & vbNewLine & sWhr & vbNewLine & sXML

            oErr.Time = Now
            oErr.Push()
        End If
Cleanup:
        ' Clearing these locals does not affect the recordset already assigned as the return
        ' value.
        oRs = Nothing
        verixml = Nothing
        oXMLElement = Nothing
        oXMLNode = Nothing
        rPrjSet = Nothing
        rsSolProjects = Nothing
    End Function

    ''' <summary>
    ''' Each comma-separated part is trimmed, parsed as a Long and written back, so " 3, 05" becomes
    ''' "3,5". An empty list or any non-numeric part throws, and the exception lands in the caller's
    ''' ErrHandler.
    ''' </summary>
    Private Function Get_Sql_Id_List(ByVal sList As String) As String
        Dim sParts() As String = Split(sList, ",")
        Dim lId As Long
        For k As Integer = 0 To UBound(sParts)
            If Not Long.TryParse(Trim(sParts(k)), lId) Then Throw New ArgumentException("Invalid project ID list: " & sList)
            sParts(k) = CStr(lId)
        Next
        Return Join(sParts, ",")
    End Function

    ''' <summary>
    ''' Accepts only AND or OR, in any case. It returns the trimmed input and throws for anything
    ''' else.
    ''' </summary>
    Private Function Get_Sql_Condition(ByVal sCondition As String) As String
        Select Case UCase(Trim(sCondition))
            Case "AND", "OR"
                Return Trim(sCondition)
        End Select
        Throw New ArgumentException("Invalid filter condition: " & sCondition)
    End Function

    ''' <summary>
    ''' Accepts only LIKE or NOT LIKE, in any case and with a single space. It returns the trimmed
    ''' input and throws otherwise.
    ''' </summary>
    Private Function Get_Sql_Like_Operator(ByVal sOperator As String) As String
        Select Case UCase(Trim(sOperator))
            Case "LIKE", "NOT LIKE"
                Return Trim(sOperator)
        End Select
        Throw New ArgumentException("Invalid filter operator: " & sOperator)
    End Function

    ''' <summary>
    ''' A sort field must be non-empty and contain only letters, digits or underscores, or the
    ''' function throws. Char.IsLetterOrDigit also accepts non-ASCII letters.
    ''' </summary>
    Private Function Get_Sql_Column_Name(ByVal sName As String) As String
        sName = Trim(sName)
        If sName = "" Then Throw New ArgumentException("Missing sort field")
        For Each c As Char In sName
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Throw New ArgumentException("Invalid sort field: " & sName)
        Next
        Return sName
    End Function

    ''' <summary>
    ''' An empty direction is allowed and leaves the column in the database's default order. Any
    ''' value other than empty, ASC or DESC throws.
    ''' </summary>
    Private Function Get_Sql_Sort_Direction(ByVal sDirection As String) As String
        Select Case UCase(Trim(sDirection))
            Case "", "ASC", "DESC"
                Return Trim(sDirection)
        End Select
        Throw New ArgumentException("Invalid sort direction: " & sDirection)
    End Function

#End Region

End Class
