Partial Class ProjectData
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectData))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SectionNameBox = New System.Windows.Forms.TextBox()
        Me.AngleBox = New System.Windows.Forms.TextBox()
        Me.AngleLabel = New System.Windows.Forms.Label()
        Me.LeftBottomLabel = New System.Windows.Forms.Label()
        Me.LeftTopLabel = New System.Windows.Forms.Label()
        Me.BottomBox = New System.Windows.Forms.TextBox()
        Me.TopBox = New System.Windows.Forms.TextBox()
        Me.RightBox = New System.Windows.Forms.TextBox()
        Me.LeftBox = New System.Windows.Forms.TextBox()
        Me.BottomCoordLabel = New System.Windows.Forms.Label()
        Me.TopCoordLabel = New System.Windows.Forms.Label()
        Me.RightCoordLabel = New System.Windows.Forms.Label()
        Me.LeftCoordLabel = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SectionInfoGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.UnitsGroup = New System.Windows.Forms.GroupBox()
        Me.MetricFourRadio = New Elegant.Ui.RadioButton()
        Me.MetricThreeRadio = New Elegant.Ui.RadioButton()
        Me.MetricTwoRadio = New Elegant.Ui.RadioButton()
        Me.MetricOneRadio = New Elegant.Ui.RadioButton()
        Me.MetricRadio = New Elegant.Ui.RadioButton()
        Me.UnitsHintLabel = New Elegant.Ui.Label()
        Me.EnglishRadio = New Elegant.Ui.RadioButton()
        Me.HintLabelOne = New Elegant.Ui.Label()
        Me.HintLabelTwo = New Elegant.Ui.Label()
        Me.HintLabelThree = New Elegant.Ui.Label()
        Me.LongitudeBox = New Elegant.Ui.TextBox()
        Me.CodeBox = New Elegant.Ui.TextBox()
        Me.CoordinateBox = New Elegant.Ui.TextBox()
        Me.LatitudeBox = New Elegant.Ui.TextBox()
        Me.PanBox = New Elegant.Ui.TextBox()
        Me.RowLabelOne = New Elegant.Ui.Label()
        Me.RowLabelTwo = New Elegant.Ui.Label()
        Me.GeneralInfoGroup = New System.Windows.Forms.GroupBox()
        Me.NoteBoxFour = New Elegant.Ui.TextBox()
        Me.NoteLabelFour = New Elegant.Ui.Label()
        Me.NoteBoxFive = New Elegant.Ui.TextBox()
        Me.NoteLabelFive = New Elegant.Ui.Label()
        Me.NoteBoxTwo = New Elegant.Ui.TextBox()
        Me.NoteLabelTwo = New Elegant.Ui.Label()
        Me.NoteBoxThree = New Elegant.Ui.TextBox()
        Me.NoteLabelThree = New Elegant.Ui.Label()
        Me.NoteBoxOne = New Elegant.Ui.TextBox()
        Me.NoteLabelOne = New Elegant.Ui.Label()
        Me.DescriptionBox = New System.Windows.Forms.TextBox()
        Me.EngineerLabel = New Elegant.Ui.Label()
        Me.EngineerBox = New Elegant.Ui.TextBox()
        Me.FileNumberBox = New Elegant.Ui.TextBox()
        Me.ProjectNameBox = New Elegant.Ui.TextBox()
        Me.SideLabelOne = New Elegant.Ui.Label()
        Me.SideLabelTwo = New Elegant.Ui.Label()
        Me.SideLabelThree = New Elegant.Ui.Label()
        Me.FormSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.CodeGroup = New System.Windows.Forms.GroupBox()
        Me.CodeIndexComboBox = New System.Windows.Forms.ComboBox()
        Me.UseCodeCheckBox = New Elegant.Ui.CheckBox()
        Me.HelpProvider = New System.Windows.Forms.HelpProvider()
        Me.MapButton = New Elegant.Ui.Button()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SectionInfoGroup.SuspendLayout()
        Me.UnitsGroup.SuspendLayout()
        Me.GeneralInfoGroup.SuspendLayout()
        Me.CodeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SectionNameBox
        '
        Me.SectionNameBox.Location = New System.Drawing.Point(NumericConstants.GetInt(843), NumericConstants.GetInt(68))
        Me.SectionNameBox.Name = StringResources.Decode("", 62653)
        Me.SectionNameBox.Size = New System.Drawing.Size(NumericConstants.GetInt(442), NumericConstants.GetInt(42))
        Me.SectionNameBox.TabIndex = NumericConstants.GetInt(27)
        Me.SectionNameBox.Text = StringResources.Decode("", 62435)
        Me.ToolTip.SetToolTip(Me.SectionNameBox, StringResources.Decode("", 63388))
        '
        'AngleBox
        '
        Me.AngleBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1101), NumericConstants.GetInt(262))
        Me.AngleBox.Name = StringResources.Decode("", 62365)
        Me.AngleBox.Size = New System.Drawing.Size(NumericConstants.GetInt(286), NumericConstants.GetInt(42))
        Me.AngleBox.TabIndex = NumericConstants.GetInt(14)
        Me.AngleBox.Text = StringResources.Decode("", 63573)
        Me.ToolTip.SetToolTip(Me.AngleBox, StringResources.Decode("", 57466))
        '
        'AngleLabel
        '
        Me.AngleLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.AngleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(384), NumericConstants.GetInt(263))
        Me.AngleLabel.Name = StringResources.Decode("", 58991)
        Me.AngleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(71), NumericConstants.GetInt(24))
        Me.AngleLabel.TabIndex = NumericConstants.GetInt(42)
        Me.AngleLabel.Text = StringResources.Decode("", 60713)
        '
        'LeftBottomLabel
        '
        Me.LeftBottomLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(25), NumericConstants.GetInt(39))
        Me.LeftBottomLabel.Name = StringResources.Decode("", 57984)
        Me.LeftBottomLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(302), NumericConstants.GetInt(78))
        Me.LeftBottomLabel.TabIndex = NumericConstants.GetInt(66)
        Me.LeftBottomLabel.Text = StringResources.Decode("", 63259)
        Me.LeftBottomLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LeftTopLabel
        '
        Me.LeftTopLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(25), NumericConstants.GetInt(27))
        Me.LeftTopLabel.Name = StringResources.Decode("", 58965)
        Me.LeftTopLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(297), NumericConstants.GetInt(78))
        Me.LeftTopLabel.TabIndex = NumericConstants.GetInt(28)
        Me.LeftTopLabel.Text = StringResources.Decode("", 59124)
        Me.LeftTopLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'BottomBox
        '
        Me.BottomBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1530), NumericConstants.GetInt(302))
        Me.BottomBox.Name = StringResources.Decode("", 58335)
        Me.BottomBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.BottomBox.TabIndex = NumericConstants.GetInt(23)
        Me.BottomBox.Text = StringResources.Decode("", 63573)
        '
        'TopBox
        '
        Me.TopBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1530), NumericConstants.GetInt(446))
        Me.TopBox.Name = StringResources.Decode("", 61264)
        Me.TopBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.TopBox.TabIndex = NumericConstants.GetInt(22)
        Me.TopBox.Text = StringResources.Decode("", 61232)
        '
        'RightBox
        '
        Me.RightBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1529), NumericConstants.GetInt(897))
        Me.RightBox.Name = StringResources.Decode("", 59012)
        Me.RightBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.RightBox.TabIndex = NumericConstants.GetInt(21)
        Me.RightBox.Text = StringResources.Decode("", 59728)
        '
        'LeftBox
        '
        Me.LeftBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1529), NumericConstants.GetInt(410))
        Me.LeftBox.Name = StringResources.Decode("", 61490)
        Me.LeftBox.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(42))
        Me.LeftBox.TabIndex = NumericConstants.GetInt(20)
        Me.LeftBox.Text = StringResources.Decode("", 61303)
        '
        'BottomCoordLabel
        '
        Me.BottomCoordLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(373), NumericConstants.GetInt(302))
        Me.BottomCoordLabel.Name = StringResources.Decode("", 58502)
        Me.BottomCoordLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.BottomCoordLabel.TabIndex = NumericConstants.GetInt(2)
        Me.BottomCoordLabel.Text = StringResources.Decode("", 61160)
        Me.BottomCoordLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TopCoordLabel
        '
        Me.TopCoordLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(373), NumericConstants.GetInt(446))
        Me.TopCoordLabel.Name = StringResources.Decode("", 63363)
        Me.TopCoordLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.TopCoordLabel.TabIndex = NumericConstants.GetInt(3)
        Me.TopCoordLabel.Text = StringResources.Decode("", 57505)
        Me.TopCoordLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'RightCoordLabel
        '
        Me.RightCoordLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(373), NumericConstants.GetInt(897))
        Me.RightCoordLabel.Name = StringResources.Decode("", 57529)
        Me.RightCoordLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.RightCoordLabel.TabIndex = NumericConstants.GetInt(0)
        Me.RightCoordLabel.Text = StringResources.Decode("", 58255)
        Me.RightCoordLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LeftCoordLabel
        '
        Me.LeftCoordLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(373), NumericConstants.GetInt(344))
        Me.LeftCoordLabel.Name = StringResources.Decode("", 63330)
        Me.LeftCoordLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.LeftCoordLabel.TabIndex = NumericConstants.GetInt(1)
        Me.LeftCoordLabel.Text = StringResources.Decode("", 60328)
        Me.LeftCoordLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        Me.ErrorProvider.DataMember = ""
        '
        'SectionInfoGroup
        '
        Me.SectionInfoGroup.Controls.Add(Me.BottomBox)
        Me.SectionInfoGroup.Controls.Add(Me.LeftTopLabel)
        Me.SectionInfoGroup.Controls.Add(Me.TopBox)
        Me.SectionInfoGroup.Controls.Add(Me.RightBox)
        Me.SectionInfoGroup.Controls.Add(Me.AngleLabel)
        Me.SectionInfoGroup.Controls.Add(Me.LeftBox)
        Me.SectionInfoGroup.Controls.Add(Me.SectionNameBox)
        Me.SectionInfoGroup.Controls.Add(Me.BottomCoordLabel)
        Me.SectionInfoGroup.Controls.Add(Me.AngleBox)
        Me.SectionInfoGroup.Controls.Add(Me.TopCoordLabel)
        Me.SectionInfoGroup.Controls.Add(Me.LeftBottomLabel)
        Me.SectionInfoGroup.Controls.Add(Me.RightCoordLabel)
        Me.SectionInfoGroup.Controls.Add(Me.LeftCoordLabel)
        Me.SectionInfoGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2075), NumericConstants.GetInt(23))
        Me.SectionInfoGroup.Name = StringResources.Decode("", 58464)
        Me.SectionInfoGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1598), NumericConstants.GetInt(399))
        Me.SectionInfoGroup.TabIndex = NumericConstants.GetInt(67)
        Me.SectionInfoGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SectionInfoGroup.Text = StringResources.Decode("", 58464)
        Me.SectionInfoGroup.Visible = NumericConstants.GetInt(1) <> 0
        '
        'CancelButton
        '
        Me.CancelButton.Id = StringResources.Decode("", 62687)
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1549), NumericConstants.GetInt(3295))
        Me.CancelButton.Name = StringResources.Decode("", 57499)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(70)
        Me.CancelButton.Text = StringResources.Decode("", 58884)
        '
        'OkButton
        '
        Me.OkButton.Id = StringResources.Decode("", 62242)
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(345), NumericConstants.GetInt(1592))
        Me.OkButton.Name = StringResources.Decode("", 58763)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(71)
        Me.OkButton.Text = StringResources.Decode("", 60323)
        '
        'UnitsGroup
        '
        Me.UnitsGroup.Controls.Add(Me.MetricFourRadio)
        Me.UnitsGroup.Controls.Add(Me.MetricThreeRadio)
        Me.UnitsGroup.Controls.Add(Me.MetricTwoRadio)
        Me.UnitsGroup.Controls.Add(Me.MetricOneRadio)
        Me.UnitsGroup.Controls.Add(Me.MetricRadio)
        Me.UnitsGroup.Controls.Add(Me.UnitsHintLabel)
        Me.UnitsGroup.Controls.Add(Me.EnglishRadio)
        Me.UnitsGroup.Controls.Add(Me.HintLabelOne)
        Me.UnitsGroup.Controls.Add(Me.HintLabelTwo)
        Me.UnitsGroup.Controls.Add(Me.HintLabelThree)
        Me.UnitsGroup.Controls.Add(Me.LongitudeBox)
        Me.UnitsGroup.Controls.Add(Me.CodeBox)
        Me.UnitsGroup.Controls.Add(Me.CoordinateBox)
        Me.UnitsGroup.Controls.Add(Me.LatitudeBox)
        Me.UnitsGroup.Controls.Add(Me.PanBox)
        Me.UnitsGroup.Controls.Add(Me.RowLabelOne)
        Me.UnitsGroup.Controls.Add(Me.RowLabelTwo)
        Me.UnitsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.UnitsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(3294), NumericConstants.GetInt(1543))
        Me.UnitsGroup.Name = StringResources.Decode("", 60954)
        Me.UnitsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1593), NumericConstants.GetInt(1526))
        Me.UnitsGroup.TabIndex = NumericConstants.GetInt(69)
        Me.UnitsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.UnitsGroup.Text = StringResources.Decode("", 62474)
        Me.UnitsGroup.Visible = NumericConstants.GetInt(1) <> 0
        '
        'MetricFourRadio
        '
        Me.MetricFourRadio.Id = StringResources.Decode("", 58294)
        Me.MetricFourRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(397))
        Me.MetricFourRadio.Name = StringResources.Decode("", 61492)
        Me.MetricFourRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.MetricFourRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.MetricFourRadio.TabIndex = NumericConstants.GetInt(27)
        Me.MetricFourRadio.Text = StringResources.Decode("", 59712)
        '
        'MetricThreeRadio
        '
        Me.MetricThreeRadio.Id = StringResources.Decode("", 59460)
        Me.MetricThreeRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(430))
        Me.MetricThreeRadio.Name = StringResources.Decode("", 59638)
        Me.MetricThreeRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.MetricThreeRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.MetricThreeRadio.TabIndex = NumericConstants.GetInt(26)
        Me.MetricThreeRadio.Text = StringResources.Decode("", 62389)
        '
        'MetricTwoRadio
        '
        Me.MetricTwoRadio.Id = StringResources.Decode("", 60333)
        Me.MetricTwoRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(284))
        Me.MetricTwoRadio.Name = StringResources.Decode("", 61757)
        Me.MetricTwoRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.MetricTwoRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.MetricTwoRadio.TabIndex = NumericConstants.GetInt(25)
        Me.MetricTwoRadio.Text = StringResources.Decode("", 57403)
        '
        'MetricOneRadio
        '
        Me.MetricOneRadio.Id = StringResources.Decode("", 62170)
        Me.MetricOneRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(893))
        Me.MetricOneRadio.Name = StringResources.Decode("", 57487)
        Me.MetricOneRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.MetricOneRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.MetricOneRadio.TabIndex = NumericConstants.GetInt(24)
        Me.MetricOneRadio.Text = StringResources.Decode("", 61258)
        '
        'MetricRadio
        '
        Me.MetricRadio.Id = StringResources.Decode("", 59406)
        Me.MetricRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(36))
        Me.MetricRadio.Name = StringResources.Decode("", 61501)
        Me.MetricRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.MetricRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.MetricRadio.TabIndex = NumericConstants.GetInt(23)
        Me.MetricRadio.Text = StringResources.Decode("", 57819)
        '
        'UnitsHintLabel
        '
        Me.UnitsHintLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(344))
        Me.UnitsHintLabel.Name = StringResources.Decode("", 62751)
        Me.UnitsHintLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(811), NumericConstants.GetInt(28))
        Me.UnitsHintLabel.TabIndex = NumericConstants.GetInt(22)
        Me.UnitsHintLabel.Text = StringResources.Decode("", 63208)
        '
        'EnglishRadio
        '
        Me.EnglishRadio.Id = StringResources.Decode("", 62605)
        Me.EnglishRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(374))
        Me.EnglishRadio.Name = StringResources.Decode("", 62436)
        Me.EnglishRadio.RadioGroupName = StringResources.Decode("", 60107)
        Me.EnglishRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1537), NumericConstants.GetInt(42))
        Me.EnglishRadio.TabIndex = NumericConstants.GetInt(21)
        Me.EnglishRadio.Text = StringResources.Decode("", 61704)
        '
        'HintLabelOne
        '
        Me.HintLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt(1350), NumericConstants.GetInt(291))
        Me.HintLabelOne.Name = StringResources.Decode("", 58528)
        Me.HintLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(25))
        Me.HintLabelOne.TabIndex = NumericConstants.GetInt(20)
        Me.HintLabelOne.Text = StringResources.Decode("", 58216)
        Me.HintLabelOne.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HintLabelTwo
        '
        Me.HintLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(438), NumericConstants.GetInt(172))
        Me.HintLabelTwo.Name = StringResources.Decode("", 58362)
        Me.HintLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(54), NumericConstants.GetInt(28))
        Me.HintLabelTwo.TabIndex = NumericConstants.GetInt(19)
        Me.HintLabelTwo.Text = StringResources.Decode("", 61698)
        Me.HintLabelTwo.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'HintLabelThree
        '
        Me.HintLabelThree.Location = New System.Drawing.Point(NumericConstants.GetInt(438), NumericConstants.GetInt(42))
        Me.HintLabelThree.Name = StringResources.Decode("", 58349)
        Me.HintLabelThree.Size = New System.Drawing.Size(NumericConstants.GetInt(54), NumericConstants.GetInt(28))
        Me.HintLabelThree.TabIndex = NumericConstants.GetInt(18)
        Me.HintLabelThree.Text = StringResources.Decode("", 59907)
        Me.HintLabelThree.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LongitudeBox
        '
        Me.LongitudeBox.BackColor = System.Drawing.SystemColors.Window
        Me.LongitudeBox.Id = StringResources.Decode("", 62734)
        Me.LongitudeBox.Location = New System.Drawing.Point(NumericConstants.GetInt(828), NumericConstants.GetInt(290))
        Me.LongitudeBox.Name = StringResources.Decode("", 63394)
        Me.LongitudeBox.Size = New System.Drawing.Size(NumericConstants.GetInt(290), NumericConstants.GetInt(67))
        Me.LongitudeBox.TabIndex = NumericConstants.GetInt(17)
        Me.LongitudeBox.Text = StringResources.Decode("", 62471)
        Me.LongitudeBox.TextEditorWidth = NumericConstants.GetInt(301)
        '
        'CodeBox
        '
        Me.CodeBox.BackColor = System.Drawing.SystemColors.Window
        Me.CodeBox.Id = StringResources.Decode("", 59658)
        Me.CodeBox.Location = New System.Drawing.Point(NumericConstants.GetInt(828), NumericConstants.GetInt(256))
        Me.CodeBox.Name = StringResources.Decode("", 63414)
        Me.CodeBox.Size = New System.Drawing.Size(NumericConstants.GetInt(290), NumericConstants.GetInt(67))
        Me.CodeBox.TabIndex = NumericConstants.GetInt(16)
        Me.CodeBox.Text = StringResources.Decode("", 63429)
        Me.CodeBox.TextEditorWidth = NumericConstants.GetInt(301)
        '
        'CoordinateBox
        '
        Me.CoordinateBox.BackColor = System.Drawing.SystemColors.Window
        Me.CoordinateBox.Id = StringResources.Decode("", 57813)
        Me.CoordinateBox.Location = New System.Drawing.Point(NumericConstants.GetInt(828), NumericConstants.GetInt(27))
        Me.CoordinateBox.Name = StringResources.Decode("", 59392)
        Me.CoordinateBox.Size = New System.Drawing.Size(NumericConstants.GetInt(290), NumericConstants.GetInt(67))
        Me.CoordinateBox.TabIndex = NumericConstants.GetInt(15)
        Me.CoordinateBox.Text = StringResources.Decode("", 62618)
        Me.CoordinateBox.TextEditorWidth = NumericConstants.GetInt(301)
        '
        'LatitudeBox
        '
        Me.LatitudeBox.BackColor = System.Drawing.SystemColors.Window
        Me.LatitudeBox.Id = StringResources.Decode("", 61946)
        Me.LatitudeBox.Location = New System.Drawing.Point(NumericConstants.GetInt(410), NumericConstants.GetInt(256))
        Me.LatitudeBox.Name = StringResources.Decode("", 60995)
        Me.LatitudeBox.Size = New System.Drawing.Size(NumericConstants.GetInt(396), NumericConstants.GetInt(67))
        Me.LatitudeBox.TabIndex = NumericConstants.GetInt(2)
        Me.LatitudeBox.Text = StringResources.Decode("", 58034)
        Me.LatitudeBox.TextEditorWidth = NumericConstants.GetInt(333)
        '
        'PanBox
        '
        Me.PanBox.BackColor = System.Drawing.SystemColors.Window
        Me.PanBox.Id = StringResources.Decode("", 61840)
        Me.PanBox.Location = New System.Drawing.Point(NumericConstants.GetInt(410), NumericConstants.GetInt(27))
        Me.PanBox.Name = StringResources.Decode("", 58620)
        Me.PanBox.Size = New System.Drawing.Size(NumericConstants.GetInt(396), NumericConstants.GetInt(67))
        Me.PanBox.TabIndex = NumericConstants.GetInt(3)
        Me.PanBox.Text = StringResources.Decode("", 59624)
        Me.PanBox.TextEditorWidth = NumericConstants.GetInt(333)
        '
        'RowLabelOne
        '
        Me.RowLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(172))
        Me.RowLabelOne.Name = StringResources.Decode("", 63622)
        Me.RowLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(24))
        Me.RowLabelOne.TabIndex = NumericConstants.GetInt(0)
        Me.RowLabelOne.Text = StringResources.Decode("", 58678)
        '
        'RowLabelTwo
        '
        Me.RowLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(42))
        Me.RowLabelTwo.Name = StringResources.Decode("", 62254)
        Me.RowLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(78), NumericConstants.GetInt(24))
        Me.RowLabelTwo.TabIndex = NumericConstants.GetInt(1)
        Me.RowLabelTwo.Text = StringResources.Decode("", 58345)
        '
        'GeneralInfoGroup
        '
        Me.GeneralInfoGroup.Controls.Add(Me.MapButton)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteBoxFour)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteLabelFour)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteBoxFive)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteLabelFive)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteBoxTwo)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteLabelTwo)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteBoxThree)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteLabelThree)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteBoxOne)
        Me.GeneralInfoGroup.Controls.Add(Me.NoteLabelOne)
        Me.GeneralInfoGroup.Controls.Add(Me.DescriptionBox)
        Me.GeneralInfoGroup.Controls.Add(Me.EngineerLabel)
        Me.GeneralInfoGroup.Controls.Add(Me.EngineerBox)
        Me.GeneralInfoGroup.Controls.Add(Me.FileNumberBox)
        Me.GeneralInfoGroup.Controls.Add(Me.ProjectNameBox)
        Me.GeneralInfoGroup.Controls.Add(Me.SideLabelOne)
        Me.GeneralInfoGroup.Controls.Add(Me.SideLabelTwo)
        Me.GeneralInfoGroup.Controls.Add(Me.SideLabelThree)
        Me.GeneralInfoGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.GeneralInfoGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(2))
        Me.GeneralInfoGroup.Name = StringResources.Decode("", 61976)
        Me.GeneralInfoGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1593), NumericConstants.GetInt(1558))
        Me.GeneralInfoGroup.TabIndex = NumericConstants.GetInt(68)
        Me.GeneralInfoGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.GeneralInfoGroup.Text = StringResources.Decode("", 62673)
        '
        'NoteBoxFour
        '
        Me.NoteBoxFour.BackColor = System.Drawing.SystemColors.Window
        Me.NoteBoxFour.Id = StringResources.Decode("", 59725)
        Me.NoteBoxFour.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(307))
        Me.NoteBoxFour.Name = StringResources.Decode("", 57561)
        Me.NoteBoxFour.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(67))
        Me.NoteBoxFour.TabIndex = NumericConstants.GetInt(14)
        Me.NoteBoxFour.Text = StringResources.Decode("", 57582)
        Me.NoteBoxFour.TextEditorWidth = NumericConstants.GetInt(1088)
        '
        'NoteLabelFour
        '
        Me.NoteLabelFour.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(358))
        Me.NoteLabelFour.Name = StringResources.Decode("", 57905)
        Me.NoteLabelFour.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(24))
        Me.NoteLabelFour.TabIndex = NumericConstants.GetInt(28)
        Me.NoteLabelFour.Text = StringResources.Decode("", 61241)
        Me.NoteLabelFour.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NoteBoxFive
        '
        Me.NoteBoxFive.BackColor = System.Drawing.SystemColors.Window
        Me.NoteBoxFive.Id = StringResources.Decode("", 61027)
        Me.NoteBoxFive.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(299))
        Me.NoteBoxFive.Name = StringResources.Decode("", 58906)
        Me.NoteBoxFive.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(67))
        Me.NoteBoxFive.TabIndex = NumericConstants.GetInt(27)
        Me.NoteBoxFive.Text = StringResources.Decode("", 57582)
        Me.NoteBoxFive.TextEditorWidth = NumericConstants.GetInt(1088)
        '
        'NoteLabelFive
        '
        Me.NoteLabelFive.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(450))
        Me.NoteLabelFive.Name = StringResources.Decode("", 62370)
        Me.NoteLabelFive.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(24))
        Me.NoteLabelFive.TabIndex = NumericConstants.GetInt(26)
        Me.NoteLabelFive.Text = StringResources.Decode("", 59406)
        Me.NoteLabelFive.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NoteBoxTwo
        '
        Me.NoteBoxTwo.BackColor = System.Drawing.SystemColors.Window
        Me.NoteBoxTwo.Id = StringResources.Decode("", 58763)
        Me.NoteBoxTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(360))
        Me.NoteBoxTwo.Name = StringResources.Decode("", 57933)
        Me.NoteBoxTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(67))
        Me.NoteBoxTwo.TabIndex = NumericConstants.GetInt(25)
        Me.NoteBoxTwo.Text = StringResources.Decode("", 57582)
        Me.NoteBoxTwo.TextEditorWidth = NumericConstants.GetInt(1535)
        '
        'NoteLabelTwo
        '
        Me.NoteLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(67), NumericConstants.GetInt(375))
        Me.NoteLabelTwo.Name = StringResources.Decode("", 61787)
        Me.NoteLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(312), NumericConstants.GetInt(24))
        Me.NoteLabelTwo.TabIndex = NumericConstants.GetInt(24)
        Me.NoteLabelTwo.Text = StringResources.Decode("", 59262)
        Me.NoteLabelTwo.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NoteBoxThree
        '
        Me.NoteBoxThree.BackColor = System.Drawing.SystemColors.Window
        Me.NoteBoxThree.Id = StringResources.Decode("", 61131)
        Me.NoteBoxThree.Location = New System.Drawing.Point(NumericConstants.GetInt(1535), NumericConstants.GetInt(299))
        Me.NoteBoxThree.Name = StringResources.Decode("", 62408)
        Me.NoteBoxThree.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(67))
        Me.NoteBoxThree.TabIndex = NumericConstants.GetInt(23)
        Me.NoteBoxThree.Text = StringResources.Decode("", 57582)
        Me.NoteBoxThree.TextEditorWidth = NumericConstants.GetInt(1088)
        '
        'NoteLabelThree
        '
        Me.NoteLabelThree.Location = New System.Drawing.Point(NumericConstants.GetInt(870), NumericConstants.GetInt(450))
        Me.NoteLabelThree.Name = StringResources.Decode("", 58209)
        Me.NoteLabelThree.Size = New System.Drawing.Size(NumericConstants.GetInt(306), NumericConstants.GetInt(24))
        Me.NoteLabelThree.TabIndex = NumericConstants.GetInt(22)
        Me.NoteLabelThree.Text = StringResources.Decode("", 62379)
        Me.NoteLabelThree.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NoteBoxOne
        '
        Me.NoteBoxOne.BackColor = System.Drawing.SystemColors.Window
        Me.NoteBoxOne.Id = StringResources.Decode("", 63517)
        Me.NoteBoxOne.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(350))
        Me.NoteBoxOne.Name = StringResources.Decode("", 58428)
        Me.NoteBoxOne.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(67))
        Me.NoteBoxOne.TabIndex = NumericConstants.GetInt(21)
        Me.NoteBoxOne.Text = StringResources.Decode("", 57582)
        Me.NoteBoxOne.TextEditorWidth = NumericConstants.GetInt(396)
        '
        'NoteLabelOne
        '
        Me.NoteLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(830))
        Me.NoteLabelOne.Name = StringResources.Decode("", 62831)
        Me.NoteLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(24))
        Me.NoteLabelOne.TabIndex = NumericConstants.GetInt(20)
        Me.NoteLabelOne.Text = StringResources.Decode("", 59113)
        Me.NoteLabelOne.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DescriptionBox
        '
        Me.DescriptionBox.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.DescriptionBox.BorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.DescriptionBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.DescriptionBox.Location = New System.Drawing.Point(NumericConstants.GetInt(23), NumericConstants.GetInt(326))
        Me.DescriptionBox.Multiline = NumericConstants.GetInt(0) <> 0
        Me.DescriptionBox.Name = StringResources.Decode("", 59304)
        Me.DescriptionBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2114), NumericConstants.GetInt(364))
        Me.DescriptionBox.TabIndex = NumericConstants.GetInt(19)
        '
        'EngineerLabel
        '
        Me.EngineerLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(24), NumericConstants.GetInt(314))
        Me.EngineerLabel.Name = StringResources.Decode("", 57838)
        Me.EngineerLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(310), NumericConstants.GetInt(24))
        Me.EngineerLabel.TabIndex = NumericConstants.GetInt(17)
        Me.EngineerLabel.Text = StringResources.Decode("", 58647)
        '
        'EngineerBox
        '
        Me.EngineerBox.BackColor = System.Drawing.SystemColors.Window
        Me.EngineerBox.Id = StringResources.Decode("", 59951)
        Me.EngineerBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(290))
        Me.EngineerBox.Name = StringResources.Decode("", 59409)
        Me.EngineerBox.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(67))
        Me.EngineerBox.TabIndex = NumericConstants.GetInt(16)
        Me.EngineerBox.Text = StringResources.Decode("", 62520)
        Me.EngineerBox.TextEditorWidth = NumericConstants.GetInt(1535)
        '
        'FileNumberBox
        '
        Me.FileNumberBox.BackColor = System.Drawing.SystemColors.Window
        Me.FileNumberBox.Id = StringResources.Decode("", 61883)
        Me.FileNumberBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(256))
        Me.FileNumberBox.Name = StringResources.Decode("", 58190)
        Me.FileNumberBox.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(67))
        Me.FileNumberBox.TabIndex = NumericConstants.GetInt(15)
        Me.FileNumberBox.Text = StringResources.Decode("", 62736)
        Me.FileNumberBox.TextEditorWidth = NumericConstants.GetInt(1535)
        '
        'ProjectNameBox
        '
        Me.ProjectNameBox.BackColor = System.Drawing.SystemColors.Window
        Me.ProjectNameBox.Id = StringResources.Decode("", 61609)
        Me.ProjectNameBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(27))
        Me.ProjectNameBox.Name = StringResources.Decode("", 61378)
        Me.ProjectNameBox.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(67))
        Me.ProjectNameBox.TabIndex = NumericConstants.GetInt(2)
        Me.ProjectNameBox.Text = StringResources.Decode("", 62435)
        Me.ProjectNameBox.TextEditorWidth = NumericConstants.GetInt(1535)
        '
        'SideLabelOne
        '
        Me.SideLabelOne.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(291))
        Me.SideLabelOne.Name = StringResources.Decode("", 60926)
        Me.SideLabelOne.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(24))
        Me.SideLabelOne.TabIndex = NumericConstants.GetInt(3)
        Me.SideLabelOne.Text = StringResources.Decode("", 58712)
        Me.SideLabelOne.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SideLabelTwo
        '
        Me.SideLabelTwo.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(172))
        Me.SideLabelTwo.Name = StringResources.Decode("", 57522)
        Me.SideLabelTwo.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(24))
        Me.SideLabelTwo.TabIndex = NumericConstants.GetInt(0)
        Me.SideLabelTwo.Text = StringResources.Decode("", 62889)
        Me.SideLabelTwo.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SideLabelThree
        '
        Me.SideLabelThree.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(42))
        Me.SideLabelThree.Name = StringResources.Decode("", 59832)
        Me.SideLabelThree.Size = New System.Drawing.Size(NumericConstants.GetInt(389), NumericConstants.GetInt(24))
        Me.SideLabelThree.TabIndex = NumericConstants.GetInt(1)
        Me.SideLabelThree.Text = StringResources.Decode("", 58141)
        Me.SideLabelThree.TextAlignment = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FormSkinner
        '
        Me.FormSkinner.AllowGlass = NumericConstants.GetInt(1) <> 0
        Me.FormSkinner.Form = Me
        '
        'CodeGroup
        '
        Me.CodeGroup.Controls.Add(Me.CodeIndexComboBox)
        Me.CodeGroup.Controls.Add(Me.UseCodeCheckBox)
        Me.CodeGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.CodeGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(24), NumericConstants.GetInt(3297))
        Me.CodeGroup.Name = StringResources.Decode("", 58249)
        Me.CodeGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(1593), NumericConstants.GetInt(301))
        Me.CodeGroup.TabIndex = NumericConstants.GetInt(72)
        Me.CodeGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.CodeGroup.Text = StringResources.Decode("", 58243)
        Me.CodeGroup.Visible = NumericConstants.GetInt(1) <> 0
        '
        'CodeIndexComboBox
        '
        Me.CodeIndexComboBox.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.CodeIndexComboBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.CodeIndexComboBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.CodeIndexComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(80))
        Me.CodeIndexComboBox.Name = StringResources.Decode("", 60002)
        Me.CodeIndexComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(429), NumericConstants.GetInt(67))
        Me.CodeIndexComboBox.TabIndex = NumericConstants.GetInt(0)
        '
        'UseCodeCheckBox
        '
        Me.UseCodeCheckBox.Id = StringResources.Decode("", 58528)
        Me.UseCodeCheckBox.Location = New System.Drawing.Point(NumericConstants.GetInt(20), NumericConstants.GetInt(27))
        Me.UseCodeCheckBox.Name = StringResources.Decode("", 62774)
        Me.UseCodeCheckBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2111), NumericConstants.GetInt(66))
        Me.UseCodeCheckBox.TabIndex = NumericConstants.GetInt(1)
        Me.UseCodeCheckBox.Text = StringResources.Decode("", 60523)
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = StringResources.Decode("", 61756)
        '
        'MapButton
        '
        Me.MapButton.Id = StringResources.Decode("", 62803)
        Me.MapButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1088), NumericConstants.GetInt(399))
        Me.MapButton.Name = StringResources.Decode("", 61942)
        Me.MapButton.Size = New System.Drawing.Size(NumericConstants.GetInt(349), NumericConstants.GetInt(69))
        Me.MapButton.TabIndex = NumericConstants.GetInt(72)
        Me.MapButton.Text = StringResources.Decode("", 61562)
        '
        'ProjectData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(NumericConstants.GetInt(16), NumericConstants.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(357), NumericConstants.GetInt(2101))
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.UnitsGroup)
        Me.Controls.Add(Me.GeneralInfoGroup)
        Me.Controls.Add(Me.SectionInfoGroup)
        Me.Controls.Add(Me.CodeGroup)
        Me.FormBorderStyle = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.HelpProvider.SetHelpKeyword(Me, StringResources.Decode("", 60105))
        Me.HelpProvider.SetHelpNavigator(Me, CType(NumericConstants.GetInt(6226), System.Windows.Forms.HelpNavigator))
        Me.Icon = CType(resources.GetObject(StringResources.Decode("", 59580)), System.Drawing.Icon)
        Me.MaximizeBox = NumericConstants.GetInt(1) <> 0
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = StringResources.Decode("", 60381)
        Me.HelpProvider.SetShowHelp(Me, NumericConstants.GetInt(0) <> 0)
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = StringResources.Decode("", 59268)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SectionInfoGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionInfoGroup.PerformLayout()
        Me.UnitsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.UnitsGroup.PerformLayout()
        Me.GeneralInfoGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.GeneralInfoGroup.PerformLayout()
        Me.CodeGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub

    Friend WithEvents LeftTopLabel As System.Windows.Forms.Label
    Friend WithEvents SectionNameBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleLabel As System.Windows.Forms.Label
    Friend WithEvents LeftBottomLabel As System.Windows.Forms.Label
    Friend WithEvents AngleBox As System.Windows.Forms.TextBox
    Friend WithEvents SectionInfoGroup As System.Windows.Forms.GroupBox
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents UnitsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MetricFourRadio As Elegant.Ui.RadioButton
    Friend WithEvents MetricThreeRadio As Elegant.Ui.RadioButton
    Friend WithEvents MetricTwoRadio As Elegant.Ui.RadioButton
    Friend WithEvents MetricOneRadio As Elegant.Ui.RadioButton
    Friend WithEvents MetricRadio As Elegant.Ui.RadioButton
    Friend WithEvents UnitsHintLabel As Elegant.Ui.Label
    Friend WithEvents EnglishRadio As Elegant.Ui.RadioButton
    Friend WithEvents HintLabelOne As Elegant.Ui.Label
    Friend WithEvents HintLabelTwo As Elegant.Ui.Label
    Friend WithEvents HintLabelThree As Elegant.Ui.Label
    Friend WithEvents LongitudeBox As Elegant.Ui.TextBox
    Friend WithEvents CodeBox As Elegant.Ui.TextBox
    Friend WithEvents CoordinateBox As Elegant.Ui.TextBox
    Friend WithEvents LatitudeBox As Elegant.Ui.TextBox
    Friend WithEvents PanBox As Elegant.Ui.TextBox
    Friend WithEvents RowLabelOne As Elegant.Ui.Label
    Friend WithEvents RowLabelTwo As Elegant.Ui.Label
    Friend WithEvents GeneralInfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
    Friend WithEvents EngineerLabel As Elegant.Ui.Label
    Friend WithEvents EngineerBox As Elegant.Ui.TextBox
    Friend WithEvents FileNumberBox As Elegant.Ui.TextBox
    Friend WithEvents ProjectNameBox As Elegant.Ui.TextBox
    Friend WithEvents SideLabelOne As Elegant.Ui.Label
    Friend WithEvents SideLabelTwo As Elegant.Ui.Label
    Friend WithEvents SideLabelThree As Elegant.Ui.Label
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents CodeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UseCodeCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents CodeIndexComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents NoteBoxOne As Elegant.Ui.TextBox
    Friend WithEvents NoteLabelOne As Elegant.Ui.Label
    Friend WithEvents NoteBoxTwo As Elegant.Ui.TextBox
    Friend WithEvents NoteLabelTwo As Elegant.Ui.Label
    Friend WithEvents NoteBoxThree As Elegant.Ui.TextBox
    Friend WithEvents NoteLabelThree As Elegant.Ui.Label
    Friend WithEvents NoteBoxFour As Elegant.Ui.TextBox
    Friend WithEvents NoteLabelFour As Elegant.Ui.Label
    Friend WithEvents NoteBoxFive As Elegant.Ui.TextBox
    Friend WithEvents NoteLabelFive As Elegant.Ui.Label
    Friend WithEvents MapButton As Elegant.Ui.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents LeftCoordLabel As System.Windows.Forms.Label
    Friend WithEvents RightCoordLabel As System.Windows.Forms.Label
    Friend WithEvents TopCoordLabel As System.Windows.Forms.Label
    Friend WithEvents BottomCoordLabel As System.Windows.Forms.Label
    Friend WithEvents BottomBox As System.Windows.Forms.TextBox
    Friend WithEvents TopBox As System.Windows.Forms.TextBox
    Friend WithEvents RightBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
