<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PilePlugging
    Inherits System.Windows.Forms.Form

    'Form destituisce l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FillerPanel = New System.Windows.Forms.Panel()
        Me.ApplyToAllStagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.ApplyToAllSectionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.AnalysisMethodGroup = New System.Windows.Forms.GroupBox()
        Me.AnalysisMethodComboBox = New System.Windows.Forms.ComboBox()
        Me.DepthGroup = New System.Windows.Forms.GroupBox()
        Me.UserDepthPanel = New System.Windows.Forms.Panel()
        Me.DepthCaptionLabel = New System.Windows.Forms.Label()
        Me.DepthUnitLabel = New System.Windows.Forms.Label()
        Me.UserDepthTextBox = New System.Windows.Forms.TextBox()
        Me.DepthModeComboBox = New System.Windows.Forms.ComboBox()
        Me.KFactorGroup = New System.Windows.Forms.GroupBox()
        Me.KFactorLabel = New System.Windows.Forms.Label()
        Me.KFactorTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel.SuspendLayout()
        Me.AnalysisMethodGroup.SuspendLayout()
        Me.DepthGroup.SuspendLayout()
        Me.UserDepthPanel.SuspendLayout()
        Me.KFactorGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.FillerPanel)
        Me.ButtonPanel.Controls.Add(Me.ApplyToAllStagesCheckBox)
        Me.ButtonPanel.Controls.Add(Me.ApplyToAllSectionsCheckBox)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 421)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1578, 75)
        Me.ButtonPanel.TabIndex = 298
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "PROJECT_CLOSE"
        Me.OkButton.Location = New System.Drawing.Point(3281, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(312, 75)
        Me.OkButton.TabIndex = 306
        Me.OkButton.Text = "OK"
        '
        'FillerPanel
        '
        Me.FillerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.FillerPanel.Location = New System.Drawing.Point(2157, 0)
        Me.FillerPanel.Name = "FillerPanel"
        Me.FillerPanel.Size = New System.Drawing.Size(27, 75)
        Me.FillerPanel.TabIndex = 390
        '
        'ApplyToAllStagesCheckBox
        '
        Me.ApplyToAllStagesCheckBox.Location = New System.Drawing.Point(1101, 15)
        Me.ApplyToAllStagesCheckBox.Name = "ApplyToAllStagesCheckBox"
        Me.ApplyToAllStagesCheckBox.Size = New System.Drawing.Size(36, 68)
        Me.ApplyToAllStagesCheckBox.TabIndex = 293
        Me.ApplyToAllStagesCheckBox.Text = "Apply to all Stages"
        '
        'ApplyToAllSectionsCheckBox
        '
        Me.ApplyToAllSectionsCheckBox.Location = New System.Drawing.Point(18, 3)
        Me.ApplyToAllSectionsCheckBox.Name = "ApplyToAllSectionsCheckBox"
        Me.ApplyToAllSectionsCheckBox.Size = New System.Drawing.Size(1519, 68)
        Me.ApplyToAllSectionsCheckBox.TabIndex = 301
        Me.ApplyToAllSectionsCheckBox.Text = "Apply to all Design Sections"
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "PROJECT_CLOSE"
        Me.CancelButton.Location = New System.Drawing.Point(3140, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 75)
        Me.CancelButton.TabIndex = 304
        Me.CancelButton.Text = "Cancel"
        '
        'AnalysisMethodGroup
        '
        Me.AnalysisMethodGroup.Controls.Add(Me.AnalysisMethodComboBox)
        Me.AnalysisMethodGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.AnalysisMethodGroup.Location = New System.Drawing.Point(0, 0)
        Me.AnalysisMethodGroup.Name = "AnalysisMethodGroup"
        Me.AnalysisMethodGroup.Size = New System.Drawing.Size(1578, 262)
        Me.AnalysisMethodGroup.TabIndex = 296
        Me.AnalysisMethodGroup.TabStop = False
        Me.AnalysisMethodGroup.Text = "Analysis Model"
        '
        'AnalysisMethodComboBox
        '
        Me.AnalysisMethodComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.AnalysisMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AnalysisMethodComboBox.FormattingEnabled = True
        Me.AnalysisMethodComboBox.Items.AddRange(New Object() {"Control of Perimeter Shaft Friction of Piles", "Control of Tensile Forces in Piles", "Experimental"})
        Me.AnalysisMethodComboBox.Location = New System.Drawing.Point(3, 27)
        Me.AnalysisMethodComboBox.Name = "AnalysisMethodComboBox"
        Me.AnalysisMethodComboBox.Size = New System.Drawing.Size(1595, 67)
        Me.AnalysisMethodComboBox.TabIndex = 0
        '
        'DepthGroup
        '
        Me.DepthGroup.Controls.Add(Me.UserDepthPanel)
        Me.DepthGroup.Controls.Add(Me.DepthModeComboBox)
        Me.DepthGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DepthGroup.Location = New System.Drawing.Point(0, 262)
        Me.DepthGroup.Name = "DepthGroup"
        Me.DepthGroup.Size = New System.Drawing.Size(1578, 786)
        Me.DepthGroup.TabIndex = 294
        Me.DepthGroup.TabStop = False
        Me.DepthGroup.Text = "Soil Plug Depth"
        Me.DepthGroup.Visible = False
        '
        'UserDepthPanel
        '
        Me.UserDepthPanel.Controls.Add(Me.DepthCaptionLabel)
        Me.UserDepthPanel.Controls.Add(Me.DepthUnitLabel)
        Me.UserDepthPanel.Controls.Add(Me.UserDepthTextBox)
        Me.UserDepthPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserDepthPanel.Location = New System.Drawing.Point(3, 82)
        Me.UserDepthPanel.Name = "UserDepthPanel"
        Me.UserDepthPanel.Size = New System.Drawing.Size(1595, 43)
        Me.UserDepthPanel.TabIndex = 1
        Me.UserDepthPanel.Visible = False
        '
        'DepthCaptionLabel
        '
        Me.DepthCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepthCaptionLabel.Location = New System.Drawing.Point(15, 17)
        Me.DepthCaptionLabel.Name = "DepthCaptionLabel"
        Me.DepthCaptionLabel.Size = New System.Drawing.Size(1098, 14)
        Me.DepthCaptionLabel.TabIndex = 174
        Me.DepthCaptionLabel.Text = "Soil Plug depth above ground [m]"
        Me.DepthCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DepthUnitLabel
        '
        Me.DepthUnitLabel.Location = New System.Drawing.Point(1537, 20)
        Me.DepthUnitLabel.Name = "DepthUnitLabel"
        Me.DepthUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.DepthUnitLabel.TabIndex = 261
        Me.DepthUnitLabel.Text = "[m]"
        '
        'UserDepthTextBox
        '
        Me.UserDepthTextBox.Location = New System.Drawing.Point(811, 17)
        Me.UserDepthTextBox.Name = "UserDepthTextBox"
        Me.UserDepthTextBox.Size = New System.Drawing.Size(174, 42)
        Me.UserDepthTextBox.TabIndex = 173
        Me.UserDepthTextBox.Text = "0.5"
        '
        'DepthModeComboBox
        '
        Me.DepthModeComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DepthModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DepthModeComboBox.FormattingEnabled = True
        Me.DepthModeComboBox.Items.AddRange(New Object() {"Pile Axis", "User"})
        Me.DepthModeComboBox.Location = New System.Drawing.Point(3, 27)
        Me.DepthModeComboBox.Name = "DepthModeComboBox"
        Me.DepthModeComboBox.Size = New System.Drawing.Size(1595, 67)
        Me.DepthModeComboBox.TabIndex = 0
        '
        'KFactorGroup
        '
        Me.KFactorGroup.Controls.Add(Me.KFactorLabel)
        Me.KFactorGroup.Controls.Add(Me.KFactorTextBox)
        Me.KFactorGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.KFactorGroup.Location = New System.Drawing.Point(0, 433)
        Me.KFactorGroup.Name = "KFactorGroup"
        Me.KFactorGroup.Size = New System.Drawing.Size(1578, 296)
        Me.KFactorGroup.TabIndex = 290
        Me.KFactorGroup.TabStop = False
        Me.KFactorGroup.Text = "Shaft Friction Reduction"
        Me.KFactorGroup.Visible = False
        '
        'KFactorLabel
        '
        Me.KFactorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KFactorLabel.Location = New System.Drawing.Point(18, 66)
        Me.KFactorLabel.Name = "KFactorLabel"
        Me.KFactorLabel.Size = New System.Drawing.Size(1098, 14)
        Me.KFactorLabel.TabIndex = 54
        Me.KFactorLabel.Text = "Kf: Reduction Factor 0=<Kf<1"
        Me.KFactorLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'KFactorTextBox
        '
        Me.KFactorTextBox.Location = New System.Drawing.Point(398, 66)
        Me.KFactorTextBox.Name = "KFactorTextBox"
        Me.KFactorTextBox.Size = New System.Drawing.Size(174, 42)
        Me.KFactorTextBox.TabIndex = 262
        Me.KFactorTextBox.Text = "0.5"
        '
        'FRM_PilePlugging
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1578, 1534)
        Me.Controls.Add(Me.KFactorGroup)
        Me.Controls.Add(Me.DepthGroup)
        Me.Controls.Add(Me.AnalysisMethodGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PilePlugging"
        Me.ShowInTaskbar = False
        Me.Text = "Pile Plugging Module"
        Me.ButtonPanel.ResumeLayout(False)
        Me.AnalysisMethodGroup.ResumeLayout(False)
        Me.DepthGroup.ResumeLayout(False)
        Me.UserDepthPanel.ResumeLayout(False)
        Me.UserDepthPanel.PerformLayout()
        Me.KFactorGroup.ResumeLayout(False)
        Me.KFactorGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FillerPanel As System.Windows.Forms.Panel
    Friend WithEvents ApplyToAllStagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ApplyToAllSectionsCheckBox As System.Windows.Forms.CheckBox
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents AnalysisMethodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AnalysisMethodComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DepthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UserDepthPanel As System.Windows.Forms.Panel
    Friend WithEvents DepthCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents DepthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents UserDepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DepthModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents KFactorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents KFactorLabel As System.Windows.Forms.Label
    Friend WithEvents KFactorTextBox As System.Windows.Forms.TextBox
End Class
