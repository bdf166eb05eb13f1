<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_NonHelicalSections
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
        Me.MainGroupBox = New System.Windows.Forms.GroupBox()
        Me.InputTextBox = New System.Windows.Forms.TextBox()
        Me.FooterGroupBox = New System.Windows.Forms.GroupBox()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.SuffixLabel = New System.Windows.Forms.Label()
        Me.OptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ActionButton = New Elegant.Ui.Button()
        Me.MainGroupBox.SuspendLayout()
        Me.FooterGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroupBox
        '
        Me.MainGroupBox.Controls.Add(Me.InputTextBox)
        Me.MainGroupBox.Controls.Add(Me.FooterGroupBox)
        Me.MainGroupBox.Controls.Add(Me.OptionCheckBox)
        Me.MainGroupBox.Controls.Add(Me.ActionButton)
        Me.MainGroupBox.Dock = CType(NumericConstants.GetInt(0), System.Windows.Forms.DockStyle)
        Me.MainGroupBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.MainGroupBox.Name = StringResources.Decode("", 61296)
        Me.MainGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(372), NumericConstants.GetInt(358))
        Me.MainGroupBox.TabIndex = NumericConstants.GetInt(31)
        Me.MainGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.MainGroupBox.Text = StringResources.Decode("", 63278)
        '
        'InputTextBox
        '
        Me.InputTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(397), NumericConstants.GetInt(37))
        Me.InputTextBox.Name = StringResources.Decode("", 60820)
        Me.InputTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(42))
        Me.InputTextBox.TabIndex = NumericConstants.GetInt(20)
        '
        'FooterGroupBox
        '
        Me.FooterGroupBox.Controls.Add(Me.UnitLabel)
        Me.FooterGroupBox.Controls.Add(Me.ValueTextBox)
        Me.FooterGroupBox.Controls.Add(Me.SuffixLabel)
        Me.FooterGroupBox.Dock = CType(NumericConstants.GetInt(3), System.Windows.Forms.DockStyle)
        Me.FooterGroupBox.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(374))
        Me.FooterGroupBox.Name = StringResources.Decode("", 60748)
        Me.FooterGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2275), NumericConstants.GetInt(259))
        Me.FooterGroupBox.TabIndex = NumericConstants.GetInt(434)
        Me.FooterGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.FooterGroupBox.Text = StringResources.Decode("", 60562)
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font(StringResources.Decode("", 61910), NumericConstants.GetFloat(10), CType(NumericConstants.GetInt(0), System.Drawing.FontStyle), CType(NumericConstants.GetInt(2), System.Drawing.GraphicsUnit), CByte(NumericConstants.GetInt(1)))
        Me.UnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(42))
        Me.UnitLabel.Name = StringResources.Decode("", 58494)
        Me.UnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(1100), NumericConstants.GetInt(26))
        Me.UnitLabel.TabIndex = NumericConstants.GetInt(344)
        Me.UnitLabel.Text = StringResources.Decode("", 60562)
        Me.UnitLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ValueTextBox
        '
        Me.ValueTextBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(444), NumericConstants.GetInt(444), NumericConstants.GetInt(169))
        Me.ValueTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(447), NumericConstants.GetInt(14))
        Me.ValueTextBox.Name = StringResources.Decode("", 61383)
        Me.ValueTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(874), NumericConstants.GetInt(42))
        Me.ValueTextBox.TabIndex = NumericConstants.GetInt(410)
        Me.ValueTextBox.Text = StringResources.Decode("", 58885)
        '
        'SuffixLabel
        '
        Me.SuffixLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.SuffixLabel.Name = StringResources.Decode("", 62914)
        Me.SuffixLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.SuffixLabel.TabIndex = NumericConstants.GetInt(350)
        Me.SuffixLabel.Text = StringResources.Decode("", 58438)
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.OptionCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(1086))
        Me.OptionCheckBox.Name = StringResources.Decode("", 58988)
        Me.OptionCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(430), NumericConstants.GetInt(28))
        Me.OptionCheckBox.TabIndex = NumericConstants.GetInt(875)
        Me.OptionCheckBox.Text = StringResources.Decode("", 63455)
        Me.OptionCheckBox.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'ActionButton
        '
        Me.ActionButton.Id = StringResources.Decode("", 61204)
        Me.ActionButton.Location = New System.Drawing.Point(NumericConstants.GetInt(68), NumericConstants.GetInt(82))
        Me.ActionButton.Name = StringResources.Decode("", 63521)
        Me.ActionButton.Size = New System.Drawing.Size(NumericConstants.GetInt(895), NumericConstants.GetInt(72))
        Me.ActionButton.TabIndex = NumericConstants.GetInt(303)
        Me.ActionButton.Text = StringResources.Decode("", 63079)
        Me.ActionButton.WordWrap = NumericConstants.GetInt(0) <> 0
        '
        'FRM_NonHelicalSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(372), NumericConstants.GetInt(63))
        Me.Controls.Add(Me.MainGroupBox)
        Me.Name = StringResources.Decode("", 59786)
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = StringResources.Decode("", 59786)
        Me.MainGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.MainGroupBox.PerformLayout()
        Me.FooterGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.FooterGroupBox.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub
    Friend WithEvents MainGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents InputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FooterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SuffixLabel As System.Windows.Forms.Label
    Friend WithEvents OptionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ActionButton As Global.Elegant.Ui.Button
End Class
