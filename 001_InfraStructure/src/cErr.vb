' Collects errors on a stack and shows them to the user in a custom message form. Callers set the
' description, number, class, method, user-text and time properties, which write one scratch
' record, and then call Push to copy that record onto errLog. Slot 0 of errLog is a blank
' placeholder, so the entries live at 1 to UBound. pop_OlMsg_const and pop_OlMsg_fromDB first
' write a log through cLogManager. They then build the message text, either given inline or read
' by id from the database through Cn. Finally they fill the form's tree with the stacked errors
' and return the user's button choice.
Option Explicit On

Imports ADODB
Imports Scripting

<System.Runtime.InteropServices.ProgId("cErr_NET.cErr")> Public Class cErr
    ' Declarations
    Dim fso As New Scripting.FileSystemObject
    Dim tsm As Object
    Dim applLog As Scripting.TextStream
    ''' <summary>
    ''' Kept apart from sysErr, so Push does not copy it into the stacked entries.
    ''' </summary>
    Dim ERROR_SEVERE As MsgBoxStyle
    Dim NoOfErr As Int16
    Dim mLogFilePath As String
    ''' <summary>
    ''' Push never fills index 0, and the new and Clear paths re-create it. UBound is therefore the
    ''' entry count and never an empty array.
    ''' </summary>
    Dim errLog() As errObjectState
    ''' <summary>
    ''' The single scratch record that the property setters write and Push copies. Push does not
    ''' reset it, so a second Push without new values stacks a duplicate.
    ''' </summary>
    Dim sysErr(0) As errObjectState

    Dim Cn As adodb.Connection

    Dim LogMsg As String
    Dim msg_style As Microsoft.VisualBasic.MsgBoxStyle

    ' Columns in Err Table
    Dim msg_text As String
    Dim rs As Object

    Dim msg_severeInt As Int16
    Dim icon As CMBStandardIconEnum
    Dim msg_caption As String

    '***************************************************************
    'SET/GET
    '***************************************************************
    Public ReadOnly Property getNoOfErr() As Int16
        Get
            ' Because slot 0 is the placeholder, UBound equals the number of pushes. For example,
            ' two pushes make the bounds 0 to 2, which gives 2.
            getNoOfErr = UBound(errLog)
        End Get

    End Property

    Public WriteOnly Property DBConn() As adodb.Connection
        Set(ByVal Value As adodb.Connection)
            ' pop_OlMsg_fromDB reads the message through Cn, and msgCONN writes into it, so this
            ' must be set before either of them.
            Cn = Value
        End Set
    End Property

    Public Property LogFilePath() As String
        Get
            LogFilePath = mLogFilePath
        End Get
        Set(ByVal Value As String)
            mLogFilePath = Value
        End Set
    End Property

    Public WriteOnly Property mlanguage() As Integer
        Set(ByVal Value As Integer)
            ' The value is written to mErr.LANGUAGE, not to this instance, and pop_OlMsg_fromDB
            ' passes LANGUAGE to the message lookup.
            mErr.LANGUAGE = Value
        End Set
    End Property

    ''' <summary>
    ''' The Time, Description, Number, ClassName, MethodName and UserDesc properties all read and
    ''' write sysErr(0).
    ''' </summary>
    Public Property Time() As Date
        Get
            Time = sysErr(0).mTime
        End Get

        Set(ByVal Value As Date)
            sysErr(0).mTime = Value
        End Set
    End Property

    Public Property Severity() As Microsoft.VisualBasic.MsgBoxStyle
        Get
            Severity = ERROR_SEVERE
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.MsgBoxStyle)
            ERROR_SEVERE = Value
        End Set

    End Property

    Public Property Description() As String
        Get
            Description = sysErr(0).mDescription
        End Get
        Set(ByVal Value As String)
            sysErr(0).mDescription = Value
        End Set
    End Property

    Public Property Number() As Integer
        Get
            Number = sysErr(0).mNumber
        End Get
        Set(ByVal Value As Integer)

            sysErr(0).mNumber = Value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            ClassName = sysErr(0).mClassName
        End Get
        Set(ByVal Value As String)
            sysErr(0).mClassName = Value
        End Set
    End Property

    Public Property MethodName() As String
        Get
            MethodName = sysErr(0).mMethodName
        End Get
        Set(ByVal Value As String)
            sysErr(0).mMethodName = Value
        End Set
    End Property

    Public Property UserDesc() As String
        Get
            UserDesc = sysErr(0).mUserDesc
        End Get
        Set(ByVal Value As String)
            sysErr(0).mUserDesc = Value
        End Set
    End Property



    Public WriteOnly Property msgCONN() As adodb.Connection

        Set(ByVal Value As adodb.Connection)
            Dim tmpCONN As New adodb.Connection
            ' Only the connection string is copied into the existing Cn, so DBConn must have been
            ' set first or Cn is Nothing here.
            Cn.ConnectionString = tmpCONN.ConnectionString
            Cn.ConnectionString = Value.ConnectionString
        End Set

    End Property
    Public ReadOnly Property pop() As errObjectState
        Get

            Dim i As Integer
            ' Returns the newest entry and shrinks the array by one. Call it only while isEmpty is
            ' False, because otherwise index 0 is the placeholder.
            i = UBound(errLog)

            pop = errLog(i)
            ReDim Preserve errLog(UBound(errLog) - 1)

        End Get
    End Property

    Default Public ReadOnly Property ReadNextErr(ByVal id As Int16) As errObjectState
        Get

            ' Valid ids run from 1 to getNoOfErr; id 0 returns the blank placeholder.
            ReadNextErr = errLog(id)

        End Get
    End Property

    Public ReadOnly Property isEmpty() As Boolean
        Get

            isEmpty = False
            ' A bound of 0 means only the placeholder remains.
            If UBound(errLog) = 0 Then
                isEmpty = True
            Else
                isEmpty = False
            End If

        End Get
    End Property

    Public Sub Clear()

        On Error GoTo Err_Handler

        ' Resets the stack to the placeholder alone, so getNoOfErr becomes 0.
        ReDim errLog(0)

Err_Handler:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
        Else
        End If

    End Sub

    Public Sub Push()

        '#+
        '    GOAL : Used to store error/s in queue
        '#-
        '*   DATE: 12/09/2001
        '#+
        On Error GoTo Err_Handler

        Dim i As Integer


        ' ERROR HANDLING - NORMAL
        ReDim Preserve errLog(0 To UBound(errLog) + 1)
        i = UBound(errLog)

        ' SYS_ERRORS  Error object
        errLog(i).mDescription = Description
        errLog(i).mNumber = Number
        errLog(i).mMethodName = MethodName
        errLog(i).mClassName = ClassName
        errLog(i).mUserDesc = UserDesc
        errLog(i).mTime = Time

' Also reached on success; an error raised above is swallowed here without being logged.
Err_Handler:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
        Else
        End If

    End Sub

    Public Sub New()
        MyBase.New()
        ' Creates the placeholder slot before any UBound call; on a Nothing array, UBound would
        ' throw.
        Class_Initialize_Renamed()
    End Sub

    ' Initialization
    Private Sub Class_Initialize_Renamed()

        ReDim errLog(0)

    End Sub

    ' Termination
    Private Sub Class_Terminate_Renamed()

        Erase errLog
        fso = Nothing
        tsm = Nothing
        applLog = Nothing
        Cn = Nothing

    End Sub
    ''' <summary>
    ''' MsgId is used as the message text itself. msgSeverity is matched against MsgBoxStyle values
    ''' to choose the icon, so for example Critical gives IDI_HAND. The default params of -1 is not
    ''' an array, so no substitution takes place.
    ''' </summary>
    Public Function pop_OlMsg_const(ByRef MsgId As String, ByRef msgSeverity As Int16, Optional ByRef style As Int32 = 0, Optional ByRef params As Object = -1) As MsgBoxResult

        On Error GoTo Err_Handler

        Dim LogMng As New cLogManager
        ' The log is written before anything is shown. A failure here goes to Err_Handler, which
        ' logs a line and re-raises the same error.
        Call LogMng.WriteLogFile(Me)

        ' Each phase switches the On Error target, so the label that runs shows which phase
        ' failed.
        On Error GoTo Err_Msg
        'set the message text by msgId
        Dim message, str, msg_caption As String
        Dim msg_style As MsgBoxStyle
        Dim msg_Severity As CMBStandardIconEnum
        message = MsgId
        ' A style of 0 falls back to OkOnly. Any other value is used as the MsgBoxStyle that
        ' chooses the buttons below.
        If style = 0 Then
            msg_style = MsgBoxStyle.OkOnly
        Else
            msg_style = style
        End If
        msg_caption = "מנהל הממשקים"
        If IsArray(params) Then
            Call InsertMsgParams(message, params)
        End If

        Select Case msgSeverity
            Case MsgBoxStyle.OkCancel
                msg_Severity = mErr.CMBStandardIconEnum.IDI_NONE
            Case MsgBoxStyle.Question
                msg_Severity = mErr.CMBStandardIconEnum.IDI_QUESTION
            Case MsgBoxStyle.Exclamation
                msg_Severity = mErr.CMBStandardIconEnum.IDI_EXCLAMATION
            Case MsgBoxStyle.Critical
                msg_Severity = mErr.CMBStandardIconEnum.IDI_HAND
            Case MsgBoxStyle.Information
                msg_Severity = mErr.CMBStandardIconEnum.IDI_ASTERISK
            Case Else
                msg_Severity = mErr.CMBStandardIconEnum.IDI_NONE
        End Select

        On Error GoTo Err_Fill_Tree
        ' fillErrTree logs its own errors and returns normally, so Err_Fill_Tree is reached only
        ' if the call itself fails.
        Call fillErrTree()

        On Error GoTo Err_View_Form


        Dim sButtons() As Object
        ' Button captions follow the MsgBoxStyle button group; unrecognised styles get a single
        ' Ok.
        Select Case msg_style
            Case MsgBoxStyle.OkOnly
                sButtons = {"Ok"}
            Case MsgBoxStyle.OkCancel
                sButtons = {"Ok", "Cancel"}
            Case MsgBoxStyle.AbortRetryIgnore
                sButtons = {"Abort", "Retry", "Ignore"}
            Case MsgBoxStyle.YesNo
                sButtons = {"Yes", "No"}
            Case MsgBoxStyle.YesNoCancel
                sButtons = {"Yes", "No", "Cancel"}
            Case MsgBoxStyle.RetryCancel
                sButtons = {"Retry", "Cancel"}
            Case Else
                sButtons = {"Ok"}
        End Select
        ' The details tree holds the stacked errors, so its button is there only when there are some.
        If Not isEmpty Then sButtons = sButtons.Concat({"Show Details>>"}).ToArray()
        ' The form is disposed only after CustomMessageBox returns the chosen result.
        pop_OlMsg_const = frmERR.CustomMessageBox(message, msg_Severity, msg_caption, sButtons)
        frmERR.Dispose()

        ' Stops the success path before the handler labels below.
        Exit Function

