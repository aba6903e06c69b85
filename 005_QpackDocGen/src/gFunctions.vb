Imports ADODB
Public Class gFunctions
    ''' <summary>
    ''' Name written into the ClassName of every error this class records, so pushed errors can be
    ''' traced back to these routines.
    ''' </summary>
    Const CLASS_NAME As String = "gFunctions"
    ''' <summary>
    ''' One error object shared by every routine here; it is passed into each data-layer and helper
    ''' call, and callers test getNoOfErr right after each call to jump to their own handler.
    ''' </summary>
    Private oErr As New InfraStructure.cErr 'Holds the Error Object

#Region "Filter Functions"
    ''' <summary>
    ''' Loads the saved filter idFilter, runs its search, and renders the rows as a complete HTML
    ''' page with one table. It returns the text "Filter not found!" when the filter row is missing
    ''' and "No result found!" when the search is empty. On error the details are pushed through
    ''' oErr and the function result is never assigned, so it stays at its default of Nothing.
    ''' vVerView is the version passed to every search; bInitApp runs Initial_app first.
    ''' </summary>
    Public Function GetHTMLFilter(ByVal idFilter As Integer, ByVal vVerView As Integer, ByVal bInitApp As Boolean) As String
        Dim lProjectID As Integer
        Dim sFilterXML As String
        Dim iFilter_Level_Type As Short
        Dim tblColumns As Collection
        Dim i As Integer
        Dim sConnStr As String
        Dim SState As Integer
        Dim tmpValue As String
        Dim sValue As String
        Dim iCounter As Integer
        Dim iColumnNameLength As Integer
        Dim loopCounter As Integer
        Dim bHasCustomFieldColumn As Boolean
        Dim sRunParametersIDs As String
        Dim lMasterFilterID As Integer
        Dim sMasterFilterType As String
        Dim sMasterFilterIDs As String
        Dim iCounterLevel As Integer
        Dim sGridLevelType As String
        Dim sObjTypes As String
        Dim sItemsName As String
        Dim sColumnName As String
        Dim sColumnGroupName As String

        ' Any runtime error from here on jumps to ErrHandler, which copies Err into oErr before
        ' the cleanup code runs.
        On Error GoTo ErrHandler 'Set local error handler
        '----
        Dim DataLayer As New cDataLayer
        Dim rsFilter As New Recordset
        Dim rsData As New Recordset
        Dim rsLastLevelTypeIDs As New Recordset
        Dim gc As New cGlobal()
        tblColumns = New Collection()
        '----
        tmpValue = ""
        sValue = ""
        lMasterFilterID = 0
        sMasterFilterIDs = ""
        iCounterLevel = 0
        sGridLevelType = ""
        bHasCustomFieldColumn = False
        sObjTypes = ""
        If bInitApp Then
            Call Initial_app(oErr)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        End If
        ' The connection state on entry is kept so that FinallyHandler closes the shared
        ' connection only when this call was the one that opened it.
        SState = oConn.State
        If oConn.State = 0 Then
            oConn.Open("", "", "", -1)
        End If

        With DataLayer
            ' The global reference-value recordset is filtered later by table_code and code to
            ' turn stored codes into their descriptions. FinallyHandler removes that filter again.
            gRsFillCombo = .GetAll_Sys_Ref_Values(oErr, oConn, False)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            rsFilter = .Get_FILTERS(oErr, oConn, idFilter)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            If rsFilter.RecordCount = 0 Then
                GetHTMLFilter = "Filter not found!"
                GoTo FinallyHandler
            End If
            ' The remaining fields of the filter row drive everything below: its project, its XML
            ' criteria, its type (the Select Case below), and an optional stored query.
            lProjectID = rsFilter.Fields("Project_id").Value
            sFilterXML = rsFilter.Fields("Filter_xml").Value
            sMasterFilterType = rsFilter.Fields("Filter_type").Value
            ' When Filter_Qry is not empty, that stored query is run as is in each branch of the
            ' Select Case, in place of building a search from the XML.
            sConnStr = HandleNullVar(oErr, rsFilter.Fields("Filter_Qry").Value)

            ' For a solution filter, Project_id holds the solution ID, and the filter recordset is
            ' reused to list the solution's projects. Example: projects 5 (version 2) and 7
            ' (version 3) give sMasterFilterIDs "5,7", sGridLevelType "2,3" and iCounterLevel 5.
            ' sGridLevelType later serves as the version list for related items.
            If HandleNullNum(oErr, rsFilter.Fields("Is_Solution").Value) = 1 Then
                lMasterFilterID = lProjectID
                rsFilter = .Get_Solutions_Projects(oErr, oConn, lMasterFilterID, vVerView)
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                While Not (rsFilter.EOF)
                    If sMasterFilterIDs = "" Then
                        iCounterLevel = rsFilter.Fields("ID").Value
                        sMasterFilterIDs = rsFilter.Fields("ID").Value
                        sGridLevelType = rsFilter.Fields("project_version").Value
                    Else
                        sMasterFilterIDs = sMasterFilterIDs & "," & rsFilter.Fields("ID").Value
                        sGridLevelType = sGridLevelType & "," & rsFilter.Fields("project_version").Value
                    End If
                    rsFilter.MoveNext()
                End While
            End If

            ' Full user list, used below to turn user IDs in REF_ALL_USERS and REF_PROJECT_USERS
            ' columns into user names.
            gRsAllUsersList = .Get_Users(oErr, oConn, 0)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler

            'Open object according to type.
            Select Case sMasterFilterType
                ' Types 1 and 2 use the defect search. A stored query has its empty Relations
                ' placeholder swapped, case-insensitively, for the real relations column (D.CS10
                ' here, O.CS43 in the other branches), so the Relations column comes back filled
                ' in.
                Case 1, 2
                    If sConnStr = "" Then
                        rsFilter = .Get_Search_Defects_Filter(oErr, oConn, lProjectID, sFilterXML, lProjectID, vVerView, "", False, lMasterFilterID)
                    Else
                        sConnStr = Replace(sConnStr, "'' as Relations", "D.CS10 as Relations", , , CompareMethod.Text)
                        rsFilter = .Get_RS_By_Query(oErr, oConn, sConnStr)
                    End If
                ' Type 8 reads the project's risk settings first. Their Range_1_To and Range_2_To
                ' values set the colours of the CS6 and CS14 cells further down.
                Case 8
                    sObjTypes = "RISK"
                    rsLastLevelTypeIDs = .Get_RISK_SETTINGS(oErr, oConn, lProjectID)
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                    If sConnStr = "" Then
                        rsFilter = .Get_Search_Objects_Filter(oErr, oConn, lProjectID, sFilterXML, vVerView, "", True, sMasterFilterType, False, True, lMasterFilterID)
                    Else
                        sConnStr = Replace(sConnStr, "'' as Relations", "O.CS43 as Relations", , , CompareMethod.Text)
                        rsFilter = .Get_RS_By_Query(oErr, oConn, sConnStr)
                    End If
                ' Type 10 loads project group users and test parameters into globals.
                ' Get_Execution_Filter_Results then replaces rsFilter through ByRef and sets
                ' iFilter_Level_Type. With every other type, iFilter_Level_Type stays 0.
                Case 10
                    gRsProjectUsersList = .Get_Users_By_ProjectID_GroupType(oErr, oConn, lProjectID, "GROUP")
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler

                    gRSTestParameters = .Get_PROJECT_TEST_PARAMS(oErr, oConn, 0)
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler

                    If sConnStr = "" Then
                        Call Get_Execution_Filter_Results(rsFilter, sFilterXML, lProjectID, vVerView, iFilter_Level_Type, sRunParametersIDs, sGridLevelType)
                    Else
                        rsFilter = .Get_RS_By_Query(oErr, oConn, sConnStr)
                    End If
                Case Else
                    If sConnStr = "" Then
                        rsFilter = .Get_Search_Objects_Filter(oErr, oConn, lProjectID, sFilterXML, vVerView, "", False, sMasterFilterType, False, True, lMasterFilterID)
                    Else
                        sConnStr = Replace(sConnStr, "'' as Relations", "O.CS43 as Relations", , , CompareMethod.Text)
                        rsFilter = .Get_RS_By_Query(oErr, oConn, sConnStr)
                    End If
            End Select
            ' This single check also covers the search and stored-query calls in the branches
            ' above, because those calls are not followed by a check of their own.
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            If rsFilter.RecordCount = 0 Then
                GetHTMLFilter = "No result found!"
                GoTo FinallyHandler
            End If
            ' Fixed page wrapper and table opening. The header rows and data rows are appended to
            ' strHtmlTable, and the three pieces are joined at the end.
            Dim strHtmlTableStart As String = "<HTML><HEAD><TITLE>QPACK</TITLE></HEAD><BODY bgcolor=""white"">" 'THIS NEEDS TO BE SET HERE
            Dim strHtmlTableEnd As String = "</BODY></HTML>" 'THIS NEEDS TO BE SET HERE
            Dim strHtmlTable As String = "<table style=""table-layout: auto; cursor: hand; border-collapse: collapse;"" border=1>" 'THIS NEEDS TO BE SET HERE
            Dim sColumnGroups As String = ""
            Dim sHTMLTitle As String
            Dim sArr() As String
            Dim strTmpTitle As String
            Dim iColumnIndex As Integer
            Dim iGroupsCount As Integer
            Dim arrGroups() As String
            Dim sLastGroupName As String

            ' Column visibility is keyed by the project ID, except for a solution risk filter
            ' (type 8), which keeps the first solution project found above.
            If iCounterLevel = 0 Or sMasterFilterType <> 8 Then
                iCounterLevel = lProjectID
            End If
            ' Returns the visible columns as "header+field" strings, split on "+" below. It also
            ' fills tmpValue with "|field-table|" lookup entries, sColumnGroups with one group
            ' name per column separated by ";", and the flag for whether a relations column is
            ' shown.
            tblColumns = gc.Set_Column_Visible_By_Filter(oErr, sFilterXML, sMasterFilterType, tmpValue, iCounterLevel, iFilter_Level_Type, sColumnGroups, bHasCustomFieldColumn)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            ' Fills the Relations field of each row in rsFilter. The version argument is the
            ' solution's version list when there is one, otherwise vVerView.
            If bHasCustomFieldColumn Then
                Call Get_Related_Item(rsFilter, sFilterXML, IIf(sGridLevelType = "", vVerView, sGridLevelType))
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            End If

            sHTMLTitle = ""
            strTmpTitle = ""
            ' arrGroups(i - 1) is the group of column i, so the two lists must line up by
            ' position.
            arrGroups = Split(sColumnGroups, ";")
            sHTMLTitle = "<TR>"
            iColumnIndex = 0
            sLastGroupName = ""
            iGroupsCount = 1
            ' Builds two header rows. The first is a group row in which consecutive columns with
            ' the same group share one cell through colspan. The second holds one silver cell per
            ' column.
            If tblColumns.Count > 0 Then
                For i = 1 To tblColumns.Count
                    ' Resume Next keeps a bad entry, or a group list shorter than the column list,
                    ' from aborting the header. An error that is set leaves out that column's
                    ' silver cell.
                    On Error Resume Next
                    sArr = Split(tblColumns.Item(i), "+")
                    sColumnName = sArr(0)
                    If (sColumnGroups = "") Then
                        sHTMLTitle &= "<th style=""background-color: Gray""><Pre> </Pre></th>"
                        strTmpTitle &= "<TH style=""background-color: Silver"">" & sColumnName & "</TH>"
                    Else
                        ' A group name that differs from the previous one closes the previous run
                        ' and starts a new run. Example: groups "A;A;;B" produce the cells A
                        ' (colspan 2), one blank cell, then B (colspan 1) after the loop, for 4
                        ' columns. The initial empty last-name counts as a blank run.
                        If arrGroups(i - 1) <> sLastGroupName Then
                            If iColumnIndex Then
                                If sLastGroupName = "" Then
                                    sHTMLTitle &= "<th style=""background-color: Gray""><Pre> </Pre></th>"
                                Else
                                    sHTMLTitle &= "<th colspan=""" & CStr(iGroupsCount) & """ style=""background-color: Gray"">" & sLastGroupName & "</th>" & vbNewLine
                                End If
                            End If
                            sLastGroupName = arrGroups(i - 1)
                            iColumnIndex = i
                            iGroupsCount = 1
                        Else
                            iGroupsCount = iGroupsCount + 1
                            If arrGroups(i - 1) = "" Then sHTMLTitle &= "<th style=""background-color: Gray""><Pre> </Pre></th>"
                        End If
                        If Err.Number = 0 Then
                            strTmpTitle &= "<TH style=""background-color: Silver"">" & sColumnName & "</TH>"
                        End If
                    End If
                Next i
                ' Emits the cell for the last open run, which the loop only closes when a later
                ' group differs.
                If sColumnGroups <> "" Then
                    If sLastGroupName = "" Then
                        sHTMLTitle &= "<th style=""background-color: Gray""><Pre> </Pre></th>"
                    Else
                        sHTMLTitle &= "<th colspan=""" & CStr(iGroupsCount) & """ style=""background-color: Gray"">" & sLastGroupName & "</th>" & vbNewLine
                    End If
                End If
                sHTMLTitle &= "</TR>"
                ' When no named group exists, the group row has no colspan and is dropped, leaving
                ' only the column-name row.
                If InStr(sHTMLTitle, "colspan", vbTextCompare) = 0 Then sHTMLTitle = ""
                On Error GoTo ErrHandler
                strHtmlTable &= sHTMLTitle & "<TR>" & strTmpTitle
                strHtmlTable &= "</TR>"

                Dim sItemType As String
                ' One table row per record. The cells follow tblColumns order, and each cell reads
                ' the record field named after the "+".
                While Not (rsFilter.EOF)
                    strHtmlTable &= "<TR>"
                    For i = 1 To tblColumns.Count
                        ' Resume Next lets a bad column entry or a missing field skip that cell
                        ' instead of aborting the whole table.
                        On Error Resume Next
                        sColumnName = ""
                        sColumnGroupName = ""
                        Dim arrTemp() As String
                        arrTemp = Split(tblColumns.Item(i), "+")
                        ' An entry without "+" has no field name, and it ends the cells for this
                        ' row early.
                        If UBound(arrTemp) = 0 Then Exit For
                        sColumnName = arrTemp(0)
                        sColumnGroupName = arrTemp(1)
                        If Err.Number = 0 Then
                            sItemType = ""
                            ' Null and empty values both render as a blank preformatted cell, so
                            ' the cell keeps its height.
                            If rsFilter.Fields.Item(sColumnGroupName).Value Is System.DBNull.Value Then
                                strHtmlTable &= "<TD><PRE> </PRE></TD>"
                            Else
                                If CStr(rsFilter.Fields(sColumnGroupName).Value) = String.Empty Then
                                    strHtmlTable &= "<TD><PRE> </PRE></TD>"
                                Else
                                    sValue = rsFilter.Fields.Item(sColumnGroupName).Value
                                    ' Looks for "|<field name>-" in tmpValue and cuts the
                                    ' reference table name up to the next "|". Example: tmpValue
                                    ' "|CS3-REF_X|" and field CS3 give iCounter at the "|", a
                                    ' length of 3+2=5, and sItemsName "REF_X".
                                    iCounter = InStr(tmpValue, "|" & rsFilter.Fields.Item(sColumnGroupName).Name & "-", vbTextCompare)
                                    If iCounter > 0 Then
                                        iColumnNameLength = Len(rsFilter.Fields.Item(sColumnGroupName).Name) + 2
                                        loopCounter = InStr(iCounter + iColumnNameLength, tmpValue, "|", vbBinaryCompare)
                                        sItemsName = Mid(tmpValue, iCounter + iColumnNameLength, loopCounter - iCounter - iColumnNameLength)
                                        Select Case sItemsName
                                            ' Risk level codes pick a cell colour: LEVEL_1 is
                                            ' Green, LEVEL_2 is Yellow and LEVEL_3 is Red. The
                                            ' code is then replaced by its description when
                                            ' gRsFillCombo has a matching row.
                                            Case "REF_RISK_LEVEL"
                                                gRsFillCombo.Filter = "table_code='" & sItemsName & "' and code='" & sValue & "'"
                                                Select Case sValue
                                                    Case "LEVEL_1"
                                                        sItemType = "Green"
                                                    Case "LEVEL_2"
                                                        sItemType = "Yellow"
                                                    Case "LEVEL_3"
                                                        sItemType = "Red"
                                                End Select
                                                If gRsFillCombo.RecordCount > 0 Then sValue = gRsFillCombo.Fields("description").Value
                                            Case "REF_ALL_USERS", "REF_PROJECT_USERS"
                                                ' User columns store an ID, which is replaced by the
                                                ' matching User_name from the list loaded earlier.
                                                sValue = Get_Column_Data_By_RS(oErr, sValue, "User_name", "ID", gRsAllUsersList)
                                                If oErr.getNoOfErr() > 0 Then
                                                    GoTo ErrHandler
                                                End If
                                            Case Else
                                                ' Any other reference column shows its description
                                                ' when the code is found under that table. Otherwise
                                                ' the raw code stays.
                                                gRsFillCombo.Filter = "table_code='" & sItemsName & "' and code='" & sValue & "'"
                                                If gRsFillCombo.RecordCount > 0 Then sValue = gRsFillCombo.Fields("description").Value
                                        End Select
                                    Else
                                        ' Risk score columns CS6 and CS14 of type 8 filters are
                                        ' coloured by the project ranges. Example: with Range_1_To
                                        ' 5 and Range_2_To 10, a value of 3 is Green, 7 is Yellow
                                        ' and 12 is Red. Non-numeric values, or no settings row,
                                        ' leave the cell uncoloured.
                                        If ((sMasterFilterType = 8) And ((sColumnGroupName = "CS6") Or (sColumnGroupName = "CS14"))) Then
                                            If IsNumeric(sValue) And rsLastLevelTypeIDs.RecordCount > 0 Then
                                                If sValue <= rsLastLevelTypeIDs.Fields("Range_1_To").Value Then
                                                    sItemType = "Green"
                                                Else
                                                    If sValue <= rsLastLevelTypeIDs.Fields("Range_2_To").Value Then
                                                        sItemType = "Yellow"
                                                    Else
                                                        sItemType = "Red"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' The value is HTML-encoded before it is written into the
                                    ' cell. A chosen colour becomes the cell's background style.
                                    If sItemType = "" Then
                                        strHtmlTable &= "<TD>" & System.Net.WebUtility.HtmlEncode(sValue) & "</TD>"
                                    Else
                                        strHtmlTable &= "<TD style=""background-color: " & sItemType & """>" & System.Net.WebUtility.HtmlEncode(sValue) & "</TD>"
                                    End If
                                End If
                            End If
                        End If
                    Next i
                    ' Restores the normal handler after the cell loop, so errors while moving to
                    ' the next record go to ErrHandler.
                    On Error GoTo ErrHandler
                    strHtmlTable &= "</TR>"
                    rsFilter.MoveNext()
                End While
            Else
                strHtmlTable &= "<TH style=""background-color: Silver"">No coulmns found</TH></table>"
            End If

            strHtmlTable &= "</table>"
            GetHTMLFilter = strHtmlTableStart & strHtmlTable & strHtmlTableEnd
        End With
' Reached both on error and by falling through after success. It records only when oErr already
' holds errors or Err is set. Error numbers 0 and 1 get a fixed trace text; other numbers record
' the stack trace and the failing member. The error is pushed and then cleared from oErr.
ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then

            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " + Err.GetException.StackTrace.ToString() + ". Fail in Command: " + Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetHTMLFilter"
            oErr.UserDesc = Trace & ", note:Active DLL"
            oErr.Time = Now
            oErr.Push()
            oErr.Clear()

        End If
' Runs on every path. The global reference recordset is unfiltered so later lookups see all rows.
' The connection is closed only if it was closed on entry and is open (state 1) now.
FinallyHandler:
        'Clear object references
        rsFilter = Nothing
        rsData = Nothing
        rsLastLevelTypeIDs = Nothing
        gRsFillCombo.Filter = FilterGroupEnum.adFilterNone
        DataLayer = Nothing
        gc = Nothing
        tblColumns = Nothing
        If SState = 0 And oConn.State = 1 Then
            oConn.Close()
        End If
    End Function

    ''' <summary>
    ''' Execution-history search for type 10 filters. A general object search first collects the IDs
    ''' of test cases, executions and execution groups. The filter's Grid Level Type then selects a
    ''' step-level, test-level or run-level history query, whose result replaces RS. The chosen
    ''' level is returned through iLast_Filter_Level_Type.
    ''' </summary>
    Private Sub Get_Execution_Filter_Results(ByRef RS As ADODB.Recordset, ByVal sFilterXML As String, _
    ByVal lProjectID As Integer, ByVal lVersionID As Integer, ByRef iLast_Filter_Level_Type As Short, _
    ByRef sRunParametersIDs As String, ByVal sSolutionProjects As String)

        Dim XDoc As New MSXML2.DOMDocument()
        Dim DataLayer As New cDataLayer()
        Dim lPosition As Long
        Dim gc As New cGlobal()
        Dim sTestInstanceIDs As String
        Dim sGroupIDs As String
        Dim sExecIDs As String
        Dim sLastGridType As String
        Dim sGridLevelType As String
        Dim BLastTestID As String
        ' With no XML, RS and the level type stay as the caller passed them.
        If sFilterXML = "" Then GoTo FinallyHandler
        XDoc.loadXML(sFilterXML)
        'Run the query to get all items ID (Defects, requirement...) under the selcted cycles\Test Lab folders
        RS = DataLayer.Get_Search_Objects_Filter(oErr, oConn, lProjectID, sFilterXML, lVersionID, "", False, 10, False, False, 0)
        If oErr.getNoOfErr > 0 Then GoTo ErrHandler

        ' Each filtered pass appends that type's IDs to its own comma list: test cases,
        ' executions, and execution groups.
        RS.Filter = "Obj_type='T_CASE'"

        While Not (RS.EOF)
            If BLastTestID <> "" Then BLastTestID = BLastTestID & ","
            BLastTestID = BLastTestID & RS.Fields("ID").Value
            RS.MoveNext()
        End While

        RS.Filter = "Obj_type='T_EXEC'"
        While Not (RS.EOF)
            If sTestInstanceIDs <> "" Then sTestInstanceIDs = sTestInstanceIDs & ","
            sTestInstanceIDs = sTestInstanceIDs & RS.Fields("ID").Value
            RS.MoveNext()
        End While

        RS.Filter = "Obj_type='T_EXEC_GROUP'"
        While Not (RS.EOF)
            If sGroupIDs <> "" Then sGroupIDs = sGroupIDs & ","
            sGroupIDs = sGroupIDs & RS.Fields("ID").Value
            RS.MoveNext()
        End While

        'Check if this is executions and what type
        lPosition = InStr(1, sFilterXML, "<Field Name=" & """" & "Grid Level Type" & """", vbBinaryCompare)
        If lPosition > 0 Then
            sGridLevelType = XDoc.selectSingleNode("/Filter/Field[@Name='Grid Level Type']").text
            sGridLevelType = gc.GetRefCode(oErr, sGridLevelType, "REF_EXEC_HISTORY_GRID_LEVEL")
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        Else
            sGridLevelType = "0"
        End If
        ' Opens the shared connection again if it is closed at this point, because the history
        ' queries below need it.
        If oConn.State = 0 Then oConn.Open("", "", "", -1)
        Select Case sGridLevelType
            ' Step level: after the query, the Exec_id values are collected. RS is rewound so the
            ' caller reads from the first row. The distinct IDs load the run-parameter history
            ' into gRsParamsHistory.
            Case "0" 'Take all 3 levels of steps (Test instance , Groups Test steps)
                RS = DataLayer.Get_Search_Exec_History_Steps_Filter(oErr, oConn, lProjectID, sFilterXML, lVersionID, BLastTestID, sTestInstanceIDs, sGroupIDs, sRunParametersIDs, sSolutionProjects)
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                While Not (RS.EOF)
                    If sExecIDs <> "" Then sExecIDs = sExecIDs & ","
                    sExecIDs = sExecIDs & RS.Fields("Exec_id").Value
                    RS.MoveNext()
                End While
                If RS.RecordCount > 0 Then RS.MoveFirst()

                sExecIDs = gc.Get_Distinct_Values(sExecIDs, ",", "")
                If sExecIDs <> "" Then
                    gRsParamsHistory = DataLayer.Get_TEST_RUN_PARAMS_HISTORY(oErr, oConn, sExecIDs, True)
                End If

            ' Test level: when "Include No Run Tests" is Yes, a value from gc for tests that were
            ' not run is passed to the history query in the execution-ID argument.
            Case "1" 'Take all case history information
                If InStr(1, sFilterXML, "<Field Name=" & """" & "Include No Run Tests" & """", vbBinaryCompare) > 0 Then
                    sLastGridType = XDoc.selectSingleNode("/Filter/Field[@Name='Include No Run Tests']").text
                    If sLastGridType = "Yes" Then
                        sExecIDs = gc.Get_Exec_History_Qry_For_No_Run_Tests(oErr, oConn, lVersionID, sFilterXML)
                        If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                    End If
                End If

                RS = DataLayer.Get_Search_Exec_History_Tests_Filter(oErr, oConn, lProjectID, sFilterXML, lVersionID, BLastTestID, sTestInstanceIDs, sGroupIDs, sExecIDs, sRunParametersIDs, sSolutionProjects)

            ' Run level: the query takes the same ID lists as the step level.
            Case "2" 'Take all Instance runs
                RS = DataLayer.Get_Search_Exec_History_Runs_Filter(oErr, oConn, lProjectID, sFilterXML, lVersionID, BLastTestID, sTestInstanceIDs, sGroupIDs, sRunParametersIDs, sSolutionProjects)
        End Select
        If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        ' A level code other than 0, 1 or 2 leaves RS holding the general object search.
        iLast_Filter_Level_Type = CShort(sGridLevelType)
' Same recording scheme as in GetHTMLFilter, with critical severity. It is reached by falling
' through after success as well.
ErrHandler:
        If (oErr.getNoOfErr > 0) Or (Err.Number <> 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " + Err.GetException.StackTrace.ToString() + ". Fail in Command: " + Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Execution_Filter_Results"
            oErr.UserDesc = "Failed to search by filter "
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
FinallyHandler:
        DataLayer = Nothing
        XDoc = Nothing
        gc = Nothing
    End Sub

    ''' <summary>
    ''' Scans the fields of RS and looks each field name up as a key in col. It returns the index of
    ''' the first field whose entry equals col(iColumnIndex). Missing keys raise errors that are
    ''' cleared. When nothing matches, the result is 0, the same value as a match on the first
    ''' field.
    ''' </summary>
    Private Function Get_Field_Index(ByRef RS As Recordset, ByRef col As Collection, ByVal iColumnIndex As Integer) As Integer
        Dim sFieldName As String
        Dim iIndex As Integer
        Dim sSearchKey As String
        On Error Resume Next
        For iIndex = 0 To RS.Fields.Count - 1
            sFieldName = RS.Fields(iIndex).Name
            sSearchKey = col(sFieldName)
            If Err.Number = 0 Then
                If sSearchKey = col(iColumnIndex) Then
                    Get_Field_Index = iIndex
                    Exit Function
                End If
            Else
                Err.Clear()
            End If
        Next iIndex
        Err.Clear()
    End Function

    ''' <summary>
    ''' Fills the Relations field of every row in RS with the keys of related items. Those keys are
    ''' joined by " ; ", limited by the direction and item types set in the filter's "Related Items"
    ''' group, and pruned by version. RS is left at its first record for the caller.
    ''' </summary>
    Private Sub Get_Related_Item(ByRef RS As Recordset, ByVal sFilterXML As String, ByVal sVersions As String)
        Const sTempKeyFiled As String = "Obj_key"
        Const sTempKeyFiled2 As String = "Defect_key"

        '============================================================================
        ' Purpose: Loop for build string of ID with "','" and add string ID list by "," 
        ' Then ,call function Get_OBJECT_RELATIONS_By_Multi_Keys(... to get the relations
        ' Set collect of relation to each item , and store in related items field on RS
        '=============================================================================

        Dim sSourceKeys() As String
        Dim bSourceRelations As Boolean
        Dim bTargetRelations As Boolean
        Dim lPosition As Long
        Dim INode As MSXML2.IXMLDOMNode
        Dim sKeys As String
        Dim sDirection As String
        Dim sItemType As String
        Dim sObjTypes As String
        Dim sTempKey As String
        Dim sFilterDObjType As String
        Dim sDefKey As String
        Dim sRelatedObjType As String

        On Error GoTo ErrHandler

        Dim RelationRs As New Recordset
        Dim XDoc As New MSXML2.DOMDocument()
        Dim DataLayer As New cDataLayer
        Dim GC As New cGlobal()

        ' The key column is Obj_key, falling back to Defect_key. If RS has neither, the routine
        ' jumps straight to cleanup and leaves Relations untouched.
        sTempKey = sTempKeyFiled
        If RS.RecordCount > 0 Then
            RS.MoveFirst()
        End If

        While Not (RS.EOF)
            If sKeys = "" Then
                On Error Resume Next
                sKeys = RS.Fields(sTempKey).Value
                If Err.Number <> 0 Then
                    sTempKey = sTempKeyFiled2
                    On Error Resume Next
                    sKeys = RS.Fields(sTempKey).Value
                    If Err.Number <> 0 Then
                        On Error GoTo ErrHandler
                        GoTo end_procedure
                    End If
                End If
                On Error GoTo ErrHandler
            Else
                ' Keys are joined with "','" so the list can be quoted later. Example: keys A and
                ' B give "A','B". The quoting below makes "'A','B'", and the split gives the array
                ' {"A","B"}.
                sKeys = sKeys & "','" & RS.Fields(sTempKey).Value
            End If
            RS.MoveNext()
        End While
        ' With no Direction criterion, relations in both directions are read.
        sFilterDObjType = "All"

        XDoc.loadXML(sFilterXML)
        lPosition = InStr(1, sFilterXML, "<Field Name=""Related Items""", vbBinaryCompare)
        If lPosition > 0 Then
            If XDoc.selectSingleNode("/Filter/Field[@Name='Related Items']").hasChildNodes Then
                ' Each Search node, by ID 1..n, is either a Direction, mapped through
                ' REF_LINK_DIRECTION, or an Item Type, mapped through REF_OBJ_TYPE and added to a
                ' comma list.
                For lPosition = 1 To XDoc.selectNodes("/Filter/Field[@Name='Related Items']/Group/Search").length
                    INode = XDoc.selectSingleNode("/Filter/Field[@Name='Related Items']/Group/Search[@ID='" & CStr(lPosition) & "']")
                    sDirection = INode.selectSingleNode("@FieldName").text
                    Select Case sDirection
                        Case "Direction"
                            sDirection = INode.selectSingleNode(".").text
                            sFilterDObjType = GC.GetRefCode(oErr, sDirection, "REF_LINK_DIRECTION")
                        Case "Item Type"
                            sItemType = INode.selectSingleNode(".").text
                            sItemType = GC.GetRefCode(oErr, sItemType, "REF_OBJ_TYPE")
                            If sItemType <> "" Then
                                If sObjTypes <> "" Then sObjTypes = sObjTypes & ","
                                sObjTypes = sObjTypes & sItemType
                            End If
                    End Select
                Next
            End If
        End If

        ' A direction code other than these three leaves both flags False.
        Select Case UCase(sFilterDObjType)
            Case "ALL"
                bTargetRelations = True
                bSourceRelations = True
            Case "ME_AS_SOURCE"
                bSourceRelations = True
            Case "ME_AS_TARGET"
                bTargetRelations = True
        End Select
        sSourceKeys = Split(sKeys, "','")
        sKeys = "'" & sKeys & "'"
        RelationRs = DataLayer.Get_OBJECT_RELATIONS_By_Multi_Keys(oErr, oConn, sKeys, bSourceRelations, bTargetRelations)
        If oErr.getNoOfErr > 0 Then
            GoTo ErrHandler
        End If

        ' Removes relations to item versions outside sVersions before any Relations text is built.
        Call Remove_Irelevant_Relations_From_RS(RelationRs, sSourceKeys, sVersions)
        If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        ' Wrapping commas let the InStr test match whole type names. Example: ",A,B," contains
        ' ",B," but not ",AB,".
        If sObjTypes <> "" Then
            sObjTypes = "," & sObjTypes & ","
        End If
        sItemType = ""
        If RS.RecordCount > 0 Then
            RS.MoveFirst()
        End If
        ' Second pass: for each row, the relations in which its key is the target and/or source
        ' are shown through an ADO filter. The key at the other end of each relation is collected
        ' when its type passes the type list.
        While Not (RS.EOF)
            sItemType = ""
            sDefKey = RS.Fields(sTempKey).Value
            If bTargetRelations Then
                RelationRs.Filter = "Obj_target='" & sDefKey & "'"
                If bSourceRelations Then
                    RelationRs.Filter = RelationRs.Filter & " Or Obj_source='" & sDefKey & "'"
                End If
            Else
                If bSourceRelations Then
                    RelationRs.Filter = "Obj_source='" & sDefKey & "'"
                End If
            End If
            While Not (RelationRs.EOF)

                ' When the row's key is the relation target, the related item is the source, and
                ' the other way round.
                If RelationRs.Fields("Obj_target").Value = sDefKey Then
                    sRelatedObjType = mGlobal.Get_Object_Type(oErr, RelationRs.Fields("Obj_source").Value)
                    If sObjTypes = "" Or ((InStr(1, sObjTypes, "," & sRelatedObjType & ",", vbTextCompare) > 0)) Then
                        If sItemType <> "" Then
                            sItemType = sItemType & " ; "
                        End If
                        sItemType = sItemType & RelationRs.Fields("Obj_source").Value
                    End If
                Else
                    sRelatedObjType = mGlobal.Get_Object_Type(oErr, RelationRs.Fields("Obj_target").Value)
                    If sObjTypes = "" Or ((InStr(1, sObjTypes, "," & sRelatedObjType & ",", vbTextCompare) > 0)) Then
                        If sItemType <> "" Then
                            sItemType = sItemType & " ; "
                        End If
                        sItemType = sItemType & RelationRs.Fields("Obj_target").Value
                    End If
                End If
                RelationRs.MoveNext()
            End While

            ' Duplicate related keys are collapsed before the text is stored in the row's
            ' Relations field.
            sItemType = GC.Get_Distinct_Values(sItemType, " ; ", "")
            RS.Fields("Relations").Value = sItemType
            RS.MoveNext()
        End While

