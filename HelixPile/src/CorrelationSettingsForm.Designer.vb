<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CorrelationSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PickerGroup = New System.Windows.Forms.GroupBox()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.PickerComboBox = New System.Windows.Forms.ComboBox()
        Me.PickerLabel = New System.Windows.Forms.Label()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.BottomRadioButton = New System.Windows.Forms.RadioButton()
        Me.MiddleRadioButton = New System.Windows.Forms.RadioButton()
        Me.TopRadioButton = New System.Windows.Forms.RadioButton()
        Me.BottomLabel = New System.Windows.Forms.Label()
        Me.BottomComboBox = New System.Windows.Forms.ComboBox()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.MiddleComboBox = New System.Windows.Forms.ComboBox()
        Me.TopLabel = New System.Windows.Forms.Label()
        Me.TopComboBox = New System.Windows.Forms.ComboBox()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.PrimaryButton = New System.Windows.Forms.Button()
        Me.SecondaryButton = New System.Windows.Forms.Button()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.ModeComboBox = New System.Windows.Forms.ComboBox()
        Me.PickerGroup.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.ButtonGroup.SuspendLayout()
        Me.ModeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'PickerGroup
        '
        Me.PickerGroup.Controls.Add(Me.CorrelationPicker)
        Me.PickerGroup.Controls.Add(Me.PickerComboBox)
        Me.PickerGroup.Controls.Add(Me.PickerLabel)
        Me.PickerGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.PickerGroup.Location = New System.Drawing.Point(1087, 0)
        Me.PickerGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.PickerGroup.Name = "FaultNotePref"
        Me.PickerGroup.Padding = New System.Windows.Forms.Padding(2)
        Me.PickerGroup.Size = New System.Drawing.Size(1116, 440)
        Me.PickerGroup.TabIndex = 21
        Me.PickerGroup.TabStop = False
        Me.PickerGroup.Text = "Display Preferences"
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = True
        Me.CorrelationPicker.Dock = System.Windows.Forms.DockStyle.Left
        Me.CorrelationPicker.GraphTitle = "Select Curve"
        Me.CorrelationPicker.Location = New System.Drawing.Point(2, 16)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(436, 23)
        Me.CorrelationPicker.Name = "FaultNoteGraphPicker"
        Me.CorrelationPicker.Size = New System.Drawing.Size(436, 422)
        Me.CorrelationPicker.SymbolSize = 10.0!
        Me.CorrelationPicker.TabIndex = 379
        Me.CorrelationPicker.titleReadOnly = False
        Me.CorrelationPicker.XAxisTitle = "X Axis"
        Me.CorrelationPicker.YAxisTitle = "Y Axis"
        '
        'PickerComboBox
        '
        Me.PickerComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.PickerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PickerComboBox.Items.AddRange(New Object() {"Red", "Black", "Blue", "Green", "Yellow ", "White", "Cyan", "Orange", "Pink", "Lime", "Gold", "Silver", "Brown", "Navy ", "Teal", "Purple", "Maroon", "Olive", "Aqua", "Fuchsia", "Gray", "Gradient"})
        Me.PickerComboBox.Location = New System.Drawing.Point(699, 46)
        Me.PickerComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.PickerComboBox.Name = "FaultNotePrefList"
        Me.PickerComboBox.Size = New System.Drawing.Size(192, 33)
        Me.PickerComboBox.TabIndex = 285
        '
        'PickerLabel
        '
        Me.PickerLabel.Location = New System.Drawing.Point(632, 1)
        Me.PickerLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PickerLabel.Name = "FaultNotePrefLbl"
        Me.PickerLabel.Size = New System.Drawing.Size(279, 41)
        Me.PickerLabel.TabIndex = 363
        Me.PickerLabel.Text = "Select Color"
        Me.PickerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ModeGroup)
        Me.OptionsGroup.Controls.Add(Me.BottomRadioButton)
        Me.OptionsGroup.Controls.Add(Me.MiddleRadioButton)
        Me.OptionsGroup.Controls.Add(Me.TopRadioButton)
        Me.OptionsGroup.Controls.Add(Me.BottomLabel)
        Me.OptionsGroup.Controls.Add(Me.BottomComboBox)
        Me.OptionsGroup.Controls.Add(Me.MiddleLabel)
        Me.OptionsGroup.Controls.Add(Me.MiddleComboBox)
        Me.OptionsGroup.Controls.Add(Me.TopLabel)
        Me.OptionsGroup.Controls.Add(Me.TopComboBox)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 0)
        Me.OptionsGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.OptionsGroup.Name = "FaultNoteGrp"
        Me.OptionsGroup.Padding = New System.Windows.Forms.Padding(2)
        Me.OptionsGroup.Size = New System.Drawing.Size(1087, 440)
        Me.OptionsGroup.TabIndex = 20
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Fault Note"
        '
        'BottomRadioButton
        '
        Me.BottomRadioButton.AutoSize = True
        Me.BottomRadioButton.Location = New System.Drawing.Point(801, 393)
        Me.BottomRadioButton.Margin = New System.Windows.Forms.Padding(2)
        Me.BottomRadioButton.Name = "RadioButton3"
        Me.BottomRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.BottomRadioButton.TabIndex = 24
        Me.BottomRadioButton.TabStop = True
        Me.BottomRadioButton.UseVisualStyleBackColor = True
        '
        'MiddleRadioButton
        '
        Me.MiddleRadioButton.AutoSize = True
        Me.MiddleRadioButton.Location = New System.Drawing.Point(801, 176)
        Me.MiddleRadioButton.Margin = New System.Windows.Forms.Padding(2)
        Me.MiddleRadioButton.Name = "RadioButton2"
        Me.MiddleRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.MiddleRadioButton.TabIndex = 23
        Me.MiddleRadioButton.TabStop = True
        Me.MiddleRadioButton.UseVisualStyleBackColor = True
        '
        'TopRadioButton
        '
        Me.TopRadioButton.AutoSize = True
        Me.TopRadioButton.Location = New System.Drawing.Point(801, 22)
        Me.TopRadioButton.Margin = New System.Windows.Forms.Padding(2)
        Me.TopRadioButton.Name = "RadioButton1"
        Me.TopRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.TopRadioButton.TabIndex = 22
        Me.TopRadioButton.TabStop = True
        Me.TopRadioButton.UseVisualStyleBackColor = True
        '
        'BottomLabel
        '
        Me.BottomLabel.AutoSize = True
        Me.BottomLabel.Location = New System.Drawing.Point(36, 393)
        Me.BottomLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BottomLabel.Name = "AxisLbl"
        Me.BottomLabel.Size = New System.Drawing.Size(438, 13)
        Me.BottomLabel.TabIndex = 16
        Me.BottomLabel.Text = "Labels"
        '
        'BottomComboBox
        '
        Me.BottomComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BottomComboBox.FormattingEnabled = True
        Me.BottomComboBox.Location = New System.Drawing.Point(758, 415)
        Me.BottomComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.BottomComboBox.Name = "AxisType"
        Me.BottomComboBox.Size = New System.Drawing.Size(149, 33)
        Me.BottomComboBox.TabIndex = 15
        '
        'MiddleLabel
        '
        Me.MiddleLabel.AutoSize = True
        Me.MiddleLabel.Location = New System.Drawing.Point(36, 176)
        Me.MiddleLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.MiddleLabel.Name = "VariationLbl"
        Me.MiddleLabel.Size = New System.Drawing.Size(196, 13)
        Me.MiddleLabel.TabIndex = 2
        Me.MiddleLabel.Text = "Variations"
        '
        'MiddleComboBox
        '
        Me.MiddleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MiddleComboBox.FormattingEnabled = True
        Me.MiddleComboBox.Location = New System.Drawing.Point(761, 148)
        Me.MiddleComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.MiddleComboBox.Name = "VariationType"
        Me.MiddleComboBox.Size = New System.Drawing.Size(143, 33)
        Me.MiddleComboBox.TabIndex = 3
        '
        'TopLabel
        '
        Me.TopLabel.AutoSize = True
        Me.TopLabel.Location = New System.Drawing.Point(36, 11)
        Me.TopLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TopLabel.Name = "Label1"
        Me.TopLabel.Size = New System.Drawing.Size(544, 13)
        Me.TopLabel.TabIndex = 0
        Me.TopLabel.Text = "Fault Notes"
        '
        'TopComboBox
        '
        Me.TopComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TopComboBox.FormattingEnabled = True
        Me.TopComboBox.Location = New System.Drawing.Point(551, 38)
        Me.TopComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TopComboBox.Name = "FaultNoteType"
        Me.TopComboBox.Size = New System.Drawing.Size(199, 33)
        Me.TopComboBox.TabIndex = 1
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.PrimaryButton)
        Me.ButtonGroup.Controls.Add(Me.SecondaryButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(0, 440)
        Me.ButtonGroup.Name = "Panel1"
        Me.ButtonGroup.Size = New System.Drawing.Size(2203, 112)
        Me.ButtonGroup.TabIndex = 16
        Me.ButtonGroup.TabStop = False
        '
        'PrimaryButton
        '
        Me.PrimaryButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.PrimaryButton.Location = New System.Drawing.Point(1687, 6)
        Me.PrimaryButton.Margin = New System.Windows.Forms.Padding(2)
        Me.PrimaryButton.Name = "UseGraphToSaveButton"
        Me.PrimaryButton.Size = New System.Drawing.Size(167, 50)
        Me.PrimaryButton.TabIndex = 16
        Me.PrimaryButton.Text = "Apply"
        Me.PrimaryButton.UseVisualStyleBackColor = False
        '
        'SecondaryButton
        '
        Me.SecondaryButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.SecondaryButton.Location = New System.Drawing.Point(1860, 6)
        Me.SecondaryButton.Margin = New System.Windows.Forms.Padding(2)
        Me.SecondaryButton.Name = "Button3"
        Me.SecondaryButton.Size = New System.Drawing.Size(167, 50)
        Me.SecondaryButton.TabIndex = 15
        Me.SecondaryButton.Text = "Cancel"
        Me.SecondaryButton.UseVisualStyleBackColor = False
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.ModeLabel)
        Me.ModeGroup.Controls.Add(Me.ModeComboBox)
        Me.ModeGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ModeGroup.Location = New System.Drawing.Point(0, 0)
        Me.ModeGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.ModeGroup.Name = "FaultNoteAxis"
        Me.ModeGroup.Padding = New System.Windows.Forms.Padding(2)
        Me.ModeGroup.Size = New System.Drawing.Size(1203, 440)
        Me.ModeGroup.TabIndex = 24
        Me.ModeGroup.TabStop = False
        Me.ModeGroup.Text = " "
        '
        'ModeLabel
        '
        Me.ModeLabel.AutoSize = True
        Me.ModeLabel.Location = New System.Drawing.Point(53, 49)
        Me.ModeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ModeLabel.Name = "FaultNoteRotation"
        Me.ModeLabel.Size = New System.Drawing.Size(433, 13)
        Me.ModeLabel.TabIndex = 2
        Me.ModeLabel.Text = "Rotation Type"
        '
        'ModeComboBox
        '
        Me.ModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModeComboBox.FormattingEnabled = True
        Me.ModeComboBox.Location = New System.Drawing.Point(551, 42)
        Me.ModeComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ModeComboBox.Name = "FaultNoteRotationType"
        Me.ModeComboBox.Size = New System.Drawing.Size(198, 33)
        Me.ModeComboBox.TabIndex = 2
        '
        'CorrelationSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2203, 552)
        Me.Controls.Add(Me.PickerGroup)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.ButtonGroup)
        Me.Name = "FaultNotePreference"
        Me.ShowIcon = False
        Me.Text = "Preferences"
        Me.PickerGroup.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ButtonGroup.ResumeLayout(False)
        Me.ModeGroup.ResumeLayout(False)
        Me.ModeGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PickerGroup As GroupBox
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents PickerComboBox As ComboBox
    Friend WithEvents PickerLabel As Label
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents BottomRadioButton As RadioButton
    Friend WithEvents MiddleRadioButton As RadioButton
    Friend WithEvents TopRadioButton As RadioButton
    Friend WithEvents BottomLabel As Label
    Friend WithEvents BottomComboBox As ComboBox
    Friend WithEvents MiddleLabel As Label
    Friend WithEvents MiddleComboBox As ComboBox
    Friend WithEvents TopLabel As Label
    Friend WithEvents TopComboBox As ComboBox
    Friend WithEvents ButtonGroup As GroupBox
    Friend WithEvents PrimaryButton As Button
    Friend WithEvents SecondaryButton As Button
    Friend WithEvents ModeGroup As GroupBox
    Friend WithEvents ModeLabel As Label
    Friend WithEvents ModeComboBox As ComboBox
End Class
