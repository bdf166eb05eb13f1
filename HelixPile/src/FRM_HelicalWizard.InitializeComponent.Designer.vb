Partial Class FRM_HelicalWizard

    Friend WithEvents TorqueProfilesButton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.HeaderLabel = New Label()
        Me.EstimatePyCheckBox = New CheckBox()
        Me.CaptionLabel = New Label()
        Me.NoteLabel = New Label()
        Me.InputTextBox = New TextBox()
        Me.UnitLabel = New Label()
        Me.MainTabPage = New TabPage()
        Me.MainPanel2 = New Panel()
        Me.SecondaryTextBox = New TextBox()
        Me.SecondaryLabel = New Label()
        Me.TertiaryLabel = New Label()
        Me.QuaternaryLabel = New Label()
        Me.FirstGroupBox = New GroupBox()
        Me.ThirdTextBox = New TextBox()
        Me.FifthLabel = New Label()
        Me.SecondaryPanel = New Panel()
        Me.FourthTextBox = New TextBox()
        Me.SixthLabel = New Label()
        Me.SeventhLabel = New Label()
        Me.SecondGroupBox = New GroupBox()
        Me.FifthTextBox = New TextBox()
        Me.EighthLabel = New Label()
        Me.SixthTextBox = New TextBox()
        Me.NinthLabel = New Label()
        Me.TenthLabel = New Label()
        Me.EleventhLabel = New Label()
        Me.UserUnbracedCheckBox = New CheckBox()
        Me.TertiaryPanel = New Panel()
        Me.SoilContextMenu = New ContextMenuStrip()
        Me.VerySoftSoilLu20FtMenuItem = New ToolStripMenuItem()
        Me.VerySoftSoilMenuItemTwo = New ToolStripMenuItem()
        Me.VerySoftSoilMenuItemThree = New ToolStripMenuItem()
        Me.VerySoftSoilMenuItemFour = New ToolStripMenuItem()
        Me.ThirdGroupBox = New GroupBox()
        Me.FirstComboBox = New ComboBox()
        Me.FourthGroupBox = New GroupBox()
        Me.TwelfthLabel = New Label()
        Me.ThirteenthLabel = New Label()
        Me.ConeTypeCombo = New ComboBox()
        Me.FormulationCombo = New ComboBox()
        Me.ConsiderDisturbanceEffectsCheckBox = New CheckBox()
        Me.SecondTabPage = New TabPage()
        Me.TorqueCheckBox = New CheckBox()
        Me.QuaternaryPanel = New Panel()
        Me.FourteenthLabel = New Label()
        Me.ThirdTabPage = New TabPage()
        Me.FifthGroupBox = New GroupBox()
        Me.SecondCheckBox = New CheckBox()
        Me.FifteenthLabel = New Label()
        Me.CfaTypeCombo = New ComboBox()
        Me.VerySoftSoilMenuItemFive = New ToolStripMenuItem()
        Me.SixteenthLabel = New Label()
        Me.SeventeenthLabel = New Label()
        Me.EighteenthLabel = New Label()
        Me.NineteenthLabel = New Label()
        Me.TwentiethLabel = New Label()
        Me.FourthTabPage = New TabPage()
        Me.SixthGroupBox = New GroupBox()
        Me.ThirdCheckBox = New CheckBox()
        Me.TwentyFirstLabel = New Label()
        Me.TwentySecondLabel = New Label()
        Me.FifthPanel = New Panel()
        Me.SeventhGroupBox = New GroupBox()
        Me.TwentyThirdLabel = New Label()
        Me.FirstPictureBox = New PictureBox()
        Me.SecondPictureBox = New PictureBox()
        Me.PipeGroutedRadioButton = New RadioButton()
        Me.FifthTabPage = New TabPage()
        Me.EighthGroupBox = New GroupBox()
        Me.SeventhTextBox = New TextBox()
        Me.SixthPanel = New Panel()
        Me.DescriptionTextBox = New TextBox()
        Me.PileNameLabel = New Label()
        Me.PileNoteLabel = New Label()
        Me.SummaryPanel = New Panel()
        Me.SummaryLabel = New Label()
        Me.DiameterTextBox = New TextBox()
        Me.DiameterLabel = New Label()
        Me.LengthTextBox = New TextBox()
        Me.LengthLabel = New Label()
        Me.LoadLabel = New Label()
        Me.LoadGroupBox = New GroupBox()
        Me.LoadCheckBox1 = New CheckBox()
        Me.LoadCheckBox2 = New CheckBox()
        Me.LoadTextBox = New TextBox()
        Me.LoadUnitLabel = New Label()
        Me.LoadNoteLabel = New Label()
        Me.WizardTabControl = New TabControl()
        Me.FirstTabPage = New TabPage()
        Me.SecondTabPage2 = New TabPage()
        Me.HelixImageBox1 = New PictureBox()
        Me.HelixImageBox2 = New PictureBox()
        Me.HelixImageBox3 = New PictureBox()
        Me.HelixImageBox4 = New PictureBox()
        Me.HelixImageBox5 = New PictureBox()
        Me.HelixImageBox6 = New PictureBox()
        Me.HelixImageBox7 = New PictureBox()
        Me.HelixImageBox8 = New PictureBox()
        Me.DrivenHTypeRadio1 = New RadioButton()
        Me.DrivenHTypeRadio2 = New RadioButton()
        Me.HelixImageBox9 = New PictureBox()
        Me.DrivenHTypeRadio3 = New RadioButton()
        Me.DrivenHNoteLabel = New Label()
        Me.DrivenHTypeRadio4 = New RadioButton()
        Me.DrivenHTypeRadio5 = New RadioButton()
        Me.DrivenHTitleLabel = New Label()
        Me.DrivenHTypeRadio6 = New RadioButton()
        Me.DrivenHTypeRadio7 = New RadioButton()
        Me.DrivenHTypeRadio8 = New RadioButton()
        Me.DrivenHTypeRadio9 = New RadioButton()
        Me.HelicalTypeLabel = New Label()
        Me.HelicalTypeGroupBox = New GroupBox()
        Me.HelicalPileRadio1 = New RadioButton()
        Me.HelicalPileRadio2 = New RadioButton()
        Me.HelicalPilePanel = New Panel()
        Me.FixedLengthTextBox = New TextBox()
        Me.FixedLengthLabel = New Label()
        Me.FixedLengthUnitLabel = New Label()
        Me.FixedLengthPanel = New Panel()
        Me.FixedLengthNoteLabel = New Label()
        Me.FixedLengthTextBox2 = New TextBox()
        Me.FixedLengthNameLabel = New Label()
        Me.FixedLengthTextBox3 = New TextBox()
        Me.FixedLengthCaptionLabel = New Label()
        Me.FixedLengthHintLabel = New Label()
        Me.ResultGroupBox = New GroupBox()
        Me.ResultPanel = New Panel()
        Me.ResultTextBox = New TextBox()
        Me.ResultLabel1 = New Label()
        Me.ResultLabel2 = New Label()
        Me.ResultLabel3 = New Label()
        Me.ResultLabel4 = New Label()
        Me.MaterialComboBox1 = New ComboBox()
        Me.CmbConcreteGrade = New ComboBox()
        Me.MaterialLabel1 = New Label()
        Me.MaterialLabel2 = New Label()
        Me.MaterialPanel = New Panel()
        Me.MaterialLabel3 = New Label()
        Me.MaterialComboBox3 = New ComboBox()
        Me.CmbSteelGrade = New ComboBox()
        Me.MaterialLabel4 = New Label()
        Me.TitleLabel2 = New Label()
        Me.TitlePanel = New Panel()
        Me.CmbRebarGrade = New ComboBox()
        Me.PrimaryLabel = New Label()
        Me.SecondaryLabel2 = New Label()
        Me.TertiaryLabel2 = New Label()
        Me.QuaternaryLabel2 = New Label()
        Me.SecondaryPanel2 = New Panel()
        Me.ValueLabel = New Label()
        Me.TxtCover = New TextBox()
        Me.CmbRebarSize = New ComboBox()
        Me.TertiaryPanel2 = New Panel()
        Me.SecondaryTextBox2 = New TextBox()
        Me.NoteLabel2 = New Label()
        Me.DepthLabel2 = New Label()
        Me.WidthLabel = New Label()
        Me.WidthPanel = New Panel()
        Me.TxtLfix1 = New TextBox()
        Me.HeightLabel = New Label()
        Me.HeightUnitLabel = New Label()
        Me.OffsetLabel = New Label()
        Me.OffsetComboBox = New ComboBox()
        Me.ChkIsCfa = New CheckBox()
        Me.OptionCheckBox = New CheckBox()
        Me.DrivenHRadioButton = New RadioButton()
        Me.PreviewPictureBox = New PictureBox()
        Me.ContentPanel2 = New Panel()
        Me.FooterPanel = New Panel()
        Me.InputTextBox2 = New TextBox()
        Me.InputLabel = New Label()
        Me.RangeLabel = New Label()
        Me.RangeToLabel = New Label()
        Me.UnitComboBox = New ComboBox()
        Me.SpacingLabel = New Label()
        Me.SpacingUnitLabel = New Label()
        Me.SpacingTextBox = New TextBox()
        Me.CountLabel = New Label()
        Me.CountUnitLabel = New Label()
        Me.DrivenTRadioButton = New RadioButton()
        Me.SectionPictureBox = New PictureBox()
        Me.SectionPanel = New Panel()
        Me.DetailPanel = New Panel()
        Me.CmbTimberGrade = New ComboBox()
        Me.DetailTextBox = New TextBox()
        Me.DetailLabel = New Label()
        Me.DetailUnitLabel = New Label()
        Me.DetailNoteLabel = New Label()
        Me.CmbPipeSections = New ComboBox()
        Me.PipeSectionsLabel = New Label()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.MessageLabel = New Elegant.Ui.Label()
        Me.StatusLabel = New Elegant.Ui.Label()
        Me.HintLabel = New Elegant.Ui.Label()
        Me.DepthUpDown = New Elegant.Ui.NumericUpDown()
        Me.DepthUnitLabel2 = New Elegant.Ui.Label()
        Me.WidthUpDown = New Elegant.Ui.NumericUpDown()
        Me.ChanceButton = New Elegant.Ui.Button()
        Me.RamJackButton = New Elegant.Ui.Button()
        Me.MagnumButton = New Elegant.Ui.Button()
        Me.DataBaseButton = New Elegant.Ui.Button()
        Me.SectionButton = New Elegant.Ui.Button()
        Me.EditSoilTypesButton = New Elegant.Ui.Button()
        Me.SptButton = New Elegant.Ui.Button()
        Me.BoringsButton = New Elegant.Ui.Button()
        Me.CmbSpts = New Elegant.Ui.ComboBox()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.WizardTabs = New System.Windows.Forms.TabControl()
        Me.IntroPage = New System.Windows.Forms.TabPage()
        Me.DepthGroup = New System.Windows.Forms.GroupBox()
        Me.UserDepthRadio = New System.Windows.Forms.RadioButton()
        Me.AutoDepthRadio = New System.Windows.Forms.RadioButton()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.PipeTabPage = New System.Windows.Forms.TabPage()
        Me.PipeSettingsPanel = New System.Windows.Forms.Panel()
        Me.PipeNameTextBox = New System.Windows.Forms.TextBox()
        Me.PipeNameLabel = New System.Windows.Forms.Label()
        Me.PipeSizeLabel = New System.Windows.Forms.Label()
        Me.PipeDiagramPanel = New System.Windows.Forms.Panel()
        Me.PipeSquareImage = New System.Windows.Forms.PictureBox()
        Me.SquareGroutedImage = New System.Windows.Forms.PictureBox()
        Me.TypePipeImage = New System.Windows.Forms.PictureBox()
        Me.TypeSquareShaftImage = New System.Windows.Forms.PictureBox()
        Me.PipeSquareGroutedRadio = New System.Windows.Forms.RadioButton()
        Me.SquareGroutedRadio = New System.Windows.Forms.RadioButton()
        Me.TypePipeRadio = New System.Windows.Forms.RadioButton()
        Me.TypeSquareShaftRadio = New System.Windows.Forms.RadioButton()
        Me.CorrosionTabPage = New System.Windows.Forms.TabPage()
        Me.CorrosionGroup = New System.Windows.Forms.GroupBox()
        Me.PileSectionGroup = New System.Windows.Forms.GroupBox()
        Me.PileShapeGroup = New System.Windows.Forms.GroupBox()
        Me.PileSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.ExaminationTabPage = New System.Windows.Forms.TabPage()
        Me.ExaminationGroup = New System.Windows.Forms.GroupBox()
        Me.ExaminationTextBox = New System.Windows.Forms.TextBox()
        Me.ExaminationLabel = New System.Windows.Forms.Label()
        Me.ExaminationValueLabel = New System.Windows.Forms.Label()
        Me.ExaminationValueTextBox = New System.Windows.Forms.TextBox()
        Me.ExaminationUnitLabel = New System.Windows.Forms.Label()
        Me.ExaminationNoteLabel = New System.Windows.Forms.Label()
        Me.ExaminationStatusLabel = New System.Windows.Forms.Label()
        Me.ExaminationPanel = New System.Windows.Forms.Panel()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.DepthValueLabel = New System.Windows.Forms.Label()
        Me.DepthUnitLabel = New System.Windows.Forms.Label()
        Me.DepthNoteLabel = New System.Windows.Forms.Label()
        Me.DepthStatusLabel = New System.Windows.Forms.Label()
        Me.DepthHintLabel = New System.Windows.Forms.Label()
        Me.ShapeTabPage = New System.Windows.Forms.TabPage()
        Me.ShapeOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ShapePanel = New System.Windows.Forms.Panel()
        Me.ShapeDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.ShapeLabel = New System.Windows.Forms.Label()
        Me.ShapeValueLabel = New System.Windows.Forms.Label()
        Me.ShapeTextBox = New System.Windows.Forms.TextBox()
        Me.ProtectionGroup = New System.Windows.Forms.GroupBox()
        Me.ProtectTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ExamineCorrosionCheckBox = New System.Windows.Forms.CheckBox()
        Me.CodeGroup = New System.Windows.Forms.GroupBox()
        Me.CodeLabel = New System.Windows.Forms.Label()
        Me.CodeValueLabel = New System.Windows.Forms.Label()
        Me.CodeTextBox = New System.Windows.Forms.TextBox()
        Me.CodeComboBox = New System.Windows.Forms.ComboBox()
        Me.CodeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProtectionTabPage = New System.Windows.Forms.TabPage()
        Me.ProtectionOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ProtectionDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.CodeCombo = New System.Windows.Forms.ComboBox()
        Me.ProtectionTextBox = New System.Windows.Forms.TextBox()
        Me.ProtectionLabel = New System.Windows.Forms.Label()
        Me.ProtectionValueTextBox = New System.Windows.Forms.TextBox()
        Me.ProtectionValueLabel = New System.Windows.Forms.Label()
        Me.ProtectionPanel = New System.Windows.Forms.Panel()
        Me.ProtectionNoteTextBox = New System.Windows.Forms.TextBox()
        Me.ProtectionNoteLabel = New System.Windows.Forms.Label()
        Me.ProtectionNoteGroup = New System.Windows.Forms.GroupBox()
        Me.IncludeCorrosionCheck = New Elegant.Ui.CheckBox()
        Me.CorrosionTypeCombo = New Elegant.Ui.ComboBox()
        Me.ToolButton = New Elegant.Ui.Button()
        Me.DisturbFactorsButton = New Elegant.Ui.Button()
        Me.FactorCombo = New Elegant.Ui.ComboBox()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.CancelButton2 = New Elegant.Ui.Button()
        Me.ResetButton = New Elegant.Ui.Button()
        Me.CoefficientLabel = New Elegant.Ui.Label()
        Me.FirstValueBox = New Elegant.Ui.TextBox()
        Me.SecondValueBox = New Elegant.Ui.TextBox()
        Me.ThirdValueBox = New Elegant.Ui.TextBox()
        Me.RatioLabel = New Elegant.Ui.Label()
        Me.DepthLabel3 = New Elegant.Ui.Label()
        Me.DiameterLabel2 = New Elegant.Ui.Label()
        Me.PipeMaterialCombo = New Elegant.Ui.ComboBox()
        Me.DetailsPanel = New Panel()
        Me.DetailsTitleLabel = New Label()
        Me.DetailsTextBox = New TextBox()
        Me.DetailsUnitLabel = New Label()
        Me.DetailsNoteLabel = New Label()
        Me.DetailsValueLabel = New Label()
        Me.DetailsInputBox = New TextBox()
        Me.DetailsCaptionLabel = New Label()
        Me.DetailsHintLabel = New Label()
        Me.DetailsExtraBox = New TextBox()
        Me.DetailsExtraLabel = New Label()
        Me.ChkIsDd = New CheckBox()
        Me.DrilledPanel = New Panel()
        Me.DispersionPanel = New Panel()
        Me.DispersionLabel = New Label()
        Me.CmbCptList = New Elegant.Ui.ComboBox()
        Me.LayerLabel = New Label()
        Me.LayerUnitLabel = New Label()
        Me.FirstButton = New Elegant.Ui.Button()
        Me.LimitPanel = New Panel()
        Me.SecondButton = New Button()
        Me.ThirdButton = New Button()
        Me.ButtonPanel = New Panel()
        Me.TitleLabel3 = New Elegant.Ui.Label()
        Me.CmbSecond = New Elegant.Ui.ComboBox()
        Me.MainPanel3 = New Elegant.Ui.Panel()
        Me.MainTextBox = New Elegant.Ui.TextBox()
        Me.CmbBm = New Elegant.Ui.ComboBox()
        Me.LeftPanel = New Panel()
        Me.RightPanel = New Panel()
        Me.RightLabel = New Label()
        Me.CmbRiskBased = New ComboBox()
        Me.PanelLimitTension = New Panel()
        Me.RiskLabel = New Label()
        Me.RiskTextBox = New TextBox()
        Me.ChkLimitTension = New CheckBox()
        Me.PanelTexasCone = New Panel()
        Me.TensionLabel = New Label()
        Me.CmbTxCone = New Elegant.Ui.ComboBox()
        Me.IdealButton = New Elegant.Ui.Button()
        Me.IdealLabel = New Label()
        Me.ImportPipeButton = New Elegant.Ui.Button()
        Me.EditDcpButton = New Elegant.Ui.Button()
        Me.EditPanel = New Panel()
        Me.CmbDcp = New Elegant.Ui.ComboBox()
        Me.EditLabel = New Label()
        Me.EditUnitLabel = New Label()
        Me.EditCheck = New CheckBox()
        Me.OptionsGroup = New GroupBox()
        Me.OptionsLabel = New Label()
        Me.MapButton = New Elegant.Ui.Button()
        Me.MapTextBox = New Elegant.Ui.TextBox()
        Me.InfoLabelOne = New Elegant.Ui.Label()
        Me.GeneralInfoAoBox = New Elegant.Ui.TextBox()
        Me.InfoLabelTwo = New Elegant.Ui.Label()
        Me.GeneralInfoAmBox = New Elegant.Ui.TextBox()
        Me.InfoLabelThree = New Elegant.Ui.Label()
        Me.GeneralInfoApBox = New Elegant.Ui.TextBox()
        Me.InfoLabelFour = New Elegant.Ui.Label()
        Me.TorqueProfilesButton = New System.Windows.Forms.Button()
        Me.MainTabPage.SuspendLayout()
        Me.MainPanel2.SuspendLayout()
        Me.FirstGroupBox.SuspendLayout()
        Me.SecondaryPanel.SuspendLayout()
        Me.SecondGroupBox.SuspendLayout()
        Me.ThirdGroupBox.SuspendLayout()
        Me.FourthGroupBox.SuspendLayout()
        Me.SecondTabPage.SuspendLayout()
        Me.QuaternaryPanel.SuspendLayout()
        Me.ThirdTabPage.SuspendLayout()
        Me.FifthGroupBox.SuspendLayout()
        Me.FourthTabPage.SuspendLayout()
        Me.SixthGroupBox.SuspendLayout()
        Me.SeventhGroupBox.SuspendLayout()
        Me.FifthTabPage.SuspendLayout()
        Me.EighthGroupBox.SuspendLayout()
        Me.SixthPanel.SuspendLayout()
        Me.SummaryPanel.SuspendLayout()
        Me.LoadGroupBox.SuspendLayout()
        Me.WizardTabControl.SuspendLayout()
        Me.SecondTabPage2.SuspendLayout()
        Me.HelicalTypeGroupBox.SuspendLayout()
        Me.HelicalPilePanel.SuspendLayout()
        Me.FixedLengthPanel.SuspendLayout()
        Me.ResultGroupBox.SuspendLayout()
        Me.ResultPanel.SuspendLayout()
        Me.MaterialPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.SecondaryPanel2.SuspendLayout()
        Me.TertiaryPanel2.SuspendLayout()
        Me.WidthPanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.WizardTabs.SuspendLayout()
        Me.IntroPage.SuspendLayout()
        Me.DepthGroup.SuspendLayout()
        Me.PipeTabPage.SuspendLayout()
        Me.PipeSettingsPanel.SuspendLayout()
        Me.PipeDiagramPanel.SuspendLayout()
        Me.CorrosionTabPage.SuspendLayout()
        Me.CorrosionGroup.SuspendLayout()
        Me.PileSectionGroup.SuspendLayout()
        Me.PileShapeGroup.SuspendLayout()
        Me.ExaminationTabPage.SuspendLayout()
        Me.ExaminationGroup.SuspendLayout()
        Me.ExaminationPanel.SuspendLayout()
        Me.ShapeTabPage.SuspendLayout()
        Me.ShapeOptionsGroup.SuspendLayout()
        Me.ShapeDetailsGroup.SuspendLayout()
        Me.ProtectionGroup.SuspendLayout()
        Me.CodeGroup.SuspendLayout()
        Me.ProtectionTabPage.SuspendLayout()
        Me.ProtectionOptionsGroup.SuspendLayout()
        Me.ProtectionDetailsGroup.SuspendLayout()
        Me.ProtectionPanel.SuspendLayout()
        Me.ProtectionNoteGroup.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        Me.DispersionPanel.SuspendLayout()
        Me.LimitPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.MainPanel3.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.PanelLimitTension.SuspendLayout()
        Me.PanelTexasCone.SuspendLayout()
        Me.EditPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        CType(Me.FirstPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HelixImageBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DepthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WidthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PipeSquareImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SquareGroutedImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypePipeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TypeSquareShaftImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(8, 8)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel.Text = "Header"
        '
        'EstimatePyCheckBox
        '
        Me.EstimatePyCheckBox.Location = New System.Drawing.Point(154, 8)
        Me.EstimatePyCheckBox.Name = "EstimatePyCheckBox"
        Me.EstimatePyCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.EstimatePyCheckBox.Text = "Estimate Py"
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(300, 8)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel.Text = "Caption"
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(446, 8)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(140, 24)
        '
        'InputTextBox
        '
        Me.InputTextBox.Location = New System.Drawing.Point(592, 8)
        Me.InputTextBox.Name = "InputTextBox"
        Me.InputTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(8, 36)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.UnitLabel.Text = "Unit"
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.MainPanel2)
        Me.MainTabPage.Controls.Add(Me.FirstGroupBox)
        Me.MainTabPage.Controls.Add(Me.SecondaryPanel)
        Me.MainTabPage.Controls.Add(Me.SecondGroupBox)
        Me.MainTabPage.Controls.Add(Me.TertiaryPanel)
        Me.MainTabPage.Controls.Add(Me.ThirdGroupBox)
        Me.MainTabPage.Controls.Add(Me.FourthGroupBox)
        Me.MainTabPage.Location = New System.Drawing.Point(4, 22)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Size = New System.Drawing.Size(754, 504)
        Me.MainTabPage.AutoScroll = True
        Me.MainTabPage.Text = "Main"
        '
        'MainPanel2
        '
        Me.MainPanel2.Controls.Add(Me.SecondaryTextBox)
        Me.MainPanel2.Controls.Add(Me.SecondaryLabel)
        Me.MainPanel2.Controls.Add(Me.TertiaryLabel)
        Me.MainPanel2.Controls.Add(Me.QuaternaryLabel)
        Me.MainPanel2.Location = New System.Drawing.Point(8, 8)
        Me.MainPanel2.Name = "MainPanel2"
        Me.MainPanel2.Size = New System.Drawing.Size(592, 60)
        '
        'SecondaryTextBox
        '
        Me.SecondaryTextBox.Location = New System.Drawing.Point(8, 8)
        Me.SecondaryTextBox.Name = "SecondaryTextBox"
        Me.SecondaryTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondaryLabel
        '
        Me.SecondaryLabel.Location = New System.Drawing.Point(154, 8)
        Me.SecondaryLabel.Name = "SecondaryLabel"
        Me.SecondaryLabel.Size = New System.Drawing.Size(140, 24)
        '
        'TertiaryLabel
        '
        Me.TertiaryLabel.Location = New System.Drawing.Point(300, 8)
        Me.TertiaryLabel.Name = "TertiaryLabel"
        Me.TertiaryLabel.Size = New System.Drawing.Size(140, 24)
        Me.TertiaryLabel.Text = "Tertiary"
        '
        'QuaternaryLabel
        '
        Me.QuaternaryLabel.Location = New System.Drawing.Point(446, 8)
        Me.QuaternaryLabel.Name = "QuaternaryLabel"
        Me.QuaternaryLabel.Size = New System.Drawing.Size(140, 24)
        Me.QuaternaryLabel.Text = "Quaternary"
        '
        'FirstGroupBox
        '
        Me.FirstGroupBox.Controls.Add(Me.ThirdTextBox)
        Me.FirstGroupBox.Controls.Add(Me.FifthLabel)
        Me.FirstGroupBox.Location = New System.Drawing.Point(8, 76)
        Me.FirstGroupBox.Name = "FirstGroupBox"
        Me.FirstGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.FirstGroupBox.Text = "First"
        '
        'ThirdTextBox
        '
        Me.ThirdTextBox.Location = New System.Drawing.Point(8, 20)
        Me.ThirdTextBox.Name = "ThirdTextBox"
        Me.ThirdTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FifthLabel
        '
        Me.FifthLabel.Location = New System.Drawing.Point(154, 20)
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SecondaryPanel
        '
        Me.SecondaryPanel.Controls.Add(Me.FourthTextBox)
        Me.SecondaryPanel.Controls.Add(Me.SixthLabel)
        Me.SecondaryPanel.Controls.Add(Me.SeventhLabel)
        Me.SecondaryPanel.Location = New System.Drawing.Point(8, 144)
        Me.SecondaryPanel.Name = "SecondaryPanel"
        Me.SecondaryPanel.Size = New System.Drawing.Size(446, 60)
        '
        'FourthTextBox
        '
        Me.FourthTextBox.Location = New System.Drawing.Point(8, 8)
        Me.FourthTextBox.Name = "FourthTextBox"
        Me.FourthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SixthLabel
        '
        Me.SixthLabel.Location = New System.Drawing.Point(154, 8)
        Me.SixthLabel.Name = "SixthLabel"
        Me.SixthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SeventhLabel
        '
        Me.SeventhLabel.Location = New System.Drawing.Point(300, 8)
        Me.SeventhLabel.Name = "SeventhLabel"
        Me.SeventhLabel.Size = New System.Drawing.Size(140, 24)
        Me.SeventhLabel.Text = "Seventh"
        '
        'SecondGroupBox
        '
        Me.SecondGroupBox.Controls.Add(Me.FifthTextBox)
        Me.SecondGroupBox.Controls.Add(Me.EighthLabel)
        Me.SecondGroupBox.Controls.Add(Me.SixthTextBox)
        Me.SecondGroupBox.Controls.Add(Me.NinthLabel)
        Me.SecondGroupBox.Controls.Add(Me.TenthLabel)
        Me.SecondGroupBox.Controls.Add(Me.EleventhLabel)
        Me.SecondGroupBox.Controls.Add(Me.UserUnbracedCheckBox)
        Me.SecondGroupBox.Location = New System.Drawing.Point(8, 212)
        Me.SecondGroupBox.Name = "SecondGroupBox"
        Me.SecondGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.SecondGroupBox.Text = "Second"
        '
        'FifthTextBox
        '
        Me.FifthTextBox.Location = New System.Drawing.Point(8, 20)
        Me.FifthTextBox.Name = "FifthTextBox"
        Me.FifthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EighthLabel
        '
        Me.EighthLabel.Location = New System.Drawing.Point(154, 20)
        Me.EighthLabel.Name = "EighthLabel"
        Me.EighthLabel.Size = New System.Drawing.Size(140, 24)
        Me.EighthLabel.Text = "Eighth"
        '
        'SixthTextBox
        '
        Me.SixthTextBox.Location = New System.Drawing.Point(300, 20)
        Me.SixthTextBox.Name = "SixthTextBox"
        Me.SixthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NinthLabel
        '
        Me.NinthLabel.Location = New System.Drawing.Point(446, 20)
        Me.NinthLabel.Name = "NinthLabel"
        Me.NinthLabel.Size = New System.Drawing.Size(140, 24)
        Me.NinthLabel.Text = "Ninth"
        '
        'TenthLabel
        '
        Me.TenthLabel.Location = New System.Drawing.Point(592, 20)
        Me.TenthLabel.Name = "TenthLabel"
        Me.TenthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'EleventhLabel
        '
        Me.EleventhLabel.Location = New System.Drawing.Point(8, 48)
        Me.EleventhLabel.Name = "EleventhLabel"
        Me.EleventhLabel.Size = New System.Drawing.Size(140, 24)
        '
        'UserUnbracedCheckBox
        '
        Me.UserUnbracedCheckBox.Location = New System.Drawing.Point(154, 48)
        Me.UserUnbracedCheckBox.Name = "UserUnbracedCheckBox"
        Me.UserUnbracedCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UserUnbracedCheckBox.Text = "User Unbraced"
        '
        'TertiaryPanel
        '
        Me.TertiaryPanel.Location = New System.Drawing.Point(8, 300)
        Me.TertiaryPanel.Name = "TertiaryPanel"
        Me.TertiaryPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SoilContextMenu
        '
        Me.SoilContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerySoftSoilLu20FtMenuItem, Me.VerySoftSoilMenuItemTwo, Me.VerySoftSoilMenuItemThree, Me.VerySoftSoilMenuItemFour, Me.VerySoftSoilMenuItemFive})
        Me.SoilContextMenu.Name = "SoilContextMenu"
        '
        'VerySoftSoilLu20FtMenuItem
        '
        Me.VerySoftSoilLu20FtMenuItem.Name = "VerySoftSoilLu20FtMenuItem"
        Me.VerySoftSoilLu20FtMenuItem.Text = "Very Soft Soil Lu20 Ft"
        '
        'VerySoftSoilMenuItemTwo
        '
        Me.VerySoftSoilMenuItemTwo.Name = "VerySoftSoilMenuItemTwo"
        Me.VerySoftSoilMenuItemTwo.Text = "Very Soft Soil Menu Item Two"
        '
        'VerySoftSoilMenuItemThree
        '
        Me.VerySoftSoilMenuItemThree.Name = "VerySoftSoilMenuItemThree"
        Me.VerySoftSoilMenuItemThree.Text = "Very Soft Soil Menu Item Three"
        '
        'VerySoftSoilMenuItemFour
        '
        Me.VerySoftSoilMenuItemFour.Name = "VerySoftSoilMenuItemFour"
        Me.VerySoftSoilMenuItemFour.Text = "Very Soft Soil Menu Item Four"
        '
        'ThirdGroupBox
        '
        Me.ThirdGroupBox.Controls.Add(Me.FirstComboBox)
        Me.ThirdGroupBox.Location = New System.Drawing.Point(8, 368)
        Me.ThirdGroupBox.Name = "ThirdGroupBox"
        Me.ThirdGroupBox.Size = New System.Drawing.Size(154, 60)
        Me.ThirdGroupBox.Text = "Third"
        '
        'FirstComboBox
        '
        Me.FirstComboBox.Location = New System.Drawing.Point(8, 20)
        Me.FirstComboBox.Name = "FirstComboBox"
        Me.FirstComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'FourthGroupBox
        '
        Me.FourthGroupBox.Controls.Add(Me.TwelfthLabel)
        Me.FourthGroupBox.Controls.Add(Me.ThirteenthLabel)
        Me.FourthGroupBox.Controls.Add(Me.ConeTypeCombo)
        Me.FourthGroupBox.Controls.Add(Me.FormulationCombo)
        Me.FourthGroupBox.Controls.Add(Me.ConsiderDisturbanceEffectsCheckBox)
        Me.FourthGroupBox.Location = New System.Drawing.Point(8, 436)
        Me.FourthGroupBox.Name = "FourthGroupBox"
        Me.FourthGroupBox.Size = New System.Drawing.Size(738, 60)
        Me.FourthGroupBox.Text = "Fourth"
        '
        'TwelfthLabel
        '
        Me.TwelfthLabel.Location = New System.Drawing.Point(8, 20)
        Me.TwelfthLabel.Name = "TwelfthLabel"
        Me.TwelfthLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwelfthLabel.Text = "Twelfth"
        '
        'ThirteenthLabel
        '
        Me.ThirteenthLabel.Location = New System.Drawing.Point(154, 20)
        Me.ThirteenthLabel.Name = "ThirteenthLabel"
        Me.ThirteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirteenthLabel.Text = "Thirteenth"
        '
        'ConeTypeCombo
        '
        Me.ConeTypeCombo.Location = New System.Drawing.Point(300, 20)
        Me.ConeTypeCombo.Name = "ConeTypeCombo"
        Me.ConeTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'FormulationCombo
        '
        Me.FormulationCombo.Location = New System.Drawing.Point(446, 20)
        Me.FormulationCombo.Name = "FormulationCombo"
        Me.FormulationCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ConsiderDisturbanceEffectsCheckBox
        '
        Me.ConsiderDisturbanceEffectsCheckBox.Location = New System.Drawing.Point(592, 20)
        Me.ConsiderDisturbanceEffectsCheckBox.Name = "ConsiderDisturbanceEffectsCheckBox"
        Me.ConsiderDisturbanceEffectsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ConsiderDisturbanceEffectsCheckBox.Text = "Consider Disturbance Effects"
        '
        'SecondTabPage
        '
        Me.SecondTabPage.Controls.Add(Me.TorqueCheckBox)
        Me.SecondTabPage.Controls.Add(Me.QuaternaryPanel)
        Me.SecondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage.Name = "SecondTabPage"
        Me.SecondTabPage.Size = New System.Drawing.Size(170, 108)
        Me.SecondTabPage.AutoScroll = True
        Me.SecondTabPage.Text = "Second"
        '
        'TorqueCheckBox
        '
        Me.TorqueCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.TorqueCheckBox.Name = "TorqueCheckBox"
        Me.TorqueCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.TorqueCheckBox.Text = "Torque"
        '
        'QuaternaryPanel
        '
        Me.QuaternaryPanel.Controls.Add(Me.FourteenthLabel)
        Me.QuaternaryPanel.Location = New System.Drawing.Point(8, 40)
        Me.QuaternaryPanel.Name = "QuaternaryPanel"
        Me.QuaternaryPanel.Size = New System.Drawing.Size(154, 60)
        '
        'FourteenthLabel
        '
        Me.FourteenthLabel.Location = New System.Drawing.Point(8, 8)
        Me.FourteenthLabel.Name = "FourteenthLabel"
        Me.FourteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FourteenthLabel.Text = "Fourteenth"
        '
        'ThirdTabPage
        '
        Me.ThirdTabPage.Controls.Add(Me.FifthGroupBox)
        Me.ThirdTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ThirdTabPage.Name = "ThirdTabPage"
        Me.ThirdTabPage.Size = New System.Drawing.Size(754, 96)
        Me.ThirdTabPage.AutoScroll = True
        Me.ThirdTabPage.Text = "Third"
        '
        'FifthGroupBox
        '
        Me.FifthGroupBox.Controls.Add(Me.SecondCheckBox)
        Me.FifthGroupBox.Controls.Add(Me.FifteenthLabel)
        Me.FifthGroupBox.Controls.Add(Me.CfaTypeCombo)
        Me.FifthGroupBox.Controls.Add(Me.SixteenthLabel)
        Me.FifthGroupBox.Controls.Add(Me.SeventeenthLabel)
        Me.FifthGroupBox.Controls.Add(Me.EighteenthLabel)
        Me.FifthGroupBox.Controls.Add(Me.NineteenthLabel)
        Me.FifthGroupBox.Controls.Add(Me.TwentiethLabel)
        Me.FifthGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.FifthGroupBox.Name = "FifthGroupBox"
        Me.FifthGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.FifthGroupBox.Text = "Fifth"
        '
        'SecondCheckBox
        '
        Me.SecondCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.SecondCheckBox.Name = "SecondCheckBox"
        Me.SecondCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SecondCheckBox.Text = "Second"
        '
        'FifteenthLabel
        '
        Me.FifteenthLabel.Location = New System.Drawing.Point(154, 20)
        Me.FifteenthLabel.Name = "FifteenthLabel"
        Me.FifteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FifteenthLabel.Text = "Fifteenth"
        '
        'CfaTypeCombo
        '
        Me.CfaTypeCombo.Location = New System.Drawing.Point(300, 20)
        Me.CfaTypeCombo.Name = "CfaTypeCombo"
        Me.CfaTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'VerySoftSoilMenuItemFive
        '
        Me.VerySoftSoilMenuItemFive.Name = "VerySoftSoilMenuItemFive"
        Me.VerySoftSoilMenuItemFive.Text = "Very Soft Soil Menu Item Five"
        '
        'SixteenthLabel
        '
        Me.SixteenthLabel.Location = New System.Drawing.Point(446, 20)
        Me.SixteenthLabel.Name = "SixteenthLabel"
        Me.SixteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.SixteenthLabel.Text = "Sixteenth"
        '
        'SeventeenthLabel
        '
        Me.SeventeenthLabel.Location = New System.Drawing.Point(592, 20)
        Me.SeventeenthLabel.Name = "SeventeenthLabel"
        Me.SeventeenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.SeventeenthLabel.Text = "Seventeenth"
        '
        'EighteenthLabel
        '
        Me.EighteenthLabel.Location = New System.Drawing.Point(8, 48)
        Me.EighteenthLabel.Name = "EighteenthLabel"
        Me.EighteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.EighteenthLabel.Text = "Eighteenth"
        '
        'NineteenthLabel
        '
        Me.NineteenthLabel.Location = New System.Drawing.Point(154, 48)
        Me.NineteenthLabel.Name = "NineteenthLabel"
        Me.NineteenthLabel.Size = New System.Drawing.Size(140, 24)
        Me.NineteenthLabel.Text = "Nineteenth"
        '
        'TwentiethLabel
        '
        Me.TwentiethLabel.Location = New System.Drawing.Point(300, 48)
        Me.TwentiethLabel.Name = "TwentiethLabel"
        Me.TwentiethLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwentiethLabel.Text = "Twentieth"
        '
        'FourthTabPage
        '
        Me.FourthTabPage.Controls.Add(Me.SixthGroupBox)
        Me.FourthTabPage.Controls.Add(Me.FifthPanel)
        Me.FourthTabPage.Controls.Add(Me.SeventhGroupBox)
        Me.FourthTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FourthTabPage.Name = "FourthTabPage"
        Me.FourthTabPage.Size = New System.Drawing.Size(568, 280)
        Me.FourthTabPage.AutoScroll = True
        Me.FourthTabPage.Text = "Fourth"
        '
        'SixthGroupBox
        '
        Me.SixthGroupBox.Controls.Add(Me.ThirdCheckBox)
        Me.SixthGroupBox.Controls.Add(Me.TwentyFirstLabel)
        Me.SixthGroupBox.Controls.Add(Me.TwentySecondLabel)
        Me.SixthGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.SixthGroupBox.Name = "SixthGroupBox"
        Me.SixthGroupBox.Size = New System.Drawing.Size(446, 60)
        Me.SixthGroupBox.Text = "Sixth"
        '
        'ThirdCheckBox
        '
        Me.ThirdCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.ThirdCheckBox.Name = "ThirdCheckBox"
        Me.ThirdCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ThirdCheckBox.Text = "Third"
        '
        'TwentyFirstLabel
        '
        Me.TwentyFirstLabel.Location = New System.Drawing.Point(154, 20)
        Me.TwentyFirstLabel.Name = "TwentyFirstLabel"
        Me.TwentyFirstLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwentyFirstLabel.Text = "Twenty First"
        '
        'TwentySecondLabel
        '
        Me.TwentySecondLabel.Location = New System.Drawing.Point(300, 20)
        Me.TwentySecondLabel.Name = "TwentySecondLabel"
        Me.TwentySecondLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwentySecondLabel.Text = "Twenty Second"
        '
        'FifthPanel
        '
        Me.FifthPanel.Location = New System.Drawing.Point(8, 76)
        Me.FifthPanel.Name = "FifthPanel"
        Me.FifthPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SeventhGroupBox
        '
        Me.SeventhGroupBox.Controls.Add(Me.TwentyThirdLabel)
        Me.SeventhGroupBox.Controls.Add(Me.FirstPictureBox)
        Me.SeventhGroupBox.Controls.Add(Me.SecondPictureBox)
        Me.SeventhGroupBox.Controls.Add(Me.PipeGroutedRadioButton)
        Me.SeventhGroupBox.Location = New System.Drawing.Point(8, 144)
        Me.SeventhGroupBox.Name = "SeventhGroupBox"
        Me.SeventhGroupBox.Size = New System.Drawing.Size(552, 128)
        Me.SeventhGroupBox.Text = "Seventh"
        '
        'TwentyThirdLabel
        '
        Me.TwentyThirdLabel.Location = New System.Drawing.Point(8, 20)
        Me.TwentyThirdLabel.Name = "TwentyThirdLabel"
        Me.TwentyThirdLabel.Size = New System.Drawing.Size(140, 24)
        Me.TwentyThirdLabel.Text = "Twenty Third"
        '
        'FirstPictureBox
        '
        Me.FirstPictureBox.Location = New System.Drawing.Point(154, 20)
        Me.FirstPictureBox.Name = "FirstPictureBox"
        Me.FirstPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'SecondPictureBox
        '
        Me.SecondPictureBox.Location = New System.Drawing.Point(280, 20)
        Me.SecondPictureBox.Name = "SecondPictureBox"
        Me.SecondPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'PipeGroutedRadioButton
        '
        Me.PipeGroutedRadioButton.Location = New System.Drawing.Point(406, 20)
        Me.PipeGroutedRadioButton.Name = "PipeGroutedRadioButton"
        Me.PipeGroutedRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.PipeGroutedRadioButton.Text = "Pipe Grouted"
        '
        'FifthTabPage
        '
        Me.FifthTabPage.Controls.Add(Me.EighthGroupBox)
        Me.FifthTabPage.Controls.Add(Me.SixthPanel)
        Me.FifthTabPage.Controls.Add(Me.SummaryPanel)
        Me.FifthTabPage.Controls.Add(Me.LoadGroupBox)
        Me.FifthTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FifthTabPage.Name = "FifthTabPage"
        Me.FifthTabPage.Size = New System.Drawing.Size(754, 288)
        Me.FifthTabPage.AutoScroll = True
        Me.FifthTabPage.Text = "Fifth"
        '
        'EighthGroupBox
        '
        Me.EighthGroupBox.Controls.Add(Me.SeventhTextBox)
        Me.EighthGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.EighthGroupBox.Name = "EighthGroupBox"
        Me.EighthGroupBox.Size = New System.Drawing.Size(154, 60)
        Me.EighthGroupBox.Text = "Eighth"
        '
        'SeventhTextBox
        '
        Me.SeventhTextBox.Location = New System.Drawing.Point(8, 20)
        Me.SeventhTextBox.Name = "SeventhTextBox"
        Me.SeventhTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SixthPanel
        '
        Me.SixthPanel.Controls.Add(Me.DescriptionTextBox)
        Me.SixthPanel.Controls.Add(Me.PileNameLabel)
        Me.SixthPanel.Controls.Add(Me.PileNoteLabel)
        Me.SixthPanel.Location = New System.Drawing.Point(8, 76)
        Me.SixthPanel.Name = "SixthPanel"
        Me.SixthPanel.Size = New System.Drawing.Size(446, 60)
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(8, 8)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PileNameLabel
        '
        Me.PileNameLabel.Location = New System.Drawing.Point(154, 8)
        Me.PileNameLabel.Name = "PileNameLabel"
        Me.PileNameLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PileNoteLabel
        '
        Me.PileNoteLabel.Location = New System.Drawing.Point(300, 8)
        Me.PileNoteLabel.Name = "PileNoteLabel"
        Me.PileNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.PileNoteLabel.Text = "Pile Note"
        '
        'SummaryPanel
        '
        Me.SummaryPanel.Controls.Add(Me.SummaryLabel)
        Me.SummaryPanel.Controls.Add(Me.DiameterTextBox)
        Me.SummaryPanel.Controls.Add(Me.DiameterLabel)
        Me.SummaryPanel.Controls.Add(Me.LengthTextBox)
        Me.SummaryPanel.Controls.Add(Me.LengthLabel)
        Me.SummaryPanel.Controls.Add(Me.LoadLabel)
        Me.SummaryPanel.Location = New System.Drawing.Point(8, 144)
        Me.SummaryPanel.Name = "SummaryPanel"
        Me.SummaryPanel.Size = New System.Drawing.Size(738, 68)
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Location = New System.Drawing.Point(8, 8)
        Me.SummaryLabel.Name = "SummaryLabel"
        Me.SummaryLabel.Size = New System.Drawing.Size(140, 24)
        Me.SummaryLabel.Text = "Summary"
        '
        'DiameterTextBox
        '
        Me.DiameterTextBox.Location = New System.Drawing.Point(154, 8)
        Me.DiameterTextBox.Name = "DiameterTextBox"
        Me.DiameterTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DiameterLabel
        '
        Me.DiameterLabel.Location = New System.Drawing.Point(300, 8)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(140, 24)
        '
        'LengthTextBox
        '
        Me.LengthTextBox.Location = New System.Drawing.Point(446, 8)
        Me.LengthTextBox.Name = "LengthTextBox"
        Me.LengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LengthLabel
        '
        Me.LengthLabel.Location = New System.Drawing.Point(592, 8)
        Me.LengthLabel.Name = "LengthLabel"
        Me.LengthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'LoadLabel
        '
        Me.LoadLabel.Location = New System.Drawing.Point(8, 36)
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel.Text = "Load"
        '
        'LoadGroupBox
        '
        Me.LoadGroupBox.Controls.Add(Me.LoadCheckBox1)
        Me.LoadGroupBox.Controls.Add(Me.LoadCheckBox2)
        Me.LoadGroupBox.Controls.Add(Me.LoadTextBox)
        Me.LoadGroupBox.Controls.Add(Me.LoadUnitLabel)
        Me.LoadGroupBox.Controls.Add(Me.LoadNoteLabel)
        Me.LoadGroupBox.Location = New System.Drawing.Point(8, 220)
        Me.LoadGroupBox.Name = "LoadGroupBox"
        Me.LoadGroupBox.Size = New System.Drawing.Size(738, 60)
        Me.LoadGroupBox.Text = "Load"
        '
        'LoadCheckBox1
        '
        Me.LoadCheckBox1.Location = New System.Drawing.Point(8, 20)
        Me.LoadCheckBox1.Name = "LoadCheckBox1"
        Me.LoadCheckBox1.Size = New System.Drawing.Size(140, 24)
        Me.LoadCheckBox1.Text = "Load 1"
        '
        'LoadCheckBox2
        '
        Me.LoadCheckBox2.Location = New System.Drawing.Point(154, 20)
        Me.LoadCheckBox2.Name = "LoadCheckBox2"
        Me.LoadCheckBox2.Size = New System.Drawing.Size(140, 24)
        Me.LoadCheckBox2.Text = "Load 2"
        '
        'LoadTextBox
        '
        Me.LoadTextBox.Location = New System.Drawing.Point(300, 20)
        Me.LoadTextBox.Name = "LoadTextBox"
        Me.LoadTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LoadUnitLabel
        '
        Me.LoadUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.LoadUnitLabel.Name = "LoadUnitLabel"
        Me.LoadUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'LoadNoteLabel
        '
        Me.LoadNoteLabel.Location = New System.Drawing.Point(592, 20)
        Me.LoadNoteLabel.Name = "LoadNoteLabel"
        Me.LoadNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.LoadNoteLabel.Text = "Load Note"
        '
        'WizardTabControl
        '
        Me.WizardTabControl.Controls.Add(Me.MainTabPage)
        Me.WizardTabControl.Controls.Add(Me.SecondTabPage)
        Me.WizardTabControl.Controls.Add(Me.ThirdTabPage)
        Me.WizardTabControl.Controls.Add(Me.FourthTabPage)
        Me.WizardTabControl.Controls.Add(Me.FifthTabPage)
        Me.WizardTabControl.Controls.Add(Me.FirstTabPage)
        Me.WizardTabControl.Controls.Add(Me.SecondTabPage2)
        Me.WizardTabControl.Location = New System.Drawing.Point(8, 68)
        Me.WizardTabControl.Name = "WizardTabControl"
        Me.WizardTabControl.Size = New System.Drawing.Size(802, 2852)
        '
        'FirstTabPage
        '
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "FirstTabPage"
        Me.FirstTabPage.Size = New System.Drawing.Size(120, 60)
        Me.FirstTabPage.AutoScroll = True
        Me.FirstTabPage.Text = "First"
        '
        'SecondTabPage2
        '
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox1)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox2)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox3)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox4)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox5)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox6)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox7)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox8)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio1)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio2)
        Me.SecondTabPage2.Controls.Add(Me.HelixImageBox9)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio3)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHNoteLabel)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio4)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio5)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTitleLabel)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio6)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio7)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio8)
        Me.SecondTabPage2.Controls.Add(Me.DrivenHTypeRadio9)
        Me.SecondTabPage2.Controls.Add(Me.HelicalTypeLabel)
        Me.SecondTabPage2.Controls.Add(Me.HelicalTypeGroupBox)
        Me.SecondTabPage2.Controls.Add(Me.HelicalPilePanel)
        Me.SecondTabPage2.Controls.Add(Me.FixedLengthPanel)
        Me.SecondTabPage2.Controls.Add(Me.ResultGroupBox)
        Me.SecondTabPage2.Controls.Add(Me.MaterialPanel)
        Me.SecondTabPage2.Controls.Add(Me.TitlePanel)
        Me.SecondTabPage2.Controls.Add(Me.SecondaryPanel2)
        Me.SecondTabPage2.Controls.Add(Me.TertiaryPanel2)
        Me.SecondTabPage2.Controls.Add(Me.WidthPanel)
        Me.SecondTabPage2.Controls.Add(Me.ContentPanel2)
        Me.SecondTabPage2.Controls.Add(Me.FooterPanel)
        Me.SecondTabPage2.Controls.Add(Me.SectionPanel)
        Me.SecondTabPage2.Controls.Add(Me.DetailPanel)
        Me.SecondTabPage2.Controls.Add(Me.MainPanel)
        Me.SecondTabPage2.Controls.Add(Me.WizardTabs)
        Me.SecondTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.SecondTabPage2.Name = "SecondTabPage2"
        Me.SecondTabPage2.Size = New System.Drawing.Size(794, 2822)
        Me.SecondTabPage2.AutoScroll = True
        Me.SecondTabPage2.Text = "Second 2"
        '
        'HelixImageBox1
        '
        Me.HelixImageBox1.Location = New System.Drawing.Point(8, 8)
        Me.HelixImageBox1.Name = "HelixImageBox1"
        Me.HelixImageBox1.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox2
        '
        Me.HelixImageBox2.Location = New System.Drawing.Point(134, 8)
        Me.HelixImageBox2.Name = "HelixImageBox2"
        Me.HelixImageBox2.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox3
        '
        Me.HelixImageBox3.Location = New System.Drawing.Point(260, 8)
        Me.HelixImageBox3.Name = "HelixImageBox3"
        Me.HelixImageBox3.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox4
        '
        Me.HelixImageBox4.Location = New System.Drawing.Point(386, 8)
        Me.HelixImageBox4.Name = "HelixImageBox4"
        Me.HelixImageBox4.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox5
        '
        Me.HelixImageBox5.Location = New System.Drawing.Point(512, 8)
        Me.HelixImageBox5.Name = "HelixImageBox5"
        Me.HelixImageBox5.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox6
        '
        Me.HelixImageBox6.Location = New System.Drawing.Point(638, 8)
        Me.HelixImageBox6.Name = "HelixImageBox6"
        Me.HelixImageBox6.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox7
        '
        Me.HelixImageBox7.Location = New System.Drawing.Point(8, 112)
        Me.HelixImageBox7.Name = "HelixImageBox7"
        Me.HelixImageBox7.Size = New System.Drawing.Size(120, 100)
        '
        'HelixImageBox8
        '
        Me.HelixImageBox8.Location = New System.Drawing.Point(134, 112)
        Me.HelixImageBox8.Name = "HelixImageBox8"
        Me.HelixImageBox8.Size = New System.Drawing.Size(120, 100)
        '
        'DrivenHTypeRadio1
        '
        Me.DrivenHTypeRadio1.Location = New System.Drawing.Point(260, 112)
        Me.DrivenHTypeRadio1.Name = "DrivenHTypeRadio1"
        Me.DrivenHTypeRadio1.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio1.Text = "Driven HType 1"
        '
        'DrivenHTypeRadio2
        '
        Me.DrivenHTypeRadio2.Location = New System.Drawing.Point(406, 112)
        Me.DrivenHTypeRadio2.Name = "DrivenHTypeRadio2"
        Me.DrivenHTypeRadio2.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio2.Text = "Driven HType 2"
        '
        'HelixImageBox9
        '
        Me.HelixImageBox9.Location = New System.Drawing.Point(552, 112)
        Me.HelixImageBox9.Name = "HelixImageBox9"
        Me.HelixImageBox9.Size = New System.Drawing.Size(120, 100)
        '
        'DrivenHTypeRadio3
        '
        Me.DrivenHTypeRadio3.Location = New System.Drawing.Point(8, 216)
        Me.DrivenHTypeRadio3.Name = "DrivenHTypeRadio3"
        Me.DrivenHTypeRadio3.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio3.Text = "Driven HType 3"
        '
        'DrivenHNoteLabel
        '
        Me.DrivenHNoteLabel.Location = New System.Drawing.Point(154, 216)
        Me.DrivenHNoteLabel.Name = "DrivenHNoteLabel"
        Me.DrivenHNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHNoteLabel.Text = "Driven HNote"
        '
        'DrivenHTypeRadio4
        '
        Me.DrivenHTypeRadio4.Location = New System.Drawing.Point(300, 216)
        Me.DrivenHTypeRadio4.Name = "DrivenHTypeRadio4"
        Me.DrivenHTypeRadio4.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio4.Text = "Driven HType 4"
        '
        'DrivenHTypeRadio5
        '
        Me.DrivenHTypeRadio5.Location = New System.Drawing.Point(446, 216)
        Me.DrivenHTypeRadio5.Name = "DrivenHTypeRadio5"
        Me.DrivenHTypeRadio5.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio5.Text = "Driven HType 5"
        '
        'DrivenHTitleLabel
        '
        Me.DrivenHTitleLabel.Location = New System.Drawing.Point(592, 216)
        Me.DrivenHTitleLabel.Name = "DrivenHTitleLabel"
        Me.DrivenHTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTitleLabel.Text = "Driven HTitle"
        '
        'DrivenHTypeRadio6
        '
        Me.DrivenHTypeRadio6.Location = New System.Drawing.Point(8, 244)
        Me.DrivenHTypeRadio6.Name = "DrivenHTypeRadio6"
        Me.DrivenHTypeRadio6.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio6.Text = "Driven HType 6"
        '
        'DrivenHTypeRadio7
        '
        Me.DrivenHTypeRadio7.Location = New System.Drawing.Point(154, 244)
        Me.DrivenHTypeRadio7.Name = "DrivenHTypeRadio7"
        Me.DrivenHTypeRadio7.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio7.Text = "Driven HType 7"
        '
        'DrivenHTypeRadio8
        '
        Me.DrivenHTypeRadio8.Location = New System.Drawing.Point(300, 244)
        Me.DrivenHTypeRadio8.Name = "DrivenHTypeRadio8"
        Me.DrivenHTypeRadio8.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio8.Text = "Driven HType 8"
        '
        'DrivenHTypeRadio9
        '
        Me.DrivenHTypeRadio9.Location = New System.Drawing.Point(446, 244)
        Me.DrivenHTypeRadio9.Name = "DrivenHTypeRadio9"
        Me.DrivenHTypeRadio9.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHTypeRadio9.Text = "Driven HType 9"
        '
        'HelicalTypeLabel
        '
        Me.HelicalTypeLabel.Location = New System.Drawing.Point(592, 244)
        Me.HelicalTypeLabel.Name = "HelicalTypeLabel"
        Me.HelicalTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.HelicalTypeLabel.Text = "Helical Type"
        '
        'HelicalTypeGroupBox
        '
        Me.HelicalTypeGroupBox.Controls.Add(Me.HelicalPileRadio1)
        Me.HelicalTypeGroupBox.Controls.Add(Me.HelicalPileRadio2)
        Me.HelicalTypeGroupBox.Location = New System.Drawing.Point(8, 276)
        Me.HelicalTypeGroupBox.Name = "HelicalTypeGroupBox"
        Me.HelicalTypeGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.HelicalTypeGroupBox.Text = "Helical Type"
        '
        'HelicalPileRadio1
        '
        Me.HelicalPileRadio1.Location = New System.Drawing.Point(8, 20)
        Me.HelicalPileRadio1.Name = "HelicalPileRadio1"
        Me.HelicalPileRadio1.Size = New System.Drawing.Size(140, 24)
        Me.HelicalPileRadio1.Text = "Helical Pile 1"
        '
        'HelicalPileRadio2
        '
        Me.HelicalPileRadio2.Location = New System.Drawing.Point(154, 20)
        Me.HelicalPileRadio2.Name = "HelicalPileRadio2"
        Me.HelicalPileRadio2.Size = New System.Drawing.Size(140, 24)
        Me.HelicalPileRadio2.Text = "Helical Pile 2"
        '
        'HelicalPilePanel
        '
        Me.HelicalPilePanel.Controls.Add(Me.FixedLengthTextBox)
        Me.HelicalPilePanel.Controls.Add(Me.FixedLengthLabel)
        Me.HelicalPilePanel.Controls.Add(Me.FixedLengthUnitLabel)
        Me.HelicalPilePanel.Location = New System.Drawing.Point(8, 344)
        Me.HelicalPilePanel.Name = "HelicalPilePanel"
        Me.HelicalPilePanel.Size = New System.Drawing.Size(446, 60)
        '
        'FixedLengthTextBox
        '
        Me.FixedLengthTextBox.Location = New System.Drawing.Point(8, 8)
        Me.FixedLengthTextBox.Name = "FixedLengthTextBox"
        Me.FixedLengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthLabel
        '
        Me.FixedLengthLabel.Location = New System.Drawing.Point(154, 8)
        Me.FixedLengthLabel.Name = "FixedLengthLabel"
        Me.FixedLengthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthUnitLabel
        '
        Me.FixedLengthUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.FixedLengthUnitLabel.Name = "FixedLengthUnitLabel"
        Me.FixedLengthUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.FixedLengthUnitLabel.Text = "Fixed Length Unit"
        '
        'FixedLengthPanel
        '
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthNoteLabel)
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthTextBox2)
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthNameLabel)
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthTextBox3)
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthCaptionLabel)
        Me.FixedLengthPanel.Controls.Add(Me.FixedLengthHintLabel)
        Me.FixedLengthPanel.Location = New System.Drawing.Point(8, 412)
        Me.FixedLengthPanel.Name = "FixedLengthPanel"
        Me.FixedLengthPanel.Size = New System.Drawing.Size(738, 68)
        '
        'FixedLengthNoteLabel
        '
        Me.FixedLengthNoteLabel.Location = New System.Drawing.Point(8, 8)
        Me.FixedLengthNoteLabel.Name = "FixedLengthNoteLabel"
        Me.FixedLengthNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.FixedLengthNoteLabel.Text = "Fixed Length Note"
        '
        'FixedLengthTextBox2
        '
        Me.FixedLengthTextBox2.Location = New System.Drawing.Point(154, 8)
        Me.FixedLengthTextBox2.Name = "FixedLengthTextBox2"
        Me.FixedLengthTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthNameLabel
        '
        Me.FixedLengthNameLabel.Location = New System.Drawing.Point(300, 8)
        Me.FixedLengthNameLabel.Name = "FixedLengthNameLabel"
        Me.FixedLengthNameLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthTextBox3
        '
        Me.FixedLengthTextBox3.Location = New System.Drawing.Point(446, 8)
        Me.FixedLengthTextBox3.Name = "FixedLengthTextBox3"
        Me.FixedLengthTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthCaptionLabel
        '
        Me.FixedLengthCaptionLabel.Location = New System.Drawing.Point(592, 8)
        Me.FixedLengthCaptionLabel.Name = "FixedLengthCaptionLabel"
        Me.FixedLengthCaptionLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FixedLengthHintLabel
        '
        Me.FixedLengthHintLabel.Location = New System.Drawing.Point(8, 36)
        Me.FixedLengthHintLabel.Name = "FixedLengthHintLabel"
        Me.FixedLengthHintLabel.Size = New System.Drawing.Size(140, 24)
        Me.FixedLengthHintLabel.Text = "Fixed Length Hint"
        '
        'ResultGroupBox
        '
        Me.ResultGroupBox.Controls.Add(Me.ResultPanel)
        Me.ResultGroupBox.Location = New System.Drawing.Point(8, 488)
        Me.ResultGroupBox.Name = "ResultGroupBox"
        Me.ResultGroupBox.Size = New System.Drawing.Size(754, 96)
        Me.ResultGroupBox.Text = "Result"
        '
        'ResultPanel
        '
        Me.ResultPanel.Controls.Add(Me.ResultTextBox)
        Me.ResultPanel.Controls.Add(Me.ResultLabel1)
        Me.ResultPanel.Controls.Add(Me.ResultLabel2)
        Me.ResultPanel.Controls.Add(Me.ResultLabel3)
        Me.ResultPanel.Controls.Add(Me.ResultLabel4)
        Me.ResultPanel.Controls.Add(Me.MaterialComboBox1)
        Me.ResultPanel.Controls.Add(Me.CmbConcreteGrade)
        Me.ResultPanel.Controls.Add(Me.MaterialLabel1)
        Me.ResultPanel.Controls.Add(Me.MaterialLabel2)
        Me.ResultPanel.Location = New System.Drawing.Point(8, 20)
        Me.ResultPanel.Name = "ResultPanel"
        Me.ResultPanel.Size = New System.Drawing.Size(738, 68)
        '
        'ResultTextBox
        '
        Me.ResultTextBox.Location = New System.Drawing.Point(8, 8)
        Me.ResultTextBox.Name = "ResultTextBox"
        Me.ResultTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ResultLabel1
        '
        Me.ResultLabel1.Location = New System.Drawing.Point(154, 8)
        Me.ResultLabel1.Name = "ResultLabel1"
        Me.ResultLabel1.Size = New System.Drawing.Size(140, 24)
        '
        'ResultLabel2
        '
        Me.ResultLabel2.Location = New System.Drawing.Point(300, 8)
        Me.ResultLabel2.Name = "ResultLabel2"
        Me.ResultLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ResultLabel2.Text = "Result 2"
        '
        'ResultLabel3
        '
        Me.ResultLabel3.Location = New System.Drawing.Point(446, 8)
        Me.ResultLabel3.Name = "ResultLabel3"
        Me.ResultLabel3.Size = New System.Drawing.Size(140, 24)
        Me.ResultLabel3.Text = "Result 3"
        '
        'ResultLabel4
        '
        Me.ResultLabel4.Location = New System.Drawing.Point(592, 8)
        Me.ResultLabel4.Name = "ResultLabel4"
        Me.ResultLabel4.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialComboBox1
        '
        Me.MaterialComboBox1.Location = New System.Drawing.Point(8, 36)
        Me.MaterialComboBox1.Name = "MaterialComboBox1"
        Me.MaterialComboBox1.Size = New System.Drawing.Size(140, 24)
        '
        'CmbConcreteGrade
        '
        Me.CmbConcreteGrade.Location = New System.Drawing.Point(154, 36)
        Me.CmbConcreteGrade.Name = "CmbConcreteGrade"
        Me.CmbConcreteGrade.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialLabel1
        '
        Me.MaterialLabel1.Location = New System.Drawing.Point(300, 36)
        Me.MaterialLabel1.Name = "MaterialLabel1"
        Me.MaterialLabel1.Size = New System.Drawing.Size(140, 24)
        Me.MaterialLabel1.Text = "Material 1"
        '
        'MaterialLabel2
        '
        Me.MaterialLabel2.Location = New System.Drawing.Point(446, 36)
        Me.MaterialLabel2.Name = "MaterialLabel2"
        Me.MaterialLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialPanel
        '
        Me.MaterialPanel.Controls.Add(Me.MaterialLabel3)
        Me.MaterialPanel.Controls.Add(Me.MaterialComboBox3)
        Me.MaterialPanel.Controls.Add(Me.CmbSteelGrade)
        Me.MaterialPanel.Controls.Add(Me.MaterialLabel4)
        Me.MaterialPanel.Controls.Add(Me.TitleLabel2)
        Me.MaterialPanel.Location = New System.Drawing.Point(8, 592)
        Me.MaterialPanel.Name = "MaterialPanel"
        Me.MaterialPanel.Size = New System.Drawing.Size(738, 60)
        '
        'MaterialLabel3
        '
        Me.MaterialLabel3.Location = New System.Drawing.Point(8, 8)
        Me.MaterialLabel3.Name = "MaterialLabel3"
        Me.MaterialLabel3.Size = New System.Drawing.Size(140, 24)
        Me.MaterialLabel3.Text = "Material 3"
        '
        'MaterialComboBox3
        '
        Me.MaterialComboBox3.Location = New System.Drawing.Point(154, 8)
        Me.MaterialComboBox3.Name = "MaterialComboBox3"
        Me.MaterialComboBox3.Size = New System.Drawing.Size(140, 24)
        '
        'CmbSteelGrade
        '
        Me.CmbSteelGrade.Location = New System.Drawing.Point(300, 8)
        Me.CmbSteelGrade.Name = "CmbSteelGrade"
        Me.CmbSteelGrade.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialLabel4
        '
        Me.MaterialLabel4.Location = New System.Drawing.Point(446, 8)
        Me.MaterialLabel4.Name = "MaterialLabel4"
        Me.MaterialLabel4.Size = New System.Drawing.Size(140, 24)
        Me.MaterialLabel4.Text = "Material 4"
        '
        'TitleLabel2
        '
        Me.TitleLabel2.Location = New System.Drawing.Point(592, 8)
        Me.TitleLabel2.Name = "TitleLabel2"
        Me.TitleLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.CmbRebarGrade)
        Me.TitlePanel.Controls.Add(Me.PrimaryLabel)
        Me.TitlePanel.Controls.Add(Me.SecondaryLabel2)
        Me.TitlePanel.Controls.Add(Me.TertiaryLabel2)
        Me.TitlePanel.Controls.Add(Me.QuaternaryLabel2)
        Me.TitlePanel.Location = New System.Drawing.Point(8, 660)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(738, 60)
        '
        'CmbRebarGrade
        '
        Me.CmbRebarGrade.Location = New System.Drawing.Point(8, 8)
        Me.CmbRebarGrade.Name = "CmbRebarGrade"
        Me.CmbRebarGrade.Size = New System.Drawing.Size(140, 24)
        '
        'PrimaryLabel
        '
        Me.PrimaryLabel.Location = New System.Drawing.Point(154, 8)
        Me.PrimaryLabel.Name = "PrimaryLabel"
        Me.PrimaryLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrimaryLabel.Text = "Primary"
        '
        'SecondaryLabel2
        '
        Me.SecondaryLabel2.Location = New System.Drawing.Point(300, 8)
        Me.SecondaryLabel2.Name = "SecondaryLabel2"
        Me.SecondaryLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'TertiaryLabel2
        '
        Me.TertiaryLabel2.Location = New System.Drawing.Point(446, 8)
        Me.TertiaryLabel2.Name = "TertiaryLabel2"
        Me.TertiaryLabel2.Size = New System.Drawing.Size(140, 24)
        Me.TertiaryLabel2.Text = "Tertiary 2"
        '
        'QuaternaryLabel2
        '
        Me.QuaternaryLabel2.Location = New System.Drawing.Point(592, 8)
        Me.QuaternaryLabel2.Name = "QuaternaryLabel2"
        Me.QuaternaryLabel2.Size = New System.Drawing.Size(140, 24)
        Me.QuaternaryLabel2.Text = "Quaternary 2"
        '
        'SecondaryPanel2
        '
        Me.SecondaryPanel2.Controls.Add(Me.ValueLabel)
        Me.SecondaryPanel2.Controls.Add(Me.TxtCover)
        Me.SecondaryPanel2.Controls.Add(Me.CmbRebarSize)
        Me.SecondaryPanel2.Location = New System.Drawing.Point(8, 728)
        Me.SecondaryPanel2.Name = "SecondaryPanel2"
        Me.SecondaryPanel2.Size = New System.Drawing.Size(446, 60)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(8, 8)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ValueLabel.Text = "Value"
        '
        'TxtCover
        '
        Me.TxtCover.Location = New System.Drawing.Point(154, 8)
        Me.TxtCover.Name = "TxtCover"
        Me.TxtCover.Size = New System.Drawing.Size(140, 24)
        '
        'CmbRebarSize
        '
        Me.CmbRebarSize.Location = New System.Drawing.Point(300, 8)
        Me.CmbRebarSize.Name = "CmbRebarSize"
        Me.CmbRebarSize.Size = New System.Drawing.Size(140, 24)
        '
        'TertiaryPanel2
        '
        Me.TertiaryPanel2.Controls.Add(Me.SecondaryTextBox2)
        Me.TertiaryPanel2.Controls.Add(Me.NoteLabel2)
        Me.TertiaryPanel2.Controls.Add(Me.DepthLabel2)
        Me.TertiaryPanel2.Controls.Add(Me.WidthLabel)
        Me.TertiaryPanel2.Location = New System.Drawing.Point(8, 796)
        Me.TertiaryPanel2.Name = "TertiaryPanel2"
        Me.TertiaryPanel2.Size = New System.Drawing.Size(592, 60)
        '
        'SecondaryTextBox2
        '
        Me.SecondaryTextBox2.Location = New System.Drawing.Point(8, 8)
        Me.SecondaryTextBox2.Name = "SecondaryTextBox2"
        Me.SecondaryTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'NoteLabel2
        '
        Me.NoteLabel2.Location = New System.Drawing.Point(154, 8)
        Me.NoteLabel2.Name = "NoteLabel2"
        Me.NoteLabel2.Size = New System.Drawing.Size(140, 24)
        Me.NoteLabel2.Text = "Note 2"
        '
        'DepthLabel2
        '
        Me.DepthLabel2.Location = New System.Drawing.Point(300, 8)
        Me.DepthLabel2.Name = "DepthLabel2"
        Me.DepthLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(446, 8)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(140, 24)
        Me.WidthLabel.Text = "Width"
        '
        'WidthPanel
        '
        Me.WidthPanel.Controls.Add(Me.TxtLfix1)
        Me.WidthPanel.Controls.Add(Me.HeightLabel)
        Me.WidthPanel.Controls.Add(Me.HeightUnitLabel)
        Me.WidthPanel.Controls.Add(Me.OffsetLabel)
        Me.WidthPanel.Controls.Add(Me.OffsetComboBox)
        Me.WidthPanel.Controls.Add(Me.ChkIsCfa)
        Me.WidthPanel.Controls.Add(Me.OptionCheckBox)
        Me.WidthPanel.Controls.Add(Me.DrivenHRadioButton)
        Me.WidthPanel.Controls.Add(Me.PreviewPictureBox)
        Me.WidthPanel.Location = New System.Drawing.Point(8, 864)
        Me.WidthPanel.Name = "WidthPanel"
        Me.WidthPanel.Size = New System.Drawing.Size(738, 144)
        '
        'TxtLfix1
        '
        Me.TxtLfix1.Location = New System.Drawing.Point(8, 8)
        Me.TxtLfix1.Name = "TxtLfix1"
        Me.TxtLfix1.Size = New System.Drawing.Size(140, 24)
        '
        'HeightLabel
        '
        Me.HeightLabel.Location = New System.Drawing.Point(154, 8)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeightLabel.Text = "Height"
        '
        'HeightUnitLabel
        '
        Me.HeightUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.HeightUnitLabel.Name = "HeightUnitLabel"
        Me.HeightUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'OffsetLabel
        '
        Me.OffsetLabel.Location = New System.Drawing.Point(446, 8)
        Me.OffsetLabel.Name = "OffsetLabel"
        Me.OffsetLabel.Size = New System.Drawing.Size(140, 24)
        Me.OffsetLabel.Text = "Offset"
        '
        'OffsetComboBox
        '
        Me.OffsetComboBox.Location = New System.Drawing.Point(592, 8)
        Me.OffsetComboBox.Name = "OffsetComboBox"
        Me.OffsetComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ChkIsCfa
        '
        Me.ChkIsCfa.Location = New System.Drawing.Point(8, 36)
        Me.ChkIsCfa.Name = "ChkIsCfa"
        Me.ChkIsCfa.Size = New System.Drawing.Size(140, 24)
        Me.ChkIsCfa.Text = "Chk Is Cfa"
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.OptionCheckBox.Name = "OptionCheckBox"
        Me.OptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox.Text = "Option"
        '
        'DrivenHRadioButton
        '
        Me.DrivenHRadioButton.Location = New System.Drawing.Point(300, 36)
        Me.DrivenHRadioButton.Name = "DrivenHRadioButton"
        Me.DrivenHRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.DrivenHRadioButton.Text = "Driven H"
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(446, 36)
        Me.PreviewPictureBox.Name = "PreviewPictureBox"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'ContentPanel2
        '
        Me.ContentPanel2.Location = New System.Drawing.Point(8, 1016)
        Me.ContentPanel2.Name = "ContentPanel2"
        Me.ContentPanel2.Size = New System.Drawing.Size(120, 60)
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.InputTextBox2)
        Me.FooterPanel.Controls.Add(Me.InputLabel)
        Me.FooterPanel.Controls.Add(Me.RangeLabel)
        Me.FooterPanel.Controls.Add(Me.RangeToLabel)
        Me.FooterPanel.Controls.Add(Me.UnitComboBox)
        Me.FooterPanel.Controls.Add(Me.SpacingLabel)
        Me.FooterPanel.Controls.Add(Me.SpacingUnitLabel)
        Me.FooterPanel.Controls.Add(Me.SpacingTextBox)
        Me.FooterPanel.Controls.Add(Me.CountLabel)
        Me.FooterPanel.Controls.Add(Me.CountUnitLabel)
        Me.FooterPanel.Controls.Add(Me.DrivenTRadioButton)
        Me.FooterPanel.Controls.Add(Me.SectionPictureBox)
        Me.FooterPanel.Location = New System.Drawing.Point(8, 1084)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(738, 172)
        '
        'InputTextBox2
        '
        Me.InputTextBox2.Location = New System.Drawing.Point(8, 8)
        Me.InputTextBox2.Name = "InputTextBox2"
        Me.InputTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'InputLabel
        '
        Me.InputLabel.Location = New System.Drawing.Point(154, 8)
        Me.InputLabel.Name = "InputLabel"
        Me.InputLabel.Size = New System.Drawing.Size(140, 24)
        Me.InputLabel.Text = "Input"
        '
        'RangeLabel
        '
        Me.RangeLabel.Location = New System.Drawing.Point(300, 8)
        Me.RangeLabel.Name = "RangeLabel"
        Me.RangeLabel.Size = New System.Drawing.Size(140, 24)
        '
        'RangeToLabel
        '
        Me.RangeToLabel.Location = New System.Drawing.Point(446, 8)
        Me.RangeToLabel.Name = "RangeToLabel"
        Me.RangeToLabel.Size = New System.Drawing.Size(140, 24)
        Me.RangeToLabel.Text = "Range To"
        '
        'UnitComboBox
        '
        Me.UnitComboBox.Location = New System.Drawing.Point(592, 8)
        Me.UnitComboBox.Name = "UnitComboBox"
        Me.UnitComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'SpacingLabel
        '
        Me.SpacingLabel.Location = New System.Drawing.Point(8, 36)
        Me.SpacingLabel.Name = "SpacingLabel"
        Me.SpacingLabel.Size = New System.Drawing.Size(140, 24)
        Me.SpacingLabel.Text = "Spacing"
        '
        'SpacingUnitLabel
        '
        Me.SpacingUnitLabel.Location = New System.Drawing.Point(154, 36)
        Me.SpacingUnitLabel.Name = "SpacingUnitLabel"
        Me.SpacingUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SpacingTextBox
        '
        Me.SpacingTextBox.Location = New System.Drawing.Point(300, 36)
        Me.SpacingTextBox.Name = "SpacingTextBox"
        Me.SpacingTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CountLabel
        '
        Me.CountLabel.Location = New System.Drawing.Point(446, 36)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(140, 24)
        '
        'CountUnitLabel
        '
        Me.CountUnitLabel.Location = New System.Drawing.Point(592, 36)
        Me.CountUnitLabel.Name = "CountUnitLabel"
        Me.CountUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CountUnitLabel.Text = "Count Unit"
        '
        'DrivenTRadioButton
        '
        Me.DrivenTRadioButton.Location = New System.Drawing.Point(8, 64)
        Me.DrivenTRadioButton.Name = "DrivenTRadioButton"
        Me.DrivenTRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.DrivenTRadioButton.Text = "Driven T"
        '
        'SectionPictureBox
        '
        Me.SectionPictureBox.Location = New System.Drawing.Point(154, 64)
        Me.SectionPictureBox.Name = "SectionPictureBox"
        Me.SectionPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'SectionPanel
        '
        Me.SectionPanel.Location = New System.Drawing.Point(8, 1264)
        Me.SectionPanel.Name = "SectionPanel"
        Me.SectionPanel.Size = New System.Drawing.Size(120, 60)
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.CmbTimberGrade)
        Me.DetailPanel.Controls.Add(Me.DetailTextBox)
        Me.DetailPanel.Controls.Add(Me.DetailLabel)
        Me.DetailPanel.Controls.Add(Me.DetailUnitLabel)
        Me.DetailPanel.Controls.Add(Me.DetailNoteLabel)
        Me.DetailPanel.Controls.Add(Me.CmbPipeSections)
        Me.DetailPanel.Controls.Add(Me.PipeSectionsLabel)
        Me.DetailPanel.Controls.Add(Me.CancelButton)
        Me.DetailPanel.Controls.Add(Me.OkButton)
        Me.DetailPanel.Controls.Add(Me.MessageLabel)
        Me.DetailPanel.Controls.Add(Me.StatusLabel)
        Me.DetailPanel.Controls.Add(Me.HintLabel)
        Me.DetailPanel.Controls.Add(Me.DepthUpDown)
        Me.DetailPanel.Controls.Add(Me.DepthUnitLabel2)
        Me.DetailPanel.Controls.Add(Me.WidthUpDown)
        Me.DetailPanel.Controls.Add(Me.ChanceButton)
        Me.DetailPanel.Controls.Add(Me.RamJackButton)
        Me.DetailPanel.Controls.Add(Me.MagnumButton)
        Me.DetailPanel.Controls.Add(Me.DataBaseButton)
        Me.DetailPanel.Controls.Add(Me.SectionButton)
        Me.DetailPanel.Controls.Add(Me.EditSoilTypesButton)
        Me.DetailPanel.Controls.Add(Me.SptButton)
        Me.DetailPanel.Controls.Add(Me.BoringsButton)
        Me.DetailPanel.Controls.Add(Me.CmbSpts)
        Me.DetailPanel.Location = New System.Drawing.Point(8, 1332)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(738, 152)
        '
        'CmbTimberGrade
        '
        Me.CmbTimberGrade.Location = New System.Drawing.Point(8, 8)
        Me.CmbTimberGrade.Name = "CmbTimberGrade"
        Me.CmbTimberGrade.Size = New System.Drawing.Size(140, 24)
        '
        'DetailTextBox
        '
        Me.DetailTextBox.Location = New System.Drawing.Point(154, 8)
        Me.DetailTextBox.Name = "DetailTextBox"
        Me.DetailTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel
        '
        Me.DetailLabel.Location = New System.Drawing.Point(300, 8)
        Me.DetailLabel.Name = "DetailLabel"
        Me.DetailLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DetailUnitLabel
        '
        Me.DetailUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.DetailUnitLabel.Name = "DetailUnitLabel"
        Me.DetailUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailUnitLabel.Text = "Detail Unit"
        '
        'DetailNoteLabel
        '
        Me.DetailNoteLabel.Location = New System.Drawing.Point(592, 8)
        Me.DetailNoteLabel.Name = "DetailNoteLabel"
        Me.DetailNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailNoteLabel.Text = "Detail Note"
        '
        'CmbPipeSections
        '
        Me.CmbPipeSections.Location = New System.Drawing.Point(8, 36)
        Me.CmbPipeSections.Name = "CmbPipeSections"
        Me.CmbPipeSections.Size = New System.Drawing.Size(140, 24)
        '
        'PipeSectionsLabel
        '
        Me.PipeSectionsLabel.Location = New System.Drawing.Point(154, 36)
        Me.PipeSectionsLabel.Name = "PipeSectionsLabel"
        Me.PipeSectionsLabel.Size = New System.Drawing.Size(140, 24)
        Me.PipeSectionsLabel.Text = "Pipe Sections"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(300, 36)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(446, 36)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        '
        'MessageLabel
        '
        Me.MessageLabel.Location = New System.Drawing.Point(592, 36)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(8, 64)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(140, 24)
        Me.StatusLabel.Text = "Status"
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(154, 64)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DepthUpDown
        '
        Me.DepthUpDown.Location = New System.Drawing.Point(300, 64)
        Me.DepthUpDown.Name = "DepthUpDown"
        Me.DepthUpDown.Size = New System.Drawing.Size(140, 24)
        '
        'DepthUnitLabel2
        '
        Me.DepthUnitLabel2.Location = New System.Drawing.Point(446, 64)
        Me.DepthUnitLabel2.Name = "DepthUnitLabel2"
        Me.DepthUnitLabel2.Size = New System.Drawing.Size(140, 24)
        Me.DepthUnitLabel2.Text = "Depth Unit 2"
        '
        'WidthUpDown
        '
        Me.WidthUpDown.Location = New System.Drawing.Point(592, 64)
        Me.WidthUpDown.Name = "WidthUpDown"
        Me.WidthUpDown.Size = New System.Drawing.Size(140, 24)
        '
        'ChanceButton
        '
        Me.ChanceButton.Location = New System.Drawing.Point(8, 92)
        Me.ChanceButton.Name = "ChanceButton"
        Me.ChanceButton.Size = New System.Drawing.Size(140, 24)
        Me.ChanceButton.Text = "Chance"
        '
        'RamJackButton
        '
        Me.RamJackButton.Location = New System.Drawing.Point(154, 92)
        Me.RamJackButton.Name = "RamJackButton"
        Me.RamJackButton.Size = New System.Drawing.Size(140, 24)
        Me.RamJackButton.Text = "Ram Jack"
        '
        'MagnumButton
        '
        Me.MagnumButton.Location = New System.Drawing.Point(300, 92)
        Me.MagnumButton.Name = "MagnumButton"
        Me.MagnumButton.Size = New System.Drawing.Size(140, 24)
        Me.MagnumButton.Text = "Magnum"
        '
        'DataBaseButton
        '
        Me.DataBaseButton.Location = New System.Drawing.Point(446, 92)
        Me.DataBaseButton.Name = "DataBaseButton"
        Me.DataBaseButton.Size = New System.Drawing.Size(140, 24)
        Me.DataBaseButton.Text = "Data Base"
        '
        'SectionButton
        '
        Me.SectionButton.Location = New System.Drawing.Point(592, 92)
        Me.SectionButton.Name = "SectionButton"
        Me.SectionButton.Size = New System.Drawing.Size(140, 24)
        Me.SectionButton.Text = "Section"
        '
        'EditSoilTypesButton
        '
        Me.EditSoilTypesButton.Location = New System.Drawing.Point(8, 120)
        Me.EditSoilTypesButton.Name = "EditSoilTypesButton"
        Me.EditSoilTypesButton.Size = New System.Drawing.Size(140, 24)
        Me.EditSoilTypesButton.Text = "Edit Soil Types"
        '
        'SptButton
        '
        Me.SptButton.Location = New System.Drawing.Point(154, 120)
        Me.SptButton.Name = "SptButton"
        Me.SptButton.Size = New System.Drawing.Size(140, 24)
        Me.SptButton.Text = "Spt"
        '
        'BoringsButton
        '
        Me.BoringsButton.Location = New System.Drawing.Point(300, 120)
        Me.BoringsButton.Name = "BoringsButton"
        Me.BoringsButton.Size = New System.Drawing.Size(140, 24)
        Me.BoringsButton.Text = "Borings"
        '
        'CmbSpts
        '
        Me.CmbSpts.Location = New System.Drawing.Point(446, 120)
        Me.CmbSpts.Name = "CmbSpts"
        Me.CmbSpts.Size = New System.Drawing.Size(140, 24)
        '
        'MainPanel
        '
        Me.MainPanel.Location = New System.Drawing.Point(8, 1492)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(120, 60)
        '
        'WizardTabs
        '
        Me.WizardTabs.Controls.Add(Me.IntroPage)
        Me.WizardTabs.Controls.Add(Me.PipeTabPage)
        Me.WizardTabs.Controls.Add(Me.CorrosionTabPage)
        Me.WizardTabs.Controls.Add(Me.ExaminationTabPage)
        Me.WizardTabs.Controls.Add(Me.ShapeTabPage)
        Me.WizardTabs.Controls.Add(Me.ProtectionTabPage)
        Me.WizardTabs.Location = New System.Drawing.Point(8, 1560)
        Me.WizardTabs.Name = "WizardTabs"
        Me.WizardTabs.Size = New System.Drawing.Size(778, 1254)
        '
        'IntroPage
        '
        Me.IntroPage.Controls.Add(Me.DepthGroup)
        Me.IntroPage.Controls.Add(Me.ContentPanel)
        Me.IntroPage.Location = New System.Drawing.Point(4, 22)
        Me.IntroPage.Name = "IntroPage"
        Me.IntroPage.Size = New System.Drawing.Size(462, 144)
        Me.IntroPage.AutoScroll = True
        Me.IntroPage.Text = "Intro Page"
        '
        'DepthGroup
        '
        Me.DepthGroup.Controls.Add(Me.UserDepthRadio)
        Me.DepthGroup.Controls.Add(Me.AutoDepthRadio)
        Me.DepthGroup.Controls.Add(Me.TitleLabel)
        Me.DepthGroup.Location = New System.Drawing.Point(8, 8)
        Me.DepthGroup.Name = "DepthGroup"
        Me.DepthGroup.Size = New System.Drawing.Size(446, 60)
        Me.DepthGroup.Text = "Depth"
        '
        'UserDepthRadio
        '
        Me.UserDepthRadio.Location = New System.Drawing.Point(8, 20)
        Me.UserDepthRadio.Name = "UserDepthRadio"
        Me.UserDepthRadio.Size = New System.Drawing.Size(140, 24)
        Me.UserDepthRadio.Text = "User Depth"
        '
        'AutoDepthRadio
        '
        Me.AutoDepthRadio.Location = New System.Drawing.Point(154, 20)
        Me.AutoDepthRadio.Name = "AutoDepthRadio"
        Me.AutoDepthRadio.Size = New System.Drawing.Size(140, 24)
        Me.AutoDepthRadio.Text = "Auto Depth"
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(300, 20)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel.Text = "Title"
        '
        'ContentPanel
        '
        Me.ContentPanel.Location = New System.Drawing.Point(8, 76)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(120, 60)
        '
        'PipeTabPage
        '
        Me.PipeTabPage.Controls.Add(Me.PipeSettingsPanel)
        Me.PipeTabPage.Controls.Add(Me.PipeDiagramPanel)
        Me.PipeTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PipeTabPage.Name = "PipeTabPage"
        Me.PipeTabPage.Size = New System.Drawing.Size(674, 228)
        Me.PipeTabPage.AutoScroll = True
        Me.PipeTabPage.Text = "Pipe"
        '
        'PipeSettingsPanel
        '
        Me.PipeSettingsPanel.Controls.Add(Me.PipeNameTextBox)
        Me.PipeSettingsPanel.Controls.Add(Me.PipeNameLabel)
        Me.PipeSettingsPanel.Controls.Add(Me.PipeSizeLabel)
        Me.PipeSettingsPanel.Location = New System.Drawing.Point(8, 8)
        Me.PipeSettingsPanel.Name = "PipeSettingsPanel"
        Me.PipeSettingsPanel.Size = New System.Drawing.Size(446, 60)
        '
        'PipeNameTextBox
        '
        Me.PipeNameTextBox.Location = New System.Drawing.Point(8, 8)
        Me.PipeNameTextBox.Name = "PipeNameTextBox"
        Me.PipeNameTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PipeNameLabel
        '
        Me.PipeNameLabel.Location = New System.Drawing.Point(154, 8)
        Me.PipeNameLabel.Name = "PipeNameLabel"
        Me.PipeNameLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PipeSizeLabel
        '
        Me.PipeSizeLabel.Location = New System.Drawing.Point(300, 8)
        Me.PipeSizeLabel.Name = "PipeSizeLabel"
        Me.PipeSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.PipeSizeLabel.Text = "Pipe Size"
        '
        'PipeDiagramPanel
        '
        Me.PipeDiagramPanel.Controls.Add(Me.PipeSquareImage)
        Me.PipeDiagramPanel.Controls.Add(Me.SquareGroutedImage)
        Me.PipeDiagramPanel.Controls.Add(Me.TypePipeImage)
        Me.PipeDiagramPanel.Controls.Add(Me.TypeSquareShaftImage)
        Me.PipeDiagramPanel.Controls.Add(Me.PipeSquareGroutedRadio)
        Me.PipeDiagramPanel.Controls.Add(Me.SquareGroutedRadio)
        Me.PipeDiagramPanel.Controls.Add(Me.TypePipeRadio)
        Me.PipeDiagramPanel.Controls.Add(Me.TypeSquareShaftRadio)
        Me.PipeDiagramPanel.Location = New System.Drawing.Point(8, 76)
        Me.PipeDiagramPanel.Name = "PipeDiagramPanel"
        Me.PipeDiagramPanel.Size = New System.Drawing.Size(658, 144)
        '
        'PipeSquareImage
        '
        Me.PipeSquareImage.Location = New System.Drawing.Point(8, 8)
        Me.PipeSquareImage.Name = "PipeSquareImage"
        Me.PipeSquareImage.Size = New System.Drawing.Size(120, 100)
        '
        'SquareGroutedImage
        '
        Me.SquareGroutedImage.Location = New System.Drawing.Point(134, 8)
        Me.SquareGroutedImage.Name = "SquareGroutedImage"
        Me.SquareGroutedImage.Size = New System.Drawing.Size(120, 100)
        '
        'TypePipeImage
        '
        Me.TypePipeImage.Location = New System.Drawing.Point(260, 8)
        Me.TypePipeImage.Name = "TypePipeImage"
        Me.TypePipeImage.Size = New System.Drawing.Size(120, 100)
        '
        'TypeSquareShaftImage
        '
        Me.TypeSquareShaftImage.Location = New System.Drawing.Point(386, 8)
        Me.TypeSquareShaftImage.Name = "TypeSquareShaftImage"
        Me.TypeSquareShaftImage.Size = New System.Drawing.Size(120, 100)
        '
        'PipeSquareGroutedRadio
        '
        Me.PipeSquareGroutedRadio.Location = New System.Drawing.Point(512, 8)
        Me.PipeSquareGroutedRadio.Name = "PipeSquareGroutedRadio"
        Me.PipeSquareGroutedRadio.Size = New System.Drawing.Size(140, 24)
        Me.PipeSquareGroutedRadio.Text = "Pipe Square Grouted"
        '
        'SquareGroutedRadio
        '
        Me.SquareGroutedRadio.Location = New System.Drawing.Point(8, 112)
        Me.SquareGroutedRadio.Name = "SquareGroutedRadio"
        Me.SquareGroutedRadio.Size = New System.Drawing.Size(140, 24)
        Me.SquareGroutedRadio.Text = "Square Grouted"
        '
        'TypePipeRadio
        '
        Me.TypePipeRadio.Location = New System.Drawing.Point(154, 112)
        Me.TypePipeRadio.Name = "TypePipeRadio"
        Me.TypePipeRadio.Size = New System.Drawing.Size(140, 24)
        Me.TypePipeRadio.Text = "Type Pipe"
        '
        'TypeSquareShaftRadio
        '
        Me.TypeSquareShaftRadio.Location = New System.Drawing.Point(300, 112)
        Me.TypeSquareShaftRadio.Name = "TypeSquareShaftRadio"
        Me.TypeSquareShaftRadio.Size = New System.Drawing.Size(140, 24)
        Me.TypeSquareShaftRadio.Text = "Type Square Shaft"
        '
        'CorrosionTabPage
        '
        Me.CorrosionTabPage.Controls.Add(Me.CorrosionGroup)
        Me.CorrosionTabPage.Location = New System.Drawing.Point(4, 22)
        Me.CorrosionTabPage.Name = "CorrosionTabPage"
        Me.CorrosionTabPage.Size = New System.Drawing.Size(202, 132)
        Me.CorrosionTabPage.AutoScroll = True
        Me.CorrosionTabPage.Text = "Corrosion"
        '
        'CorrosionGroup
        '
        Me.CorrosionGroup.Controls.Add(Me.PileSectionGroup)
        Me.CorrosionGroup.Location = New System.Drawing.Point(8, 8)
        Me.CorrosionGroup.Name = "CorrosionGroup"
        Me.CorrosionGroup.Size = New System.Drawing.Size(186, 116)
        Me.CorrosionGroup.Text = "Corrosion"
        '
        'PileSectionGroup
        '
        Me.PileSectionGroup.Controls.Add(Me.PileShapeGroup)
        Me.PileSectionGroup.Location = New System.Drawing.Point(8, 20)
        Me.PileSectionGroup.Name = "PileSectionGroup"
        Me.PileSectionGroup.Size = New System.Drawing.Size(170, 88)
        Me.PileSectionGroup.Text = "Pile Section"
        '
        'PileShapeGroup
        '
        Me.PileShapeGroup.Controls.Add(Me.PileSectionComboBox)
        Me.PileShapeGroup.Location = New System.Drawing.Point(8, 20)
        Me.PileShapeGroup.Name = "PileShapeGroup"
        Me.PileShapeGroup.Size = New System.Drawing.Size(154, 60)
        Me.PileShapeGroup.Text = "Pile Shape"
        '
        'PileSectionComboBox
        '
        Me.PileSectionComboBox.Location = New System.Drawing.Point(8, 20)
        Me.PileSectionComboBox.Name = "PileSectionComboBox"
        Me.PileSectionComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExaminationTabPage
        '
        Me.ExaminationTabPage.Controls.Add(Me.ExaminationGroup)
        Me.ExaminationTabPage.Controls.Add(Me.ExaminationPanel)
        Me.ExaminationTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ExaminationTabPage.Name = "ExaminationTabPage"
        Me.ExaminationTabPage.Size = New System.Drawing.Size(754, 172)
        Me.ExaminationTabPage.AutoScroll = True
        Me.ExaminationTabPage.Text = "Examination"
        '
        'ExaminationGroup
        '
        Me.ExaminationGroup.Controls.Add(Me.ExaminationTextBox)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationLabel)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationValueLabel)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationValueTextBox)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationUnitLabel)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationNoteLabel)
        Me.ExaminationGroup.Controls.Add(Me.ExaminationStatusLabel)
        Me.ExaminationGroup.Location = New System.Drawing.Point(8, 8)
        Me.ExaminationGroup.Name = "ExaminationGroup"
        Me.ExaminationGroup.Size = New System.Drawing.Size(738, 80)
        Me.ExaminationGroup.Text = "Examination"
        '
        'ExaminationTextBox
        '
        Me.ExaminationTextBox.Location = New System.Drawing.Point(8, 20)
        Me.ExaminationTextBox.Name = "ExaminationTextBox"
        Me.ExaminationTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExaminationLabel
        '
        Me.ExaminationLabel.Location = New System.Drawing.Point(154, 20)
        Me.ExaminationLabel.Name = "ExaminationLabel"
        Me.ExaminationLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ExaminationValueLabel
        '
        Me.ExaminationValueLabel.Location = New System.Drawing.Point(300, 20)
        Me.ExaminationValueLabel.Name = "ExaminationValueLabel"
        Me.ExaminationValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExaminationValueLabel.Text = "Examination Value"
        '
        'ExaminationValueTextBox
        '
        Me.ExaminationValueTextBox.Location = New System.Drawing.Point(446, 20)
        Me.ExaminationValueTextBox.Name = "ExaminationValueTextBox"
        Me.ExaminationValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExaminationUnitLabel
        '
        Me.ExaminationUnitLabel.Location = New System.Drawing.Point(592, 20)
        Me.ExaminationUnitLabel.Name = "ExaminationUnitLabel"
        Me.ExaminationUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ExaminationNoteLabel
        '
        Me.ExaminationNoteLabel.Location = New System.Drawing.Point(8, 48)
        Me.ExaminationNoteLabel.Name = "ExaminationNoteLabel"
        Me.ExaminationNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExaminationNoteLabel.Text = "Examination Note"
        '
        'ExaminationStatusLabel
        '
        Me.ExaminationStatusLabel.Location = New System.Drawing.Point(154, 48)
        Me.ExaminationStatusLabel.Name = "ExaminationStatusLabel"
        Me.ExaminationStatusLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExaminationStatusLabel.Text = "Examination Status"
        '
        'ExaminationPanel
        '
        Me.ExaminationPanel.Controls.Add(Me.DepthLabel)
        Me.ExaminationPanel.Controls.Add(Me.DepthValueLabel)
        Me.ExaminationPanel.Controls.Add(Me.DepthUnitLabel)
        Me.ExaminationPanel.Controls.Add(Me.DepthNoteLabel)
        Me.ExaminationPanel.Controls.Add(Me.DepthStatusLabel)
        Me.ExaminationPanel.Controls.Add(Me.DepthHintLabel)
        Me.ExaminationPanel.Location = New System.Drawing.Point(8, 96)
        Me.ExaminationPanel.Name = "ExaminationPanel"
        Me.ExaminationPanel.Size = New System.Drawing.Size(738, 68)
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(8, 8)
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthLabel.Text = "Depth"
        '
        'DepthValueLabel
        '
        Me.DepthValueLabel.Location = New System.Drawing.Point(154, 8)
        Me.DepthValueLabel.Name = "DepthValueLabel"
        Me.DepthValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthValueLabel.Text = "Depth Value"
        '
        'DepthUnitLabel
        '
        Me.DepthUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.DepthUnitLabel.Name = "DepthUnitLabel"
        Me.DepthUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthUnitLabel.Text = "Depth Unit"
        '
        'DepthNoteLabel
        '
        Me.DepthNoteLabel.Location = New System.Drawing.Point(446, 8)
        Me.DepthNoteLabel.Name = "DepthNoteLabel"
        Me.DepthNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthNoteLabel.Text = "Depth Note"
        '
        'DepthStatusLabel
        '
        Me.DepthStatusLabel.Location = New System.Drawing.Point(592, 8)
        Me.DepthStatusLabel.Name = "DepthStatusLabel"
        Me.DepthStatusLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthStatusLabel.Text = "Depth Status"
        '
        'DepthHintLabel
        '
        Me.DepthHintLabel.Location = New System.Drawing.Point(8, 36)
        Me.DepthHintLabel.Name = "DepthHintLabel"
        Me.DepthHintLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthHintLabel.Text = "Depth Hint"
        '
        'ShapeTabPage
        '
        Me.ShapeTabPage.Controls.Add(Me.ShapeOptionsGroup)
        Me.ShapeTabPage.Controls.Add(Me.ShapeDetailsGroup)
        Me.ShapeTabPage.Controls.Add(Me.ProtectionGroup)
        Me.ShapeTabPage.Controls.Add(Me.CodeGroup)
        Me.ShapeTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ShapeTabPage.Name = "ShapeTabPage"
        Me.ShapeTabPage.Size = New System.Drawing.Size(754, 308)
        Me.ShapeTabPage.AutoScroll = True
        Me.ShapeTabPage.Text = "Shape"
        '
        'ShapeOptionsGroup
        '
        Me.ShapeOptionsGroup.Controls.Add(Me.ShapePanel)
        Me.ShapeOptionsGroup.Location = New System.Drawing.Point(8, 8)
        Me.ShapeOptionsGroup.Name = "ShapeOptionsGroup"
        Me.ShapeOptionsGroup.Size = New System.Drawing.Size(136, 88)
        Me.ShapeOptionsGroup.Text = "Shape Options"
        '
        'ShapePanel
        '
        Me.ShapePanel.Location = New System.Drawing.Point(8, 20)
        Me.ShapePanel.Name = "ShapePanel"
        Me.ShapePanel.Size = New System.Drawing.Size(120, 60)
        '
        'ShapeDetailsGroup
        '
        Me.ShapeDetailsGroup.Controls.Add(Me.ShapeLabel)
        Me.ShapeDetailsGroup.Controls.Add(Me.ShapeValueLabel)
        Me.ShapeDetailsGroup.Controls.Add(Me.ShapeTextBox)
        Me.ShapeDetailsGroup.Location = New System.Drawing.Point(8, 104)
        Me.ShapeDetailsGroup.Name = "ShapeDetailsGroup"
        Me.ShapeDetailsGroup.Size = New System.Drawing.Size(446, 60)
        Me.ShapeDetailsGroup.Text = "Shape Details"
        '
        'ShapeLabel
        '
        Me.ShapeLabel.Location = New System.Drawing.Point(8, 20)
        Me.ShapeLabel.Name = "ShapeLabel"
        Me.ShapeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ShapeLabel.Text = "Shape"
        '
        'ShapeValueLabel
        '
        Me.ShapeValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.ShapeValueLabel.Name = "ShapeValueLabel"
        Me.ShapeValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ShapeValueLabel.Text = "Shape Value"
        '
        'ShapeTextBox
        '
        Me.ShapeTextBox.Location = New System.Drawing.Point(300, 20)
        Me.ShapeTextBox.Name = "ShapeTextBox"
        Me.ShapeTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProtectionGroup
        '
        Me.ProtectionGroup.Controls.Add(Me.ProtectTypeComboBox)
        Me.ProtectionGroup.Controls.Add(Me.ExamineCorrosionCheckBox)
        Me.ProtectionGroup.Location = New System.Drawing.Point(8, 172)
        Me.ProtectionGroup.Name = "ProtectionGroup"
        Me.ProtectionGroup.Size = New System.Drawing.Size(300, 60)
        Me.ProtectionGroup.Text = "Protection"
        '
        'ProtectTypeComboBox
        '
        Me.ProtectTypeComboBox.Location = New System.Drawing.Point(8, 20)
        Me.ProtectTypeComboBox.Name = "ProtectTypeComboBox"
        Me.ProtectTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExamineCorrosionCheckBox
        '
        Me.ExamineCorrosionCheckBox.Location = New System.Drawing.Point(154, 20)
        Me.ExamineCorrosionCheckBox.Name = "ExamineCorrosionCheckBox"
        Me.ExamineCorrosionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ExamineCorrosionCheckBox.Text = "Examine Corrosion"
        '
        'CodeGroup
        '
        Me.CodeGroup.Controls.Add(Me.CodeLabel)
        Me.CodeGroup.Controls.Add(Me.CodeValueLabel)
        Me.CodeGroup.Controls.Add(Me.CodeTextBox)
        Me.CodeGroup.Controls.Add(Me.CodeComboBox)
        Me.CodeGroup.Controls.Add(Me.CodeCheckBox)
        Me.CodeGroup.Location = New System.Drawing.Point(8, 240)
        Me.CodeGroup.Name = "CodeGroup"
        Me.CodeGroup.Size = New System.Drawing.Size(738, 60)
        Me.CodeGroup.Text = "Code"
        '
        'CodeLabel
        '
        Me.CodeLabel.Location = New System.Drawing.Point(8, 20)
        Me.CodeLabel.Name = "CodeLabel"
        Me.CodeLabel.Size = New System.Drawing.Size(140, 24)
        Me.CodeLabel.Text = "Code"
        '
        'CodeValueLabel
        '
        Me.CodeValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.CodeValueLabel.Name = "CodeValueLabel"
        Me.CodeValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.CodeValueLabel.Text = "Code Value"
        '
        'CodeTextBox
        '
        Me.CodeTextBox.Location = New System.Drawing.Point(300, 20)
        Me.CodeTextBox.Name = "CodeTextBox"
        Me.CodeTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CodeComboBox
        '
        Me.CodeComboBox.Location = New System.Drawing.Point(446, 20)
        Me.CodeComboBox.Name = "CodeComboBox"
        Me.CodeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'CodeCheckBox
        '
        Me.CodeCheckBox.Location = New System.Drawing.Point(592, 20)
        Me.CodeCheckBox.Name = "CodeCheckBox"
        Me.CodeCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.CodeCheckBox.Text = "Code"
        '
        'ProtectionTabPage
        '
        Me.ProtectionTabPage.Controls.Add(Me.ProtectionOptionsGroup)
        Me.ProtectionTabPage.Controls.Add(Me.ProtectionPanel)
        Me.ProtectionTabPage.Controls.Add(Me.ProtectionNoteGroup)
        Me.ProtectionTabPage.Controls.Add(Me.DetailsPanel)
        Me.ProtectionTabPage.Controls.Add(Me.DrilledPanel)
        Me.ProtectionTabPage.Controls.Add(Me.DispersionPanel)
        Me.ProtectionTabPage.Controls.Add(Me.LimitPanel)
        Me.ProtectionTabPage.Controls.Add(Me.ButtonPanel)
        Me.ProtectionTabPage.Controls.Add(Me.MainPanel3)
        Me.ProtectionTabPage.Controls.Add(Me.LeftPanel)
        Me.ProtectionTabPage.Controls.Add(Me.RightPanel)
        Me.ProtectionTabPage.Controls.Add(Me.PanelLimitTension)
        Me.ProtectionTabPage.Controls.Add(Me.PanelTexasCone)
        Me.ProtectionTabPage.Controls.Add(Me.EditPanel)
        Me.ProtectionTabPage.Controls.Add(Me.OptionsGroup)
        Me.ProtectionTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ProtectionTabPage.Name = "ProtectionTabPage"
        Me.ProtectionTabPage.Size = New System.Drawing.Size(770, 1224)
        Me.ProtectionTabPage.AutoScroll = True
        Me.ProtectionTabPage.Text = "Protection"
        '
        'ProtectionOptionsGroup
        '
        Me.ProtectionOptionsGroup.Controls.Add(Me.ProtectionDetailsGroup)
        Me.ProtectionOptionsGroup.Location = New System.Drawing.Point(8, 8)
        Me.ProtectionOptionsGroup.Name = "ProtectionOptionsGroup"
        Me.ProtectionOptionsGroup.Size = New System.Drawing.Size(754, 88)
        Me.ProtectionOptionsGroup.Text = "Protection Options"
        '
        'ProtectionDetailsGroup
        '
        Me.ProtectionDetailsGroup.Controls.Add(Me.CodeCombo)
        Me.ProtectionDetailsGroup.Controls.Add(Me.ProtectionTextBox)
        Me.ProtectionDetailsGroup.Controls.Add(Me.ProtectionLabel)
        Me.ProtectionDetailsGroup.Controls.Add(Me.ProtectionValueTextBox)
        Me.ProtectionDetailsGroup.Controls.Add(Me.ProtectionValueLabel)
        Me.ProtectionDetailsGroup.Location = New System.Drawing.Point(8, 20)
        Me.ProtectionDetailsGroup.Name = "ProtectionDetailsGroup"
        Me.ProtectionDetailsGroup.Size = New System.Drawing.Size(738, 60)
        Me.ProtectionDetailsGroup.Text = "Protection Details"
        '
        'CodeCombo
        '
        Me.CodeCombo.Location = New System.Drawing.Point(8, 20)
        Me.CodeCombo.Name = "CodeCombo"
        Me.CodeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ProtectionTextBox
        '
        Me.ProtectionTextBox.Location = New System.Drawing.Point(154, 20)
        Me.ProtectionTextBox.Name = "ProtectionTextBox"
        Me.ProtectionTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProtectionLabel
        '
        Me.ProtectionLabel.Location = New System.Drawing.Point(300, 20)
        Me.ProtectionLabel.Name = "ProtectionLabel"
        Me.ProtectionLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProtectionLabel.Text = "Protection"
        '
        'ProtectionValueTextBox
        '
        Me.ProtectionValueTextBox.Location = New System.Drawing.Point(446, 20)
        Me.ProtectionValueTextBox.Name = "ProtectionValueTextBox"
        Me.ProtectionValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProtectionValueLabel
        '
        Me.ProtectionValueLabel.Location = New System.Drawing.Point(592, 20)
        Me.ProtectionValueLabel.Name = "ProtectionValueLabel"
        Me.ProtectionValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProtectionValueLabel.Text = "Protection Value"
        '
        'ProtectionPanel
        '
        Me.ProtectionPanel.Controls.Add(Me.ProtectionNoteTextBox)
        Me.ProtectionPanel.Controls.Add(Me.ProtectionNoteLabel)
        Me.ProtectionPanel.Location = New System.Drawing.Point(8, 104)
        Me.ProtectionPanel.Name = "ProtectionPanel"
        Me.ProtectionPanel.Size = New System.Drawing.Size(300, 60)
        '
        'ProtectionNoteTextBox
        '
        Me.ProtectionNoteTextBox.Location = New System.Drawing.Point(8, 8)
        Me.ProtectionNoteTextBox.Name = "ProtectionNoteTextBox"
        Me.ProtectionNoteTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ProtectionNoteLabel
        '
        Me.ProtectionNoteLabel.Location = New System.Drawing.Point(154, 8)
        Me.ProtectionNoteLabel.Name = "ProtectionNoteLabel"
        Me.ProtectionNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.ProtectionNoteLabel.Text = "Protection Note"
        '
        'ProtectionNoteGroup
        '
        Me.ProtectionNoteGroup.Controls.Add(Me.IncludeCorrosionCheck)
        Me.ProtectionNoteGroup.Controls.Add(Me.CorrosionTypeCombo)
        Me.ProtectionNoteGroup.Controls.Add(Me.ToolButton)
        Me.ProtectionNoteGroup.Controls.Add(Me.DisturbFactorsButton)
        Me.ProtectionNoteGroup.Controls.Add(Me.FactorCombo)
        Me.ProtectionNoteGroup.Controls.Add(Me.ApplyButton)
        Me.ProtectionNoteGroup.Controls.Add(Me.CancelButton2)
        Me.ProtectionNoteGroup.Controls.Add(Me.ResetButton)
        Me.ProtectionNoteGroup.Controls.Add(Me.CoefficientLabel)
        Me.ProtectionNoteGroup.Controls.Add(Me.FirstValueBox)
        Me.ProtectionNoteGroup.Controls.Add(Me.SecondValueBox)
        Me.ProtectionNoteGroup.Controls.Add(Me.ThirdValueBox)
        Me.ProtectionNoteGroup.Controls.Add(Me.RatioLabel)
        Me.ProtectionNoteGroup.Controls.Add(Me.DepthLabel3)
        Me.ProtectionNoteGroup.Controls.Add(Me.DiameterLabel2)
        Me.ProtectionNoteGroup.Controls.Add(Me.PipeMaterialCombo)
        Me.ProtectionNoteGroup.Location = New System.Drawing.Point(8, 172)
        Me.ProtectionNoteGroup.Name = "ProtectionNoteGroup"
        Me.ProtectionNoteGroup.Size = New System.Drawing.Size(738, 136)
        Me.ProtectionNoteGroup.Text = "Protection Note"
        '
        'IncludeCorrosionCheck
        '
        Me.IncludeCorrosionCheck.Location = New System.Drawing.Point(8, 20)
        Me.IncludeCorrosionCheck.Name = "IncludeCorrosionCheck"
        Me.IncludeCorrosionCheck.Size = New System.Drawing.Size(140, 24)
        Me.IncludeCorrosionCheck.Text = "Include Corrosion"
        '
        'CorrosionTypeCombo
        '
        Me.CorrosionTypeCombo.Location = New System.Drawing.Point(154, 20)
        Me.CorrosionTypeCombo.Name = "CorrosionTypeCombo"
        Me.CorrosionTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ToolButton
        '
        Me.ToolButton.Location = New System.Drawing.Point(300, 20)
        Me.ToolButton.Name = "ToolButton"
        Me.ToolButton.Size = New System.Drawing.Size(140, 24)
        Me.ToolButton.Text = "Tool"
        '
        'DisturbFactorsButton
        '
        Me.DisturbFactorsButton.Location = New System.Drawing.Point(446, 20)
        Me.DisturbFactorsButton.Name = "DisturbFactorsButton"
        Me.DisturbFactorsButton.Size = New System.Drawing.Size(140, 24)
        Me.DisturbFactorsButton.Text = "Disturb Factors"
        '
        'FactorCombo
        '
        Me.FactorCombo.Location = New System.Drawing.Point(592, 20)
        Me.FactorCombo.Name = "FactorCombo"
        Me.FactorCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(8, 48)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(140, 24)
        Me.ApplyButton.Text = "Apply"
        '
        'CancelButton2
        '
        Me.CancelButton2.Location = New System.Drawing.Point(154, 48)
        Me.CancelButton2.Name = "CancelButton2"
        Me.CancelButton2.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton2.Text = "Cancel 2"
        '
        'ResetButton
        '
        Me.ResetButton.Location = New System.Drawing.Point(300, 48)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(140, 24)
        Me.ResetButton.Text = "Reset"
        '
        'CoefficientLabel
        '
        Me.CoefficientLabel.Location = New System.Drawing.Point(446, 48)
        Me.CoefficientLabel.Name = "CoefficientLabel"
        Me.CoefficientLabel.Size = New System.Drawing.Size(140, 24)
        Me.CoefficientLabel.Text = "Coefficient"
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Location = New System.Drawing.Point(592, 48)
        Me.FirstValueBox.Name = "FirstValueBox"
        Me.FirstValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(8, 76)
        Me.SecondValueBox.Name = "SecondValueBox"
        Me.SecondValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirdValueBox
        '
        Me.ThirdValueBox.Location = New System.Drawing.Point(154, 76)
        Me.ThirdValueBox.Name = "ThirdValueBox"
        Me.ThirdValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'RatioLabel
        '
        Me.RatioLabel.Location = New System.Drawing.Point(300, 76)
        Me.RatioLabel.Name = "RatioLabel"
        Me.RatioLabel.Size = New System.Drawing.Size(140, 24)
        Me.RatioLabel.Text = "Ratio"
        '
        'DepthLabel3
        '
        Me.DepthLabel3.Location = New System.Drawing.Point(446, 76)
        Me.DepthLabel3.Name = "DepthLabel3"
        Me.DepthLabel3.Size = New System.Drawing.Size(140, 24)
        Me.DepthLabel3.Text = "Depth 3"
        '
        'DiameterLabel2
        '
        Me.DiameterLabel2.Location = New System.Drawing.Point(592, 76)
        Me.DiameterLabel2.Name = "DiameterLabel2"
        Me.DiameterLabel2.Size = New System.Drawing.Size(140, 24)
        Me.DiameterLabel2.Text = "Diameter 2"
        '
        'PipeMaterialCombo
        '
        Me.PipeMaterialCombo.Location = New System.Drawing.Point(8, 104)
        Me.PipeMaterialCombo.Name = "PipeMaterialCombo"
        Me.PipeMaterialCombo.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.DetailsTitleLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsTextBox)
        Me.DetailsPanel.Controls.Add(Me.DetailsUnitLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsNoteLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsValueLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsInputBox)
        Me.DetailsPanel.Controls.Add(Me.DetailsCaptionLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsHintLabel)
        Me.DetailsPanel.Controls.Add(Me.DetailsExtraBox)
        Me.DetailsPanel.Controls.Add(Me.DetailsExtraLabel)
        Me.DetailsPanel.Controls.Add(Me.ChkIsDd)
        Me.DetailsPanel.Location = New System.Drawing.Point(8, 316)
        Me.DetailsPanel.Name = "DetailsPanel"
        Me.DetailsPanel.Size = New System.Drawing.Size(738, 96)
        '
        'DetailsTitleLabel
        '
        Me.DetailsTitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.DetailsTitleLabel.Name = "DetailsTitleLabel"
        Me.DetailsTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailsTitleLabel.Text = "Details Title"
        '
        'DetailsTextBox
        '
        Me.DetailsTextBox.Location = New System.Drawing.Point(154, 8)
        Me.DetailsTextBox.Name = "DetailsTextBox"
        Me.DetailsTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsUnitLabel
        '
        Me.DetailsUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.DetailsUnitLabel.Name = "DetailsUnitLabel"
        Me.DetailsUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsNoteLabel
        '
        Me.DetailsNoteLabel.Location = New System.Drawing.Point(446, 8)
        Me.DetailsNoteLabel.Name = "DetailsNoteLabel"
        Me.DetailsNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailsNoteLabel.Text = "Details Note"
        '
        'DetailsValueLabel
        '
        Me.DetailsValueLabel.Location = New System.Drawing.Point(592, 8)
        Me.DetailsValueLabel.Name = "DetailsValueLabel"
        Me.DetailsValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailsValueLabel.Text = "Details Value"
        '
        'DetailsInputBox
        '
        Me.DetailsInputBox.Location = New System.Drawing.Point(8, 36)
        Me.DetailsInputBox.Name = "DetailsInputBox"
        Me.DetailsInputBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsCaptionLabel
        '
        Me.DetailsCaptionLabel.Location = New System.Drawing.Point(154, 36)
        Me.DetailsCaptionLabel.Name = "DetailsCaptionLabel"
        Me.DetailsCaptionLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsHintLabel
        '
        Me.DetailsHintLabel.Location = New System.Drawing.Point(300, 36)
        Me.DetailsHintLabel.Name = "DetailsHintLabel"
        Me.DetailsHintLabel.Size = New System.Drawing.Size(140, 24)
        Me.DetailsHintLabel.Text = "Details Hint"
        '
        'DetailsExtraBox
        '
        Me.DetailsExtraBox.Location = New System.Drawing.Point(446, 36)
        Me.DetailsExtraBox.Name = "DetailsExtraBox"
        Me.DetailsExtraBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsExtraLabel
        '
        Me.DetailsExtraLabel.Location = New System.Drawing.Point(592, 36)
        Me.DetailsExtraLabel.Name = "DetailsExtraLabel"
        Me.DetailsExtraLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ChkIsDd
        '
        Me.ChkIsDd.Location = New System.Drawing.Point(8, 64)
        Me.ChkIsDd.Name = "ChkIsDd"
        Me.ChkIsDd.Size = New System.Drawing.Size(140, 24)
        Me.ChkIsDd.Text = "Chk Is Dd"
        '
        'DrilledPanel
        '
        Me.DrilledPanel.Location = New System.Drawing.Point(8, 420)
        Me.DrilledPanel.Name = "DrilledPanel"
        Me.DrilledPanel.Size = New System.Drawing.Size(120, 60)
        '
        'DispersionPanel
        '
        Me.DispersionPanel.Controls.Add(Me.DispersionLabel)
        Me.DispersionPanel.Controls.Add(Me.CmbCptList)
        Me.DispersionPanel.Controls.Add(Me.LayerLabel)
        Me.DispersionPanel.Controls.Add(Me.LayerUnitLabel)
        Me.DispersionPanel.Controls.Add(Me.FirstButton)
        Me.DispersionPanel.Location = New System.Drawing.Point(8, 488)
        Me.DispersionPanel.Name = "DispersionPanel"
        Me.DispersionPanel.Size = New System.Drawing.Size(738, 60)
        '
        'DispersionLabel
        '
        Me.DispersionLabel.Location = New System.Drawing.Point(8, 8)
        Me.DispersionLabel.Name = "DispersionLabel"
        Me.DispersionLabel.Size = New System.Drawing.Size(140, 24)
        Me.DispersionLabel.Text = "Dispersion"
        '
        'CmbCptList
        '
        Me.CmbCptList.Location = New System.Drawing.Point(154, 8)
        Me.CmbCptList.Name = "CmbCptList"
        Me.CmbCptList.Size = New System.Drawing.Size(140, 24)
        '
        'LayerLabel
        '
        Me.LayerLabel.Location = New System.Drawing.Point(300, 8)
        Me.LayerLabel.Name = "LayerLabel"
        Me.LayerLabel.Size = New System.Drawing.Size(140, 24)
        Me.LayerLabel.Text = "Layer"
        '
        'LayerUnitLabel
        '
        Me.LayerUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.LayerUnitLabel.Name = "LayerUnitLabel"
        Me.LayerUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.LayerUnitLabel.Text = "Layer Unit"
        '
        'FirstButton
        '
        Me.FirstButton.Location = New System.Drawing.Point(592, 8)
        Me.FirstButton.Name = "FirstButton"
        Me.FirstButton.Size = New System.Drawing.Size(140, 24)
        Me.FirstButton.Text = "First"
        '
        'LimitPanel
        '
        Me.LimitPanel.Controls.Add(Me.SecondButton)
        Me.LimitPanel.Controls.Add(Me.ThirdButton)
        Me.LimitPanel.Location = New System.Drawing.Point(8, 556)
        Me.LimitPanel.Name = "LimitPanel"
        Me.LimitPanel.Size = New System.Drawing.Size(300, 60)
        '
        'SecondButton
        '
        Me.SecondButton.Location = New System.Drawing.Point(8, 8)
        Me.SecondButton.Name = "SecondButton"
        Me.SecondButton.Size = New System.Drawing.Size(140, 24)
        Me.SecondButton.Text = "Second"
        '
        'ThirdButton
        '
        Me.ThirdButton.Location = New System.Drawing.Point(154, 8)
        Me.ThirdButton.Name = "ThirdButton"
        Me.ThirdButton.Size = New System.Drawing.Size(140, 24)
        Me.ThirdButton.Text = "Third"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.TitleLabel3)
        Me.ButtonPanel.Controls.Add(Me.CmbSecond)
        Me.ButtonPanel.Location = New System.Drawing.Point(8, 624)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(300, 60)
        '
        'TitleLabel3
        '
        Me.TitleLabel3.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel3.Name = "TitleLabel3"
        Me.TitleLabel3.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel3.Text = "Title 3"
        '
        'CmbSecond
        '
        Me.CmbSecond.Location = New System.Drawing.Point(154, 8)
        Me.CmbSecond.Name = "CmbSecond"
        Me.CmbSecond.Size = New System.Drawing.Size(140, 24)
        '
        'MainPanel3
        '
        Me.MainPanel3.Controls.Add(Me.MainTextBox)
        Me.MainPanel3.Controls.Add(Me.CmbBm)
        Me.MainPanel3.Location = New System.Drawing.Point(8, 692)
        Me.MainPanel3.Name = "MainPanel3"
        Me.MainPanel3.Size = New System.Drawing.Size(300, 60)
        '
        'MainTextBox
        '
        Me.MainTextBox.Location = New System.Drawing.Point(8, 8)
        Me.MainTextBox.Name = "MainTextBox"
        Me.MainTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CmbBm
        '
        Me.CmbBm.Location = New System.Drawing.Point(154, 8)
        Me.CmbBm.Name = "CmbBm"
        Me.CmbBm.Size = New System.Drawing.Size(140, 24)
        '
        'LeftPanel
        '
        Me.LeftPanel.Location = New System.Drawing.Point(8, 760)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(120, 60)
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.RightLabel)
        Me.RightPanel.Controls.Add(Me.CmbRiskBased)
        Me.RightPanel.Location = New System.Drawing.Point(8, 828)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(300, 60)
        '
        'RightLabel
        '
        Me.RightLabel.Location = New System.Drawing.Point(8, 8)
        Me.RightLabel.Name = "RightLabel"
        Me.RightLabel.Size = New System.Drawing.Size(140, 24)
        Me.RightLabel.Text = "Right"
        '
        'CmbRiskBased
        '
        Me.CmbRiskBased.Location = New System.Drawing.Point(154, 8)
        Me.CmbRiskBased.Name = "CmbRiskBased"
        Me.CmbRiskBased.Size = New System.Drawing.Size(140, 24)
        '
        'PanelLimitTension
        '
        Me.PanelLimitTension.Controls.Add(Me.RiskLabel)
        Me.PanelLimitTension.Controls.Add(Me.RiskTextBox)
        Me.PanelLimitTension.Controls.Add(Me.ChkLimitTension)
        Me.PanelLimitTension.Location = New System.Drawing.Point(8, 896)
        Me.PanelLimitTension.Name = "PanelLimitTension"
        Me.PanelLimitTension.Size = New System.Drawing.Size(446, 60)
        '
        'RiskLabel
        '
        Me.RiskLabel.Location = New System.Drawing.Point(8, 8)
        Me.RiskLabel.Name = "RiskLabel"
        Me.RiskLabel.Size = New System.Drawing.Size(140, 24)
        Me.RiskLabel.Text = "Risk"
        '
        'RiskTextBox
        '
        Me.RiskTextBox.Location = New System.Drawing.Point(154, 8)
        Me.RiskTextBox.Name = "RiskTextBox"
        Me.RiskTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ChkLimitTension
        '
        Me.ChkLimitTension.Location = New System.Drawing.Point(300, 8)
        Me.ChkLimitTension.Name = "ChkLimitTension"
        Me.ChkLimitTension.Size = New System.Drawing.Size(140, 24)
        Me.ChkLimitTension.Text = "Chk Limit Tension"
        '
        'PanelTexasCone
        '
        Me.PanelTexasCone.Controls.Add(Me.TensionLabel)
        Me.PanelTexasCone.Controls.Add(Me.CmbTxCone)
        Me.PanelTexasCone.Controls.Add(Me.IdealButton)
        Me.PanelTexasCone.Controls.Add(Me.IdealLabel)
        Me.PanelTexasCone.Controls.Add(Me.ImportPipeButton)
        Me.PanelTexasCone.Controls.Add(Me.EditDcpButton)
        Me.PanelTexasCone.Location = New System.Drawing.Point(8, 964)
        Me.PanelTexasCone.Name = "PanelTexasCone"
        Me.PanelTexasCone.Size = New System.Drawing.Size(738, 68)
        '
        'TensionLabel
        '
        Me.TensionLabel.Location = New System.Drawing.Point(8, 8)
        Me.TensionLabel.Name = "TensionLabel"
        Me.TensionLabel.Size = New System.Drawing.Size(140, 24)
        Me.TensionLabel.Text = "Tension"
        '
        'CmbTxCone
        '
        Me.CmbTxCone.Location = New System.Drawing.Point(154, 8)
        Me.CmbTxCone.Name = "CmbTxCone"
        Me.CmbTxCone.Size = New System.Drawing.Size(140, 24)
        '
        'IdealButton
        '
        Me.IdealButton.Location = New System.Drawing.Point(300, 8)
        Me.IdealButton.Name = "IdealButton"
        Me.IdealButton.Size = New System.Drawing.Size(140, 24)
        Me.IdealButton.Text = "Ideal"
        '
        'IdealLabel
        '
        Me.IdealLabel.Location = New System.Drawing.Point(446, 8)
        Me.IdealLabel.Name = "IdealLabel"
        Me.IdealLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ImportPipeButton
        '
        Me.ImportPipeButton.Location = New System.Drawing.Point(592, 8)
        Me.ImportPipeButton.Name = "ImportPipeButton"
        Me.ImportPipeButton.Size = New System.Drawing.Size(140, 24)
        Me.ImportPipeButton.Text = "Import Pipe"
        '
        'EditDcpButton
        '
        Me.EditDcpButton.Location = New System.Drawing.Point(8, 36)
        Me.EditDcpButton.Name = "EditDcpButton"
        Me.EditDcpButton.Size = New System.Drawing.Size(140, 24)
        Me.EditDcpButton.Text = "Edit Dcp"
        '
        'EditPanel
        '
        Me.EditPanel.Controls.Add(Me.CmbDcp)
        Me.EditPanel.Controls.Add(Me.EditLabel)
        Me.EditPanel.Controls.Add(Me.EditUnitLabel)
        Me.EditPanel.Controls.Add(Me.EditCheck)
        Me.EditPanel.Location = New System.Drawing.Point(8, 1040)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(592, 60)
        '
        'CmbDcp
        '
        Me.CmbDcp.Location = New System.Drawing.Point(8, 8)
        Me.CmbDcp.Name = "CmbDcp"
        Me.CmbDcp.Size = New System.Drawing.Size(140, 24)
        '
        'EditLabel
        '
        Me.EditLabel.Location = New System.Drawing.Point(154, 8)
        Me.EditLabel.Name = "EditLabel"
        Me.EditLabel.Size = New System.Drawing.Size(140, 24)
        Me.EditLabel.Text = "Edit"
        '
        'EditUnitLabel
        '
        Me.EditUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.EditUnitLabel.Name = "EditUnitLabel"
        Me.EditUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.EditUnitLabel.Text = "Edit Unit"
        '
        'EditCheck
        '
        Me.EditCheck.Location = New System.Drawing.Point(446, 8)
        Me.EditCheck.Name = "EditCheck"
        Me.EditCheck.Size = New System.Drawing.Size(140, 24)
        Me.EditCheck.Text = "Edit"
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.OptionsLabel)
        Me.OptionsGroup.Controls.Add(Me.MapButton)
        Me.OptionsGroup.Controls.Add(Me.MapTextBox)
        Me.OptionsGroup.Controls.Add(Me.InfoLabelOne)
        Me.OptionsGroup.Controls.Add(Me.GeneralInfoAoBox)
        Me.OptionsGroup.Controls.Add(Me.InfoLabelTwo)
        Me.OptionsGroup.Controls.Add(Me.GeneralInfoAmBox)
        Me.OptionsGroup.Controls.Add(Me.InfoLabelThree)
        Me.OptionsGroup.Controls.Add(Me.GeneralInfoApBox)
        Me.OptionsGroup.Controls.Add(Me.InfoLabelFour)
        Me.OptionsGroup.Controls.Add(Me.TorqueProfilesButton)
        Me.OptionsGroup.Location = New System.Drawing.Point(8, 1108)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(738, 108)
        Me.OptionsGroup.Text = "Options"
        '
        'OptionsLabel
        '
        Me.OptionsLabel.Location = New System.Drawing.Point(8, 20)
        Me.OptionsLabel.Name = "OptionsLabel"
        Me.OptionsLabel.Size = New System.Drawing.Size(140, 24)
        Me.OptionsLabel.Text = "Options"
        '
        'MapButton
        '
        Me.MapButton.Location = New System.Drawing.Point(154, 20)
        Me.MapButton.Name = "MapButton"
        Me.MapButton.Size = New System.Drawing.Size(140, 24)
        Me.MapButton.Text = "Map"
        '
        'MapTextBox
        '
        Me.MapTextBox.Location = New System.Drawing.Point(300, 20)
        Me.MapTextBox.Name = "MapTextBox"
        Me.MapTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'InfoLabelOne
        '
        Me.InfoLabelOne.Location = New System.Drawing.Point(446, 20)
        Me.InfoLabelOne.Name = "InfoLabelOne"
        Me.InfoLabelOne.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelOne.Text = "Info Label One"
        '
        'GeneralInfoAoBox
        '
        Me.GeneralInfoAoBox.Location = New System.Drawing.Point(592, 20)
        Me.GeneralInfoAoBox.Name = "GeneralInfoAoBox"
        Me.GeneralInfoAoBox.Size = New System.Drawing.Size(140, 24)
        '
        'InfoLabelTwo
        '
        Me.InfoLabelTwo.Location = New System.Drawing.Point(8, 48)
        Me.InfoLabelTwo.Name = "InfoLabelTwo"
        Me.InfoLabelTwo.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelTwo.Text = "Info Label Two"
        '
        'GeneralInfoAmBox
        '
        Me.GeneralInfoAmBox.Location = New System.Drawing.Point(154, 48)
        Me.GeneralInfoAmBox.Name = "GeneralInfoAmBox"
        Me.GeneralInfoAmBox.Size = New System.Drawing.Size(140, 24)
        '
        'InfoLabelThree
        '
        Me.InfoLabelThree.Location = New System.Drawing.Point(300, 48)
        Me.InfoLabelThree.Name = "InfoLabelThree"
        Me.InfoLabelThree.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelThree.Text = "Info Label Three"
        '
        'GeneralInfoApBox
        '
        Me.GeneralInfoApBox.Location = New System.Drawing.Point(446, 48)
        Me.GeneralInfoApBox.Name = "GeneralInfoApBox"
        Me.GeneralInfoApBox.Size = New System.Drawing.Size(140, 24)
        '
        'InfoLabelFour
        '
        Me.InfoLabelFour.Location = New System.Drawing.Point(592, 48)
        Me.InfoLabelFour.Name = "InfoLabelFour"
        Me.InfoLabelFour.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelFour.Text = "Info Label Four"
        '
        'TorqueProfilesButton
        '
        Me.TorqueProfilesButton.Location = New System.Drawing.Point(8, 76)
        Me.TorqueProfilesButton.Name = "TorqueProfilesButton"
        Me.TorqueProfilesButton.Size = New System.Drawing.Size(140, 24)
        Me.TorqueProfilesButton.Text = "Torque Profiles"
        Me.FirstComboBox.Items.AddRange(New Object() {"1"})
        Me.ConeTypeCombo.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.FormulationCombo.Items.AddRange(New Object() {"1"})
        Me.CfaTypeCombo.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21"})
        Me.OffsetComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26"})
        Me.DepthUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.WidthUpDown.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.CmbSpts.Items.AddRange(New Object() {"1"})
        Me.ProtectTypeComboBox.Items.AddRange(New Object() {"1"})
        Me.CodeComboBox.Items.AddRange(New Object() {"1", "2"})
        Me.CodeCombo.Items.AddRange(New Object() {"1", "2", "3"})
        Me.CorrosionTypeCombo.Items.AddRange(New Object() {"1"})
        Me.CmbCptList.Items.AddRange(New Object() {"1"})
        Me.CmbSecond.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18"})
        Me.CmbBm.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18"})
        Me.CmbRiskBased.Items.AddRange(New Object() {"1", "2"})
        Me.CmbTxCone.Items.AddRange(New Object() {"1"})
        Me.CmbDcp.Items.AddRange(New Object() {"1"})
        CType(Me.FirstPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HelixImageBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DepthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WidthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PipeSquareImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SquareGroutedImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypePipeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TypeSquareShaftImage, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'FRM_HelicalWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(834, 700)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.EstimatePyCheckBox)
        Me.Controls.Add(Me.CaptionLabel)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.InputTextBox)
        Me.Controls.Add(Me.UnitLabel)
        Me.Controls.Add(Me.WizardTabControl)
        Me.Name = "FRM_HelicalWizard"
        Me.OptionsGroup.ResumeLayout(False)
        Me.EditPanel.ResumeLayout(False)
        Me.PanelTexasCone.ResumeLayout(False)
        Me.PanelLimitTension.ResumeLayout(False)
        Me.RightPanel.ResumeLayout(False)
        Me.MainPanel3.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.LimitPanel.ResumeLayout(False)
        Me.DispersionPanel.ResumeLayout(False)
        Me.DetailsPanel.ResumeLayout(False)
        Me.ProtectionNoteGroup.ResumeLayout(False)
        Me.ProtectionPanel.ResumeLayout(False)
        Me.ProtectionDetailsGroup.ResumeLayout(False)
        Me.ProtectionOptionsGroup.ResumeLayout(False)
        Me.ProtectionTabPage.ResumeLayout(False)
        Me.CodeGroup.ResumeLayout(False)
        Me.ProtectionGroup.ResumeLayout(False)
        Me.ShapeDetailsGroup.ResumeLayout(False)
        Me.ShapeOptionsGroup.ResumeLayout(False)
        Me.ShapeTabPage.ResumeLayout(False)
        Me.ExaminationPanel.ResumeLayout(False)
        Me.ExaminationGroup.ResumeLayout(False)
        Me.ExaminationTabPage.ResumeLayout(False)
        Me.PileShapeGroup.ResumeLayout(False)
        Me.PileSectionGroup.ResumeLayout(False)
        Me.CorrosionGroup.ResumeLayout(False)
        Me.CorrosionTabPage.ResumeLayout(False)
        Me.PipeDiagramPanel.ResumeLayout(False)
        Me.PipeSettingsPanel.ResumeLayout(False)
        Me.PipeTabPage.ResumeLayout(False)
        Me.DepthGroup.ResumeLayout(False)
        Me.IntroPage.ResumeLayout(False)
        Me.WizardTabs.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.WidthPanel.ResumeLayout(False)
        Me.TertiaryPanel2.ResumeLayout(False)
        Me.SecondaryPanel2.ResumeLayout(False)
        Me.TitlePanel.ResumeLayout(False)
        Me.MaterialPanel.ResumeLayout(False)
        Me.ResultPanel.ResumeLayout(False)
        Me.ResultGroupBox.ResumeLayout(False)
        Me.FixedLengthPanel.ResumeLayout(False)
        Me.HelicalPilePanel.ResumeLayout(False)
        Me.HelicalTypeGroupBox.ResumeLayout(False)
        Me.SecondTabPage2.ResumeLayout(False)
        Me.WizardTabControl.ResumeLayout(False)
        Me.LoadGroupBox.ResumeLayout(False)
        Me.SummaryPanel.ResumeLayout(False)
        Me.SixthPanel.ResumeLayout(False)
        Me.EighthGroupBox.ResumeLayout(False)
        Me.FifthTabPage.ResumeLayout(False)
        Me.SeventhGroupBox.ResumeLayout(False)
        Me.SixthGroupBox.ResumeLayout(False)
        Me.FourthTabPage.ResumeLayout(False)
        Me.FifthGroupBox.ResumeLayout(False)
        Me.ThirdTabPage.ResumeLayout(False)
        Me.QuaternaryPanel.ResumeLayout(False)
        Me.SecondTabPage.ResumeLayout(False)
        Me.FourthGroupBox.ResumeLayout(False)
        Me.ThirdGroupBox.ResumeLayout(False)
        Me.SecondGroupBox.ResumeLayout(False)
        Me.SecondaryPanel.ResumeLayout(False)
        Me.FirstGroupBox.ResumeLayout(False)
        Me.MainPanel2.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
