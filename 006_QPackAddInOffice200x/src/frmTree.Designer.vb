<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTree
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTree))
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cmdRefr = New System.Windows.Forms.Button
        Me.cmdExpand = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdCollapse = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.trvItems = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.StatusBar.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgTree
        '
        Me.imgTree.ImageStream = CType(resources.GetObject("imgTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTree.Images.SetKeyName(0, "1.bmp")
        Me.imgTree.Images.SetKeyName(1, "2.bmp")
        Me.imgTree.Images.SetKeyName(2, "3.bmp")
        Me.imgTree.Images.SetKeyName(3, "4.bmp")
        Me.imgTree.Images.SetKeyName(4, "5.bmp")
        Me.imgTree.Images.SetKeyName(5, "6.bmp")
        Me.imgTree.Images.SetKeyName(6, "7.bmp")
        Me.imgTree.Images.SetKeyName(7, "8.bmp")
        Me.imgTree.Images.SetKeyName(8, "9.bmp")
        Me.imgTree.Images.SetKeyName(9, "10.bmp")
        Me.imgTree.Images.SetKeyName(10, "11.bmp")
        Me.imgTree.Images.SetKeyName(11, "12.bmp")
        Me.imgTree.Images.SetKeyName(12, "13.bmp")
        Me.imgTree.Images.SetKeyName(13, "14.bmp")
        Me.imgTree.Images.SetKeyName(14, "15.bmp")
        Me.imgTree.Images.SetKeyName(15, "16.bmp")
        Me.imgTree.Images.SetKeyName(16, "17.bmp")
        Me.imgTree.Images.SetKeyName(17, "18.bmp")
        Me.imgTree.Images.SetKeyName(18, "19.bmp")
        Me.imgTree.Images.SetKeyName(19, "20.bmp")
        Me.imgTree.Images.SetKeyName(20, "21.bmp")
        Me.imgTree.Images.SetKeyName(21, "22.bmp")
        Me.imgTree.Images.SetKeyName(22, "23.bmp")
        Me.imgTree.Images.SetKeyName(23, "24.bmp")
        Me.imgTree.Images.SetKeyName(24, "25.bmp")
        Me.imgTree.Images.SetKeyName(25, "26.bmp")
        Me.imgTree.Images.SetKeyName(26, "27.bmp")
        Me.imgTree.Images.SetKeyName(27, "28.bmp")
        Me.imgTree.Images.SetKeyName(28, "29.bmp")
        Me.imgTree.Images.SetKeyName(29, "30.bmp")
        Me.imgTree.Images.SetKeyName(30, "31.bmp")
        Me.imgTree.Images.SetKeyName(31, "32.bmp")
        Me.imgTree.Images.SetKeyName(32, "33.bmp")
        Me.imgTree.Images.SetKeyName(33, "34.bmp")
        Me.imgTree.Images.SetKeyName(34, "35.bmp")
        Me.imgTree.Images.SetKeyName(35, "36.bmp")
        Me.imgTree.Images.SetKeyName(36, "37.bmp")
        Me.imgTree.Images.SetKeyName(37, "38.bmp")
        Me.imgTree.Images.SetKeyName(38, "39.bmp")
        Me.imgTree.Images.SetKeyName(39, "40.bmp")
        Me.imgTree.Images.SetKeyName(40, "41.bmp")
        Me.imgTree.Images.SetKeyName(41, "42.bmp")
        Me.imgTree.Images.SetKeyName(42, "43.bmp")
        Me.imgTree.Images.SetKeyName(43, "44.bmp")
        Me.imgTree.Images.SetKeyName(44, "45.bmp")
        Me.imgTree.Images.SetKeyName(45, "46.bmp")
        Me.imgTree.Images.SetKeyName(46, "47.bmp")
        Me.imgTree.Images.SetKeyName(47, "48.bmp")
        Me.imgTree.Images.SetKeyName(48, "49.bmp")
        Me.imgTree.Images.SetKeyName(49, "50.bmp")
        Me.imgTree.Images.SetKeyName(50, "51.bmp")
        Me.imgTree.Images.SetKeyName(51, "52.bmp")
        Me.imgTree.Images.SetKeyName(52, "53.bmp")
        Me.imgTree.Images.SetKeyName(53, "54.bmp")
        Me.imgTree.Images.SetKeyName(54, "55.bmp")
        Me.imgTree.Images.SetKeyName(55, "56.bmp")
        Me.imgTree.Images.SetKeyName(56, "57.bmp")
        Me.imgTree.Images.SetKeyName(57, "58.bmp")
        Me.imgTree.Images.SetKeyName(58, "59.bmp")
        Me.imgTree.Images.SetKeyName(59, "60.bmp")
        Me.imgTree.Images.SetKeyName(60, "61.bmp")
        Me.imgTree.Images.SetKeyName(61, "62.bmp")
        Me.imgTree.Images.SetKeyName(62, "63.bmp")
        Me.imgTree.Images.SetKeyName(63, "64.bmp")
        Me.imgTree.Images.SetKeyName(64, "65.bmp")
        Me.imgTree.Images.SetKeyName(65, "66.bmp")
        Me.imgTree.Images.SetKeyName(66, "67.bmp")
        Me.imgTree.Images.SetKeyName(67, "68.bmp")
        Me.imgTree.Images.SetKeyName(68, "69.bmp")
        Me.imgTree.Images.SetKeyName(69, "70.bmp")
        Me.imgTree.Images.SetKeyName(70, "71.bmp")
        Me.imgTree.Images.SetKeyName(71, "72.bmp")
        Me.imgTree.Images.SetKeyName(72, "73.bmp")
        Me.imgTree.Images.SetKeyName(73, "74.bmp")
        Me.imgTree.Images.SetKeyName(74, "75.bmp")
        Me.imgTree.Images.SetKeyName(75, "76.bmp")
        Me.imgTree.Images.SetKeyName(76, "77.bmp")
        Me.imgTree.Images.SetKeyName(77, "78.bmp")
        Me.imgTree.Images.SetKeyName(78, "79.bmp")
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 347)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusBar.Size = New System.Drawing.Size(373, 22)
        Me.StatusBar.TabIndex = 15
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(57, 17)
        Me.StatusLabel.Text = "Status bar"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.SteelBlue
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdRefr, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdExpand, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdOK, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdClose, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdCollapse, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 318)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(373, 29)
        Me.TableLayoutPanel1.TabIndex = 37
        '
        'cmdRefr
        '
        Me.cmdRefr.BackColor = System.Drawing.Color.White
        Me.cmdRefr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdRefr.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdRefr.Location = New System.Drawing.Point(3, 3)
        Me.cmdRefr.Name = "cmdRefr"
        Me.cmdRefr.Size = New System.Drawing.Size(70, 23)
        Me.cmdRefr.TabIndex = 0
        Me.cmdRefr.Text = "&Refresh"
        Me.cmdRefr.UseVisualStyleBackColor = False
        '
        'cmdExpand
        '
        Me.cmdExpand.BackColor = System.Drawing.Color.White
        Me.cmdExpand.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExpand.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdExpand.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdExpand.Location = New System.Drawing.Point(163, 3)
        Me.cmdExpand.Name = "cmdExpand"
        Me.cmdExpand.Size = New System.Drawing.Size(70, 23)
        Me.cmdExpand.TabIndex = 2
        Me.cmdExpand.Text = "E&xpand all"
        Me.cmdExpand.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.Color.SteelBlue
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.White
        Me.cmdOK.Location = New System.Drawing.Point(243, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(60, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "A&pply"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.Color.SteelBlue
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.White
        Me.cmdClose.Location = New System.Drawing.Point(310, 3)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(60, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdCollapse
        '
        Me.cmdCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCollapse.BackColor = System.Drawing.Color.White
        Me.cmdCollapse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCollapse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdCollapse.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdCollapse.Location = New System.Drawing.Point(83, 3)
        Me.cmdCollapse.Name = "cmdCollapse"
        Me.cmdCollapse.Size = New System.Drawing.Size(70, 23)
        Me.cmdCollapse.TabIndex = 1
        Me.cmdCollapse.Text = "C&ollapse all"
        Me.cmdCollapse.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(373, 42)
        Me.Panel1.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(247, 29)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "QPack Product Tree"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(338, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'trvItems
        '
        Me.trvItems.BackColor = System.Drawing.Color.White
        Me.trvItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvItems.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.trvItems.ForeColor = System.Drawing.Color.Navy
        Me.trvItems.ImageKey = "1.bmp"
        Me.trvItems.ImageList = Me.imgTree
        Me.trvItems.LineColor = System.Drawing.Color.Gray
        Me.trvItems.Location = New System.Drawing.Point(0, 42)
        Me.trvItems.Name = "trvItems"
        Me.trvItems.SelectedImageIndex = 0
        Me.trvItems.ShowNodeToolTips = True
        Me.trvItems.Size = New System.Drawing.Size(373, 276)
        Me.trvItems.TabIndex = 44
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(373, 276)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Loading..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.UseWaitCursor = True
        '
        'frmTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(373, 369)
        Me.Controls.Add(Me.trvItems)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusBar)
        Me.MinimizeBox = False
        Me.Name = "frmTree"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QPack Word Add-in - QPack Product Tree"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents imgTree As System.Windows.Forms.ImageList
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdExpand As System.Windows.Forms.Button
    Friend WithEvents cmdRefr As System.Windows.Forms.Button
    Friend WithEvents cmdCollapse As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents trvItems As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
