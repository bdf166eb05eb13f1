<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_DynamicAnalysisOptions
    Inherits System.Windows.Forms.Form

    'Shakllanuvchi Formaning Dispose metodi komponentlar ro'yxatini tozalash uchun.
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

    'Windows Form Designer tomonidan talab qilinadi
    Private components As System.ComponentModel.IContainer

    'INFO: Quyidagi protsedura Windows Form Designer yordamida kerak.
    'U Windows Form disayner yordamida o'zgartirilishi mumkin.  
    'U mukarrar kod muharriri bilan o'zgartirilmasligi kerak.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CancelBtn = New Elegant.Ui.Button()
        Me.OkBtn = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.NLabel = New System.Windows.Forms.Label()
        Me.NTextBox = New Elegant.Ui.TextBox()
        Me.DtLabel = New System.Windows.Forms.Label()
        Me.DtTextBox = New Elegant.Ui.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.InputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.Id = Global.HelixPile.StringResources.Decode("", 61838)
        Me.CancelBtn.Location = New System.Drawing.Point(NumericConstants.GetInt(469), NumericConstants.GetInt(1082))
        Me.CancelBtn.Name = Global.HelixPile.StringResources.Decode("", 61597)
        Me.CancelBtn.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CancelBtn.TabIndex = NumericConstants.GetInt(173)
        Me.CancelBtn.Text = Global.HelixPile.StringResources.Decode("", 62477)
        '
        'OkBtn
        '
        Me.OkBtn.Id = Global.HelixPile.StringResources.Decode("", 57375)
        Me.OkBtn.Location = New System.Drawing.Point(NumericConstants.GetInt(63), NumericConstants.GetInt(1082))
        Me.OkBtn.Name = Global.HelixPile.StringResources.Decode("", 60994)
        Me.OkBtn.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.OkBtn.TabIndex = NumericConstants.GetInt(260)
        Me.OkBtn.Text = Global.HelixPile.StringResources.Decode("", 58336)
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.NLabel)
        Me.InputGroup.Controls.Add(Me.NTextBox)
        Me.InputGroup.Controls.Add(Me.DtLabel)
        Me.InputGroup.Controls.Add(Me.DtTextBox)
        Me.InputGroup.Controls.Add(Me.DescriptionLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.InputGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(23))
        Me.InputGroup.Name = Global.HelixPile.StringResources.Decode("", 62660)
        Me.InputGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(363))
        Me.InputGroup.TabIndex = NumericConstants.GetInt(259)
        Me.InputGroup.TabStop = CBool(NumericConstants.GetInt(1))
        Me.InputGroup.Text = Global.HelixPile.StringResources.Decode("", 60695)
        '
        'NLabel
        '
        Me.NLabel.AutoSize = CBool(NumericConstants.GetInt(0))
        Me.NLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(28), NumericConstants.GetInt(54))
        Me.NLabel.Name = Global.HelixPile.StringResources.Decode("", 58432)
        Me.NLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(362), NumericConstants.GetInt(24))
        Me.NLabel.TabIndex = NumericConstants.GetInt(22)
        Me.NLabel.Text = Global.HelixPile.StringResources.Decode("", 60268)
        '
        'NTextBox
        '
        Me.NTextBox.Id = Global.HelixPile.StringResources.Decode("", 62398)
        Me.NTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1099), NumericConstants.GetInt(173))
        Me.NTextBox.Name = Global.HelixPile.StringResources.Decode("", 59213)
        Me.NTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(261), NumericConstants.GetInt(67))
        Me.NTextBox.TabIndex = NumericConstants.GetInt(20)
        Me.NTextBox.Text = Global.HelixPile.StringResources.Decode("", 57986)
        Me.NTextBox.TextEditorWidth = NumericConstants.GetInt(39)
        '
        'DtLabel
        '
        Me.DtLabel.AutoSize = CBool(NumericConstants.GetInt(0))
        Me.DtLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(28), NumericConstants.GetInt(42))
        Me.DtLabel.Name = Global.HelixPile.StringResources.Decode("", 63414)
        Me.DtLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(342), NumericConstants.GetInt(24))
        Me.DtLabel.TabIndex = NumericConstants.GetInt(19)
        Me.DtLabel.Text = Global.HelixPile.StringResources.Decode("", 60516)
        '
        'DtTextBox
        '
        Me.DtTextBox.Id = Global.HelixPile.StringResources.Decode("", 60369)
        Me.DtTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1099), NumericConstants.GetInt(27))
        Me.DtTextBox.Name = Global.HelixPile.StringResources.Decode("", 59127)
        Me.DtTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(261), NumericConstants.GetInt(67))
        Me.DtTextBox.TabIndex = NumericConstants.GetInt(0)
        Me.DtTextBox.Text = Global.HelixPile.StringResources.Decode("", 57986)
        Me.DtTextBox.TextEditorWidth = NumericConstants.GetInt(39)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(435), NumericConstants.GetInt(42))
        Me.DescriptionLabel.Name = Global.HelixPile.StringResources.Decode("", 62425)
        Me.DescriptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.DescriptionLabel.TabIndex = NumericConstants.GetInt(2)
        Me.DescriptionLabel.Text = Global.HelixPile.StringResources.Decode("", 62453)
        '
        'FRM_DynamicAnalysisOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2111), NumericConstants.GetInt(30))
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.InputGroup)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = CBool(NumericConstants.GetInt(1))
        Me.MinimizeBox = CBool(NumericConstants.GetInt(1))
        Me.Name = Global.HelixPile.StringResources.Decode("", 61506)
        Me.ShowIcon = CBool(NumericConstants.GetInt(1))
        Me.ShowInTaskbar = CBool(NumericConstants.GetInt(1))
        Me.Text = Global.HelixPile.StringResources.Decode("", 63401)
        Me.InputGroup.ResumeLayout(CBool(NumericConstants.GetInt(1)))
        Me.InputGroup.PerformLayout()
        Me.ResumeLayout(CBool(NumericConstants.GetInt(1)))

    End Sub
    Friend WithEvents CancelBtn As Elegant.Ui.Button
    Friend WithEvents OkBtn As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DtLabel As System.Windows.Forms.Label
    Friend WithEvents DtTextBox As Elegant.Ui.TextBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents NLabel As System.Windows.Forms.Label
    Friend WithEvents NTextBox As Elegant.Ui.TextBox
End Class
