' Stand-in for the MAPI ActiveX mail controls (AxMSMAPI): plain controls with the constructor,
' OcxState and ISupportInitialize that frmERR's designer code calls. They send no mail.
Namespace AxMSMAPI

    Public Class AxMAPIMessages
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Property OcxState As System.Windows.Forms.AxHost.State

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AxMAPISession
        Inherits AxMAPIMessages
    End Class

End Namespace
