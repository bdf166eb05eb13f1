<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectData_DS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectData_DS))
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.UnitNameBox = New System.Windows.Forms.TextBox()
        Me.UnitCodeBox = New System.Windows.Forms.TextBox()
        Me.PrimaryNumberBox = New System.Windows.Forms.TextBox()
        Me.SecondaryNumberBox = New System.Windows.Forms.TextBox()
        Me.ColumnBottomHeading = New System.Windows.Forms.Label()
        Me.EnglishRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnHeadingThree = New System.Windows.Forms.Label()
        Me.MetricRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnHeadingTwo = New System.Windows.Forms.Label()
        Me.Metric2Radio = New System.Windows.Forms.RadioButton()
        Me.ColumnHeadingOne = New System.Windows.Forms.Label()
        Me.Metric1Radio = New System.Windows.Forms.RadioButton()
        Me.UnitsHeading = New System.Windows.Forms.Label()
        Me.Metric3Radio = New System.Windows.Forms.RadioButton()
        Me.UnitLabelBox = New System.Windows.Forms.TextBox()
        Me.Metric4Radio = New System.Windows.Forms.RadioButton()
        Me.UnitsGroup = New System.Windows.Forms.GroupBox()
        Me.FileNumberBox = New System.Windows.Forms.TextBox()
        Me.FileNumberLabel = New System.Windows.Forms.Label()
        Me.EngineerLabel = New System.Windows.Forms.Label()
        Me.EngineerBox = New System.Windows.Forms.TextBox()
        Me.NameBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.DescriptionBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.ProjectInfoGroup = New System.Windows.Forms.GroupBox()
        Me.LinkSectionCheck = New System.Windows.Forms.CheckBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.TopSectionGroup = New System.Windows.Forms.GroupBox()
        Me.SectionNameBox = New Elegant.Ui.TextBox()
        Me.LinkSectionGroup = New System.Windows.Forms.GroupBox()
        Me.BoringComboBox = New Elegant.Ui.ComboBox()
        Me.BoringLabel = New Elegant.Ui.Label()
        Me.LimitsGroup = New System.Windows.Forms.GroupBox()
        Me.TopHeading = New Elegant.Ui.Label()
        Me.BottomHeading = New Elegant.Ui.Label()
        Me.RightSideLabel = New Elegant.Ui.Label()
        Me.LeftSideLabel = New Elegant.Ui.Label()
        Me.TopSideLabel = New Elegant.Ui.Label()
        Me.BottomSideLabel = New Elegant.Ui.Label()
        Me.RightHeading = New Elegant.Ui.Label()
        Me.LeftHeading = New Elegant.Ui.Label()
        Me.RightLimitBox = New Elegant.Ui.TextBox()
        Me.LeftLimitBox = New Elegant.Ui.TextBox()
        Me.BottomLimitBox = New Elegant.Ui.TextBox()
        Me.TopLimitBox = New Elegant.Ui.TextBox()
        Me.OffsetGroup = New System.Windows.Forms.GroupBox()
        Me.OffsetHeading = New Elegant.Ui.Label()
        Me.ElevationLabel = New Elegant.Ui.Label()
        Me.YangleLabel = New Elegant.Ui.Label()
        Me.AngleBox = New Elegant.Ui.TextBox()
        Me.AngleLabel = New Elegant.Ui.Label()
        Me.LinkGroup = New System.Windows.Forms.GroupBox()
        Me.LinkSectionCombo = New Elegant.Ui.ComboBox()
        Me.LinkSectionLabel = New Elegant.Ui.Label()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UnitsGroup.SuspendLayout()
        Me.ProjectInfoGroup.SuspendLayout()
        Me.TopSectionGroup.SuspendLayout()
        Me.LinkSectionGroup.SuspendLayout()
        Me.LimitsGroup.SuspendLayout()
        Me.OffsetGroup.SuspendLayout()
        Me.LinkGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'UnitNameBox
        '
        Me.UnitNameBox.Enabled = False
        Me.UnitNameBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitNameBox.Location = New System.Drawing.Point(NumericConstants.GetInt(890), NumericConstants.GetInt(66))
        Me.UnitNameBox.Name = ChrW(37154) & ChrW(37299)
        Me.UnitNameBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.UnitNameBox.TabIndex = NumericConstants.GetInt(18)
        Me.UnitNameBox.Text = ChrW(31571) & ChrW(32270) & ChrW(32217)
        '
        'UnitCodeBox
        '
        Me.UnitCodeBox.Enabled = False
        Me.UnitCodeBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitCodeBox.Location = New System.Drawing.Point(NumericConstants.GetInt(890), NumericConstants.GetInt(39))
        Me.UnitCodeBox.Name = ChrW(37185) & ChrW(0) & ChrW(59)
        Me.UnitCodeBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.UnitCodeBox.TabIndex = NumericConstants.GetInt(19)
        Me.UnitCodeBox.Text = ChrW(31605) & ChrW(31587) & ChrW(37191)
        '
        'PrimaryNumberBox
        '
        Me.PrimaryNumberBox.Enabled = False
        Me.PrimaryNumberBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrimaryNumberBox.Location = New System.Drawing.Point(NumericConstants.GetInt(389), NumericConstants.GetInt(28))
        Me.PrimaryNumberBox.Name = ChrW(37870) & ChrW(0) & ChrW(56302)
        Me.PrimaryNumberBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.PrimaryNumberBox.TabIndex = 5
        Me.PrimaryNumberBox.Text = ChrW(39500) & ChrW(28347) & ChrW(30065)
        '
        'SecondaryNumberBox
        '
        Me.SecondaryNumberBox.Enabled = False
        Me.SecondaryNumberBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondaryNumberBox.Location = New System.Drawing.Point(NumericConstants.GetInt(890), NumericConstants.GetInt(321))
        Me.SecondaryNumberBox.Name = ChrW(37114) & ChrW(0) & ChrW(59394)
        Me.SecondaryNumberBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.SecondaryNumberBox.TabIndex = NumericConstants.GetInt(20)
        Me.SecondaryNumberBox.Text = ChrW(34939) & ChrW(37115) & ChrW(31051)
        '
        'ColumnBottomHeading
        '
        Me.ColumnBottomHeading.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnBottomHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(404), NumericConstants.GetInt(321))
        Me.ColumnBottomHeading.Name = ChrW(37206) & ChrW(0) & ChrW(59414)
        Me.ColumnBottomHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.ColumnBottomHeading.TabIndex = 4
        Me.ColumnBottomHeading.Text = ChrW(32218) & ChrW(32029) & ChrW(20359)
        Me.ColumnBottomHeading.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'EnglishRadio
        '
        Me.EnglishRadio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnglishRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(297))
        Me.EnglishRadio.Name = ChrW(37374) & ChrW(0) & ChrW(58830)
        Me.EnglishRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1523), NumericConstants.GetInt(69))
        Me.EnglishRadio.TabIndex = NumericConstants.GetInt(21)
        Me.EnglishRadio.Text = ChrW(32852) & ChrW(32654) & ChrW(23389) & ChrW(20048) & ChrW(31995) & ChrW(31605)
        '
        'ColumnHeadingThree
        '
        Me.ColumnHeadingThree.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnHeadingThree.Location = New System.Drawing.Point(NumericConstants.GetInt(404), NumericConstants.GetInt(39))
        Me.ColumnHeadingThree.Name = ChrW(37196) & ChrW(0) & ChrW(59404)
        Me.ColumnHeadingThree.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.ColumnHeadingThree.TabIndex = 3
        Me.ColumnHeadingThree.Text = ChrW(39605) & ChrW(28997) & ChrW(20154)
        Me.ColumnHeadingThree.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'MetricRadio
        '
        Me.MetricRadio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetricRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(310))
        Me.MetricRadio.Name = ChrW(37811) & ChrW(0) & ChrW(59659)
        Me.MetricRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1350), NumericConstants.GetInt(66))
        Me.MetricRadio.TabIndex = NumericConstants.GetInt(22)
        Me.MetricRadio.Text = ChrW(20020) & ChrW(32654) & ChrW(23389) & ChrW(20048) & ChrW(31995) & ChrW(31605)
        '
        'ColumnHeadingTwo
        '
        Me.ColumnHeadingTwo.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnHeadingTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(404), NumericConstants.GetInt(66))
        Me.ColumnHeadingTwo.Name = ChrW(37222) & ChrW(0) & ChrW(57798)
        Me.ColumnHeadingTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.ColumnHeadingTwo.TabIndex = 2
        Me.ColumnHeadingTwo.Text = ChrW(25385) & ChrW(0) & ChrW(0)
        Me.ColumnHeadingTwo.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'Metric2Radio
        '
        Me.Metric2Radio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Metric2Radio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(307))
        Me.Metric2Radio.Name = ChrW(38792) & ChrW(0) & ChrW(62008)
        Me.Metric2Radio.Size = New System.Drawing.Size(NumericConstants.GetInt(899), NumericConstants.GetInt(66))
        Me.Metric2Radio.TabIndex = NumericConstants.GetInt(23)
        Me.Metric2Radio.Text = ChrW(21322) & ChrW(25232) & ChrW(20048) & ChrW(31995) & ChrW(31605)
        '
        'ColumnHeadingOne
        '
        Me.ColumnHeadingOne.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnHeadingOne.Location = New System.Drawing.Point(NumericConstants.GetInt(256), NumericConstants.GetInt(28))
        Me.ColumnHeadingOne.Name = ChrW(37262) & ChrW(0) & ChrW(59142)
        Me.ColumnHeadingOne.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(27))
        Me.ColumnHeadingOne.TabIndex = 0
        Me.ColumnHeadingOne.Text = ChrW(21333) & ChrW(20301)
        Me.ColumnHeadingOne.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'Metric1Radio
        '
        Me.Metric1Radio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Metric1Radio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(468))
        Me.Metric1Radio.Name = ChrW(38791) & ChrW(0) & ChrW(57671)
        Me.Metric1Radio.Size = New System.Drawing.Size(NumericConstants.GetInt(450), NumericConstants.GetInt(27))
        Me.Metric1Radio.TabIndex = NumericConstants.GetInt(24)
        Me.Metric1Radio.Text = ChrW(23389) & ChrW(20301) & ChrW(20154) & ChrW(24211) & ChrW(21335)
        '
        'UnitsHeading
        '
        Me.UnitsHeading.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitsHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(39))
        Me.UnitsHeading.Name = ChrW(37313) & ChrW(57769)
        Me.UnitsHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(410), NumericConstants.GetInt(27))
        Me.UnitsHeading.TabIndex = 1
        Me.UnitsHeading.Text = ChrW(35774) & ChrW(35745) & ChrW(21333) & ChrW(20301)
        Me.UnitsHeading.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'Metric3Radio
        '
        Me.Metric3Radio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Metric3Radio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(352))
        Me.Metric3Radio.Name = ChrW(37368) & ChrW(0) & ChrW(56648)
        Me.Metric3Radio.Size = New System.Drawing.Size(NumericConstants.GetInt(899), NumericConstants.GetInt(66))
        Me.Metric3Radio.TabIndex = NumericConstants.GetInt(25)
        Me.Metric3Radio.Text = ChrW(38597) & ChrW(39087) & ChrW(30885) & ChrW(20189) & ChrW(32463) & ChrW(31605)
        '
        'UnitLabelBox
        '
        Me.UnitLabelBox.Enabled = False
        Me.UnitLabelBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabelBox.Location = New System.Drawing.Point(NumericConstants.GetInt(389), NumericConstants.GetInt(39))
        Me.UnitLabelBox.Name = ChrW(37190) & ChrW(0) & ChrW(59394)
        Me.UnitLabelBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.UnitLabelBox.TabIndex = 6
        Me.UnitLabelBox.Text = ChrW(40208) & ChrW(39288) & ChrW(37055)
        '
        'Metric4Radio
        '
        Me.Metric4Radio.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Metric4Radio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(373))
        Me.Metric4Radio.Name = ChrW(37851) & ChrW(0) & ChrW(57371)
        Me.Metric4Radio.Size = New System.Drawing.Size(NumericConstants.GetInt(899), NumericConstants.GetInt(66))
        Me.Metric4Radio.TabIndex = NumericConstants.GetInt(26)
        Me.Metric4Radio.Text = ChrW(20127) & ChrW(32654) & ChrW(21697) & ChrW(34921) & ChrW(31995) & ChrW(31605)
        '
        'UnitsGroup
        '
        Me.UnitsGroup.Controls.Add(Me.Metric4Radio)
        Me.UnitsGroup.Controls.Add(Me.UnitLabelBox)
        Me.UnitsGroup.Controls.Add(Me.Metric3Radio)
        Me.UnitsGroup.Controls.Add(Me.UnitsHeading)
        Me.UnitsGroup.Controls.Add(Me.Metric1Radio)
        Me.UnitsGroup.Controls.Add(Me.ColumnHeadingOne)
        Me.UnitsGroup.Controls.Add(Me.Metric2Radio)
        Me.UnitsGroup.Controls.Add(Me.ColumnHeadingTwo)
        Me.UnitsGroup.Controls.Add(Me.MetricRadio)
        Me.UnitsGroup.Controls.Add(Me.ColumnHeadingThree)
        Me.UnitsGroup.Controls.Add(Me.EnglishRadio)
        Me.UnitsGroup.Controls.Add(Me.ColumnBottomHeading)
        Me.UnitsGroup.Controls.Add(Me.SecondaryNumberBox)
        Me.UnitsGroup.Controls.Add(Me.PrimaryNumberBox)
        Me.UnitsGroup.Controls.Add(Me.UnitCodeBox)
        Me.UnitsGroup.Controls.Add(Me.UnitNameBox)
        Me.UnitsGroup.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2629), NumericConstants.GetInt(2090))
        Me.UnitsGroup.Name = ChrW(37163) & ChrW(59635)
        Me.UnitsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(429), NumericConstants.GetInt(1526))
        Me.UnitsGroup.TabIndex = NumericConstants.GetInt(69)
        Me.UnitsGroup.TabStop = False
        Me.UnitsGroup.Text = ChrW(38458) & ChrW(21271) & ChrW(23427) & ChrW(33673) & ChrW(21333) & ChrW(20301)
        Me.UnitsGroup.Visible = False
        '
        'FileNumberBox
        '
        Me.FileNumberBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNumberBox.Location = New System.Drawing.Point(NumericConstants.GetInt(458), NumericConstants.GetInt(39))
        Me.FileNumberBox.Name = ChrW(37366) & ChrW(56790)
        Me.FileNumberBox.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(42))
        Me.FileNumberBox.TabIndex = NumericConstants.GetInt(21)
        Me.FileNumberBox.Text = ChrW(39606) & ChrW(21614) & ChrW(31532)
        '
        'FileNumberLabel
        '
        Me.FileNumberLabel.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNumberLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(24), NumericConstants.GetInt(286))
        Me.FileNumberLabel.Name = ChrW(36476) & ChrW(57624)
        Me.FileNumberLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(292), NumericConstants.GetInt(14))
        Me.FileNumberLabel.TabIndex = NumericConstants.GetInt(23)
        Me.FileNumberLabel.Text = ChrW(28969) & ChrW(22825) & ChrW(20154)
        Me.FileNumberLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'EngineerLabel
        '
        Me.EngineerLabel.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EngineerLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(26))
        Me.EngineerLabel.Name = ChrW(36272) & ChrW(58633)
        Me.EngineerLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(396), NumericConstants.GetInt(72))
        Me.EngineerLabel.TabIndex = NumericConstants.GetInt(20)
        Me.EngineerLabel.Text = ChrW(31576) & ChrW(31187) & ChrW(24037) & ChrW(31243) & ChrW(21517) & ChrW(31216)
        Me.EngineerLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'EngineerBox
        '
        Me.EngineerBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EngineerBox.Location = New System.Drawing.Point(NumericConstants.GetInt(458), NumericConstants.GetInt(342))
        Me.EngineerBox.Name = ChrW(37370) & ChrW(0) & ChrW(59466)
        Me.EngineerBox.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(42))
        Me.EngineerBox.TabIndex = NumericConstants.GetInt(24)
        Me.EngineerBox.Text = ChrW(34927) & ChrW(39029) & ChrW(28016)
        '
        'NameBox
        '
        Me.NameBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameBox.Location = New System.Drawing.Point(NumericConstants.GetInt(458), NumericConstants.GetInt(27))
        Me.NameBox.Name = ChrW(37371) & ChrW(0) & ChrW(62675)
        Me.NameBox.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(42))
        Me.NameBox.TabIndex = NumericConstants.GetInt(19)
        Me.NameBox.Text = ChrW(34021) & ChrW(40997) & ChrW(33694)
        '
        'NameLabel
        '
        Me.NameLabel.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(39))
        Me.NameLabel.Name = ChrW(35050) & ChrW(37292)
        Me.NameLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.NameLabel.TabIndex = NumericConstants.GetInt(22)
        Me.NameLabel.Text = ChrW(24037) & ChrW(31243) & ChrW(21517) & ChrW(31216)
        Me.NameLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DescriptionBox
        '
        Me.DescriptionBox.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionBox.Location = New System.Drawing.Point(NumericConstants.GetInt(24), NumericConstants.GetInt(374))
        Me.DescriptionBox.Multiline = True
        Me.DescriptionBox.Name = ChrW(37106) & ChrW(0) & ChrW(61765)
        Me.DescriptionBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1093), NumericConstants.GetInt(285))
        Me.DescriptionBox.TabIndex = NumericConstants.GetInt(25)
        Me.DescriptionBox.Text = ChrW(39550) & ChrW(36724) & ChrW(32114)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(24), NumericConstants.GetInt(297))
        Me.DescriptionLabel.Name = ChrW(35450) & ChrW(0) & ChrW(57489)
        Me.DescriptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(27))
        Me.DescriptionLabel.TabIndex = NumericConstants.GetInt(26)
        Me.DescriptionLabel.Text = ChrW(31469) & ChrW(23649) & ChrW(35828) & ChrW(26126)
        Me.DescriptionLabel.TextAlign = CType(NumericConstants.GetInt(27), System.Drawing.ContentAlignment)
        '
        'ProjectInfoGroup
        '
        Me.ProjectInfoGroup.Controls.Add(Me.DescriptionLabel)
        Me.ProjectInfoGroup.Controls.Add(Me.DescriptionBox)
        Me.ProjectInfoGroup.Controls.Add(Me.NameLabel)
        Me.ProjectInfoGroup.Controls.Add(Me.NameBox)
        Me.ProjectInfoGroup.Controls.Add(Me.EngineerBox)
        Me.ProjectInfoGroup.Controls.Add(Me.EngineerLabel)
        Me.ProjectInfoGroup.Controls.Add(Me.FileNumberLabel)
        Me.ProjectInfoGroup.Controls.Add(Me.FileNumberBox)
        Me.ProjectInfoGroup.Font = New System.Drawing.Font(ChrW(1) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0) & ChrW(0), NumericConstants.GetFloat(10), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectInfoGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(787), NumericConstants.GetInt(20))
        Me.ProjectInfoGroup.Name = ChrW(36901) & ChrW(36453)
        Me.ProjectInfoGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(429), NumericConstants.GetInt(404))
        Me.ProjectInfoGroup.TabIndex = NumericConstants.GetInt(70)
        Me.ProjectInfoGroup.TabStop = False
        Me.ProjectInfoGroup.Text = ChrW(28201) & ChrW(25216) & ChrW(20449) & ChrW(24687)
        Me.ProjectInfoGroup.Visible = False
        '
        'LinkSectionCheck
        '
        Me.LinkSectionCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(27))
        Me.LinkSectionCheck.Name = ChrW(32339) & ChrW(0) & ChrW(56867)
        Me.LinkSectionCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(2272), NumericConstants.GetInt(290))
        Me.LinkSectionCheck.TabIndex = 0
        Me.LinkSectionCheck.Text = resources.GetString((ChrW(37199) & ChrW(20221) & ChrW(38054)) & ChrW(21333) & ChrW(20803) & ChrW(23427) & ChrW(33673) & ChrW(21333) & ChrW(20301) & ChrW(30456) & ChrW(36830))
        Me.LinkSectionCheck.UseVisualStyleBackColor = True
        '
        'FrameSkinner
        '
        Me.FrameSkinner.AllowGlass = False
        Me.FrameSkinner.Form = Me
        '
        'TopSectionGroup
        '
        Me.TopSectionGroup.Controls.Add(Me.SectionNameBox)
        Me.TopSectionGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopSectionGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.TopSectionGroup.Location = New System.Drawing.Point(0, 0)
        Me.TopSectionGroup.Name = ChrW(39422) & ChrW(21271) & ChrW(23427) & ChrW(33673)
        Me.TopSectionGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(258))
        Me.TopSectionGroup.TabIndex = NumericConstants.GetInt(256)
        Me.TopSectionGroup.TabStop = False
        Me.TopSectionGroup.Text = ChrW(37199) & ChrW(20221) & ChrW(38054)
        '
        'SectionNameBox
        '
        Me.SectionNameBox.BackColor = System.Drawing.SystemColors.Window
        Me.SectionNameBox.Id = ChrW(37142) & ChrW(0) & ChrW(59133)
        Me.SectionNameBox.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(27))
        Me.SectionNameBox.Name = ChrW(33397) & ChrW(61725)
        Me.SectionNameBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2272), NumericConstants.GetInt(67))
        Me.SectionNameBox.TabIndex = 1
        Me.SectionNameBox.Text = ChrW(34021) & ChrW(40997) & ChrW(33694)
        Me.SectionNameBox.TextEditorWidth = NumericConstants.GetInt(2147)
        '
        'LinkSectionGroup
        '
        Me.LinkSectionGroup.Controls.Add(Me.BoringComboBox)
        Me.LinkSectionGroup.Controls.Add(Me.BoringLabel)
        Me.LinkSectionGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.LinkSectionGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.LinkSectionGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(258))
        Me.LinkSectionGroup.Name = ChrW(39471) & ChrW(0) & ChrW(56431)
        Me.LinkSectionGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(258))
        Me.LinkSectionGroup.TabIndex = NumericConstants.GetInt(257)
        Me.LinkSectionGroup.TabStop = False
        Me.LinkSectionGroup.Text = ChrW(34477) & ChrW(21512) & ChrW(22522) & ChrW(22362) & ChrW(31491)
        '
        'BoringComboBox
        '
        Me.BoringComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.BoringComboBox.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.BoringComboBox.DroppedDown = False
        Me.BoringComboBox.FormatInfo = Nothing
        Me.BoringComboBox.FormatString = ""
        Me.BoringComboBox.FormattingEnabled = False
        Me.BoringComboBox.Id = ChrW(35370) & ChrW(23490)
        Me.BoringComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(469), NumericConstants.GetInt(27))
        Me.BoringComboBox.Name = ChrW(39508) & ChrW(17128)
        Me.BoringComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(32), NumericConstants.GetInt(67))
        Me.BoringComboBox.Sorted = False
        Me.BoringComboBox.TabIndex = 0
        Me.BoringComboBox.TextEditorWidth = NumericConstants.GetInt(313)
        '
        'BoringLabel
        '
        Me.BoringLabel.Id = ChrW(39884) & ChrW(63850)
        Me.BoringLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(42))
        Me.BoringLabel.Name = ChrW(32119) & ChrW(0) & ChrW(51992)
        Me.BoringLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(319), NumericConstants.GetInt(24))
        Me.BoringLabel.TabIndex = 1
        Me.BoringLabel.Text = ChrW(26159) & ChrW(21542) & ChrW(36830) & ChrW(20449) & ChrW(24687)
        '
        'LimitsGroup
        '
        Me.LimitsGroup.Controls.Add(Me.TopHeading)
        Me.LimitsGroup.Controls.Add(Me.BottomHeading)
        Me.LimitsGroup.Controls.Add(Me.RightSideLabel)
        Me.LimitsGroup.Controls.Add(Me.LeftSideLabel)
        Me.LimitsGroup.Controls.Add(Me.TopSideLabel)
        Me.LimitsGroup.Controls.Add(Me.BottomSideLabel)
        Me.LimitsGroup.Controls.Add(Me.RightHeading)
        Me.LimitsGroup.Controls.Add(Me.LeftHeading)
        Me.LimitsGroup.Controls.Add(Me.RightLimitBox)
        Me.LimitsGroup.Controls.Add(Me.LeftLimitBox)
        Me.LimitsGroup.Controls.Add(Me.BottomLimitBox)
        Me.LimitsGroup.Controls.Add(Me.TopLimitBox)
        Me.LimitsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.LimitsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.LimitsGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(389))
        Me.LimitsGroup.Name = ChrW(39885) & ChrW(21341)
        Me.LimitsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(362))
        Me.LimitsGroup.TabIndex = NumericConstants.GetInt(37)
        Me.LimitsGroup.TabStop = False
        Me.LimitsGroup.Text = ChrW(36853) & ChrW(20866) & ChrW(20301) & ChrW(32622)
        '
        'TopHeading
        '
        Me.TopHeading.Id = ChrW(36861) & ChrW(61629)
        Me.TopHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(802), NumericConstants.GetInt(321))
        Me.TopHeading.Name = ChrW(28149) & ChrW(0) & ChrW(59181)
        Me.TopHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(14), NumericConstants.GetInt(24))
        Me.TopHeading.TabIndex = NumericConstants.GetInt(22)
        Me.TopHeading.Text = ChrW(26085) & ChrW(32219)
        '
        'BottomHeading
        '
        Me.BottomHeading.Id = ChrW(37737) & ChrW(0) & ChrW(57542)
        Me.BottomHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(802), NumericConstants.GetInt(42))
        Me.BottomHeading.Name = ChrW(22298) & ChrW(0) & ChrW(57382)
        Me.BottomHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(14), NumericConstants.GetInt(24))
        Me.BottomHeading.TabIndex = NumericConstants.GetInt(21)
        Me.BottomHeading.Text = ChrW(26085) & ChrW(32219)
        '
        'RightSideLabel
        '
        Me.RightSideLabel.Id = ChrW(36902) & ChrW(0) & ChrW(59030)
        Me.RightSideLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1559), NumericConstants.GetInt(258))
        Me.RightSideLabel.Name = ChrW(39726) & ChrW(0) & ChrW(57730)
        Me.RightSideLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(14), NumericConstants.GetInt(24))
        Me.RightSideLabel.TabIndex = NumericConstants.GetInt(20)
        Me.RightSideLabel.Text = ChrW(26085) & ChrW(32219)
        '
        'LeftSideLabel
        '
        Me.LeftSideLabel.Id = ChrW(39429) & ChrW(59035)
        Me.LeftSideLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(32), NumericConstants.GetInt(258))
        Me.LeftSideLabel.Name = ChrW(31375) & ChrW(60511)
        Me.LeftSideLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(14), NumericConstants.GetInt(24))
        Me.LeftSideLabel.TabIndex = NumericConstants.GetInt(19)
        Me.LeftSideLabel.Text = ChrW(26085) & ChrW(32219)
        '
        'TopSideLabel
        '
        Me.TopSideLabel.Id = ChrW(37105) & ChrW(0) & ChrW(60750)
        Me.TopSideLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(908), NumericConstants.GetInt(321))
        Me.TopSideLabel.Name = ChrW(38366) & ChrW(0) & ChrW(58822)
        Me.TopSideLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(24))
        Me.TopSideLabel.TabIndex = NumericConstants.GetInt(18)
        Me.TopSideLabel.Text = ChrW(37178) & ChrW(25955) & ChrW(22352)
        Me.TopSideLabel.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'BottomSideLabel
        '
        Me.BottomSideLabel.Id = ChrW(62563) & ChrW(64425)
        Me.BottomSideLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(908), NumericConstants.GetInt(42))
        Me.BottomSideLabel.Name = ChrW(62836) & ChrW(0) & ChrW(40253)
        Me.BottomSideLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(24))
        Me.BottomSideLabel.TabIndex = NumericConstants.GetInt(17)
        Me.BottomSideLabel.Text = ChrW(20891) & ChrW(27704) & ChrW(20359)
        Me.BottomSideLabel.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'RightHeading
        '
        Me.RightHeading.Id = ChrW(38989) & ChrW(42472)
        Me.RightHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(431), NumericConstants.GetInt(258))
        Me.RightHeading.Name = ChrW(34562) & ChrW(58914)
        Me.RightHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(24))
        Me.RightHeading.TabIndex = NumericConstants.GetInt(16)
        Me.RightHeading.Text = ChrW(33611) & ChrW(31995) & ChrW(20449) & ChrW(24687)
        Me.RightHeading.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LeftHeading
        '
        Me.LeftHeading.Id = ChrW(30195) & ChrW(20071)
        Me.LeftHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(258))
        Me.LeftHeading.Name = ChrW(39371) & ChrW(49971)
        Me.LeftHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(290), NumericConstants.GetInt(24))
        Me.LeftHeading.TabIndex = 4
        Me.LeftHeading.Text = ChrW(34559) & ChrW(27964) & ChrW(30340) & ChrW(22235) & ChrW(31859)
        Me.LeftHeading.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'RightLimitBox
        '
        Me.RightLimitBox.BackColor = System.Drawing.SystemColors.Window
        Me.RightLimitBox.Id = ChrW(47501) & ChrW(23239)
        Me.RightLimitBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1199), NumericConstants.GetInt(257))
        Me.RightLimitBox.Name = ChrW(37114) & ChrW(0) & ChrW(58814)
        Me.RightLimitBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(67))
        Me.RightLimitBox.TabIndex = 3
        Me.RightLimitBox.Text = ChrW(38366) & ChrW(0) & ChrW(61082)
        Me.RightLimitBox.TextEditorWidth = NumericConstants.GetInt(296)
        '
        'LeftLimitBox
        '
        Me.LeftLimitBox.BackColor = System.Drawing.SystemColors.Window
        Me.LeftLimitBox.Id = ChrW(40453) & ChrW(17549)
        Me.LeftLimitBox.Location = New System.Drawing.Point(NumericConstants.GetInt(312), NumericConstants.GetInt(257))
        Me.LeftLimitBox.Name = ChrW(38468) & ChrW(0) & ChrW(58462)
        Me.LeftLimitBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(67))
        Me.LeftLimitBox.TabIndex = 2
        Me.LeftLimitBox.Text = ChrW(24038) & ChrW(20875) & ChrW(39069)
        Me.LeftLimitBox.TextEditorWidth = NumericConstants.GetInt(296)
        '
        'BottomLimitBox
        '
        Me.BottomLimitBox.BackColor = System.Drawing.SystemColors.Window
        Me.BottomLimitBox.Id = ChrW(39422) & ChrW(0) & ChrW(59376)
        Me.BottomLimitBox.Location = New System.Drawing.Point(NumericConstants.GetInt(352), NumericConstants.GetInt(288))
        Me.BottomLimitBox.Name = ChrW(37216) & ChrW(0) & ChrW(61750)
        Me.BottomLimitBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(67))
        Me.BottomLimitBox.TabIndex = 0
        Me.BottomLimitBox.Text = ChrW(27704) & ChrW(24231) & ChrW(19979)
        Me.BottomLimitBox.TextEditorWidth = NumericConstants.GetInt(296)
        '
        'TopLimitBox
        '
        Me.TopLimitBox.BackColor = System.Drawing.SystemColors.Window
        Me.TopLimitBox.Id = ChrW(39723) & ChrW(59371)
        Me.TopLimitBox.Location = New System.Drawing.Point(NumericConstants.GetInt(352), NumericConstants.GetInt(27))
        Me.TopLimitBox.Name = ChrW(37063) & ChrW(0) & ChrW(57482)
        Me.TopLimitBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(67))
        Me.TopLimitBox.TabIndex = 1
        Me.TopLimitBox.Text = ChrW(27704) & ChrW(24231) & ChrW(19978)
        Me.TopLimitBox.TextEditorWidth = NumericConstants.GetInt(296)
        '
        'OffsetGroup
        '
        Me.OffsetGroup.Controls.Add(Me.OffsetHeading)
        Me.OffsetGroup.Controls.Add(Me.ElevationLabel)
        Me.OffsetGroup.Controls.Add(Me.YangleLabel)
        Me.OffsetGroup.Controls.Add(Me.AngleBox)
        Me.OffsetGroup.Controls.Add(Me.AngleLabel)
        Me.OffsetGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffsetGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.OffsetGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1521))
        Me.OffsetGroup.Name = ChrW(39926) & ChrW(21278)
        Me.OffsetGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(312))
        Me.OffsetGroup.TabIndex = NumericConstants.GetInt(172)
        Me.OffsetGroup.TabStop = False
        Me.OffsetGroup.Text = ChrW(24180) & ChrW(26354) & ChrW(22841) & ChrW(24230)
        '
        'OffsetHeading
        '
        Me.OffsetHeading.Id = ChrW(36410) & ChrW(0) & ChrW(57726)
        Me.OffsetHeading.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(263))
        Me.OffsetHeading.Name = ChrW(40892) & ChrW(0) & ChrW(62860)
        Me.OffsetHeading.Size = New System.Drawing.Size(NumericConstants.GetInt(2272), NumericConstants.GetInt(24))
        Me.OffsetHeading.TabIndex = 4
        Me.OffsetHeading.Text = ChrW(20851) & ChrW(20268) & ChrW(22235) & ChrW(31859) & ChrW(21060)
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Id = ChrW(22602) & ChrW(48248)
        Me.ElevationLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(256))
        Me.ElevationLabel.Name = ChrW(34427) & ChrW(0) & ChrW(59187)
        Me.ElevationLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(2272), NumericConstants.GetInt(24))
        Me.ElevationLabel.TabIndex = 2
        Me.ElevationLabel.Text = ChrW(27426) & ChrW(36553) & ChrW(23475) & ChrW(35820)
        '
        'YangleLabel
        '
        Me.YangleLabel.Id = ChrW(37750) & ChrW(61686)
        Me.YangleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(404), NumericConstants.GetInt(42))
        Me.YangleLabel.Name = ChrW(31283) & ChrW(0) & ChrW(62254)
        Me.YangleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(256), NumericConstants.GetInt(24))
        Me.YangleLabel.TabIndex = 3
        Me.YangleLabel.Text = ChrW(64590) & ChrW(46)
        '
        'AngleBox
        '
        Me.AngleBox.BackColor = System.Drawing.SystemColors.Window
        Me.AngleBox.Id = ChrW(39232) & ChrW(17080)
        Me.AngleBox.Location = New System.Drawing.Point(NumericConstants.GetInt(895), NumericConstants.GetInt(27))
        Me.AngleBox.Name = ChrW(37236) & ChrW(0) & ChrW(60874)
        Me.AngleBox.Size = New System.Drawing.Size(NumericConstants.GetInt(39), NumericConstants.GetInt(67))
        Me.AngleBox.TabIndex = 0
        Me.AngleBox.Text = ChrW(27704) & ChrW(24231) & ChrW(19979)
        Me.AngleBox.TextEditorWidth = NumericConstants.GetInt(80)
        '
        'AngleLabel
        '
        Me.AngleLabel.Id = ChrW(47475) & ChrW(20535)
        Me.AngleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(42))
        Me.AngleLabel.Name = ChrW(48343) & ChrW(54583)
        Me.AngleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(893), NumericConstants.GetInt(24))
        Me.AngleLabel.TabIndex = 1
        Me.AngleLabel.Text = ChrW(35774) & ChrW(35745) & ChrW(30340) & ChrW(20240) & ChrW(35282)
        '
        'LinkGroup
        '
        Me.LinkGroup.Controls.Add(Me.LinkSectionCombo)
        Me.LinkGroup.Controls.Add(Me.LinkSectionLabel)
        Me.LinkGroup.Controls.Add(Me.LinkSectionCheck)
        Me.LinkGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.LinkGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.LinkGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1534))
        Me.LinkGroup.Name = ChrW(39362) & ChrW(59904)
        Me.LinkGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(892))
        Me.LinkGroup.TabIndex = NumericConstants.GetInt(258)
        Me.LinkGroup.TabStop = False
        Me.LinkGroup.Text = ChrW(38435) & ChrW(21729) & ChrW(35774) & ChrW(35745)
        '
        'LinkSectionCombo
        '
        Me.LinkSectionCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LinkSectionCombo.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.LinkSectionCombo.DroppedDown = False
        Me.LinkSectionCombo.FormatInfo = Nothing
        Me.LinkSectionCombo.FormatString = ""
        Me.LinkSectionCombo.FormattingEnabled = False
        Me.LinkSectionCombo.Id = ChrW(35449) & ChrW(15252)
        Me.LinkSectionCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(908), NumericConstants.GetInt(1086))
        Me.LinkSectionCombo.Name = ChrW(39539) & ChrW(31107)
        Me.LinkSectionCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(67))
        Me.LinkSectionCombo.Sorted = False
        Me.LinkSectionCombo.TabIndex = 2
        Me.LinkSectionCombo.TextEditorWidth = NumericConstants.GetInt(384)
        Me.LinkSectionCombo.Visible = False
        '
        'LinkSectionLabel
        '
        Me.LinkSectionLabel.Id = ChrW(38919) & ChrW(23745)
        Me.LinkSectionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(458))
        Me.LinkSectionLabel.Name = ChrW(30089) & ChrW(18841)
        Me.LinkSectionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(33), NumericConstants.GetInt(24))
        Me.LinkSectionLabel.TabIndex = 3
        Me.LinkSectionLabel.Text = ChrW(35835) & ChrW(31192)
        '
        'OkButton
        '
        Me.OkButton.Id = ChrW(39084) & ChrW(55537)
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(64), 0)
        Me.OkButton.Name = ChrW(39045) & ChrW(63709)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(259)
        Me.OkButton.Text = ChrW(30830) & ChrW(23450)
        '
        'CancelButton
        '
        Me.CancelButton.Id = ChrW(40685) & ChrW(59874)
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1552), 0)
        Me.CancelButton.Name = ChrW(39077) & ChrW(41769)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(260)
        Me.CancelButton.Text = ChrW(21462) & ChrW(28040)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1572))
        Me.ButtonPanel.Name = ChrW(38093) & ChrW(45661)
        Me.ButtonPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(70))
        Me.ButtonPanel.TabIndex = NumericConstants.GetInt(173)
        '
        'ProjectData_DS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(465), NumericConstants.GetInt(2092))
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.LinkGroup)
        Me.Controls.Add(Me.OffsetGroup)
        Me.Controls.Add(Me.LimitsGroup)
        Me.Controls.Add(Me.LinkSectionGroup)
        Me.Controls.Add(Me.TopSectionGroup)
        Me.Controls.Add(Me.ProjectInfoGroup)
        Me.Controls.Add(Me.UnitsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ChrW(37962) & ChrW(33673) & ChrW(21333) & ChrW(20301)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ChrW(24037) & ChrW(31243) & ChrW(22522) & ChrW(26412) & ChrW(21442) & ChrW(25968)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UnitsGroup.ResumeLayout(False)
        Me.UnitsGroup.PerformLayout()
        Me.ProjectInfoGroup.ResumeLayout(False)
        Me.ProjectInfoGroup.PerformLayout()
        Me.TopSectionGroup.ResumeLayout(False)
        Me.TopSectionGroup.PerformLayout()
        Me.LinkSectionGroup.ResumeLayout(False)
        Me.LinkSectionGroup.PerformLayout()
        Me.LimitsGroup.ResumeLayout(False)
        Me.LimitsGroup.PerformLayout()
        Me.OffsetGroup.ResumeLayout(False)
        Me.OffsetGroup.PerformLayout()
        Me.LinkGroup.ResumeLayout(False)
        Me.LinkGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents LinkSectionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ProjectInfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameBox As System.Windows.Forms.TextBox
    Friend WithEvents EngineerBox As System.Windows.Forms.TextBox
    Friend WithEvents EngineerLabel As System.Windows.Forms.Label
    Friend WithEvents FileNumberLabel As System.Windows.Forms.Label
    Friend WithEvents FileNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Metric4Radio As System.Windows.Forms.RadioButton
    Friend WithEvents UnitLabelBox As System.Windows.Forms.TextBox
    Friend WithEvents Metric3Radio As System.Windows.Forms.RadioButton
    Friend WithEvents UnitsHeading As System.Windows.Forms.Label
    Friend WithEvents Metric1Radio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeadingOne As System.Windows.Forms.Label
    Friend WithEvents Metric2Radio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeadingTwo As System.Windows.Forms.Label
    Friend WithEvents MetricRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeadingThree As System.Windows.Forms.Label
    Friend WithEvents EnglishRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnBottomHeading As System.Windows.Forms.Label
    Friend WithEvents SecondaryNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents PrimaryNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitCodeBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitNameBox As System.Windows.Forms.TextBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents TopSectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SectionNameBox As Elegant.Ui.TextBox
    Friend WithEvents LinkSectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BoringComboBox As Elegant.Ui.ComboBox
    Friend WithEvents BoringLabel As Elegant.Ui.Label
    Friend WithEvents LimitsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RightLimitBox As Elegant.Ui.TextBox
    Friend WithEvents LeftLimitBox As Elegant.Ui.TextBox
    Friend WithEvents BottomLimitBox As Elegant.Ui.TextBox
    Friend WithEvents TopLimitBox As Elegant.Ui.TextBox
    Friend WithEvents RightSideLabel As Elegant.Ui.Label
    Friend WithEvents LeftSideLabel As Elegant.Ui.Label
    Friend WithEvents TopSideLabel As Elegant.Ui.Label
    Friend WithEvents BottomSideLabel As Elegant.Ui.Label
    Friend WithEvents RightHeading As Elegant.Ui.Label
    Friend WithEvents LeftHeading As Elegant.Ui.Label
    Friend WithEvents TopHeading As Elegant.Ui.Label
    Friend WithEvents BottomHeading As Elegant.Ui.Label
    Friend WithEvents OffsetGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ElevationLabel As Elegant.Ui.Label
    Friend WithEvents YangleLabel As Elegant.Ui.Label
    Friend WithEvents AngleBox As Elegant.Ui.TextBox
    Friend WithEvents AngleLabel As Elegant.Ui.Label
    Friend WithEvents OffsetHeading As Elegant.Ui.Label
    Friend WithEvents LinkGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LinkSectionCombo As Elegant.Ui.ComboBox
    Friend WithEvents LinkSectionLabel As Elegant.Ui.Label
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
End Class
