<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_CPT_AdvancedTipMethods
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TipSearchComboBox = New System.Windows.Forms.ComboBox()
        Me.SearchMethodLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SpacerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.AboveTipTextBox = New System.Windows.Forms.TextBox()
        Me.AboveTipLabel = New System.Windows.Forms.Label()
        Me.AboveTipUnitLabel = New System.Windows.Forms.Label()
        Me.BelowTipLabel = New System.Windows.Forms.Label()
        Me.BelowTipTextBox = New System.Windows.Forms.TextBox()
        Me.GeometricAverageCheckBox = New System.Windows.Forms.CheckBox()
        Me.DetailsPanel = New System.Windows.Forms.Panel()
        Me.ApplyToAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonPanel.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TipSearchComboBox
        '
        Me.TipSearchComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipSearchComboBox.FormattingEnabled = True
        Me.TipSearchComboBox.Items.AddRange(New Object() {"Through CPT tip level", "Average between CPT-qt points +- search range", "Minimum qt between CPT-qt points +- search range"})
        Me.TipSearchComboBox.Location = New System.Drawing.Point(871, 23)
        Me.TipSearchComboBox.Name = "TipSearchComboBox"
        Me.TipSearchComboBox.Size = New System.Drawing.Size(408, 67)
        Me.TipSearchComboBox.TabIndex = 1
        '
        'SearchMethodLabel
        '
        Me.SearchMethodLabel.Location = New System.Drawing.Point(23, 20)
        Me.SearchMethodLabel.Name = "SearchMethodLabel"
        Me.SearchMethodLabel.Size = New System.Drawing.Size(448, 70)
        Me.SearchMethodLabel.TabIndex = 0
        Me.SearchMethodLabel.Text = "How shall the CPT Tip be evaluated?"
        Me.SearchMethodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ApplyToAllCheckBox)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 894)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1079, 77)
        Me.ButtonPanel.TabIndex = 297
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(397, 1)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(387, 1)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(66, 77)
        Me.SpacerPanel.TabIndex = 259
        Me.SpacerPanel.Text = "OK"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(391, 1)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(1, 22)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(343, 42)
        Me.HeaderLabel.TabIndex = 344
        Me.HeaderLabel.Text = "Amount of relevant m below/above CPT tip:"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AboveTipTextBox
        '
        Me.AboveTipTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.AboveTipTextBox.Enabled = False
        Me.AboveTipTextBox.Location = New System.Drawing.Point(1519, 23)
        Me.AboveTipTextBox.Name = "AboveTipTextBox"
        Me.AboveTipTextBox.Size = New System.Drawing.Size(331, 42)
        Me.AboveTipTextBox.TabIndex = 458
        '
        'AboveTipLabel
        '
        Me.AboveTipLabel.AutoSize = True
        Me.AboveTipLabel.Location = New System.Drawing.Point(847, 26)
        Me.AboveTipLabel.Name = "AboveTipLabel"
        Me.AboveTipLabel.Size = New System.Drawing.Size(69, 24)
        Me.AboveTipLabel.TabIndex = 410
        Me.AboveTipLabel.Text = "in meters"
        '
        'AboveTipUnitLabel
        '
        Me.AboveTipUnitLabel.AutoSize = True
        Me.AboveTipUnitLabel.Location = New System.Drawing.Point(847, 39)
        Me.AboveTipUnitLabel.Name = "AboveTipUnitLabel"
        Me.AboveTipUnitLabel.Size = New System.Drawing.Size(69, 24)
        Me.AboveTipUnitLabel.TabIndex = 359
        Me.AboveTipUnitLabel.Text = "in meters"
        '
        'BelowTipLabel
        '
        Me.BelowTipLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.BelowTipLabel.Location = New System.Drawing.Point(1, 82)
        Me.BelowTipLabel.Name = "BelowTipLabel"
        Me.BelowTipLabel.Size = New System.Drawing.Size(343, 42)
        Me.BelowTipLabel.TabIndex = 389
        Me.BelowTipLabel.Text = "Amount of consideration for neighbour points:"
        Me.BelowTipLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BelowTipTextBox
        '
        Me.BelowTipTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.BelowTipTextBox.Enabled = False
        Me.BelowTipTextBox.Location = New System.Drawing.Point(1519, 256)
        Me.BelowTipTextBox.Name = "BelowTipTextBox"
        Me.BelowTipTextBox.Size = New System.Drawing.Size(331, 42)
        Me.BelowTipTextBox.TabIndex = 350
        '
        'GeometricAverageCheckBox
        '
        Me.GeometricAverageCheckBox.AutoSize = True
        Me.GeometricAverageCheckBox.Location = New System.Drawing.Point(871, 174)
        Me.GeometricAverageCheckBox.Name = "GeometricAverageCheckBox"
        Me.GeometricAverageCheckBox.Size = New System.Drawing.Size(32, 28)
        Me.GeometricAverageCheckBox.TabIndex = 305
        Me.GeometricAverageCheckBox.Text = "✓"
        Me.GeometricAverageCheckBox.UseVisualStyleBackColor = False
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.AboveTipUnitLabel)
        Me.DetailsPanel.Controls.Add(Me.BelowTipLabel)
        Me.DetailsPanel.Controls.Add(Me.BelowTipTextBox)
        Me.DetailsPanel.Controls.Add(Me.AboveTipLabel)
        Me.DetailsPanel.Controls.Add(Me.HeaderLabel)
        Me.DetailsPanel.Controls.Add(Me.AboveTipTextBox)
        Me.DetailsPanel.Location = New System.Drawing.Point(1, 332)
        Me.DetailsPanel.Name = "DetailsPanel"
        Me.DetailsPanel.Size = New System.Drawing.Size(1079, 312)
        Me.DetailsPanel.TabIndex = 830
        Me.DetailsPanel.Visible = False
        '
        'ApplyToAllCheckBox
        '
        Me.ApplyToAllCheckBox.AutoSize = True
        Me.ApplyToAllCheckBox.Checked = True
        Me.ApplyToAllCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ApplyToAllCheckBox.Location = New System.Drawing.Point(24, 19)
        Me.ApplyToAllCheckBox.Name = "ApplyToAllCheckBox"
        Me.ApplyToAllCheckBox.Size = New System.Drawing.Size(1099, 28)
        Me.ApplyToAllCheckBox.TabIndex = 261
        Me.ApplyToAllCheckBox.Text = "Apply chosen settings for all subsequent Design Stages"
        Me.ApplyToAllCheckBox.UseVisualStyleBackColor = True
        '
        'FRM_CPT_AdvancedTipMethods
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(1079, 308)
        Me.Controls.Add(Me.DetailsPanel)
        Me.Controls.Add(Me.GeometricAverageCheckBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.SearchMethodLabel)
        Me.Controls.Add(Me.TipSearchComboBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_CPT_AdvancedTipMethods"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "CPT Tip Method"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.DetailsPanel.ResumeLayout(False)
        Me.DetailsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TipSearchComboBox As ComboBox
    Friend WithEvents SearchMethodLabel As Label
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OkButton As Button
    Private WithEvents SpacerPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents AboveTipTextBox As TextBox
    Friend WithEvents AboveTipLabel As Label
    Friend WithEvents AboveTipUnitLabel As Label
    Friend WithEvents BelowTipLabel As Label
    Friend WithEvents BelowTipTextBox As TextBox
    Friend WithEvents GeometricAverageCheckBox As CheckBox
    Friend WithEvents DetailsPanel As Panel
    Friend WithEvents ApplyToAllCheckBox As CheckBox
End Class
