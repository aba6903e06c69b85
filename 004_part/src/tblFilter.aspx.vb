Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.SessionState
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports QpackDocGen

''' <summary>
''' Returns the HTML for one filter: the FID and VID request parameters are checked and parsed to
''' integers, passed to gFunctions.GetHTMLFilter, and the resulting markup is written as the whole
''' response. Any failure, including a missing or non-numeric parameter, is rethrown to the page's
''' error handler, which writes the encoded message and stack trace and ends the response.
''' </summary>
Public Class tblFilter
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Error
        Dim objErr As Exception
        Dim strError As String

        ' Obtain the properties of the error.
        objErr = Server.GetLastError().GetBaseException()
        ' Compose an error message to notify the user 
        strError = "<b>Error Caught in Page_Error event</b><hr><br><br>" + "<b>Error in: </b>" + Server.HtmlEncode(Request.Url.ToString()) + "<br>" + "<b>Error Message: </b>" + Server.HtmlEncode(objErr.Message.ToString()) + "<br><b>Stack Trace:</b><br>" + Server.HtmlEncode(CStr(objErr.StackTrace))
        Response.Write(strError)
        Server.ClearError()
        ' Ending here stops any further page output after the error text.
        Response.End()
    End Sub

    ''' <summary>
    ''' Runs at LoadComplete, after all Load handlers, so the output is written once page loading is
    ''' done.
    ''' </summary>
    Protected Sub Page_LoadComplete(sender As Object, e As EventArgs) Handles Me.LoadComplete
        Dim lngFilterID As Integer = 0
        Dim lngVersion As Integer = 0
        Dim blnParse As Boolean = False

        Try

            Dim obj As New gFunctions()

            If String.IsNullOrEmpty(Request("FID")) Then
                Throw New Exception("The filter id not found")
            End If
            If String.IsNullOrEmpty(Request("VID")) Then
                Throw New Exception("The version id not found")
            End If

            blnParse = Int32.TryParse(Request("FID"), lngFilterID)

            ' A failed parse leaves 0, so "x1" is rejected while a literal "0" passes.
            If Not blnParse And lngFilterID = 0 Then
                Throw New Exception("Filter ID is not valid")
            End If

            blnParse = Int32.TryParse(Request("VID"), lngVersion)

            If Not blnParse And lngVersion = 0 Then
                Throw New Exception("Version ID is not valid")
            End If

            Dim strHtml As String = obj.GetHTMLFilter(lngFilterID, lngVersion, True)

            Response.Write(strHtml)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
