' Returns ADO recordsets of stored objects, opening a connection through cGlobal and running the
' queries through cDataLayer. Get_By_Filter loads a saved filter by id and, depending on its type,
' runs a defects search or a table-filter query. Get_Node_Data gathers the ids under a node up to
' a given depth, returns their rows and fills sItemIndex with their tree order. Both methods share
' the class-level oErr and oConn: each call checks oErr.getNoOfErr and jumps to a common handler
' that records the class, method and trace, then pushes and clears the error. Both close oConn at
' exit, while get_all_by_order uses a connection the caller supplies and leaves it open.
Imports ADODB
Imports InfraStructure

Public Class cMain

    ''' <summary>
    ''' Shared error collector; a count above zero after any call sends control to the error label.
    ''' </summary>
    Dim oErr As New cErr
    Dim oConn As New ADODB.Connection
    Private Const CLASS_NAME As String = "cMain"

    Dim oLogManager As New cLogManager

    ''' <summary>
    ''' The caller's connection must already be open; the returned recordset stays open for the
    ''' caller.
    ''' </summary>
    Function get_all_by_order(ByRef oConn As ADODB.Connection) As ADODB.Recordset
        Dim lCountRow As Integer = 0
        Dim RS As New ADODB.Recordset

        ' A client-side cursor gives a usable RecordCount, which the check below depends on.
        RS.CursorLocation = CursorLocationEnum.adUseClient

        Dim strQuery As String = "select * FROM OBJECTS ORDER BY Obj_type"

        RS.Open(strQuery, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        ' Skipped when the result is empty.
        If RS.RecordCount > 0 Then RS.MoveFirst()

        Return RS
    End Function

    Function Get_By_Filter(ByVal lUserID As Integer, ByVal lFilterID As Integer _
                           , ByVal lViewVersion As Integer, ByVal lProjectID As Integer, ByVal strEntity As String _
                           , Optional ByRef lSolutionID As Integer = 0) As ADODB.Recordset
        On Error GoTo l2
        Dim RS As New ADODB.Recordset
        Dim oGlobal As New cGlobal
        Dim oDl As New cDataLayer

        ' Preset so that every exit before the final assignment returns Nothing.
        Get_By_Filter = Nothing

        oGlobal.Open_connection(oErr, oConn)
        If oErr.getNoOfErr > 0 Then GoTo l2

        'get filter XML string
        RS = oDl.Get_FILTERS(oErr, oConn, lFilterID)
        If oErr.getNoOfErr > 0 Then GoTo l2

        gUserID = lUserID

        ' Jumping to l3 bypasses the error handler, so a missing filter is not logged and the
        ' result is Nothing.
        If RS.RecordCount = 0 Then
            'there is no filter with this id
            GoTo l3
        End If

        Dim strXml As String = RS.Fields("Filter_xml").Value
        Dim lType As Object = RS.Fields("Filter_type").Value

        ' lProjectID is passed in two argument positions, and lSolutionID is handed on by
        ' reference.
        If lType = gOrcaFilterTypes.Filter_Defects Or lType = gOrcaFilterTypes.Filter_Defects_Body Then
            RS = oDl.Get_Search_Defects_Filter(oErr, oConn, lProjectID, strXml, _
                                                lProjectID, lViewVersion, strEntity, True, lSolutionID)

        Else

            ' For this type no query runs, so RS still holds the filter row itself, and that row
            ' is what gets returned.
            If lType = gOrcaFilterTypes.Filter_ExecHistory Then

            Else
                RS = oDl.FilterGetFromTable(oErr, "", oConn)
            End If

        End If

        If oErr.getNoOfErr > 0 Then GoTo l2

        Get_By_Filter = RS

l2:
        ' Reached both by jumps and by falling through after success; it acts only when an error
        ' is present.
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1 marks a message set by the application rather than a runtime
            ' exception; number 0 means the error is held only in oErr.
            If Err.Number <> 1 And Err.Number <> 0 Then
                ' GetException exposes the underlying .NET exception for its stack trace and
                ' failing method.
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"

            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_By_Filter"
            oErr.UserDesc = Trace & ", " & "note:" & _
                            "Failed to get search filter"
            oErr.Time = Now
            oErr.Push()
            ' Clearing after Push resets the count so the next call on this instance starts clean.
            oErr.Clear()
        End If

' Every path ends here, and the connection is closed only if its State is 1 (open).
l3:
        If oConn.State = 1 Then oConn.Close()

        ' The function result already holds its own reference, so releasing RS does not empty what
        ' is returned.
        RS = Nothing

        oGlobal = Nothing

        oDl = Nothing

    End Function


    ''' <summary>
    ''' Sets a global path for the application and always returns True.
    ''' </summary>
    Function SetAppLocation(ByVal _Path As String) As Boolean
        App_Directory_Parent = _Path
        Return True
    End Function
    ''' <summary>
    ''' The lUserID default of 0 skips the user-definition lookup, and sItemIndex is an output set
    ''' only on success.
    ''' </summary>
    Function Get_Node_Data(ByVal lVerView As Integer, ByVal lObjID As Integer, ByVal iLevelDepth As Int16, ByVal iEntity As Long, ByRef sItemIndex As String, Optional ByVal lUserID As Long = 0) As ADODB.Recordset
        On Error GoTo l1
        Dim oDl As New cDataLayer
        Dim rs As New ADODB.Recordset, RSSearchData As New ADODB.Recordset
        Dim strStrElementIDs As String = ""
        Dim oGlobal As New cGlobal
        Dim strActivityStatus As String = "Custom"


        Get_Node_Data = Nothing

        oGlobal.Open_connection(oErr, oConn)
        If oErr.getNoOfErr > 0 Then GoTo l1

        Dim strEntity As String = oDl.GetEntity(oErr, oConn, iEntity)
        If oErr.getNoOfErr > 0 Then GoTo l1


        ' For example, depth 0 uses only lObjID, while depth 2 collects ids down to two levels
        ' below it.
        If iLevelDepth > 0 Then

            ' get all the objects id that under the parent
            strStrElementIDs = oGlobal.Get_All_Children(oErr, oConn, lObjID, lVerView, strEntity, iLevelDepth, False, False, Nothing, True)
            If oErr.getNoOfErr > 0 Then GoTo l1

            'remove duplicates
            strStrElementIDs = oGlobal.Get_Distinct_Values(strStrElementIDs, ",", "")
            ' If no descendants are found, the node's own id is used instead.
            If strStrElementIDs = "" Then strStrElementIDs = lObjID
        Else
            strStrElementIDs = lObjID
        End If

        ' First the HEAD_VER rows are tried, and if none come back the tail version is queried.
        If iLevelDepth > 0 Then
            ' Get node children data
            rs = oDl.Get_Objects_By_ObjStr(oErr, oConn, strStrElementIDs, lVerView, True, "HEAD_VER", "", True, False)
            If oErr.getNoOfErr > 0 Then GoTo l1
            If rs.RecordCount = 0 Then
                'try tail version
                rs = oDl.Get_Objects_By_ObjStr(oErr, oConn, strStrElementIDs, lVerView, True, "", "", False, True)
            End If
        Else
            rs = oDl.Get_Objects_By_ObjStr(oErr, oConn, strStrElementIDs, lVerView, True, "", "", False, True)
        End If

        If oErr.getNoOfErr > 0 Then GoTo l1

        ' With no rows, the method goes straight to cleanup without logging and returns Nothing.
        If rs.RecordCount = 0 Then GoTo l2

        ' The user's definition with Code_ID 12 replaces the default status, and an empty value
        ' keeps "Custom".
        If lUserID > 0 Then
            RSSearchData = oDl.Get_SYS_DEFINITIONS(oErr, oConn, lUserID, lVerView)
            If oErr.getNoOfErr > 0 Then GoTo l1
            ' Setting Filter narrows RecordCount and Fields to the matching rows only.
            RSSearchData.Filter = "Code_ID=12"
            If RSSearchData.RecordCount > 0 Then
                strActivityStatus = HandleNullVar(oErr, RSSearchData.Fields("Value").Value)
                If strActivityStatus = "" Then strActivityStatus = "Custom"
            End If
        End If

        sItemIndex = oGlobal.Get_Children_By_TV_Order(oErr, oConn, lVerView, lObjID, strStrElementIDs, rs, strEntity, strActivityStatus)
        If oErr.getNoOfErr > 0 Then GoTo l1

        Get_Node_Data = rs

l1:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then

            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"

            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Node_Data"
            oErr.UserDesc = Trace & ", " & "note:" & _
                "Failed to get node children"
            oErr.Time = Now
            oErr.Push()
            oErr.Clear()
        End If

' Cleanup shared by the success, empty and error paths.
l2:
        If oConn.State = 1 Then oConn.Close()

        oDl = Nothing
        rs = Nothing
        RSSearchData = Nothing
        oGlobal = Nothing

    End Function

End Class
