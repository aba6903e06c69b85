''' <summary>
''' The add-in's toolbar: the values that GetTree takes, a button that opens the product tree,
''' whose Apply puts the picked object's number into the object box, and a button that opens the
''' web-service settings.
''' </summary>
Public Class frmToolbar
    Inherits Form

    ''' <summary>The proxy of the web service, which the start class creates.</summary>
    Public Shared _objQPackWebService As QPackServ.QPackServ

    Friend WithEvents txtUser As New TextBox
    Friend WithEvents txtPassword As New TextBox With {.UseSystemPasswordChar = True}
    ''' <summary>
    ''' Version, Levels and Entity start at 1, 3 and 0, and GetTree receives these values unless the
    ''' user edits them.
    ''' </summary>
    Friend WithEvents txtVersion As New TextBox With {.Text = "1"}
    Friend WithEvents txtObject As New TextBox
    Friend WithEvents txtLevel As New TextBox With {.Text = "3"}
    Friend WithEvents txtEntity As New TextBox With {.Text = "0"}
    Friend WithEvents cmdTree As New Button With {.Text = "Tree...", .AutoSize = True}
    Friend WithEvents cmdSettings As New Button With {.Text = "Web service...", .AutoSize = True}

    Public Sub New()
        Text = "QPack"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Dim bar As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        Dim captions() As String = {"User", "Password", "Version", "Object", "Levels", "Entity"}
        ' This array is paired by index with captions, so both arrays must keep the same length
        ' and order. Otherwise labels land beside the wrong boxes, and a shorter captions array
        ' throws IndexOutOfRangeException.
        Dim boxes() As TextBox = {txtUser, txtPassword, txtVersion, txtObject, txtLevel, txtEntity}
        For i As Integer = 0 To boxes.Length - 1
            bar.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Anchor = AnchorStyles.Left})
            boxes(i).Width = 60
            bar.Controls.Add(boxes(i))
        Next
        bar.Controls.Add(cmdTree)
        bar.Controls.Add(cmdSettings)
        Controls.Add(bar)
    End Sub

    Private Sub cmdTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTree.Click
        Dim tree As New frmTree
        tree.TextBoxObject = txtObject
        ' The tree window opens before the call, so it stays open even when GetTree throws.
        tree.Show(Me)
        Try
            ' Val reads the leading number of the text and gives 0 for empty or non-numeric text,
            ' so "12abc" gives 12. CLng then rounds to even, so "2.5" becomes 2.
            tree.GetTree(txtUser.Text, txtPassword.Text, CLng(Val(txtVersion.Text)), CLng(Val(txtObject.Text)), CLng(Val(txtLevel.Text)), CLng(Val(txtEntity.Text)))
        Catch ex As Exception
            AddErrorHandlerWithTip(tree, "Fail to load the product tree", "QPack Tree", ToolTipIcon.Error, 10000, ex)
        End Try
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSettings.Click
        Using settings As New frmWSettings
            settings.objWebService = _objQPackWebService
            ' Connect.Start must have set the shared proxy first, or this line throws
            ' NullReferenceException.
            settings.txtWebServiceUrl.Text = _objQPackWebService.Url
            ' Cancel leaves the Url unchanged, and the box is read here before Using disposes the
            ' dialog.
            If settings.ShowDialog(Me) = DialogResult.OK Then _objQPackWebService.Url = settings.txtWebServiceUrl.Text
        End Using
    End Sub
End Class
