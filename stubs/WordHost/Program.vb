' Stand-in for Microsoft Word, the add-in's host: a plain window that, when it opens, creates the
' add-in's start class and starts it, as Word does when it loads the add-in. Closing it ends the run.
Imports System.Windows.Forms

Module Program
    <STAThread>
    Sub Main()
        Dim word As New Form With {.Text = "Word (stand-in)", .Width = 640, .Height = 400}
        AddHandler word.Shown, Sub() Call New QPackAddInOffice200x.Connect().Start()
        Application.Run(word)
    End Sub
End Module
