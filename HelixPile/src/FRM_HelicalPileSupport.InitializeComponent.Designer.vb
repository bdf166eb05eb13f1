Partial Class FRM_HelicalPileSupport

    Friend WithEvents ExternalLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TXT_LuH As System.Windows.Forms.TextBox
    Friend WithEvents TXT_LuV As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.FixedLengthLabel = New System.Windows.Forms.Label()
        Me.FixedLengthTextBox = New System.Windows.Forms.TextBox()
        Me.FreeLengthLabel = New System.Windows.Forms.Label()
        Me.FreeLengthTextBox2 = New System.Windows.Forms.TextBox()
        Me.LengthGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.EditSectionButton = New Elegant.Ui.Button()
        Me.AnchorComboBox = New System.Windows.Forms.ComboBox()
        Me.IndexLabel = New System.Windows.Forms.Label()
        Me.IndexGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionTabPage = New System.Windows.Forms.TabPage()
        Me.SectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.UnbracedButton = New Elegant.Ui.Button()
        Me.UnbracedTextBox = New System.Windows.Forms.TextBox()
        Me.UnbracedLabel = New System.Windows.Forms.Label()
        Me.ToolbarButton = New Elegant.Ui.Button()
        Me.ToolbarLabel = New System.Windows.Forms.Label()
        Me.PressureLabel = New System.Windows.Forms.Label()
        Me.UserTextBox = New System.Windows.Forms.TextBox()
        Me.UserCheckBox = New System.Windows.Forms.CheckBox()
        Me.UserLabel = New System.Windows.Forms.Label()
        Me.HeightTextBox = New System.Windows.Forms.TextBox()
        Me.HeightUnitLabel = New System.Windows.Forms.Label()
        Me.CorrosionPanel = New System.Windows.Forms.Panel()
        Me.CorrosionGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProtectionRadioButton = New System.Windows.Forms.RadioButton()
        Me.NoProtectionRadioButton = New System.Windows.Forms.RadioButton()
        Me.MinStageBox = New System.Windows.Forms.TextBox()
        Me.MaxStageBox = New System.Windows.Forms.TextBox()
        Me.PrestFromToRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrestressTabPage = New System.Windows.Forms.TabPage()
        Me.PrestressGroupBox = New System.Windows.Forms.GroupBox()
        Me.PrestressPanel = New System.Windows.Forms.Panel()
        Me.ProtectGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProtectLabel = New System.Windows.Forms.Label()
        Me.ProtectUnitLabel = New System.Windows.Forms.Label()
        Me.ProtectTextBox = New System.Windows.Forms.TextBox()
        Me.TypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProtectTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.IncludeCorrosionCheckBox = New Elegant.Ui.CheckBox()
        Me.ResultsTabPage = New System.Windows.Forms.TabPage()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.ResultsColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResultsColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResultsColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrelationTabPage = New System.Windows.Forms.TabPage()
        Me.CorrelationPicker2 = New correlationControl.CorrelationValuePicker()
        Me.CorrelationGrid2 = New System.Windows.Forms.DataGridView()
        Me.CorrelationColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CorrelationColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondCorrelationTabPage = New System.Windows.Forms.TabPage()
        Me.SecondCorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.SecondCorrelationGrid = New System.Windows.Forms.DataGridView()
        Me.MainTabControl2 = New System.Windows.Forms.TabControl()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.FirstGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondGroupBox = New System.Windows.Forms.GroupBox()
        Me.ThirdGroupBox = New System.Windows.Forms.GroupBox()
        Me.CellGrid = New System.Windows.Forms.DataGridView()
        Me.SupportGroup2 = New GroupBox()
        Me.DimensionGroup = New GroupBox()
        Me.HeadingLabel = New Label()
        Me.AngleTextBox2 = New TextBox()
        Me.AngleUnitLabel2 = New Label()
        Me.LoadGroup = New GroupBox()
        Me.LoadValueLabel = New Label()
        Me.LoadUnitLabel = New Label()
        Me.XPromptLabel = New Label()
        Me.XTextBox2 = New TextBox()
        Me.XUnitLabel2 = New Label()
        Me.ZTextBox2 = New TextBox()
        Me.ZoneGroup = New GroupBox()
        Me.ZoneLabel = New Label()
        Me.ZoneValueLabel = New Label()
        Me.ZoneUnitLabel = New Label()
        Me.FixedLengthTextBox2 = New TextBox()
        Me.FixedLengthLabel2 = New Label()
        Me.FreeLengthTextBox3 = New TextBox()
        Me.LengthGroup = New GroupBox()
        Me.OptionsGroup = New GroupBox()
        Me.ScaleToFitCheckBox = New CheckBox()
        Me.ScaleSlider = New TrackBar()
        Me.ScalePanel2 = New Panel()
        Me.PileTypeCombo = New ComboBox()
        Me.PileTypeLabel = New Label()
        Me.MethodComboBox = New ComboBox()
        Me.MethodLabel = New Label()
        Me.FirstPanel = New Panel()
        Me.BellPanel = New Panel()
        Me.UseBellCheckBox = New CheckBox()
        Me.EditBellButton = New Button()
        Me.BellOptionCheckBox = New CheckBox()
        Me.BellOptionPanel = New Panel()
        Me.PileNameColumn = New DataGridViewTextBoxColumn()
        Me.PileDepthColumn = New DataGridViewTextBoxColumn()
        Me.PileLoadColumn = New DataGridViewTextBoxColumn()
        Me.SettingsTabPage = New TabPage()
        Me.CorrelationPicker3 = New correlationControl.CorrelationValuePicker()
        Me.ValueGrid = New DataGridView()
        Me.GridNameColumn = New DataGridViewTextBoxColumn()
        Me.GridDepthColumn = New DataGridViewTextBoxColumn()
        Me.GridLoadColumn = New DataGridViewTextBoxColumn()
        Me.TableTabPage = New TabPage()
        Me.TableGroup = New GroupBox()
        Me.TableHeadingLabel = New Label()
        Me.TableUnitLabel = New Label()
        Me.TableNoteLabel = New Label()
        Me.ResultGroup = New GroupBox()
        Me.ResultPanel2 = New Panel()
        Me.ResultTitleLabel = New Label()
        Me.ResultValueLabel = New Label()
        Me.ResultUnitLabel = New Label()
        Me.ResultNoteLabel = New Label()
        Me.SummaryLabel = New Label()
        Me.SummaryValueLabel = New Label()
        Me.SummaryUnitLabel = New Label()
        Me.SummaryNoteLabel = New Label()
        Me.CapacityLabel2 = New Label()
        Me.CapacityValueLabel = New Label()
        Me.CapacityUnitLabel2 = New Label()
        Me.CapacityNoteLabel = New Label()
        Me.ToleranceLabel = New Label()
        Me.ToleranceValueLabel = New Label()
        Me.ToleranceUnitLabel = New Label()
        Me.ToleranceNoteLabel = New Label()
        Me.FactorLabel = New Label()
        Me.FactorValueLabel = New Label()
        Me.FactorUnitLabel = New Label()
        Me.TitleLabel2 = New System.Windows.Forms.Label()
        Me.SubtitleLabel = New System.Windows.Forms.Label()
        Me.PlateXmlGrid = New System.Windows.Forms.DataGridView()
        Me.PlateXmlButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.PlateXmlGroup = New System.Windows.Forms.GroupBox()
        Me.PlateXmlLabel01 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel02 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel03 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel04 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel05 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel06 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel07 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel08 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel09 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel10 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel11 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel12 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel13 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel14 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel15 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel16 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel17 = New System.Windows.Forms.Label()
        Me.PlateXmlLabel18 = New System.Windows.Forms.Label()
        Me.PostTensioningGroup = New System.Windows.Forms.GroupBox()
        Me.PostTensioningLabel01 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel02 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel03 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel04 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel05 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel06 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel07 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel08 = New System.Windows.Forms.Label()
        Me.PostTensioningLabel09 = New System.Windows.Forms.Label()
        Me.LoadGroup2 = New System.Windows.Forms.GroupBox()
        Me.LoadLabel01 = New System.Windows.Forms.Label()
        Me.LoadLabel02 = New System.Windows.Forms.Label()
        Me.LoadLabel03 = New System.Windows.Forms.Label()
        Me.LoadLabel04 = New System.Windows.Forms.Label()
        Me.LoadLabel05 = New System.Windows.Forms.Label()
        Me.LoadLabel06 = New System.Windows.Forms.Label()
        Me.LoadLabel07 = New System.Windows.Forms.Label()
        Me.LoadLabel08 = New System.Windows.Forms.Label()
        Me.LoadLabel09 = New System.Windows.Forms.Label()
        Me.SoilLabel01 = New System.Windows.Forms.Label()
        Me.SoilLabel02 = New System.Windows.Forms.Label()
        Me.SoilLabel03 = New System.Windows.Forms.Label()
        Me.SoilLabel04 = New System.Windows.Forms.Label()
        Me.SoilLabel05 = New System.Windows.Forms.Label()
        Me.SoilLabel06 = New System.Windows.Forms.Label()
        Me.PostTensioningCheckBox = New System.Windows.Forms.CheckBox()
        Me.SettingsLabel01 = New System.Windows.Forms.Label()
        Me.SettingsLabel02 = New System.Windows.Forms.Label()
        Me.SettingsLabel03 = New System.Windows.Forms.Label()
        Me.SettingsLabel04 = New System.Windows.Forms.Label()
        Me.SettingsLabel05 = New System.Windows.Forms.Label()
        Me.SettingsLabel06 = New System.Windows.Forms.Label()
        Me.IncludePostTensioningCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResultsLabel01 = New System.Windows.Forms.Label()
        Me.ResultsLabel02 = New System.Windows.Forms.Label()
        Me.PostTensioningTextBox = New System.Windows.Forms.TextBox()
        Me.ResultsLabel03 = New System.Windows.Forms.Label()
        Me.ResultsGroup2 = New System.Windows.Forms.GroupBox()
        Me.ResultsLabel04 = New System.Windows.Forms.Label()
        Me.TemplateResultsComboBox = New System.Windows.Forms.ComboBox()
        Me.TemplatePictureBox = New System.Windows.Forms.PictureBox()
        Me.TemplateLabel = New System.Windows.Forms.Label()
        Me.TemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.TemplateTabPage = New System.Windows.Forms.TabPage()
        Me.ScGroup = New System.Windows.Forms.GroupBox()
        Me.ScGrid = New System.Windows.Forms.DataGridView()
        Me.LeftGroup = New System.Windows.Forms.GroupBox()
        Me.CenterGroup = New System.Windows.Forms.GroupBox()
        Me.RightGroup = New System.Windows.Forms.GroupBox()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider()
        Me.MainPanel2 = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton2 = New System.Windows.Forms.Button()
        Me.SoilContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.VerySoftSoilMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoilOptionTwoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoilOptionThreeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoilOptionFourMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CantileverContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.CantileverMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CantileverOptionTwoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CantileverOptionThreeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CantileverOptionFourMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCalcsButton = New System.Windows.Forms.Button()
        Me.OptionsPanel = New Elegant.Ui.Panel()
        Me.GroutOptionCheckBox = New Elegant.Ui.CheckBox()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.MainTabPage = New System.Windows.Forms.TabPage()
        Me.SoilGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShaftGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionPictureBox = New System.Windows.Forms.PictureBox()
        Me.PileGroupBox = New System.Windows.Forms.GroupBox()
        Me.PilePictureBox = New System.Windows.Forms.PictureBox()
        Me.ResultGroupBox = New System.Windows.Forms.GroupBox()
        Me.DetailGroupBox = New System.Windows.Forms.GroupBox()
        Me.PileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ShaftOptionCheckBox = New Elegant.Ui.CheckBox()
        Me.OptionGroupBox = New System.Windows.Forms.GroupBox()
        Me.InputPanel = New System.Windows.Forms.Panel()
        Me.ResultPanel = New System.Windows.Forms.Panel()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.ShaftGroutOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.ShaftGroutLimitLengthCheckBox = New Elegant.Ui.CheckBox()
        Me.DgroutLabel = New System.Windows.Forms.Label()
        Me.DgroutBox = New System.Windows.Forms.TextBox()
        Me.DgroutUnitLabel = New System.Windows.Forms.Label()
        Me.ShaftIsGroutedCheckBox = New Elegant.Ui.CheckBox()
        Me.GroutGroupBox = New System.Windows.Forms.GroupBox()
        Me.LengthGroupBox = New System.Windows.Forms.GroupBox()
        Me.AngleLabel = New System.Windows.Forms.Label()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.AngleUnitLabel = New System.Windows.Forms.Label()
        Me.AngleGroupBox = New System.Windows.Forms.GroupBox()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.XTextBox = New System.Windows.Forms.TextBox()
        Me.XUnitLabel = New System.Windows.Forms.Label()
        Me.ZTextBox = New System.Windows.Forms.TextBox()
        Me.OffsetGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadInputGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadLabel = New System.Windows.Forms.Label()
        Me.FreeLengthTextBox = New System.Windows.Forms.TextBox()
        Me.FreeLengthUnitLabel = New System.Windows.Forms.Label()
        Me.ExternalLengthLabel = New System.Windows.Forms.Label()
        Me.ExternalLengthUnitLabel = New System.Windows.Forms.Label()
        Me.TitleLabel3 = New System.Windows.Forms.Label()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.DiameterLabel2 = New System.Windows.Forms.Label()
        Me.LengthLabel = New System.Windows.Forms.Label()
        Me.EmbedmentLabel = New System.Windows.Forms.Label()
        Me.PileXTextBox = New System.Windows.Forms.TextBox()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.PileZTextBox = New System.Windows.Forms.TextBox()
        Me.LoadGroup3 = New System.Windows.Forms.GroupBox()
        Me.LoadLabel2 = New System.Windows.Forms.Label()
        Me.MomentLabel = New System.Windows.Forms.Label()
        Me.MomentTextBox = New System.Windows.Forms.TextBox()
        Me.LayerGroup = New System.Windows.Forms.GroupBox()
        Me.LayerDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayerSoilColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LayerButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.LayerCheckColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LayerThicknessColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayerTypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LayerActionColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.LayerSelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FinishGroup = New System.Windows.Forms.GroupBox()
        Me.FinishLabel = New System.Windows.Forms.Label()
        Me.FinishUnitLabel = New System.Windows.Forms.Label()
        Me.FinishTextBox = New System.Windows.Forms.TextBox()
        Me.FinishButton = New System.Windows.Forms.Button()
        Me.DeepFoundationTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.FhwaTipLabel = New System.Windows.Forms.Label()
        Me.FhwaTipTreatmentBox = New System.Windows.Forms.ComboBox()
        Me.DriveLabel = New System.Windows.Forms.Label()
        Me.DriveSequenceBox = New System.Windows.Forms.ComboBox()
        Me.DriveLabel2 = New System.Windows.Forms.Label()
        Me.DriveSequence2Box = New System.Windows.Forms.ComboBox()
        Me.ConcretePanel = New System.Windows.Forms.Panel()
        Me.ConcretePlacementBox = New System.Windows.Forms.ComboBox()
        Me.BottomLabel = New System.Windows.Forms.Label()
        Me.BottomCleanOutBox = New System.Windows.Forms.ComboBox()
        Me.BottomLabel2 = New System.Windows.Forms.Label()
        Me.BottomBox = New System.Windows.Forms.ComboBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.ExtraBox = New System.Windows.Forms.ComboBox()
        Me.ExtraLabel = New System.Windows.Forms.Label()
        Me.ExternalLengthTextBox = New System.Windows.Forms.TextBox()
        Me.TXT_LuH = New System.Windows.Forms.TextBox()
        Me.TXT_LuV = New System.Windows.Forms.TextBox()
        Me.LengthGroupBox2.SuspendLayout()
        Me.IndexGroupBox.SuspendLayout()
        Me.SectionTabPage.SuspendLayout()
        Me.SectionGroupBox.SuspendLayout()
        Me.CorrosionGroupBox.SuspendLayout()
        Me.PrestressTabPage.SuspendLayout()
        Me.PrestressGroupBox.SuspendLayout()
        Me.ProtectGroupBox.SuspendLayout()
        Me.TypeGroupBox.SuspendLayout()
        Me.ResultsTabPage.SuspendLayout()
        Me.CorrelationTabPage.SuspendLayout()
        Me.SecondCorrelationTabPage.SuspendLayout()
        Me.MainTabControl2.SuspendLayout()
        Me.SecondTabPage.SuspendLayout()
        Me.FirstGroupBox.SuspendLayout()
        Me.SecondGroupBox.SuspendLayout()
        Me.ThirdGroupBox.SuspendLayout()
        Me.SupportGroup2.SuspendLayout()
        Me.DimensionGroup.SuspendLayout()
        Me.LoadGroup.SuspendLayout()
        Me.ZoneGroup.SuspendLayout()
        Me.LengthGroup.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.ScalePanel2.SuspendLayout()
        Me.BellPanel.SuspendLayout()
        Me.SettingsTabPage.SuspendLayout()
        Me.TableTabPage.SuspendLayout()
        Me.TableGroup.SuspendLayout()
        Me.ResultGroup.SuspendLayout()
        Me.ResultPanel2.SuspendLayout()
        Me.PlateXmlGroup.SuspendLayout()
        Me.PostTensioningGroup.SuspendLayout()
        Me.LoadGroup2.SuspendLayout()
        Me.ResultsGroup2.SuspendLayout()
        Me.TemplateTabPage.SuspendLayout()
        Me.ScGroup.SuspendLayout()
        Me.LeftGroup.SuspendLayout()
        Me.CenterGroup.SuspendLayout()
        Me.RightGroup.SuspendLayout()
        Me.MainPanel2.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.SoilGroupBox.SuspendLayout()
        Me.ShaftGroupBox.SuspendLayout()
        Me.LoadGroupBox.SuspendLayout()
        Me.PileGroupBox.SuspendLayout()
        Me.ResultGroupBox.SuspendLayout()
        Me.DetailGroupBox.SuspendLayout()
        Me.OptionGroupBox.SuspendLayout()
        Me.ResultPanel.SuspendLayout()
        Me.GroutGroupBox.SuspendLayout()
        Me.LengthGroupBox.SuspendLayout()
        Me.AngleGroupBox.SuspendLayout()
        Me.OffsetGroupBox.SuspendLayout()
        Me.LoadInputGroupBox.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.LoadGroup3.SuspendLayout()
        Me.LayerGroup.SuspendLayout()
        Me.FinishGroup.SuspendLayout()
        Me.ConcretePanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CorrelationGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondCorrelationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CellGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScaleSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValueGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlateXmlGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TemplatePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PilePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FixedLengthLabel
        '
        Me.FixedLengthLabel.Location = New System.Drawing.Point(8, 8)
        Me.FixedLengthLabel.Name = "FixedLengthLabel"
        Me.FixedLengthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FixedLengthLabel.Text = "Fixed Length"
        '
        'FixedLengthTextBox
        '
        Me.FixedLengthTextBox.Location = New System.Drawing.Point(154, 8)
        Me.FixedLengthTextBox.Name = "FixedLengthTextBox"
        Me.FixedLengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FreeLengthLabel
        '
        Me.FreeLengthLabel.Location = New System.Drawing.Point(300, 8)
        Me.FreeLengthLabel.Name = "FreeLengthLabel"
        Me.FreeLengthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FreeLengthLabel.Text = "Free Length"
        '
        'FreeLengthTextBox2
        '
        Me.FreeLengthTextBox2.Location = New System.Drawing.Point(446, 8)
        Me.FreeLengthTextBox2.Name = "FreeLengthTextBox2"
        Me.FreeLengthTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'LengthGroupBox2
        '
        Me.LengthGroupBox2.Controls.Add(Me.EditSectionButton)
        Me.LengthGroupBox2.Controls.Add(Me.AnchorComboBox)
        Me.LengthGroupBox2.Controls.Add(Me.IndexLabel)
        Me.LengthGroupBox2.Location = New System.Drawing.Point(8, 40)
        Me.LengthGroupBox2.Name = "LengthGroupBox2"
        Me.LengthGroupBox2.Size = New System.Drawing.Size(446, 60)
        Me.LengthGroupBox2.Text = "Length 2"
        '
        'EditSectionButton
        '
        Me.EditSectionButton.Location = New System.Drawing.Point(8, 20)
        Me.EditSectionButton.Name = "EditSectionButton"
        Me.EditSectionButton.Size = New System.Drawing.Size(140, 24)
        Me.EditSectionButton.Text = "Edit Section"
        '
        'AnchorComboBox
        '
        Me.AnchorComboBox.Location = New System.Drawing.Point(154, 20)
        Me.AnchorComboBox.Name = "AnchorComboBox"
        Me.AnchorComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'IndexLabel
        '
        Me.IndexLabel.Location = New System.Drawing.Point(300, 20)
        Me.IndexLabel.Name = "IndexLabel"
        Me.IndexLabel.Size = New System.Drawing.Size(140, 24)
        Me.IndexLabel.Text = "Index"
        '
        'IndexGroupBox
        '
        Me.IndexGroupBox.Controls.Add(Me.SectionComboBox)
        Me.IndexGroupBox.Location = New System.Drawing.Point(8, 108)
        Me.IndexGroupBox.Name = "IndexGroupBox"
        Me.IndexGroupBox.Size = New System.Drawing.Size(154, 60)
        Me.IndexGroupBox.Text = "Index"
        '
        'SectionComboBox
        '
        Me.SectionComboBox.Location = New System.Drawing.Point(8, 20)
        Me.SectionComboBox.Name = "SectionComboBox"
        Me.SectionComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'SectionTabPage
        '
        Me.SectionTabPage.Controls.Add(Me.SectionGroupBox)
        Me.SectionTabPage.Controls.Add(Me.CorrosionPanel)
        Me.SectionTabPage.Controls.Add(Me.CorrosionGroupBox)
        Me.SectionTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SectionTabPage.Name = "SectionTabPage"
        Me.SectionTabPage.Size = New System.Drawing.Size(754, 260)
        Me.SectionTabPage.AutoScroll = True
        Me.SectionTabPage.Text = "Section"
        '
        'SectionGroupBox
        '
        Me.SectionGroupBox.Controls.Add(Me.UnbracedButton)
        Me.SectionGroupBox.Controls.Add(Me.UnbracedTextBox)
        Me.SectionGroupBox.Controls.Add(Me.UnbracedLabel)
        Me.SectionGroupBox.Controls.Add(Me.ToolbarButton)
        Me.SectionGroupBox.Controls.Add(Me.ToolbarLabel)
        Me.SectionGroupBox.Controls.Add(Me.PressureLabel)
        Me.SectionGroupBox.Controls.Add(Me.UserTextBox)
        Me.SectionGroupBox.Controls.Add(Me.UserCheckBox)
        Me.SectionGroupBox.Controls.Add(Me.UserLabel)
        Me.SectionGroupBox.Controls.Add(Me.HeightTextBox)
        Me.SectionGroupBox.Controls.Add(Me.HeightUnitLabel)
        Me.SectionGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.SectionGroupBox.Name = "SectionGroupBox"
        Me.SectionGroupBox.Size = New System.Drawing.Size(738, 108)
        Me.SectionGroupBox.Text = "Section"
        '
        'UnbracedButton
        '
        Me.UnbracedButton.Location = New System.Drawing.Point(8, 20)
        Me.UnbracedButton.Name = "UnbracedButton"
        Me.UnbracedButton.Size = New System.Drawing.Size(140, 24)
        Me.UnbracedButton.Text = "Unbraced"
        '
        'UnbracedTextBox
        '
        Me.UnbracedTextBox.Location = New System.Drawing.Point(154, 20)
        Me.UnbracedTextBox.Name = "UnbracedTextBox"
        Me.UnbracedTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'UnbracedLabel
        '
        Me.UnbracedLabel.Location = New System.Drawing.Point(300, 20)
        Me.UnbracedLabel.Name = "UnbracedLabel"
        Me.UnbracedLabel.Size = New System.Drawing.Size(140, 24)
        Me.UnbracedLabel.Text = "Unbraced"
        '
        'ToolbarButton
        '
        Me.ToolbarButton.Location = New System.Drawing.Point(446, 20)
        Me.ToolbarButton.Name = "ToolbarButton"
        Me.ToolbarButton.Size = New System.Drawing.Size(140, 24)
        Me.ToolbarButton.Text = "Toolbar"
        '
        'ToolbarLabel
        '
        Me.ToolbarLabel.Location = New System.Drawing.Point(592, 20)
        Me.ToolbarLabel.Name = "ToolbarLabel"
        Me.ToolbarLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PressureLabel
        '
        Me.PressureLabel.Location = New System.Drawing.Point(8, 48)
        Me.PressureLabel.Name = "PressureLabel"
        Me.PressureLabel.Size = New System.Drawing.Size(140, 24)
        Me.PressureLabel.Text = "Pressure"
        '
        'UserTextBox
        '
        Me.UserTextBox.Location = New System.Drawing.Point(154, 48)
        Me.UserTextBox.Name = "UserTextBox"
        Me.UserTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'UserCheckBox
        '
        Me.UserCheckBox.Location = New System.Drawing.Point(300, 48)
        Me.UserCheckBox.Name = "UserCheckBox"
        Me.UserCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UserCheckBox.Text = "User"
        '
        'UserLabel
        '
        Me.UserLabel.Location = New System.Drawing.Point(446, 48)
        Me.UserLabel.Name = "UserLabel"
        Me.UserLabel.Size = New System.Drawing.Size(140, 24)
        Me.UserLabel.Text = "User"
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(592, 48)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'HeightUnitLabel
        '
        Me.HeightUnitLabel.Location = New System.Drawing.Point(8, 76)
        Me.HeightUnitLabel.Name = "HeightUnitLabel"
        Me.HeightUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeightUnitLabel.Text = "Height Unit"
        '
        'CorrosionPanel
        '
        Me.CorrosionPanel.Location = New System.Drawing.Point(8, 124)
        Me.CorrosionPanel.Name = "CorrosionPanel"
        Me.CorrosionPanel.Size = New System.Drawing.Size(120, 60)
        '
        'CorrosionGroupBox
        '
        Me.CorrosionGroupBox.Controls.Add(Me.ProtectionRadioButton)
        Me.CorrosionGroupBox.Controls.Add(Me.NoProtectionRadioButton)
        Me.CorrosionGroupBox.Controls.Add(Me.MinStageBox)
        Me.CorrosionGroupBox.Controls.Add(Me.MaxStageBox)
        Me.CorrosionGroupBox.Controls.Add(Me.PrestFromToRadioButton)
        Me.CorrosionGroupBox.Location = New System.Drawing.Point(8, 192)
        Me.CorrosionGroupBox.Name = "CorrosionGroupBox"
        Me.CorrosionGroupBox.Size = New System.Drawing.Size(738, 60)
        Me.CorrosionGroupBox.Text = "Corrosion"
        '
        'ProtectionRadioButton
        '
        Me.ProtectionRadioButton.Location = New System.Drawing.Point(8, 20)
        Me.ProtectionRadioButton.Name = "ProtectionRadioButton"
        Me.ProtectionRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.ProtectionRadioButton.Text = "Protection"
        '
        'NoProtectionRadioButton
        '
        Me.NoProtectionRadioButton.Location = New System.Drawing.Point(154, 20)
        Me.NoProtectionRadioButton.Name = "NoProtectionRadioButton"
        Me.NoProtectionRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.NoProtectionRadioButton.Text = "No Protection"
        '
        'MinStageBox
        '
        Me.MinStageBox.Location = New System.Drawing.Point(300, 20)
        Me.MinStageBox.Name = "MinStageBox"
        Me.MinStageBox.Size = New System.Drawing.Size(140, 24)
        '
        'MaxStageBox
        '
        Me.MaxStageBox.Location = New System.Drawing.Point(446, 20)
        Me.MaxStageBox.Name = "MaxStageBox"
        Me.MaxStageBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestFromToRadioButton
        '
        Me.PrestFromToRadioButton.Location = New System.Drawing.Point(592, 20)
        Me.PrestFromToRadioButton.Name = "PrestFromToRadioButton"
        Me.PrestFromToRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.PrestFromToRadioButton.Text = "Prest From To"
        '
        'PrestressTabPage
        '
        Me.PrestressTabPage.Controls.Add(Me.PrestressGroupBox)
        Me.PrestressTabPage.Controls.Add(Me.ProtectGroupBox)
        Me.PrestressTabPage.Controls.Add(Me.TypeGroupBox)
        Me.PrestressTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PrestressTabPage.Name = "PrestressTabPage"
        Me.PrestressTabPage.Size = New System.Drawing.Size(462, 240)
        Me.PrestressTabPage.AutoScroll = True
        Me.PrestressTabPage.Text = "Prestress"
        '
        'PrestressGroupBox
        '
        Me.PrestressGroupBox.Controls.Add(Me.PrestressPanel)
        Me.PrestressGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.PrestressGroupBox.Name = "PrestressGroupBox"
        Me.PrestressGroupBox.Size = New System.Drawing.Size(136, 88)
        Me.PrestressGroupBox.Text = "Prestress"
        '
        'PrestressPanel
        '
        Me.PrestressPanel.Location = New System.Drawing.Point(8, 20)
        Me.PrestressPanel.Name = "PrestressPanel"
        Me.PrestressPanel.Size = New System.Drawing.Size(120, 60)
        '
        'ProtectGroupBox
        '
        Me.ProtectGroupBox.Controls.Add(Me.ProtectLabel)
        Me.ProtectGroupBox.Controls.Add(Me.ProtectUnitLabel)
        Me.ProtectGroupBox.Controls.Add(Me.ProtectTextBox)
        Me.ProtectGroupBox.Location = New System.Drawing.Point(8, 104)
        Me.ProtectGroupBox.Name = "ProtectGroupBox"
        Me.ProtectGroupBox.Size = New System.Drawing.Size(446, 60)
        Me.ProtectGroupBox.Text = "Protect"
        '
        'ProtectLabel
        '
        Me.ProtectLabel.Location = New System.Drawing.Point(8, 20)
        Me.ProtectLabel.Name = "ProtectLabel"
        Me.ProtectLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProtectLabel.Text = "Protect"
        '
        'ProtectUnitLabel
        '
        Me.ProtectUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.ProtectUnitLabel.Name = "ProtectUnitLabel"
        Me.ProtectUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProtectUnitLabel.Text = "Protect Unit"
        '
        'ProtectTextBox
        '
        Me.ProtectTextBox.Location = New System.Drawing.Point(300, 20)
        Me.ProtectTextBox.Name = "ProtectTextBox"
        Me.ProtectTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TypeGroupBox
        '
        Me.TypeGroupBox.Controls.Add(Me.ProtectTypeComboBox)
        Me.TypeGroupBox.Controls.Add(Me.IncludeCorrosionCheckBox)
        Me.TypeGroupBox.Location = New System.Drawing.Point(8, 172)
        Me.TypeGroupBox.Name = "TypeGroupBox"
        Me.TypeGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.TypeGroupBox.Text = "Type"
        '
        'ProtectTypeComboBox
        '
        Me.ProtectTypeComboBox.Location = New System.Drawing.Point(8, 20)
        Me.ProtectTypeComboBox.Name = "ProtectTypeComboBox"
        Me.ProtectTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'IncludeCorrosionCheckBox
        '
        Me.IncludeCorrosionCheckBox.Location = New System.Drawing.Point(154, 20)
        Me.IncludeCorrosionCheckBox.Name = "IncludeCorrosionCheckBox"
        Me.IncludeCorrosionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.IncludeCorrosionCheckBox.Text = "Include Corrosion"
        '
        'ResultsTabPage
        '
        Me.ResultsTabPage.Controls.Add(Me.ResultsGrid)
        Me.ResultsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ResultsTabPage.Name = "ResultsTabPage"
        Me.ResultsTabPage.Size = New System.Drawing.Size(434, 176)
        Me.ResultsTabPage.AutoScroll = True
        Me.ResultsTabPage.Text = "Results"
        '
        'ResultsGrid
        '
        Me.ResultsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ResultsColumnOne, Me.ResultsColumnTwo, Me.ResultsColumnThree})
        Me.ResultsGrid.Location = New System.Drawing.Point(8, 8)
        Me.ResultsGrid.Name = "ResultsGrid"
        Me.ResultsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'ResultsColumnOne
        '
        Me.ResultsColumnOne.Name = "ResultsColumnOne"
        Me.ResultsColumnOne.HeaderText = "Results Column One"
        '
        'ResultsColumnTwo
        '
        Me.ResultsColumnTwo.Name = "ResultsColumnTwo"
        Me.ResultsColumnTwo.HeaderText = "Results Column Two"
        '
        'ResultsColumnThree
        '
        Me.ResultsColumnThree.Name = "ResultsColumnThree"
        Me.ResultsColumnThree.HeaderText = "Results Column Three"
        '
        'CorrelationTabPage
        '
        Me.CorrelationTabPage.Controls.Add(Me.CorrelationPicker2)
        Me.CorrelationTabPage.Controls.Add(Me.CorrelationGrid2)
        Me.CorrelationTabPage.Location = New System.Drawing.Point(4, 22)
        Me.CorrelationTabPage.Name = "CorrelationTabPage"
        Me.CorrelationTabPage.Size = New System.Drawing.Size(434, 480)
        Me.CorrelationTabPage.AutoScroll = True
        Me.CorrelationTabPage.Text = "Correlation"
        '
        'CorrelationPicker2
        '
        Me.CorrelationPicker2.Location = New System.Drawing.Point(8, 8)
        Me.CorrelationPicker2.Name = "CorrelationPicker2"
        Me.CorrelationPicker2.Size = New System.Drawing.Size(420, 300)
        '
        'CorrelationGrid2
        '
        Me.CorrelationGrid2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CorrelationColumnOne, Me.CorrelationColumnTwo})
        Me.CorrelationGrid2.Location = New System.Drawing.Point(8, 312)
        Me.CorrelationGrid2.Name = "CorrelationGrid2"
        Me.CorrelationGrid2.Size = New System.Drawing.Size(420, 160)
        '
        'CorrelationColumnOne
        '
        Me.CorrelationColumnOne.Name = "CorrelationColumnOne"
        Me.CorrelationColumnOne.HeaderText = "Correlation Column One"
        '
        'CorrelationColumnTwo
        '
        Me.CorrelationColumnTwo.Name = "CorrelationColumnTwo"
        Me.CorrelationColumnTwo.HeaderText = "Correlation Column Two"
        '
        'SecondCorrelationTabPage
        '
        Me.SecondCorrelationTabPage.Controls.Add(Me.SecondCorrelationPicker)
        Me.SecondCorrelationTabPage.Controls.Add(Me.SecondCorrelationGrid)
        Me.SecondCorrelationTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondCorrelationTabPage.Name = "SecondCorrelationTabPage"
        Me.SecondCorrelationTabPage.Size = New System.Drawing.Size(434, 480)
        Me.SecondCorrelationTabPage.AutoScroll = True
        Me.SecondCorrelationTabPage.Text = "Second Correlation"
        '
        'SecondCorrelationPicker
        '
        Me.SecondCorrelationPicker.Location = New System.Drawing.Point(8, 8)
        Me.SecondCorrelationPicker.Name = "SecondCorrelationPicker"
        Me.SecondCorrelationPicker.Size = New System.Drawing.Size(420, 300)
        '
        'SecondCorrelationGrid
        '
        Me.SecondCorrelationGrid.Location = New System.Drawing.Point(8, 312)
        Me.SecondCorrelationGrid.Name = "SecondCorrelationGrid"
        Me.SecondCorrelationGrid.Size = New System.Drawing.Size(420, 160)
        '
        'MainTabControl2
        '
        Me.MainTabControl2.Controls.Add(Me.SectionTabPage)
        Me.MainTabControl2.Controls.Add(Me.PrestressTabPage)
        Me.MainTabControl2.Controls.Add(Me.ResultsTabPage)
        Me.MainTabControl2.Controls.Add(Me.CorrelationTabPage)
        Me.MainTabControl2.Controls.Add(Me.SecondCorrelationTabPage)
        Me.MainTabControl2.Controls.Add(Me.FirstTabPage)
        Me.MainTabControl2.Controls.Add(Me.SecondTabPage)
        Me.MainTabControl2.Controls.Add(Me.SettingsTabPage)
        Me.MainTabControl2.Controls.Add(Me.TableTabPage)
        Me.MainTabControl2.Controls.Add(Me.TemplateTabPage)
        Me.MainTabControl2.Location = New System.Drawing.Point(8, 176)
        Me.MainTabControl2.Name = "MainTabControl2"
        Me.MainTabControl2.Size = New System.Drawing.Size(802, 1940)
        '
        'FirstTabPage
        '
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "FirstTabPage"
        Me.FirstTabPage.Size = New System.Drawing.Size(120, 60)
        Me.FirstTabPage.AutoScroll = True
        Me.FirstTabPage.Text = "First"
        '
        'SecondTabPage
        '
        Me.SecondTabPage.Controls.Add(Me.FirstGroupBox)
        Me.SecondTabPage.Controls.Add(Me.SupportGroup2)
        Me.SecondTabPage.Controls.Add(Me.LoadGroup)
        Me.SecondTabPage.Controls.Add(Me.ZoneGroup)
        Me.SecondTabPage.Controls.Add(Me.LengthGroup)
        Me.SecondTabPage.Controls.Add(Me.ScalePanel2)
        Me.SecondTabPage.Controls.Add(Me.FirstPanel)
        Me.SecondTabPage.Controls.Add(Me.BellPanel)
        Me.SecondTabPage.Controls.Add(Me.BellOptionPanel)
        Me.SecondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage.Name = "SecondTabPage"
        Me.SecondTabPage.Size = New System.Drawing.Size(754, 913)
        Me.SecondTabPage.AutoScroll = True
        Me.SecondTabPage.Text = "Second"
        '
        'FirstGroupBox
        '
        Me.FirstGroupBox.Controls.Add(Me.SecondGroupBox)
        Me.FirstGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.FirstGroupBox.Name = "FirstGroupBox"
        Me.FirstGroupBox.Size = New System.Drawing.Size(466, 244)
        Me.FirstGroupBox.Text = "First"
        '
        'SecondGroupBox
        '
        Me.SecondGroupBox.Controls.Add(Me.ThirdGroupBox)
        Me.SecondGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.SecondGroupBox.Name = "SecondGroupBox"
        Me.SecondGroupBox.Size = New System.Drawing.Size(450, 216)
        Me.SecondGroupBox.Text = "Second"
        '
        'ThirdGroupBox
        '
        Me.ThirdGroupBox.Controls.Add(Me.CellGrid)
        Me.ThirdGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.ThirdGroupBox.Name = "ThirdGroupBox"
        Me.ThirdGroupBox.Size = New System.Drawing.Size(434, 188)
        Me.ThirdGroupBox.Text = "Third"
        '
        'CellGrid
        '
        Me.CellGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PileNameColumn, Me.PileDepthColumn, Me.PileLoadColumn})
        Me.CellGrid.Location = New System.Drawing.Point(8, 20)
        Me.CellGrid.Name = "CellGrid"
        Me.CellGrid.Size = New System.Drawing.Size(420, 160)
        '
        'SupportGroup2
        '
        Me.SupportGroup2.Controls.Add(Me.DimensionGroup)
        Me.SupportGroup2.Location = New System.Drawing.Point(8, 260)
        Me.SupportGroup2.Name = "SupportGroup2"
        Me.SupportGroup2.Size = New System.Drawing.Size(462, 88)
        Me.SupportGroup2.Text = "Support 2"
        '
        'DimensionGroup
        '
        Me.DimensionGroup.Controls.Add(Me.HeadingLabel)
        Me.DimensionGroup.Controls.Add(Me.AngleTextBox2)
        Me.DimensionGroup.Controls.Add(Me.AngleUnitLabel2)
        Me.DimensionGroup.Location = New System.Drawing.Point(8, 20)
        Me.DimensionGroup.Name = "DimensionGroup"
        Me.DimensionGroup.Size = New System.Drawing.Size(446, 60)
        Me.DimensionGroup.Text = "Dimension"
        '
        'HeadingLabel
        '
        Me.HeadingLabel.Location = New System.Drawing.Point(8, 20)
        Me.HeadingLabel.Name = "HeadingLabel"
        Me.HeadingLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeadingLabel.Text = "Heading"
        '
        'AngleTextBox2
        '
        Me.AngleTextBox2.Location = New System.Drawing.Point(154, 20)
        Me.AngleTextBox2.Name = "AngleTextBox2"
        Me.AngleTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'AngleUnitLabel2
        '
        Me.AngleUnitLabel2.Location = New System.Drawing.Point(300, 20)
        Me.AngleUnitLabel2.Name = "AngleUnitLabel2"
        Me.AngleUnitLabel2.Size = New System.Drawing.Size(140, 24)
        Me.AngleUnitLabel2.Text = "Angle Unit 2"
        '
        'LoadGroup
        '
        Me.LoadGroup.Controls.Add(Me.LoadValueLabel)
        Me.LoadGroup.Controls.Add(Me.LoadUnitLabel)
        Me.LoadGroup.Controls.Add(Me.XPromptLabel)
        Me.LoadGroup.Controls.Add(Me.XTextBox2)
        Me.LoadGroup.Controls.Add(Me.XUnitLabel2)
        Me.LoadGroup.Controls.Add(Me.ZTextBox2)
        Me.LoadGroup.Location = New System.Drawing.Point(8, 356)
        Me.LoadGroup.Name = "LoadGroup"
        Me.LoadGroup.Size = New System.Drawing.Size(738, 80)
        Me.LoadGroup.Text = "Load"
        '
        'LoadValueLabel
        '
        Me.LoadValueLabel.Location = New System.Drawing.Point(8, 20)
        Me.LoadValueLabel.Name = "LoadValueLabel"
        Me.LoadValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'LoadUnitLabel
        '
        Me.LoadUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.LoadUnitLabel.Name = "LoadUnitLabel"
        Me.LoadUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'XPromptLabel
        '
        Me.XPromptLabel.Location = New System.Drawing.Point(300, 20)
        Me.XPromptLabel.Name = "XPromptLabel"
        Me.XPromptLabel.Size = New System.Drawing.Size(140, 24)
        Me.XPromptLabel.Text = "XPrompt"
        '
        'XTextBox2
        '
        Me.XTextBox2.Location = New System.Drawing.Point(446, 20)
        Me.XTextBox2.Name = "XTextBox2"
        Me.XTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'XUnitLabel2
        '
        Me.XUnitLabel2.Location = New System.Drawing.Point(592, 20)
        Me.XUnitLabel2.Name = "XUnitLabel2"
        Me.XUnitLabel2.Size = New System.Drawing.Size(140, 24)
        Me.XUnitLabel2.Text = "XUnit 2"
        '
        'ZTextBox2
        '
        Me.ZTextBox2.Location = New System.Drawing.Point(8, 48)
        Me.ZTextBox2.Name = "ZTextBox2"
        Me.ZTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'ZoneGroup
        '
        Me.ZoneGroup.Controls.Add(Me.ZoneLabel)
        Me.ZoneGroup.Controls.Add(Me.ZoneValueLabel)
        Me.ZoneGroup.Controls.Add(Me.ZoneUnitLabel)
        Me.ZoneGroup.Controls.Add(Me.FixedLengthTextBox2)
        Me.ZoneGroup.Controls.Add(Me.FixedLengthLabel2)
        Me.ZoneGroup.Controls.Add(Me.FreeLengthTextBox3)
        Me.ZoneGroup.Location = New System.Drawing.Point(8, 444)
        Me.ZoneGroup.Name = "ZoneGroup"
        Me.ZoneGroup.Size = New System.Drawing.Size(738, 80)
        Me.ZoneGroup.Text = "Zone"
        '
        'ZoneLabel
        '
        Me.ZoneLabel.Location = New System.Drawing.Point(8, 20)
        Me.ZoneLabel.Name = "ZoneLabel"
        Me.ZoneLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ZoneValueLabel
        '
        Me.ZoneValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.ZoneValueLabel.Name = "ZoneValueLabel"
        Me.ZoneValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ZoneUnitLabel
        '
        Me.ZoneUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.ZoneUnitLabel.Name = "ZoneUnitLabel"
        Me.ZoneUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ZoneUnitLabel.Text = "Zone Unit"
        '
        'FixedLengthTextBox2
        '
        Me.FixedLengthTextBox2.Location = New System.Drawing.Point(446, 20)
        Me.FixedLengthTextBox2.Name = "FixedLengthTextBox2"
        Me.FixedLengthTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthLabel2
        '
        Me.FixedLengthLabel2.Location = New System.Drawing.Point(592, 20)
        Me.FixedLengthLabel2.Name = "FixedLengthLabel2"
        Me.FixedLengthLabel2.Size = New System.Drawing.Size(140, 24)
        Me.FixedLengthLabel2.Text = "Fixed Length 2"
        '
        'FreeLengthTextBox3
        '
        Me.FreeLengthTextBox3.Location = New System.Drawing.Point(8, 48)
        Me.FreeLengthTextBox3.Name = "FreeLengthTextBox3"
        Me.FreeLengthTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'LengthGroup
        '
        Me.LengthGroup.Controls.Add(Me.OptionsGroup)
        Me.LengthGroup.Location = New System.Drawing.Point(8, 532)
        Me.LengthGroup.Name = "LengthGroup"
        Me.LengthGroup.Size = New System.Drawing.Size(336, 101)
        Me.LengthGroup.Text = "Length"
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ScaleToFitCheckBox)
        Me.OptionsGroup.Controls.Add(Me.ScaleSlider)
        Me.OptionsGroup.Location = New System.Drawing.Point(8, 20)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(320, 73)
        Me.OptionsGroup.Text = "Options"
        '
        'ScaleToFitCheckBox
        '
        Me.ScaleToFitCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.ScaleToFitCheckBox.Name = "ScaleToFitCheckBox"
        Me.ScaleToFitCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ScaleToFitCheckBox.Text = "Scale To Fit"
        '
        'ScaleSlider
        '
        Me.ScaleSlider.Location = New System.Drawing.Point(154, 20)
        Me.ScaleSlider.Name = "ScaleSlider"
        Me.ScaleSlider.Size = New System.Drawing.Size(160, 45)
        '
        'ScalePanel2
        '
        Me.ScalePanel2.Controls.Add(Me.PileTypeCombo)
        Me.ScalePanel2.Controls.Add(Me.PileTypeLabel)
        Me.ScalePanel2.Controls.Add(Me.MethodComboBox)
        Me.ScalePanel2.Controls.Add(Me.MethodLabel)
        Me.ScalePanel2.Location = New System.Drawing.Point(8, 641)
        Me.ScalePanel2.Name = "ScalePanel2"
        Me.ScalePanel2.Size = New System.Drawing.Size(592, 60)
        '
        'PileTypeCombo
        '
        Me.PileTypeCombo.Location = New System.Drawing.Point(8, 8)
        Me.PileTypeCombo.Name = "PileTypeCombo"
        Me.PileTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'PileTypeLabel
        '
        Me.PileTypeLabel.Location = New System.Drawing.Point(154, 8)
        Me.PileTypeLabel.Name = "PileTypeLabel"
        Me.PileTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.PileTypeLabel.Text = "Pile Type"
        '
        'MethodComboBox
        '
        Me.MethodComboBox.Location = New System.Drawing.Point(300, 8)
        Me.MethodComboBox.Name = "MethodComboBox"
        Me.MethodComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'MethodLabel
        '
        Me.MethodLabel.Location = New System.Drawing.Point(446, 8)
        Me.MethodLabel.Name = "MethodLabel"
        Me.MethodLabel.Size = New System.Drawing.Size(140, 24)
        Me.MethodLabel.Text = "Method"
        '
        'FirstPanel
        '
        Me.FirstPanel.Location = New System.Drawing.Point(8, 709)
        Me.FirstPanel.Name = "FirstPanel"
        Me.FirstPanel.Size = New System.Drawing.Size(120, 60)
        '
        'BellPanel
        '
        Me.BellPanel.Controls.Add(Me.UseBellCheckBox)
        Me.BellPanel.Controls.Add(Me.EditBellButton)
        Me.BellPanel.Controls.Add(Me.BellOptionCheckBox)
        Me.BellPanel.Location = New System.Drawing.Point(8, 777)
        Me.BellPanel.Name = "BellPanel"
        Me.BellPanel.Size = New System.Drawing.Size(446, 60)
        '
        'UseBellCheckBox
        '
        Me.UseBellCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.UseBellCheckBox.Name = "UseBellCheckBox"
        Me.UseBellCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseBellCheckBox.Text = "Use Bell"
        '
        'EditBellButton
        '
        Me.EditBellButton.Location = New System.Drawing.Point(154, 8)
        Me.EditBellButton.Name = "EditBellButton"
        Me.EditBellButton.Size = New System.Drawing.Size(140, 24)
        Me.EditBellButton.Text = "Edit Bell"
        '
        'BellOptionCheckBox
        '
        Me.BellOptionCheckBox.Location = New System.Drawing.Point(300, 8)
        Me.BellOptionCheckBox.Name = "BellOptionCheckBox"
        Me.BellOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.BellOptionCheckBox.Text = "Bell Option"
        '
        'BellOptionPanel
        '
        Me.BellOptionPanel.Location = New System.Drawing.Point(8, 845)
        Me.BellOptionPanel.Name = "BellOptionPanel"
        Me.BellOptionPanel.Size = New System.Drawing.Size(120, 60)
        '
        'PileNameColumn
        '
        Me.PileNameColumn.Name = "PileNameColumn"
        Me.PileNameColumn.HeaderText = "Pile Name Column"
        '
        'PileDepthColumn
        '
        Me.PileDepthColumn.Name = "PileDepthColumn"
        Me.PileDepthColumn.HeaderText = "Pile Depth Column"
        '
        'PileLoadColumn
        '
        Me.PileLoadColumn.Name = "PileLoadColumn"
        Me.PileLoadColumn.HeaderText = "Pile Load Column"
        '
        'SettingsTabPage
        '
        Me.SettingsTabPage.Controls.Add(Me.CorrelationPicker3)
        Me.SettingsTabPage.Controls.Add(Me.ValueGrid)
        Me.SettingsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTabPage.Name = "SettingsTabPage"
        Me.SettingsTabPage.Size = New System.Drawing.Size(434, 480)
        Me.SettingsTabPage.AutoScroll = True
        Me.SettingsTabPage.Text = "Settings"
        '
        'CorrelationPicker3
        '
        Me.CorrelationPicker3.Location = New System.Drawing.Point(8, 8)
        Me.CorrelationPicker3.Name = "CorrelationPicker3"
        Me.CorrelationPicker3.Size = New System.Drawing.Size(420, 300)
        '
        'ValueGrid
        '
        Me.ValueGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GridNameColumn, Me.GridDepthColumn, Me.GridLoadColumn})
        Me.ValueGrid.Location = New System.Drawing.Point(8, 312)
        Me.ValueGrid.Name = "ValueGrid"
        Me.ValueGrid.Size = New System.Drawing.Size(420, 160)
        '
        'GridNameColumn
        '
        Me.GridNameColumn.Name = "GridNameColumn"
        Me.GridNameColumn.HeaderText = "Grid Name Column"
        '
        'GridDepthColumn
        '
        Me.GridDepthColumn.Name = "GridDepthColumn"
        Me.GridDepthColumn.HeaderText = "Grid Depth Column"
        '
        'GridLoadColumn
        '
        Me.GridLoadColumn.Name = "GridLoadColumn"
        Me.GridLoadColumn.HeaderText = "Grid Load Column"
        '
        'TableTabPage
        '
        Me.TableTabPage.Controls.Add(Me.TableGroup)
        Me.TableTabPage.Controls.Add(Me.ResultGroup)
        Me.TableTabPage.Controls.Add(Me.PlateXmlGroup)
        Me.TableTabPage.Controls.Add(Me.PostTensioningGroup)
        Me.TableTabPage.Controls.Add(Me.LoadGroup2)
        Me.TableTabPage.Controls.Add(Me.ResultsGroup2)
        Me.TableTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TableTabPage.Name = "TableTabPage"
        Me.TableTabPage.Size = New System.Drawing.Size(770, 968)
        Me.TableTabPage.AutoScroll = True
        Me.TableTabPage.Text = "Table"
        '
        'TableGroup
        '
        Me.TableGroup.Controls.Add(Me.TableHeadingLabel)
        Me.TableGroup.Controls.Add(Me.TableUnitLabel)
        Me.TableGroup.Controls.Add(Me.TableNoteLabel)
        Me.TableGroup.Location = New System.Drawing.Point(8, 8)
        Me.TableGroup.Name = "TableGroup"
        Me.TableGroup.Size = New System.Drawing.Size(446, 60)
        Me.TableGroup.Text = "Table"
        '
        'TableHeadingLabel
        '
        Me.TableHeadingLabel.Location = New System.Drawing.Point(8, 20)
        Me.TableHeadingLabel.Name = "TableHeadingLabel"
        Me.TableHeadingLabel.Size = New System.Drawing.Size(140, 24)
        '
        'TableUnitLabel
        '
        Me.TableUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.TableUnitLabel.Name = "TableUnitLabel"
        Me.TableUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.TableUnitLabel.Text = "Table Unit"
        '
        'TableNoteLabel
        '
        Me.TableNoteLabel.Location = New System.Drawing.Point(300, 20)
        Me.TableNoteLabel.Name = "TableNoteLabel"
        Me.TableNoteLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ResultGroup
        '
        Me.ResultGroup.Controls.Add(Me.ResultPanel2)
        Me.ResultGroup.Location = New System.Drawing.Point(8, 76)
        Me.ResultGroup.Name = "ResultGroup"
        Me.ResultGroup.Size = New System.Drawing.Size(754, 316)
        Me.ResultGroup.Text = "Result"
        '
        'ResultPanel2
        '
        Me.ResultPanel2.Controls.Add(Me.ResultTitleLabel)
        Me.ResultPanel2.Controls.Add(Me.ResultValueLabel)
        Me.ResultPanel2.Controls.Add(Me.ResultUnitLabel)
        Me.ResultPanel2.Controls.Add(Me.ResultNoteLabel)
        Me.ResultPanel2.Controls.Add(Me.SummaryLabel)
        Me.ResultPanel2.Controls.Add(Me.SummaryValueLabel)
        Me.ResultPanel2.Controls.Add(Me.SummaryUnitLabel)
        Me.ResultPanel2.Controls.Add(Me.SummaryNoteLabel)
        Me.ResultPanel2.Controls.Add(Me.CapacityLabel2)
        Me.ResultPanel2.Controls.Add(Me.CapacityValueLabel)
        Me.ResultPanel2.Controls.Add(Me.CapacityUnitLabel2)
        Me.ResultPanel2.Controls.Add(Me.CapacityNoteLabel)
        Me.ResultPanel2.Controls.Add(Me.ToleranceLabel)
        Me.ResultPanel2.Controls.Add(Me.ToleranceValueLabel)
        Me.ResultPanel2.Controls.Add(Me.ToleranceUnitLabel)
        Me.ResultPanel2.Controls.Add(Me.ToleranceNoteLabel)
        Me.ResultPanel2.Controls.Add(Me.FactorLabel)
        Me.ResultPanel2.Controls.Add(Me.FactorValueLabel)
        Me.ResultPanel2.Controls.Add(Me.FactorUnitLabel)
        Me.ResultPanel2.Controls.Add(Me.TitleLabel2)
        Me.ResultPanel2.Controls.Add(Me.SubtitleLabel)
        Me.ResultPanel2.Controls.Add(Me.PlateXmlGrid)
        Me.ResultPanel2.Location = New System.Drawing.Point(8, 20)
        Me.ResultPanel2.Name = "ResultPanel2"
        Me.ResultPanel2.Size = New System.Drawing.Size(738, 288)
        '
        'ResultTitleLabel
        '
        Me.ResultTitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.ResultTitleLabel.Name = "ResultTitleLabel"
        Me.ResultTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResultTitleLabel.Text = "Result Title"
        '
        'ResultValueLabel
        '
        Me.ResultValueLabel.Location = New System.Drawing.Point(154, 8)
        Me.ResultValueLabel.Name = "ResultValueLabel"
        Me.ResultValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ResultUnitLabel
        '
        Me.ResultUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.ResultUnitLabel.Name = "ResultUnitLabel"
        Me.ResultUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ResultNoteLabel
        '
        Me.ResultNoteLabel.Location = New System.Drawing.Point(446, 8)
        Me.ResultNoteLabel.Name = "ResultNoteLabel"
        Me.ResultNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResultNoteLabel.Text = "Result Note"
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Location = New System.Drawing.Point(592, 8)
        Me.SummaryLabel.Name = "SummaryLabel"
        Me.SummaryLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SummaryValueLabel
        '
        Me.SummaryValueLabel.Location = New System.Drawing.Point(8, 36)
        Me.SummaryValueLabel.Name = "SummaryValueLabel"
        Me.SummaryValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SummaryUnitLabel
        '
        Me.SummaryUnitLabel.Location = New System.Drawing.Point(154, 36)
        Me.SummaryUnitLabel.Name = "SummaryUnitLabel"
        Me.SummaryUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SummaryNoteLabel
        '
        Me.SummaryNoteLabel.Location = New System.Drawing.Point(300, 36)
        Me.SummaryNoteLabel.Name = "SummaryNoteLabel"
        Me.SummaryNoteLabel.Size = New System.Drawing.Size(140, 24)
        '
        'CapacityLabel2
        '
        Me.CapacityLabel2.Location = New System.Drawing.Point(446, 36)
        Me.CapacityLabel2.Name = "CapacityLabel2"
        Me.CapacityLabel2.Size = New System.Drawing.Size(140, 24)
        Me.CapacityLabel2.Text = "Capacity 2"
        '
        'CapacityValueLabel
        '
        Me.CapacityValueLabel.Location = New System.Drawing.Point(592, 36)
        Me.CapacityValueLabel.Name = "CapacityValueLabel"
        Me.CapacityValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.CapacityValueLabel.Text = "Capacity Value"
        '
        'CapacityUnitLabel2
        '
        Me.CapacityUnitLabel2.Location = New System.Drawing.Point(8, 64)
        Me.CapacityUnitLabel2.Name = "CapacityUnitLabel2"
        Me.CapacityUnitLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'CapacityNoteLabel
        '
        Me.CapacityNoteLabel.Location = New System.Drawing.Point(154, 64)
        Me.CapacityNoteLabel.Name = "CapacityNoteLabel"
        Me.CapacityNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.CapacityNoteLabel.Text = "Capacity Note"
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.Location = New System.Drawing.Point(300, 64)
        Me.ToleranceLabel.Name = "ToleranceLabel"
        Me.ToleranceLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ToleranceValueLabel
        '
        Me.ToleranceValueLabel.Location = New System.Drawing.Point(446, 64)
        Me.ToleranceValueLabel.Name = "ToleranceValueLabel"
        Me.ToleranceValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ToleranceUnitLabel
        '
        Me.ToleranceUnitLabel.Location = New System.Drawing.Point(592, 64)
        Me.ToleranceUnitLabel.Name = "ToleranceUnitLabel"
        Me.ToleranceUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ToleranceNoteLabel
        '
        Me.ToleranceNoteLabel.Location = New System.Drawing.Point(8, 92)
        Me.ToleranceNoteLabel.Name = "ToleranceNoteLabel"
        Me.ToleranceNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.ToleranceNoteLabel.Text = "Tolerance Note"
        '
        'FactorLabel
        '
        Me.FactorLabel.Location = New System.Drawing.Point(154, 92)
        Me.FactorLabel.Name = "FactorLabel"
        Me.FactorLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorLabel.Text = "Factor"
        '
        'FactorValueLabel
        '
        Me.FactorValueLabel.Location = New System.Drawing.Point(300, 92)
        Me.FactorValueLabel.Name = "FactorValueLabel"
        Me.FactorValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorValueLabel.Text = "Factor Value"
        '
        'FactorUnitLabel
        '
        Me.FactorUnitLabel.Location = New System.Drawing.Point(446, 92)
        Me.FactorUnitLabel.Name = "FactorUnitLabel"
        Me.FactorUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorUnitLabel.Text = "Factor Unit"
        '
        'TitleLabel2
        '
        Me.TitleLabel2.Location = New System.Drawing.Point(592, 92)
        Me.TitleLabel2.Name = "TitleLabel2"
        Me.TitleLabel2.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel2.Text = "Title 2"
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.Location = New System.Drawing.Point(8, 120)
        Me.SubtitleLabel.Name = "SubtitleLabel"
        Me.SubtitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.SubtitleLabel.Text = "Subtitle"
        '
        'PlateXmlGrid
        '
        Me.PlateXmlGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PlateXmlButtonColumn})
        Me.PlateXmlGrid.Location = New System.Drawing.Point(154, 120)
        Me.PlateXmlGrid.Name = "PlateXmlGrid"
        Me.PlateXmlGrid.Size = New System.Drawing.Size(420, 160)
        '
        'PlateXmlButtonColumn
        '
        Me.PlateXmlButtonColumn.Name = "PlateXmlButtonColumn"
        Me.PlateXmlButtonColumn.HeaderText = "Plate Xml Button Column"
        '
        'PlateXmlGroup
        '
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel01)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel02)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel03)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel04)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel05)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel06)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel07)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel08)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel09)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel10)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel11)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel12)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel13)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel14)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel15)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel16)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel17)
        Me.PlateXmlGroup.Controls.Add(Me.PlateXmlLabel18)
        Me.PlateXmlGroup.Location = New System.Drawing.Point(8, 400)
        Me.PlateXmlGroup.Name = "PlateXmlGroup"
        Me.PlateXmlGroup.Size = New System.Drawing.Size(738, 136)
        Me.PlateXmlGroup.Text = "Plate Xml"
        '
        'PlateXmlLabel01
        '
        Me.PlateXmlLabel01.Location = New System.Drawing.Point(8, 20)
        Me.PlateXmlLabel01.Name = "PlateXmlLabel01"
        Me.PlateXmlLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel02
        '
        Me.PlateXmlLabel02.Location = New System.Drawing.Point(154, 20)
        Me.PlateXmlLabel02.Name = "PlateXmlLabel02"
        Me.PlateXmlLabel02.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel03
        '
        Me.PlateXmlLabel03.Location = New System.Drawing.Point(300, 20)
        Me.PlateXmlLabel03.Name = "PlateXmlLabel03"
        Me.PlateXmlLabel03.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel03.Text = "Plate Xml 03"
        '
        'PlateXmlLabel04
        '
        Me.PlateXmlLabel04.Location = New System.Drawing.Point(446, 20)
        Me.PlateXmlLabel04.Name = "PlateXmlLabel04"
        Me.PlateXmlLabel04.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel05
        '
        Me.PlateXmlLabel05.Location = New System.Drawing.Point(592, 20)
        Me.PlateXmlLabel05.Name = "PlateXmlLabel05"
        Me.PlateXmlLabel05.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel05.Text = "Plate Xml 05"
        '
        'PlateXmlLabel06
        '
        Me.PlateXmlLabel06.Location = New System.Drawing.Point(8, 48)
        Me.PlateXmlLabel06.Name = "PlateXmlLabel06"
        Me.PlateXmlLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel07
        '
        Me.PlateXmlLabel07.Location = New System.Drawing.Point(154, 48)
        Me.PlateXmlLabel07.Name = "PlateXmlLabel07"
        Me.PlateXmlLabel07.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel08
        '
        Me.PlateXmlLabel08.Location = New System.Drawing.Point(300, 48)
        Me.PlateXmlLabel08.Name = "PlateXmlLabel08"
        Me.PlateXmlLabel08.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel09
        '
        Me.PlateXmlLabel09.Location = New System.Drawing.Point(446, 48)
        Me.PlateXmlLabel09.Name = "PlateXmlLabel09"
        Me.PlateXmlLabel09.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel09.Text = "Plate Xml 09"
        '
        'PlateXmlLabel10
        '
        Me.PlateXmlLabel10.Location = New System.Drawing.Point(592, 48)
        Me.PlateXmlLabel10.Name = "PlateXmlLabel10"
        Me.PlateXmlLabel10.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel11
        '
        Me.PlateXmlLabel11.Location = New System.Drawing.Point(8, 76)
        Me.PlateXmlLabel11.Name = "PlateXmlLabel11"
        Me.PlateXmlLabel11.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel12
        '
        Me.PlateXmlLabel12.Location = New System.Drawing.Point(154, 76)
        Me.PlateXmlLabel12.Name = "PlateXmlLabel12"
        Me.PlateXmlLabel12.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel12.Text = "Plate Xml 12"
        '
        'PlateXmlLabel13
        '
        Me.PlateXmlLabel13.Location = New System.Drawing.Point(300, 76)
        Me.PlateXmlLabel13.Name = "PlateXmlLabel13"
        Me.PlateXmlLabel13.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel14
        '
        Me.PlateXmlLabel14.Location = New System.Drawing.Point(446, 76)
        Me.PlateXmlLabel14.Name = "PlateXmlLabel14"
        Me.PlateXmlLabel14.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel14.Text = "Plate Xml 14"
        '
        'PlateXmlLabel15
        '
        Me.PlateXmlLabel15.Location = New System.Drawing.Point(592, 76)
        Me.PlateXmlLabel15.Name = "PlateXmlLabel15"
        Me.PlateXmlLabel15.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel16
        '
        Me.PlateXmlLabel16.Location = New System.Drawing.Point(8, 104)
        Me.PlateXmlLabel16.Name = "PlateXmlLabel16"
        Me.PlateXmlLabel16.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel17
        '
        Me.PlateXmlLabel17.Location = New System.Drawing.Point(154, 104)
        Me.PlateXmlLabel17.Name = "PlateXmlLabel17"
        Me.PlateXmlLabel17.Size = New System.Drawing.Size(140, 24)
        '
        'PlateXmlLabel18
        '
        Me.PlateXmlLabel18.Location = New System.Drawing.Point(300, 104)
        Me.PlateXmlLabel18.Name = "PlateXmlLabel18"
        Me.PlateXmlLabel18.Size = New System.Drawing.Size(140, 24)
        Me.PlateXmlLabel18.Text = "Plate Xml 18"
        '
        'PostTensioningGroup
        '
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel01)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel02)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel03)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel04)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel05)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel06)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel07)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel08)
        Me.PostTensioningGroup.Controls.Add(Me.PostTensioningLabel09)
        Me.PostTensioningGroup.Location = New System.Drawing.Point(8, 544)
        Me.PostTensioningGroup.Name = "PostTensioningGroup"
        Me.PostTensioningGroup.Size = New System.Drawing.Size(738, 80)
        Me.PostTensioningGroup.Text = "Post Tensioning"
        '
        'PostTensioningLabel01
        '
        Me.PostTensioningLabel01.Location = New System.Drawing.Point(8, 20)
        Me.PostTensioningLabel01.Name = "PostTensioningLabel01"
        Me.PostTensioningLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningLabel02
        '
        Me.PostTensioningLabel02.Location = New System.Drawing.Point(154, 20)
        Me.PostTensioningLabel02.Name = "PostTensioningLabel02"
        Me.PostTensioningLabel02.Size = New System.Drawing.Size(140, 24)
        Me.PostTensioningLabel02.Text = "Post Tensioning 02"
        '
        'PostTensioningLabel03
        '
        Me.PostTensioningLabel03.Location = New System.Drawing.Point(300, 20)
        Me.PostTensioningLabel03.Name = "PostTensioningLabel03"
        Me.PostTensioningLabel03.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningLabel04
        '
        Me.PostTensioningLabel04.Location = New System.Drawing.Point(446, 20)
        Me.PostTensioningLabel04.Name = "PostTensioningLabel04"
        Me.PostTensioningLabel04.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningLabel05
        '
        Me.PostTensioningLabel05.Location = New System.Drawing.Point(592, 20)
        Me.PostTensioningLabel05.Name = "PostTensioningLabel05"
        Me.PostTensioningLabel05.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningLabel06
        '
        Me.PostTensioningLabel06.Location = New System.Drawing.Point(8, 48)
        Me.PostTensioningLabel06.Name = "PostTensioningLabel06"
        Me.PostTensioningLabel06.Size = New System.Drawing.Size(140, 24)
        Me.PostTensioningLabel06.Text = "Post Tensioning 06"
        '
        'PostTensioningLabel07
        '
        Me.PostTensioningLabel07.Location = New System.Drawing.Point(154, 48)
        Me.PostTensioningLabel07.Name = "PostTensioningLabel07"
        Me.PostTensioningLabel07.Size = New System.Drawing.Size(140, 24)
        Me.PostTensioningLabel07.Text = "Post Tensioning 07"
        '
        'PostTensioningLabel08
        '
        Me.PostTensioningLabel08.Location = New System.Drawing.Point(300, 48)
        Me.PostTensioningLabel08.Name = "PostTensioningLabel08"
        Me.PostTensioningLabel08.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningLabel09
        '
        Me.PostTensioningLabel09.Location = New System.Drawing.Point(446, 48)
        Me.PostTensioningLabel09.Name = "PostTensioningLabel09"
        Me.PostTensioningLabel09.Size = New System.Drawing.Size(140, 24)
        Me.PostTensioningLabel09.Text = "Post Tensioning 09"
        '
        'LoadGroup2
        '
        Me.LoadGroup2.Controls.Add(Me.LoadLabel01)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel02)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel03)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel04)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel05)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel06)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel07)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel08)
        Me.LoadGroup2.Controls.Add(Me.LoadLabel09)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel01)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel02)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel03)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel04)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel05)
        Me.LoadGroup2.Controls.Add(Me.SoilLabel06)
        Me.LoadGroup2.Controls.Add(Me.PostTensioningCheckBox)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel01)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel02)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel03)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel04)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel05)
        Me.LoadGroup2.Controls.Add(Me.SettingsLabel06)
        Me.LoadGroup2.Controls.Add(Me.IncludePostTensioningCheckBox)
        Me.LoadGroup2.Controls.Add(Me.ResultsLabel01)
        Me.LoadGroup2.Controls.Add(Me.ResultsLabel02)
        Me.LoadGroup2.Controls.Add(Me.PostTensioningTextBox)
        Me.LoadGroup2.Controls.Add(Me.ResultsLabel03)
        Me.LoadGroup2.Location = New System.Drawing.Point(8, 632)
        Me.LoadGroup2.Name = "LoadGroup2"
        Me.LoadGroup2.Size = New System.Drawing.Size(738, 192)
        Me.LoadGroup2.Text = "Load 2"
        '
        'LoadLabel01
        '
        Me.LoadLabel01.Location = New System.Drawing.Point(8, 20)
        Me.LoadLabel01.Name = "LoadLabel01"
        Me.LoadLabel01.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel01.Text = "Load 01"
        '
        'LoadLabel02
        '
        Me.LoadLabel02.Location = New System.Drawing.Point(154, 20)
        Me.LoadLabel02.Name = "LoadLabel02"
        Me.LoadLabel02.Size = New System.Drawing.Size(140, 24)
        '
        'LoadLabel03
        '
        Me.LoadLabel03.Location = New System.Drawing.Point(300, 20)
        Me.LoadLabel03.Name = "LoadLabel03"
        Me.LoadLabel03.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel03.Text = "Load 03"
        '
        'LoadLabel04
        '
        Me.LoadLabel04.Location = New System.Drawing.Point(446, 20)
        Me.LoadLabel04.Name = "LoadLabel04"
        Me.LoadLabel04.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel04.Text = "Load 04"
        '
        'LoadLabel05
        '
        Me.LoadLabel05.Location = New System.Drawing.Point(592, 20)
        Me.LoadLabel05.Name = "LoadLabel05"
        Me.LoadLabel05.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel05.Text = "Load 05"
        '
        'LoadLabel06
        '
        Me.LoadLabel06.Location = New System.Drawing.Point(8, 48)
        Me.LoadLabel06.Name = "LoadLabel06"
        Me.LoadLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'LoadLabel07
        '
        Me.LoadLabel07.Location = New System.Drawing.Point(154, 48)
        Me.LoadLabel07.Name = "LoadLabel07"
        Me.LoadLabel07.Size = New System.Drawing.Size(140, 24)
        '
        'LoadLabel08
        '
        Me.LoadLabel08.Location = New System.Drawing.Point(300, 48)
        Me.LoadLabel08.Name = "LoadLabel08"
        Me.LoadLabel08.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel08.Text = "Load 08"
        '
        'LoadLabel09
        '
        Me.LoadLabel09.Location = New System.Drawing.Point(446, 48)
        Me.LoadLabel09.Name = "LoadLabel09"
        Me.LoadLabel09.Size = New System.Drawing.Size(140, 24)
        '
        'SoilLabel01
        '
        Me.SoilLabel01.Location = New System.Drawing.Point(592, 48)
        Me.SoilLabel01.Name = "SoilLabel01"
        Me.SoilLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'SoilLabel02
        '
        Me.SoilLabel02.Location = New System.Drawing.Point(8, 76)
        Me.SoilLabel02.Name = "SoilLabel02"
        Me.SoilLabel02.Size = New System.Drawing.Size(140, 24)
        Me.SoilLabel02.Text = "Soil 02"
        '
        'SoilLabel03
        '
        Me.SoilLabel03.Location = New System.Drawing.Point(154, 76)
        Me.SoilLabel03.Name = "SoilLabel03"
        Me.SoilLabel03.Size = New System.Drawing.Size(140, 24)
        '
        'SoilLabel04
        '
        Me.SoilLabel04.Location = New System.Drawing.Point(300, 76)
        Me.SoilLabel04.Name = "SoilLabel04"
        Me.SoilLabel04.Size = New System.Drawing.Size(140, 24)
        Me.SoilLabel04.Text = "Soil 04"
        '
        'SoilLabel05
        '
        Me.SoilLabel05.Location = New System.Drawing.Point(446, 76)
        Me.SoilLabel05.Name = "SoilLabel05"
        Me.SoilLabel05.Size = New System.Drawing.Size(140, 24)
        '
        'SoilLabel06
        '
        Me.SoilLabel06.Location = New System.Drawing.Point(592, 76)
        Me.SoilLabel06.Name = "SoilLabel06"
        Me.SoilLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'PostTensioningCheckBox
        '
        Me.PostTensioningCheckBox.Location = New System.Drawing.Point(8, 104)
        Me.PostTensioningCheckBox.Name = "PostTensioningCheckBox"
        Me.PostTensioningCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.PostTensioningCheckBox.Text = "Post Tensioning"
        '
        'SettingsLabel01
        '
        Me.SettingsLabel01.Location = New System.Drawing.Point(154, 104)
        Me.SettingsLabel01.Name = "SettingsLabel01"
        Me.SettingsLabel01.Size = New System.Drawing.Size(140, 24)
        Me.SettingsLabel01.Text = "Settings 01"
        '
        'SettingsLabel02
        '
        Me.SettingsLabel02.Location = New System.Drawing.Point(300, 104)
        Me.SettingsLabel02.Name = "SettingsLabel02"
        Me.SettingsLabel02.Size = New System.Drawing.Size(140, 24)
        '
        'SettingsLabel03
        '
        Me.SettingsLabel03.Location = New System.Drawing.Point(446, 104)
        Me.SettingsLabel03.Name = "SettingsLabel03"
        Me.SettingsLabel03.Size = New System.Drawing.Size(140, 24)
        Me.SettingsLabel03.Text = "Settings 03"
        '
        'SettingsLabel04
        '
        Me.SettingsLabel04.Location = New System.Drawing.Point(592, 104)
        Me.SettingsLabel04.Name = "SettingsLabel04"
        Me.SettingsLabel04.Size = New System.Drawing.Size(140, 24)
        '
        'SettingsLabel05
        '
        Me.SettingsLabel05.Location = New System.Drawing.Point(8, 132)
        Me.SettingsLabel05.Name = "SettingsLabel05"
        Me.SettingsLabel05.Size = New System.Drawing.Size(140, 24)
        '
        'SettingsLabel06
        '
        Me.SettingsLabel06.Location = New System.Drawing.Point(154, 132)
        Me.SettingsLabel06.Name = "SettingsLabel06"
        Me.SettingsLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'IncludePostTensioningCheckBox
        '
        Me.IncludePostTensioningCheckBox.Location = New System.Drawing.Point(300, 132)
        Me.IncludePostTensioningCheckBox.Name = "IncludePostTensioningCheckBox"
        Me.IncludePostTensioningCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.IncludePostTensioningCheckBox.Text = "Include Post Tensioning"
        '
        'ResultsLabel01
        '
        Me.ResultsLabel01.Location = New System.Drawing.Point(446, 132)
        Me.ResultsLabel01.Name = "ResultsLabel01"
        Me.ResultsLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'ResultsLabel02
        '
        Me.ResultsLabel02.Location = New System.Drawing.Point(592, 132)
        Me.ResultsLabel02.Name = "ResultsLabel02"
        Me.ResultsLabel02.Size = New System.Drawing.Size(140, 24)
        Me.ResultsLabel02.Text = "Results 02"
        '
        'PostTensioningTextBox
        '
        Me.PostTensioningTextBox.Location = New System.Drawing.Point(8, 160)
        Me.PostTensioningTextBox.Name = "PostTensioningTextBox"
        Me.PostTensioningTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ResultsLabel03
        '
        Me.ResultsLabel03.Location = New System.Drawing.Point(154, 160)
        Me.ResultsLabel03.Name = "ResultsLabel03"
        Me.ResultsLabel03.Size = New System.Drawing.Size(140, 24)
        Me.ResultsLabel03.Text = "Results 03"
        '
        'ResultsGroup2
        '
        Me.ResultsGroup2.Controls.Add(Me.ResultsLabel04)
        Me.ResultsGroup2.Controls.Add(Me.TemplateResultsComboBox)
        Me.ResultsGroup2.Controls.Add(Me.TemplatePictureBox)
        Me.ResultsGroup2.Controls.Add(Me.TemplateLabel)
        Me.ResultsGroup2.Controls.Add(Me.TemplateComboBox)
        Me.ResultsGroup2.Location = New System.Drawing.Point(8, 832)
        Me.ResultsGroup2.Name = "ResultsGroup2"
        Me.ResultsGroup2.Size = New System.Drawing.Size(718, 128)
        Me.ResultsGroup2.Text = "Results 2"
        '
        'ResultsLabel04
        '
        Me.ResultsLabel04.Location = New System.Drawing.Point(8, 20)
        Me.ResultsLabel04.Name = "ResultsLabel04"
        Me.ResultsLabel04.Size = New System.Drawing.Size(140, 24)
        Me.ResultsLabel04.Text = "Results 04"
        '
        'TemplateResultsComboBox
        '
        Me.TemplateResultsComboBox.Location = New System.Drawing.Point(154, 20)
        Me.TemplateResultsComboBox.Name = "TemplateResultsComboBox"
        Me.TemplateResultsComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'TemplatePictureBox
        '
        Me.TemplatePictureBox.Location = New System.Drawing.Point(300, 20)
        Me.TemplatePictureBox.Name = "TemplatePictureBox"
        Me.TemplatePictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'TemplateLabel
        '
        Me.TemplateLabel.Location = New System.Drawing.Point(426, 20)
        Me.TemplateLabel.Name = "TemplateLabel"
        Me.TemplateLabel.Size = New System.Drawing.Size(140, 24)
        Me.TemplateLabel.Text = "Template"
        '
        'TemplateComboBox
        '
        Me.TemplateComboBox.Location = New System.Drawing.Point(572, 20)
        Me.TemplateComboBox.Name = "TemplateComboBox"
        Me.TemplateComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'TemplateTabPage
        '
        Me.TemplateTabPage.Controls.Add(Me.ScGroup)
        Me.TemplateTabPage.Controls.Add(Me.LeftGroup)
        Me.TemplateTabPage.Controls.Add(Me.MainPanel2)
        Me.TemplateTabPage.Controls.Add(Me.OptionsPanel)
        Me.TemplateTabPage.Controls.Add(Me.MainTabControl)
        Me.TemplateTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TemplateTabPage.Name = "TemplateTabPage"
        Me.TemplateTabPage.Size = New System.Drawing.Size(794, 1910)
        Me.TemplateTabPage.AutoScroll = True
        Me.TemplateTabPage.Text = "Template"
        '
        'ScGroup
        '
        Me.ScGroup.Controls.Add(Me.ScGrid)
        Me.ScGroup.Location = New System.Drawing.Point(8, 8)
        Me.ScGroup.Name = "ScGroup"
        Me.ScGroup.Size = New System.Drawing.Size(434, 188)
        Me.ScGroup.Text = "Sc"
        '
        'ScGrid
        '
        Me.ScGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LayerDepthColumn, Me.LayerSoilColumn, Me.LayerButtonColumn, Me.LayerCheckColumn, Me.LayerThicknessColumn, Me.LayerTypeColumn, Me.LayerActionColumn, Me.LayerSelectColumn})
        Me.ScGrid.Location = New System.Drawing.Point(8, 20)
        Me.ScGrid.Name = "ScGrid"
        Me.ScGrid.Size = New System.Drawing.Size(420, 160)
        '
        'LeftGroup
        '
        Me.LeftGroup.Controls.Add(Me.CenterGroup)
        Me.LeftGroup.Location = New System.Drawing.Point(8, 204)
        Me.LeftGroup.Name = "LeftGroup"
        Me.LeftGroup.Size = New System.Drawing.Size(332, 116)
        Me.LeftGroup.Text = "Left"
        '
        'CenterGroup
        '
        Me.CenterGroup.Controls.Add(Me.RightGroup)
        Me.CenterGroup.Location = New System.Drawing.Point(8, 20)
        Me.CenterGroup.Name = "CenterGroup"
        Me.CenterGroup.Size = New System.Drawing.Size(316, 88)
        Me.CenterGroup.Text = "Center"
        '
        'RightGroup
        '
        Me.RightGroup.Controls.Add(Me.InfoLabel)
        Me.RightGroup.Controls.Add(Me.InfoTextBox)
        Me.RightGroup.Location = New System.Drawing.Point(8, 20)
        Me.RightGroup.Name = "RightGroup"
        Me.RightGroup.Size = New System.Drawing.Size(300, 60)
        Me.RightGroup.Text = "Right"
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(8, 20)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabel.Text = "Info"
        '
        'InfoTextBox
        '
        Me.InfoTextBox.Location = New System.Drawing.Point(154, 20)
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.InfoTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ValidationErrors
        '
        '
        'MainPanel2
        '
        Me.MainPanel2.Controls.Add(Me.TitleLabel)
        Me.MainPanel2.Controls.Add(Me.OkButton)
        Me.MainPanel2.Controls.Add(Me.CancelButton2)
        Me.MainPanel2.Controls.Add(Me.ShowCalcsButton)
        Me.MainPanel2.Location = New System.Drawing.Point(8, 328)
        Me.MainPanel2.Name = "MainPanel2"
        Me.MainPanel2.Size = New System.Drawing.Size(592, 60)
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel.Text = "Title"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(154, 8)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        Me.OkButton.Text = "Ok"
        '
        'CancelButton2
        '
        Me.CancelButton2.Location = New System.Drawing.Point(300, 8)
        Me.CancelButton2.Name = "CancelButton2"
        Me.CancelButton2.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton2.Text = "Cancel 2"
        '
        'SoilContextMenu
        '
        Me.SoilContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerySoftSoilMenuItem, Me.SoilOptionTwoMenuItem, Me.SoilOptionThreeMenuItem, Me.SoilOptionFourMenuItem})
        Me.SoilContextMenu.Name = "SoilContextMenu"
        '
        'VerySoftSoilMenuItem
        '
        Me.VerySoftSoilMenuItem.Name = "VerySoftSoilMenuItem"
        Me.VerySoftSoilMenuItem.Text = "Very Soft Soil"
        '
        'SoilOptionTwoMenuItem
        '
        Me.SoilOptionTwoMenuItem.Name = "SoilOptionTwoMenuItem"
        Me.SoilOptionTwoMenuItem.Text = "Soil Option Two"
        '
        'SoilOptionThreeMenuItem
        '
        Me.SoilOptionThreeMenuItem.Name = "SoilOptionThreeMenuItem"
        Me.SoilOptionThreeMenuItem.Text = "Soil Option Three"
        '
        'SoilOptionFourMenuItem
        '
        Me.SoilOptionFourMenuItem.Name = "SoilOptionFourMenuItem"
        Me.SoilOptionFourMenuItem.Text = "Soil Option Four"
        '
        'CantileverContextMenu
        '
        Me.CantileverContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CantileverMenuItem, Me.CantileverOptionTwoMenuItem, Me.CantileverOptionThreeMenuItem, Me.CantileverOptionFourMenuItem})
        Me.CantileverContextMenu.Name = "CantileverContextMenu"
        '
        'CantileverMenuItem
        '
        Me.CantileverMenuItem.Name = "CantileverMenuItem"
        Me.CantileverMenuItem.Text = "Cantilever"
        '
        'CantileverOptionTwoMenuItem
        '
        Me.CantileverOptionTwoMenuItem.Name = "CantileverOptionTwoMenuItem"
        Me.CantileverOptionTwoMenuItem.Text = "Cantilever Option Two"
        '
        'CantileverOptionThreeMenuItem
        '
        Me.CantileverOptionThreeMenuItem.Name = "CantileverOptionThreeMenuItem"
        Me.CantileverOptionThreeMenuItem.Text = "Cantilever Option Three"
        '
        'CantileverOptionFourMenuItem
        '
        Me.CantileverOptionFourMenuItem.Name = "CantileverOptionFourMenuItem"
        Me.CantileverOptionFourMenuItem.Text = "Cantilever Option Four"
        '
        'ShowCalcsButton
        '
        Me.ShowCalcsButton.Location = New System.Drawing.Point(446, 8)
        Me.ShowCalcsButton.Name = "ShowCalcsButton"
        Me.ShowCalcsButton.Size = New System.Drawing.Size(140, 24)
        Me.ShowCalcsButton.Text = "Show Calcs"
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.GroutOptionCheckBox)
        Me.OptionsPanel.Location = New System.Drawing.Point(8, 396)
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(154, 60)
        '
        'GroutOptionCheckBox
        '
        Me.GroutOptionCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.GroutOptionCheckBox.Name = "GroutOptionCheckBox"
        Me.GroutOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.GroutOptionCheckBox.Text = "Grout Option"
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.MainTabPage)
        Me.MainTabControl.Location = New System.Drawing.Point(8, 464)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.Size = New System.Drawing.Size(778, 1438)
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.SoilGroupBox)
        Me.MainTabPage.Controls.Add(Me.PileGroupBox)
        Me.MainTabPage.Controls.Add(Me.ResultGroupBox)
        Me.MainTabPage.Controls.Add(Me.OptionGroupBox)
        Me.MainTabPage.Controls.Add(Me.ResultPanel)
        Me.MainTabPage.Controls.Add(Me.GroutGroupBox)
        Me.MainTabPage.Controls.Add(Me.AngleGroupBox)
        Me.MainTabPage.Controls.Add(Me.OffsetGroupBox)
        Me.MainTabPage.Controls.Add(Me.InputGroup)
        Me.MainTabPage.Controls.Add(Me.LoadGroup3)
        Me.MainTabPage.Controls.Add(Me.LayerGroup)
        Me.MainTabPage.Controls.Add(Me.ConcretePanel)
        Me.MainTabPage.Controls.Add(Me.ButtonPanel)
        Me.MainTabPage.Controls.Add(Me.FooterPanel)
        Me.MainTabPage.Location = New System.Drawing.Point(4, 22)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Size = New System.Drawing.Size(770, 1408)
        Me.MainTabPage.AutoScroll = True
        Me.MainTabPage.Text = "Main"
        '
        'SoilGroupBox
        '
        Me.SoilGroupBox.Controls.Add(Me.ShaftGroupBox)
        Me.SoilGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.SoilGroupBox.Name = "SoilGroupBox"
        Me.SoilGroupBox.Size = New System.Drawing.Size(166, 184)
        Me.SoilGroupBox.Text = "Soil"
        '
        'ShaftGroupBox
        '
        Me.ShaftGroupBox.Controls.Add(Me.LoadGroupBox)
        Me.ShaftGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.ShaftGroupBox.Name = "ShaftGroupBox"
        Me.ShaftGroupBox.Size = New System.Drawing.Size(150, 156)
        Me.ShaftGroupBox.Text = "Shaft"
        '
        'LoadGroupBox
        '
        Me.LoadGroupBox.Controls.Add(Me.SectionPictureBox)
        Me.LoadGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.LoadGroupBox.Name = "LoadGroupBox"
        Me.LoadGroupBox.Size = New System.Drawing.Size(134, 128)
        Me.LoadGroupBox.Text = "Load"
        '
        'SectionPictureBox
        '
        Me.SectionPictureBox.Location = New System.Drawing.Point(8, 20)
        Me.SectionPictureBox.Name = "SectionPictureBox"
        Me.SectionPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'PileGroupBox
        '
        Me.PileGroupBox.Controls.Add(Me.PilePictureBox)
        Me.PileGroupBox.Location = New System.Drawing.Point(8, 200)
        Me.PileGroupBox.Name = "PileGroupBox"
        Me.PileGroupBox.Size = New System.Drawing.Size(134, 128)
        Me.PileGroupBox.Text = "Pile"
        '
        'PilePictureBox
        '
        Me.PilePictureBox.Location = New System.Drawing.Point(8, 20)
        Me.PilePictureBox.Name = "PilePictureBox"
        Me.PilePictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'ResultGroupBox
        '
        Me.ResultGroupBox.Controls.Add(Me.DetailGroupBox)
        Me.ResultGroupBox.Location = New System.Drawing.Point(8, 336)
        Me.ResultGroupBox.Name = "ResultGroupBox"
        Me.ResultGroupBox.Size = New System.Drawing.Size(316, 88)
        Me.ResultGroupBox.Text = "Result"
        '
        'DetailGroupBox
        '
        Me.DetailGroupBox.Controls.Add(Me.PileTypeComboBox)
        Me.DetailGroupBox.Controls.Add(Me.ShaftOptionCheckBox)
        Me.DetailGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.DetailGroupBox.Name = "DetailGroupBox"
        Me.DetailGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.DetailGroupBox.Text = "Detail"
        '
        'PileTypeComboBox
        '
        Me.PileTypeComboBox.Location = New System.Drawing.Point(8, 20)
        Me.PileTypeComboBox.Name = "PileTypeComboBox"
        Me.PileTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ShaftOptionCheckBox
        '
        Me.ShaftOptionCheckBox.Location = New System.Drawing.Point(154, 20)
        Me.ShaftOptionCheckBox.Name = "ShaftOptionCheckBox"
        Me.ShaftOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ShaftOptionCheckBox.Text = "Shaft Option"
        '
        'OptionGroupBox
        '
        Me.OptionGroupBox.Controls.Add(Me.InputPanel)
        Me.OptionGroupBox.Location = New System.Drawing.Point(8, 432)
        Me.OptionGroupBox.Name = "OptionGroupBox"
        Me.OptionGroupBox.Size = New System.Drawing.Size(136, 88)
        Me.OptionGroupBox.Text = "Option"
        '
        'InputPanel
        '
        Me.InputPanel.Location = New System.Drawing.Point(8, 20)
        Me.InputPanel.Name = "InputPanel"
        Me.InputPanel.Size = New System.Drawing.Size(120, 60)
        '
        'ResultPanel
        '
        Me.ResultPanel.Controls.Add(Me.DepthLabel)
        Me.ResultPanel.Controls.Add(Me.DiameterLabel)
        Me.ResultPanel.Controls.Add(Me.ShaftGroutOffsetTextBox)
        Me.ResultPanel.Controls.Add(Me.ShaftGroutLimitLengthCheckBox)
        Me.ResultPanel.Controls.Add(Me.DgroutLabel)
        Me.ResultPanel.Controls.Add(Me.DgroutBox)
        Me.ResultPanel.Controls.Add(Me.DgroutUnitLabel)
        Me.ResultPanel.Controls.Add(Me.ShaftIsGroutedCheckBox)
        Me.ResultPanel.Location = New System.Drawing.Point(8, 528)
        Me.ResultPanel.Name = "ResultPanel"
        Me.ResultPanel.Size = New System.Drawing.Size(738, 68)
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(8, 8)
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthLabel.Text = "Depth"
        '
        'DiameterLabel
        '
        Me.DiameterLabel.Location = New System.Drawing.Point(154, 8)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ShaftGroutOffsetTextBox
        '
        Me.ShaftGroutOffsetTextBox.Location = New System.Drawing.Point(300, 8)
        Me.ShaftGroutOffsetTextBox.Name = "ShaftGroutOffsetTextBox"
        Me.ShaftGroutOffsetTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ShaftGroutLimitLengthCheckBox
        '
        Me.ShaftGroutLimitLengthCheckBox.Location = New System.Drawing.Point(446, 8)
        Me.ShaftGroutLimitLengthCheckBox.Name = "ShaftGroutLimitLengthCheckBox"
        Me.ShaftGroutLimitLengthCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ShaftGroutLimitLengthCheckBox.Text = "Shaft Grout Limit Length"
        '
        'DgroutLabel
        '
        Me.DgroutLabel.Location = New System.Drawing.Point(592, 8)
        Me.DgroutLabel.Name = "DgroutLabel"
        Me.DgroutLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DgroutBox
        '
        Me.DgroutBox.Location = New System.Drawing.Point(8, 36)
        Me.DgroutBox.Name = "DgroutBox"
        Me.DgroutBox.Size = New System.Drawing.Size(140, 24)
        '
        'DgroutUnitLabel
        '
        Me.DgroutUnitLabel.Location = New System.Drawing.Point(154, 36)
        Me.DgroutUnitLabel.Name = "DgroutUnitLabel"
        Me.DgroutUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.DgroutUnitLabel.Text = "Dgrout Unit"
        '
        'ShaftIsGroutedCheckBox
        '
        Me.ShaftIsGroutedCheckBox.Location = New System.Drawing.Point(300, 36)
        Me.ShaftIsGroutedCheckBox.Name = "ShaftIsGroutedCheckBox"
        Me.ShaftIsGroutedCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ShaftIsGroutedCheckBox.Text = "Shaft Is Grouted"
        '
        'GroutGroupBox
        '
        Me.GroutGroupBox.Controls.Add(Me.LengthGroupBox)
        Me.GroutGroupBox.Location = New System.Drawing.Point(8, 604)
        Me.GroutGroupBox.Name = "GroutGroupBox"
        Me.GroutGroupBox.Size = New System.Drawing.Size(462, 88)
        Me.GroutGroupBox.Text = "Grout"
        '
        'LengthGroupBox
        '
        Me.LengthGroupBox.Controls.Add(Me.AngleLabel)
        Me.LengthGroupBox.Controls.Add(Me.AngleTextBox)
        Me.LengthGroupBox.Controls.Add(Me.AngleUnitLabel)
        Me.LengthGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.LengthGroupBox.Name = "LengthGroupBox"
        Me.LengthGroupBox.Size = New System.Drawing.Size(446, 60)
        Me.LengthGroupBox.Text = "Length"
        '
        'AngleLabel
        '
        Me.AngleLabel.Location = New System.Drawing.Point(8, 20)
        Me.AngleLabel.Name = "AngleLabel"
        Me.AngleLabel.Size = New System.Drawing.Size(140, 24)
        Me.AngleLabel.Text = "Angle"
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(154, 20)
        Me.AngleTextBox.Name = "AngleTextBox"
        Me.AngleTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'AngleUnitLabel
        '
        Me.AngleUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.AngleUnitLabel.Name = "AngleUnitLabel"
        Me.AngleUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.AngleUnitLabel.Text = "Angle Unit"
        '
        'AngleGroupBox
        '
        Me.AngleGroupBox.Controls.Add(Me.XLabel)
        Me.AngleGroupBox.Controls.Add(Me.YLabel)
        Me.AngleGroupBox.Controls.Add(Me.ZLabel)
        Me.AngleGroupBox.Controls.Add(Me.XTextBox)
        Me.AngleGroupBox.Controls.Add(Me.XUnitLabel)
        Me.AngleGroupBox.Controls.Add(Me.ZTextBox)
        Me.AngleGroupBox.Location = New System.Drawing.Point(8, 700)
        Me.AngleGroupBox.Name = "AngleGroupBox"
        Me.AngleGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.AngleGroupBox.Text = "Angle"
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(8, 20)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(140, 24)
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(154, 20)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(300, 20)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(140, 24)
        Me.ZLabel.Text = "Z"
        '
        'XTextBox
        '
        Me.XTextBox.Location = New System.Drawing.Point(446, 20)
        Me.XTextBox.Name = "XTextBox"
        Me.XTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'XUnitLabel
        '
        Me.XUnitLabel.Location = New System.Drawing.Point(592, 20)
        Me.XUnitLabel.Name = "XUnitLabel"
        Me.XUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.XUnitLabel.Text = "XUnit"
        '
        'ZTextBox
        '
        Me.ZTextBox.Location = New System.Drawing.Point(8, 48)
        Me.ZTextBox.Name = "ZTextBox"
        Me.ZTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'OffsetGroupBox
        '
        Me.OffsetGroupBox.Controls.Add(Me.LoadInputGroupBox)
        Me.OffsetGroupBox.Location = New System.Drawing.Point(8, 788)
        Me.OffsetGroupBox.Name = "OffsetGroupBox"
        Me.OffsetGroupBox.Size = New System.Drawing.Size(754, 108)
        Me.OffsetGroupBox.Text = "Offset"
        '
        'LoadInputGroupBox
        '
        Me.LoadInputGroupBox.Controls.Add(Me.LoadLabel)
        Me.LoadInputGroupBox.Controls.Add(Me.FreeLengthTextBox)
        Me.LoadInputGroupBox.Controls.Add(Me.FreeLengthUnitLabel)
        Me.LoadInputGroupBox.Controls.Add(Me.ExternalLengthLabel)
        Me.LoadInputGroupBox.Controls.Add(Me.ExternalLengthUnitLabel)
        Me.LoadInputGroupBox.Controls.Add(Me.TitleLabel3)
        Me.LoadInputGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.LoadInputGroupBox.Name = "LoadInputGroupBox"
        Me.LoadInputGroupBox.Size = New System.Drawing.Size(738, 80)
        '
        'LoadLabel
        '
        Me.LoadLabel.Location = New System.Drawing.Point(8, 20)
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FreeLengthTextBox
        '
        Me.FreeLengthTextBox.Location = New System.Drawing.Point(154, 20)
        Me.FreeLengthTextBox.Name = "FreeLengthTextBox"
        Me.FreeLengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FreeLengthUnitLabel
        '
        Me.FreeLengthUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.FreeLengthUnitLabel.Name = "FreeLengthUnitLabel"
        Me.FreeLengthUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.FreeLengthUnitLabel.Text = "Free Length Unit"
        '
        'ExternalLengthLabel
        '
        Me.ExternalLengthLabel.Location = New System.Drawing.Point(446, 20)
        Me.ExternalLengthLabel.Name = "ExternalLengthLabel"
        Me.ExternalLengthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ExternalLengthUnitLabel
        '
        Me.ExternalLengthUnitLabel.Location = New System.Drawing.Point(592, 20)
        Me.ExternalLengthUnitLabel.Name = "ExternalLengthUnitLabel"
        Me.ExternalLengthUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'TitleLabel3
        '
        Me.TitleLabel3.Location = New System.Drawing.Point(8, 48)
        Me.TitleLabel3.Name = "TitleLabel3"
        Me.TitleLabel3.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel3.Text = "Title 3"
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.DiameterLabel2)
        Me.InputGroup.Controls.Add(Me.LengthLabel)
        Me.InputGroup.Controls.Add(Me.EmbedmentLabel)
        Me.InputGroup.Controls.Add(Me.PileXTextBox)
        Me.InputGroup.Controls.Add(Me.UnitLabel)
        Me.InputGroup.Controls.Add(Me.PileZTextBox)
        Me.InputGroup.Location = New System.Drawing.Point(8, 904)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(738, 80)
        Me.InputGroup.Text = "Input"
        '
        'DiameterLabel2
        '
        Me.DiameterLabel2.Location = New System.Drawing.Point(8, 20)
        Me.DiameterLabel2.Name = "DiameterLabel2"
        Me.DiameterLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'LengthLabel
        '
        Me.LengthLabel.Location = New System.Drawing.Point(154, 20)
        Me.LengthLabel.Name = "LengthLabel"
        Me.LengthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'EmbedmentLabel
        '
        Me.EmbedmentLabel.Location = New System.Drawing.Point(300, 20)
        Me.EmbedmentLabel.Name = "EmbedmentLabel"
        Me.EmbedmentLabel.Size = New System.Drawing.Size(140, 24)
        Me.EmbedmentLabel.Text = "Embedment"
        '
        'PileXTextBox
        '
        Me.PileXTextBox.Location = New System.Drawing.Point(446, 20)
        Me.PileXTextBox.Name = "PileXTextBox"
        Me.PileXTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(592, 20)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.UnitLabel.Text = "Unit"
        '
        'PileZTextBox
        '
        Me.PileZTextBox.Location = New System.Drawing.Point(8, 48)
        Me.PileZTextBox.Name = "PileZTextBox"
        Me.PileZTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LoadGroup3
        '
        Me.LoadGroup3.Controls.Add(Me.LoadLabel2)
        Me.LoadGroup3.Controls.Add(Me.MomentLabel)
        Me.LoadGroup3.Controls.Add(Me.MomentTextBox)
        Me.LoadGroup3.Location = New System.Drawing.Point(8, 992)
        Me.LoadGroup3.Name = "LoadGroup3"
        Me.LoadGroup3.Size = New System.Drawing.Size(446, 60)
        Me.LoadGroup3.Text = "Load 3"
        '
        'LoadLabel2
        '
        Me.LoadLabel2.Location = New System.Drawing.Point(8, 20)
        Me.LoadLabel2.Name = "LoadLabel2"
        Me.LoadLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'MomentLabel
        '
        Me.MomentLabel.Location = New System.Drawing.Point(154, 20)
        Me.MomentLabel.Name = "MomentLabel"
        Me.MomentLabel.Size = New System.Drawing.Size(140, 24)
        Me.MomentLabel.Text = "Moment"
        '
        'MomentTextBox
        '
        Me.MomentTextBox.Location = New System.Drawing.Point(300, 20)
        Me.MomentTextBox.Name = "MomentTextBox"
        Me.MomentTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LayerGroup
        '
        Me.LayerGroup.Controls.Add(Me.FinishGroup)
        Me.LayerGroup.Location = New System.Drawing.Point(8, 1060)
        Me.LayerGroup.Name = "LayerGroup"
        Me.LayerGroup.Size = New System.Drawing.Size(754, 136)
        Me.LayerGroup.Text = "Layer"
        '
        'LayerDepthColumn
        '
        Me.LayerDepthColumn.Name = "LayerDepthColumn"
        Me.LayerDepthColumn.HeaderText = "Layer Depth Column"
        '
        'LayerSoilColumn
        '
        Me.LayerSoilColumn.Name = "LayerSoilColumn"
        Me.LayerSoilColumn.HeaderText = "Layer Soil Column"
        '
        'LayerButtonColumn
        '
        Me.LayerButtonColumn.Name = "LayerButtonColumn"
        Me.LayerButtonColumn.HeaderText = "Layer Button Column"
        '
        'LayerCheckColumn
        '
        Me.LayerCheckColumn.Name = "LayerCheckColumn"
        Me.LayerCheckColumn.HeaderText = "Layer Check Column"
        '
        'LayerThicknessColumn
        '
        Me.LayerThicknessColumn.Name = "LayerThicknessColumn"
        Me.LayerThicknessColumn.HeaderText = "Layer Thickness Column"
        '
        'LayerTypeColumn
        '
        Me.LayerTypeColumn.Name = "LayerTypeColumn"
        Me.LayerTypeColumn.HeaderText = "Layer Type Column"
        '
        'LayerActionColumn
        '
        Me.LayerActionColumn.Name = "LayerActionColumn"
        Me.LayerActionColumn.HeaderText = "Layer Action Column"
        '
        'LayerSelectColumn
        '
        Me.LayerSelectColumn.Name = "LayerSelectColumn"
        Me.LayerSelectColumn.HeaderText = "Layer Select Column"
        '
        'FinishGroup
        '
        Me.FinishGroup.Controls.Add(Me.FinishLabel)
        Me.FinishGroup.Controls.Add(Me.FinishUnitLabel)
        Me.FinishGroup.Controls.Add(Me.FinishTextBox)
        Me.FinishGroup.Controls.Add(Me.FinishButton)
        Me.FinishGroup.Controls.Add(Me.DeepFoundationTypeComboBox)
        Me.FinishGroup.Controls.Add(Me.FhwaTipLabel)
        Me.FinishGroup.Controls.Add(Me.FhwaTipTreatmentBox)
        Me.FinishGroup.Controls.Add(Me.DriveLabel)
        Me.FinishGroup.Controls.Add(Me.DriveSequenceBox)
        Me.FinishGroup.Controls.Add(Me.DriveLabel2)
        Me.FinishGroup.Controls.Add(Me.DriveSequence2Box)
        Me.FinishGroup.Location = New System.Drawing.Point(8, 20)
        Me.FinishGroup.Name = "FinishGroup"
        Me.FinishGroup.Size = New System.Drawing.Size(738, 108)
        Me.FinishGroup.Text = "Finish"
        '
        'FinishLabel
        '
        Me.FinishLabel.Location = New System.Drawing.Point(8, 20)
        Me.FinishLabel.Name = "FinishLabel"
        Me.FinishLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FinishUnitLabel
        '
        Me.FinishUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.FinishUnitLabel.Name = "FinishUnitLabel"
        Me.FinishUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.FinishUnitLabel.Text = "Finish Unit"
        '
        'FinishTextBox
        '
        Me.FinishTextBox.Location = New System.Drawing.Point(300, 20)
        Me.FinishTextBox.Name = "FinishTextBox"
        Me.FinishTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FinishButton
        '
        Me.FinishButton.Location = New System.Drawing.Point(446, 20)
        Me.FinishButton.Name = "FinishButton"
        Me.FinishButton.Size = New System.Drawing.Size(140, 24)
        Me.FinishButton.Text = "Finish"
        '
        'DeepFoundationTypeComboBox
        '
        Me.DeepFoundationTypeComboBox.Location = New System.Drawing.Point(592, 20)
        Me.DeepFoundationTypeComboBox.Name = "DeepFoundationTypeComboBox"
        Me.DeepFoundationTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'FhwaTipLabel
        '
        Me.FhwaTipLabel.Location = New System.Drawing.Point(8, 48)
        Me.FhwaTipLabel.Name = "FhwaTipLabel"
        Me.FhwaTipLabel.Size = New System.Drawing.Size(140, 24)
        Me.FhwaTipLabel.Text = "Fhwa Tip"
        '
        'FhwaTipTreatmentBox
        '
        Me.FhwaTipTreatmentBox.Location = New System.Drawing.Point(154, 48)
        Me.FhwaTipTreatmentBox.Name = "FhwaTipTreatmentBox"
        Me.FhwaTipTreatmentBox.Size = New System.Drawing.Size(140, 24)
        '
        'DriveLabel
        '
        Me.DriveLabel.Location = New System.Drawing.Point(300, 48)
        Me.DriveLabel.Name = "DriveLabel"
        Me.DriveLabel.Size = New System.Drawing.Size(140, 24)
        Me.DriveLabel.Text = "Drive"
        '
        'DriveSequenceBox
        '
        Me.DriveSequenceBox.Location = New System.Drawing.Point(446, 48)
        Me.DriveSequenceBox.Name = "DriveSequenceBox"
        Me.DriveSequenceBox.Size = New System.Drawing.Size(140, 24)
        '
        'DriveLabel2
        '
        Me.DriveLabel2.Location = New System.Drawing.Point(592, 48)
        Me.DriveLabel2.Name = "DriveLabel2"
        Me.DriveLabel2.Size = New System.Drawing.Size(140, 24)
        Me.DriveLabel2.Text = "Drive 2"
        '
        'DriveSequence2Box
        '
        Me.DriveSequence2Box.Location = New System.Drawing.Point(8, 76)
        Me.DriveSequence2Box.Name = "DriveSequence2Box"
        Me.DriveSequence2Box.Size = New System.Drawing.Size(140, 24)
        '
        'ConcretePanel
        '
        Me.ConcretePanel.Controls.Add(Me.ConcretePlacementBox)
        Me.ConcretePanel.Controls.Add(Me.BottomLabel)
        Me.ConcretePanel.Controls.Add(Me.BottomCleanOutBox)
        Me.ConcretePanel.Controls.Add(Me.BottomLabel2)
        Me.ConcretePanel.Controls.Add(Me.BottomBox)
        Me.ConcretePanel.Location = New System.Drawing.Point(8, 1204)
        Me.ConcretePanel.Name = "ConcretePanel"
        Me.ConcretePanel.Size = New System.Drawing.Size(738, 60)
        '
        'ConcretePlacementBox
        '
        Me.ConcretePlacementBox.Location = New System.Drawing.Point(8, 8)
        Me.ConcretePlacementBox.Name = "ConcretePlacementBox"
        Me.ConcretePlacementBox.Size = New System.Drawing.Size(140, 24)
        '
        'BottomLabel
        '
        Me.BottomLabel.Location = New System.Drawing.Point(154, 8)
        Me.BottomLabel.Name = "BottomLabel"
        Me.BottomLabel.Size = New System.Drawing.Size(140, 24)
        Me.BottomLabel.Text = "Bottom"
        '
        'BottomCleanOutBox
        '
        Me.BottomCleanOutBox.Location = New System.Drawing.Point(300, 8)
        Me.BottomCleanOutBox.Name = "BottomCleanOutBox"
        Me.BottomCleanOutBox.Size = New System.Drawing.Size(140, 24)
        '
        'BottomLabel2
        '
        Me.BottomLabel2.Location = New System.Drawing.Point(446, 8)
        Me.BottomLabel2.Name = "BottomLabel2"
        Me.BottomLabel2.Size = New System.Drawing.Size(140, 24)
        Me.BottomLabel2.Text = "Bottom 2"
        '
        'BottomBox
        '
        Me.BottomBox.Location = New System.Drawing.Point(592, 8)
        Me.BottomBox.Name = "BottomBox"
        Me.BottomBox.Size = New System.Drawing.Size(140, 24)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Location = New System.Drawing.Point(8, 1272)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(120, 60)
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.ExtraBox)
        Me.FooterPanel.Controls.Add(Me.ExtraLabel)
        Me.FooterPanel.Controls.Add(Me.ExternalLengthTextBox)
        Me.FooterPanel.Controls.Add(Me.TXT_LuH)
        Me.FooterPanel.Controls.Add(Me.TXT_LuV)
        Me.FooterPanel.Location = New System.Drawing.Point(8, 1340)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(738, 60)
        '
        'ExtraBox
        '
        Me.ExtraBox.Location = New System.Drawing.Point(8, 8)
        Me.ExtraBox.Name = "ExtraBox"
        Me.ExtraBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExtraLabel
        '
        Me.ExtraLabel.Location = New System.Drawing.Point(154, 8)
        Me.ExtraLabel.Name = "ExtraLabel"
        Me.ExtraLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExtraLabel.Text = "Extra"
        '
        'ExternalLengthTextBox
        '
        Me.ExternalLengthTextBox.Location = New System.Drawing.Point(300, 8)
        Me.ExternalLengthTextBox.Name = "ExternalLengthTextBox"
        Me.ExternalLengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_LuH
        '
        Me.TXT_LuH.Location = New System.Drawing.Point(446, 8)
        Me.TXT_LuH.Name = "TXT_LuH"
        Me.TXT_LuH.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_LuV
        '
        Me.TXT_LuV.Location = New System.Drawing.Point(592, 8)
        Me.TXT_LuV.Name = "TXT_LuV"
        Me.TXT_LuV.Size = New System.Drawing.Size(140, 24)
        Me.SectionComboBox.Items.AddRange(New Object() {"1", "2", "3"})
        Me.ProtectTypeComboBox.Items.AddRange(New Object() {"1"})
        Me.ResultsGrid.Columns.Add("Column4", "")
        Me.SecondCorrelationGrid.ColumnCount = 4
        Me.CellGrid.Columns.Add("Column4", "")
        Me.ValueGrid.Columns.Add("Column4", "")
        Me.PileTypeComboBox.Items.AddRange(New Object() {"1", "2"})
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CorrelationGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondCorrelationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CellGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScaleSlider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValueGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlateXmlGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TemplatePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PilePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'FRM_HelicalPileSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(834, 700)
        Me.Controls.Add(Me.FixedLengthLabel)
        Me.Controls.Add(Me.FixedLengthTextBox)
        Me.Controls.Add(Me.FreeLengthLabel)
        Me.Controls.Add(Me.FreeLengthTextBox2)
        Me.Controls.Add(Me.LengthGroupBox2)
        Me.Controls.Add(Me.IndexGroupBox)
        Me.Controls.Add(Me.MainTabControl2)
        Me.Name = "FRM_HelicalPileSupport"
        Me.FooterPanel.ResumeLayout(False)
        Me.ConcretePanel.ResumeLayout(False)
        Me.FinishGroup.ResumeLayout(False)
        Me.LayerGroup.ResumeLayout(False)
        Me.LoadGroup3.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.LoadInputGroupBox.ResumeLayout(False)
        Me.OffsetGroupBox.ResumeLayout(False)
        Me.AngleGroupBox.ResumeLayout(False)
        Me.LengthGroupBox.ResumeLayout(False)
        Me.GroutGroupBox.ResumeLayout(False)
        Me.ResultPanel.ResumeLayout(False)
        Me.OptionGroupBox.ResumeLayout(False)
        Me.DetailGroupBox.ResumeLayout(False)
        Me.ResultGroupBox.ResumeLayout(False)
        Me.PileGroupBox.ResumeLayout(False)
        Me.LoadGroupBox.ResumeLayout(False)
        Me.ShaftGroupBox.ResumeLayout(False)
        Me.SoilGroupBox.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.MainPanel2.ResumeLayout(False)
        Me.RightGroup.ResumeLayout(False)
        Me.CenterGroup.ResumeLayout(False)
        Me.LeftGroup.ResumeLayout(False)
        Me.ScGroup.ResumeLayout(False)
        Me.TemplateTabPage.ResumeLayout(False)
        Me.ResultsGroup2.ResumeLayout(False)
        Me.LoadGroup2.ResumeLayout(False)
        Me.PostTensioningGroup.ResumeLayout(False)
        Me.PlateXmlGroup.ResumeLayout(False)
        Me.ResultPanel2.ResumeLayout(False)
        Me.ResultGroup.ResumeLayout(False)
        Me.TableGroup.ResumeLayout(False)
        Me.TableTabPage.ResumeLayout(False)
        Me.SettingsTabPage.ResumeLayout(False)
        Me.BellPanel.ResumeLayout(False)
        Me.ScalePanel2.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.LengthGroup.ResumeLayout(False)
        Me.ZoneGroup.ResumeLayout(False)
        Me.LoadGroup.ResumeLayout(False)
        Me.DimensionGroup.ResumeLayout(False)
        Me.SupportGroup2.ResumeLayout(False)
        Me.ThirdGroupBox.ResumeLayout(False)
        Me.SecondGroupBox.ResumeLayout(False)
        Me.FirstGroupBox.ResumeLayout(False)
        Me.SecondTabPage.ResumeLayout(False)
        Me.MainTabControl2.ResumeLayout(False)
        Me.SecondCorrelationTabPage.ResumeLayout(False)
        Me.CorrelationTabPage.ResumeLayout(False)
        Me.ResultsTabPage.ResumeLayout(False)
        Me.TypeGroupBox.ResumeLayout(False)
        Me.ProtectGroupBox.ResumeLayout(False)
        Me.PrestressGroupBox.ResumeLayout(False)
        Me.PrestressTabPage.ResumeLayout(False)
        Me.CorrosionGroupBox.ResumeLayout(False)
        Me.SectionGroupBox.ResumeLayout(False)
        Me.SectionTabPage.ResumeLayout(False)
        Me.IndexGroupBox.ResumeLayout(False)
        Me.LengthGroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
