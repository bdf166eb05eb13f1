<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_DR_qC
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_DR_qC))
        Me.ResultUnitLabel = New System.Windows.Forms.Label()
        Me.QcTitleLabel = New System.Windows.Forms.Label()
        Me.SveUnitLabel = New System.Windows.Forms.Label()
        Me.DrUnitLabel = New System.Windows.Forms.Label()
        Me.QcUnitTwoLabel = New System.Windows.Forms.Label()
        Me.DrUnitTwoLabel = New System.Windows.Forms.Label()
        Me.SveUnitTwoLabel = New System.Windows.Forms.Label()
        Me.RangeLabel = New System.Windows.Forms.Label()
        Me.DrCaptionLabel = New System.Windows.Forms.Label()
        Me.SveCaptionLabel = New System.Windows.Forms.Label()
        Me.QcCaptionLabel = New System.Windows.Forms.Label()
        Me.StressCaptionLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.UnitCaptionLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.QcUnitLabel = New System.Windows.Forms.Label()
        Me.DrLabel = New System.Windows.Forms.Label()
        Me.SveLabel = New System.Windows.Forms.Label()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.InputErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.NoteBox = New System.Windows.Forms.TextBox()
        Me.ValuesGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.DrInput = New Elegant.Ui.TextBox()
        Me.ConvertedSveInput = New Elegant.Ui.TextBox()
        Me.SveInput = New Elegant.Ui.TextBox()
        Me.QcInput = New Elegant.Ui.TextBox()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InputGroup.SuspendLayout()
        Me.ValuesGroup.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultUnitLabel
        '
        Me.ResultUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultUnitLabel.Location = New System.Drawing.Point(284, 34)
        Me.ResultUnitLabel.Name = "ResultUnitLabel"
        Me.ResultUnitLabel.Size = New System.Drawing.Size(285, 68)
        Me.ResultUnitLabel.TabIndex = 286
        Me.ResultUnitLabel.Text = "."
        Me.ResultUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QcTitleLabel
        '
        Me.QcTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QcTitleLabel.Location = New System.Drawing.Point(174, 287)
        Me.QcTitleLabel.Name = "QcTitleLabel"
        Me.QcTitleLabel.Size = New System.Drawing.Size(172, 68)
        Me.QcTitleLabel.TabIndex = 288
        Me.QcTitleLabel.Text = "."
        Me.QcTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SveUnitLabel
        '
        Me.SveUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SveUnitLabel.Location = New System.Drawing.Point(14, 289)
        Me.SveUnitLabel.Name = "SveUnitLabel"
        Me.SveUnitLabel.Size = New System.Drawing.Size(43, 68)
        Me.SveUnitLabel.TabIndex = 290
        Me.SveUnitLabel.Text = "Qs,lim [kPa]"
        Me.SveUnitLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DrUnitLabel
        '
        Me.DrUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.DrUnitLabel.Location = New System.Drawing.Point(68, 292)
        Me.DrUnitLabel.Name = "DrUnitLabel"
        Me.DrUnitLabel.Size = New System.Drawing.Size(71, 68)
        Me.DrUnitLabel.TabIndex = 293
        Me.DrUnitLabel.Text = "Q(z)"
        Me.DrUnitLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'QcUnitTwoLabel
        '
        Me.QcUnitTwoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QcUnitTwoLabel.Location = New System.Drawing.Point(69, 294)
        Me.QcUnitTwoLabel.Name = "QcUnitTwoLabel"
        Me.QcUnitTwoLabel.Size = New System.Drawing.Size(43, 68)
        Me.QcUnitTwoLabel.TabIndex = 294
        Me.QcUnitTwoLabel.Text = "Qs [kN]"
        Me.QcUnitTwoLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DrUnitTwoLabel
        '
        Me.DrUnitTwoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrUnitTwoLabel.Location = New System.Drawing.Point(284, 295)
        Me.DrUnitTwoLabel.Name = "DrUnitTwoLabel"
        Me.DrUnitTwoLabel.Size = New System.Drawing.Size(81, 68)
        Me.DrUnitTwoLabel.TabIndex = 296
        Me.DrUnitTwoLabel.Text = "zrif (BGL) [m]"
        '
        'SveUnitTwoLabel
        '
        Me.SveUnitTwoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SveUnitTwoLabel.Location = New System.Drawing.Point(174, 297)
        Me.SveUnitTwoLabel.Name = "SveUnitTwoLabel"
        Me.SveUnitTwoLabel.Size = New System.Drawing.Size(72, 68)
        Me.SveUnitTwoLabel.TabIndex = 298
        Me.SveUnitTwoLabel.Text = "z [m]"
        '
        'RangeLabel
        '
        Me.RangeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RangeLabel.Location = New System.Drawing.Point(299, 300)
        Me.RangeLabel.Name = "RangeLabel"
        Me.RangeLabel.Size = New System.Drawing.Size(75, 68)
        Me.RangeLabel.TabIndex = 301
        Me.RangeLabel.Text = "Y + VBF/2 [m]"
        '
        'DrCaptionLabel
        '
        Me.DrCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrCaptionLabel.Location = New System.Drawing.Point(302, 303)
        Me.DrCaptionLabel.Name = "DrCaptionLabel"
        Me.DrCaptionLabel.Size = New System.Drawing.Size(27, 68)
        Me.DrCaptionLabel.TabIndex = 304
        Me.DrCaptionLabel.Text = "Y"
        Me.DrCaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SveCaptionLabel
        '
        Me.SveCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SveCaptionLabel.Location = New System.Drawing.Point(305, 300)
        Me.SveCaptionLabel.Name = "SveCaptionLabel"
        Me.SveCaptionLabel.Size = New System.Drawing.Size(82, 68)
        Me.SveCaptionLabel.TabIndex = 306
        Me.SveCaptionLabel.Text = "Qp [kN/m2]"
        Me.SveCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'QcCaptionLabel
        '
        Me.QcCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QcCaptionLabel.Location = New System.Drawing.Point(307, 308)
        Me.QcCaptionLabel.Name = "QcCaptionLabel"
        Me.QcCaptionLabel.Size = New System.Drawing.Size(26, 68)
        Me.QcCaptionLabel.TabIndex = 262
        Me.QcCaptionLabel.Text = "z [m]"
        '
        'StressCaptionLabel
        '
        Me.StressCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.StressCaptionLabel.Location = New System.Drawing.Point(309, 300)
        Me.StressCaptionLabel.Name = "StressCaptionLabel"
        Me.StressCaptionLabel.Size = New System.Drawing.Size(71, 68)
        Me.StressCaptionLabel.TabIndex = 174
        Me.StressCaptionLabel.Text = "Q(z)"
        Me.StressCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'NoteLabel
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(310, 311)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(312, 68)
        Me.NoteLabel.TabIndex = 261
        Me.NoteLabel.Text = "Qp = 1.25*Qc(z)"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnitCaptionLabel
        '
        Me.UnitCaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitCaptionLabel.Location = New System.Drawing.Point(313, 300)
        Me.UnitCaptionLabel.Name = "UnitCaptionLabel"
        Me.UnitCaptionLabel.Size = New System.Drawing.Size(43, 68)
        Me.UnitCaptionLabel.TabIndex = 54
        Me.UnitCaptionLabel.Text = "Qs [kN]"
        Me.UnitCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'HintLabel
        '
        Me.HintLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HintLabel.Location = New System.Drawing.Point(78, 62)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(43, 68)
        Me.HintLabel.TabIndex = 74
        Me.HintLabel.Text = "Setto"
        Me.HintLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(284, 314)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(285, 27)
        Me.TitleLabel.TabIndex = 72
        Me.TitleLabel.Text = "Falda [mGL]"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QcUnitLabel
        '
        Me.QcUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QcUnitLabel.Location = New System.Drawing.Point(284, 71)
        Me.QcUnitLabel.Name = "QcUnitLabel"
        Me.QcUnitLabel.Size = New System.Drawing.Size(285, 68)
        Me.QcUnitLabel.TabIndex = 70
        Me.QcUnitLabel.Text = "."
        Me.QcUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DrLabel
        '
        Me.DrLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrLabel.Location = New System.Drawing.Point(174, 79)
        Me.DrLabel.Name = "DrLabel"
        Me.DrLabel.Size = New System.Drawing.Size(172, 68)
        Me.DrLabel.TabIndex = 68
        Me.DrLabel.Text = "DR"
        Me.DrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SveLabel
        '
        Me.SveLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SveLabel.Location = New System.Drawing.Point(14, 68)
        Me.SveLabel.Name = "SveLabel"
        Me.SveLabel.Size = New System.Drawing.Size(43, 68)
        Me.SveLabel.TabIndex = 42
        Me.SveLabel.Text = "."
        Me.SveLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SectionLabel
        '
        Me.SectionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SectionLabel.Location = New System.Drawing.Point(16, 63)
        Me.SectionLabel.Name = "SectionLabel"
        Me.SectionLabel.Size = New System.Drawing.Size(315, 68)
        Me.SectionLabel.TabIndex = 263
        Me.SectionLabel.Text = "Rif."
        Me.SectionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = True
        Me.CorrelationPicker.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationPicker.GraphTitle = ""
        Me.CorrelationPicker.Location = New System.Drawing.Point(0, 0)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationPicker.Name = "CorrelationPicker"
        Me.CorrelationPicker.Size = New System.Drawing.Size(316, 317)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 68
        Me.CorrelationPicker.titleReadOnly = True
        Me.CorrelationPicker.XAxisTitle = "Qp [kN/m2]"
        Me.CorrelationPicker.YAxisTitle = "Y [m]"
        '
        'InputErrors
        '
        Me.InputErrors.ContainerControl = Me
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.NoteBox)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(323, 0)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(320, 324)
        Me.InputGroup.TabIndex = 72
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Risultati"
        '
        'NoteBox
        '
        Me.NoteBox.BackColor = System.Drawing.Color.LightYellow
        Me.NoteBox.Location = New System.Drawing.Point(17, 67)
        Me.NoteBox.Multiline = True
        Me.NoteBox.Name = "NoteBox"
        Me.NoteBox.ReadOnly = True
        Me.NoteBox.Size = New System.Drawing.Size(325, 326)
        Me.NoteBox.TabIndex = 0
        Me.NoteBox.Text = resources.GetString("MyRESULT.Text")
        '
        'ValuesGroup
        '
        Me.ValuesGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ValuesGroup.Controls.Add(Me.AcceptButton)
        Me.ValuesGroup.Controls.Add(Me.DrInput)
        Me.ValuesGroup.Controls.Add(Me.SveCaptionLabel)
        Me.ValuesGroup.Controls.Add(Me.ResultUnitLabel)
        Me.ValuesGroup.Controls.Add(Me.ConvertedSveInput)
        Me.ValuesGroup.Controls.Add(Me.SveLabel)
        Me.ValuesGroup.Controls.Add(Me.SveInput)
        Me.ValuesGroup.Controls.Add(Me.QcInput)
        Me.ValuesGroup.Controls.Add(Me.QcTitleLabel)
        Me.ValuesGroup.Controls.Add(Me.DrLabel)
        Me.ValuesGroup.Controls.Add(Me.SveUnitLabel)
        Me.ValuesGroup.Controls.Add(Me.QcUnitLabel)
        Me.ValuesGroup.Controls.Add(Me.DrUnitLabel)
        Me.ValuesGroup.Controls.Add(Me.TitleLabel)
        Me.ValuesGroup.Controls.Add(Me.QcUnitTwoLabel)
        Me.ValuesGroup.Controls.Add(Me.HintLabel)
        Me.ValuesGroup.Controls.Add(Me.DrUnitTwoLabel)
        Me.ValuesGroup.Controls.Add(Me.NoteLabel)
        Me.ValuesGroup.Controls.Add(Me.SveUnitTwoLabel)
        Me.ValuesGroup.Controls.Add(Me.StressCaptionLabel)
        Me.ValuesGroup.Controls.Add(Me.RangeLabel)
        Me.ValuesGroup.Controls.Add(Me.QcCaptionLabel)
        Me.ValuesGroup.Controls.Add(Me.DrCaptionLabel)
        Me.ValuesGroup.Controls.Add(Me.SectionLabel)
        Me.ValuesGroup.Controls.Add(Me.UnitCaptionLabel)
        Me.ValuesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ValuesGroup.Location = New System.Drawing.Point(323, 327)
        Me.ValuesGroup.Name = "ValuesGroup"
        Me.ValuesGroup.Size = New System.Drawing.Size(320, 328)
        Me.ValuesGroup.TabIndex = 73
        Me.ValuesGroup.TabStop = False
        Me.ValuesGroup.Text = "Opzioni"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "BTN_OK"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 329)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 75)
        Me.AcceptButton.TabIndex = 312
        Me.AcceptButton.Text = "ACCEPT"
        Me.AcceptButton.WordWrap = True
        '
        'DrInput
        '
        Me.DrInput.BackColor = System.Drawing.SystemColors.Window
        Me.DrInput.Id = "TXT_TXT_qS"
        Me.DrInput.Location = New System.Drawing.Point(331, 314)
        Me.DrInput.Name = "DrInput"
        Me.DrInput.Size = New System.Drawing.Size(312, 67)
        Me.DrInput.TabIndex = 332
        Me.DrInput.Text = "ConvertedSveInput"
        Me.DrInput.TextEditorWidth = 286
        '
        'ConvertedSveInput
        '
        Me.ConvertedSveInput.BackColor = System.Drawing.SystemColors.Window
        Me.ConvertedSveInput.Enabled = False
        Me.ConvertedSveInput.Id = "TXT_SVE"
        Me.ConvertedSveInput.Location = New System.Drawing.Point(331, 36)
        Me.ConvertedSveInput.Name = "ConvertedSveInput"
        Me.ConvertedSveInput.Size = New System.Drawing.Size(312, 67)
        Me.ConvertedSveInput.TabIndex = 292
        Me.ConvertedSveInput.Text = "ConvertedSveInput"
        Me.ConvertedSveInput.TextEditorWidth = 286
        '
        'SveInput
        '
        Me.SveInput.BackColor = System.Drawing.SystemColors.Window
        Me.SveInput.Enabled = False
        Me.SveInput.Id = "TXT_TXT_UnitWt"
        Me.SveInput.Location = New System.Drawing.Point(331, 333)
        Me.SveInput.Name = "SveInput"
        Me.SveInput.Size = New System.Drawing.Size(312, 67)
        Me.SveInput.TabIndex = 321
        Me.SveInput.Text = "ConvertedSveInput"
        Me.SveInput.TextEditorWidth = 286
        '
        'QcInput
        '
        Me.QcInput.BackColor = System.Drawing.SystemColors.Window
        Me.QcInput.Id = "TXT_Qc"
        Me.QcInput.Location = New System.Drawing.Point(331, 72)
        Me.QcInput.Name = "QcInput"
        Me.QcInput.Size = New System.Drawing.Size(312, 67)
        Me.QcInput.TabIndex = 334
        Me.QcInput.Text = "OCR"
        Me.QcInput.TextEditorWidth = 286
        '
        'ExitButton
        '
        Me.ExitButton.Id = "BTN_CANCEL"
        Me.ExitButton.Location = New System.Drawing.Point(335, 336)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(337, 78)
        Me.ExitButton.TabIndex = 74
        Me.ExitButton.Text = "CLOSE"
        Me.ExitButton.WordWrap = True
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.ValuesGroup)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "Class_DR"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(338, 339)
        Me.MainPanel.TabIndex = 75
        Me.MainPanel.Text = "MainPanel"
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'ESTform_DR_qC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 339)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_DR_qC"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "DR_qc"
        CType(Me.InputErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.ValuesGroup.ResumeLayout(False)
        Me.ValuesGroup.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ResultUnitLabel As System.Windows.Forms.Label
    Friend WithEvents QcTitleLabel As System.Windows.Forms.Label
    Friend WithEvents SveUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DrUnitLabel As System.Windows.Forms.Label
    Friend WithEvents QcUnitTwoLabel As System.Windows.Forms.Label
    Friend WithEvents DrUnitTwoLabel As System.Windows.Forms.Label
    Friend WithEvents SveUnitTwoLabel As System.Windows.Forms.Label
    Friend WithEvents RangeLabel As System.Windows.Forms.Label
    Friend WithEvents DrCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SveCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents QcCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents StressCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents UnitCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents QcUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DrLabel As System.Windows.Forms.Label
    Friend WithEvents SveLabel As System.Windows.Forms.Label
    Friend WithEvents SectionLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents InputErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NoteBox As System.Windows.Forms.TextBox
    Friend WithEvents ValuesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DrInput As Elegant.Ui.TextBox
    Friend WithEvents ConvertedSveInput As Elegant.Ui.TextBox
    Friend WithEvents SveInput As Elegant.Ui.TextBox
    Friend WithEvents QcInput As Elegant.Ui.TextBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
