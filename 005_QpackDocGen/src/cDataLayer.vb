' Builds and runs the SQL that lists defects matching an XML search filter, plus a users query and
' three helpers that check filter values before they go into SQL text. Get_Search_Defects_Filter
' loads the filter XML and collects one extra O.ID restriction per Filter By Item entry. It then
' builds one shared select whose WHERE clauses come from the Field and History nodes, joins one
' copy per item with UNION, and opens the result as a disconnected client-side recordset. Errors,
' whether raised or already pushed into oErr by called helpers, end at ErrLabel, which fills and
' pushes an oErr entry. SqlIdList, SqlKeyword and SqlIdentifier raise error 5 on bad input, which
' sends control to that same handler.
Imports InfraStructure

<System.Runtime.InteropServices.ProgId("cDataLayer_NET.cDataLayer")>
Partial Friend Class cDataLayer

    Private Const CLASS_NAME As String = "cDataLayer"
    ''' <summary>
    ''' Helper instance created in the constructor and used by both query builders for child lists,
    ''' filter fragments and solution project strings.
    ''' </summary>
    Private oFuncs As cGlobal

    Public Sub New()
        oFuncs = New cGlobal()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '* The function returns the defect recordset. If the specific logic failed, the function will push error object which 
    '  include the error description and source into the error collection. 
    'Input: oErr - Error collection instance
    '       oConn - ADO connection instance 
    '	    lProjectID - Current project's ID
    '       sXML - String that include the search filter information 
    '       lDescendents - Item ID
    '       verView - Current project's version
    'Output: Recordset of defects
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function Get_Search_Defects_Filter(ByRef oErr As cErr, ByRef oConn As ADODB.Connection, ByVal lProjectID As Integer, ByVal sXML As String, ByVal lDescendents As Integer, ByVal verView As Integer, ByVal strEntity As String, Optional ByVal bGetDescription As Boolean = False, Optional ByVal lSolutionID As Integer = 0) As ADODB.Recordset
        On Error GoTo ErrLabel
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Comments : This function gets items with the given parameters.             
        '           Contains Data for those Items which are added to DETAIL_VER_VIEW table until the looked upon Version
        'Parameters: lProjectID - Current Project ID
        '           lDescendents - Parent Item ID for Condition Contains
        '           verView - Current Project''s version
        'Returns   : Recordset of defects
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        Dim sSQO As String = ""
        Dim Fld As MSXML2.IXMLDOMNode
        Dim rsData As New ADODB.Recordset
        Dim xDoc As New MSXML2.DOMDocument
        Dim i As Short
        Dim j As Short
        Dim lOBeg As Integer
        Dim sCusFld As String
        Dim sValue As String
        Dim sView As String
        Dim sNode As String
        Dim sCond As String
        Dim sOpr As String
        Dim sFldOpr As String
        Dim sCmd As String
        Dim sOrderBY As String = ""
        Dim rsItemData As New ADODB.Recordset
        Dim rsProj As New ADODB.Recordset
        Dim sListItemFilters() As String
        Dim sListItemDescs() As String
        Dim sSQL As String = ""
        Dim sFldName As String
        Dim sFldPID As String

        ' The result stays Nothing unless the query is opened at the end, so any jump to ErrLabel
        ' before that returns Nothing.
        Get_Search_Defects_Filter = Nothing

        'Aug 29, get all projects and project versions of a solution
        rsItemData = Get_All_Item_Data(oErr, oConn, True, False, False, "", False)
        ' Called helpers report failure by pushing into oErr rather than raising, so the error
        ' count is checked after each one that matters.
        If oErr.getNoOfErr > 0 Then GoTo ErrLabel
        If lSolutionID > 0 Then
            rsProj = Get_Solutions_Projects(oErr, oConn, lSolutionID, verView)
            If oErr.getNoOfErr > 0 Then GoTo ErrLabel
        End If

        ' A client-side cursor is needed so the recordset keeps its rows after ActiveConnection is
        ' cleared at the end.
        rsData.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim lSource As Integer = -1
        'Jul 11, handle filter by item
        ReDim sListItemFilters(0) : ReDim sListItemDescs(0)
        xDoc.loadXML(sXML)
        ' The text search guards the XPath call below, which would otherwise call hasChildNodes on
        ' Nothing when the field is absent.
        lOBeg = InStr(1, sXML, "<Field Name=""Filter By Item""")
        Dim sItemVal As String
        Dim sSumProjs As String
        Dim sSumPVs As String
        If lOBeg > 0 Then
            If xDoc.selectSingleNode("/Filter/Field[@Name='Filter By Item']").hasChildNodes() = True Then
                For Each Fld In xDoc.selectNodes("/Filter/Field[@Name='Filter By Item']/Search")
                    sItemVal = Fld.selectSingleNode("@Key").text
                    sSumProjs = Fld.selectSingleNode("@PID").text
                    sSumPVs = Fld.selectSingleNode("@Key").text

                    ' lSource starts at -1, so the first entry lands in slot 0, which already
                    ' exists; the arrays only grow from the second entry on.
                    lSource += 1
                    If lSource > 0 Then ReDim Preserve sListItemFilters(lSource), sListItemDescs(lSource)
                    If lSolutionID > 0 Then
                        ' In a solution the item's own project row is located by ID so its
                        ' project_version, not verView, drives the child lookup.
                        rsProj.Filter = "ID=" & sSumProjs
                        If rsProj.RecordCount > 0 Then
                            sListItemFilters(lSource) = " AND O.ID IN(" & oFuncs.Get_All_Children(oErr, oConn, oFuncs.Get_Object_ID(oErr, sItemVal), CInt(rsProj("project_version").Value), strEntity, -1, False, False, Nothing, True) & ")"
                        End If
                    Else
                        sListItemFilters(lSource) = " AND O.ID IN(" & oFuncs.Get_All_Children(oErr, oConn, oFuncs.Get_Object_ID(oErr, sItemVal), verView, strEntity, -1, False, False, Nothing, True) & ")"
                    End If

                    'An item without children must not lose the data from db
                    If sListItemFilters(lSource) = " AND O.ID IN()" Then
                        ' An empty IN() is not valid SQL; -1 keeps the statement well formed for
                        ' an item whose child list comes back empty.
                        sListItemFilters(lSource) = " AND O.ID IN(-1)"
                    End If

                    ' The description is a scalar subquery, so each UNION branch labels its rows
                    ' with that item's object name in the FilterBy column.
                    sListItemDescs(lSource) = "(select obj_name from objects where id=" & oFuncs.Get_Object_ID(oErr, sItemVal) & ")"
                Next
                ' The filter is cleared so the solution project and version strings built below
                ' see every row of rsProj again.
                If lSolutionID > 0 Then rsProj.Filter = ADODB.FilterGroupEnum.adFilterNone
            End If
        End If

        ' The column list carries no SELECT keyword; that keyword and the FilterBy column are
        ' prefixed per UNION branch at the end. The WHERE (D.ID > -1) start lets every later
        ' fragment begin with AND.
        sSQO = oFuncs.Set_Select_Qry_For_Grid("DEFECTS", "D", False, bGetDescription) & _
                ", O.Obj_name ,O1.obj_name as Project_name, U1.User_name as Detected_by_name," & _
                "DV.Original_id,  U2.User_name as Assigned_to_name ,U3.User_name as Updated_by_name , " & _
                " (cast (p.ver_major as varchar) + '.' + cast(p.ver_minor as varchar)) as Reported_view_str , " & _
                "AttachInd=case when (select distinct count(a.id) from attachments_ver_view a " & _
                "where a.obj_id=d.ID and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='DEFECT') =0 then 0 else 1 end, " & _
                "StepInd=case when (select distinct count(a.id) from steps a where a.obj_id=d.id and a.obj_type='DEFECT' and step_no > 0) =0 then 0 else 1 end, " & _
                "SourceInd=case when (select distinct count(a.id) from source_ver_view a where a.obj_id=O.ID and a.view_version =" & verView & " and a.action_type<>'DEL' and a.obj_type='DEFECT') =0 then 0 else 1 end, " & _
                "User_Prefix=Case T.User_Prefix WHEN '' THEN D.Defect_key ELSE T.User_Prefix + '-' + CAST(D.ID AS Varchar) END , " & _
                "Reported_In_Test=(select distinct OS.Obj_name from OBJECTS OS,TEST_RUN_STEPS TRS Where D.ID=TRS.Defect_id And TRS.Test_case_id=OS.ID), " & _
                "Reported_In_Test_Ind=case when (select count(TRS.Defect_id) from TEST_RUN_STEPS TRS Where D.ID=TRS.Defect_id )=0 then 'No' else 'Yes' end " & _
                ",D.CS15 as Relations " & _
                "FROM DEFECTS D  " & _
                "inner join DEFECTS_VER_VIEW DV ON DV.ID=D.ID " & _
                " INNER JOIN OBJECTS O ON DV.Obj_id=O.ID " & _
                " INNER JOIN OBJECTS O1 ON O.Project_id=O1.ID " & _
                " INNER JOIN OBJ_TYPE T ON T.Obj_type='DEFECT' " & _
                "left outer join USERS U1 ON U1.ID=D.Detected_by " & _
                " left outer join USERS U2 ON U2.ID=D.Assigned_to " & _
                " left outer join USERS U3 ON U3.ID=D.Updated_by " & _
                " left outer join PROJECT_VERSION P ON D.reported_view=P.version_id " & _
                " WHERE (D.ID > -1)  "

        ' This subquery is left open on purpose; Show Descendents conditions are appended to it,
        ' and it is closed when joined to the main query further down.
        sSQL = " AND DV.obj_id in (SELECT distinct O.ID FROM OBJECTS O, OBJECTS_VER_VIEW OV " & _
               " WHERE Obj_status<>'DEL' AND O.ID=OV.ID AND OV.Action_type<>'DEL' AND OV.Action_type<>'LINK'"
        ' There are three solution cases. For example, with solution 10 and no Project field,
        ' project 10 gets every project of the solution, while project 12 gets only project 12.
        ' When a Project field is present, its PIDs are used instead.
        If lSolutionID > 0 Then
            lOBeg = InStr(1, sXML, "<Field Name=""Project"">")
            If lOBeg = 0 And lSolutionID = lProjectID Then
                sSQO = sSQO & " AND O.Project_id IN (" & oFuncs.Get_Solution_Project_String(oErr, rsProj) & ")"
                If oErr.getNoOfErr > 0 Then GoTo ErrLabel
            ElseIf lOBeg = 0 And lSolutionID <> lProjectID Then
                sSQO = sSQO & " AND O.Project_id=" & lProjectID
            Else
                ' The list is seeded with 0 so the IN clause stays valid even if no Search nodes
                ' follow.
                sSQO = sSQO & " AND O.Project_id IN (0"
                For Each Fld In xDoc.selectNodes("/Filter/Field[@Name='Project']/Search")
                    ' A PID attribute may itself hold a comma list; SqlIdList rewrites each part
                    ' as a plain integer or raises.
                    sSQO = sSQO & "," & SqlIdList(Fld.selectSingleNode("@PID").text)
                Next
                sSQO = sSQO & ")"
            End If
            sSQO = sSQO & " AND DV.View_version IN (" & oFuncs.Get_Solution_Project_Version_String(oErr, rsProj) & ")"

            If oErr.getNoOfErr > 0 Then GoTo ErrLabel
            sSQL = sSQL & " AND OV.View_version IN (" & oFuncs.Get_Solution_Project_Version_String(oErr, rsProj) & ")"
            If oErr.getNoOfErr > 0 Then GoTo ErrLabel
        Else
            sSQO = sSQO & " AND O.Project_id=" & lProjectID
            sSQO = sSQO & " AND DV.View_version=" & verView
            sSQL = sSQL & " AND OV.View_version=" & verView
        End If

        ' Project is handled above and Item Type is skipped. Any other field without Group
        ' children, such as Filter By Item, runs zero loop iterations in Case Else and adds
        ' nothing.
        If xDoc.selectSingleNode("/Filter").hasChildNodes() = True Then
            For Each Fld In xDoc.selectNodes("/Filter/Field")
                sFldName = Fld.selectSingleNode("@Name").text
                Select Case sFldName
                    Case "Show Descendents"
                        ' Yes widens the match to every child of lDescendents; any other text
                        ' limits it to that single item.
                        If Fld.selectSingleNode(".").text = "Yes" Then
                            sSQL = sSQL & " AND O.ID IN(" & oFuncs.Get_All_Children(oErr, oConn, lDescendents, verView, strEntity, -1, False, False, Nothing, True) & ")"
                        Else
                            sSQL = sSQL & " AND O.ID = " & lDescendents
                        End If
                    Case "Order By"
                        If Fld.hasChildNodes() = True Then
                            ' Sort keys are looked up by their ID attribute, 1 to n, so the
                            ' document order of the Search nodes does not matter.
                            For i = 1 To CShort(Fld.selectNodes("Search").length)
                                If i > 1 Then sOrderBY = sOrderBY & ", "
                                'Fixed order by bug id:1041694 Field is ambiguous.
                                sOrderBY = sOrderBY & "D." & SqlIdentifier(Fld.selectSingleNode("Search[@ID='" & i & "']/@By").text)
                                ' For example By=Status and Type=desc give "D.Status DESC". An
                                ' empty Type matches the allowed empty value, so the column is
                                ' left with the database's default direction.
                                sOrderBY = sOrderBY & " " & SqlKeyword(Fld.selectSingleNode("Search[@ID='" & i & "']/@Type").text, "", "ASC", "DESC")
                            Next
                        End If
                    Case "Project"
                    Case "Find In Discussion"
                        ' Each group is joined with AND, and its own Condition attribute is not
                        ' read. Inside a group the searches are joined by their conditions, giving
                        ' for example " AND (DV.Original_id in (select ... where comment LIKE
                        ' N'%a%' OR comment NOT LIKE N'%b%'))".
                        For i = 1 To CShort(Fld.selectNodes("Group").length)
                            sNode = "Group[@ID='" & i & "']/"
                            sSQO = sSQO & " AND ("

                            For j = 1 To CShort(Fld.selectNodes(sNode & "Search").length)

                                sCond = Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Condition").text
                                sFldOpr = SqlKeyword(Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Operator").text, "LIKE", "NOT LIKE")
                                sValue = Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/.").text
                                If j = 1 Then
                                    sSQO = sSQO + "DV.Original_id in (select distinct Original_id from  OBJECT_DISCUSSION where "
                                End If
                                If j > 1 Then sSQO = sSQO & " " & SqlKeyword(sCond, "AND", "OR")
                                ' Single quotes are doubled so the value stays inside the literal,
                                ' and the N prefix makes it a Unicode string.
                                sSQO = sSQO & " comment " & sFldOpr & " N'%" & Replace(sValue, "'", "''") & "%'" ' changed for Oracle to handle non-latin characters
                                If j = Fld.selectNodes(sNode & "Search").length Then
                                    sSQO = sSQO & ")"
                                End If
                            Next
                            sSQO = sSQO & ")"
                        Next

                    Case "Item Type"
                        'Do Nothing
                    Case Else
                        ' Groups are joined by their Condition and searches inside a group by
                        ' theirs. Two groups give " AND ((s1) OR ((s2) AND (s3)))", where each
                        ' search is "(O.Project_id IN (...) AND <fragment>)".
                        For i = 1 To CShort(Fld.selectNodes("Group").length)
                            sNode = "Group[@ID='" & i & "']/"

                            If i = 1 Then
                                sSQO = sSQO & " AND "
                            Else
                                sSQO = sSQO + " " + SqlKeyword(Fld.selectSingleNode(sNode & "@Condition").text, "AND", "OR") + " "
                            End If

                            sSQO = sSQO & "("
                            For j = 1 To CShort(Fld.selectNodes(sNode & "Search").length)
                                If j > 1 Then
                                    sSQO = sSQO & " " + SqlKeyword(Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Condition").text, "AND", "OR")
                                End If

                                sSQO = sSQO & "("

                                'REFERENCES to be handled later during subitems execution
                                sFldPID = Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@PID").text

                                If Not sFldPID = "All" Then
                                    sFldPID = SqlIdList(sFldPID)
                                    sSQO = sSQO & "O.Project_id IN (" & sFldPID & ") AND "
                                Else
                                    ' All adds no project restriction and passes project 0 to
                                    ' Get_Filter_Value.
                                    sFldPID = "0"
                                End If
                                ' For custom fields the column comes from the FieldName attribute;
                                ' for the others the field's Name is the column. In both cases
                                ' Get_Ref_Code turns the operator text into its code.
                                If (sFldName = "Custom Fields") Then
                                    sCusFld = Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@FieldName").text
                                    sSQO = sSQO & oFuncs.Get_Filter_Value(oErr, oConn, rsItemData, CInt(sFldPID), "DEFECTS", sCusFld, Get_Ref_Code(oErr, oConn, Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Operator").text, False, False, "", "REF_FILTER_OPERATORS"), Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/.").text, "DEFECT", verView, "D", "", "", 0)
                                Else
                                    sSQO = sSQO & oFuncs.Get_Filter_Value(oErr, oConn, rsItemData, CInt(sFldPID), "DEFECTS", sFldName, Get_Ref_Code(oErr, oConn, Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Operator").text, False, False, "", "REF_FILTER_OPERATORS"), Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/.").text, "DEFECT", verView, "D", "", "", 0)
                                End If
                                If oErr.getNoOfErr > 0 Then GoTo ErrLabel

                                sSQO = sSQO & ")"
                            Next
                            sSQO = sSQO & ")"
                        Next
                End Select
            Next
        End If

        ' This closes the OBJECTS_VER_VIEW subquery opened above, after all Show Descendents
        ' conditions have been added to it.
        sSQO = sSQO & sSQL & ")"

        ' Only in single-project mode are defects limited to those reported in a version from 1 up
        ' to verView.
        If lSolutionID = 0 Then
            'Filter the results as per Defect Version data
            sSQO = sSQO & " And D.reported_view >0 and  D.reported_view<=" & verView
        End If
        sView = ""
        'Jul 16, handle relation filters
        lOBeg = InStr(1, sXML, "<History Name")
        ' Any History node makes the result a subset of defects with matching SYS_HISTORY rows;
        ' the project list is seeded with 0 like the main filter.
        If lOBeg Then
            sView = "SELECT Obj_Id FROM SYS_HISTORY WHERE Project_Id IN (0"

            If lSolutionID > 0 Then
                lOBeg = InStr(1, sXML, "<Field Name=""Project"">")
                If lOBeg = 0 And lSolutionID = lProjectID Then
                    sView = sView & "," & oFuncs.Get_Solution_Project_String(oErr, rsProj)
                    If oErr.getNoOfErr > 0 Then GoTo ErrLabel
                ElseIf lOBeg = 0 And lSolutionID <> lProjectID Then
                    sView = sView & "," & lProjectID
                Else
                    ' Here rsProj is matched on full_name, so the node text, not the PID, picks
                    ' each project; names not found add nothing.
                    For Each Fld In xDoc.selectNodes("/Filter/Field[@Name='Project']/Search")
                        'names of projects instead of ids will be searched
                        rsProj.Filter = "full_name='" & Replace(Fld.selectSingleNode(".").text, "'", "''") & "'"
                        If rsProj.RecordCount > 0 Then sView = sView & "," & rsProj("ID").Value
                    Next
                End If
            Else
                sView = sView & "," & lProjectID
            End If
            sView = sView & ")"

            For Each Fld In xDoc.selectNodes("/Filter/History")
                sFldName = Fld.selectSingleNode("@Name").text

                If sFldName = "Old Value" Or sFldName = "New Value" Or sFldName = "Date Changed" Then
                    ' Groups open a shared " AND (" and are closed after the last one, so two
                    ' groups give " AND ((g1) OR (g2))".
                    For i = 1 To CShort(Fld.selectNodes("Group").length)
                        sNode = "Group[@ID='" & i & "']/"
                        If i = 1 Then
                            sView = sView & " AND ("
                        Else
                            sView = sView + " " + SqlKeyword(Fld.selectSingleNode(sNode & "@Condition").text, "AND", "OR") + " "
                        End If

                        sView = sView & "("
                        For j = 1 To CShort(Fld.selectNodes(sNode & "Search").length)
                            If j > 1 Then
                                sView = sView + " " + SqlKeyword(Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Condition").text, "AND", "OR") + " "
                            End If

                            sView = sView & "(TableChanged='DEFECTS'"
                            If sFldName = "Date Changed" Then
                                ' Date Changed uses the operator code from REF_FILTER_OPERATORS.
                                ' Old Value and New Value instead restrict FieldName and use Like,
                                ' or Not Like for Not Equals.
                                sOpr = Get_Ref_Code(oErr, oConn, Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Operator").text, False, False, "", "REF_FILTER_OPERATORS")
                                If oErr.getNoOfErr > 0 Then GoTo ErrLabel
                            Else
                                sView = sView & " AND FieldName='" & Replace(Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@FieldName").text, "'", "''") & "'"

                                'Aug 12, handle "not equals" condition
                                If Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@Operator").text = "Not Equals" Then
                                    sOpr = "Not Like"
                                Else
                                    sOpr = "Like"
                                End If
                            End If

                            ' History filters always pass lProjectID as the project, and pass the
                            ' history field name where the main filters pass the alias "D".
                            sView = sView & " AND " & oFuncs.Get_Filter_Value(oErr, oConn, rsItemData, lProjectID, "DEFECTS", Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/@FieldName").text, sOpr, Fld.selectSingleNode(sNode & "Search[@ID='" & j & "']/.").text, "DEFECT", verView, sFldName, "", "", 0) & ") "
                            If oErr.getNoOfErr > 0 Then GoTo ErrLabel
                        Next

                        'Aug 12, handle "not equals" condition
                        If sFldName = "Old Value" Then
                            ' Old Value searches leave out history rows whose original value is
                            ' the literal '...'.
                            sView = sView & " AND OriginalValue Not Like '...'"
                        End If
                        sView = sView & ")"
                        If i = Fld.selectNodes("Group").length Then
                            sView = sView & ")"
                        End If
                    Next
                Else
                    If sFldName = "Changed By" Then
                        If Fld.hasChildNodes() = True Then
                            ' Each named user is turned into an ID by Get_USERS_By_Name and the
                            ' IDs are joined with OR.
                            sView = sView & " AND (TableChanged='DEFECTS' AND ("

                            For i = 1 To CShort(Fld.selectNodes("Search").length)
                                If i > 1 Then sView = sView & " OR "
                                sView = sView & "UserChangedBy=" & Get_USERS_By_Name(oErr, oConn, Fld.selectSingleNode("Search[@ID='" & i & "']/.").text)
                            Next
                            sView = sView & "))"
                        End If
                    End If
                End If
            Next

            sSQO = sSQO & " AND D.ID IN (" & sView & ")"

        End If

        If sOrderBY <> "" Then
            sCmd = " ORDER BY " & sOrderBY
        Else
            ' Without an Order By field, rows come back by descending defect ID.
            sCmd = " ORDER BY d.id desc "
        End If

        'filter by item desc
        sSQL = ""
        ' With two Filter By Item entries this gives "SELECT FilterBy=<desc1>, <query> AND O.ID
        ' IN(...) UNION SELECT FilterBy=<desc2>, ...". The single ORDER BY is appended after the
        ' last branch.
        For lSource = 0 To UBound(sListItemFilters)
            If lSource > 0 Then sSQL = sSQL & " UNION "
            sSQL = sSQL & "SELECT FilterBy=" & IIf(Not sListItemDescs(lSource) = "", sListItemDescs(lSource), "O.Obj_name") & ", " & sSQO & sListItemFilters(lSource)
        Next
        sSQO = sSQL & sCmd

        ' The batch-optimistic keyset open gives an updatable client copy; clearing
        ' ActiveConnection next disconnects it from oConn.
        rsData.Open(sSQO, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Search_Defects_Filter = rsData
        rsData.ActiveConnection = Nothing

ErrLabel:
        ' Errors already pushed into oErr by helpers also land here, with Err.Number 0, so both
        ' sources are checked.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1, and an error held only in oErr (number 0), get a fixed text instead of
            ' a stack trace.
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Search_Defects_Filter"
            ' The SQL built so far is kept in the error text, even when the failure happened
            ' before it was complete.
            oErr.UserDesc = Trace & ", note:Fail to Get defects. SQL query is:" & vbCrLf & sSQO
            oErr.Time = Now()
            oErr.Push()
        End If
        ' Clearing the local variable does not affect the recordset already assigned as the return
        ' value.
        rsData = Nothing

        xDoc = Nothing : Fld = Nothing : rsItemData = Nothing : rsProj = Nothing
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' The function returns all user's information. If the specific logic failed, the function will push error object
    ' which include the error description and source into the error collection. 
    'Input: lUserID- Optional input parameter.If given, function will only get the specific user's information. 
    '       Otherwise, it will get all user info.
    '       oErr - Error class instance
    '       oConn - ADODB.Connection 
    'Output: ADODB.Recordset - contain user's information sorted by field uname
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Get_Users(ByRef oErr As cErr, ByRef oConn As ADODB.Connection, Optional ByVal lUserID As Integer = 0) As ADODB.Recordset
        ' Returns users ordered by user_name, and only one user when lUserID is positive; zero or
        ' a negative ID returns all rows.
        On Error GoTo ErrLabel
        Dim sCmd As String = "" : Dim sWhere As String = "" : Dim Qry As String
        Dim rsData As New ADODB.Recordset
        'A separate recordset object is opened with the "Open" method to avoid the performance issue
        'of the disconnected recordset returned by oConn.Execute.

        Get_Users = Nothing

        sCmd = ""

        sWhere = ""
        If lUserID > 0 Then
            If sCmd = "" Then
                sWhere = " Where ID=" & lUserID
            Else
                sWhere = " ,And ID=" & lUserID
            End If
        End If

        ' A client cursor lets the recordset be disconnected after opening, as in the defect
        ' query.
        rsData.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Qry = sCmd & " select * from users " & sWhere & " order by user_name"
        rsData.Open(Qry, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Get_Users = rsData
        rsData.ActiveConnection = Nothing
ErrLabel:
        ' Only raised errors are checked here because this method calls no helper that pushes into
        ' oErr.
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Users"
            oErr.UserDesc = Trace & ", note:Fail to Get from users. SQL query is:" & vbCrLf & Qry
            oErr.Time = Now()
            oErr.Push()
        End If
        rsData = Nothing
    End Function

    ''' <summary>
    ''' Each comma part is trimmed and parsed as a Long with an optional sign, then rewritten in
    ''' invariant form; " 3, -7" becomes "3,-7". An empty string or a part like "x" raises error 5.
    ''' </summary>
    Private Function SqlIdList(ByVal sList As String) As String
        Dim sParts() As String = Split(sList, ",")
        Dim lValue As Long
        For k As Integer = 0 To UBound(sParts)
            If Not Long.TryParse(Trim(sParts(k)), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, lValue) Then
                Err.Raise(5, CLASS_NAME, "Invalid ID list: " & sList)
            End If
            sParts(k) = lValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return Join(sParts, ",")
    End Function

    ''' <summary>
    ''' Returns the allowed spelling that matches, ignoring case and surrounding spaces;
    ''' SqlKeyword(" desc ", "ASC", "DESC") gives "DESC". A value with no match raises error 5, so
    ''' the empty return below is reached only when error handling resumes.
    ''' </summary>
    Private Function SqlKeyword(ByVal sValue As String, ByVal ParamArray sAllowed() As String) As String
        For Each sItem As String In sAllowed
            If String.Equals(Trim(sValue), sItem, StringComparison.OrdinalIgnoreCase) Then Return sItem
        Next
        Err.Raise(5, CLASS_NAME, "Invalid value: " & sValue)
        Return ""
    End Function

    ''' <summary>
    ''' Accepts a bare identifier of letters, digits and underscores that does not start with a
    ''' digit; "Status_1" passes, while "D.ID" or "1a" raise error 5.
    ''' </summary>
    Private Function SqlIdentifier(ByVal sValue As String) As String
        If Not System.Text.RegularExpressions.Regex.IsMatch(sValue, "^[A-Za-z_][A-Za-z0-9_]*$") Then
            Err.Raise(5, CLASS_NAME, "Invalid field name: " & sValue)
        End If
        Return sValue
    End Function

End Class
