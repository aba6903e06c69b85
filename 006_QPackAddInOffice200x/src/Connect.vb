''' <summary>
''' The add-in's start class: the host creates it and calls Start when it loads the add-in.
''' </summary>
Public Class Connect

    Public Sub Start()
        frmToolbar._objQPackWebService = New QPackServ.QPackServ()
        Start_Error_File(IO.Path.Combine(My.Application.Info.DirectoryPath, "QPackAddIn.log"))
        Call New frmToolbar().Show()
    End Sub

End Class