' Records errors with critical severity. It is also reached by falling through after success.
ErrHandler:
        If (oErr.getNoOfErr > 0) Or (Err.Number <> 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " + Err.GetException.StackTrace.ToString() + ". Fail in Command: " + Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Related_Item"
            oErr.UserDesc = "Failed to Get_Related_Item "
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
' Rewinding RS matters because GetHTMLFilter reads rsFilter from its current position right after
' this call.
end_procedure:
        XDoc = Nothing
        INode = Nothing
        GC = Nothing
        DataLayer = Nothing
        RelationRs = Nothing
        sSourceKeys = Nothing
        If RS.RecordCount > 0 Then
            RS.MoveFirst()
        End If
    End Sub

    ''' <summary>
    ''' For each source key, prunes relation rows in RS to items that belong to other versions. Rows
    ''' that relate the key to an Original_id other than the item key returned for sVersions are
    ''' deleted. So are relations to items that have no copy there (ItemCount=0). The filter and
    ''' sort on RS are reset at the end.
    ''' </summary>
    Private Sub Remove_Irelevant_Relations_From_RS(ByRef RS As ADODB.Recordset, ByRef arrSourceKey As String(), ByVal sVersions As String)
        Dim i As Integer
        Dim IDs As String
        Dim sDefIDs As String
        Dim sRelIDs As String
        Dim sDefRelIDs As String
        Dim LastType As String
        Dim LastID As Long
        Dim sNotDefItemKeys As String

        On Error GoTo ErrHandler
        Dim oData As New cDataLayer
        Dim rsOriginalID As New ADODB.Recordset
        ' The filter is cleared so RecordCount counts every relation row, not just a leftover
        ' filtered view.
        RS.Filter = FilterGroupEnum.adFilterNone
        If RS.RecordCount = 0 Then GoTo end_procedure
        ' Splitting an empty key list yields one empty element, which means there is nothing to
        ' prune.
        If UBound(arrSourceKey) = 0 And arrSourceKey(0) = "" Then GoTo end_procedure
        For i = LBound(arrSourceKey) To UBound(arrSourceKey)
            Dim CurKey As String = arrSourceKey(i)
            sNotDefItemKeys = ""
            sDefIDs = ""
            sDefRelIDs = ""
            sRelIDs = ""
            IDs = ""
            LastType = ""
            LastID = 0
            ' Sorting by ObjType and Original_id makes repeats adjacent. The first row of each
            ' pair goes to sDefRelIDs or sRelIDs, and repeats go to sDefIDs or sNotDefItemKeys.
            ' Example: rows (DEFECT,4), (DEFECT,4), (X,9) give sDefRelIDs "4", sDefIDs "4" and
            ' sRelIDs "9".
            RS.Filter = "Obj_source='" & CurKey & "'"
            RS.Sort = "ObjType,Original_id"
            While Not (RS.EOF)
                IDs = IIf(IDs = "", "'" & RS.Fields("ItemKey").Value & "'", IDs & ",'" & RS.Fields("ItemKey").Value & "'")
                If LastType = RS.Fields("ObjType").Value And LastID = RS.Fields("Original_id").Value Then
                    If LastType = "DEFECT" Then
                        sDefIDs = IIf(sDefIDs = "", CStr(LastID), sDefIDs & "," & LastID)
                    Else
                        sNotDefItemKeys = IIf(sNotDefItemKeys = "", CStr(LastID), sNotDefItemKeys & "," & LastID)
                    End If

                Else
                    LastType = RS.Fields("ObjType").Value
                    LastID = RS.Fields("Original_id").Value
                    If LastType = "DEFECT" Then
                        sDefRelIDs = IIf(sDefRelIDs = "", CStr(LastID), sDefRelIDs & "," & LastID)
                    Else
                        sRelIDs = IIf(sRelIDs = "", CStr(LastID), sRelIDs & "," & LastID)
                    End If
                End If
                RS.MoveNext()
            End While

            ' Only the pairing state is reset for the target pass. IDs and the ID lists keep
            ' accumulating across both passes.
            LastType = ""
            LastID = 0
            RS.Filter = "Obj_target='" & CurKey & "'"
            RS.Sort = "ObjType,Original_id"
            While Not (RS.EOF)
                IDs = IIf(IDs = "", "'" & RS.Fields("ItemKey").Value & "'", IDs & ",'" & RS.Fields("ItemKey").Value & "'")
                If LastType = RS.Fields("ObjType").Value And LastID = RS.Fields("Original_id").Value Then
                    If LastType = "DEFECT" Then
                        sDefIDs = IIf(sDefIDs = "", CStr(LastID), sDefIDs & "," & LastID)
                    Else
                        sNotDefItemKeys = IIf(sNotDefItemKeys = "", CStr(LastID), sNotDefItemKeys & "," & LastID)
                    End If

                Else
                    LastType = RS.Fields("ObjType").Value
                    LastID = RS.Fields("Original_id").Value
                    If LastType = "DEFECT" Then
                        sDefRelIDs = IIf(sDefRelIDs = "", CStr(LastID), sDefRelIDs & "," & LastID)
                    Else
                        sRelIDs = IIf(sRelIDs = "", CStr(LastID), sRelIDs & "," & LastID)
                    End If
                End If
                RS.MoveNext()
            End While
            If IDs <> "" Then
                ' Looks up which item keys of the collected items are visible in sVersions. Each
                ' result row supplies an Original_id and the ItemKey to keep.
                rsOriginalID = oData.Get_OBJECTS_VER_VIEW_ByOriginalID_For_Branch(oErr, oConn, sVersions, IDs)
                If oErr.getNoOfErr > 0 Then Exit For

                ' For each Original_id, relation rows linking CurKey to any other key of that
                ' original are deleted in both directions. Deleted rows then drop out of the later
                ' filters used in Get_Related_Item.
                While Not (rsOriginalID.EOF)
                    RS.Filter = "Obj_source='" & CurKey & "' And " & "Original_id=" & rsOriginalID.Fields("Original_id").Value & " And Obj_target<>" & "'" & rsOriginalID.Fields("ItemKey").Value & "'"
                    While Not (RS.EOF)
                        RS.Delete 'JIRA-97
                        RS.MoveNext()
                    End While
                    RS.Filter = "Obj_target='" & CurKey & "' And " & "Original_id=" & rsOriginalID.Fields("Original_id").Value & " And Obj_source<>" & "'" & rsOriginalID.Fields("ItemKey").Value & "'"
                    While Not (RS.EOF)
                        RS.Delete 'JIRA-97
                        RS.MoveNext()
                    End While
                    rsOriginalID.MoveNext()
                End While
            End If

            ' An empty ID list is replaced by "0", so both list arguments of the call are
            ' non-empty.
            If sDefRelIDs <> "" Or sRelIDs <> "" Then
                If sDefRelIDs = "" Then sDefRelIDs = "0"
                If sRelIDs = "" Then sRelIDs = "0"
                rsOriginalID = oData.Get_OBJECTS_VER_VIEW_ByOriginalID_In_Other_Versions(oErr, oConn, sVersions, sDefRelIDs, sRelIDs)
                If oErr.getNoOfErr > 0 Then Exit For
                ' Rows with ItemCount=0 name objects with no copy in the given versions, so every
                ' relation between CurKey and that Obj_key is deleted.
                rsOriginalID.Filter = "ItemCount=0"
                While Not (rsOriginalID.EOF)

                    RS.Filter = "Obj_source='" & CurKey & "' And " & "Obj_target='" & rsOriginalID.Fields("Obj_key").Value & "'"
                    While Not (RS.EOF)
                        RS.Delete 'JIRA-97
                        RS.MoveNext()
                    End While
                    RS.Filter = "Obj_target='" & CurKey & "' And " & "Obj_source='" & rsOriginalID.Fields("Obj_key").Value & "'"
                    While Not (RS.EOF)
                        RS.Delete 'JIRA-97
                        RS.MoveNext()
                    End While
                    rsOriginalID.MoveNext()
                End While
            End If
        Next i

' Records errors with critical severity, including failures in the data calls that ended the loop
' through Exit For.
ErrHandler:
        If (oErr.getNoOfErr > 0) Or (Err.Number <> 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Remove_Irelevant_Relations_From_RS"
            oErr.UserDesc = "Failed to remove irelevat relations from RS"
            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If

' Clears the filter and the sort, so Get_Related_Item sees all remaining relation rows when it
' sets its own filters.
end_procedure:
        RS.Filter = FilterGroupEnum.adFilterNone
        RS.Sort = ""
    End Sub

#End Region ' Filter Functions


End Class
