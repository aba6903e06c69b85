Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Friend Class cMainOperations

    ''' <summary>
    ''' Class name written into every error record pushed from the handlers below, so log entries
    ''' can be traced to this class.
    ''' </summary>
    Private Const CLASS_NAME As String = "cMainOperations"
    ''' <summary>
    ''' Shared helper instance. Every database method here calls its Open_connection on the global
    ''' oParams before querying, and the XML methods use it to fill value objects and format result
    ''' strings.
    ''' </summary>
    Public oFuncs As New cGlobal

    ''' <summary>
    ''' Returns one column, chosen by name, of the objects row whose ID matches objID. On any
    ''' failure the result is left as Nothing and the details go to oErr.
    ''' </summary>
    Public Function getField_ByObj(ByVal objID As String, ByVal FieldName As String) As String
        On Error GoTo PROC_ERR

        Dim rs As New ADODB.Recordset
        Dim sSQL As String
        ' Val reads leading digits and stops at the first other character, so "42abc" queries ID
        ' 42 and a non-numeric objID queries ID 0.
        sSQL = "select * from objects where ID=" & CLng(Val(objID))
        oFuncs.Open_connection(oParams)

        ' The test also counts errors already queued in oErr, so a pending error from an earlier
        ' call makes this method stop here without querying.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        rs.Open(sSQL, oParams.oConn)
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        Else
            If rs.RecordCount = 0 Then
                ' Setting Err by hand lets the shared handler below log a missing row the same way
                ' as a runtime error. Control reaches the handler by falling through to the label.
                Err.Number = 1
                Err.Description = "Fail becuase " & objID & " object not found"
            Else
                getField_ByObj = rs.Fields(FieldName).Value
            End If

        End If

' The label is reached on success as well as on error, so the logging block is guarded by the same
' error test.
PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "getField_ByObj"
            oErr.UserDesc = "Failed to get obj Field. qry is: " & sSQL
            oErr.Time = VB.DateAndTime.Now

            oErr.Push()
        End If

        ' The connection is closed on every path, so each call opens and releases its own
        ' connection through oParams.
        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()
    End Function

    ''' <summary>
    ''' Builds the parameter string for one object. Entries are separated by "|-+SP|" and each name
    ''' is separated from its value by "|+SP|", which is the format fillXMLFrom splits apart.
    ''' </summary>
    Public Function getObjParamFrmDB(ByVal objID As Integer, ByVal UserID As Integer) As String

        On Error GoTo PROC_ERR
        Dim rs As New ADODB.Recordset
        Dim sSQL As String
        Dim sRes As String

        sSQL = "select * from objects where ID=" & objID

        oFuncs.Open_connection(oParams)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        rs.Open(sSQL, oParams.oConn)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        ' With no matching row, control jumps to the handler with no error set, so nothing is
        ' logged and the function returns an empty value.
        If rs.RecordCount = 0 Then
            GoTo PROC_ERR
        End If

        ' Only project id, view version and application type come from the row, the user id comes
        ' from the argument, and the rest are fixed literals. Application type is the MRD constant
        ' when Obj_key starts with "MR" and the APP constant otherwise. For project_id 3,
        ' obj_version 7 and user 9, the string begins
        ' "|-+SP|gProjectID|+SP|3|-+SP|gViewVersion|+SP|7".
        sRes = "|-+SP|gProjectID|+SP|" & rs.Fields("project_id").Value & _
                "|-+SP|gViewVersion|+SP|" & rs.Fields("obj_version").Value & _
                "|-+SP|gApplicationType|+SP|" & IIf(Mid(rs.Fields("Obj_key").Value, 1, 2) = "MR", APPLICATIONTYPE_MRD, APPLICATIONTYPE_APP) & _
                "|-+SP|gUserLoggedInID|+SP|" & UserID & _
                "|-+SP|sArrSolutionVersions|+SP|24-6,188-11" & _
                "|-+SP|gSolutionID|+SP|0" & _
                "|-+SP|gLockedVersionInd|+SP|0" & _
                "|-+SP|gNotAssignedUserID|+SP|4" & _
                "|-+SP|gNotLockedUserID|+SP|0" & _
                "|-+SP|gProjectManagerID|+SP|11" & _
                "|-+SP|gSendEmailInd|+SP|Y" & _
                "|-+SP|sCurrentProjectVersionIDs|+SP|5,6" & _
                "|-+SP|gMainMode|+SP|PROJECT" & _
                "|-+SP|gMRDManagerID|+SP|24" & _
                "|-+SP|gCreatorUserID|+SP|5"

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        getObjParamFrmDB = sRes

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "getObjParamFrmDB"
            oErr.UserDesc = "Failed to obj param from DB"
            oErr.Time = VB.DateAndTime.Now

            oErr.Push()
        End If

        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()

    End Function

    ''' <summary>
    ''' Appends a sArrVersionDetails entry to objData in the same separator format, listing every
    ''' project_version row as "major.minor-version_id". The result comes back through the ByRef
    ''' argument, which stays untouched if any step before the append fails.
    ''' </summary>
    Public Sub fillVersionArray(ByRef objData As String)
        On Error GoTo PROC_ERR

        Dim rs As New ADODB.Recordset

        Dim i As Integer, ver As String, verData As String
        Dim xmlData As String, sPath As String
        Dim sSQL As String, sVerArray As String, sCurrentId As String

        i = 0
        ver = ""
        xmlData = ""
        sPath = ""
        sSQL = "select * from project_version"
        sVerArray = ""
        sCurrentId = ""

        oFuncs.Open_connection(oParams)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        rs.Open(sSQL, oParams.oConn)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        ' Rows are taken in the order the database returns them, with no filter or sort. Rows
        ' (1,2,10) and (1,3,11) build "1.2-10,1.3-11," before the trim below.
        While Not rs.EOF

            sVerArray = sVerArray & _
                        rs.Fields("Ver_major").Value & _
                        "." & rs.Fields("Ver_minor").Value & _
                        "-" & rs.Fields("version_id").Value & _
                        ","

            rs.MoveNext()

        End While

        ' Drops the trailing comma left by the loop. With no rows the string stays empty and the
        ' entry is appended with an empty value.
        If Right(sVerArray, 1) = "," Then
            sVerArray = Mid(sVerArray, 1, sVerArray.Length - 1)
        End If
        objData = objData & _
                    "|-+SP|sArrVersionDetails|+SP|" & sVerArray

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "fillVersionArray"
            oErr.UserDesc = "Failed to fill version to array string"
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If

        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()

    End Sub

    ''' <summary>
    ''' Turns a separator-delimited string into XML elements named by tag and puts them inside the
    ''' matching empty parent element of gXML. "Field" in any case fills Object_Params and "Param"
    ''' fills Global_Params; with any other tag parentNode stays empty and gXML comes back unchanged
    ''' unless it literally contains "&lt;&gt;&lt;/&gt;".
    ''' </summary>
    Public Function fillXMLFrom(ByVal tag As String, ByVal objData As String, ByVal gXML As String) As String

        On Error GoTo L0
        Dim fillXML As String, newData As String, parentNode As String = "", sPath As String, objType As String
        Dim i As Integer, arrObjData() As String, arrDetailsData() As String
        fillXML = ""

        Select Case UCase(tag)
            Case "FIELD"
                parentNode = "Object_Params"
            Case "PARAM"
                parentNode = "Global_Params"
        End Select

        ' A string that starts with the separator, as getObjParamFrmDB produces, yields an empty
        ' first element, which the test below skips.
        arrObjData = Split(objData, "|-+SP|") 'parentNode + field or param
        For i = 0 To UBound(arrObjData)
            If arrObjData(i) <> "" Then
                arrDetailsData = Split(arrObjData(i), "|+SP|") 'fieldname + fieldvalue
                ' Three parts put the third into CDATA content, while two parts give a
                ' self-closing element. A part with no "|+SP|" has no index 1, which raises a
                ' runtime error handled at L0 and leaves the result Nothing. Only Value is
                ' escaped, so names must already be valid attribute text. For example,
                ' "gMainMode|+SP|PROJECT" with tag "Param" gives <Param Name="gMainMode"
                ' Value="PROJECT" />.
                If UBound(arrDetailsData) > 1 Then
                    fillXML = fillXML & "<" & tag & " Name=""" & arrDetailsData(0) & """ Value=""" & System.Security.SecurityElement.Escape(arrDetailsData(1)) & """><![CDATA[" & arrDetailsData(2) & "]]> </" & tag & ">"
                Else
                    fillXML = fillXML & "<" & tag & " Name=""" & arrDetailsData(0) & """ Value=""" & System.Security.SecurityElement.Escape(arrDetailsData(1)) & """ />"
                End If
            End If
        Next i

        ' For fields, a placeholder element named "This" is appended. uptFrmDB2XML later replaces
        ' it with the database columns, so this method must run with tag "Field" before that one.
        fillXML = "<" & parentNode & ">" & fillXML & IIf(UCase(tag) = "FIELD", "<Field Name=""This"" Value=""This"" />", "") & "</" & parentNode & ">"
        ' gXML must hold the parent as an empty pair written exactly like
        ' "<Object_Params></Object_Params>"; a self-closing form or one with inner whitespace does
        ' not match, and gXML comes back unchanged. Every matching pair is replaced.
        fillXMLFrom = Replace(gXML, "<" & parentNode & "></" & parentNode & ">", fillXML)

L0:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "fillXMLFrom"
            oErr.UserDesc = "Failed to fill the xml with " & tag
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If
    End Function

    ''' <summary>
    ''' Returns the lock_user column of the object row. A missing row sets Err.Number to -1, which
    ''' is logged, and the function returns 0.
    ''' </summary>
    Public Function getLockID(ByVal idObj As Integer) As Integer
        On Error GoTo PROC_ERR

        Dim rs As New ADODB.Recordset
        Dim sSQL As String

        sSQL = "select * from objects where ID=" & idObj

        oFuncs.Open_connection(oParams)

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        rs.Open(sSQL, oParams.oConn)

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        Else
            If rs.RecordCount = 0 Then
                Err.Description = "Object id:" & idObj & " not found"
                Err.Number = -1
            Else
                getLockID = rs.Fields("lock_user").Value
            End If

        End If

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetLockID"
            oErr.UserDesc = "Failed to get object status. qry is: " & sSQL
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If

        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()
    End Function

    ''' <summary>
    ''' Puts the object's database columns into sXml as Field elements in place of the "This"
    ''' placeholder left by fillXMLFrom, reading only the first row. Columns already present as a
    ''' Field in sXml are skipped, so values sent in the XML take precedence over stored ones.
    ''' </summary>
    Public Function uptFrmDB2XML(ByVal sXml As String, ByVal m_objID As Integer) As String

        On Error GoTo PROC_ERR
        Dim rs As New ADODB.Recordset
        Dim i As Integer, FieldData As String, sRes As String
        Dim sSQL As String, uptFml As String

        i = 0
        FieldData = ""
        sRes = ""
        uptFml = ""

        sSQL = "select * from objects where ID=" & m_objID

        oFuncs.Open_connection(oParams)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        rs.Open(sSQL, oParams.oConn)


        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        ' If no row matches, reading a field value at end of file raises an ADO error that lands
        ' in the handler.
        For i = 0 To rs.Fields.Count - 1
            ' Name and description go into CDATA content with an empty Value attribute.
            ' Save_Object reads the node text when Value is empty, so these two fields still reach
            ' the value object.
            If UCase(rs.Fields(i).Name.ToString) = UCase("Obj_name") Or _
                UCase(rs.Fields(i).Name.ToString) = UCase("obj_description") Then
                FieldData = "<Field Name=""" & rs.Fields(i).Name.ToString & """ Value=""""><![CDATA[" & rs.Fields(i).Value.ToString & "]]></Field>"
            Else
                FieldData = "<Field Name=""" & rs.Fields(i).Name.ToString & """ Value=""" & System.Security.SecurityElement.Escape(rs.Fields(i).Value.ToString) & """ />"
            End If
            ' The search text includes the closing quote, so an existing "obj" field does not hide
            ' "obj_name". CompareMethod.Text makes the name match case-insensitive.
            If InStr(sXml, "<Field Name=""" & rs.Fields(i).Name.ToString & """", CompareMethod.Text) = 0 Then
                sRes = sRes & FieldData
            End If
        Next

        ' If sXml has no placeholder, the collected fields are dropped and sXml is returned as
        ' given.
        uptFrmDB2XML = Replace(sXml, "<Field Name=""This"" Value=""This"" />", sRes)
PROC_ERR:

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "uptFrmDB2XML"
            oErr.UserDesc = "Failed to update xml"
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If

        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()

    End Function

    ''' <summary>
    ''' Runs one save, lock or unlock inside a single transaction on oParams.oConn and returns True
    ''' only after the commit. Any error or non-empty result from the step rolls back and leaves the
    ''' result False.
    ''' </summary>
    Public Function Main_Operation(ByVal sXML As String, ByVal eOperation_Type As mConst.Main_Operation_Type, _
                                   Optional ByVal ObjIDForFuncLock As Long = 0, Optional ByVal gUserID As Long = 0) As Boolean
        On Error GoTo PROC_ERR
        Dim bTran As Boolean
        Dim sErrDesc As String
        Dim sResult As String = ""

        sErrDesc = ""
        bTran = False

        oFuncs.Open_connection(oParams)

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        oParams.oConn.BeginTrans()

        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            GoTo PROC_ERR
        End If

        ' Set only after BeginTrans succeeded, so the handler rolls back only a transaction that
        ' was actually started. It is cleared after the commit so a successful run is not rolled
        ' back.
        bTran = True

        Select Case eOperation_Type

            Case Main_Operation_Type.Save

                sResult = Save_Object(sXML)

                If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
                    GoTo PROC_ERR
                End If

                ' Save_Object returns text for every outcome except a plain success, including the
                ' Value result for a non-zero save code. Any returned text is therefore treated as
                ' failure here and rolls back.
                If Not String.IsNullOrEmpty(sResult) Then
                    Err.Description = sResult
                    Err.Number = 1
                    GoTo PROC_ERR
                End If

            Case Main_Operation_Type.Lock

                ' The lock case calls cObjectManagement.Lock_Object directly with the passed
                ' object and user ids instead of parsing sXML.
                Dim ObjectManagement As New cObjectManagement

                ObjectManagement.Lock_Object(oParams, ObjIDForFuncLock, gUserID, False, True, "")

                If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
                    GoTo PROC_ERR
                End If

            Case Main_Operation_Type.UnLock

                ' Unlock_Object saves the object first, so the save and the unlock commit or roll
                ' back together.
                sResult = Unlock_Object(sXML)

                If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
                    GoTo PROC_ERR
                End If

                If Not String.IsNullOrEmpty(sResult) Then
                    Err.Description = sResult
                    Err.Number = 1
                    GoTo PROC_ERR
                End If

        End Select

        oParams.oConn.CommitTrans()
        bTran = False
        Main_Operation = True
PROC_ERR:

        ' The sResult test means message-only results are logged as well, with the message as
        ' UserDesc.
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Or Not String.IsNullOrEmpty(sResult) Then
            If bTran Then
                oParams.oConn.RollbackTrans()
            End If
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Main_Operation"
            oErr.UserDesc = sResult
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If

        If oParams.oConn.State = ObjectStateEnum.adStateOpen Then oParams.oConn.Close()

    End Function

    ''' <summary>
    ''' Reads object fields and global params from sXML, saves the object through Save_Object, then
    ''' sets its lock user to oParams.gNotLockedUserID. A save message is returned as a Message
    ''' result and skips the unlock, and errors return an Error result.
    ''' </summary>
    Private Function Unlock_Object(ByVal sXML As String) As String

        On Error GoTo PROC_ERR
        Dim objNodeList As MSXML2.IXMLDOMNode
        Dim oXMLDoc As MSXML2.DOMDocument
        Dim ObjectManagement As cObjectManagement
        Dim sName As String
        Dim sErrDesc As String = ""
        ObjectManagement = New cObjectManagement
        oXMLDoc = New MSXML2.DOMDocument
        Dim sValue As String
        Dim vo As New cObjectVO

        oXMLDoc.loadXML(sXML)

        ' A missing root/Object_Params or root/Global_Params node makes selectSingleNode return
        ' Nothing, so hasChildNodes raises an error handled at PROC_ERR.
        If oXMLDoc.selectSingleNode("root/Object_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Object_Params/Field")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                oFuncs.Fill_VO_By_XML_Field(vo, sName, sValue)
            Next
        End If
        If oXMLDoc.selectSingleNode("root/Global_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Global_Params/Param")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                oFuncs.Fill_Params_By_XML(oParams, sName, sValue)
            Next
        End If

        ' Save_Object parses sXML again for its own value object. The parse above is still needed
        ' for vo.ID and the oParams values used by the lock call below.
        sErrDesc = Save_Object(sXML)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
        If Not String.IsNullOrEmpty(sErrDesc) Then
            Unlock_Object = oFuncs.Set_XML_Result("Message", sErrDesc)
            ' Jumping to PROC_EXIT returns the message result without pushing anything to oErr.
            GoTo PROC_EXIT
        End If
        ObjectManagement.Lock_Object(oParams, vo.ID, oParams.gNotLockedUserID, False, True, "")
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            Unlock_Object = oFuncs.Set_XML_Result("Error", "Failed to unlock object")
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Unlock_Object"
            oErr.UserDesc = "Failed to unlock object. XML IS " & vbNewLine & sXML
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If
' Reached on every path, and releases the XML objects, the management object and the value object.
PROC_EXIT:
        ObjectManagement = Nothing
        oXMLDoc = Nothing
        objNodeList = Nothing
        vo = Nothing
    End Function
    ''' <summary>
    ''' Checks whether the current user may lock the object described in sXML and locks it when it
    ''' is free. Each refusal returns a Message result and stops, an error returns an Error result,
    ''' and both success and an existing lock by the same user return an empty value.
    ''' </summary>
    Private Function Lock_Object(ByVal sXML As String) As String
        On Error GoTo PROC_ERR
        Dim iLock As Integer
        Dim ObjectManagement As New cObjectManagement
        Dim oXMLDoc As MSXML2.DOMDocument
        Dim objNodeList As MSXML2.IXMLDOMNode
        Dim bRes As Boolean, sName As String, sValue As String, sResult As String
        Dim vo As New cObjectVO, sErrDesc As String, sPath As String, iPathCount As Integer
        Dim DataLayer As cDataLayer, iNotAssign As Integer, iUserGroup As Long, Perm As cPermission
        Dim permViewLock As Boolean, oRS As Recordset, sObjType As String

        oXMLDoc = New MSXML2.DOMDocument
        sErrDesc = ""
        oXMLDoc.loadXML(sXML)

        If oXMLDoc.selectSingleNode("root/Object_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Object_Params/Field")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                oFuncs.Fill_VO_By_XML_Field(vo, sName, sValue)
            Next
        End If

        If oXMLDoc.selectSingleNode("root/Global_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Global_Params/Param")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                oFuncs.Fill_Params_By_XML(oParams, sName, sValue)
            Next
        End If

        ' Special_Params supplies the path query and path count. CInt raises an error on a
        ' non-numeric Path_Count, which is handled at PROC_ERR.
        If oXMLDoc.selectSingleNode("root/Special_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Special_Params/Param")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                Select Case sName
                    Case "Path_Query"
                        sPath = sValue
                    Case "Path_Count"
                        iPathCount = CInt(sValue)
                End Select
            Next
        End If

        ' vo.obj_key must have been set from Object_Params, both for this check and for the type
        ' lookup below.
        sErrDesc = ObjectManagement.Check_Object_Delete(oParams, vo.obj_key, 0L)

        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
        If sErrDesc <> "" Then
            Lock_Object = oFuncs.Set_XML_Result("Message", sErrDesc)
            GoTo PROC_EXIT
        End If

        sErrDesc = ObjectManagement.Check_Target_Path(oParams, "", iPathCount)

        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        If sErrDesc <> "" Then
            Lock_Object = oFuncs.Set_XML_Result("Message", sErrDesc)
            GoTo PROC_EXIT
        End If
        Perm = New cPermission
        DataLayer = New cDataLayer

        ' MRD applications use oParams.gMRDGroupID. Other applications look the group up by
        ' project and logged-in user and also store it in oParams.gUserGroup.
        If oParams.gApplicationType = APPLICATIONTYPE_MRD Then
            iUserGroup = oParams.gMRDGroupID
        Else
            oParams.gUserGroup = DataLayer.Get_User_Group(oParams, vo.Project_id, oParams.gUserLoggedInID)
            iUserGroup = oParams.gUserGroup
        End If

        ' Permissions and object type data are stored on oParams because Get_Permission and
        ' Get_Default_Data_For_Obj_Type both receive oParams.
        oParams.gRsGroupPermissions = DataLayer.Get_Group_Permission_By_GroupID(oParams, iUserGroup)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        sObjType = oFuncs.Get_Object_Type(vo.obj_key)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        oParams.gRsObjTypeData = DataLayer.Get_Obj_Type_Data(oParams)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        oFuncs.Get_Default_Data_For_Obj_Type(oParams, sObjType, iNotAssign, "", "")
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        permViewLock = Perm.Get_Permission(oParams, "btnViewLock", "Main", "Main", _
                                           iNotAssign, sObjType)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        ' After the negation, locking continues only when Get_Permission returned False for
        ' btnViewLock.
        permViewLock = Not permViewLock
        If Not permViewLock Then
            Lock_Object = oFuncs.Set_XML_Result("Message", "Object can't be locked")
            GoTo PROC_EXIT
        End If


        ' The type prefix and dash are removed from the key before the lock status is read. For
        ' example, key "T-15" with type "T" queries "15"; Replace removes every occurrence.
        iLock = DataLayer.Get_Lock_Status(oParams, Replace(vo.obj_key, sObjType & "-", ""))
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
        ' A status of -1 refuses the lock, and 0 means free, so the object is locked to the
        ' logged-in user with its description. Any other value is the lock owner's id, which is
        ' allowed only when it is the logged-in user, and then nothing is changed.
        Select Case iLock
            Case -1
                Lock_Object = oFuncs.Set_XML_Result("Message", "Object can't be locked")
                GoTo PROC_EXIT
            Case 0
                ObjectManagement.Lock_Object(oParams, vo.ID, oParams.gUserLoggedInID, False, True, vo.Obj_description)
                If oErr.getNoOfErr > 0 Then
                    GoTo PROC_ERR
                End If
            Case Else
                If iLock <> oParams.gUserLoggedInID Then
                    Lock_Object = oFuncs.Set_XML_Result("Message", "Lock: access denied")
                    GoTo PROC_EXIT
                End If
        End Select

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            Lock_Object = oFuncs.Set_XML_Result("Error", "Failed to lock object")
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Lock_Object"
            oErr.UserDesc = "Failed to lock object"
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If
PROC_EXIT:
        ObjectManagement = Nothing
        oXMLDoc = Nothing
        objNodeList = Nothing
        vo = Nothing
    End Function
    ''' <summary>
    ''' Saves the object described in sXML after checking that no sibling has the same name and that
    ''' the logged-in user holds its lock. Returns an empty string on success, a Message result for
    ''' a refused save, a Value result for a non-zero save code and an Error result on failure.
    ''' </summary>
    Private Function Save_Object(ByVal sXML As String) As String
        On Error GoTo PROC_ERR
        Dim DataLayer As New cDataLayer
        Dim Saveres As Integer
        Dim objNodeList As MSXML2.IXMLDOMNode
        Dim oXMLDoc As MSXML2.DOMDocument
        Dim ObjectManagement As cObjectManagement
        Dim objRSOldData As New Recordset
        Dim sVersions As String, sName As String, sErrDesc As String, sValue As String
        Dim vo As New cObjectVO

        oXMLDoc = New MSXML2.DOMDocument
        ObjectManagement = New cObjectManagement
        sErrDesc = ""
        oXMLDoc.loadXML(sXML)

        If oXMLDoc.selectSingleNode("root/Object_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Object_Params/Field")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                ' Fields written with CDATA content and an empty Value, as uptFrmDB2XML does for
                ' name and description, take their value from the node text.
                If sValue = "" AndAlso objNodeList.text <> "" Then
                    sValue = objNodeList.text
                End If
                oFuncs.Fill_VO_By_XML_Field(vo, sName, sValue)
            Next
        End If
        If oXMLDoc.selectSingleNode("root/Global_Params").hasChildNodes() Then
            For Each objNodeList In oXMLDoc.selectNodes("root/Global_Params/Param")
                sName = objNodeList.selectSingleNode("@Name").text
                sValue = objNodeList.selectSingleNode("@Value").text
                oFuncs.Fill_Params_By_XML(oParams, sName, sValue)
            Next
        End If

        ' Loads combo reference values and object type data into oParams before the checks that
        ' read oParams.
        Fill_Global_Params(oParams, True, True)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        sVersions = oFuncs.Get_Dependant_Version_String(oParams, True, 0L)
        sErrDesc = ObjectManagement.Check_Node_Children_By_Type_N_Name(oParams, vo.Parent_ID, _
                                                             oParams.gViewVersion, vo.obj_type, sVersions, vo.obj_name, vo.ID, False)

        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If

        ' Any text from the sibling name check is returned as a Message and stops the save before
        ' the lock check.
        If sErrDesc <> "" Then
            Save_Object = oFuncs.Set_XML_Result("Message", sErrDesc)
            GoTo PROC_EXIT
        End If
        sErrDesc = ObjectManagement.Get_Lock_User(oParams, vo.ID, oParams.gViewVersion)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
        ' Get_Lock_User returns the owner id as text, and CInt raises an error if it is not
        ' numeric. With logged-in user 7, owner 7 goes on to the save, owner 12 yields "already
        ' locked by : " plus that user's name, and -999 reports the item as deleted.
        If CInt(sErrDesc) <> oParams.gUserLoggedInID Then
            If CInt(sErrDesc) = -999 Then
                sErrDesc = "This item is already deleted by another user."
            Else
                objRSOldData = DataLayer.Get_USERS_byPK(oParams, CInt(sErrDesc))
                If oErr.getNoOfErr > 0 Then
                    GoTo PROC_ERR
                End If

                sErrDesc = "This item is already locked by : "
                ' If no user row is found, the message ends after the colon.
                If objRSOldData.RecordCount > 0 Then
                    sErrDesc = sErrDesc & objRSOldData.Fields("User_Name").Value
                End If
            End If
            Save_Object = oFuncs.Set_XML_Result("Message", sErrDesc)
            GoTo PROC_EXIT
        End If

        Saveres = ObjectManagement.Save_Node_Data(oParams, vo, vo.Parent_ID, oParams.gViewVersion, False, 0, False, True)
        If oErr.getNoOfErr > 0 Then
            GoTo PROC_ERR
        End If
        ' A save code of 0 leaves the result empty, which Main_Operation treats as success.
        If Saveres <> 0 Then
            Save_Object = oFuncs.Set_XML_Result("Value", CStr(Saveres))
        End If

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            Save_Object = oFuncs.Set_XML_Result("Error", "Failed to save object")
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Save_Object"
            oErr.UserDesc = "Failed to save object"
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If
PROC_EXIT:
        objRSOldData = Nothing
        DataLayer = Nothing
        vo = Nothing
        oXMLDoc = Nothing
        objNodeList = Nothing
        ObjectManagement = Nothing

    End Function
    ''' <summary>
    ''' Loads reference recordsets into the passed oParams on request: combo values when
    ''' bRSFillCombo is set and object type data when bRSObjType is set. With both flags False it
    ''' does nothing.
    ''' </summary>
    Private Sub Fill_Global_Params(ByRef oParams As cParams, Optional ByVal bRSFillCombo As Boolean = False, Optional ByVal bRSObjType As Boolean = False)
        On Error GoTo PROC_ERR
        Dim DataLayer As New cDataLayer

        If bRSFillCombo Then
            oParams.gRsFillCombo = DataLayer.GetAll_Sys_Ref_Values(oParams, False)
            If oErr.getNoOfErr > 0 Then
                GoTo PROC_ERR
            End If
        End If

        If bRSObjType Then
            oParams.gRsObjTypeData = DataLayer.Get_Obj_Type_Data(oParams)
            If oErr.getNoOfErr > 0 Then
                GoTo PROC_ERR
            End If
        End If

PROC_ERR:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Fill_Global_Params"
            oErr.UserDesc = "Failed to fill RS"
            oErr.Time = VB.DateAndTime.Now
            oErr.Push()
        End If

        DataLayer = Nothing

    End Sub
End Class
