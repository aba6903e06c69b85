Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.SessionState
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Generates a user's document in two passes, driven by an Application-state slot keyed by the
''' UserID parameter. On the first request the slot is empty, so the page sends a one-second Refresh
''' header, flushes a wait screen, generates the HTML, saves it under the Users folder and stores
''' its relative path in the slot. The browser's refresh then finds the path, empties the slot and
''' is redirected to the saved file. Errors from either pass are shown by the page's error handler.
''' </summary>
Public Class _Preview
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Flushing sends the wait screen to the browser at once, before the slow generation in
    ''' Page_Load begins.
    ''' </summary>
    Protected Sub WriteWaitScr()

        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""><span style=""FONT-SIZE: 18pt; FONT-FAMILY: Arial"">QPack Document</span></p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""><asp:Label ID=""Label1"" runat=""server"" BackColor=""#336699"" BorderStyle=""None""  Height=""3px"" Width=""201px""></asp:Label></p><p align=""center"" > &nbsp;</p><p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""><span style=""FONT-SIZE: 13.5pt; COLOR: #3283bb; FONT-FAMILY: Arial"">In Progress</span></p><p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""><img alt=""Processing"" src=""Resources/image002.gif"" style=""width: 52px; height: 52px"" /></p><p align=""center"" > &nbsp;</p><p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""><span style=""FONT-SIZE: 9pt; COLOR: #333333; FONT-FAMILY: Arial"">The page you requested may take a few moments to</span></p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""> <span style=""FONT-SIZE: 9pt; COLOR: #333333; FONT-FAMILY: Arial"">appear. Please wait.</span></p>")
        Response.Flush()
    End Sub

    ''' <summary>
    ''' Shows the innermost exception's message and stack trace, HTML-encoded, and clears the error
    ''' so the default ASP.NET error page is not shown.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Error
        Dim objErr As Exception
        Dim strError As String

        ' Obtain the properties of the error.
        objErr = Server.GetLastError().GetBaseException()
        ' Compose an error message to notify the user.
        strError = "<b>Error Caught in Document Generator</b><hr><br><br>" + "<b>Error in: </b>" + Server.HtmlEncode(Request.Url.ToString()) + "<br>" + "<b>Error Message: </b>" + Server.HtmlEncode(objErr.Message.ToString()) + "<br><b>Stack Trace:</b><br>" + Server.HtmlEncode(CStr(objErr.StackTrace))
        Response.Write(strError)
        Server.ClearError()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '----------------------------------------
        'Process
        'Generate document
        '----------------------------------------
        Dim HTML As String
        Dim intUserID As Integer
        Dim blnIn As Boolean

        HTML = ""
        intUserID = 0
        blnIn = False

        Dim strDocName As String
        ' A 17-digit stamp running from the year down to milliseconds, used to give each generated
        ' file its own name.
        strDocName = Now.ToString("yyyyMMddHHmmssfff")
        ' Each user has a slot of their own, so a document goes only to the user it was made for.
        Dim sFileSlot As String = "file" & Request("UserID")

        Try

            Dim cok As New System.Web.HttpCookie("QPackUserID")

            Response.Cookies.Remove("QPackUserID")
            cok.Value = Request("UserID")
            cok.Expires = DateTime.Now.AddYears(1)
            Response.Cookies.Add(cok)

            ' A non-empty slot means a document from an earlier pass is ready; clearing it before
            ' the redirect makes the next request generate a new document.
            If Not String.IsNullOrEmpty(CStr(Application.Item(sFileSlot))) Then
                Dim tmp_URL As String
                tmp_URL = CStr(Application.Item(sFileSlot))
                Application.Item(sFileSlot) = String.Empty
                Response.Redirect(tmp_URL, True)
            End If

            Dim QpackDoc As New QpackDocGen.cDocGenMain()
            If String.IsNullOrEmpty(Request("UserID")) Then
                Throw New Exception("User id is not valid")
            End If

            blnIn = Int32.TryParse(Request("UserID"), intUserID)

            ' TryParse sets the value to 0 when it fails, so text such as "abc" is rejected here
            ' while "0" parses and passes.
            If Not blnIn And intUserID = 0 Then
                Throw New Exception("User id is not valid")
            End If

            ' The one-second refresh brings the browser back to this page, where the slot filled
            ' at the end of this pass triggers the redirect; the slot is emptied first, so a
            ' refresh that arrives during generation finds it empty and generates again.
            Response.AddHeader("Refresh", 1)
            Application.Item(sFileSlot) = String.Empty
            WriteWaitScr()
            Dim strUserFolderName As String
            strUserFolderName = ""
            HTML = QpackDoc.GenerateDoc(intUserID, strUserFolderName)


            'Creates the user folder
            If System.IO.Directory.Exists(Request.PhysicalApplicationPath & "\Users\" & strUserFolderName) = False Then
                'Creating the directory
                System.IO.Directory.CreateDirectory(Request.PhysicalApplicationPath & "\Users\" & strUserFolderName)

            End If

            [System].IO.File.WriteAllText(Request.PhysicalApplicationPath & "\Users\" & strUserFolderName & "\QPackDoc" & strDocName & ".Html", HTML, [System].Text.Encoding.UTF8)

            ' Stored relative to the application folder, and the next pass redirects to it as it
            ' stands.
            Application.Item(sFileSlot) = "Users\" & strUserFolderName & "\QPackDoc" & strDocName & ".Html"

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
