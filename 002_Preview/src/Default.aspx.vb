Imports System.IO
Imports System.Web
Imports QpackDocGen
Imports EvlaTro

Partial Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub WriteWaitScr()
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center"">")
        Response.Write("<span style=""FONT-SIZE: 18pt; FONT-FAMILY: Arial"">QPack Document</span></p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center"">")
        Response.Write("<asp:Label ID=""Label1"" runat=""server"" BackColor=""#336699"" BorderStyle=""None""  Height=""3px"" Width=""201px""></asp:Label></p>")
        Response.Write("<p align=""center"" > &nbsp;</p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center"">")
        Response.Write("<span style=""FONT-SIZE: 13.5pt; COLOR: #3283bb; FONT-FAMILY: Arial"">In Progress</span></p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center"">")
        Response.Write("<img alt=""Processing"" src=""Resources/image002.gif"" ")
        Response.Write("style=""width: 52px; height: 52px"" /></p>")
        Response.Write("<p align=""center"" > &nbsp;</p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center"">")
        Response.Write("<span style=""FONT-SIZE: 9pt; COLOR: #333333; FONT-FAMILY: Arial"">The page you requested may take a few moments to</span></p>")
        Response.Write("<p align=""center"" class=""MsoNormal"" dir=""ltr"" style=""DIRECTION: ltr; unicode-bidi: embed; TEXT-ALIGN: center""> ")
        Response.Write("<span style=""FONT-SIZE: 9pt; COLOR: #333333; FONT-FAMILY: Arial"">appear. Please wait.</span></p>")
        ' Flushing sends the wait screen to the browser right away, while GenerateDoc is still
        ' running.
        Response.Flush()

    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error

        Dim exc As Exception

        'Get last error from the server

        exc = Server.GetLastError().GetBaseException()



        'Send information about the error

        Response.Write(("<b>Error Caught in Document Generator</b><hr><br><br>" + ("<b>Error in: </b>" _
                        + (Server.HtmlEncode(Request.Url.ToString()) + ("<br>" + ("<b>Error Message: </b>" _
                        + (Server.HtmlEncode(exc.Message.ToString()) + ("<br>" + ("<b>Stack Trace:</b><br>" _
                        + Server.HtmlEncode(exc.StackTrace.ToString()))))))))))

        'Clear the error

        Server.ClearError()

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On the first request this method generates the document and stores its path in the
        ' application slot. The Refresh header makes the browser request the same URL again a
        ' second later, and that request takes the stored path from the slot and redirects to the
        ' file.
        Dim DocName As String
        Dim DocObj As cDocGenMain
        Dim DocContents As String = ""
        Dim rID As Integer = 0
        Dim isOK As Boolean = False
        ' The yyyyMMddHHmmssfff format gives a 17-digit stamp down to the millisecond, so repeated
        ' requests from one user write different file names.
        DocName = Now.ToString("yyyyMMddHHmmssfff")
        Dim rRedirectTo As String
        Dim ck As HttpCookie
        ' Each user has a slot of their own, so a document goes only to the user it was made for.
        Dim sFileSlot As String = "file" & Request("UserID")

        Try
            ck = New HttpCookie("QPackUserID")
            ' Removing the cookie before adding it leaves a single QPackUserID cookie in the
            ' response, holding the raw UserID value for one year.
            Response.Cookies.Remove("QPackUserID")
            ck.Value = Request("UserID")
            ck.Expires = DateTime.Now.AddYears(1)
            Response.Cookies.Add(ck)
            ' A path is present only once an earlier request has finished writing the file. The
            ' slot is emptied before the redirect so the next visit starts a new generation
            ' instead of jumping to the old file.
            If Not String.IsNullOrEmpty(Application(sFileSlot)) Then
                rRedirectTo = Application(sFileSlot)
                Application.Item(sFileSlot) = String.Empty
                Response.Redirect(rRedirectTo, True)
            End If

            DocObj = New cDocGenMain

            If String.IsNullOrEmpty(Request("UserID")) Then Throw New Exception("User id is not valid")

            isOK = Integer.TryParse(Request("UserID"), rID)

            ' TryParse sets rID to 0 on failure, so this throws whenever UserID is not an integer.
            ' A UserID of "0" parses and passes.
            If isOK = False And rID = 0 Then Throw New Exception("User id is not valid")

            ' The header has to be added before WriteWaitScr, because its Flush sends the headers
            ' to the browser and no headers can be added after that.
            Response.AddHeader("Refresh", 1)
            Application.Item(sFileSlot) = String.Empty
            Call WriteWaitScr()
            Dim UserName As String = ""
            DocContents = DocObj.GenerateDoc(rID, UserName)

            ' The folder name comes from UserName as it stands after GenerateDoc returns.
            If Directory.Exists(Request.PhysicalApplicationPath + "\Users\" & UserName) = False Then
                Directory.CreateDirectory(Request.PhysicalApplicationPath + "\Users\" & UserName)
            End If
            File.WriteAllText(Request.PhysicalApplicationPath + "\Users\" & UserName + "\QPackDoc" + DocName + ".Html", DocContents, System.Text.Encoding.UTF8)
            ' The path is relative to the application root, so it can be used directly as the
            ' redirect target on the next refresh.
            Application.Item(sFileSlot) = "Users\" & UserName & "\QPackDoc" + DocName + ".Html"

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


End Class
