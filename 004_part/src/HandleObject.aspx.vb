Imports System.Data.Common
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.SessionState
Imports Microsoft.VisualBasic
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Security.Principal
Imports System.Web.UI.WebControls

''' <summary>
''' Handles object requests whose parameters all come as HTTP headers: UserID, ID and Version are
''' read first, then the action header selects one QPackAPI call and its result is written back as
''' plain text. Status and GetField reply with a Boolean, a pipe and a text value, while Save and
''' Unlock first join numbered Field headers into one delimited string.
''' </summary>
Public Class HandleObject
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any failing conversion or QPackAPI call is skipped and the next line runs, so the client
        ' gets whatever output was written before the failure.
        On Error Resume Next
        'Process
        '        Set Response header to stop caching
        '----------------------------------------
        Response.Expires = -1000

        Dim strFields As String
        Dim lngField As Integer
        Dim blnResult As Boolean
        Dim strNewText As String


        Dim oQPack As EvlaTro.QPackAPI
        Dim lngUserID As Integer
        Dim lngID As Integer
        Dim lngVersion As Integer
        oQPack = New EvlaTro.QPackAPI

        lngUserID = Request.Headers.Item("UserID")
        lngID = Request.Headers.Item("ID")
        lngVersion = Request.Headers.Item("Version")


        strNewText = ""
        lngField = 0
        strFields = ""
        Select Case Request.Headers.Item("action")
            Case "Status"
                blnResult = oQPack.isObjectLock(lngUserID, lngID)
                Response.Write(blnResult & "|" & strNewText)

            Case "Lock"
                blnResult = oQPack.LockObject(lngID, lngUserID, strNewText)
                Response.Write(blnResult)

            Case "GetField"
                Dim strField As String
                Dim strReturn As String
                strReturn = ""
                strField = Request.Headers.Item("Field")
                strReturn = oQPack.getField(lngID, strField)
                Response.Write(blnResult & "|" & strReturn)

            Case "Save"
                Dim lngFields As Integer
                lngFields = Request.Headers.Item("Fields")

                ' The loop bound is inclusive and every value is prefixed by the separator: Fields
                ' = 2 reads Field0, Field1 and Field2, giving a string that starts with the
                ' separator and holds three values.
                For lngField = 0 To lngFields
                    strFields = strFields & "!!N$ew_Sp$lit!!" & Request.Headers.Item("Field" & lngField)
                Next
                blnResult = oQPack.SaveObject(lngID, lngUserID, strFields)
                Response.Write(blnResult)

            Case "Unlock"
                Dim lngFields As Integer
                lngFields = Request.Headers.Item("Fields")

                For lngField = 0 To lngFields
                    strFields = strFields & "!!N$ew_Sp$lit!!" & Request.Headers.Item("Field" & lngField)
                Next
                blnResult = oQPack.Unlock(lngID, lngUserID, strFields, strNewText)
                Response.Write(blnResult)

            Case "UserID"
                Dim strUser As String
                Dim strPass As String

                'get data
                strUser = ""
                strPass = ""
                strUser = Request.Headers.Item("n_user")
                strPass = Request.Headers.Item("n_pass")

                Response.Write(lngUserID)

        End Select

    End Sub
End Class
