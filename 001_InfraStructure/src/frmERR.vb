' Builds and shows a modal message box whose buttons come from the caption strings passed in, and
' returns a MsgBoxResult for the button clicked. CustomMessageBox sizes the label and form from
' measured text, removes Close from the system menu, lays out a control array of buttons, then
' blocks in ShowDialog. The click handler stores the result in ClickedButton and closes the form,
' and CustomMessageBox returns that value once ShowDialog ends. A "Show Details>>" caption instead
' toggles a taller form that shows tvMain. Option Compare Text makes every caption comparison here
' case-insensitive, so "cancel" matches "Cancel".
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmERR
    Inherits System.Windows.Forms.Form
	
	' See also Microsoft Article ID: Q187630
	'   "How To Remove the Close Button from the Title Bar" for an
	'   example of this API - SendMessage to a forms Hwnd.
	
	Private Declare Function LoadStandardIcon Lib "user32"  Alias "LoadIconA"(ByVal hInstance As Integer, ByVal lpIconNum As CMBStandardIconEnum) As Integer
	Private Declare Function DrawIcon Lib "user32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal hIcon As Integer) As Integer
	Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer
	Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
	
	''' <summary>
	''' System-menu command ID for Close; MF_BYCOMMAND makes RemoveMenu treat it as a command ID
	''' rather than a menu position.
	''' </summary>
	Private Const SC_CLOSE As Integer = &HF060
	Private Const MF_BYCOMMAND As Integer = &H0
	Private Const MaxMsgBoxWidth As Integer = 500
	Private Const MaxMsgBoxHeight As Integer = 300
	Private Const MinButtonWidth As Integer = 75
	
	''' <summary>
	''' Written by cmdButton_Click before the form closes and read by CustomMessageBox after
	''' ShowDialog returns.
	''' </summary>
	Private ClickedButton As MsgBoxResult
	''' <summary>
	''' Handle from LoadIconA with hInstance 0, which loads a system icon; it is cleared to 0 once
	''' the dialog closes.
	''' </summary>
	Private hIcon As Integer
	''' <summary>
	''' Kept so the MouseDown handler can see which icon this box was opened with.
	''' </summary>
	Private mImg As CMBStandardIconEnum
	
	''' <summary>
	''' UBound of an empty ParamArray is -1, so zero captions or more than six skip the whole body
	''' and return the default value 0 without showing anything.
	''' </summary>
	Public Function CustomMessageBox(ByRef Prompt As String, ByRef img As CMBStandardIconEnum, ByRef Title As String, ParamArray ButtonCaptions() As Object) As MsgBoxResult
		
		Dim C As Object
		
		Dim Temp As Integer
		
		Dim Width As Integer
		Dim ButtonWidth As Integer
		
		Dim lSysMenu As Integer
		
		Dim Idx As Integer
		
		Dim lhWnd As Integer
		
		mImg = img
		
		If UBound(ButtonCaptions) < 0 Then
			'Do nothing
		ElseIf UBound(ButtonCaptions) > 5 Then 
            'show too many buttons specified.. do nothing
		Else
			
			If Len(Title) = 0 Then
				Me.Text = My.Application.Info.Title
			Else
				Me.Text = Title
			End If
			
			For	Each C In ButtonCaptions
				' The widest caption sets one shared button width, measured in the first button's
				' font.
				ButtonWidth = Math.Max(ButtonWidth, System.Windows.Forms.TextRenderer.MeasureText(CStr(C), cmdButton.Item(0).Font).Width)
			Next C
			Width = System.Windows.Forms.TextRenderer.MeasureText(Prompt, lblCaption.Font).Width
			
			ButtonWidth = ButtonWidth + 10
			If ButtonWidth < MinButtonWidth Then
				ButtonWidth = MinButtonWidth
			End If
			' Halves the width until the row, (ButtonWidth + 20) per button, fits in 500; six
			' 75-wide buttons take 95 * 6 = 570, so they are halved once.
			Do While ((ButtonWidth + 20) * (UBound(ButtonCaptions) + 1)) > MaxMsgBoxWidth
				
				ButtonWidth = ButtonWidth / 2
				
			Loop 
			
			cmdButton.Item(0).Width = ButtonWidth
			
			With lblCaption
				.AutoSize = False
				' Without an icon the label starts 10 pixels in; with one it starts at 52 to leave
				' room for the 32-pixel icon. The form takes the wider of text plus margin and the
				' button row, capped at 500. For example, 300-pixel text, no icon and two 75-wide
				' buttons give a row of 95 * 2 = 190; since 320 > 190, the form is 320 wide and
				' the label 300.
				If img = CMBStandardIconEnum.IDI_NONE Then
					.Left = 10
					If Width + 20 > MaxMsgBoxWidth Then
						.Width = 480
						' The twips round trip amounts to setting the width in pixels.
						Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * MaxMsgBoxWidth))
					Else
						If Width + 20 > (ButtonWidth + 20) * (UBound(ButtonCaptions) + 1) Then
							Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * (Width + 20)))
							.Width = Width
						Else
							Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * ((ButtonWidth + 20) * (UBound(ButtonCaptions) + 1))))
							.Width = ((ButtonWidth + 20) * (UBound(ButtonCaptions) + 1)) - 20
						End If
					End If
				Else
					.Left = 52
					If Width + 62 > MaxMsgBoxWidth Then
						.Width = 438
						Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * MaxMsgBoxWidth))
					Else
						If Width + 62 > (ButtonWidth + 20) * (UBound(ButtonCaptions) + 1) Then
							Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * (Width + 62)))
							.Width = Width
							.Top = 16
						Else
							Me.Width = VB6.TwipsToPixelsX((VB6.TwipsPerPixelX * ((ButtonWidth + 20) * (UBound(ButtonCaptions) + 1))))
							.Width = ((ButtonWidth + 20) * (UBound(ButtonCaptions) + 1)) - 62
							.Top = 16
						End If
					End If
				End If
			End With
			
			lblCaption.Text = Prompt
			
			' A one-line prompt beside an icon puts the buttons at 52, below the icon, rather than
			' under the label.
			If lblCaption.Height < 32 And Not img = CMBStandardIconEnum.IDI_NONE Then
				cmdButton.Item(0).Top = 52
				' Setting Height to 0 and reading it back gives the smallest height the form
				' keeps. The content height is then added to that base.
				Me.Height = 0
				Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + ((VB6.TwipsPerPixelY * (cmdButton.Item(0).Height + 62))))
			Else
				cmdButton.Item(0).Top = lblCaption.Top + lblCaption.Height + 10
				Me.Height = 0
				Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + ((VB6.TwipsPerPixelY * (cmdButton.Item(0).Height + lblCaption.Height + 30))))
			End If
			
			If Not img = CMBStandardIconEnum.IDI_NONE Then hIcon = LoadStandardIcon(0, img)
			
			lhWnd = Me.Handle.ToInt32
			
			lSysMenu = GetSystemMenu(lhWnd, 0)
			' disable the close button
			Call RemoveMenu(lSysMenu, SC_CLOSE, MF_BYCOMMAND)
			
			' Buttons loaded by an earlier call on this form are unloaded, so each index is loaded again.
			For Idx = cmdButton.UBound To 1 Step -1
				cmdButton.Unload(Idx)
			Next Idx
			Idx = 0
			For	Each C In ButtonCaptions
				If Idx = 0 Then
					' For the first button the count term equals the number of buttons, so the row
					' is centred. For example, a client width of 400 and three 80-wide buttons
					' give 200 - 120 = 80.
					cmdButton.Item(Idx).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) / 2 - ((UBound(ButtonCaptions) - Idx + 1) * VB6.PixelsToTwipsX(cmdButton.Item(Idx).Width) / 2))
					cmdButton.Item(Idx).Text = CStr(C)
					If UBound(ButtonCaptions) = 0 Then
						cmdButton.Item(Idx).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) / 2 - VB6.PixelsToTwipsX(cmdButton.Item(Idx).Width) / 2)
					End If
				Else
					cmdButton.Load((Idx))
					cmdButton.Item(Idx).Text = CStr(C)
					' Each later button starts where the previous one ends, with no gap, and
					' copies its top, width and height.
					cmdButton.Item(Idx).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdButton.Item(Idx - 1).Width) + VB6.PixelsToTwipsX(cmdButton.Item(Idx - 1).Left))
					cmdButton.Item(Idx).Top = cmdButton.Item(Idx - 1).Top
					cmdButton.Item(Idx).Width = cmdButton.Item(Idx - 1).Width
					cmdButton.Item(Idx).Height = cmdButton.Item(Idx - 1).Height
					' Cancel and default roles are assigned only to buttons after the first, since
					' this code runs only for Idx above 0.
					If C = "Cancel" Then
						VB6.SetCancel(cmdButton.Item(Idx), True)
					End If
					If C = "Ok" Or C = "Yes" Then
						VB6.SetDefault(cmdButton.Item(Idx), True)
					End If
					cmdButton.Item(Idx).Visible = True
					If cmdButton.Item(Idx).Text = "Show Details>>" Then
						' A "Show Details>>" button is moved flush with the right edge, and Temp
						' keeps its width in twips.
						Temp = VB6.PixelsToTwipsX(cmdButton.Item(Idx).Width)
						cmdButton.Item(Idx).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - Temp)
					End If
				End If
				Idx = Idx + 1
				
			Next C
			
			If LANGUAGE = 1 Then
				lblCaption.RightToLeft = System.Windows.Forms.RightToLeft.Yes
				Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
				' The right-to-left form keeps left-to-right coordinates here, so the value is where the label ends.
				lblCaption.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - Temp) - 2) - lblCaption.Width
			End If
			
			' Reset before showing so a result can only come from this call's click.
			ClickedButton = 0
			Me.ShowDialog()
			hIcon = 0
			
			CustomMessageBox = ClickedButton
		End If
	End Function
	
	Private Sub cmdButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdButton.Click
		Dim Index As Short = cmdButton.GetIndex(eventSender)
		Dim Temp As String
        Dim curh As Short
		
		' The button is recognised by its caption, not its index. Any caption not listed returns
		' Cancel and closes the form.
		Temp = cmdButton.Item(Index).Text
		' curh is in twips, so the 3000 below is in twips too. Show and Hide add and remove the
		' same amount.
		curh = VB6.PixelsToTwipsY(Me.Height)
        Select Case Temp
            Case "Ok"
                ClickedButton = MsgBoxResult.Ok
                Me.Close()
            Case "Cancel"
                ClickedButton = MsgBoxResult.Cancel
                Me.Close()
            Case "Yes"
                ClickedButton = MsgBoxResult.Yes
                Me.Close()
            Case "No"
                ClickedButton = MsgBoxResult.No
                Me.Close()
            Case "Ignore"
                ClickedButton = MsgBoxResult.Ignore
                Me.Close()
            Case "Retry"
                ClickedButton = MsgBoxResult.Retry
                Me.Close()
            Case "Show Details>>"
                cmdButton.Item(Index).Text = "Hide Details<<"
                Me.Height = VB6.TwipsToPixelsY(curh + 3000)
                ' tvMain is pinned 50 twips above the bottom of the client area, with 25-twip
                ' margins on each side.
                tvMain.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(tvMain.Height) - 50)
                tvMain.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 50)
                tvMain.Left = VB6.TwipsToPixelsX(25)
            Case "Hide Details<<"
                cmdButton.Item(Index).Text = "Show Details>>"
                Me.Height = VB6.TwipsToPixelsY(curh - 3000)
            Case Else
                ClickedButton = MsgBoxResult.Cancel
                Me.Close()
        End Select
    End Sub


    Private Sub frmERR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Integer division turns MouseButtons.Left (&H100000) into 1. It also turns the Shift and
        ' Control modifier flags into 1 and 2, so 3 means both keys are held.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim MsgBoxStyle As MsgBoxStyle
        ' On a left click with Shift and Control held, the icon of this box is mapped to the
        ' matching MsgBoxStyle.
        If Button = VB6.MouseButtonConstants.LeftButton And Shift = 3 Then
            Select Case mImg
                Case CMBStandardIconEnum.IDI_ASTERISK
                    MsgBoxStyle = MsgBoxStyle.Information
                Case CMBStandardIconEnum.IDI_EXCLAMATION
                    MsgBoxStyle = MsgBoxStyle.Exclamation
                Case CMBStandardIconEnum.IDI_HAND
                    MsgBoxStyle = MsgBoxStyle.Critical
                Case CMBStandardIconEnum.IDI_NONE
                    MsgBoxStyle = MsgBoxStyle.OKOnly
                Case CMBStandardIconEnum.IDI_QUESTION
                    MsgBoxStyle = MsgBoxStyle.Question
                Case Else
                    MsgBoxStyle = MsgBoxStyle.OKOnly
            End Select
        End If
    End Sub
	
    Private Sub frmERR_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If hIcon Then
        End If
    End Sub
End Class
