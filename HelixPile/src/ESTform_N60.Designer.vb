<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_N60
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
        Me.components = New System.ComponentModel.Container
        Me.UnitLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.MethodLabel = New System.Windows.Forms.Label
        Me.CaptionLabel = New System.Windows.Forms.Label
        Me.SubCaptionLabel = New System.Windows.Forms.Label
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.HeadingLabel = New System.Windows.Forms.Label
        Me.EquationLabel = New System.Windows.Forms.Label
        Me.HammerLabel = New System.Windows.Forms.Label
        Me.StressLabel = New System.Windows.Forms.Label
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.CorrectedValueLabel = New System.Windows.Forms.Label
        Me.UnitNoteLabel = New System.Windows.Forms.Label
        Me.N60ValueLabel = New System.Windows.Forms.Label
        Me.SymbolLabel = New System.Windows.Forms.Label
        Me.SoilLabel = New System.Windows.Forms.Label
        Me.DepthLabel = New System.Windows.Forms.Label
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel = New Elegant.Ui.Panel
        Me.ApplyButton = New Elegant.Ui.Button
        Me.OkButton = New Elegant.Ui.Button
        Me.ResultGroup = New System.Windows.Forms.GroupBox
        Me.ResultTextBox = New Elegant.Ui.TextBox
        Me.MethodGroup = New System.Windows.Forms.GroupBox
        Me.JamiolkowskiRadio = New Elegant.Ui.RadioButton
        Me.LiaoRadio = New Elegant.Ui.RadioButton
        Me.InputGroup = New System.Windows.Forms.GroupBox
        Me.HammerTextBox = New Elegant.Ui.TextBox
        Me.SVeffTextBox = New Elegant.Ui.TextBox
        Me.SptTextBox = New Elegant.Ui.TextBox
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.ResultGroup.SuspendLayout()
        Me.MethodGroup.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(315, 68)
        Me.UnitLabel.Name = "TB_N60U"
        Me.UnitLabel.Size = New System.Drawing.Size(37, 28)
        Me.UnitLabel.TabIndex = 28
        Me.UnitLabel.Text = "-"
        Me.UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(416, 42)
        Me.DescriptionLabel.Name = "Label11"
        Me.DescriptionLabel.Size = New System.Drawing.Size(75, 67)
        Me.DescriptionLabel.TabIndex = 69
        Me.DescriptionLabel.Text = "Base on peak soil pressure 100 kPa"
        '
        'MethodLabel
        '
        Me.MethodLabel.Font = New System.Drawing.Font("Times New Roman", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MethodLabel.Location = New System.Drawing.Point(417, 27)
        Me.MethodLabel.Name = "Label12"
        Me.MethodLabel.Size = New System.Drawing.Size(82, 42)
        Me.MethodLabel.TabIndex = 67
        Me.MethodLabel.Text = "Suggest Equal N60 Value"
        Me.MethodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabel.Location = New System.Drawing.Point(44, 73)
        Me.CaptionLabel.Name = "Label7"
        Me.CaptionLabel.Size = New System.Drawing.Size(70, 27)
        Me.CaptionLabel.TabIndex = 26
        Me.CaptionLabel.Text = "Equation"
        '
        'SubCaptionLabel
        '
        Me.SubCaptionLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.SubCaptionLabel.Location = New System.Drawing.Point(32, 66)
        Me.SubCaptionLabel.Name = "Label8"
        Me.SubCaptionLabel.Size = New System.Drawing.Size(27, 27)
        Me.SubCaptionLabel.TabIndex = 27
        Me.SubCaptionLabel.Text = "Eq."
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(6, 69)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(174, 27)
        Me.TitleLabel.TabIndex = 2
        Me.TitleLabel.Text = "EST_N60 Factors"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HeadingLabel
        '
        Me.HeadingLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(418, 68)
        Me.HeadingLabel.Name = "N60jam"
        Me.HeadingLabel.Size = New System.Drawing.Size(67, 67)
        Me.HeadingLabel.TabIndex = 22
        Me.HeadingLabel.Text = "YES"
        '
        'EquationLabel
        '
        Me.EquationLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EquationLabel.Location = New System.Drawing.Point(419, 26)
        Me.EquationLabel.Name = "Label9"
        Me.EquationLabel.Size = New System.Drawing.Size(74, 67)
        Me.EquationLabel.TabIndex = 21
        Me.EquationLabel.Text = "Applied"
        '
        'HammerLabel
        '
        Me.HammerLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HammerLabel.Location = New System.Drawing.Point(325, 67)
        Me.HammerLabel.Name = "Label5"
        Me.HammerLabel.Size = New System.Drawing.Size(73, 67)
        Me.HammerLabel.TabIndex = 20
        Me.HammerLabel.Text = "factor method of efficiency"
        '
        'StressLabel
        '
        Me.StressLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StressLabel.Location = New System.Drawing.Point(404, 68)
        Me.StressLabel.Name = "Label6"
        Me.StressLabel.Size = New System.Drawing.Size(174, 67)
        Me.StressLabel.TabIndex = 19
        Me.StressLabel.Text = "By Automatic Triple Hammer Method"
        '
        'NoteLabel
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(343, 68)
        Me.NoteLabel.Name = "Label2"
        Me.NoteLabel.Size = New System.Drawing.Size(262, 67)
        Me.NoteLabel.TabIndex = 18
        Me.NoteLabel.Text = "mean of measured N60 between 1m above soil surface to 1m below soil surface"
        '
        'CorrectedValueLabel
        '
        Me.CorrectedValueLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrectedValueLabel.Location = New System.Drawing.Point(403, 67)
        Me.CorrectedValueLabel.Name = "Label10"
        Me.CorrectedValueLabel.Size = New System.Drawing.Size(290, 67)
        Me.CorrectedValueLabel.TabIndex = 6
        Me.CorrectedValueLabel.Text = "By Automatic Triple Hammer Method"
        '
        'UnitNoteLabel
        '
        Me.UnitNoteLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitNoteLabel.Location = New System.Drawing.Point(410, 69)
        Me.UnitNoteLabel.Name = "Label18"
        Me.UnitNoteLabel.Size = New System.Drawing.Size(43, 67)
        Me.UnitNoteLabel.TabIndex = 5
        Me.UnitNoteLabel.Text = "-"
        '
        'N60ValueLabel
        '
        Me.N60ValueLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N60ValueLabel.Location = New System.Drawing.Point(288, 69)
        Me.N60ValueLabel.Name = "Label3"
        Me.N60ValueLabel.Size = New System.Drawing.Size(73, 67)
        Me.N60ValueLabel.TabIndex = 4
        Me.N60ValueLabel.Text = "SVeff"
        '
        'SymbolLabel
        '
        Me.SymbolLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SymbolLabel.Location = New System.Drawing.Point(259, 70)
        Me.SymbolLabel.Name = "Label4"
        Me.SymbolLabel.Size = New System.Drawing.Size(67, 67)
        Me.SymbolLabel.TabIndex = 3
        Me.SymbolLabel.Text = "YES"
        '
        'SoilLabel
        '
        Me.SoilLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SoilLabel.Location = New System.Drawing.Point(68, 43)
        Me.SoilLabel.Name = "TB_NK"
        Me.SoilLabel.Size = New System.Drawing.Size(67, 67)
        Me.SoilLabel.TabIndex = 2
        Me.SoilLabel.Text = "Applied"
        '
        'DepthLabel
        '
        Me.DepthLabel.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DepthLabel.Location = New System.Drawing.Point(6, 70)
        Me.DepthLabel.Name = "TB_BETAK"
        Me.DepthLabel.Size = New System.Drawing.Size(67, 67)
        Me.DepthLabel.TabIndex = 1
        Me.DepthLabel.Text = "SVeff"
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ApplyButton)
        Me.MainPanel.Controls.Add(Me.OkButton)
        Me.MainPanel.Controls.Add(Me.ResultGroup)
        Me.MainPanel.Controls.Add(Me.MethodGroup)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "ff316442-c7d9-41ad-885c-846e58175d30"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(420, 421)
        Me.MainPanel.TabIndex = 5
        Me.MainPanel.Text = "Panel1"
        '
        'ApplyButton
        '
        Me.ApplyButton.Id = "9bfaae4a-5bac-47fc-a327-dfe2ac002d11"
        Me.ApplyButton.Location = New System.Drawing.Point(422, 423)
        Me.ApplyButton.Name = "RibbonButton1"
        Me.ApplyButton.Size = New System.Drawing.Size(362, 76)
        Me.ApplyButton.TabIndex = 6
        Me.ApplyButton.Text = "Cancel"
        Me.ApplyButton.WordWrap = True
        '
        'OkButton
        '
        Me.OkButton.Id = "f2797f26-eee1-45d2-89ec-5b1c6a09cbc1"
        Me.OkButton.Location = New System.Drawing.Point(299, 423)
        Me.OkButton.Name = "BTN_OK"
        Me.OkButton.Size = New System.Drawing.Size(424, 76)
        Me.OkButton.TabIndex = 6
        Me.OkButton.Text = "OK"
        Me.OkButton.WordWrap = True
        '
        'ResultGroup
        '
        Me.ResultGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ResultGroup.Controls.Add(Me.StressLabel)
        Me.ResultGroup.Controls.Add(Me.NoteLabel)
        Me.ResultGroup.Controls.Add(Me.CorrectedValueLabel)
        Me.ResultGroup.Controls.Add(Me.UnitNoteLabel)
        Me.ResultGroup.Controls.Add(Me.ResultTextBox)
        Me.ResultGroup.Controls.Add(Me.SoilLabel)
        Me.ResultGroup.Controls.Add(Me.DepthLabel)
        Me.ResultGroup.Controls.Add(Me.HeadingLabel)
        Me.ResultGroup.Controls.Add(Me.EquationLabel)
        Me.ResultGroup.Controls.Add(Me.SymbolLabel)
        Me.ResultGroup.Controls.Add(Me.HammerLabel)
        Me.ResultGroup.Controls.Add(Me.N60ValueLabel)
        Me.ResultGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.ResultGroup.Location = New System.Drawing.Point(3, 375)
        Me.ResultGroup.Name = "GroupBox3"
        Me.ResultGroup.Size = New System.Drawing.Size(425, 294)
        Me.ResultGroup.TabIndex = 2
        Me.ResultGroup.TabStop = False
        Me.ResultGroup.Text = "Method of N60 Measurement"
        '
        'ResultTextBox
        '
        Me.ResultTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ResultTextBox.Enabled = False
        Me.ResultTextBox.Id = "b2fa91b5-b2eb-4584-9f9c-80de8aea472f"
        Me.ResultTextBox.Location = New System.Drawing.Point(426, 67)
        Me.ResultTextBox.Name = "N60"
        Me.ResultTextBox.Size = New System.Drawing.Size(290, 67)
        Me.ResultTextBox.TabIndex = 25
        Me.ResultTextBox.TextEditorWidth = 301
        '
        'MethodGroup
        '
        Me.MethodGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MethodGroup.Controls.Add(Me.JamiolkowskiRadio)
        Me.MethodGroup.Controls.Add(Me.LiaoRadio)
        Me.MethodGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.MethodGroup.Location = New System.Drawing.Point(3, 290)
        Me.MethodGroup.Name = "GroupBox2"
        Me.MethodGroup.Size = New System.Drawing.Size(425, 304)
        Me.MethodGroup.TabIndex = 1
        Me.MethodGroup.TabStop = False
        Me.MethodGroup.Text = "The Suitable Estimation"
        '
        'JamiolkowskiRadio
        '
        Me.JamiolkowskiRadio.Id = "5b91662b-6bdc-43ab-b3d7-8e4397a5c0c2"
        Me.JamiolkowskiRadio.Location = New System.Drawing.Point(427, 27)
        Me.JamiolkowskiRadio.Name = "JamiolkowsK"
        Me.JamiolkowskiRadio.Size = New System.Drawing.Size(44, 74)
        Me.JamiolkowskiRadio.TabIndex = 1
        Me.JamiolkowskiRadio.Text = ":="
        '
        'LiaoRadio
        '
        Me.LiaoRadio.Id = "464ddfeb-fb34-42f6-a0dc-cb9d2af437bb"
        Me.LiaoRadio.Location = New System.Drawing.Point(20, 27)
        Me.LiaoRadio.Name = "LiaonNoDim"
        Me.LiaoRadio.Size = New System.Drawing.Size(428, 74)
        Me.LiaoRadio.TabIndex = 0
        Me.LiaoRadio.Text = "N60.CN = 46.Soe_eff^1.5  (Liao and Whitman,1986)"
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.HammerTextBox)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.SVeffTextBox)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.SptTextBox)
        Me.InputGroup.Controls.Add(Me.SubCaptionLabel)
        Me.InputGroup.Controls.Add(Me.DescriptionLabel)
        Me.InputGroup.Controls.Add(Me.CaptionLabel)
        Me.InputGroup.Controls.Add(Me.MethodLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(137, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(3, 3)
        Me.InputGroup.Name = "GroupBox1"
        Me.InputGroup.Size = New System.Drawing.Size(425, 263)
        Me.InputGroup.TabIndex = 0
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Suggestion To Determine 'N60'"
        '
        'HammerTextBox
        '
        Me.HammerTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.HammerTextBox.Id = "00778217-02f6-48f8-92e1-75086189222c"
        Me.HammerTextBox.Location = New System.Drawing.Point(429, 42)
        Me.HammerTextBox.Name = "TXT_NHAMMER"
        Me.HammerTextBox.Size = New System.Drawing.Size(80, 67)
        Me.HammerTextBox.TabIndex = 2
        Me.HammerTextBox.Text = "0"
        Me.HammerTextBox.TextEditorWidth = 75
        '
        'SVeffTextBox
        '
        Me.SVeffTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SVeffTextBox.Id = "c6675780-1d5c-4cf5-9233-e6bdc206c395"
        Me.SVeffTextBox.Location = New System.Drawing.Point(427, 42)
        Me.SVeffTextBox.Name = "TXT_SVeff"
        Me.SVeffTextBox.Size = New System.Drawing.Size(290, 67)
        Me.SVeffTextBox.TabIndex = 1
        Me.SVeffTextBox.Text = "0.5"
        Me.SVeffTextBox.TextEditorWidth = 301
        '
        'SptTextBox
        '
        Me.SptTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SptTextBox.Id = "7cf3c0be-7543-4ea2-8c80-523930c7956a"
        Me.SptTextBox.Location = New System.Drawing.Point(296, 42)
        Me.SptTextBox.Name = "TXT_nSPT"
        Me.SptTextBox.Size = New System.Drawing.Size(290, 67)
        Me.SptTextBox.TabIndex = 0
        Me.SptTextBox.Text = "100"
        Me.SptTextBox.TextEditorWidth = 301
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_N60
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 421)
        Me.Controls.Add(Me.MainPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_N60"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SPT Correction by Different Methods"
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.ResultGroup.ResumeLayout(False)
        Me.ResultGroup.PerformLayout()
        Me.MethodGroup.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SubCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents N60ValueLabel As System.Windows.Forms.Label
    Friend WithEvents SymbolLabel As System.Windows.Forms.Label
    Friend WithEvents SoilLabel As System.Windows.Forms.Label
    Friend WithEvents DepthLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents CorrectedValueLabel As System.Windows.Forms.Label
    Friend WithEvents UnitNoteLabel As System.Windows.Forms.Label
    Friend WithEvents HammerLabel As System.Windows.Forms.Label
    Friend WithEvents StressLabel As System.Windows.Forms.Label
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents EquationLabel As System.Windows.Forms.Label
    Friend WithEvents MethodLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ResultGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MethodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents JamiolkowskiRadio As Elegant.Ui.RadioButton
    Friend WithEvents LiaoRadio As Elegant.Ui.RadioButton
    Friend WithEvents HammerTextBox As Elegant.Ui.TextBox
    Friend WithEvents SVeffTextBox As Elegant.Ui.TextBox
    Friend WithEvents SptTextBox As Elegant.Ui.TextBox
    Friend WithEvents ResultTextBox As Elegant.Ui.TextBox
    Friend WithEvents ApplyButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
