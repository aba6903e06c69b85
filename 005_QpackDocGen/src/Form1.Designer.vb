<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnTable = New System.Windows.Forms.Button()
        Me.btnNodeData = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnTable
        '
        Me.btnTable.Location = New System.Drawing.Point(181, 76)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(88, 50)
        Me.btnTable.TabIndex = 0
        Me.btnTable.Text = "Table"
        Me.btnTable.UseVisualStyleBackColor = True
        '
        'btnNodeData
        '
        Me.btnNodeData.Location = New System.Drawing.Point(181, 149)
        Me.btnNodeData.Name = "btnNodeData"
        Me.btnNodeData.Size = New System.Drawing.Size(88, 50)
        Me.btnNodeData.TabIndex = 1
        Me.btnNodeData.Text = "Node Data"
        Me.btnNodeData.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.btnNodeData)
        Me.Controls.Add(Me.btnTable)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnTable As System.Windows.Forms.Button
    Friend WithEvents btnNodeData As System.Windows.Forms.Button

End Class
