<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ForeCastingSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_ForeCastingSettings))
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.OkButton = New Elegant.Ui.Button
        Me.SpacerPanel = New System.Windows.Forms.Panel
        Me.CancelButton = New Elegant.Ui.Button
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SettingsGroup = New System.Windows.Forms.GroupBox
        Me.UserCertLabel = New System.Windows.Forms.Label
        Me.UserCertComboBox = New System.Windows.Forms.ComboBox
        Me.DistancePanel = New System.Windows.Forms.Panel
        Me.DistanceLabel = New System.Windows.Forms.Label
        Me.MaxDistanceTextBox = New System.Windows.Forms.TextBox
        Me.LimitDistanceCheckBox = New System.Windows.Forms.CheckBox
        Me.ExactPileTypeCheckBox = New System.Windows.Forms.CheckBox
        Me.TolerancePanel = New System.Windows.Forms.Panel
        Me.ToleranceLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.ToleranceCheckBox = New System.Windows.Forms.CheckBox
        Me.SimilarityModeLabel = New System.Windows.Forms.Label
        Me.SimilarityModeComboBox = New System.Windows.Forms.ComboBox
        Me.ButtonPanel.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.DistancePanel.SuspendLayout()
        Me.TolerancePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 1585)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(3351, 75)
        Me.ButtonPanel.TabIndex = 298
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(3839, 1)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(312, 75)
        Me.OkButton.TabIndex = 306
        Me.OkButton.Text = ""
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(4608, 1)
        Me.SpacerPanel.Name = ""
        Me.SpacerPanel.Size = New System.Drawing.Size(67, 75)
        Me.SpacerPanel.TabIndex = 301
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(4609, 1)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(333, 75)
        Me.CancelButton.TabIndex = 304
        Me.CancelButton.Text = ""
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(1, 1)
        Me.HeaderLabel.Name = ""
        Me.HeaderLabel.Size = New System.Drawing.Size(3351, 456)
        Me.HeaderLabel.TabIndex = 296
        Me.HeaderLabel.Text = resources.GetString("")
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.UserCertLabel)
        Me.SettingsGroup.Controls.Add(Me.UserCertComboBox)
        Me.SettingsGroup.Controls.Add(Me.DistancePanel)
        Me.SettingsGroup.Controls.Add(Me.LimitDistanceCheckBox)
        Me.SettingsGroup.Controls.Add(Me.ExactPileTypeCheckBox)
        Me.SettingsGroup.Controls.Add(Me.TolerancePanel)
        Me.SettingsGroup.Controls.Add(Me.ToleranceCheckBox)
        Me.SettingsGroup.Controls.Add(Me.SimilarityModeLabel)
        Me.SettingsGroup.Controls.Add(Me.SimilarityModeComboBox)
        Me.SettingsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SettingsGroup.Location = New System.Drawing.Point(1, 456)
        Me.SettingsGroup.Name = ""
        Me.SettingsGroup.Size = New System.Drawing.Size(3351, 431)
        Me.SettingsGroup.TabIndex = 294
        Me.SettingsGroup.TabStop = True
        Me.SettingsGroup.Text = ""
        '
        'UserCertLabel
        '
        Me.UserCertLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.UserCertLabel.Location = New System.Drawing.Point(290, 174)
        Me.UserCertLabel.Name = ""
        Me.UserCertLabel.Size = New System.Drawing.Size(299, 73)
        Me.UserCertLabel.TabIndex = 19
        Me.UserCertLabel.Text = ""
        Me.UserCertLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UserCertComboBox
        '
        Me.UserCertComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserCertComboBox.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.UserCertComboBox.FormattingEnabled = False
        Me.UserCertComboBox.Items.AddRange(New Object() {"", "", "", ""})
        Me.UserCertComboBox.Location = New System.Drawing.Point(891, 263)
        Me.UserCertComboBox.Name = ""
        Me.UserCertComboBox.Size = New System.Drawing.Size(4610, 70)
        Me.UserCertComboBox.TabIndex = 18
        '
        'DistancePanel
        '
        Me.DistancePanel.Controls.Add(Me.DistanceLabel)
        Me.DistancePanel.Controls.Add(Me.MaxDistanceTextBox)
        Me.DistancePanel.Location = New System.Drawing.Point(2242, 343)
        Me.DistancePanel.Name = ""
        Me.DistancePanel.Size = New System.Drawing.Size(1601, 76)
        Me.DistancePanel.TabIndex = 17
        Me.DistancePanel.Visible = False
        '
        'DistanceLabel
        '
        Me.DistanceLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.DistanceLabel.Location = New System.Drawing.Point(173, 3)
        Me.DistanceLabel.Name = ""
        Me.DistanceLabel.Size = New System.Drawing.Size(299, 42)
        Me.DistanceLabel.TabIndex = 261
        Me.DistanceLabel.Text = ""
        Me.DistanceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxDistanceTextBox
        '
        Me.MaxDistanceTextBox.Location = New System.Drawing.Point(421, 2)
        Me.MaxDistanceTextBox.Name = ""
        Me.MaxDistanceTextBox.Size = New System.Drawing.Size(174, 42)
        Me.MaxDistanceTextBox.TabIndex = 260
        Me.MaxDistanceTextBox.Text = ""
        '
        'LimitDistanceCheckBox
        '
        Me.LimitDistanceCheckBox.AutoSize = False
        Me.LimitDistanceCheckBox.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.LimitDistanceCheckBox.Location = New System.Drawing.Point(374, 1520)
        Me.LimitDistanceCheckBox.Name = ""
        Me.LimitDistanceCheckBox.Size = New System.Drawing.Size(1551, 28)
        Me.LimitDistanceCheckBox.TabIndex = 16
        Me.LimitDistanceCheckBox.Text = ""
        Me.LimitDistanceCheckBox.UseVisualStyleBackColor = False
        '
        'ExactPileTypeCheckBox
        '
        Me.ExactPileTypeCheckBox.AutoSize = False
        Me.ExactPileTypeCheckBox.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ExactPileTypeCheckBox.Location = New System.Drawing.Point(461, 882)
        Me.ExactPileTypeCheckBox.Name = ""
        Me.ExactPileTypeCheckBox.Size = New System.Drawing.Size(1361, 28)
        Me.ExactPileTypeCheckBox.TabIndex = 15
        Me.ExactPileTypeCheckBox.Text = ""
        Me.ExactPileTypeCheckBox.UseVisualStyleBackColor = False
        '
        'TolerancePanel
        '
        Me.TolerancePanel.Controls.Add(Me.ToleranceLabel)
        Me.TolerancePanel.Controls.Add(Me.ToleranceTextBox)
        Me.TolerancePanel.Location = New System.Drawing.Point(2242, 297)
        Me.TolerancePanel.Name = ""
        Me.TolerancePanel.Size = New System.Drawing.Size(1549, 76)
        Me.TolerancePanel.TabIndex = 2
        Me.TolerancePanel.Visible = False
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ToleranceLabel.Location = New System.Drawing.Point(173, 2)
        Me.ToleranceLabel.Name = ""
        Me.ToleranceLabel.Size = New System.Drawing.Size(299, 42)
        Me.ToleranceLabel.TabIndex = 173
        Me.ToleranceLabel.Text = ""
        Me.ToleranceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(421, 2)
        Me.ToleranceTextBox.Name = ""
        Me.ToleranceTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ToleranceTextBox.TabIndex = 260
        Me.ToleranceTextBox.Text = ""
        '
        'ToleranceCheckBox
        '
        Me.ToleranceCheckBox.AutoSize = False
        Me.ToleranceCheckBox.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ToleranceCheckBox.Location = New System.Drawing.Point(461, 359)
        Me.ToleranceCheckBox.Name = ""
        Me.ToleranceCheckBox.Size = New System.Drawing.Size(1520, 28)
        Me.ToleranceCheckBox.TabIndex = 3
        Me.ToleranceCheckBox.Text = ""
        Me.ToleranceCheckBox.UseVisualStyleBackColor = False
        '
        'SimilarityModeLabel
        '
        Me.SimilarityModeLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SimilarityModeLabel.Location = New System.Drawing.Point(290, 27)
        Me.SimilarityModeLabel.Name = ""
        Me.SimilarityModeLabel.Size = New System.Drawing.Size(299, 73)
        Me.SimilarityModeLabel.TabIndex = 0
        Me.SimilarityModeLabel.Text = ""
        Me.SimilarityModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SimilarityModeComboBox
        '
        Me.SimilarityModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SimilarityModeComboBox.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SimilarityModeComboBox.FormattingEnabled = False
        Me.SimilarityModeComboBox.Items.AddRange(New Object() {"", ""})
        Me.SimilarityModeComboBox.Location = New System.Drawing.Point(891, 66)
        Me.SimilarityModeComboBox.Name = ""
        Me.SimilarityModeComboBox.Size = New System.Drawing.Size(4610, 70)
        Me.SimilarityModeComboBox.TabIndex = 1
        '
        'FRM_ForeCastingSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3351, 877)
        Me.Controls.Add(Me.SettingsGroup)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = ""
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = ""
        Me.ButtonPanel.ResumeLayout(True)
        Me.SettingsGroup.ResumeLayout(True)
        Me.SettingsGroup.PerformLayout()
        Me.DistancePanel.ResumeLayout(True)
        Me.DistancePanel.PerformLayout()
        Me.TolerancePanel.ResumeLayout(True)
        Me.TolerancePanel.PerformLayout()
        Me.ResumeLayout(True)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SimilarityModeLabel As System.Windows.Forms.Label
    Friend WithEvents SimilarityModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TolerancePanel As System.Windows.Forms.Panel
    Friend WithEvents ToleranceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToleranceLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExactPileTypeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DistancePanel As System.Windows.Forms.Panel
    Friend WithEvents MaxDistanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LimitDistanceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DistanceLabel As System.Windows.Forms.Label
    Friend WithEvents UserCertLabel As System.Windows.Forms.Label
    Friend WithEvents UserCertComboBox As System.Windows.Forms.ComboBox
End Class
