' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library): the twips
' helpers, SetCancel/SetDefault, MouseButtonConstants and the ButtonArray members that frmERR calls.
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Enum MouseButtonConstants
        LeftButton = 1
    End Enum

    Public Module TwipsAndButtons
        ' 1440 twips make an inch, so at 96 dpi one pixel is 15 twips.
        Private ReadOnly DpiX As Single = ScreenDpi(True)
        Private ReadOnly DpiY As Single = ScreenDpi(False)

        Private Function ScreenDpi(ByVal horizontal As Boolean) As Single
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                Return If(horizontal, g.DpiX, g.DpiY)
            End Using
        End Function

        Public Function TwipsPerPixelX() As Single
            Return 1440.0F / DpiX
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440.0F / DpiY
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / TwipsPerPixelY()
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixelY()
        End Function

        ' Makes the button the one that Esc presses on its form.
        Public Sub SetCancel(ByVal btn As Button, ByVal Value As Boolean)
            Dim frm As Form = btn.FindForm()
            If Value Then frm.CancelButton = btn Else If frm.CancelButton Is btn Then frm.CancelButton = Nothing
        End Sub

        ' Makes the button the one that Enter presses on its form.
        Public Sub SetDefault(ByVal btn As Button, ByVal Value As Boolean)
            Dim frm As Form = btn.FindForm()
            If Value Then frm.AcceptButton = btn Else If frm.AcceptButton Is btn Then frm.AcceptButton = Nothing
        End Sub
    End Module

    ' A control array of buttons: members are registered by index, more are loaded as copies of
    ' the first, and a click on any of them raises the array's Click with that button as sender.
    Public Class ButtonArray
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly mButtons As New SortedDictionary(Of Short, Button)

        Public Event Click As EventHandler

        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub SetIndex(ByVal btn As Button, ByVal Index As Short)
            mButtons(Index) = btn
            AddHandler btn.Click, AddressOf OnButtonClick
        End Sub

        Public Function GetIndex(ByVal btn As Object) As Short
            For Each pair As KeyValuePair(Of Short, Button) In mButtons
                If pair.Value Is btn Then Return pair.Key
            Next
            Return -1
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Short) As Button
            Get
                Return mButtons(Index)
            End Get
        End Property

        ' Creates a new, hidden member beside the first one, as VB6's Load did.
        Public Sub Load(ByVal Index As Short)
            If mButtons.ContainsKey(Index) Then Throw New ArgumentException("Object already loaded: " & Index)
            Dim first As Button = mButtons.Values.First()
            Dim btn As New Button With {.Size = first.Size, .Location = first.Location, .Font = first.Font, .Visible = False}
            first.Parent.Controls.Add(btn)
            SetIndex(btn, Index)
        End Sub

        Public Function UBound() As Short
            Return mButtons.Keys.Max()
        End Function

        ' Removes a member that Load created, as VB6's Unload did.
        Public Sub Unload(ByVal Index As Short)
            Dim btn As Button = mButtons(Index)
            mButtons.Remove(Index)
            btn.Parent.Controls.Remove(btn)
            btn.Dispose()
        End Sub

        Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub
    End Class

End Namespace
