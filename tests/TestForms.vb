Imports System.Windows.Forms

''' <summary>
''' Clicks for the user in a dialog shown modally, under Xvfb.
''' </summary>
Public Module TestForms
    ''' <summary>Once a form is up, hands it to look and then clicks its button captioned click.</summary>
    Public Sub ClickWhenShown(ByVal click As String, ByVal look As Action(Of Form))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms
                                       If form.Visible AndAlso form.Modal Then
                                           timer.Stop()
                                           look(form)
                                           Controls(Of Button)(form).First(Function(b) b.Text = click).PerformClick()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Every control of type T on the form, at any depth.</summary>
    Public Function Controls(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) Controls(Of T)(c).Concat(If(TypeOf c Is T, {CType(c, T)}, {})))
    End Function
End Module
