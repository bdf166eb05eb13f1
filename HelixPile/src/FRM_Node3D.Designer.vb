<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Node3D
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
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.YTextBox = New Elegant.Ui.TextBox()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.XTextBox = New Elegant.Ui.TextBox()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.ZTextBox = New Elegant.Ui.TextBox()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.ZCaptionLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Id = ""
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 374)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(1374, 76)
        Me.ButtonPanel.TabIndex = 260
        Me.ButtonPanel.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(35, 15)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Button"
        '
        'OkButton
        '
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(20, 15)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(293, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = ""
        '
        'YTextBox
        '
        Me.YTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.YTextBox.Id = ""
        Me.YTextBox.InformativenessFixedLevel = ""
        Me.YTextBox.LabelText = ""
        Me.YTextBox.Location = New System.Drawing.Point(376, 78)
        Me.YTextBox.Name = ""
        Me.YTextBox.Size = New System.Drawing.Size(312, 67)
        Me.YTextBox.TabIndex = 174
        Me.YTextBox.TextEditorWidth = 304
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(378, 78)
        Me.YLabel.Name = ""
        Me.YLabel.Size = New System.Drawing.Size(77, 67)
        Me.YLabel.TabIndex = 262
        Me.YLabel.Text = "Coords.Unit"
        Me.YLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'XTextBox
        '
        Me.XTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.XTextBox.Id = ""
        Me.XTextBox.InformativenessFixedLevel = ""
        Me.XTextBox.LabelText = "X Coord"
        Me.XTextBox.Location = New System.Drawing.Point(376, 20)
        Me.XTextBox.Name = ""
        Me.XTextBox.Size = New System.Drawing.Size(312, 67)
        Me.XTextBox.TabIndex = 173
        Me.XTextBox.TextEditorWidth = 304
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(378, 20)
        Me.XLabel.Name = ""
        Me.XLabel.Size = New System.Drawing.Size(77, 67)
        Me.XLabel.TabIndex = 261
        Me.XLabel.Text = "X Coord"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ZTextBox
        '
        Me.ZTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ZTextBox.Id = ""
        Me.ZTextBox.InformativenessFixedLevel = ""
        Me.ZTextBox.Location = New System.Drawing.Point(362, 286)
        Me.ZTextBox.Name = ""
        Me.ZTextBox.Size = New System.Drawing.Size(293, 67)
        Me.ZTextBox.TabIndex = 54
        Me.ZTextBox.TextEditorWidth = 262
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(378, 286)
        Me.ZLabel.Name = ""
        Me.ZLabel.Size = New System.Drawing.Size(77, 67)
        Me.ZLabel.TabIndex = 263
        Me.ZLabel.Text = "Coords.Unit"
        Me.ZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ZCaptionLabel
        '
        Me.ZCaptionLabel.Location = New System.Drawing.Point(1, 286)
        Me.ZCaptionLabel.Name = ""
        Me.ZCaptionLabel.Size = New System.Drawing.Size(389, 67)
        Me.ZCaptionLabel.TabIndex = 306
        Me.ZCaptionLabel.Text = "3200m Layer"
        Me.ZCaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FRM_Node3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1374, 424)
        Me.Controls.Add(Me.ZCaptionLabel)
        Me.Controls.Add(Me.ZTextBox)
        Me.Controls.Add(Me.ZLabel)
        Me.Controls.Add(Me.YTextBox)
        Me.Controls.Add(Me.YLabel)
        Me.Controls.Add(Me.XTextBox)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Node3D"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Node Info"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents YTextBox As Elegant.Ui.TextBox
    Friend WithEvents YLabel As Label
    Friend WithEvents XTextBox As Elegant.Ui.TextBox
    Friend WithEvents XLabel As Label
    Friend WithEvents ZTextBox As Elegant.Ui.TextBox
    Friend WithEvents ZLabel As Label
    Friend WithEvents ZCaptionLabel As Label
End Class
