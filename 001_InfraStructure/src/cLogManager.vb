' Writes error reports and plain text lines to a text log file whose path comes from an
' error-stack object passed in by the caller. WriteLogFile and PopLogFile take that object, store
' it in mErr, and write every entry on its stack between an opened-or-created stamp and a closed
' stamp. The other methods read the stored object, so one of those two must run first. Each method
' opens the file, writes to it and closes it again, so no stream stays open between calls.
' Failures are either raised back to the caller or recorded on the same error stack through its
' Push method.
Imports System.Runtime.InteropServices
Imports Scripting
Imports VB = Microsoft.VisualBasic

''' <summary>
''' The ProgId attribute lets COM clients create this class under that name.
''' </summary>
<ProgId("cLogManager_NET.cLogManager")> _
Public Class cLogManager
    ''' <summary>
    ''' One file system object, used by every method to check for the log, open it and create it.
    ''' </summary>
    Private fso As New Scripting.FileSystemObject
    ''' <summary>
    ''' tsm carries the error-stack and single-line writes, and applLog carries the application-log
    ''' banners and lines. Both are reassigned and closed within each call.
    ''' </summary>
    Private tsm As Object, applLog As Scripting.TextStream
    ''' <summary>
    ''' The cErr that WriteLogFile or PopLogFile was last given: the single-line and application-log
    ''' methods write to its log file and report to it.
    ''' </summary>
    Private mErr As Object

    ''' <summary>
    ''' oErr is late bound and must expose LogFilePath, getNoOfErr, ReadNextErr, Description and
    ''' Push. The function returns nothing.
    ''' </summary>
    Public Function WriteLogFile(ByRef oErr) As Object
        On Error GoTo procEH
        ' The object is stored before anything can fail, so later WriteLogLine, ClearLogFile and
        ' application-log calls use this log path even if the rest of this call fails.
        mErr = oErr

        ' An existing log is appended to; otherwise it is created. The True overwrite argument has
        ' no effect because this branch runs only when no file exists.
        If fso.FileExists(oErr.LogFilePath) Then
            tsm = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)
            tsm.Write("Log file opened at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        Else
            tsm = fso.CreateTextFile(oErr.LogFilePath, True)
            tsm.Write("Log file created at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        End If

        Dim ix As Short
        Dim classNameInfo, methodNameInfo, errDescInfo, errNumInfo, userDefinedInfo, dateTimeInfo As Object
        Dim errEntry As Object

        ' Walks the stack from the highest index down to 1. With a count of zero the loop body
        ' never runs, and only the open and close stamps are written. ix is a Short, so a count
        ' above 32767 raises an overflow that lands in procEH.
        For ix = oErr.getNoOfErr To 1 Step -1
            ' ReadNextErr is called once per field, six times per entry, and each result must
            ' expose the m-prefixed members read here.
            classNameInfo = "CLASS/MODULE/FORM NAME: " & oErr.ReadNextErr(ix).mClassName
            methodNameInfo = "PROCEDURE NAME: " & oErr.ReadNextErr(ix).mMethodName
            errDescInfo = "ERROR DESCRIPTION: " & oErr.ReadNextErr(ix).mDescription
            errNumInfo = "ERROR NUMBER: " & oErr.ReadNextErr(ix).mNumber
            userDefinedInfo = "USER DEFINED MESSAGE: " & oErr.ReadNextErr(ix).mUserDesc
            dateTimeInfo = "DATE & TIME: " & oErr.ReadNextErr(ix).mTime

            ' Each entry becomes six lines joined by CR LF, from CLASS/MODULE/FORM NAME down to
            ' DATE & TIME. The blank WriteLine after it separates one entry from the next.
            errEntry = classNameInfo & vbCrLf & _
                       methodNameInfo & vbCrLf & _
                       errDescInfo & vbCrLf & _
                       errNumInfo & vbCrLf & _
                       userDefinedInfo & vbCrLf & _
                       dateTimeInfo

            tsm.WriteLine(errEntry)
            tsm.WriteLine()
        Next ix

        tsm.Write("Log file closed at: " & Now())
        tsm.WriteLine()
        tsm.WriteLine()
        tsm.Close() 'close the log

FinalExit:
        Exit Function

        Dim errInfo As Object

' A logging failure is not raised here. The composed text becomes the cErr's Description and is pushed
' onto the caller's error stack, so the caller sees it there.
procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        oErr.Description = errInfo
        oErr.Push()

    End Function

    ''' <summary>
    ''' Appends one caller-supplied line, between open and close stamps, to the log file of the
    ''' stored error object.
    ''' </summary>
    Public Function WriteLogLine(ByRef strErr As String) As Object
        Dim oErr As Object = mErr
        On Error GoTo procEH

        If fso.FileExists(oErr.LogFilePath) Then
            tsm = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)
            tsm.Write("Log file opened at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        Else
            tsm = fso.CreateTextFile(oErr.LogFilePath, True)
            tsm.Write("Log file created at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        End If

        tsm.WriteLine(strErr)
        tsm.WriteLine()
        ' No line break follows this closing stamp, so the next stamp written to the file starts
        ' on the same line.
        tsm.Write("Log file closed at: " & Now())
        tsm.Close() 'close the log

FinalExit:
        Exit Function

        Dim errInfo As Object

procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        ' Unlike WriteLogFile, a failure here is raised again with its original number, source and
        ' description, so the caller must handle it.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Resets an existing log so it holds only a cleared stamp and a closed stamp. If the file does
    ''' not exist, nothing is written and no file is created.
    ''' </summary>
    Public Function ClearLogFile() As Object
        Dim oErr As Object = mErr
        On Error GoTo procEH

        If fso.FileExists(oErr.LogFilePath) Then
            ' Opening ForWriting truncates the existing contents before the stamps are written.
            tsm = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForWriting)
            tsm.Write("Log file Cleared at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()

            tsm.Write("Log file closed at: " & Now())
            tsm.Close() 'close the log
        End If

FinalExit:
        Exit Function

        Dim errInfo As Object

procEH:
        'clearing the log file failed
        errInfo = "ERROR IN HANDLER: Error clearing log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Writes a starred banner marking the start of an application-log session, creating the file
    ''' if needed, and then closes it. write_appl_log and close_appl_log_file reopen the file on
    ''' each call.
    ''' </summary>
    Public Function open_appl_log() As Object
        Dim oErr As Object = mErr
        On Error GoTo procEH

        If fso.FileExists(oErr.LogFilePath) Then
            applLog = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)
            applLog.WriteLine("*********************************")
            applLog.Write("Log file opened at: " & Now())
            applLog.WriteLine()
            applLog.WriteLine("*********************************")
            applLog.WriteLine()
        Else
            applLog = fso.CreateTextFile(oErr.LogFilePath, True)
            applLog.WriteLine("*********************************")
            applLog.Write("Log file created at: " & Now())
            applLog.WriteLine()
            applLog.WriteLine("*********************************")
            applLog.WriteLine()
        End If

        applLog.Close() 'close the log

FinalExit:
        Exit Function

        Dim errInfo As Object

procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        ' Failures are recorded on the stored error stack instead of raised. The original number
        ' and description are copied, the class and method are labelled, and Push adds the entry.
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = "cERR"
        oErr.MethodName = "open_appl_log"
        oErr.UserDesc = "Fail to open application log."
        oErr.Time = Now()
        ' vbCritical is 16 and vbOKOnly is 0, so Severity becomes 16.
        oErr.Severity = vbCritical Or vbOKOnly
        oErr.Push()

    End Function

    ''' <summary>
    ''' Appends the matching closing banner. The file is opened for appending without a create flag,
    ''' so a missing file raises an error, which is pushed the same way as in open_appl_log.
    ''' </summary>
    Public Sub close_appl_log_file()
        Dim oErr As Object = mErr
        On Error GoTo procEH

        applLog = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)
        applLog.WriteLine("**********************************")
        applLog.Write("Log file closed at: " & Now())
        applLog.WriteLine()
        applLog.WriteLine("**********************************")
        applLog.WriteLine()

        applLog.Close() 'close the log

FinalExit:
        Exit Sub

        Dim errInfo As Object

procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = "cERR"
        oErr.MethodName = "close_appl_log_file"
        oErr.UserDesc = "Fail to close application log."
        oErr.Time = Now()
        oErr.Severity = vbCritical Or vbOKOnly
        oErr.Push()

    End Sub

    ''' <summary>
    ''' Appends txt as one line and closes the file at once, so each call opens and closes the file
    ''' and nothing stays locked between calls.
    ''' </summary>
    Public Function write_appl_log(ByRef txt As String) As Object
        Dim oErr As Object = mErr
        On Error GoTo procEH

        applLog = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)

        applLog.WriteLine(txt)
        applLog.Close() 'close the log

FinalExit:
        Exit Function

        Dim errInfo As Object

procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = "cERR"
        oErr.MethodName = "write_appl_log"
        oErr.UserDesc = "Fail to write application log."
        oErr.Time = Now()
        oErr.Severity = vbCritical Or vbOKOnly
        oErr.Push()

    End Function

    ''' <summary>
    ''' Follows the same steps as WriteLogFile, including storing oErr in mErr and pushing a
    ''' composed description if writing fails.
    ''' </summary>
    Public Function PopLogFile(ByRef oErr) As Object
        On Error GoTo procEH
        mErr = oErr

        If fso.FileExists(oErr.LogFilePath) Then
            tsm = fso.OpenTextFile(oErr.LogFilePath, Scripting.IOMode.ForAppending)
            tsm.Write("Log file opened at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        Else
            tsm = fso.CreateTextFile(oErr.LogFilePath, True)
            tsm.Write("Log file created at: " & Now())
            tsm.WriteLine()
            tsm.WriteLine()
        End If

        Dim ix As Short
        Dim classNameInfo, methodNameInfo, errDescInfo, errNumInfo, userDefinedInfo, dateTimeInfo As Object
        Dim errEntry As Object

        For ix = oErr.getNoOfErr To 1 Step -1
            classNameInfo = "CLASS/MODULE/FORM NAME: " & oErr.ReadNextErr(ix).mClassName
            methodNameInfo = "PROCEDURE NAME: " & oErr.ReadNextErr(ix).mMethodName
            errDescInfo = "ERROR DESCRIPTION: " & oErr.ReadNextErr(ix).mDescription
            errNumInfo = "ERROR NUMBER: " & oErr.ReadNextErr(ix).mNumber
            userDefinedInfo = "USER DEFINED MESSAGE: " & oErr.ReadNextErr(ix).mUserDesc
            dateTimeInfo = "DATE & TIME: " & oErr.ReadNextErr(ix).mTime

            errEntry = classNameInfo & vbCrLf & _
                       methodNameInfo & vbCrLf & _
                       errDescInfo & vbCrLf & _
                       errNumInfo & vbCrLf & _
                       userDefinedInfo & vbCrLf & _
                       dateTimeInfo

            tsm.WriteLine(errEntry)
            tsm.WriteLine()
        Next ix

        tsm.Write("Log file closed at: " & Now())
        tsm.WriteLine()
        tsm.WriteLine()
        tsm.Close() 'close the log

FinalExit:
        Exit Function

        Dim errInfo As Object

procEH:
        'writing to log file failed
        errInfo = "ERROR IN HANDLER: Error Writing to log file" & vbCrLf & _
               "Error Number: " & Err.Number & vbCrLf & _
               "Error Description: " & Err.Description & vbCrLf & _
               "Error Date & Time: " & Now()
        oErr.Description = errInfo
        oErr.Push()

    End Function

    ''' <summary>
    ''' Drops the references to the file system object and to both streams.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        fso = Nothing
        tsm = Nothing
        applLog = Nothing
    End Sub
End Class
