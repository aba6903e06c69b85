Imports EvlaTro

''' <summary>
''' Every input comes from request headers, and each reply is plain text written to the response.
''' </summary>
Public Class HandleObject : Inherits System.Web.UI.Page

    ' Page_Load is wired with Handles, and the .ashx directive can't turn AutoEventWireup off.
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any statement that fails is skipped and execution continues. A missing numeric header
        ' converts to 0.
        On Error Resume Next
        ' A negative Expires marks the reply as already expired, so the browser fetches it again
        ' each time.
        Response.Expires = -1000

        Dim objQpack As EvlaTro.QPackAPI = New EvlaTro.QPackAPI
        Dim Lock As Boolean
        Dim Result As Integer
        Dim uID As Integer = Request.Headers("UserID")
        Dim DocID As Integer = Request.Headers("ID")
        Dim DocVsn As Integer = Request.Headers("Version")
        Dim DocGuid As String = ""
        Dim i As Integer = 0
        Dim Sec As String = ""
        Dim Trace As String = ""

        ' An action that matches no case writes nothing.
        Select Case Request.Headers("action")
            Case "Status"
                Lock = objQpack.isObjectLock(uID, DocID)
                Response.Write(Lock & "|" & DocGuid)

            Case "Lock"
                Lock = objQpack.LockObject(DocID, uID, Trace)
                Response.Write(Lock)

            Case "GetField"
                Dim rValue As String = ""
                Dim rFieldName As String = Request.Headers("Field")
                rValue = objQpack.getField(DocID, rFieldName)
                ' Lock is not set in this branch, so the reply starts with "False|".
                Response.Write(Lock & "|" & rValue)

            Case "Save"
                Dim Fields As Integer = Request.Headers("Fields")

                ' The loop includes both ends, so Fields = 2 reads Field0, Field1 and Field2. Each
                ' value is preceded by the separator, which makes Sec begin with one.
                For i = 0 To Fields
                    Sec = Sec & "!!N$ew_Sp$lit!!" & Request.Headers("Field" & i)
                Next
                Lock = objQpack.SaveObject(DocID, uID, Sec)
                Response.Write(Lock)

            Case "Unlock"
                Dim Fields As Integer = Request.Headers("Fields")
                ' Sec is built the same way as for Save.
                For i = 0 To Fields
                    Sec = Sec & "!!N$ew_Sp$lit!!" & Request.Headers("Field" & i)
                Next
                Lock = objQpack.Unlock(DocID, uID, Sec, Trace)
                Response.Write(Lock)

            Case "UserID"
                Dim Name As String = ""
                Dim pass As String = ""
                Name = Request.Headers("n_user")
                pass = Request.Headers("n_pass")
                Response.Write(Result)

        End Select
    End Sub
End Class