Err_Handler:
        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error writing log file" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            ' Raised again with the original number, source and description, after the failure is
            ' logged, so the caller still sees the error.
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_Msg:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error retrieving ol message" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_Fill_Tree:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error fill message treeview" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_View_Form:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error activating message form" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Else
        End If

    End Function

    ''' <summary>
    ''' Clears the form's tree and adds one root node for each stacked entry from 1 to getNoOfErr.
    ''' For example, entry 2 with class A, method B and description C gets the key key2 and the text
    ''' "A.B: C". It also gets the children key2num, key2user and key2time. Errors are only logged,
    ''' not raised.
    ''' </summary>
    Private Function fillErrTree()

        On Error GoTo Err_Handler
        Dim curr_node As String
        Dim i As Int16
        Dim str As String
        Dim LogMng As New cLogManager
        frmERR.tvMain.Nodes.Clear()
        For i = 1 To getNoOfErr
            curr_node = "key" & i
            ' One node an entry, with its fields below it.
            With frmERR.tvMain.Nodes.Add(curr_node, errLog(i).mClassName & "." & errLog(i).mMethodName & ": " & errLog(i).mDescription)
                .Nodes.Add(curr_node & "num", "Number: " & errLog(i).mNumber)
                .Nodes.Add(curr_node & "user", "Message: " & errLog(i).mUserDesc)
                .Nodes.Add(curr_node & "time", "Time: " & errLog(i).mTime)
            End With
        Next i

