Imports System.Windows.Forms
Imports QPackAddInOffice200x
Imports Xunit

''' <summary>
''' The Word add-in under Xvfb, against the QPackServ stand-in that tests/run.sh serves, which
''' reads the tree of object 20 from the test data.
''' </summary>
Public Class AddInTests
    Private Shared ReadOnly ServiceUrl As String = TestHttp.Site("QPACKSERV", 8006) & "QPackServ.asmx"

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so the data load and the proxy's address are set
    ''' again before every test.
    ''' </summary>
    Public Sub New()
        DocGenTests.LoadData()
        ' The runs point the add-in's setting at the stand-in; here the test points the proxy.
        frmToolbar._objQPackWebService = New QPackServ.QPackServ() With {.Url = ServiceUrl}
    End Sub

    <Fact>
    Public Sub TreeFromTheServiceAndApplyFillsTheObjectBox()
        Using toolbar As New frmToolbar
            toolbar.Show()
            toolbar.txtObject.Text = "20"
            toolbar.cmdTree.PerformClick()
            ' cmdTree opens the tree form itself, so the test finds it among the open forms;
            ' Single also fails if more than one tree form is open.
            Dim tree As frmTree = Application.OpenForms.OfType(Of frmTree)().Single()
            Dim root As TreeNode = tree.trvItems.Nodes.Cast(Of TreeNode)().Single()
            Assert.Equal("Product", root.Text)
            ' Object 20 comes back as the single root Product, with Login and Logout beneath it in
            ' that order.
            Assert.Equal({"Login", "Logout"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal({"Password", "Token"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' Token, the second child of Login, is selected; OK then writes its object number, 23,
            ' into the toolbar's object box.
            tree.trvItems.SelectedNode = root.Nodes(0).Nodes(1)
            tree.cmdOK.PerformClick()
            Assert.Equal("23", toolbar.txtObject.Text)
            ' The tree form is not owned by the Using block, so it is disposed here.
            tree.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub SettingsUpdateAsksTheTypedAddressAndOkKeepsIt()
        Dim proxy As QPackServ.QPackServ = frmToolbar._objQPackWebService
        Using settings As New frmWSettings
            settings.Show()
            settings.objWebService = proxy
            settings.txtWebServiceUrl.Text = "http://127.0.0.1:1/QPackServ.asmx"
            settings.Update_Button.PerformClick()
            ' The test relies on nothing listening on port 1 of the loopback address, so the
            ' update shows a refused connection in the label.
            Assert.Contains("refused", settings.Label_Version.Text, StringComparison.OrdinalIgnoreCase)
            settings.txtWebServiceUrl.Text = ServiceUrl
            settings.Update_Button.PerformClick()
            Assert.StartsWith("Note! QPackServ stand-in ", settings.Label_Version.Text)
        End Using
        Dim typed As String = ""
        Using toolbar As New frmToolbar
            toolbar.Show()
            proxy.Url = "http://127.0.0.1:1/old.asmx"
            TestForms.ClickWhenShown("OK", Sub(form)
                                               Dim box As Control = form.Controls.Find("txtWebServiceUrl", True).Single()
                                               typed = box.Text
                                               box.Text = ServiceUrl
                                           End Sub)
            toolbar.cmdSettings.PerformClick()
        End Using
        ' So the dialog showed the proxy's old address, and after OK the proxy keeps the one typed
        ' in.
        Assert.Equal("http://127.0.0.1:1/old.asmx", typed)
        Assert.Equal(ServiceUrl, proxy.Url)
    End Sub

    <Fact>
    Public Sub ErrorFileAndBalloonTipWriteTheLog()
        Dim path As String = IO.Path.GetTempFileName()
        ' GetTempFileName has already created the file empty; Start_Error_File must still return
        ' True for it.
        Assert.True(Start_Error_File(path, True))
        Using form As New Form
            AddErrorHandlerWithTip(form, "Fail to load", "QPack Tree", ToolTipIcon.Error, 100, New Exception("Access denied"))
        End Using
        Dim lines As String() = IO.File.ReadAllLines(path)
        Assert.StartsWith("$Log file start at ", lines(0))
        Assert.Matches("^\$Version \d+\.\d+\.\d+\.\d\d+$", lines(1))
        Assert.Matches("^\[.*\]" & vbTab & "QPACK TREE$", lines(3))
        ' The message text and then the exception's message follow the "Message: " line.
        Assert.Equal({"Message: ", "Fail to load", "Access denied"}, lines.Skip(4).Take(3))
        Assert.Contains("Source: ", lines)
    End Sub
End Class
