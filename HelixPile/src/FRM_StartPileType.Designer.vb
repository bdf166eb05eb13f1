<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_StartPileType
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
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.PileShapeCombo = New System.Windows.Forms.ComboBox()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.TypePanel = New System.Windows.Forms.Panel()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.OptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.OptionCombo = New System.Windows.Forms.ComboBox()
        Me.OptionLabel = New System.Windows.Forms.Label()
        Me.PileTypeCombo = New System.Windows.Forms.ComboBox()
        Me.PileTypeLabel = New System.Windows.Forms.Label()
        Me.ContinueButton = New Elegant.Ui.Button()
        Me.TypePanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(301), NumericConstants.GetInt(1099))
        Me.HeaderLabel.Name = StringResources.Decode("", 63023)
        Me.HeaderLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(66))
        Me.HeaderLabel.TabIndex = NumericConstants.GetInt(28)
        Me.HeaderLabel.Text = StringResources.Decode("", 60539)
        Me.HeaderLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PileShapeCombo
        '
        Me.PileShapeCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Dim shapeItemList As System.Windows.Forms.ComboBox.ObjectCollection = Me.PileShapeCombo.Items
        Dim shapeItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        shapeItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 58919)
        shapeItems(NumericConstants.GetInt(0)) = StringResources.Decode("", 58738)
        shapeItemList.AddRange(shapeItems)
        Me.PileShapeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(300), NumericConstants.GetInt(1099))
        Me.PileShapeCombo.Name = StringResources.Decode("", 60263)
        Me.PileShapeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(870), NumericConstants.GetInt(67))
        Me.PileShapeCombo.TabIndex = NumericConstants.GetInt(27)
        '
        'InstructionLabel
        '
        Me.InstructionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(292), NumericConstants.GetInt(26))
        Me.InstructionLabel.Name = StringResources.Decode("", 60083)
        Me.InstructionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(803), NumericConstants.GetInt(1089))
        Me.InstructionLabel.TabIndex = NumericConstants.GetInt(14)
        Me.InstructionLabel.Text = StringResources.Decode("", 63741)
        Me.InstructionLabel.TextAlign = CType(NumericConstants.GetInt(3), System.Drawing.ContentAlignment)
        '
        'TypePanel
        '
        Me.TypePanel.Controls.Add(Me.OptionsPanel)
        Me.TypePanel.Controls.Add(Me.PileTypeCombo)
        Me.TypePanel.Controls.Add(Me.PileTypeLabel)
        Me.TypePanel.Location = New System.Drawing.Point(NumericConstants.GetInt(0), NumericConstants.GetInt(378))
        Me.TypePanel.Name = StringResources.Decode("", 62574)
        Me.TypePanel.Size = New System.Drawing.Size(NumericConstants.GetInt(806), NumericConstants.GetInt(292))
        Me.TypePanel.TabIndex = NumericConstants.GetInt(66)
        Me.TypePanel.Visible = NumericConstants.GetInt(1) <> 0
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.OptionCheckBox)
        Me.OptionsPanel.Controls.Add(Me.OptionCombo)
        Me.OptionsPanel.Controls.Add(Me.OptionLabel)
        Me.OptionsPanel.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.OptionsPanel.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(77))
        Me.OptionsPanel.Name = StringResources.Decode("", 63465)
        Me.OptionsPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(806), NumericConstants.GetInt(80))
        Me.OptionsPanel.TabIndex = NumericConstants.GetInt(42)
        Me.OptionsPanel.Visible = NumericConstants.GetInt(1) <> 0
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.OptionCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1524), NumericConstants.GetInt(20))
        Me.OptionCheckBox.Name = StringResources.Decode("", 59024)
        Me.OptionCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(407), NumericConstants.GetInt(28))
        Me.OptionCheckBox.TabIndex = NumericConstants.GetInt(42)
        Me.OptionCheckBox.Text = StringResources.Decode("", 62170)
        Me.OptionCheckBox.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'OptionCombo
        '
        Me.OptionCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Dim optionItemList As System.Windows.Forms.ComboBox.ObjectCollection = Me.OptionCombo.Items
        Dim optionItems As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
        optionItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 62880)
        optionItems(NumericConstants.GetInt(0)) = StringResources.Decode("", 60797)
        optionItemList.AddRange(optionItems)
        Me.OptionCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(344), NumericConstants.GetInt(18))
        Me.OptionCombo.Name = StringResources.Decode("", 60691)
        Me.OptionCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(892), NumericConstants.GetInt(67))
        Me.OptionCombo.TabIndex = NumericConstants.GetInt(66)
        '
        'OptionLabel
        '
        Me.OptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(18))
        Me.OptionLabel.Name = StringResources.Decode("", 57967)
        Me.OptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(66))
        Me.OptionLabel.TabIndex = NumericConstants.GetInt(14)
        Me.OptionLabel.Text = StringResources.Decode("", 59646)
        Me.OptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PileTypeCombo
        '
        Me.PileTypeCombo.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Dim typeItemList As System.Windows.Forms.ComboBox.ObjectCollection = Me.PileTypeCombo.Items
        Dim typeItems As Object() = New Object(NumericConstants.GetInt(17) - 1) {}
        typeItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 62725)
        typeItems(NumericConstants.GetInt(0)) = StringResources.Decode("", 62087)
        typeItems(NumericConstants.GetInt(3)) = StringResources.Decode("", 58777)
        typeItems(NumericConstants.GetInt(2)) = StringResources.Decode("", 59926)
        typeItems(NumericConstants.GetInt(15)) = StringResources.Decode("", 63505)
        typeItems(NumericConstants.GetInt(16)) = StringResources.Decode("", 57872)
        typeItemList.AddRange(typeItems)
        Me.PileTypeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(16))
        Me.PileTypeCombo.Name = StringResources.Decode("", 62901)
        Me.PileTypeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(886), NumericConstants.GetInt(67))
        Me.PileTypeCombo.TabIndex = NumericConstants.GetInt(28)
        '
        'PileTypeLabel
        '
        Me.PileTypeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(304), NumericConstants.GetInt(18))
        Me.PileTypeLabel.Name = StringResources.Decode("", 58710)
        Me.PileTypeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(66))
        Me.PileTypeLabel.TabIndex = NumericConstants.GetInt(27)
        Me.PileTypeLabel.Text = StringResources.Decode("", 60705)
        Me.PileTypeLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ContinueButton
        '
        Me.ContinueButton.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ContinueButton.Font = New System.Drawing.Font(StringResources.Decode("", 61414), NumericConstants.GetFloat(9), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CByte(NumericConstants.GetInt(1)))
        Me.ContinueButton.Id = StringResources.Decode("", 63298)
        Me.ContinueButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(2097))
        Me.ContinueButton.Name = StringResources.Decode("", 59989)
        Me.ContinueButton.Size = New System.Drawing.Size(NumericConstants.GetInt(2089), NumericConstants.GetInt(82))
        Me.ContinueButton.TabIndex = NumericConstants.GetInt(42)
        Me.ContinueButton.Text = StringResources.Decode("", 58618)
        '
        'FRM_StartPileType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2089), NumericConstants.GetInt(1547))
        Me.Controls.Add(Me.ContinueButton)
        Me.Controls.Add(Me.TypePanel)
        Me.Controls.Add(Me.InstructionLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.PileShapeCombo)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = StringResources.Decode("", 59742)
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = StringResources.Decode("", 61771)
        Me.TypePanel.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.OptionsPanel.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.OptionsPanel.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub
    Friend WithEvents HeaderLabel As Label
    Friend WithEvents PileShapeCombo As ComboBox
    Friend WithEvents InstructionLabel As Label
    Friend WithEvents TypePanel As Panel
    Friend WithEvents OptionsPanel As Panel
    Friend WithEvents OptionCheckBox As CheckBox
    Friend WithEvents OptionCombo As ComboBox
    Friend WithEvents OptionLabel As Label
    Friend WithEvents PileTypeCombo As ComboBox
    Friend WithEvents PileTypeLabel As Label
    Friend WithEvents ContinueButton As Elegant.Ui.Button
End Class
