<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_Su_PI_OCR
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_Su_PI_OCR))
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.RatioLabel = New System.Windows.Forms.Label()
        Me.RatioUnitLabel = New System.Windows.Forms.Label()
        Me.SuNameLabel = New System.Windows.Forms.Label()
        Me.ResultFooterLabel = New System.Windows.Forms.Label()
        Me.OcrNameLabel = New System.Windows.Forms.Label()
        Me.ParameterLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.PiNameLabel = New System.Windows.Forms.Label()
        Me.OcrTitleLabel = New System.Windows.Forms.Label()
        Me.SuUnitLabel = New System.Windows.Forms.Label()
        Me.SuTitleLabel = New System.Windows.Forms.Label()
        Me.SveUnitLabel = New System.Windows.Forms.Label()
        Me.SveTitleLabel = New System.Windows.Forms.Label()
        Me.PiIndexTitleLabel = New System.Windows.Forms.Label()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.OcrUnitLabel = New System.Windows.Forms.Label()
        Me.PiHeaderLabel = New System.Windows.Forms.Label()
        Me.PiUnitLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.ReportTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.SuTextBox = New Elegant.Ui.TextBox()
        Me.RatioTextBox = New Elegant.Ui.TextBox()
        Me.SveTextBox = New Elegant.Ui.TextBox()
        Me.OcrTextBox = New Elegant.Ui.TextBox()
        Me.PiIndexTextBox = New Elegant.Ui.TextBox()
        Me.OutputGroup = New System.Windows.Forms.GroupBox()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.OutputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'RatioLabel
        '
        Me.RatioLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.RatioLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(290), NumericConstants.GetInt2(382))
        Me.RatioLabel.Name = StringResources.Decode2("", 61468)
        Me.RatioLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(172), NumericConstants.GetInt2(68))
        Me.RatioLabel.TabIndex = NumericConstants.GetInt2(298)
        Me.RatioLabel.Text = StringResources.Decode2("", 57723)
        Me.RatioLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'RatioUnitLabel
        '
        Me.RatioUnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.RatioUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(43), NumericConstants.GetInt2(440))
        Me.RatioUnitLabel.Name = StringResources.Decode2("", 57925)
        Me.RatioUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(26), NumericConstants.GetInt2(68))
        Me.RatioUnitLabel.TabIndex = NumericConstants.GetInt2(293)
        Me.RatioUnitLabel.Text = StringResources.Decode2("", 61758)
        '
        'SuNameLabel
        '
        Me.SuNameLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 57646), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(3), Byte))
        Me.SuNameLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(18), NumericConstants.GetInt2(314))
        Me.SuNameLabel.Name = StringResources.Decode2("", 58472)
        Me.SuNameLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(71), NumericConstants.GetInt2(68))
        Me.SuNameLabel.TabIndex = NumericConstants.GetInt2(301)
        Me.SuNameLabel.Text = StringResources.Decode2("", 61405)
        Me.SuNameLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'ResultFooterLabel
        '
        Me.ResultFooterLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(15), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.ResultFooterLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(17), NumericConstants.GetInt2(441))
        Me.ResultFooterLabel.Name = StringResources.Decode2("", 60968)
        Me.ResultFooterLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(390), NumericConstants.GetInt2(68))
        Me.ResultFooterLabel.TabIndex = NumericConstants.GetInt2(304)
        Me.ResultFooterLabel.Text = StringResources.Decode2("", 59734)
        Me.ResultFooterLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'OcrNameLabel
        '
        Me.OcrNameLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.OcrNameLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(19), NumericConstants.GetInt2(314))
        Me.OcrNameLabel.Name = StringResources.Decode2("", 63231)
        Me.OcrNameLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(43), NumericConstants.GetInt2(68))
        Me.OcrNameLabel.TabIndex = NumericConstants.GetInt2(390)
        Me.OcrNameLabel.Text = StringResources.Decode2("", 58098)
        Me.OcrNameLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'ParameterLabel
        '
        Me.ParameterLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.ParameterLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(72), NumericConstants.GetInt2(54))
        Me.ParameterLabel.Name = StringResources.Decode2("", 63403)
        Me.ParameterLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(304), NumericConstants.GetInt2(68))
        Me.ParameterLabel.TabIndex = NumericConstants.GetInt2(262)
        Me.ParameterLabel.Text = StringResources.Decode2("", 58185)
        Me.ParameterLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'TitleLabel
        '
        Me.TitleLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(10), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(263), NumericConstants.GetInt2(32))
        Me.TitleLabel.Name = StringResources.Decode2("", 61315)
        Me.TitleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(442), NumericConstants.GetInt2(68))
        Me.TitleLabel.TabIndex = NumericConstants.GetInt2(173)
        Me.TitleLabel.Text = StringResources.Decode2("", 59627)
        Me.TitleLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'PiNameLabel
        '
        Me.PiNameLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 57646), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(3), Byte))
        Me.PiNameLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(79), NumericConstants.GetInt2(305))
        Me.PiNameLabel.Name = StringResources.Decode2("", 62595)
        Me.PiNameLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(71), NumericConstants.GetInt2(68))
        Me.PiNameLabel.TabIndex = NumericConstants.GetInt2(73)
        Me.PiNameLabel.Text = StringResources.Decode2("", 61405)
        Me.PiNameLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'OcrTitleLabel
        '
        Me.OcrTitleLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.OcrTitleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(80), NumericConstants.GetInt2(364))
        Me.OcrTitleLabel.Name = StringResources.Decode2("", 61524)
        Me.OcrTitleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(43), NumericConstants.GetInt2(68))
        Me.OcrTitleLabel.TabIndex = NumericConstants.GetInt2(259)
        Me.OcrTitleLabel.Text = StringResources.Decode2("", 58098)
        Me.OcrTitleLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'SuUnitLabel
        '
        Me.SuUnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.SuUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(343), NumericConstants.GetInt2(443))
        Me.SuUnitLabel.Name = StringResources.Decode2("", 60713)
        Me.SuUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(285), NumericConstants.GetInt2(68))
        Me.SuUnitLabel.TabIndex = NumericConstants.GetInt2(172)
        Me.SuUnitLabel.Text = StringResources.Decode2("", 60288)
        Me.SuUnitLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'SuTitleLabel
        '
        Me.SuTitleLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.SuTitleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(342), NumericConstants.GetInt2(418))
        Me.SuTitleLabel.Name = StringResources.Decode2("", 63229)
        Me.SuTitleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(172), NumericConstants.GetInt2(68))
        Me.SuTitleLabel.TabIndex = NumericConstants.GetInt2(39)
        Me.SuTitleLabel.Text = StringResources.Decode2("", 57448)
        Me.SuTitleLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'SveUnitLabel
        '
        Me.SveUnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.SveUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(43), NumericConstants.GetInt2(444))
        Me.SveUnitLabel.Name = StringResources.Decode2("", 61462)
        Me.SveUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(43), NumericConstants.GetInt2(68))
        Me.SveUnitLabel.TabIndex = NumericConstants.GetInt2(257)
        Me.SveUnitLabel.Text = StringResources.Decode2("", 62119)
        Me.SveUnitLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'SveTitleLabel
        '
        Me.SveTitleLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.SveTitleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(43), NumericConstants.GetInt2(445))
        Me.SveTitleLabel.Name = StringResources.Decode2("", 63155)
        Me.SveTitleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(26), NumericConstants.GetInt2(68))
        Me.SveTitleLabel.TabIndex = NumericConstants.GetInt2(256)
        Me.SveTitleLabel.Text = StringResources.Decode2("", 61758)
        '
        'PiIndexTitleLabel
        '
        Me.PiIndexTitleLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 57646), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(3), Byte))
        Me.PiIndexTitleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(18), NumericConstants.GetInt2(63))
        Me.PiIndexTitleLabel.Name = StringResources.Decode2("", 61513)
        Me.PiIndexTitleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(71), NumericConstants.GetInt2(68))
        Me.PiIndexTitleLabel.TabIndex = NumericConstants.GetInt2(82)
        Me.PiIndexTitleLabel.Text = StringResources.Decode2("", 61405)
        Me.PiIndexTitleLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'FooterLabel
        '
        Me.FooterLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(15), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.FooterLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(17), NumericConstants.GetInt2(446))
        Me.FooterLabel.Name = StringResources.Decode2("", 57393)
        Me.FooterLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(390), NumericConstants.GetInt2(68))
        Me.FooterLabel.TabIndex = NumericConstants.GetInt2(81)
        Me.FooterLabel.Text = StringResources.Decode2("", 59734)
        Me.FooterLabel.TextAlign = CType(NumericConstants.GetInt2(27), System.Drawing.ContentAlignment)
        '
        'UnitLabel
        '
        Me.UnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.UnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(447), NumericConstants.GetInt2(448))
        Me.UnitLabel.Name = StringResources.Decode2("", 62778)
        Me.UnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(81), NumericConstants.GetInt2(68))
        Me.UnitLabel.TabIndex = NumericConstants.GetInt2(76)
        Me.UnitLabel.Text = StringResources.Decode2("", 61247)
        '
        'OcrUnitLabel
        '
        Me.OcrUnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.OcrUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(290), NumericConstants.GetInt2(310))
        Me.OcrUnitLabel.Name = StringResources.Decode2("", 59833)
        Me.OcrUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(72), NumericConstants.GetInt2(68))
        Me.OcrUnitLabel.TabIndex = NumericConstants.GetInt2(75)
        Me.OcrUnitLabel.Text = StringResources.Decode2("", 61758)
        '
        'PiHeaderLabel
        '
        Me.PiHeaderLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.PiHeaderLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(174), NumericConstants.GetInt2(67))
        Me.PiHeaderLabel.Name = StringResources.Decode2("", 59632)
        Me.PiHeaderLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(43), NumericConstants.GetInt2(68))
        Me.PiHeaderLabel.TabIndex = NumericConstants.GetInt2(42)
        Me.PiHeaderLabel.Text = StringResources.Decode2("", 61909)
        Me.PiHeaderLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'PiUnitLabel
        '
        Me.PiUnitLabel.Font = New System.Drawing.Font(StringResources.Decode2("", 61038), NumericConstants.GetSingle(8), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.PiUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt2(19), NumericConstants.GetInt2(63))
        Me.PiUnitLabel.Name = StringResources.Decode2("", 59187)
        Me.PiUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt2(43), NumericConstants.GetInt2(68))
        Me.PiUnitLabel.TabIndex = NumericConstants.GetInt2(260)
        Me.PiUnitLabel.Text = StringResources.Decode2("", 58098)
        Me.PiUnitLabel.TextAlign = CType(NumericConstants.GetInt2(291), System.Drawing.ContentAlignment)
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = NumericConstants.GetInt2(0) <> 0
        Me.CorrelationPicker.Dock = CType(NumericConstants.GetInt2(2), System.Windows.Forms.DockStyle)
        Me.CorrelationPicker.Font = New System.Drawing.Font(StringResources.Decode2("", 62076), NumericConstants.GetSingle(10), CType(NumericConstants.GetInt2(1), System.Drawing.FontStyle), CType(NumericConstants.GetInt2(2), System.Drawing.GraphicsUnit), CType(NumericConstants.GetInt2(1), Byte))
        Me.CorrelationPicker.GraphTitle = StringResources.Decode2("", 61301)
        Me.CorrelationPicker.Location = New System.Drawing.Point(NumericConstants.GetInt2(1), NumericConstants.GetInt2(1))
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(NumericConstants.GetInt2(15))
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(NumericConstants.GetInt2(316), NumericConstants.GetInt2(65))
        Me.CorrelationPicker.Name = StringResources.Decode2("", 60369)
        Me.CorrelationPicker.Size = New System.Drawing.Size(NumericConstants.GetInt2(316), NumericConstants.GetInt2(449))
        Me.CorrelationPicker.SymbolSize = NumericConstants.GetInt2(16)
        Me.CorrelationPicker.TabIndex = NumericConstants.GetInt2(79)
        Me.CorrelationPicker.titleReadOnly = NumericConstants.GetInt2(0) <> 0
        Me.CorrelationPicker.XAxisTitle = StringResources.Decode2("", 63313)
        Me.CorrelationPicker.YAxisTitle = StringResources.Decode2("", 61680)
        '
        'ReportTextBox
        '
        Me.ReportTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.ReportTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(16), NumericConstants.GetInt2(66))
        Me.ReportTextBox.Multiline = NumericConstants.GetInt2(0) <> 0
        Me.ReportTextBox.Name = StringResources.Decode2("", 60155)
        Me.ReportTextBox.ReadOnly = NumericConstants.GetInt2(0) <> 0
        Me.ReportTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(325), NumericConstants.GetInt2(450))
        Me.ReportTextBox.TabIndex = NumericConstants.GetInt2(0)
        Me.ReportTextBox.Text = resources.GetString(StringResources.Decode2("", 58344))
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.OutputGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = CType(NumericConstants.GetInt2(16), System.Windows.Forms.DockStyle)
        Me.MainPanel.Id = StringResources.Decode2("", 63689)
        Me.MainPanel.Location = New System.Drawing.Point(NumericConstants.GetInt2(1), NumericConstants.GetInt2(1))
        Me.MainPanel.Name = StringResources.Decode2("", 59697)
        Me.MainPanel.Size = New System.Drawing.Size(NumericConstants.GetInt2(451), NumericConstants.GetInt2(449))
        Me.MainPanel.TabIndex = NumericConstants.GetInt2(256)
        Me.MainPanel.Text = StringResources.Decode2("", 59697)
        '
        'ExitButton
        '
        Me.ExitButton.Id = StringResources.Decode2("", 63659)
        Me.ExitButton.Location = New System.Drawing.Point(NumericConstants.GetInt2(335), NumericConstants.GetInt2(452))
        Me.ExitButton.Name = StringResources.Decode2("", 61371)
        Me.ExitButton.Size = New System.Drawing.Size(NumericConstants.GetInt2(337), NumericConstants.GetInt2(78))
        Me.ExitButton.TabIndex = NumericConstants.GetInt2(37)
        Me.ExitButton.Text = StringResources.Decode2("", 60116)
        Me.ExitButton.WordWrap = NumericConstants.GetInt2(0) <> 0
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt2(318), NumericConstants.GetInt2(319), NumericConstants.GetInt2(320))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.SuTextBox)
        Me.InputGroup.Controls.Add(Me.ResultFooterLabel)
        Me.InputGroup.Controls.Add(Me.RatioTextBox)
        Me.InputGroup.Controls.Add(Me.RatioLabel)
        Me.InputGroup.Controls.Add(Me.SveTextBox)
        Me.InputGroup.Controls.Add(Me.PiUnitLabel)
        Me.InputGroup.Controls.Add(Me.OcrTextBox)
        Me.InputGroup.Controls.Add(Me.RatioUnitLabel)
        Me.InputGroup.Controls.Add(Me.PiIndexTextBox)
        Me.InputGroup.Controls.Add(Me.PiHeaderLabel)
        Me.InputGroup.Controls.Add(Me.SuNameLabel)
        Me.InputGroup.Controls.Add(Me.OcrUnitLabel)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.OcrNameLabel)
        Me.InputGroup.Controls.Add(Me.FooterLabel)
        Me.InputGroup.Controls.Add(Me.ParameterLabel)
        Me.InputGroup.Controls.Add(Me.PiIndexTitleLabel)
        Me.InputGroup.Controls.Add(Me.SveTitleLabel)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.SveUnitLabel)
        Me.InputGroup.Controls.Add(Me.PiNameLabel)
        Me.InputGroup.Controls.Add(Me.SuTitleLabel)
        Me.InputGroup.Controls.Add(Me.OcrTitleLabel)
        Me.InputGroup.Controls.Add(Me.SuUnitLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt2(67), NumericConstants.GetInt2(321), NumericConstants.GetInt2(322))
        Me.InputGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(323), NumericConstants.GetInt2(453))
        Me.InputGroup.Name = StringResources.Decode2("", 63458)
        Me.InputGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(320), NumericConstants.GetInt2(454))
        Me.InputGroup.TabIndex = NumericConstants.GetInt2(257)
        Me.InputGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.InputGroup.Text = StringResources.Decode2("", 57853)
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = CType(NumericConstants.GetInt2(3), System.Windows.Forms.DockStyle)
        Me.AcceptButton.Id = StringResources.Decode2("", 62344)
        Me.AcceptButton.Location = New System.Drawing.Point(NumericConstants.GetInt2(2), NumericConstants.GetInt2(455))
        Me.AcceptButton.Name = StringResources.Decode2("", 59569)
        Me.AcceptButton.Size = New System.Drawing.Size(NumericConstants.GetInt2(330), NumericConstants.GetInt2(76))
        Me.AcceptButton.TabIndex = NumericConstants.GetInt2(291)
        Me.AcceptButton.Text = StringResources.Decode2("", 59426)
        '
        'SuTextBox
        '
        Me.SuTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SuTextBox.Id = StringResources.Decode2("", 61574)
        Me.SuTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(344), NumericConstants.GetInt2(443))
        Me.SuTextBox.Name = StringResources.Decode2("", 58963)
        Me.SuTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(312), NumericConstants.GetInt2(67))
        Me.SuTextBox.TabIndex = NumericConstants.GetInt2(286)
        Me.SuTextBox.Text = StringResources.Decode2("", 59104)
        Me.SuTextBox.TextEditorWidth = NumericConstants.GetInt2(286)
        '
        'RatioTextBox
        '
        Me.RatioTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.RatioTextBox.Enabled = NumericConstants.GetInt2(1) <> 0
        Me.RatioTextBox.Id = StringResources.Decode2("", 59781)
        Me.RatioTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(344), NumericConstants.GetInt2(456))
        Me.RatioTextBox.Name = StringResources.Decode2("", 62638)
        Me.RatioTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(312), NumericConstants.GetInt2(67))
        Me.RatioTextBox.TabIndex = NumericConstants.GetInt2(288)
        Me.RatioTextBox.Text = StringResources.Decode2("", 58917)
        Me.RatioTextBox.TextEditorWidth = NumericConstants.GetInt2(286)
        '
        'SveTextBox
        '
        Me.SveTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SveTextBox.Id = StringResources.Decode2("", 60051)
        Me.SveTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(344), NumericConstants.GetInt2(362))
        Me.SveTextBox.Name = StringResources.Decode2("", 60877)
        Me.SveTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(312), NumericConstants.GetInt2(67))
        Me.SveTextBox.TabIndex = NumericConstants.GetInt2(342)
        Me.SveTextBox.Text = StringResources.Decode2("", 57730)
        Me.SveTextBox.TextEditorWidth = NumericConstants.GetInt2(286)
        '
        'OcrTextBox
        '
        Me.OcrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.OcrTextBox.Id = StringResources.Decode2("", 62241)
        Me.OcrTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(344), NumericConstants.GetInt2(263))
        Me.OcrTextBox.Name = StringResources.Decode2("", 60521)
        Me.OcrTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(312), NumericConstants.GetInt2(67))
        Me.OcrTextBox.TabIndex = NumericConstants.GetInt2(290)
        Me.OcrTextBox.Text = StringResources.Decode2("", 62002)
        Me.OcrTextBox.TextEditorWidth = NumericConstants.GetInt2(286)
        '
        'PiIndexTextBox
        '
        Me.PiIndexTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PiIndexTextBox.Id = StringResources.Decode2("", 62455)
        Me.PiIndexTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt2(344), NumericConstants.GetInt2(68))
        Me.PiIndexTextBox.Name = StringResources.Decode2("", 59693)
        Me.PiIndexTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt2(312), NumericConstants.GetInt2(67))
        Me.PiIndexTextBox.TabIndex = NumericConstants.GetInt2(294)
        Me.PiIndexTextBox.Text = StringResources.Decode2("", 62162)
        Me.PiIndexTextBox.TextEditorWidth = NumericConstants.GetInt2(286)
        '
        'OutputGroup
        '
        Me.OutputGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt2(318), NumericConstants.GetInt2(319), NumericConstants.GetInt2(320))
        Me.OutputGroup.Controls.Add(Me.ReportTextBox)
        Me.OutputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt2(67), NumericConstants.GetInt2(321), NumericConstants.GetInt2(322))
        Me.OutputGroup.Location = New System.Drawing.Point(NumericConstants.GetInt2(323), NumericConstants.GetInt2(2))
        Me.OutputGroup.Name = StringResources.Decode2("", 61593)
        Me.OutputGroup.Size = New System.Drawing.Size(NumericConstants.GetInt2(320), NumericConstants.GetInt2(456))
        Me.OutputGroup.TabIndex = NumericConstants.GetInt2(256)
        Me.OutputGroup.TabStop = NumericConstants.GetInt2(1) <> 0
        Me.OutputGroup.Text = StringResources.Decode2("", 59666)
        '
        'FormSkinner
        '
        Me.FormSkinner.Form = Me
        '
        'ESTform_Su_PI_OCR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetSingle(4), NumericConstants.GetSingle(11))
        Me.AutoScaleMode = CType(NumericConstants.GetInt2(0), System.Windows.Forms.AutoScaleMode)
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt2(451), NumericConstants.GetInt2(449))
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = CType(NumericConstants.GetInt2(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = NumericConstants.GetInt2(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt2(1) <> 0
        Me.Name = StringResources.Decode2("", 63648)
        Me.ShowIcon = NumericConstants.GetInt2(1) <> 0
        Me.ShowInTaskbar = NumericConstants.GetInt2(1) <> 0
        Me.Text = StringResources.Decode2("", 62593)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.InputGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.InputGroup.PerformLayout()
        Me.OutputGroup.ResumeLayout(NumericConstants.GetInt2(1) <> 0)
        Me.OutputGroup.PerformLayout()
        Me.ResumeLayout(NumericConstants.GetInt2(1) <> 0)

    End Sub
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents SuUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SuTitleLabel As System.Windows.Forms.Label
    Friend WithEvents SveUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SveTitleLabel As System.Windows.Forms.Label
    Friend WithEvents PiIndexTitleLabel As System.Windows.Forms.Label
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents OcrUnitLabel As System.Windows.Forms.Label
    Friend WithEvents PiNameLabel As System.Windows.Forms.Label
    Friend WithEvents PiHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents OcrTitleLabel As System.Windows.Forms.Label
    Friend WithEvents PiUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ParameterLabel As System.Windows.Forms.Label
    Friend WithEvents RatioLabel As System.Windows.Forms.Label
    Friend WithEvents RatioUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SuNameLabel As System.Windows.Forms.Label
    Friend WithEvents ResultFooterLabel As System.Windows.Forms.Label
    Friend WithEvents OcrNameLabel As System.Windows.Forms.Label
    Friend WithEvents ReportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OutputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend Shadows WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents SuTextBox As Elegant.Ui.TextBox
    Friend WithEvents RatioTextBox As Elegant.Ui.TextBox
    Friend WithEvents SveTextBox As Elegant.Ui.TextBox
    Friend WithEvents OcrTextBox As Elegant.Ui.TextBox
    Friend WithEvents PiIndexTextBox As Elegant.Ui.TextBox
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
End Class
