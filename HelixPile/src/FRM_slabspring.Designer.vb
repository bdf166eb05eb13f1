<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_slabspring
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
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.StiffnessGroup = New System.Windows.Forms.GroupBox()
        Me.KzUnitLabel = New System.Windows.Forms.Label()
        Me.KzTextBox = New System.Windows.Forms.TextBox()
        Me.KzLabel = New System.Windows.Forms.Label()
        Me.KyUnitLabel = New System.Windows.Forms.Label()
        Me.KyTextBox = New System.Windows.Forms.TextBox()
        Me.KyLabel = New System.Windows.Forms.Label()
        Me.KxUnitLabel = New System.Windows.Forms.Label()
        Me.KxTextBox = New System.Windows.Forms.TextBox()
        Me.KxLabel = New System.Windows.Forms.Label()
        Me.OffsetGroup = New System.Windows.Forms.GroupBox()
        Me.YcUnitLabel = New System.Windows.Forms.Label()
        Me.XcTextBox = New System.Windows.Forms.TextBox()
        Me.XcUnitLabel = New System.Windows.Forms.Label()
        Me.XcLabel = New System.Windows.Forms.Label()
        Me.YcTextBox = New System.Windows.Forms.TextBox()
        Me.YcLabel = New System.Windows.Forms.Label()
        Me.NameGroup = New System.Windows.Forms.GroupBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup.SuspendLayout()
        Me.StiffnessGroup.SuspendLayout()
        Me.OffsetGroup.SuspendLayout()
        Me.NameGroup.SuspendLayout()
        Me.ButtonGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.StiffnessGroup)
        Me.MainGroup.Controls.Add(Me.OffsetGroup)
        Me.MainGroup.Controls.Add(Me.NameGroup)
        Me.MainGroup.Controls.Add(Me.ButtonGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.MainGroup.Name = StringResources.Decode("", 63034)
        Me.MainGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2077), NumericConstants.GetInt(2087))
        Me.MainGroup.TabIndex = NumericConstants.GetInt(301)
        Me.MainGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.MainGroup.Text = StringResources.Decode("", 59570)
        '
        'StiffnessGroup
        '
        Me.StiffnessGroup.Controls.Add(Me.KzUnitLabel)
        Me.StiffnessGroup.Controls.Add(Me.KzTextBox)
        Me.StiffnessGroup.Controls.Add(Me.KzLabel)
        Me.StiffnessGroup.Controls.Add(Me.KyUnitLabel)
        Me.StiffnessGroup.Controls.Add(Me.KyTextBox)
        Me.StiffnessGroup.Controls.Add(Me.KyLabel)
        Me.StiffnessGroup.Controls.Add(Me.KxUnitLabel)
        Me.StiffnessGroup.Controls.Add(Me.KxTextBox)
        Me.StiffnessGroup.Controls.Add(Me.KxLabel)
        Me.StiffnessGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StiffnessGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.StiffnessGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(352))
        Me.StiffnessGroup.Name = StringResources.Decode("", 62321)
        Me.StiffnessGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(420), NumericConstants.GetInt(1516))
        Me.StiffnessGroup.TabIndex = NumericConstants.GetInt(298)
        Me.StiffnessGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.StiffnessGroup.Text = StringResources.Decode("", 60337)
        '
        'KzUnitLabel
        '
        Me.KzUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1360), NumericConstants.GetInt(376))
        Me.KzUnitLabel.Name = StringResources.Decode("", 57886)
        Me.KzUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(42))
        Me.KzUnitLabel.TabIndex = NumericConstants.GetInt(298)
        Me.KzUnitLabel.Text = StringResources.Decode("", 63516)
        Me.KzUnitLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'KzTextBox
        '
        Me.KzTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.KzTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(376))
        Me.KzTextBox.Name = StringResources.Decode("", 62109)
        Me.KzTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(42))
        Me.KzTextBox.TabIndex = NumericConstants.GetInt(293)
        '
        'KzLabel
        '
        Me.KzLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(21), NumericConstants.GetInt(376))
        Me.KzLabel.Name = StringResources.Decode("", 59693)
        Me.KzLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(843), NumericConstants.GetInt(66))
        Me.KzLabel.TabIndex = NumericConstants.GetInt(390)
        Me.KzLabel.Text = StringResources.Decode("", 57499)
        Me.KzLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'KyUnitLabel
        '
        Me.KyUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1360), NumericConstants.GetInt(263))
        Me.KyUnitLabel.Name = StringResources.Decode("", 61137)
        Me.KyUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(42))
        Me.KyUnitLabel.TabIndex = NumericConstants.GetInt(301)
        Me.KyUnitLabel.Text = StringResources.Decode("", 63516)
        Me.KyUnitLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'KyTextBox
        '
        Me.KyTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.KyTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(263))
        Me.KyTextBox.Name = StringResources.Decode("", 62179)
        Me.KyTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(42))
        Me.KyTextBox.TabIndex = NumericConstants.GetInt(306)
        '
        'KyLabel
        '
        Me.KyLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(21), NumericConstants.GetInt(263))
        Me.KyLabel.Name = StringResources.Decode("", 57461)
        Me.KyLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(843), NumericConstants.GetInt(66))
        Me.KyLabel.TabIndex = NumericConstants.GetInt(304)
        Me.KyLabel.Text = StringResources.Decode("", 59069)
        Me.KyLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'KxUnitLabel
        '
        Me.KxUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1360), NumericConstants.GetInt(73))
        Me.KxUnitLabel.Name = StringResources.Decode("", 58788)
        Me.KxUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(42))
        Me.KxUnitLabel.TabIndex = NumericConstants.GetInt(263)
        Me.KxUnitLabel.Text = StringResources.Decode("", 63516)
        Me.KxUnitLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'KxTextBox
        '
        Me.KxTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.KxTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(73))
        Me.KxTextBox.Name = StringResources.Decode("", 59840)
        Me.KxTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(42))
        Me.KxTextBox.TabIndex = NumericConstants.GetInt(262)
        '
        'KxLabel
        '
        Me.KxLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(21), NumericConstants.GetInt(73))
        Me.KxLabel.Name = StringResources.Decode("", 60767)
        Me.KxLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(843), NumericConstants.GetInt(66))
        Me.KxLabel.TabIndex = NumericConstants.GetInt(54)
        Me.KxLabel.Text = StringResources.Decode("", 61595)
        Me.KxLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'OffsetGroup
        '
        Me.OffsetGroup.Controls.Add(Me.YcUnitLabel)
        Me.OffsetGroup.Controls.Add(Me.XcTextBox)
        Me.OffsetGroup.Controls.Add(Me.XcUnitLabel)
        Me.OffsetGroup.Controls.Add(Me.XcLabel)
        Me.OffsetGroup.Controls.Add(Me.YcTextBox)
        Me.OffsetGroup.Controls.Add(Me.YcLabel)
        Me.OffsetGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffsetGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.OffsetGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(295))
        Me.OffsetGroup.Name = StringResources.Decode("", 61421)
        Me.OffsetGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(420), NumericConstants.GetInt(830))
        Me.OffsetGroup.TabIndex = NumericConstants.GetInt(390)
        Me.OffsetGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.OffsetGroup.Text = StringResources.Decode("", 57423)
        '
        'YcUnitLabel
        '
        Me.YcUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1102), NumericConstants.GetInt(173))
        Me.YcUnitLabel.Name = StringResources.Decode("", 58874)
        Me.YcUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(42))
        Me.YcUnitLabel.TabIndex = NumericConstants.GetInt(294)
        Me.YcUnitLabel.Text = StringResources.Decode("", 63373)
        Me.YcUnitLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'XcTextBox
        '
        Me.XcTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.XcTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(259), NumericConstants.GetInt(66))
        Me.XcTextBox.Name = StringResources.Decode("", 62738)
        Me.XcTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(42))
        Me.XcTextBox.TabIndex = NumericConstants.GetInt(15)
        '
        'XcUnitLabel
        '
        Me.XcUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1102), NumericConstants.GetInt(66))
        Me.XcUnitLabel.Name = StringResources.Decode("", 63637)
        Me.XcUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(42))
        Me.XcUnitLabel.TabIndex = NumericConstants.GetInt(296)
        Me.XcUnitLabel.Text = StringResources.Decode("", 63373)
        Me.XcUnitLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'XcLabel
        '
        Me.XcLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(42), NumericConstants.GetInt(27))
        Me.XcLabel.Name = StringResources.Decode("", 57921)
        Me.XcLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.XcLabel.TabIndex = NumericConstants.GetInt(16)
        Me.XcLabel.Text = StringResources.Decode("", 62191)
        Me.XcLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'YcTextBox
        '
        Me.YcTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.YcTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(259), NumericConstants.GetInt(261))
        Me.YcTextBox.Name = StringResources.Decode("", 61298)
        Me.YcTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(331), NumericConstants.GetInt(42))
        Me.YcTextBox.TabIndex = NumericConstants.GetInt(17)
        '
        'YcLabel
        '
        Me.YcLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(42), NumericConstants.GetInt(261))
        Me.YcLabel.Name = StringResources.Decode("", 63662)
        Me.YcLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.YcLabel.TabIndex = NumericConstants.GetInt(18)
        Me.YcLabel.Text = StringResources.Decode("", 61611)
        Me.YcLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NameGroup
        '
        Me.NameGroup.Controls.Add(Me.NameTextBox)
        Me.NameGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.NameGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(27))
        Me.NameGroup.Name = StringResources.Decode("", 63304)
        Me.NameGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(420), NumericConstants.GetInt(301))
        Me.NameGroup.TabIndex = NumericConstants.GetInt(293)
        Me.NameGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.NameGroup.Text = StringResources.Decode("", 61879)
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(66))
        Me.NameTextBox.Name = StringResources.Decode("", 61413)
        Me.NameTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2271), NumericConstants.GetInt(42))
        Me.NameTextBox.TabIndex = NumericConstants.GetInt(1)
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(887))
        Me.ButtonGroup.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ButtonGroup.Name = StringResources.Decode("", 62697)
        Me.ButtonGroup.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.ButtonGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(420), NumericConstants.GetInt(304))
        Me.ButtonGroup.TabIndex = NumericConstants.GetInt(296)
        Me.ButtonGroup.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1069), NumericConstants.GetInt(66))
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.CancelButton.Name = StringResources.Decode("", 58865)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(75))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(0)
        Me.CancelButton.Text = StringResources.Decode("", 59258)
        Me.CancelButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1598), NumericConstants.GetInt(66))
        Me.OkButton.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3), NumericConstants.GetInt(3))
        Me.OkButton.Name = StringResources.Decode("", 58371)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(75))
        Me.OkButton.TabIndex = NumericConstants.GetInt(1)
        Me.OkButton.Text = StringResources.Decode("", 60683)
        Me.OkButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'FRM_slabspring
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2077), NumericConstants.GetInt(2087))
        Me.Controls.Add(Me.MainGroup)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = StringResources.Decode("", 62674)
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.Text = StringResources.Decode("", 63619)
        Me.MainGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.StiffnessGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.StiffnessGroup.PerformLayout()
        Me.OffsetGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.OffsetGroup.PerformLayout()
        Me.NameGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.NameGroup.PerformLayout()
        Me.ButtonGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub
    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NameGroup As System.Windows.Forms.GroupBox
    Friend WithEvents XcTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YcLabel As System.Windows.Forms.Label
    Friend WithEvents YcTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XcLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OffsetGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StiffnessGroup As System.Windows.Forms.GroupBox
    Friend WithEvents KxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KxLabel As System.Windows.Forms.Label
    Friend WithEvents KxUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonGroup As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents KzUnitLabel As System.Windows.Forms.Label
    Friend WithEvents KzTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KzLabel As System.Windows.Forms.Label
    Friend WithEvents KyUnitLabel As System.Windows.Forms.Label
    Friend WithEvents KyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KyLabel As System.Windows.Forms.Label
    Friend WithEvents YcUnitLabel As System.Windows.Forms.Label
    Friend WithEvents XcUnitLabel As System.Windows.Forms.Label
End Class
