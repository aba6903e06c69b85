''' <summary>
''' A dialog for checking a web service address: Update points the shared service object at the
''' typed URL, calls About and shows the answer or error in Label_Version, then puts the old URL
''' back. The caller must assign objWebService before Update is clicked. Editing the text hides the
''' last result, and OK or Cancel close the dialog with a matching DialogResult.
''' </summary>
Public Class frmWSettings

    '-----[Richiamo della webservice]-----
    Public objWebService As QPackAddInOffice200x.QPackServ.QPackServ

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmWSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BringToFront()
    End Sub

    Private Sub Update_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        Dim sTmp As String
        ' The current URL is saved so that the test leaves the service object pointing where it
        ' was.
        sTmp = objWebService.Url
        Label_Version.Text = ""
        Label_Version.Visible = False
        Try
            If String.IsNullOrEmpty(txtWebServiceUrl.Text) Then Throw New Exception("WebService path is blank")
            objWebService.Url = txtWebServiceUrl.Text
            Label_Version.Text = "Note! " & objWebService.About()
        Catch ex As Web.Services.Protocols.SoapException
            Label_Version.Text = "The WebService is not compatible with the ""Word Add-In"""
        Catch ex As Exception
            Label_Version.Text = ex.Message
        Finally
            ' The restore runs whether About succeeded or threw.
            objWebService.Url = sTmp
            Label_Version.Visible = True
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWebServiceUrl.TextChanged
        ' Clearing on every edit keeps a shown result from describing a URL that is no longer
        ' typed.
        Label_Version.Text = ""
        Label_Version.Visible = False
    End Sub
End Class