Err_Handler:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error filling message form treeview" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
        Else
        End If


    End Function


    Private Sub InsertMsgParams(ByRef MsgText As String, ByRef params As Object)

        Dim idx As Int16
        Dim str, ParamValue As String

        ' params is read from index 0. For {"x", "y"}, the token #0 is passed to ReplaceString
        ' with x, and #1 with y.
        For idx = 0 To UBound(params)
            str = "#" & idx & ""
            ParamValue = params(idx)
            Call ReplaceString(MsgText, str, ParamValue)
        Next

    End Sub
    Public Function pop_OlMsg_fromDB(ByRef MsgId As Int32, Optional ByRef params As Object = -1) As MsgBoxResult

        On Error GoTo Err_Handler

        ' These Static locals belong to this instance and persist across calls; only errMsgVO is
        ' replaced on each call.
        Static oERRDL As New cERRDL
        Static errMsgVO As New csys_ol_messagesVO
        Static LogMng As New cLogManager
        Call LogMng.WriteLogFile(Me)

        'get ol message id

        On Error GoTo Err_Msg
        ' Looks the message up by MsgId and LANGUAGE through Cn, so DBConn must have been set. A
        ' failure goes to Err_Msg, which logs and re-raises.
        errMsgVO = oERRDL.get_sys_ol_messages_byPK(MsgId, LANGUAGE, Cn, "", "")
        'set the message text by msgId and language
        Dim str As String
        ' The row's text, caption, severity and style are stored in instance fields, so they
        ' remain after the call.
        Me.msg_severeInt = errMsgVO.msg_severe
        Me.msg_text = errMsgVO.msg_text
        Me.msg_caption = errMsgVO.msg_caption
        Me.msg_style = errMsgVO.msg_style
        If IsArray(params) Then
            Call InsertMsgParams(msg_text, params)
        End If

        ' This uses the same severity-to-icon mapping as pop_OlMsg_const, applied to the row's
        ' msg_severe value.
        Select Case Me.msg_severeInt
            Case MsgBoxStyle.OkCancel
                Me.icon = mErr.CMBStandardIconEnum.IDI_NONE
            Case MsgBoxStyle.Question
                Me.icon = mErr.CMBStandardIconEnum.IDI_QUESTION
            Case MsgBoxStyle.Exclamation
                Me.icon = mErr.CMBStandardIconEnum.IDI_EXCLAMATION
            Case MsgBoxStyle.Critical
                Me.icon = mErr.CMBStandardIconEnum.IDI_HAND
            Case MsgBoxStyle.Information
                Me.icon = mErr.CMBStandardIconEnum.IDI_ASTERISK
            Case Else
                Me.icon = mErr.CMBStandardIconEnum.IDI_NONE
        End Select

        On Error GoTo Err_Fill_Tree
        Call fillErrTree()

        On Error GoTo Err_View_Form


        Dim sButtons() As Object
        Select Case Me.msg_style
            Case MsgBoxStyle.OkOnly
                sButtons = {"Ok"}
            Case MsgBoxStyle.OkCancel
                sButtons = {"Ok", "Cancel"}
            Case MsgBoxStyle.AbortRetryIgnore
                sButtons = {"Abort", "Retry", "Ignore"}
            Case MsgBoxStyle.YesNo
                sButtons = {"Yes", "No"}
            Case MsgBoxStyle.YesNoCancel
                sButtons = {"Yes", "No", "Cancel"}
            Case MsgBoxStyle.RetryCancel
                sButtons = {"Retry", "Cancel"}
            Case Else
                sButtons = {"Ok"}
        End Select
        ' The details tree holds the stacked errors, so its button is there only when there are some.
        If Not isEmpty Then sButtons = sButtons.Concat({"Show Details>>"}).ToArray()
        pop_OlMsg_fromDB = frmERR.CustomMessageBox(Me.msg_text, Me.icon, Me.msg_caption, sButtons)
        frmERR.Dispose()

        Exit Function

Err_Handler:
        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error writing log file" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_Msg:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error retrieving ol message" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_Fill_Tree:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error fill message treeview" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
            Exit Function
        End If

Err_View_Form:

        If Err.Number <> 0 Then
            'ERROR HANDLING - UNRECOVERABLE
            str = "ERROR IN HANDLER: Error activating message form" & vbCrLf & "Error Number: " & CStr(Err.Number) & vbCrLf & "Error Description: " & Err.Description & vbCrLf & "Error Date & Time: " & Now()
            Call LogMng.WriteLogLine(str)
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Else
        End If

    End Function
#Region "Schemas"

    ''' <summary>
    ''' One stacked error; Push fills every field from the scratch record.
    ''' </summary>
    Public Structure errObjectState
        Public mDescription As String
        Public mNumber As Integer
        Public mMethodName As String
        Public mClassName As String
        Public mUserDesc As String
        Public mTime As Date

    End Structure


#End Region
End Class
