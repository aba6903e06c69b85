<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmERR
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents tempStr As System.Windows.Forms.TextBox
	Public WithEvents _cmdButton_0 As System.Windows.Forms.Button
	Public WithEvents mpiMes As AxMSMAPI.AxMAPIMessages
	Public WithEvents mpiSes As AxMSMAPI.AxMAPISession
	Public WithEvents tvMain As System.Windows.Forms.TreeView
	Public WithEvents lblCaption As System.Windows.Forms.Label
	Public WithEvents cmdButton As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmERR))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.tempStr = New System.Windows.Forms.TextBox
		Me._cmdButton_0 = New System.Windows.Forms.Button
		Me.mpiMes = New AxMSMAPI.AxMAPIMessages
		Me.mpiSes = New AxMSMAPI.AxMAPISession
		Me.tvMain = New System.Windows.Forms.TreeView
		Me.lblCaption = New System.Windows.Forms.Label
		Me.cmdButton = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.mpiMes, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mpiSes, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdButton, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Form1"
		Me.ClientSize = New System.Drawing.Size(409, 320)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmERR"
		Me.tempStr.AutoSize = False
		Me.tempStr.Size = New System.Drawing.Size(25, 19)
		Me.tempStr.Location = New System.Drawing.Point(56, 80)
		Me.tempStr.TabIndex = 3
		Me.tempStr.Text = "Text1"
		Me.tempStr.Visible = False
		Me.tempStr.AcceptsReturn = True
		Me.tempStr.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.tempStr.BackColor = System.Drawing.SystemColors.Window
		Me.tempStr.CausesValidation = True
		Me.tempStr.Enabled = True
		Me.tempStr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.tempStr.HideSelection = True
		Me.tempStr.ReadOnly = False
		Me.tempStr.MaxLength = 0
		Me.tempStr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.tempStr.MultiLine = False
		Me.tempStr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tempStr.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.tempStr.TabStop = True
		Me.tempStr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.tempStr.Name = "tempStr"
		Me._cmdButton_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me._cmdButton_0.Size = New System.Drawing.Size(65, 25)
		Me._cmdButton_0.Location = New System.Drawing.Point(24, 128)
		Me._cmdButton_0.TabIndex = 0
		Me._cmdButton_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdButton_0.CausesValidation = True
		Me._cmdButton_0.Enabled = True
		Me._cmdButton_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdButton_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdButton_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdButton_0.TabStop = True
		Me._cmdButton_0.Name = "_cmdButton_0"
		Me.mpiMes.OcxState = CType(resources.GetObject("mpiMes.OcxState"), System.Windows.Forms.AxHost.State)
		Me.mpiMes.Location = New System.Drawing.Point(296, 64)
		Me.mpiMes.Name = "mpiMes"
		Me.mpiSes.OcxState = CType(resources.GetObject("mpiSes.OcxState"), System.Windows.Forms.AxHost.State)
		Me.mpiSes.Location = New System.Drawing.Point(336, 64)
		Me.mpiSes.Name = "mpiSes"
		Me.tvMain.CausesValidation = True
		Me.tvMain.Size = New System.Drawing.Size(337, 129)
		Me.tvMain.Location = New System.Drawing.Point(32, 176)
		Me.tvMain.TabIndex = 2
		Me.tvMain.Indent = 48
		Me.tvMain.LabelEdit = False
		Me.tvMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.tvMain.Name = "tvMain"
		Me.lblCaption.Size = New System.Drawing.Size(217, 25)
		Me.lblCaption.Location = New System.Drawing.Point(80, 16)
		Me.lblCaption.TabIndex = 1
		Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCaption.BackColor = System.Drawing.SystemColors.Control
		Me.lblCaption.Enabled = True
		Me.lblCaption.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCaption.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCaption.UseMnemonic = True
		Me.lblCaption.Visible = True
		Me.lblCaption.AutoSize = False
		Me.lblCaption.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCaption.Name = "lblCaption"
		Me.Controls.Add(tempStr)
		Me.Controls.Add(_cmdButton_0)
		Me.Controls.Add(mpiMes)
		Me.Controls.Add(mpiSes)
		Me.Controls.Add(tvMain)
		Me.Controls.Add(lblCaption)
		Me.cmdButton.SetIndex(_cmdButton_0, CType(0, Short))
		CType(Me.cmdButton, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mpiSes, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mpiMes, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
