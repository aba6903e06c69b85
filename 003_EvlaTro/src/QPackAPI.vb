' Exposes lock, save, unlock and field-read operations on stored objects, handing all database and
' XML work to one private cMainOperations instance. LockObject, SaveObject and Unlock follow the
' same sequence. Each fetches the object's parameters, fills a fixed XML template with Field and
' Param entries, refreshes it from the database with uptFrmDB2XML, and passes it to Main_Operation
' with the requested operation type. Every method combines On Error GoTo with explicit checks of
' the shared oErr counter and Err.Number after each call, so any failure lands in one Catch_Err
' block that logs it and clears oErr. Every method except isObjectLock then closes the shared
' oParams connection if it is open.
Imports System.IO
Imports Microsoft.VisualBasic.CompareMethod

Public Class QPackAPI

#Region "Private"

    ''' <summary>
    ''' One manager serves all methods of a QPackAPI instance, so calls on the same instance go
    ''' through the same manager state.
    ''' </summary>
    Private _oManager As New cMainOperations()

#End Region

#Region "Public functions and subs"


    Sub New()
        ' The log path is set on the shared oErr object, so it applies to every method below that
        ' pushes and logs an error.
        oErr.LogFilePath = Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "\" & "QPackEdit.log"

    End Sub

    ''' <summary>
    ''' Returns True only when the stored lock id equals idUser. For example, lock id 7 with idUser
    ''' 7 gives True, and lock id 3 gives False. On error the function logs and returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Function isObjectLock(ByVal idUser As Integer, ByVal idObj As Integer) As Boolean
        On Error GoTo Catch_Err

        Dim lockID As Integer = _oManager.getLockID(idObj)
        ' Both the shared error counter and the VB Err object are checked, because a failure may
        ' be recorded in either.
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If

        isObjectLock = (lockID = idUser)

' Success also falls through into this label, so the If guard is what keeps a clean run from being
' logged.
Catch_Err:
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = "Functions"
            oErr.MethodName = "IsObjectLock"
            oErr.UserDesc = "Failed on getting object lock status"
            oErr.Time = Now
            oErr.Push()
            oLogManager.PopLogFile(oErr)
            oErr.Clear()

        End If
    End Function

    ''' <summary>
    ''' Takes the lock for idUser, or returns True at once if idUser already holds it. On failure,
    ''' Trace receives the description of the first queued error so the caller can show why.
    ''' </summary>
    Public Function LockObject(ByVal idObj As Integer, ByVal idUser As Integer, ByRef Trace As String) As Boolean

        On Error GoTo Catch_Err
        ' Only the bare delimiter is passed as the field list below, so locking supplies no field
        ' values, unlike SaveObject and Unlock.
        Const C_DELIMITER As String = "|-+SP|"
        Dim lockID As Integer

        Dim bIsObjLocked As Boolean
        Dim objParams As String
        ' This is the same starting template used in SaveObject and Unlock. The fillXMLFrom and
        ' uptFrmDB2XML calls return a new string each time, and that string replaces sHead.
        Dim sHead As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><root><Object_Params></Object_Params><Global_Params></Global_Params><Special_Params><Param Name=""Path_Query"" Value=""""/></Special_Params><Special_Params><Param Name=""Path_Count"" Value=""2""/></Special_Params></root>"


        lockID = _oManager.getLockID(idObj)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If lockID = idUser Then
            LockObject = True
            ' Jumping to Close_Conn skips Catch_Err, so an existing lock held by the same user
            ' costs no further database work.
            GoTo Close_Conn
        End If
        ' Passing 0 as the user tests whether the lock id is 0. Lock id 0 gives True and the lock
        ' proceeds. Any other id reaching here belongs to someone else, so the result is False and
        ' locking is refused.
        bIsObjLocked = isObjectLock(0, idObj)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If bIsObjLocked = False Then
            Err.Description = "Object is locked by another user"
            ' Setting Err.Number to a non-zero value is what makes the guard in Catch_Err treat
            ' this as a failure and log the description.
            Err.Number = 1
            GoTo Catch_Err
        End If

        objParams = _oManager.getObjParamFrmDB(idObj, idUser)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(objParams) Then
            Err.Description = "Fail to get object details"
            Err.Number = 1
            GoTo Catch_Err
        End If
        Call _oManager.fillVersionArray(objParams)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        sHead = _oManager.fillXMLFrom("Field", C_DELIMITER, sHead)

        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Description = "Fail to build field XML"
            Err.Number = 1
            GoTo Catch_Err
        End If
        sHead = _oManager.fillXMLFrom("Param", objParams, sHead)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Description = "Fail to build param XML"
            Err.Number = 1
            GoTo Catch_Err
        End If
        sHead = _oManager.uptFrmDB2XML(sHead, idObj)

        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Description = "Fail to update xml from DB"
            Err.Number = 1
            GoTo Catch_Err
        End If
        ' The result of Main_Operation becomes the return value; it is overwritten with False only
        ' if an error is recorded afterwards.
        LockObject = _oManager.Main_Operation(sHead, Main_Operation_Type.Lock, idObj, idUser)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If



Catch_Err:
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            LockObject = False
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = "Functions"
            oErr.MethodName = "LockObject"
            oErr.UserDesc = "Fail on lock object " & idObj
            oErr.Time = Now
            oErr.Push()
            ' ReadNextErr(1) is read after Push and before Clear, while the entry pushed above is
            ' still queued.
            Trace = oErr.ReadNextErr(1).mDescription
            oLogManager.PopLogFile(oErr)
            oErr.Clear()
        End If

' Both the early return for an existing lock and the normal fall-through reach here, so the
' connection is closed on every exit path.
Close_Conn:
        ' Closing is skipped for a connection that is already closed.
        If oParams.oConn.State = ADODB.ObjectStateEnum.adStateOpen Then
            oParams.oConn.Close()
        End If
    End Function

    ''' <summary>
    ''' Saves the field values in vField against the object. The user id is used only to fetch
    ''' parameters; Main_Operation receives 0.
    ''' </summary>
    Public Function SaveObject(ByVal objID As String, ByVal UserID As Integer, ByVal vField As String) As Boolean
        On Error GoTo Catch_Err
        Const C_DELIMITER As String = "|-+SP|"
        ' The list starts with the delimiter, and each entry below adds another in front of
        ' itself. Nothing in vField still yields a list holding the bare delimiter, as in
        ' LockObject.
        Dim sFields As String = C_DELIMITER
        Dim objParams As String
        Dim i As Integer
        Dim sHead As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><root><Object_Params></Object_Params><Global_Params></Global_Params><Special_Params><Param Name=""Path_Query"" Value=""""/></Special_Params><Special_Params><Param Name=""Path_Count"" Value=""2""/></Special_Params></root>"

        objParams = _oManager.getObjParamFrmDB(objID, UserID)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(objParams) Then
            Err.Number = 1
            Err.Description = "Fail to get object details"
            GoTo Catch_Err
        End If

        If Not (String.IsNullOrEmpty(vField)) Then

            Dim v As String()
            Dim s As String()
            Dim str As String
            ' vField holds entries separated by "!!N$ew_Sp$lit!!", each entry being name, "-+-+-",
            ' value.
            s = Split(vField, "!!N$ew_Sp$lit!!")
            str = ""


            With s
                For i = 0 To UBound(s)

                    ' Empty pieces, such as the one produced by a trailing separator, are skipped.
                    If s(i) <> "" Then
                        ' An entry without "-+-+-" splits into one element, so reading v(1) raises
                        ' an error that On Error sends to Catch_Err.
                        v = Split(s(i), "-+-+-")

                        ' Values containing <, > or a double quote get the doubled "|+SP||+SP|"
                        ' separator. For example, "Obj_name-+-+-A<B" adds delimiter,
                        ' "Obj_name|+SP||+SP|A<B", while "Size-+-+-5" adds delimiter,
                        ' "Size|+SP|5". InStr returns a position, and any non-zero position counts
                        ' as True.
                        If InStr(v(1), "<", CompareMethod.Text) Then
                            sFields &= C_DELIMITER & v(0) & "|+SP||+SP|" & v(1)
                        ElseIf InStr(v(1), ">", CompareMethod.Text) Then
                            sFields &= C_DELIMITER & v(0) & "|+SP||+SP|" & v(1)
                        ElseIf InStr(v(1), """", CompareMethod.Text) Then
                            sFields &= C_DELIMITER & v(0) & "|+SP||+SP|" & v(1)
                        Else
                            sFields &= C_DELIMITER & v(0) & "|+SP|" & v(1)
                        End If

                    End If
                Next
            End With

        End If

        sHead = _oManager.fillXMLFrom("Field", sFields, sHead)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Number = 1
            Err.Description = "Fail to build field XML"
            GoTo Catch_Err
        End If
        Call _oManager.fillVersionArray(objParams)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        sHead = _oManager.fillXMLFrom("Param", objParams, sHead)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Number = 1
            Err.Description = "Fail to build param XML"
            GoTo Catch_Err
        End If
        sHead = _oManager.uptFrmDB2XML(sHead, objID)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Number = 1
            Err.Description = "Fail to update xml from DB"
            GoTo Catch_Err
        End If

        SaveObject = _oManager.Main_Operation(sHead, Main_Operation_Type.Save, objID, 0)

        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If

Catch_Err:
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            SaveObject = False
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = "Functions"
            oErr.MethodName = "SaveObject"
            oErr.UserDesc = "Fail to save object " & objID
            oErr.Time = Now
            oErr.Push()
            oLogManager.PopLogFile(oErr)
            oErr.Clear()
        End If
        If oParams.oConn.State = ADODB.ObjectStateEnum.adStateOpen Then
            oParams.oConn.Close()
        End If
    End Function

    ''' <summary>
    ''' Same sequence as SaveObject but with the UnLock operation. Trace is filled on failure as in
    ''' LockObject.
    ''' </summary>
    Public Function Unlock(ByVal objID As String, ByVal UserID As Integer, ByVal vField As String, ByRef Trace As String) As Boolean

        On Error GoTo Catch_Err
        Const C_DELIMITER As String = "|-+SP|"
        Dim sFields As String = C_DELIMITER
        Dim objParams As String
        Dim sHead As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?><root><Object_Params></Object_Params><Global_Params></Global_Params><Special_Params><Param Name=""Path_Query"" Value=""""/></Special_Params><Special_Params><Param Name=""Path_Count"" Value=""2""/></Special_Params></root>"

        objParams = _oManager.getObjParamFrmDB(objID, UserID)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(objParams) Then
            Err.Number = 1
            Err.Description = "Fail to get object details"
            GoTo Catch_Err
        End If

        If Not (String.IsNullOrEmpty(vField)) Then
            Dim v As String()
            Dim s As String()
            Dim i As Integer
            Dim str As String
            s = Split(vField, "!!N$ew_Sp$lit!!")
            str = ""
            i = 0

            With s
                For i = 0 To UBound(s)

                    If s(i) <> "" Then
                        v = Split(s(i), "-+-+-")

                        ' The comparison is case-insensitive, so "OBJ_NAME" also matches. These
                        ' two fields always get the doubled separator whatever their content.
                        If UCase(v(0)) = UCase("Obj_name") Or _
                           UCase(v(0)) = UCase("obj_description") Then
                            sFields &= C_DELIMITER & v(0) & "|+SP||+SP|" & v(1)
                        Else
                            sFields &= C_DELIMITER & v(0) & "|+SP|" & v(1)
                        End If
                    End If
                Next
            End With
        End If

        sHead = _oManager.fillXMLFrom("Field", sFields, sHead)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Number = 1
            Err.Description = "Fail to build field XML"
            GoTo Catch_Err
        End If
        Call _oManager.fillVersionArray(objParams)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        sHead = _oManager.fillXMLFrom("Param", objParams, sHead)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Description = "Fail to build param XML"
            Err.Number = 1
            GoTo Catch_Err
        End If
        sHead = _oManager.uptFrmDB2XML(sHead, objID)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If
        If String.IsNullOrEmpty(sHead) Then
            Err.Number = 1
            Err.Description = "Fail to update xml from DB"
            GoTo Catch_Err
        End If

        Unlock = _oManager.Main_Operation(sHead, Main_Operation_Type.UnLock, objID, 0)
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            GoTo Catch_Err
        End If


Catch_Err:
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            Unlock = False
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = "Functions"
            oErr.MethodName = "Unlock"
            oErr.UserDesc = "Fail to unlock object " & objID
            oErr.Time = Now
            oErr.Push()
            Trace = oErr.ReadNextErr(1).mDescription
            oLogManager.PopLogFile(oErr)
            oErr.Clear()
        End If
        If oParams.oConn.State = ADODB.ObjectStateEnum.adStateOpen Then
            oParams.oConn.Close()
        End If
    End Function

    Public Function getField(ByVal objID As String, ByVal FieldName As String) As String
        On Error GoTo Catch_Err

        ' On failure ret keeps this initial value, so the caller never receives a partial result.
        Dim ret As String = DBNull.Value.ToString

        Dim val As String = _oManager.getField_ByObj(objID, FieldName)
        If (Err.Number <> 0 Or oErr.getNoOfErr > 0) Then
            GoTo Catch_Err
        End If
        ret = val


Catch_Err:
        If (oErr.getNoOfErr > 0 Or Err.Number <> 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = "Functions"
            oErr.MethodName = "getField"
            oErr.UserDesc = "Fail to get " & FieldName & " field from object " & objID
            oErr.Time = Now
            oErr.Push()
            oLogManager.PopLogFile(oErr)
            oErr.Clear()
        End If
        If oParams.oConn.State = ADODB.ObjectStateEnum.adStateOpen Then
            oParams.oConn.Close()
        End If

        ' The return value is assigned after logging and closing the connection, so it reflects
        ' only whether the manager call succeeded.
        getField = ret
    End Function


#End Region

End Class
