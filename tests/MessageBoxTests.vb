Imports System.Windows.Forms
Imports InfraStructure
Imports Xunit

''' <summary>
''' The message box of cErr under Xvfb: a timer reads the open dialog and clicks for the user.
''' </summary>
Public Class MessageBoxTests

    Private Shared Function NewErr() As cErr
        Dim oErr As New cErr
        ' Each test gets a new cErr with its own temporary log file.
        oErr.LogFilePath = IO.Path.GetTempFileName()
        Return oErr
    End Function

    <Fact>
    Public Sub MessageFromTheTableWithItsParameters()
        ' Leaves one message row, id 3 for language 1, whose text has the placeholders #0 and #1.
        TestDb.Exec("delete from sys_ol_messages",
                    "insert into sys_ol_messages values (3, 1, 'QPack', 'MSG_SAVED', 64, 1, 'Saved #0 of #1.')")
        Dim oErr As cErr = NewErr()
        Dim conn As ADODB.Connection = TestDb.Open()
        oErr.DBConn = conn
        ' The connection and language pick the message row that pop_OlMsg_fromDB reads.
        oErr.mlanguage = 1
        Dim prompt As String = "", title As String = ""
        ' Must be set up before the call below. The dialog is modal and the call blocks until it
        ' closes, so the timer ticks inside the dialog's message loop, reads the prompt and
        ' caption, and clicks Cancel.
        ClickWhenShown("Cancel", Sub(form)
                                     prompt = Controls(Of Label)(form).First().Text
                                     title = form.Text
                                 End Sub)
        ' #0 and #1 are replaced by the array elements in order, and the result is the button that
        ' was clicked.
        Assert.Equal(MsgBoxResult.Cancel, oErr.pop_OlMsg_fromDB(3, New Object() {"REQ-21", "Shop"}))
        Assert.Equal("Saved REQ-21 of Shop.", prompt)
        Assert.Equal("QPack", title)
        conn.Close()
    End Sub

    <Fact>
    Public Sub YesNoReturnsNo()
        ClickWhenShown("No", Sub(form)
                                 ' Only the visible buttons count, taken left to right.
                                 Assert.Equal({"Yes", "No"}, Controls(Of Button)(form).Where(Function(b) b.Visible).OrderBy(Function(b) b.Left).Select(Function(b) b.Text))
                                 ' The prompt is narrower than the buttons: its label fits beside the icon.
                                 Assert.InRange(Controls(Of Label)(form).First().Width, 1, form.Width - 52)
                             End Sub)
        ' The arguments are the prompt, the icon style and then the button style.
        Assert.Equal(MsgBoxResult.No, NewErr().pop_OlMsg_const("Save the changes?", MsgBoxStyle.Question, MsgBoxStyle.YesNo))
    End Sub

    <Fact>
    Public Sub ShowDetailsListsTheStackedErrors()
        Dim oErr As cErr = NewErr()
        For n As Integer = 1 To 2
            oErr.ClassName = "cDataLayer"
            oErr.MethodName = "Get" & n
            oErr.Description = "failure " & n
            oErr.Push()
        Next
        Dim nodes As String() = Nothing
        ClickWhenShown("Ok", Sub(form)
                                 ' The tree view is filled only after the details button is
                                 ' clicked, so the nodes are read after that click.
                                 Controls(Of Button)(form).First(Function(b) b.Text = "Show Details>>").PerformClick()
                                 nodes = Controls(Of TreeView)(form).First().Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                             End Sub)
        Assert.Equal(MsgBoxResult.Ok, oErr.pop_OlMsg_const("It failed.", MsgBoxStyle.Critical))
        ' Each node reads class.method: description, in the order the entries were pushed.
        Assert.Equal({"cDataLayer.Get1: failure 1", "cDataLayer.Get2: failure 2"}, nodes)
    End Sub
End Class

Public Class LogLineTests

    <Fact>
    Public Sub LogLinesGoToTheFileOfTheErrorStack()
        Dim oErr As New cErr
        oErr.LogFilePath = IO.Path.GetTempFileName()
        Dim LogMng As New cLogManager
        ' WriteLogFile ties cLogManager to this stack's log file, and the later line calls write
        ' to that file.
        LogMng.WriteLogFile(oErr)
        LogMng.WriteLogLine("first line")
        LogMng.open_appl_log()
        LogMng.write_appl_log("application line")
        LogMng.close_appl_log_file()
        Dim text As String = IO.File.ReadAllText(oErr.LogFilePath)
        Assert.Contains("first line" & vbCrLf, text)
        ' The "opened" marker from open_appl_log comes after the line written before it.
        Assert.True(text.IndexOf("Log file opened at: ", text.IndexOf("first line")) > 0)
        Assert.Contains("application line" & vbCrLf & "**********************************" & vbCrLf & "Log file closed at: ", text)
        LogMng.ClearLogFile()
        Assert.StartsWith("Log file Cleared at: ", IO.File.ReadAllText(oErr.LogFilePath))
        ' ClearLogFile rewrites the file from a "Cleared" line and also empties the error stack.
        Assert.True(oErr.isEmpty)
        ' A log file that is not there is left alone.
        IO.File.Delete(oErr.LogFilePath)
        LogMng.ClearLogFile()
        ' When the file is missing, ClearLogFile does not create it again.
        Assert.False(IO.File.Exists(oErr.LogFilePath))
    End Sub

    <Fact>
    Public Sub AFailedLogLineIsRaisedWithItsText()
        Dim oErr As New cErr
        oErr.LogFilePath = "/nonexistent-folder/qpack.log"
        Dim LogMng As New cLogManager
        LogMng.WriteLogFile(oErr)
        ' WriteLogFile does not throw. It pushes a handler error onto the stack.
        Assert.Contains("ERROR IN HANDLER: Error Writing to log file", oErr.ReadNextErr(1).mDescription)
        ' A single log line, by contrast, raises its failure.
        Assert.ThrowsAny(Of Exception)(Sub() LogMng.WriteLogLine("lost"))
    End Sub
End Class
