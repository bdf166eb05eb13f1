<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_UpliftConeMethods
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
MethodComboBox = New System.Windows.Forms.ComboBox()
ButtonPanel = New System.Windows.Forms.Panel()
ApplyToAllCheckBox = New System.Windows.Forms.CheckBox()
ApplyToSectionsCheckBox = New System.Windows.Forms.CheckBox()
CancelButton = New Elegant.Ui.Button()
OkButton = New Elegant.Ui.Button()
HeaderLabel = New System.Windows.Forms.Label()
MethodPanel = New System.Windows.Forms.Panel()
MethodLabel = New System.Windows.Forms.Label()
DiameterMethodComboBox = New System.Windows.Forms.ComboBox()
LimitPanel = New System.Windows.Forms.Panel()
DiameterLimitTextBox = New System.Windows.Forms.TextBox()
DiameterLimitLabel = New System.Windows.Forms.Label()
ButtonPanel.SuspendLayout()
MethodPanel.SuspendLayout()
LimitPanel.SuspendLayout()
SuspendLayout()
'
'MethodComboBox
'
MethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
MethodComboBox.FormattingEnabled = True
MethodComboBox.Items.AddRange(New Object() {"Single", "Dual"})
MethodComboBox.Location = New System.Drawing.Point(1083, 23)
MethodComboBox.Name = "CBX_METHOD"
MethodComboBox.Size = New System.Drawing.Size(828, 67)
MethodComboBox.TabIndex = 0
'
'ButtonPanel
'
ButtonPanel.Controls.Add(ApplyToAllCheckBox)
ButtonPanel.Controls.Add(ApplyToSectionsCheckBox)
ButtonPanel.Controls.Add(CancelButton)
ButtonPanel.Controls.Add(OkButton)
ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
ButtonPanel.Location = New System.Drawing.Point(0, 1582)
ButtonPanel.Name = "Panel2"
ButtonPanel.Size = New System.Drawing.Size(2151, 75)
ButtonPanel.TabIndex = 390
'
'ApplyToAllCheckBox
'
ApplyToAllCheckBox.Checked = True
ApplyToAllCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
ApplyToAllCheckBox.Location = New System.Drawing.Point(1101, 15)
ApplyToAllCheckBox.Name = "CKB_STAGES"
ApplyToAllCheckBox.Size = New System.Drawing.Size(36, 68)
ApplyToAllCheckBox.TabIndex = 293
ApplyToAllCheckBox.Text = "ALL"
'
'ApplyToSectionsCheckBox
'
ApplyToSectionsCheckBox.Location = New System.Drawing.Point(18, 2)
ApplyToSectionsCheckBox.Name = "CKB_SECTIONS"
ApplyToSectionsCheckBox.Size = New System.Drawing.Size(1519, 68)
ApplyToSectionsCheckBox.TabIndex = 301
ApplyToSectionsCheckBox.Text = "Apply to all sections"
'
'CancelButton
'
CancelButton.Dock = System.Windows.Forms.DockStyle.Right
CancelButton.Id = "BTNOK"
CancelButton.Location = New System.Drawing.Point(797, 0)
CancelButton.Name = "BTNOk"
CancelButton.Size = New System.Drawing.Size(333, 75)
CancelButton.TabIndex = 304
CancelButton.Text = "Ok"
'
'OkButton
'
OkButton.Id = "BTNCANCEL"
OkButton.Location = New System.Drawing.Point(872, 2)
OkButton.Name = "BTNCancel"
OkButton.Size = New System.Drawing.Size(312, 69)
OkButton.TabIndex = 306
OkButton.Text = "Cancel"
'
'HeaderLabel
'
HeaderLabel.Location = New System.Drawing.Point(28, 24)
HeaderLabel.Name = "LBL_METHOD"
HeaderLabel.Size = New System.Drawing.Size(897, 27)
HeaderLabel.TabIndex = 298
HeaderLabel.Text = "Select uplift cone method:"
HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
'
'MethodPanel
'
MethodPanel.Controls.Add(LimitPanel)
MethodPanel.Controls.Add(MethodLabel)
MethodPanel.Controls.Add(DiameterMethodComboBox)
MethodPanel.Location = New System.Drawing.Point(0, 257)
MethodPanel.Name = "PNL_LIMITTYPE"
MethodPanel.Size = New System.Drawing.Size(2151, 297)
MethodPanel.TabIndex = 296
MethodPanel.Visible = False
'
'MethodLabel
'
MethodLabel.Location = New System.Drawing.Point(28, 25)
MethodLabel.Name = "LBL_LIMIT"
MethodLabel.Size = New System.Drawing.Size(897, 27)
MethodLabel.TabIndex = 294
MethodLabel.Text = "Select the diameter limit method:"
MethodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
'
'DiameterMethodComboBox
'
DiameterMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
DiameterMethodComboBox.FormattingEnabled = True
DiameterMethodComboBox.Items.AddRange(New Object() {"Single", "Dual"})
DiameterMethodComboBox.Location = New System.Drawing.Point(1083, 24)
DiameterMethodComboBox.Name = "CBX_LIMIT"
DiameterMethodComboBox.Size = New System.Drawing.Size(828, 67)
DiameterMethodComboBox.TabIndex = 296
'
'LimitPanel
'
LimitPanel.Controls.Add(DiameterLimitTextBox)
LimitPanel.Controls.Add(DiameterLimitLabel)
LimitPanel.Location = New System.Drawing.Point(389, 262)
LimitPanel.Name = "Panel7"
LimitPanel.Size = New System.Drawing.Size(1067, 43)
LimitPanel.TabIndex = 290
LimitPanel.Visible = False
'
'DiameterLimitTextBox
'
DiameterLimitTextBox.Location = New System.Drawing.Point(259, 19)
DiameterLimitTextBox.Name = "TXT_DIAMETER_LIMIT"
DiameterLimitTextBox.Size = New System.Drawing.Size(174, 42)
DiameterLimitTextBox.TabIndex = 259
DiameterLimitTextBox.Text = "3.0"
'
'DiameterLimitLabel
'
DiameterLimitLabel.Location = New System.Drawing.Point(843, 21)
DiameterLimitLabel.Name = "LBL_METERS"
DiameterLimitLabel.Size = New System.Drawing.Size(843, 14)
DiameterLimitLabel.TabIndex = 260
DiameterLimitLabel.Text = "[m] multiplying diameter"
'
'FRM_UpliftConeMethods
'
AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
ClientSize = New System.Drawing.Size(2151, 430)
Controls.Add(MethodPanel)
Controls.Add(HeaderLabel)
Controls.Add(ButtonPanel)
Controls.Add(MethodComboBox)
FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
MaximizeBox = False
MinimizeBox = False
Name = "FRM_UpliftConeMethods"
ShowIcon = False
ShowInTaskbar = False
Text = "Uplift cone method"
ButtonPanel.ResumeLayout(False)
MethodPanel.ResumeLayout(False)
LimitPanel.ResumeLayout(False)
LimitPanel.PerformLayout()
ResumeLayout(False)

End Sub

    Friend WithEvents MethodComboBox As ComboBox
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents ApplyToAllCheckBox As CheckBox
    Friend WithEvents ApplyToSectionsCheckBox As CheckBox
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents MethodPanel As Panel
    Friend WithEvents LimitPanel As Panel
    Friend WithEvents MethodLabel As Label
    Friend WithEvents DiameterMethodComboBox As ComboBox
    Friend WithEvents DiameterLimitTextBox As TextBox
    Friend WithEvents DiameterLimitLabel As Label
End Class
