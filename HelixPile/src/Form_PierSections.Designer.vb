Partial Class Form_PierSections
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MainGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionPreview = New System.Windows.Forms.PictureBox()
        Me.SectionTabControl = New System.Windows.Forms.TabControl()
        Me.GeneralTabPage = New System.Windows.Forms.TabPage()
        Me.ValuesGroupBox = New System.Windows.Forms.GroupBox()
        Me.TranLabel = New System.Windows.Forms.Label()
        Me.TranTextBox = New System.Windows.Forms.TextBox()
        Me.SLabel = New System.Windows.Forms.Label()
        Me.STextBox = New System.Windows.Forms.TextBox()
        Me.DLongLabel = New System.Windows.Forms.Label()
        Me.DLongTextBox = New System.Windows.Forms.TextBox()
        Me.OuterLongLabel = New System.Windows.Forms.Label()
        Me.LongitudinalBarCount = New System.Windows.Forms.TextBox()
        Me.DimensionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.DimensionsLabel = New System.Windows.Forms.Label()
        Me.CircleHeightTextBox = New System.Windows.Forms.TextBox()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.Diameter = New System.Windows.Forms.TextBox()
        Me.PropertiesGroupBox = New System.Windows.Forms.GroupBox()
        Me.ConcreteChoiceBox = New System.Windows.Forms.ComboBox()
        Me.ConcreteLabel = New System.Windows.Forms.Label()
        Me.SteelChoiceBox = New System.Windows.Forms.ComboBox()
        Me.SteelLabel = New System.Windows.Forms.Label()
        Me.ConcreteTab = New System.Windows.Forms.TabPage()
        Me.DimensionGroup = New System.Windows.Forms.GroupBox()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.DiameterBox = New System.Windows.Forms.TextBox()
        Me.CoverLabel = New System.Windows.Forms.Label()
        Me.CoverBox = New System.Windows.Forms.TextBox()
        Me.HeightLabel2 = New System.Windows.Forms.Label()
        Me.HeightBox = New System.Windows.Forms.TextBox()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.WidthBox = New System.Windows.Forms.TextBox()
        Me.ReinforcementGroup = New System.Windows.Forms.GroupBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.NoteBox = New System.Windows.Forms.TextBox()
        Me.BarCountLabel = New System.Windows.Forms.Label()
        Me.BarCountBox = New System.Windows.Forms.TextBox()
        Me.BarSpacingLabel = New System.Windows.Forms.Label()
        Me.BarSpacingBox = New System.Windows.Forms.TextBox()
        Me.StirrupGroup = New System.Windows.Forms.GroupBox()
        Me.StirrupSizeBox = New System.Windows.Forms.ComboBox()
        Me.StirrupSizeLabel = New System.Windows.Forms.Label()
        Me.StirrupSpacingBox = New System.Windows.Forms.ComboBox()
        Me.StirrupSpacingLabel = New System.Windows.Forms.Label()
        Me.CircularTabPage = New System.Windows.Forms.TabPage()
        Me.SectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.UnitBox = New System.Windows.Forms.TextBox()
        Me.RemarkLabel = New System.Windows.Forms.Label()
        Me.RemarkBox = New System.Windows.Forms.TextBox()
        Me.CommentLabel = New System.Windows.Forms.Label()
        Me.CommentBox = New System.Windows.Forms.TextBox()
        Me.ReferenceLabel = New System.Windows.Forms.Label()
        Me.RevisionLabel = New System.Windows.Forms.Label()
        Me.RevisionBox = New System.Windows.Forms.TextBox()
        Me.ReferenceBox = New System.Windows.Forms.TextBox()
        Me.AuthorLabel = New System.Windows.Forms.Label()
        Me.AuthorBox = New System.Windows.Forms.TextBox()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.DateBox = New System.Windows.Forms.TextBox()
        Me.LoadGroup = New System.Windows.Forms.GroupBox()
        Me.ScaleLabel = New System.Windows.Forms.Label()
        Me.ScaleBox = New System.Windows.Forms.TextBox()
        Me.LocationLabel = New System.Windows.Forms.Label()
        Me.LocationBox = New System.Windows.Forms.TextBox()
        Me.PropertiesGroup = New System.Windows.Forms.GroupBox()
        Me.GradeBox = New System.Windows.Forms.ComboBox()
        Me.GradeLabel = New System.Windows.Forms.Label()
        Me.FinishBox = New System.Windows.Forms.ComboBox()
        Me.FinishLabel = New System.Windows.Forms.Label()
        Me.RectangularTabPage = New System.Windows.Forms.TabPage()
        Me.SectionInfoGroupBox = New System.Windows.Forms.GroupBox()
        Me.HoLabel = New System.Windows.Forms.Label()
        Me.DTranTextBox = New System.Windows.Forms.TextBox()
        Me.SValueLabel = New System.Windows.Forms.Label()
        Me.STextBox2 = New System.Windows.Forms.TextBox()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.DLongValueTextBox = New System.Windows.Forms.TextBox()
        Me.NyinLabel = New System.Windows.Forms.Label()
        Me.NyoutLabel = New System.Windows.Forms.Label()
        Me.InNodeY = New System.Windows.Forms.TextBox()
        Me.NyoutTextBox = New System.Windows.Forms.TextBox()
        Me.NxinLabel = New System.Windows.Forms.Label()
        Me.InNodeX = New System.Windows.Forms.TextBox()
        Me.NxoutLabel = New System.Windows.Forms.Label()
        Me.NxoutTextBox = New System.Windows.Forms.TextBox()
        Me.HyGroupBox = New System.Windows.Forms.GroupBox()
        Me.HyLabel = New System.Windows.Forms.Label()
        Me.HeightY = New System.Windows.Forms.TextBox()
        Me.HxLabel = New System.Windows.Forms.Label()
        Me.HeightX = New System.Windows.Forms.TextBox()
        Me.TyLabel = New System.Windows.Forms.Label()
        Me.ThicknessY = New System.Windows.Forms.TextBox()
        Me.TyUnitLabel = New System.Windows.Forms.Label()
        Me.ThicknessX = New System.Windows.Forms.TextBox()
        Me.WallThicknessLabel = New System.Windows.Forms.Label()
        Me.FlangeWidthBox = New System.Windows.Forms.TextBox()
        Me.FlangeWidthLabel = New System.Windows.Forms.Label()
        Me.WebDepthBox = New System.Windows.Forms.TextBox()
        Me.MaterialGroup = New System.Windows.Forms.GroupBox()
        Me.ConcreteComboBox = New System.Windows.Forms.ComboBox()
        Me.ConcreteLabel2 = New System.Windows.Forms.Label()
        Me.ProfileBox = New System.Windows.Forms.ComboBox()
        Me.SteelLabel2 = New System.Windows.Forms.Label()
        Me.CustomTabPage = New System.Windows.Forms.TabPage()
        Me.ShapeGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionTypeBox = New System.Windows.Forms.ComboBox()
        Me.SectionTypeLabel = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.SectionDetailsBox = New System.Windows.Forms.TextBox()
        Me.ListGroupBox = New System.Windows.Forms.GroupBox()
        Me.DeleteSectionButton = New System.Windows.Forms.Button()
        Me.AddSectionButton = New System.Windows.Forms.Button()
        Me.SectionList = New System.Windows.Forms.ListBox()
        Me.ButtonsGroupBox = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.MainGroupBox.SuspendLayout()
        CType(Me.SectionPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SectionTabControl.SuspendLayout()
        Me.GeneralTabPage.SuspendLayout()
        Me.ValuesGroupBox.SuspendLayout()
        Me.DimensionsGroupBox.SuspendLayout()
        Me.PropertiesGroupBox.SuspendLayout()
        Me.ConcreteTab.SuspendLayout()
        Me.DimensionGroup.SuspendLayout()
        Me.ReinforcementGroup.SuspendLayout()
        Me.StirrupGroup.SuspendLayout()
        Me.CircularTabPage.SuspendLayout()
        Me.SectionGroupBox.SuspendLayout()
        Me.LoadGroup.SuspendLayout()
        Me.PropertiesGroup.SuspendLayout()
        Me.RectangularTabPage.SuspendLayout()
        Me.SectionInfoGroupBox.SuspendLayout()
        Me.HyGroupBox.SuspendLayout()
        Me.MaterialGroup.SuspendLayout()
        Me.ShapeGroupBox.SuspendLayout()
        Me.ListGroupBox.SuspendLayout()
        Me.ButtonsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroupBox
        '
        Me.MainGroupBox.Controls.Add(Me.SectionPreview)
        Me.MainGroupBox.Controls.Add(Me.SectionTabControl)
        Me.MainGroupBox.Dock = NumericConstants.GetInt(16)
        Me.MainGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(36),
                            NumericConstants.GetInt(390)
                        )
        Me.MainGroupBox.Name = StringResources.Decode("", 59417)
        Me.MainGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(3298),
                            NumericConstants.GetInt(2634)
                        )
        Me.MainGroupBox.TabIndex = NumericConstants.GetInt(18)
        Me.MainGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.MainGroupBox.Text = StringResources.Decode("", 59955)
        '
        'SectionPreview
        '
        Me.SectionPreview.Dock = NumericConstants.GetInt(16)
        Me.SectionPreview.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2633),
                            NumericConstants.GetInt(27)
                        )
        Me.SectionPreview.Name = StringResources.Decode("", 61460)
        Me.SectionPreview.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(3231),
                            NumericConstants.GetInt(2633)
                        )
        Me.SectionPreview.SizeMode = NumericConstants.GetInt(15)
        Me.SectionPreview.TabIndex = NumericConstants.GetInt(18)
        Me.SectionPreview.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'SectionTabControl
        '
        Me.SectionTabControl.Controls.Add(Me.GeneralTabPage)
        Me.SectionTabControl.Controls.Add(Me.ConcreteTab)
        Me.SectionTabControl.Controls.Add(Me.CircularTabPage)
        Me.SectionTabControl.Controls.Add(Me.RectangularTabPage)
        Me.SectionTabControl.Controls.Add(Me.CustomTabPage)
        Me.SectionTabControl.Dock = NumericConstants.GetInt(2)
        Me.SectionTabControl.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(27)
                        )
        Me.SectionTabControl.Name = StringResources.Decode("", 58461)
        Me.SectionTabControl.SelectedIndex = NumericConstants.GetInt(1)
        Me.SectionTabControl.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(868),
                            NumericConstants.GetInt(2633)
                        )
        Me.SectionTabControl.TabIndex = NumericConstants.GetInt(15)
        '
        'GeneralTabPage
        '
        Me.GeneralTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.GeneralTabPage.Controls.Add(Me.ValuesGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.DimensionsGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.PropertiesGroupBox)
        Me.GeneralTabPage.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(15),
                            NumericConstants.GetInt(68)
                        )
        Me.GeneralTabPage.Name = StringResources.Decode("", 63408)
        Me.GeneralTabPage.Padding = New System.Windows.Forms.Padding(
                            NumericConstants.GetInt(2)
                        )
        Me.GeneralTabPage.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(2108),
                            NumericConstants.GetInt(357)
                        )
        Me.GeneralTabPage.TabIndex = NumericConstants.GetInt(1)
        Me.GeneralTabPage.Text = StringResources.Decode("", 58381)
        '
        'ValuesGroupBox
        '
        Me.ValuesGroupBox.Controls.Add(Me.TranLabel)
        Me.ValuesGroupBox.Controls.Add(Me.TranTextBox)
        Me.ValuesGroupBox.Controls.Add(Me.SLabel)
        Me.ValuesGroupBox.Controls.Add(Me.STextBox)
        Me.ValuesGroupBox.Controls.Add(Me.DLongLabel)
        Me.ValuesGroupBox.Controls.Add(Me.DLongTextBox)
        Me.ValuesGroupBox.Controls.Add(Me.OuterLongLabel)
        Me.ValuesGroupBox.Controls.Add(Me.LongitudinalBarCount)
        Me.ValuesGroupBox.Dock = NumericConstants.GetInt(16)
        Me.ValuesGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(1374),
                            NumericConstants.GetInt(2)
                        )
        Me.ValuesGroupBox.Name = StringResources.Decode("", 57486)
        Me.ValuesGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1528),
                            NumericConstants.GetInt(1069)
                        )
        Me.ValuesGroupBox.TabIndex = NumericConstants.GetInt(72)
        Me.ValuesGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.ValuesGroupBox.Text = StringResources.Decode("", 63535)
        '
        'TranLabel
        '
        Me.TranLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.TranLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(42),
                            NumericConstants.GetInt(30)
                        )
        Me.TranLabel.Name = StringResources.Decode("", 58112)
        Me.TranLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(374),
                            NumericConstants.GetInt(72)
                        )
        Me.TranLabel.TabIndex = NumericConstants.GetInt(78)
        Me.TranLabel.Text = StringResources.Decode("", 58437)
        Me.TranLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'TranTextBox
        '
        Me.TranTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(895),
                            NumericConstants.GetInt(428)
                        )
        Me.TranTextBox.Name = StringResources.Decode("", 61445)
        Me.TranTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(342),
                            NumericConstants.GetInt(42)
                        )
        Me.TranTextBox.TabIndex = NumericConstants.GetInt(77)
        '
        'SLabel
        '
        Me.SLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.SLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(42),
                            NumericConstants.GetInt(289)
                        )
        Me.SLabel.Name = StringResources.Decode("", 58102)
        Me.SLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(312),
                            NumericConstants.GetInt(24)
                        )
        Me.SLabel.TabIndex = NumericConstants.GetInt(43)
        Me.SLabel.Text = StringResources.Decode("", 57929)
        Me.SLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'STextBox
        '
        Me.STextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(895),
                            NumericConstants.GetInt(892)
                        )
        Me.STextBox.Name = StringResources.Decode("", 60063)
        Me.STextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(342),
                            NumericConstants.GetInt(42)
                        )
        Me.STextBox.TabIndex = NumericConstants.GetInt(76)
        '
        'DLongLabel
        '
        Me.DLongLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.DLongLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(17),
                            NumericConstants.GetInt(321)
                        )
        Me.DLongLabel.Name = StringResources.Decode("", 63277)
        Me.DLongLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(309),
                            NumericConstants.GetInt(72)
                        )
        Me.DLongLabel.TabIndex = NumericConstants.GetInt(75)
        Me.DLongLabel.Text = StringResources.Decode("", 59189)
        Me.DLongLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'DLongTextBox
        '
        Me.DLongTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(895),
                            NumericConstants.GetInt(331)
                        )
        Me.DLongTextBox.Name = StringResources.Decode("", 60981)
        Me.DLongTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(342),
                            NumericConstants.GetInt(42)
                        )
        Me.DLongTextBox.TabIndex = NumericConstants.GetInt(74)
        '
        'OuterLongLabel
        '
        Me.OuterLongLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.OuterLongLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(27),
                            NumericConstants.GetInt(74)
                        )
        Me.OuterLongLabel.Name = StringResources.Decode("", 61915)
        Me.OuterLongLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(72)
                        )
        Me.OuterLongLabel.TabIndex = NumericConstants.GetInt(25)
        Me.OuterLongLabel.Text = StringResources.Decode("", 60820)
        Me.OuterLongLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'LongitudinalBarCount
        '
        Me.LongitudinalBarCount.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(895),
                            NumericConstants.GetInt(79)
                        )
        Me.LongitudinalBarCount.Name = StringResources.Decode("", 59905)
        Me.LongitudinalBarCount.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(342),
                            NumericConstants.GetInt(42)
                        )
        Me.LongitudinalBarCount.TabIndex = NumericConstants.GetInt(22)
        '
        'DimensionsGroupBox
        '
        Me.DimensionsGroupBox.Controls.Add(Me.DimensionsLabel)
        Me.DimensionsGroupBox.Controls.Add(Me.CircleHeightTextBox)
        Me.DimensionsGroupBox.Controls.Add(Me.HeightLabel)
        Me.DimensionsGroupBox.Controls.Add(Me.Diameter)
        Me.DimensionsGroupBox.Dock = NumericConstants.GetInt(2)
        Me.DimensionsGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(2)
                        )
        Me.DimensionsGroupBox.Name = StringResources.Decode("", 58756)
        Me.DimensionsGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(423),
                            NumericConstants.GetInt(1069)
                        )
        Me.DimensionsGroupBox.TabIndex = NumericConstants.GetInt(71)
        Me.DimensionsGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.DimensionsGroupBox.Text = StringResources.Decode("", 61613)
        '
        'DimensionsLabel
        '
        Me.DimensionsLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.DimensionsLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(298)
                        )
        Me.DimensionsLabel.Name = StringResources.Decode("", 63588)
        Me.DimensionsLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(172),
                            NumericConstants.GetInt(24)
                        )
        Me.DimensionsLabel.TabIndex = NumericConstants.GetInt(27)
        Me.DimensionsLabel.Text = StringResources.Decode("", 62799)
        Me.DimensionsLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'CircleHeightTextBox
        '
        Me.CircleHeightTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(301)
                        )
        Me.CircleHeightTextBox.Name = StringResources.Decode("", 59350)
        Me.CircleHeightTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.CircleHeightTextBox.TabIndex = NumericConstants.GetInt(26)
        '
        'HeightLabel
        '
        Me.HeightLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.HeightLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(74)
                        )
        Me.HeightLabel.Name = StringResources.Decode("", 62555)
        Me.HeightLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(256),
                            NumericConstants.GetInt(24)
                        )
        Me.HeightLabel.TabIndex = NumericConstants.GetInt(25)
        Me.HeightLabel.Text = StringResources.Decode("", 57688)
        Me.HeightLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'Diameter
        '
        Me.Diameter.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(71)
                        )
        Me.Diameter.Name = StringResources.Decode("", 59479)
        Me.Diameter.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.Diameter.TabIndex = NumericConstants.GetInt(22)
        '
        'PropertiesGroupBox
        '
        Me.PropertiesGroupBox.Controls.Add(Me.ConcreteChoiceBox)
        Me.PropertiesGroupBox.Controls.Add(Me.ConcreteLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SteelChoiceBox)
        Me.PropertiesGroupBox.Controls.Add(Me.SteelLabel)
        Me.PropertiesGroupBox.Dock = NumericConstants.GetInt(3)
        Me.PropertiesGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(1541)
                        )
        Me.PropertiesGroupBox.Name = StringResources.Decode("", 58155)
        Me.PropertiesGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(840),
                            NumericConstants.GetInt(289)
                        )
        Me.PropertiesGroupBox.TabIndex = NumericConstants.GetInt(73)
        Me.PropertiesGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.PropertiesGroupBox.Text = StringResources.Decode("", 62711)
        '
        'ConcreteChoiceBox
        '
        Me.ConcreteChoiceBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.ConcreteChoiceBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.ConcreteChoiceBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(79)
                        )
        Me.ConcreteChoiceBox.Name = StringResources.Decode("", 59263)
        Me.ConcreteChoiceBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.ConcreteChoiceBox.TabIndex = NumericConstants.GetInt(71)
        '
        'ConcreteLabel
        '
        Me.ConcreteLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.ConcreteLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(3),
                            NumericConstants.GetInt(82)
                        )
        Me.ConcreteLabel.Name = StringResources.Decode("", 59122)
        Me.ConcreteLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1089),
                            NumericConstants.GetInt(24)
                        )
        Me.ConcreteLabel.TabIndex = NumericConstants.GetInt(70)
        Me.ConcreteLabel.Text = StringResources.Decode("", 58839)
        Me.ConcreteLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'SteelChoiceBox
        '
        Me.SteelChoiceBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.SteelChoiceBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.SteelChoiceBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(333)
                        )
        Me.SteelChoiceBox.Name = StringResources.Decode("", 63709)
        Me.SteelChoiceBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.SteelChoiceBox.TabIndex = NumericConstants.GetInt(69)
        '
        'SteelLabel
        '
        Me.SteelLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.SteelLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(14),
                            NumericConstants.GetInt(363)
                        )
        Me.SteelLabel.Name = StringResources.Decode("", 62899)
        Me.SteelLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(363),
                            NumericConstants.GetInt(24)
                        )
        Me.SteelLabel.TabIndex = NumericConstants.GetInt(68)
        Me.SteelLabel.Text = StringResources.Decode("", 57456)
        Me.SteelLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'ConcreteTab
        '
        Me.ConcreteTab.BackColor = System.Drawing.SystemColors.Control
        Me.ConcreteTab.Controls.Add(Me.DimensionGroup)
        Me.ConcreteTab.Controls.Add(Me.ReinforcementGroup)
        Me.ConcreteTab.Controls.Add(Me.StirrupGroup)
        Me.ConcreteTab.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(15),
                            NumericConstants.GetInt(68)
                        )
        Me.ConcreteTab.Name = StringResources.Decode("", 58769)
        Me.ConcreteTab.Padding = New System.Windows.Forms.Padding(
                            NumericConstants.GetInt(2)
                        )
        Me.ConcreteTab.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(2108),
                            NumericConstants.GetInt(357)
                        )
        Me.ConcreteTab.TabIndex = NumericConstants.GetInt(0)
        Me.ConcreteTab.Text = StringResources.Decode("", 62715)
        '
        'DimensionGroup
        '
        Me.DimensionGroup.Controls.Add(Me.DiameterLabel)
        Me.DimensionGroup.Controls.Add(Me.DiameterBox)
        Me.DimensionGroup.Controls.Add(Me.CoverLabel)
        Me.DimensionGroup.Controls.Add(Me.CoverBox)
        Me.DimensionGroup.Controls.Add(Me.HeightLabel2)
        Me.DimensionGroup.Controls.Add(Me.HeightBox)
        Me.DimensionGroup.Controls.Add(Me.WidthLabel)
        Me.DimensionGroup.Controls.Add(Me.WidthBox)
        Me.DimensionGroup.Dock = NumericConstants.GetInt(16)
        Me.DimensionGroup.Enabled = NumericConstants.GetInt(1) <> 0
        Me.DimensionGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(440),
                            NumericConstants.GetInt(2)
                        )
        Me.DimensionGroup.Name = StringResources.Decode("", 59908)
        Me.DimensionGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1521),
                            NumericConstants.GetInt(1069)
                        )
        Me.DimensionGroup.TabIndex = NumericConstants.GetInt(75)
        Me.DimensionGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.DimensionGroup.Text = StringResources.Decode("", 63535)
        '
        'DiameterLabel
        '
        Me.DiameterLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.DiameterLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(322)
                        )
        Me.DiameterLabel.Name = StringResources.Decode("", 58669)
        Me.DiameterLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(390),
                            NumericConstants.GetInt(24)
                        )
        Me.DiameterLabel.TabIndex = NumericConstants.GetInt(78)
        Me.DiameterLabel.Text = StringResources.Decode("", 57353)
        Me.DiameterLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'DiameterBox
        '
        Me.DiameterBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(32)
                        )
        Me.DiameterBox.Name = StringResources.Decode("", 60449)
        Me.DiameterBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.DiameterBox.TabIndex = NumericConstants.GetInt(77)
        '
        'CoverLabel
        '
        Me.CoverLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.CoverLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(36)
                        )
        Me.CoverLabel.Name = StringResources.Decode("", 59830)
        Me.CoverLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(82),
                            NumericConstants.GetInt(24)
                        )
        Me.CoverLabel.TabIndex = NumericConstants.GetInt(43)
        Me.CoverLabel.Text = StringResources.Decode("", 58670)
        Me.CoverLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'CoverBox
        '
        Me.CoverBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(35)
                        )
        Me.CoverBox.Name = StringResources.Decode("", 59162)
        Me.CoverBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.CoverBox.TabIndex = NumericConstants.GetInt(76)
        '
        'HeightLabel2
        '
        Me.HeightLabel2.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.HeightLabel2.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(301)
                        )
        Me.HeightLabel2.Name = StringResources.Decode("", 62336)
        Me.HeightLabel2.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(296),
                            NumericConstants.GetInt(24)
                        )
        Me.HeightLabel2.TabIndex = NumericConstants.GetInt(75)
        Me.HeightLabel2.Text = StringResources.Decode("", 60671)
        Me.HeightLabel2.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'HeightBox
        '
        Me.HeightBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(263)
                        )
        Me.HeightBox.Name = StringResources.Decode("", 62969)
        Me.HeightBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.HeightBox.TabIndex = NumericConstants.GetInt(74)
        '
        'WidthLabel
        '
        Me.WidthLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.WidthLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(74)
                        )
        Me.WidthLabel.Name = StringResources.Decode("", 61354)
        Me.WidthLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(261),
                            NumericConstants.GetInt(24)
                        )
        Me.WidthLabel.TabIndex = NumericConstants.GetInt(25)
        Me.WidthLabel.Text = StringResources.Decode("", 58879)
        Me.WidthLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'WidthBox
        '
        Me.WidthBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(71)
                        )
        Me.WidthBox.Name = StringResources.Decode("", 59551)
        Me.WidthBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.WidthBox.TabIndex = NumericConstants.GetInt(22)
        '
        'ReinforcementGroup
        '
        Me.ReinforcementGroup.Controls.Add(Me.NoteLabel)
        Me.ReinforcementGroup.Controls.Add(Me.NoteBox)
        Me.ReinforcementGroup.Controls.Add(Me.BarCountLabel)
        Me.ReinforcementGroup.Controls.Add(Me.BarCountBox)
        Me.ReinforcementGroup.Controls.Add(Me.BarSpacingLabel)
        Me.ReinforcementGroup.Controls.Add(Me.BarSpacingBox)
        Me.ReinforcementGroup.Dock = NumericConstants.GetInt(2)
        Me.ReinforcementGroup.Enabled = NumericConstants.GetInt(1) <> 0
        Me.ReinforcementGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(2)
                        )
        Me.ReinforcementGroup.Name = StringResources.Decode("", 60051)
        Me.ReinforcementGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(388),
                            NumericConstants.GetInt(1069)
                        )
        Me.ReinforcementGroup.TabIndex = NumericConstants.GetInt(74)
        Me.ReinforcementGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.ReinforcementGroup.Text = StringResources.Decode("", 61613)
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NoteLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(298)
                        )
        Me.NoteLabel.Name = StringResources.Decode("", 57493)
        Me.NoteLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(37),
                            NumericConstants.GetInt(24)
                        )
        Me.NoteLabel.TabIndex = NumericConstants.GetInt(14)
        Me.NoteLabel.Text = StringResources.Decode("", 59306)
        Me.NoteLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'NoteBox
        '
        Me.NoteBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(301)
                        )
        Me.NoteBox.Name = StringResources.Decode("", 59078)
        Me.NoteBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.NoteBox.TabIndex = NumericConstants.GetInt(28)
        '
        'BarCountLabel
        '
        Me.BarCountLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.BarCountLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(305)
                        )
        Me.BarCountLabel.Name = StringResources.Decode("", 62567)
        Me.BarCountLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(172),
                            NumericConstants.GetInt(24)
                        )
        Me.BarCountLabel.TabIndex = NumericConstants.GetInt(27)
        Me.BarCountLabel.Text = StringResources.Decode("", 62799)
        Me.BarCountLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'BarCountBox
        '
        Me.BarCountBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(350)
                        )
        Me.BarCountBox.Name = StringResources.Decode("", 61925)
        Me.BarCountBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.BarCountBox.TabIndex = NumericConstants.GetInt(26)
        '
        'BarSpacingLabel
        '
        Me.BarSpacingLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.BarSpacingLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(74)
                        )
        Me.BarSpacingLabel.Name = StringResources.Decode("", 58451)
        Me.BarSpacingLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(256),
                            NumericConstants.GetInt(24)
                        )
        Me.BarSpacingLabel.TabIndex = NumericConstants.GetInt(25)
        Me.BarSpacingLabel.Text = StringResources.Decode("", 57688)
        Me.BarSpacingLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'BarSpacingBox
        '
        Me.BarSpacingBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(71)
                        )
        Me.BarSpacingBox.Name = StringResources.Decode("", 58456)
        Me.BarSpacingBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.BarSpacingBox.TabIndex = NumericConstants.GetInt(22)
        '
        'StirrupGroup
        '
        Me.StirrupGroup.Controls.Add(Me.StirrupSizeBox)
        Me.StirrupGroup.Controls.Add(Me.StirrupSizeLabel)
        Me.StirrupGroup.Controls.Add(Me.StirrupSpacingBox)
        Me.StirrupGroup.Controls.Add(Me.StirrupSpacingLabel)
        Me.StirrupGroup.Dock = NumericConstants.GetInt(3)
        Me.StirrupGroup.Enabled = NumericConstants.GetInt(1) <> 0
        Me.StirrupGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(1541)
                        )
        Me.StirrupGroup.Name = StringResources.Decode("", 61077)
        Me.StirrupGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(840),
                            NumericConstants.GetInt(289)
                        )
        Me.StirrupGroup.TabIndex = NumericConstants.GetInt(76)
        Me.StirrupGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.StirrupGroup.Text = StringResources.Decode("", 62711)
        '
        'StirrupSizeBox
        '
        Me.StirrupSizeBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.StirrupSizeBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim stirrupSizeItems As Object() = New Object(NumericConstants.GetInt(0) - 1) {}
        stirrupSizeItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 57916)
        Me.StirrupSizeBox.Items.AddRange(stirrupSizeItems)
        Me.StirrupSizeBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(79)
                        )
        Me.StirrupSizeBox.Name = StringResources.Decode("", 62644)
        Me.StirrupSizeBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.StirrupSizeBox.TabIndex = NumericConstants.GetInt(71)
        '
        'StirrupSizeLabel
        '
        Me.StirrupSizeLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.StirrupSizeLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(3),
                            NumericConstants.GetInt(82)
                        )
        Me.StirrupSizeLabel.Name = StringResources.Decode("", 62674)
        Me.StirrupSizeLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1089),
                            NumericConstants.GetInt(24)
                        )
        Me.StirrupSizeLabel.TabIndex = NumericConstants.GetInt(70)
        Me.StirrupSizeLabel.Text = StringResources.Decode("", 58839)
        Me.StirrupSizeLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'StirrupSpacingBox
        '
        Me.StirrupSpacingBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.StirrupSpacingBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim stirrupSpacingItems As Object() = New Object(NumericConstants.GetInt(0) - 1) {}
        stirrupSpacingItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 60828)
        Me.StirrupSpacingBox.Items.AddRange(stirrupSpacingItems)
        Me.StirrupSpacingBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(333)
                        )
        Me.StirrupSpacingBox.Name = StringResources.Decode("", 61063)
        Me.StirrupSpacingBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.StirrupSpacingBox.TabIndex = NumericConstants.GetInt(69)
        '
        'StirrupSpacingLabel
        '
        Me.StirrupSpacingLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.StirrupSpacingLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(14),
                            NumericConstants.GetInt(363)
                        )
        Me.StirrupSpacingLabel.Name = StringResources.Decode("", 61358)
        Me.StirrupSpacingLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(363),
                            NumericConstants.GetInt(24)
                        )
        Me.StirrupSpacingLabel.TabIndex = NumericConstants.GetInt(68)
        Me.StirrupSpacingLabel.Text = StringResources.Decode("", 57456)
        Me.StirrupSpacingLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'CircularTabPage
        '
        Me.CircularTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.CircularTabPage.Controls.Add(Me.SectionGroupBox)
        Me.CircularTabPage.Controls.Add(Me.LoadGroup)
        Me.CircularTabPage.Controls.Add(Me.PropertiesGroup)
        Me.CircularTabPage.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(15),
                            NumericConstants.GetInt(68)
                        )
        Me.CircularTabPage.Name = StringResources.Decode("", 62948)
        Me.CircularTabPage.Padding = New System.Windows.Forms.Padding(
                            NumericConstants.GetInt(2)
                        )
        Me.CircularTabPage.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(2108),
                            NumericConstants.GetInt(357)
                        )
        Me.CircularTabPage.TabIndex = NumericConstants.GetInt(3)
        Me.CircularTabPage.Text = StringResources.Decode("", 60530)
        '
        'SectionGroupBox
        '
        Me.SectionGroupBox.Controls.Add(Me.UnitLabel)
        Me.SectionGroupBox.Controls.Add(Me.UnitBox)
        Me.SectionGroupBox.Controls.Add(Me.RemarkLabel)
        Me.SectionGroupBox.Controls.Add(Me.RemarkBox)
        Me.SectionGroupBox.Controls.Add(Me.CommentLabel)
        Me.SectionGroupBox.Controls.Add(Me.CommentBox)
        Me.SectionGroupBox.Controls.Add(Me.ReferenceLabel)
        Me.SectionGroupBox.Controls.Add(Me.RevisionLabel)
        Me.SectionGroupBox.Controls.Add(Me.RevisionBox)
        Me.SectionGroupBox.Controls.Add(Me.ReferenceBox)
        Me.SectionGroupBox.Controls.Add(Me.AuthorLabel)
        Me.SectionGroupBox.Controls.Add(Me.AuthorBox)
        Me.SectionGroupBox.Controls.Add(Me.DateLabel)
        Me.SectionGroupBox.Controls.Add(Me.DateBox)
        Me.SectionGroupBox.Dock = NumericConstants.GetInt(16)
        Me.SectionGroupBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.SectionGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(440),
                            NumericConstants.GetInt(2)
                        )
        Me.SectionGroupBox.Name = StringResources.Decode("", 63332)
        Me.SectionGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1521),
                            NumericConstants.GetInt(1069)
                        )
        Me.SectionGroupBox.TabIndex = NumericConstants.GetInt(75)
        Me.SectionGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SectionGroupBox.Text = StringResources.Decode("", 63535)
        '
        'UnitLabel
        '
        Me.UnitLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.UnitLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(1350)
                        )
        Me.UnitLabel.Name = StringResources.Decode("", 62983)
        Me.UnitLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(390),
                            NumericConstants.GetInt(24)
                        )
        Me.UnitLabel.TabIndex = NumericConstants.GetInt(261)
        Me.UnitLabel.Text = StringResources.Decode("", 57353)
        Me.UnitLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'UnitBox
        '
        Me.UnitBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(1533)
                        )
        Me.UnitBox.Name = StringResources.Decode("", 58484)
        Me.UnitBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.UnitBox.TabIndex = NumericConstants.GetInt(173)
        '
        'RemarkLabel
        '
        Me.RemarkLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.RemarkLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(453)
                        )
        Me.RemarkLabel.Name = StringResources.Decode("", 57820)
        Me.RemarkLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(82),
                            NumericConstants.GetInt(24)
                        )
        Me.RemarkLabel.TabIndex = NumericConstants.GetInt(260)
        Me.RemarkLabel.Text = StringResources.Decode("", 58670)
        Me.RemarkLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'RemarkBox
        '
        Me.RemarkBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(1525)
                        )
        Me.RemarkBox.Name = StringResources.Decode("", 57589)
        Me.RemarkBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.RemarkBox.TabIndex = NumericConstants.GetInt(259)
        '
        'CommentLabel
        '
        Me.CommentLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.CommentLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(358)
                        )
        Me.CommentLabel.Name = StringResources.Decode("", 63377)
        Me.CommentLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(296),
                            NumericConstants.GetInt(24)
                        )
        Me.CommentLabel.TabIndex = NumericConstants.GetInt(258)
        Me.CommentLabel.Text = StringResources.Decode("", 60671)
        Me.CommentLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'CommentBox
        '
        Me.CommentBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(433)
                        )
        Me.CommentBox.Name = StringResources.Decode("", 62973)
        Me.CommentBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.CommentBox.TabIndex = NumericConstants.GetInt(172)
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.ReferenceLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(360)
                        )
        Me.ReferenceLabel.Name = StringResources.Decode("", 57416)
        Me.ReferenceLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(80),
                            NumericConstants.GetInt(24)
                        )
        Me.ReferenceLabel.TabIndex = NumericConstants.GetInt(39)
        Me.ReferenceLabel.Text = StringResources.Decode("", 62887)
        Me.ReferenceLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'RevisionLabel
        '
        Me.RevisionLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.RevisionLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(344)
                        )
        Me.RevisionLabel.Name = StringResources.Decode("", 61118)
        Me.RevisionLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(172),
                            NumericConstants.GetInt(24)
                        )
        Me.RevisionLabel.TabIndex = NumericConstants.GetInt(37)
        Me.RevisionLabel.Text = StringResources.Decode("", 57751)
        Me.RevisionLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'RevisionBox
        '
        Me.RevisionBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(1099)
                        )
        Me.RevisionBox.Name = StringResources.Decode("", 59629)
        Me.RevisionBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.RevisionBox.TabIndex = NumericConstants.GetInt(257)
        '
        'ReferenceBox
        '
        Me.ReferenceBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(344)
                        )
        Me.ReferenceBox.Name = StringResources.Decode("", 58748)
        Me.ReferenceBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.ReferenceBox.TabIndex = NumericConstants.GetInt(256)
        '
        'AuthorLabel
        '
        Me.AuthorLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.AuthorLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(298)
                        )
        Me.AuthorLabel.Name = StringResources.Decode("", 58745)
        Me.AuthorLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(80),
                            NumericConstants.GetInt(24)
                        )
        Me.AuthorLabel.TabIndex = NumericConstants.GetInt(82)
        Me.AuthorLabel.Text = StringResources.Decode("", 62641)
        Me.AuthorLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'AuthorBox
        '
        Me.AuthorBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(301)
                        )
        Me.AuthorBox.Name = StringResources.Decode("", 61998)
        Me.AuthorBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.AuthorBox.TabIndex = NumericConstants.GetInt(81)
        '
        'DateLabel
        '
        Me.DateLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.DateLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(28),
                            NumericConstants.GetInt(74)
                        )
        Me.DateLabel.Name = StringResources.Decode("", 63158)
        Me.DateLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(260),
                            NumericConstants.GetInt(24)
                        )
        Me.DateLabel.TabIndex = NumericConstants.GetInt(80)
        Me.DateLabel.Text = StringResources.Decode("", 62299)
        Me.DateLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'DateBox
        '
        Me.DateBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(362),
                            NumericConstants.GetInt(71)
                        )
        Me.DateBox.Name = StringResources.Decode("", 59349)
        Me.DateBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.DateBox.TabIndex = NumericConstants.GetInt(79)
        '
        'LoadGroup
        '
        Me.LoadGroup.Controls.Add(Me.ScaleLabel)
        Me.LoadGroup.Controls.Add(Me.ScaleBox)
        Me.LoadGroup.Controls.Add(Me.LocationLabel)
        Me.LoadGroup.Controls.Add(Me.LocationBox)
        Me.LoadGroup.Dock = NumericConstants.GetInt(2)
        Me.LoadGroup.Enabled = NumericConstants.GetInt(1) <> 0
        Me.LoadGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(2)
                        )
        Me.LoadGroup.Name = StringResources.Decode("", 61166)
        Me.LoadGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(388),
                            NumericConstants.GetInt(1069)
                        )
        Me.LoadGroup.TabIndex = NumericConstants.GetInt(74)
        Me.LoadGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.LoadGroup.Text = StringResources.Decode("", 61613)
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.ScaleLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(22),
                            NumericConstants.GetInt(298)
                        )
        Me.ScaleLabel.Name = StringResources.Decode("", 58556)
        Me.ScaleLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.ScaleLabel.TabIndex = NumericConstants.GetInt(42)
        Me.ScaleLabel.Text = StringResources.Decode("", 58607)
        Me.ScaleLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'ScaleBox
        '
        Me.ScaleBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(410),
                            NumericConstants.GetInt(301)
                        )
        Me.ScaleBox.Name = StringResources.Decode("", 62429)
        Me.ScaleBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.ScaleBox.TabIndex = NumericConstants.GetInt(66)
        '
        'LocationLabel
        '
        Me.LocationLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.LocationLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(22),
                            NumericConstants.GetInt(74)
                        )
        Me.LocationLabel.Name = StringResources.Decode("", 59943)
        Me.LocationLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.LocationLabel.TabIndex = NumericConstants.GetInt(14)
        Me.LocationLabel.Text = StringResources.Decode("", 62725)
        Me.LocationLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'LocationBox
        '
        Me.LocationBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(410),
                            NumericConstants.GetInt(71)
                        )
        Me.LocationBox.Name = StringResources.Decode("", 58898)
        Me.LocationBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.LocationBox.TabIndex = NumericConstants.GetInt(28)
        '
        'PropertiesGroup
        '
        Me.PropertiesGroup.Controls.Add(Me.GradeBox)
        Me.PropertiesGroup.Controls.Add(Me.GradeLabel)
        Me.PropertiesGroup.Controls.Add(Me.FinishBox)
        Me.PropertiesGroup.Controls.Add(Me.FinishLabel)
        Me.PropertiesGroup.Dock = NumericConstants.GetInt(3)
        Me.PropertiesGroup.Enabled = NumericConstants.GetInt(1) <> 0
        Me.PropertiesGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(1541)
                        )
        Me.PropertiesGroup.Name = StringResources.Decode("", 62892)
        Me.PropertiesGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(840),
                            NumericConstants.GetInt(289)
                        )
        Me.PropertiesGroup.TabIndex = NumericConstants.GetInt(76)
        Me.PropertiesGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.PropertiesGroup.Text = StringResources.Decode("", 62711)
        '
        'GradeBox
        '
        Me.GradeBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.GradeBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim gradeItems As Object() = New Object(NumericConstants.GetInt(0) - 1) {}
        gradeItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 57916)
        Me.GradeBox.Items.AddRange(gradeItems)
        Me.GradeBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(79)
                        )
        Me.GradeBox.Name = StringResources.Decode("", 57889)
        Me.GradeBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.GradeBox.TabIndex = NumericConstants.GetInt(71)
        '
        'GradeLabel
        '
        Me.GradeLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.GradeLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(3),
                            NumericConstants.GetInt(82)
                        )
        Me.GradeLabel.Name = StringResources.Decode("", 60508)
        Me.GradeLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1089),
                            NumericConstants.GetInt(24)
                        )
        Me.GradeLabel.TabIndex = NumericConstants.GetInt(70)
        Me.GradeLabel.Text = StringResources.Decode("", 58839)
        Me.GradeLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'FinishBox
        '
        Me.FinishBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.FinishBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim finishItems As Object() = New Object(NumericConstants.GetInt(0) - 1) {}
        finishItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 60828)
        Me.FinishBox.Items.AddRange(finishItems)
        Me.FinishBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(333)
                        )
        Me.FinishBox.Name = StringResources.Decode("", 60797)
        Me.FinishBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.FinishBox.TabIndex = NumericConstants.GetInt(69)
        '
        'FinishLabel
        '
        Me.FinishLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.FinishLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(14),
                            NumericConstants.GetInt(363)
                        )
        Me.FinishLabel.Name = StringResources.Decode("", 63347)
        Me.FinishLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(363),
                            NumericConstants.GetInt(24)
                        )
        Me.FinishLabel.TabIndex = NumericConstants.GetInt(68)
        Me.FinishLabel.Text = StringResources.Decode("", 57456)
        Me.FinishLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'RectangularTabPage
        '
        Me.RectangularTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.RectangularTabPage.Controls.Add(Me.SectionInfoGroupBox)
        Me.RectangularTabPage.Controls.Add(Me.HyGroupBox)
        Me.RectangularTabPage.Controls.Add(Me.MaterialGroup)
        Me.RectangularTabPage.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(15),
                            NumericConstants.GetInt(68)
                        )
        Me.RectangularTabPage.Name = StringResources.Decode("", 62975)
        Me.RectangularTabPage.Padding = New System.Windows.Forms.Padding(
                            NumericConstants.GetInt(2)
                        )
        Me.RectangularTabPage.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(2108),
                            NumericConstants.GetInt(357)
                        )
        Me.RectangularTabPage.TabIndex = NumericConstants.GetInt(2)
        Me.RectangularTabPage.Text = StringResources.Decode("", 61479)
        '
        'SectionInfoGroupBox
        '
        Me.SectionInfoGroupBox.Controls.Add(Me.HoLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.DTranTextBox)
        Me.SectionInfoGroupBox.Controls.Add(Me.SValueLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.STextBox2)
        Me.SectionInfoGroupBox.Controls.Add(Me.MiddleLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.DLongValueTextBox)
        Me.SectionInfoGroupBox.Controls.Add(Me.NyinLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.NyoutLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.InNodeY)
        Me.SectionInfoGroupBox.Controls.Add(Me.NyoutTextBox)
        Me.SectionInfoGroupBox.Controls.Add(Me.NxinLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.InNodeX)
        Me.SectionInfoGroupBox.Controls.Add(Me.NxoutLabel)
        Me.SectionInfoGroupBox.Controls.Add(Me.NxoutTextBox)
        Me.SectionInfoGroupBox.Dock = NumericConstants.GetInt(16)
        Me.SectionInfoGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(456),
                            NumericConstants.GetInt(2)
                        )
        Me.SectionInfoGroupBox.Name = StringResources.Decode("", 59925)
        Me.SectionInfoGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1526),
                            NumericConstants.GetInt(1069)
                        )
        Me.SectionInfoGroupBox.TabIndex = NumericConstants.GetInt(75)
        Me.SectionInfoGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SectionInfoGroupBox.Text = StringResources.Decode("", 63535)
        '
        'HoLabel
        '
        Me.HoLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.HoLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(1350)
                        )
        Me.HoLabel.Name = StringResources.Decode("", 60375)
        Me.HoLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(390),
                            NumericConstants.GetInt(24)
                        )
        Me.HoLabel.TabIndex = NumericConstants.GetInt(78)
        Me.HoLabel.Text = StringResources.Decode("", 57353)
        Me.HoLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'DTranTextBox
        '
        Me.DTranTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(1533)
                        )
        Me.DTranTextBox.Name = StringResources.Decode("", 59505)
        Me.DTranTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.DTranTextBox.TabIndex = NumericConstants.GetInt(77)
        '
        'SValueLabel
        '
        Me.SValueLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.SValueLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(453)
                        )
        Me.SValueLabel.Name = StringResources.Decode("", 57800)
        Me.SValueLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(82),
                            NumericConstants.GetInt(24)
                        )
        Me.SValueLabel.TabIndex = NumericConstants.GetInt(43)
        Me.SValueLabel.Text = StringResources.Decode("", 58670)
        Me.SValueLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'STextBox2
        '
        Me.STextBox2.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(1525)
                        )
        Me.STextBox2.Name = StringResources.Decode("", 62838)
        Me.STextBox2.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.STextBox2.TabIndex = NumericConstants.GetInt(76)
        '
        'MiddleLabel
        '
        Me.MiddleLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.MiddleLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(358)
                        )
        Me.MiddleLabel.Name = StringResources.Decode("", 62262)
        Me.MiddleLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(296),
                            NumericConstants.GetInt(24)
                        )
        Me.MiddleLabel.TabIndex = NumericConstants.GetInt(75)
        Me.MiddleLabel.Text = StringResources.Decode("", 60671)
        Me.MiddleLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'DLongValueTextBox
        '
        Me.DLongValueTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(433)
                        )
        Me.DLongValueTextBox.Name = StringResources.Decode("", 62358)
        Me.DLongValueTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.DLongValueTextBox.TabIndex = NumericConstants.GetInt(74)
        '
        'NyinLabel
        '
        Me.NyinLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NyinLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(360)
                        )
        Me.NyinLabel.Name = StringResources.Decode("", 57907)
        Me.NyinLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(80),
                            NumericConstants.GetInt(24)
                        )
        Me.NyinLabel.TabIndex = NumericConstants.GetInt(73)
        Me.NyinLabel.Text = StringResources.Decode("", 62887)
        Me.NyinLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'NyoutLabel
        '
        Me.NyoutLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NyoutLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(344)
                        )
        Me.NyoutLabel.Name = StringResources.Decode("", 63498)
        Me.NyoutLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(172),
                            NumericConstants.GetInt(24)
                        )
        Me.NyoutLabel.TabIndex = NumericConstants.GetInt(72)
        Me.NyoutLabel.Text = StringResources.Decode("", 57751)
        Me.NyoutLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'InNodeY
        '
        Me.InNodeY.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(1099)
                        )
        Me.InNodeY.Name = StringResources.Decode("", 58463)
        Me.InNodeY.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.InNodeY.TabIndex = NumericConstants.GetInt(71)
        '
        'NyoutTextBox
        '
        Me.NyoutTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(344)
                        )
        Me.NyoutTextBox.Name = StringResources.Decode("", 62935)
        Me.NyoutTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.NyoutTextBox.TabIndex = NumericConstants.GetInt(69)
        '
        'NxinLabel
        '
        Me.NxinLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NxinLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(298)
                        )
        Me.NxinLabel.Name = StringResources.Decode("", 58931)
        Me.NxinLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(80),
                            NumericConstants.GetInt(24)
                        )
        Me.NxinLabel.TabIndex = NumericConstants.GetInt(27)
        Me.NxinLabel.Text = StringResources.Decode("", 62641)
        Me.NxinLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'InNodeX
        '
        Me.InNodeX.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(301)
                        )
        Me.InNodeX.Name = StringResources.Decode("", 62276)
        Me.InNodeX.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.InNodeX.TabIndex = NumericConstants.GetInt(26)
        '
        'NxoutLabel
        '
        Me.NxoutLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NxoutLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(74)
                        )
        Me.NxoutLabel.Name = StringResources.Decode("", 60286)
        Me.NxoutLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(260),
                            NumericConstants.GetInt(24)
                        )
        Me.NxoutLabel.TabIndex = NumericConstants.GetInt(25)
        Me.NxoutLabel.Text = StringResources.Decode("", 62299)
        Me.NxoutLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'NxoutTextBox
        '
        Me.NxoutTextBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(71)
                        )
        Me.NxoutTextBox.Name = StringResources.Decode("", 62637)
        Me.NxoutTextBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.NxoutTextBox.TabIndex = NumericConstants.GetInt(22)
        '
        'HyGroupBox
        '
        Me.HyGroupBox.Controls.Add(Me.HyLabel)
        Me.HyGroupBox.Controls.Add(Me.HeightY)
        Me.HyGroupBox.Controls.Add(Me.HxLabel)
        Me.HyGroupBox.Controls.Add(Me.HeightX)
        Me.HyGroupBox.Controls.Add(Me.TyLabel)
        Me.HyGroupBox.Controls.Add(Me.ThicknessY)
        Me.HyGroupBox.Controls.Add(Me.TyUnitLabel)
        Me.HyGroupBox.Controls.Add(Me.ThicknessX)
        Me.HyGroupBox.Controls.Add(Me.WallThicknessLabel)
        Me.HyGroupBox.Controls.Add(Me.FlangeWidthBox)
        Me.HyGroupBox.Controls.Add(Me.FlangeWidthLabel)
        Me.HyGroupBox.Controls.Add(Me.WebDepthBox)
        Me.HyGroupBox.Dock = NumericConstants.GetInt(2)
        Me.HyGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(2)
                        )
        Me.HyGroupBox.Name = StringResources.Decode("", 57963)
        Me.HyGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(846),
                            NumericConstants.GetInt(1069)
                        )
        Me.HyGroupBox.TabIndex = NumericConstants.GetInt(74)
        Me.HyGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.HyGroupBox.Text = StringResources.Decode("", 61613)
        '
        'HyLabel
        '
        Me.HyLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.HyLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(1520)
                        )
        Me.HyLabel.Name = StringResources.Decode("", 61667)
        Me.HyLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.HyLabel.TabIndex = NumericConstants.GetInt(76)
        Me.HyLabel.Text = StringResources.Decode("", 63735)
        Me.HyLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'HeightY
        '
        Me.HeightY.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(1518)
                        )
        Me.HeightY.Name = StringResources.Decode("", 58620)
        Me.HeightY.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.HeightY.TabIndex = NumericConstants.GetInt(75)
        '
        'HxLabel
        '
        Me.HxLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.HxLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(307)
                        )
        Me.HxLabel.Name = StringResources.Decode("", 60736)
        Me.HxLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.HxLabel.TabIndex = NumericConstants.GetInt(74)
        Me.HxLabel.Text = StringResources.Decode("", 60552)
        Me.HxLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'HeightX
        '
        Me.HeightX.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(30)
                        )
        Me.HeightX.Name = StringResources.Decode("", 60416)
        Me.HeightX.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.HeightX.TabIndex = NumericConstants.GetInt(73)
        '
        'TyLabel
        '
        Me.TyLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.TyLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(360)
                        )
        Me.TyLabel.Name = StringResources.Decode("", 61761)
        Me.TyLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(256),
                            NumericConstants.GetInt(24)
                        )
        Me.TyLabel.TabIndex = NumericConstants.GetInt(72)
        Me.TyLabel.Text = StringResources.Decode("", 61971)
        Me.TyLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'ThicknessY
        '
        Me.ThicknessY.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(1099)
                        )
        Me.ThicknessY.Name = StringResources.Decode("", 60152)
        Me.ThicknessY.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.ThicknessY.TabIndex = NumericConstants.GetInt(71)
        '
        'TyUnitLabel
        '
        Me.TyUnitLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.TyUnitLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(389)
                        )
        Me.TyUnitLabel.Name = StringResources.Decode("", 60027)
        Me.TyUnitLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(256),
                            NumericConstants.GetInt(24)
                        )
        Me.TyUnitLabel.TabIndex = NumericConstants.GetInt(70)
        Me.TyUnitLabel.Text = StringResources.Decode("", 62679)
        Me.TyUnitLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'ThicknessX
        '
        Me.ThicknessX.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(344)
                        )
        Me.ThicknessX.Name = StringResources.Decode("", 57533)
        Me.ThicknessX.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.ThicknessX.TabIndex = NumericConstants.GetInt(69)
        '
        'WallThicknessLabel
        '
        Me.WallThicknessLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.WallThicknessLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(298)
                        )
        Me.WallThicknessLabel.Name = StringResources.Decode("", 60991)
        Me.WallThicknessLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.WallThicknessLabel.TabIndex = NumericConstants.GetInt(27)
        Me.WallThicknessLabel.Text = StringResources.Decode("", 58607)
        Me.WallThicknessLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'FlangeWidthBox
        '
        Me.FlangeWidthBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(301)
                        )
        Me.FlangeWidthBox.Name = StringResources.Decode("", 61318)
        Me.FlangeWidthBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.FlangeWidthBox.TabIndex = NumericConstants.GetInt(26)
        '
        'FlangeWidthLabel
        '
        Me.FlangeWidthLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.FlangeWidthLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(25),
                            NumericConstants.GetInt(74)
                        )
        Me.FlangeWidthLabel.Name = StringResources.Decode("", 60572)
        Me.FlangeWidthLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(39),
                            NumericConstants.GetInt(24)
                        )
        Me.FlangeWidthLabel.TabIndex = NumericConstants.GetInt(25)
        Me.FlangeWidthLabel.Text = StringResources.Decode("", 62725)
        Me.FlangeWidthLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'WebDepthBox
        '
        Me.WebDepthBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(359),
                            NumericConstants.GetInt(71)
                        )
        Me.WebDepthBox.Name = StringResources.Decode("", 58115)
        Me.WebDepthBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(295),
                            NumericConstants.GetInt(42)
                        )
        Me.WebDepthBox.TabIndex = NumericConstants.GetInt(22)
        '
        'MaterialGroup
        '
        Me.MaterialGroup.Controls.Add(Me.ConcreteComboBox)
        Me.MaterialGroup.Controls.Add(Me.ConcreteLabel2)
        Me.MaterialGroup.Controls.Add(Me.ProfileBox)
        Me.MaterialGroup.Controls.Add(Me.SteelLabel2)
        Me.MaterialGroup.Dock = NumericConstants.GetInt(3)
        Me.MaterialGroup.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(1541)
                        )
        Me.MaterialGroup.Name = StringResources.Decode("", 63187)
        Me.MaterialGroup.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(840),
                            NumericConstants.GetInt(289)
                        )
        Me.MaterialGroup.TabIndex = NumericConstants.GetInt(76)
        Me.MaterialGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.MaterialGroup.Text = StringResources.Decode("", 62711)
        '
        'ConcreteComboBox
        '
        Me.ConcreteComboBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.ConcreteComboBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.ConcreteComboBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(79)
                        )
        Me.ConcreteComboBox.Name = StringResources.Decode("", 61543)
        Me.ConcreteComboBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.ConcreteComboBox.TabIndex = NumericConstants.GetInt(71)
        '
        'ConcreteLabel2
        '
        Me.ConcreteLabel2.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.ConcreteLabel2.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(3),
                            NumericConstants.GetInt(82)
                        )
        Me.ConcreteLabel2.Name = StringResources.Decode("", 60593)
        Me.ConcreteLabel2.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(1089),
                            NumericConstants.GetInt(24)
                        )
        Me.ConcreteLabel2.TabIndex = NumericConstants.GetInt(70)
        Me.ConcreteLabel2.Text = StringResources.Decode("", 58839)
        Me.ConcreteLabel2.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'ProfileBox
        '
        Me.ProfileBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.ProfileBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.ProfileBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(874),
                            NumericConstants.GetInt(333)
                        )
        Me.ProfileBox.Name = StringResources.Decode("", 57907)
        Me.ProfileBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.ProfileBox.TabIndex = NumericConstants.GetInt(69)
        '
        'SteelLabel2
        '
        Me.SteelLabel2.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.SteelLabel2.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(14),
                            NumericConstants.GetInt(363)
                        )
        Me.SteelLabel2.Name = StringResources.Decode("", 62727)
        Me.SteelLabel2.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(363),
                            NumericConstants.GetInt(24)
                        )
        Me.SteelLabel2.TabIndex = NumericConstants.GetInt(68)
        Me.SteelLabel2.Text = StringResources.Decode("", 57456)
        Me.SteelLabel2.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'CustomTabPage
        '
        Me.CustomTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.CustomTabPage.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(15),
                            NumericConstants.GetInt(68)
                        )
        Me.CustomTabPage.Name = StringResources.Decode("", 62433)
        Me.CustomTabPage.Padding = New System.Windows.Forms.Padding(
                            NumericConstants.GetInt(2)
                        )
        Me.CustomTabPage.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(2108),
                            NumericConstants.GetInt(357)
                        )
        Me.CustomTabPage.TabIndex = NumericConstants.GetInt(15)
        Me.CustomTabPage.Text = StringResources.Decode("", 62433)
        '
        'ShapeGroupBox
        '
        Me.ShapeGroupBox.Controls.Add(Me.SectionTypeBox)
        Me.ShapeGroupBox.Controls.Add(Me.SectionTypeLabel)
        Me.ShapeGroupBox.Controls.Add(Me.NameLabel)
        Me.ShapeGroupBox.Controls.Add(Me.SectionDetailsBox)
        Me.ShapeGroupBox.Dock = NumericConstants.GetInt(0)
        Me.ShapeGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(36),
                            NumericConstants.GetInt(1)
                        )
        Me.ShapeGroupBox.Name = StringResources.Decode("", 60897)
        Me.ShapeGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(3298),
                            NumericConstants.GetInt(390)
                        )
        Me.ShapeGroupBox.TabIndex = NumericConstants.GetInt(17)
        Me.ShapeGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'SectionTypeBox
        '
        Me.SectionTypeBox.DropDownStyle = NumericConstants.GetInt(3)
        Me.SectionTypeBox.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Dim sectionTypeItems As Object() = New Object(NumericConstants.GetInt(15) - 1) {}
        sectionTypeItems(NumericConstants.GetInt(1)) = StringResources.Decode("", 63009)
        sectionTypeItems(NumericConstants.GetInt(0)) = StringResources.Decode("", 62715)
        sectionTypeItems(NumericConstants.GetInt(3)) = StringResources.Decode("", 63672)
        sectionTypeItems(NumericConstants.GetInt(2)) = StringResources.Decode("", 61479)
        Me.SectionTypeBox.Items.AddRange(sectionTypeItems)
        Me.SectionTypeBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(414),
                            NumericConstants.GetInt(69)
                        )
        Me.SectionTypeBox.Name = StringResources.Decode("", 60268)
        Me.SectionTypeBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(287),
                            NumericConstants.GetInt(67)
                        )
        Me.SectionTypeBox.TabIndex = NumericConstants.GetInt(66)
        '
        'SectionTypeLabel
        '
        Me.SectionTypeLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.SectionTypeLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(1091),
                            NumericConstants.GetInt(72)
                        )
        Me.SectionTypeLabel.Name = StringResources.Decode("", 63101)
        Me.SectionTypeLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(285),
                            NumericConstants.GetInt(24)
                        )
        Me.SectionTypeLabel.TabIndex = NumericConstants.GetInt(14)
        Me.SectionTypeLabel.Text = StringResources.Decode("", 61169)
        Me.SectionTypeLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.NameLabel.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(67),
                            NumericConstants.GetInt(72)
                        )
        Me.NameLabel.Name = StringResources.Decode("", 58732)
        Me.NameLabel.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(396),
                            NumericConstants.GetInt(24)
                        )
        Me.NameLabel.TabIndex = NumericConstants.GetInt(27)
        Me.NameLabel.Text = StringResources.Decode("", 58156)
        Me.NameLabel.UseWaitCursor = NumericConstants.GetInt(0) <> 0
        '
        'SectionDetailsBox
        '
        Me.SectionDetailsBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(403),
                            NumericConstants.GetInt(69)
                        )
        Me.SectionDetailsBox.Name = StringResources.Decode("", 63289)
        Me.SectionDetailsBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(299),
                            NumericConstants.GetInt(42)
                        )
        Me.SectionDetailsBox.TabIndex = NumericConstants.GetInt(26)
        '
        'ListGroupBox
        '
        Me.ListGroupBox.Controls.Add(Me.DeleteSectionButton)
        Me.ListGroupBox.Controls.Add(Me.AddSectionButton)
        Me.ListGroupBox.Controls.Add(Me.SectionList)
        Me.ListGroupBox.Dock = NumericConstants.GetInt(2)
        Me.ListGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(1),
                            NumericConstants.GetInt(1)
                        )
        Me.ListGroupBox.Name = StringResources.Decode("", 63582)
        Me.ListGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(36),
                            NumericConstants.GetInt(1316)
                        )
        Me.ListGroupBox.TabIndex = NumericConstants.GetInt(15)
        Me.ListGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.ListGroupBox.Text = StringResources.Decode("", 59955)
        '
        'DeleteSectionButton
        '
        Me.DeleteSectionButton.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(3268)
                        )
        Me.DeleteSectionButton.Name = StringResources.Decode("", 61923)
        Me.DeleteSectionButton.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(897),
                            NumericConstants.GetInt(69)
                        )
        Me.DeleteSectionButton.TabIndex = NumericConstants.GetInt(3)
        Me.DeleteSectionButton.Text = StringResources.Decode("", 61521)
        Me.DeleteSectionButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'AddSectionButton
        '
        Me.AddSectionButton.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(883)
                        )
        Me.AddSectionButton.Name = StringResources.Decode("", 60371)
        Me.AddSectionButton.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(897),
                            NumericConstants.GetInt(69)
                        )
        Me.AddSectionButton.TabIndex = NumericConstants.GetInt(0)
        Me.AddSectionButton.Text = StringResources.Decode("", 57568)
        Me.AddSectionButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'SectionList
        '
        Me.SectionList.Dock = NumericConstants.GetInt(0)
        Me.SectionList.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.SectionList.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2),
                            NumericConstants.GetInt(27)
                        )
        Me.SectionList.Name = StringResources.Decode("", 60905)
        Me.SectionList.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(897),
                            NumericConstants.GetInt(790)
                        )
        Me.SectionList.TabIndex = NumericConstants.GetInt(1)
        '
        'ButtonsGroupBox
        '
        Me.ButtonsGroupBox.Controls.Add(Me.OkButton)
        Me.ButtonsGroupBox.Controls.Add(Me.CancelButton)
        Me.ButtonsGroupBox.Dock = NumericConstants.GetInt(3)
        Me.ButtonsGroupBox.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(1),
                            NumericConstants.GetInt(1316)
                        )
        Me.ButtonsGroupBox.Name = StringResources.Decode("", 59768)
        Me.ButtonsGroupBox.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(3299),
                            NumericConstants.GetInt(285)
                        )
        Me.ButtonsGroupBox.TabIndex = NumericConstants.GetInt(16)
        Me.ButtonsGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(3270),
                            NumericConstants.GetInt(66)
                        )
        Me.OkButton.Name = StringResources.Decode("", 59083)
        Me.OkButton.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(468),
                            NumericConstants.GetInt(79)
                        )
        Me.OkButton.TabIndex = NumericConstants.GetInt(67)
        Me.OkButton.Text = StringResources.Decode("", 59282)
        Me.OkButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(
                            NumericConstants.GetInt(2140),
                            NumericConstants.GetInt(66)
                        )
        Me.CancelButton.Name = StringResources.Decode("", 58878)
        Me.CancelButton.Size = New System.Drawing.Size(
                            NumericConstants.GetInt(468),
                            NumericConstants.GetInt(79)
                        )
        Me.CancelButton.TabIndex = NumericConstants.GetInt(68)
        Me.CancelButton.Text = StringResources.Decode("", 60455)
        Me.CancelButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'Form_PierSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(
                                    NumericConstants.GetFloat(4),
                                    NumericConstants.GetFloat(11)
                                )
        Me.AutoScaleMode = NumericConstants.GetInt(0)
        Me.ClientSize = New System.Drawing.Size(
                                NumericConstants.GetInt(3299),
                                NumericConstants.GetInt(3300)
                            )
        Me.Controls.Add(Me.MainGroupBox)
        Me.Controls.Add(Me.ShapeGroupBox)
        Me.Controls.Add(Me.ListGroupBox)
        Me.Controls.Add(Me.ButtonsGroupBox)
        Me.FormBorderStyle = NumericConstants.GetInt(2)
        Me.Name = StringResources.Decode("", 63450)
        Me.Text = StringResources.Decode("", 63450)
        Me.MainGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        CType(Me.SectionPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SectionTabControl.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.GeneralTabPage.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ValuesGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ValuesGroupBox.PerformLayout()
        Me.DimensionsGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.DimensionsGroupBox.PerformLayout()
        Me.PropertiesGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.PropertiesGroupBox.PerformLayout()
        Me.ConcreteTab.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.DimensionGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.DimensionGroup.PerformLayout()
        Me.ReinforcementGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ReinforcementGroup.PerformLayout()
        Me.StirrupGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.StirrupGroup.PerformLayout()
        Me.CircularTabPage.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionGroupBox.PerformLayout()
        Me.LoadGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.LoadGroup.PerformLayout()
        Me.PropertiesGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.PropertiesGroup.PerformLayout()
        Me.RectangularTabPage.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionInfoGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SectionInfoGroupBox.PerformLayout()
        Me.HyGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.HyGroupBox.PerformLayout()
        Me.MaterialGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.MaterialGroup.PerformLayout()
        Me.ShapeGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ShapeGroupBox.PerformLayout()
        Me.ListGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ButtonsGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)
    End Sub

End Class
