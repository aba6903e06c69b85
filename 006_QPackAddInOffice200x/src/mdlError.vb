' The module appends plain-text entries to a log file and reports errors to the user, either as
' message boxes or as balloon tooltips over a form. Start_Error_File must succeed first, because
' it stores the path in Error_File_Path and every writer later reopens that path in append mode.
' Each write opens a new StreamWriter, writes one entry and closes it. The exception helpers merge
' an exception's message into the caller's text and read its source and stack trace. The tooltip
' helpers share one module-level ToolTip, which each call disposes and replaces.
Imports System
Imports System.IO
Imports System.Windows.Forms

Imports Microsoft.VisualBasic
Module mdlError
#Region "Private Variable"
    Public nWin As NativeWindow = New NativeWindow()
    ''' <summary>
    ''' Stays empty until Start_Error_File writes its header. Start_Error_File checks it to skip
    ''' setting up again, and every writer appends to it. While it is empty, the StreamWriter
    ''' constructor throws, so each writer falls back to its "log" failure message box.
    ''' </summary>
    Public Error_File_Path As String = ""
    Public m_LstChecked As String
    ''' <summary>
    ''' Shared by all writers, but each one creates, writes and closes it within a single call, so
    ''' no file handle stays open between calls.
    ''' </summary>
    Private objStreamWriter As StreamWriter
    Public WithEvents oTooltip As ToolTip
#End Region
    Public Function Start_Error_File(ByVal vPath As String, Optional ByVal bReset As Boolean = False) As Boolean
        Dim sVersion As String = "Version {0}.{1}.{2}.{3:00}"
        sVersion = String.Format(sVersion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        Try
            ' Without bReset, a second call after a success returns True without touching any
            ' file, even when vPath differs. Passing bReset=True writes a new header and repoints
            ' the log.
            If bReset = False Then
                If Not Error_File_Path = "" Then Return True
            End If
            ' Append mode adds the header to the end of an existing log, or creates the file if it
            ' is absent.
            objStreamWriter = New StreamWriter(vPath, True)
            objStreamWriter.WriteLine("$Log file start at " & Now.ToString)
            objStreamWriter.WriteLine("$" & sVersion)
            objStreamWriter.WriteLine()
            objStreamWriter.Close()
            ' The path is stored only after the header was written. On failure the previous path
            ' is kept and the caller gets False after the message box.
            Error_File_Path = vPath
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & "  Trace source: " & ex.StackTrace, "QPack Addin", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Public Function AddErrorHandler(ByRef exVal As Exception) As Boolean
        Dim strErrorMessage As String = String.Empty
        Dim strErrorSource As String = String.Empty
        Dim strStackTrace As String = String.Empty
        Try
            strErrorMessage = "Error to complilsh operation." & vbNewLine & vbNewLine & "Technical details: " & exVal.Message.ToString()
            strErrorSource = "Source: " & exVal.Source

            ' The stack trace is read in its own Try so that a failure there still leaves a usable
            ' log entry.
            Try
                'This property is often inaccessible.
                'In those cases, catch the exception and 
                'continue.
                strStackTrace = IIf(Not String.IsNullOrEmpty(exVal.StackTrace), "Stack Trace: " & vbNewLine & vbTab & exVal.StackTrace.ToString(), "")

            Catch securityEx As System.Security.SecurityException
                strStackTrace = "Stack Trace: Unable to access stack trace due to security restrictions."
            Catch exAccess As Exception
                strStackTrace = "Stack Trace: Unable to access stack trace."
            End Try

            ' If this open or any write fails, the outer Catch replaces strErrorMessage. The user
            ' then sees only the logging failure, not the original error text.
            objStreamWriter = New StreamWriter(Error_File_Path, True)
            objStreamWriter.WriteLine("[" & DateTime.Now.ToString() & "]" & vbTab & "ERROR" & vbNewLine & "Message: " & vbNewLine & strErrorMessage)

            ' The source line is always written, because the "Source: " prefix makes the string
            ' non-empty even when exVal.Source is Nothing.
            If Not String.IsNullOrEmpty(strErrorSource) Then objStreamWriter.WriteLine(strErrorSource)
            If Not String.IsNullOrEmpty(strStackTrace) Then objStreamWriter.WriteLine(strStackTrace)

            objStreamWriter.WriteLine()
            objStreamWriter.Close()    'closing the file

            ' The error box appears only after the entry was written and the file closed.
            MessageBox.Show(strErrorMessage, "QPack AddIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch exLogging As Exception
            'An exception occurred trying to log. Display
            'a MessageBox stating the error
            'was not saved to the log.
            strErrorMessage = "Unable write to log file." & vbNewLine & exLogging.Message
            MessageBox.Show(strErrorMessage, "QPack AddIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Merges the exception into the message, logs it through WriteLogFile with the same title and
    ''' exception, then shows the text as a balloon over objSender.
    ''' </summary>
    Public Function AddErrorHandlerWithTip(ByVal objSender As Form, ByVal sMessage As String, ByVal sTitle As String, ByVal tIcon As ToolTipIcon, ByVal iTimeout As Integer, Optional ByVal exVal As Exception = Nothing) As Boolean
        Dim strErrorMessage As String = String.Empty
        Dim strErrorSource As String = String.Empty
        Dim strStackTrace As String = String.Empty
        Try
            Try
                If exVal IsNot Nothing Then

                    ' Merge rule: with sMessage "Save failed" and exception message "Disk full",
                    ' the result is "Save failed", a CRLF, then "Disk full". An empty sMessage
                    ' becomes "Disk full", and equal texts stay as they are. sMessage is ByVal, so
                    ' the caller's string is not changed.
                    If Not String.Equals(exVal.Message, sMessage) Then
                        If Not String.IsNullOrEmpty(exVal.Message) Then
                            If Not String.IsNullOrEmpty(sMessage) Then
                                sMessage &= vbCrLf & exVal.Message
                            Else
                                sMessage = exVal.Message
                            End If

                        End If
                    End If

                    strErrorSource = "Source: " & exVal.Source

                    Try
                        'This property is often inaccessible.
                        'In those cases, catch the exception and 
                        'continue.
                        strStackTrace = IIf(Not String.IsNullOrEmpty(exVal.StackTrace), "Stack Trace: " & vbNewLine & vbTab & exVal.StackTrace.ToString(), "")

                    Catch securityEx As System.Security.SecurityException
                        strStackTrace = "Stack Trace: Unable to access stack trace due to security restrictions."
                    Catch exAccess As Exception
                        strStackTrace = "Stack Trace: Unable to access stack trace."
                    End Try
                End If

                'Ghi vao file
                WriteLogFile(sMessage, sTitle, exVal)

                ' The previous ToolTip is disposed before the field is replaced, so the module
                ' keeps at most one ToolTip alive.
                If Not (oTooltip Is Nothing) Then
                    oTooltip.Dispose()
                End If

                oTooltip = New ToolTip()
                'Delete all tooltips associated to previous object
                With oTooltip
                    .RemoveAll()
                    .ToolTipIcon = tIcon
                    .ToolTipTitle = sTitle
                    .IsBalloon = True
                    .UseFading = True
                    ' The form is forced visible and given focus before the balloon is shown, so
                    ' this call puts a hidden form on screen.
                    objSender.Visible = True
                    objSender.Focus()
                    ' The y offset is minus the form's height. For a 300-pixel-high form, the
                    ' balloon is anchored at (0, -300) relative to the form. iTimeout is in
                    ' milliseconds.
                    .Show(sMessage, objSender, 0, 0 - (objSender.Height), iTimeout)
                End With
            Catch exLogging As Exception
                'An exception occurred trying to log. Display
                'a MessageBox stating the error
                'was not saved to the log.
                strErrorMessage = "Error not save to log file!" & vbNewLine & exLogging.Message
                ' This Catch also receives failures from the tooltip code, not only from logging,
                ' yet it always reports the log as unsaved.
                MessageBox.Show(strErrorMessage, "QPack AddIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            ' DoEvents runs in Finally, so pending window messages are processed whether the
            ' balloon was shown or an error box appeared.
            Application.DoEvents()
        End Try
    End Function

    ''' <summary>
    ''' Works like AddErrorHandlerWithTip but writes nothing to the log and leaves the form's
    ''' visibility and focus alone. ShowAlways lets the balloon appear even when the form is not
    ''' active.
    ''' </summary>
    Public Function ShowToolTip(ByVal objSender As Form, ByVal sMessage As String, ByVal sTitle As String, ByVal oBalloonIcon As ToolTipIcon, ByVal iTimeout As Integer, Optional ByVal exVal As Exception = Nothing) As Boolean
        Dim strErrorMessage As String = String.Empty
        Dim strErrorSource As String = String.Empty
        Dim strStackTrace As String = String.Empty
        Try
            Try
                If exVal IsNot Nothing Then

                    If Not String.Equals(exVal.Message, sMessage) Then
                        If Not String.IsNullOrEmpty(exVal.Message) Then
                            If Not String.IsNullOrEmpty(sMessage) Then
                                sMessage &= vbCrLf & exVal.Message
                            Else
                                sMessage = exVal.Message
                            End If

                        End If
                    End If

                    strErrorSource = "Source: " & exVal.Source

                    Try
                        'This property is often inaccessible.
                        'In those cases, catch the exception and 
                        'continue.
                        strStackTrace = IIf(Not String.IsNullOrEmpty(exVal.StackTrace), "Stack Trace: " & vbNewLine & vbTab & exVal.StackTrace.ToString(), "")

                    Catch securityEx As System.Security.SecurityException
                        strStackTrace = "Stack Trace: Unable to access stack trace due to security restrictions."
                    Catch exAccess As Exception
                        strStackTrace = "Stack Trace: Unable to access stack trace."
                    End Try
                End If

                If Not (oTooltip Is Nothing) Then
                    oTooltip.Dispose()
                End If

                oTooltip = New ToolTip()

                'Delete all tooltips associated to previous object
                With oTooltip
                    .RemoveAll()
                    .ShowAlways = True
                    .Active = True
                    .IsBalloon = True
                    .UseFading = True
                    .ToolTipIcon = oBalloonIcon
                    .ToolTipTitle = sTitle
                    .Show(sMessage, objSender, 0, 0 - (objSender.Height), iTimeout)
                End With
            Catch exLogging As Exception
                'An exception occurred trying to log. Display
                'a MessageBox stating the error
                'was not saved to the log.
                strErrorMessage = "Error not save to log file!" & vbNewLine & exLogging.Message
                MessageBox.Show(strErrorMessage, "QPack AddIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            Application.DoEvents()
        End Try
    End Function

    ''' <summary>
    ''' Writes one entry: a bracketed timestamp, a tab, the title in upper case, then the merged
    ''' message. The source and stack trace lines follow when an exception is given, and a blank
    ''' line ends the entry.
    ''' </summary>
    Public Function WriteLogFile(ByVal sMessage As String, ByVal sTitle As String, Optional ByRef exVal As Exception = Nothing) As Boolean
        Dim strErrorMessage As String = String.Empty
        Dim strErrorSource As String = String.Empty
        Dim strStackTrace As String = String.Empty
        Try
            Try
                If exVal IsNot Nothing Then

                    If Not String.Equals(exVal.Message, sMessage) Then
                        If Not String.IsNullOrEmpty(exVal.Message) Then
                            If Not String.IsNullOrEmpty(sMessage) Then
                                sMessage &= vbCrLf & exVal.Message
                            Else
                                sMessage = exVal.Message
                            End If

                        End If
                    End If

                    ' Unlike AddErrorHandler, the source starts on its own line after the
                    ' "Source:" label.
                    strErrorSource = "Source: " & vbCrLf & exVal.Source

                    Try
                        'This property is often inaccessible.
                        'In those cases, catch the exception and 
                        'continue.
                        strStackTrace = IIf(Not String.IsNullOrEmpty(exVal.StackTrace), "Stack Trace: " & vbNewLine & vbTab & exVal.StackTrace.ToString(), "")

                    Catch securityEx As System.Security.SecurityException
                        strStackTrace = "Stack Trace: Unable to access stack trace due to security restrictions."
                    Catch exAccess As Exception
                        strStackTrace = "Stack Trace: Unable to access stack trace."
                    End Try
                End If
                objStreamWriter = New StreamWriter(Error_File_Path, True)
                ' The title is upper-cased, so "Warning" becomes "WARNING" after the timestamp and
                ' tab.
                objStreamWriter.WriteLine("[" & DateTime.Now.ToString() & "]" & vbTab & UCase(sTitle) & vbCrLf & "Message: " & vbCrLf & sMessage)

                If Not String.IsNullOrEmpty(strErrorSource) Then objStreamWriter.WriteLine(strErrorSource)
                If Not String.IsNullOrEmpty(strStackTrace) Then objStreamWriter.WriteLine(strStackTrace)

                objStreamWriter.WriteLine()
                objStreamWriter.Close()
            Catch exLogging As Exception
                'An exception occurred trying to log. Display
                'a MessageBox stating the error
                'was not saved to the log.
                strErrorMessage = "Error not save to log file!" & vbNewLine & exLogging.Message
                MessageBox.Show(strErrorMessage, "QPack AddIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            Application.DoEvents()
        End Try
    End Function

    '' Create error message
    Public Function CreateErrorException(ByVal strError As String, ByVal strTrace As String) As Exception
        ' With Resume Next, any error while building the exception is skipped, and Err.Clear
        ' leaves no error number for the caller.
        On Error Resume Next
        Dim oException As New System.Exception(strError)

        ' The exception is never thrown, so its StackTrace is Nothing. The caller's trace text
        ' travels in Source between the marker lines instead, and the logging methods write it on
        ' the "Source:" line while omitting the stack-trace line.
        oException.Source = "*** CUSTOME SOURCE ***" & vbCrLf & strTrace & vbCrLf & " *** ***"
        Err.Clear()
        Return oException
    End Function
End Module
