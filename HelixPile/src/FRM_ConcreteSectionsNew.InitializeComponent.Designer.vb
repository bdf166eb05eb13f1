Partial Class FRM_ConcreteSectionsNew

    Friend WithEvents TXT_RVsH As System.Windows.Forms.TextBox
    Friend WithEvents TXT_RVsV As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TXT_PrestressBy As System.Windows.Forms.TextBox
    Friend WithEvents TXT_PrestressDy As System.Windows.Forms.TextBox
    Friend WithEvents TXT_D_VerticalPrestress As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Prestress_Dc As System.Windows.Forms.TextBox
    Friend WithEvents TXT_NbarsC As System.Windows.Forms.TextBox
    Friend WithEvents TXT_NbarsRad As System.Windows.Forms.TextBox
    Friend WithEvents TXT_PC_Nbars As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SectionLabel = New Label()
        Me.RightBottomComboBox = New ComboBox()
        Me.ContentPanel = New Panel()
        Me.TitleLabel2 = New Label()
        Me.SubtitleLabel = New Label()
        Me.HeaderPanel = New Panel()
        Me.CaptionLabel = New Label()
        Me.RightTopTextBox = New TextBox()
        Me.RightTopComboBox = New ComboBox()
        Me.DetailsGroupBox = New GroupBox()
        Me.DetailsPanel = New Panel()
        Me.FooterPanel = New Panel()
        Me.DinTextBox = New TextBox()
        Me.DimensionLabel = New Label()
        Me.UnitLabel = New Label()
        Me.ButtonPanel2 = New Panel()
        Me.ClearanceButton = New Button()
        Me.CclearStopBox = New TextBox()
        Me.ClearanceLabel = New Label()
        Me.BeffLabel = New Label()
        Me.BeffPanel = New Panel()
        Me.BeffButton = New Button()
        Me.TfTextBox = New TextBox()
        Me.TfLabel = New Label()
        Me.TfUnitLabel = New Label()
        Me.ThicknessLabel = New Label()
        Me.BfTextBox = New TextBox()
        Me.BfLabel = New Label()
        Me.BfUnitLabel = New Label()
        Me.BfPanel = New Panel()
        Me.BwTextBox = New TextBox()
        Me.BwLabel = New Label()
        Me.DTextBox = New TextBox()
        Me.DLabel = New Label()
        Me.DUnitLabel = New Label()
        Me.RLabel = New Label()
        Me.RadiusTextBox = New TextBox()
        Me.RadiusLabel = New Label()
        Me.RadiusPanel = New Panel()
        Me.RTextBox = New TextBox()
        Me.RUnitLabel = New Label()
        Me.WeightLabel = New Label()
        Me.WeightUnitLabel = New Label()
        Me.ResultLabel = New Label()
        Me.ResultTextBox = New TextBox()
        Me.SectionPictureBox = New PictureBox()
        Me.SectionsTabPage = New TabPage()
        Me.SectionsGroupBox = New GroupBox()
        Me.ConfirmButton = New Elegant.Ui.Button()
        Me.ResetUserBarsButton = New Elegant.Ui.Button()
        Me.UserSectionsGrid = New DataGridView()
        Me.UserTextColumn = New DataGridViewTextBoxColumn()
        Me.UserButtonColumn = New DataGridViewButtonColumn()
        Me.UserTabPage = New TabPage()
        Me.UserGroupBox = New GroupBox()
        Me.AddSteelSectionButton = New Elegant.Ui.Button()
        Me.HasSteelSectionsCheckBox = New CheckBox()
        Me.AddSteelSectionRowButton = New Elegant.Ui.Button()
        Me.EraseAllSteelSectionsButton = New Elegant.Ui.Button()
        Me.SteelBeamsGrid = New System.Windows.Forms.DataGridView()
        Me.SteelBeamsTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelBeamsButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SteelBeamsTab = New TabPage()
        Me.RotationGroup = New GroupBox()
        Me.RotationTextBox = New TextBox()
        Me.RotationLabel = New Label()
        Me.RotationUnitLabel = New Label()
        Me.RotationValueTextBox = New TextBox()
        Me.GroutGroup = New GroupBox()
        Me.GroutDiameterLabel = New Label()
        Me.GroutDiameterTextBox = New TextBox()
        Me.GroutDiameterUnitLabel = New Label()
        Me.SteelSecHasConcCheckBox = New CheckBox()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.ConcreteTab = New TabPage()
        Me.SteelSectionGroup = New GroupBox()
        Me.SteelSectionLabel = New Label()
        Me.SteelSectionUnitLabel = New Label()
        Me.SteelSectionComboBox = New ComboBox()
        Me.TimberMatLabel = New Label()
        Me.TimberDimensionLabel = New Label()
        Me.TimberDimensionTextBox = New TextBox()
        Me.TimberMatComboBox = New ComboBox()
        Me.ConcreteMatLabel = New Label()
        Me.MaterialPanel = New Panel()
        Me.RebarGroup = New GroupBox()
        Me.RebarLabel = New Label()
        Me.RebarSizeComboBox = New ComboBox()
        Me.RebarSizeLabel = New Label()
        Me.RebarCountComboBox = New ComboBox()
        Me.RebarMatComboBox = New ComboBox()
        Me.RebarMatLabel = New Label()
        Me.ConcMatComboBox = New ComboBox()
        Me.ConcMatLabel = New Label()
        Me.NameLabel = New Label()
        Me.DescriptionLabel = New Label()
        Me.NameGroup = New GroupBox()
        Me.NameCaptionLabel = New Label()
        Me.NameTextBox = New TextBox()
        Me.TypeDropDown = New Elegant.Ui.DropDown()
        Me.IconImageList = New ImageList()
        Me.InputErrorProvider = New ErrorProvider()
        Me.ActionPopupMenu = New Elegant.Ui.PopupMenu()
        Me.TypeRectButton = New Elegant.Ui.Button()
        Me.TypeCircleButton = New Elegant.Ui.Button()
        Me.TypeTeeButton = New Elegant.Ui.Button()
        Me.TypeAngleButton = New Elegant.Ui.Button()
        Me.TypeChannelButton = New Elegant.Ui.Button()
        Me.TypeIButton = New Elegant.Ui.Button()
        Me.TypeBoxButton = New Elegant.Ui.Button()
        Me.TypePipeButton = New Elegant.Ui.Button()
        Me.TypeCustomButton = New Elegant.Ui.Button()
        Me.TypeButtonPanel = New Panel()
        Me.EnvironmentTab = New TabPage()
        Me.GenerateEnvButton = New Button()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.LeftPanel2 = New Panel()
        Me.RightPanel2 = New Panel()
        Me.SectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionList = New System.Windows.Forms.ListBox()
        Me.NewButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.DividerPanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.CvalueStopBox = New System.Windows.Forms.TextBox()
        Me.FirstInputLabel = New System.Windows.Forms.Label()
        Me.FirstInputPanel = New System.Windows.Forms.Panel()
        Me.CvalueBottomBox = New System.Windows.Forms.TextBox()
        Me.SecondInputLabel = New System.Windows.Forms.Label()
        Me.ThirdInputLabel = New System.Windows.Forms.Label()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.MainTab = New System.Windows.Forms.TabPage()
        Me.DrawPictureBox = New System.Windows.Forms.PictureBox()
        Me.ShapeGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShapePanel = New System.Windows.Forms.Panel()
        Me.ShapeLabel = New System.Windows.Forms.Label()
        Me.SingleToggle = New Elegant.Ui.ToggleButton()
        Me.LineToggle = New Elegant.Ui.ToggleButton()
        Me.CircularToggle = New Elegant.Ui.ToggleButton()
        Me.CustomReinforcementCheck = New System.Windows.Forms.CheckBox()
        Me.ReinforcementComboBox = New System.Windows.Forms.ComboBox()
        Me.ReinforcementInputBox = New System.Windows.Forms.TextBox()
        Me.ReinforcementLabel = New System.Windows.Forms.Label()
        Me.ReinforcementUnitLabel = New System.Windows.Forms.Label()
        Me.ReinforcementPanel = New System.Windows.Forms.Panel()
        Me.SecondaryTabs = New System.Windows.Forms.TabControl()
        Me.SecondaryTab = New System.Windows.Forms.TabPage()
        Me.LeftGroupBox = New System.Windows.Forms.GroupBox()
        Me.RightGroupBox = New System.Windows.Forms.GroupBox()
        Me.LeftCaptionLabel = New System.Windows.Forms.Label()
        Me.RightCaptionLabel = New System.Windows.Forms.Label()
        Me.LeftUnitLabel = New System.Windows.Forms.Label()
        Me.RightUnitLabel = New System.Windows.Forms.Label()
        Me.ValidatedComboBox = New System.Windows.Forms.ComboBox()
        Me.StirrupLegsLabel = New System.Windows.Forms.Label()
        Me.StirrupLegsComboBox = New System.Windows.Forms.ComboBox()
        Me.StirrupPanel = New System.Windows.Forms.Panel()
        Me.StirrupCaptionLabel = New System.Windows.Forms.Label()
        Me.StirrupUnitLabel = New System.Windows.Forms.Label()
        Me.FirstValueBox = New System.Windows.Forms.TextBox()
        Me.SecondValueBox = New System.Windows.Forms.TextBox()
        Me.FirstValueLabel = New System.Windows.Forms.Label()
        Me.SecondValueLabel = New System.Windows.Forms.Label()
        Me.ThetaBox = New System.Windows.Forms.TextBox()
        Me.ThetaLabel = New System.Windows.Forms.Label()
        Me.ThetaUnitLabel = New System.Windows.Forms.Label()
        Me.ThirdValueBox = New System.Windows.Forms.TextBox()
        Me.ThirdValueLabel = New System.Windows.Forms.Label()
        Me.ThirdUnitLabel = New System.Windows.Forms.Label()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.NrbotBox = New System.Windows.Forms.TextBox()
        Me.NrbotLabel = New System.Windows.Forms.Label()
        Me.NrbotUnitLabel = New System.Windows.Forms.Label()
        Me.PrestressEraseButton = New Elegant.Ui.Button()
        Me.PrestressResetButton = New Elegant.Ui.Button()
        Me.ImportDuctilePipeButton = New Elegant.Ui.Button()
        Me.UseGfrpCheckBox = New System.Windows.Forms.CheckBox()
        Me.GfrpPanel = New System.Windows.Forms.Panel()
        Me.GfrpLabel = New System.Windows.Forms.Label()
        Me.GfrpComboBox = New System.Windows.Forms.ComboBox()
        Me.GfrpTabPage = New System.Windows.Forms.TabPage()
        Me.GfrpContentPanel = New System.Windows.Forms.Panel()
        Me.SectionSubTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MaterialTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.MaterialGroupBox = New System.Windows.Forms.GroupBox()
        Me.PrestressLayoutComboBox = New System.Windows.Forms.ComboBox()
        Me.PrestressLayoutPanel = New System.Windows.Forms.Panel()
        Me.PrestressGroupBox = New System.Windows.Forms.GroupBox()
        Me.PrestressPanel = New System.Windows.Forms.Panel()
        Me.PrestressBTextBox = New System.Windows.Forms.TextBox()
        Me.PrestressBLabel = New System.Windows.Forms.Label()
        Me.PrestressNxLabel = New System.Windows.Forms.Label()
        Me.PrestressInputPanel = New System.Windows.Forms.Panel()
        Me.PrestressTitleLabel = New System.Windows.Forms.Label()
        Me.PrestressNxTextBox = New System.Windows.Forms.TextBox()
        Me.PrestressDxTextBox = New System.Windows.Forms.TextBox()
        Me.PrestressNyLabel = New System.Windows.Forms.Label()
        Me.PrestressDxLabel = New System.Windows.Forms.Label()
        Me.PrestressDyLabel = New System.Windows.Forms.Label()
        Me.PrestressNbarsYBox = New System.Windows.Forms.TextBox()
        Me.PrestressDataGroupBox = New System.Windows.Forms.GroupBox()
        Me.PrestressBarsGrid = New System.Windows.Forms.DataGridView()
        Me.BarNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BarActionColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.TendonTab = New System.Windows.Forms.TabPage()
        Me.TendonLabel = New System.Windows.Forms.Label()
        Me.TendonTiTextBox = New System.Windows.Forms.TextBox()
        Me.TendonUnitLabel = New System.Windows.Forms.Label()
        Me.TendonForceLabel = New System.Windows.Forms.Label()
        Me.TdBox = New System.Windows.Forms.TextBox()
        Me.TendonAreaLabel = New System.Windows.Forms.Label()
        Me.TendonDiameterLabel = New System.Windows.Forms.Label()
        Me.TendonTfTextBox = New System.Windows.Forms.TextBox()
        Me.TendonCountLabel = New System.Windows.Forms.Label()
        Me.TendonLengthLabel = New System.Windows.Forms.Label()
        Me.CeBox = New System.Windows.Forms.TextBox()
        Me.TendonModulusLabel = New System.Windows.Forms.Label()
        Me.TendonStressLabel = New System.Windows.Forms.Label()
        Me.HBox = New System.Windows.Forms.TextBox()
        Me.JackPanel = New System.Windows.Forms.Panel()
        Me.JackLabel = New System.Windows.Forms.Label()
        Me.JackMaxLabel = New System.Windows.Forms.Label()
        Me.JackMaxPTextBox = New System.Windows.Forms.TextBox()
        Me.JackAtStressLimitCheck = New System.Windows.Forms.CheckBox()
        Me.ClearPanel = New System.Windows.Forms.Panel()
        Me.ClearComboBox = New System.Windows.Forms.ComboBox()
        Me.TXT_RVsH = New System.Windows.Forms.TextBox()
        Me.TXT_RVsV = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TXT_PrestressBy = New System.Windows.Forms.TextBox()
        Me.TXT_PrestressDy = New System.Windows.Forms.TextBox()
        Me.TXT_D_VerticalPrestress = New System.Windows.Forms.TextBox()
        Me.TXT_Prestress_Dc = New System.Windows.Forms.TextBox()
        Me.TXT_NbarsC = New System.Windows.Forms.TextBox()
        Me.TXT_NbarsRad = New System.Windows.Forms.TextBox()
        Me.TXT_PC_Nbars = New System.Windows.Forms.TextBox()
        Me.ContentPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.DetailsGroupBox.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.ButtonPanel2.SuspendLayout()
        Me.BeffPanel.SuspendLayout()
        Me.BfPanel.SuspendLayout()
        Me.RadiusPanel.SuspendLayout()
        Me.SectionsTabPage.SuspendLayout()
        Me.SectionsGroupBox.SuspendLayout()
        Me.UserTabPage.SuspendLayout()
        Me.UserGroupBox.SuspendLayout()
        Me.SteelBeamsTab.SuspendLayout()
        Me.RotationGroup.SuspendLayout()
        Me.GroutGroup.SuspendLayout()
        Me.ConcreteTab.SuspendLayout()
        Me.SteelSectionGroup.SuspendLayout()
        Me.RebarGroup.SuspendLayout()
        Me.NameGroup.SuspendLayout()
        Me.EnvironmentTab.SuspendLayout()
        Me.SectionGroupBox.SuspendLayout()
        Me.DividerPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.FirstInputPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.MainTab.SuspendLayout()
        Me.ShapeGroupBox.SuspendLayout()
        Me.ShapePanel.SuspendLayout()
        Me.SecondaryTabs.SuspendLayout()
        Me.SecondaryTab.SuspendLayout()
        Me.LeftGroupBox.SuspendLayout()
        Me.RightGroupBox.SuspendLayout()
        Me.StirrupPanel.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.GfrpPanel.SuspendLayout()
        Me.GfrpTabPage.SuspendLayout()
        Me.GfrpContentPanel.SuspendLayout()
        Me.SectionGroupBox2.SuspendLayout()
        Me.MaterialGroupBox.SuspendLayout()
        Me.PrestressGroupBox.SuspendLayout()
        Me.PrestressPanel.SuspendLayout()
        Me.PrestressInputPanel.SuspendLayout()
        Me.PrestressDataGroupBox.SuspendLayout()
        Me.TendonTab.SuspendLayout()
        Me.JackPanel.SuspendLayout()
        Me.ClearPanel.SuspendLayout()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserSectionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SteelBeamsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DrawPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrestressBarsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SectionLabel
        '
        Me.SectionLabel.Location = New System.Drawing.Point(8, 8)
        Me.SectionLabel.Name = "SectionLabel"
        Me.SectionLabel.Size = New System.Drawing.Size(140, 24)
        Me.SectionLabel.Text = "Section"
        '
        'RightBottomComboBox
        '
        Me.RightBottomComboBox.Location = New System.Drawing.Point(154, 8)
        Me.RightBottomComboBox.Name = "RightBottomComboBox"
        Me.RightBottomComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.TitleLabel2)
        Me.ContentPanel.Controls.Add(Me.SubtitleLabel)
        Me.ContentPanel.Location = New System.Drawing.Point(8, 40)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(300, 60)
        '
        'TitleLabel2
        '
        Me.TitleLabel2.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel2.Name = "TitleLabel2"
        Me.TitleLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.Location = New System.Drawing.Point(154, 8)
        Me.SubtitleLabel.Name = "SubtitleLabel"
        Me.SubtitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.SubtitleLabel.Text = "Subtitle"
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.CaptionLabel)
        Me.HeaderPanel.Controls.Add(Me.RightTopTextBox)
        Me.HeaderPanel.Controls.Add(Me.RightTopComboBox)
        Me.HeaderPanel.Location = New System.Drawing.Point(8, 108)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(446, 60)
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel.Text = "Caption"
        '
        'RightTopTextBox
        '
        Me.RightTopTextBox.Location = New System.Drawing.Point(154, 8)
        Me.RightTopTextBox.Name = "RightTopTextBox"
        Me.RightTopTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RightTopComboBox
        '
        Me.RightTopComboBox.Location = New System.Drawing.Point(300, 8)
        Me.RightTopComboBox.Name = "RightTopComboBox"
        Me.RightTopComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailsGroupBox
        '
        Me.DetailsGroupBox.Controls.Add(Me.DetailsPanel)
        Me.DetailsGroupBox.Location = New System.Drawing.Point(8, 176)
        Me.DetailsGroupBox.Name = "DetailsGroupBox"
        Me.DetailsGroupBox.Size = New System.Drawing.Size(136, 88)
        Me.DetailsGroupBox.Text = "Details"
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Location = New System.Drawing.Point(8, 20)
        Me.DetailsPanel.Name = "DetailsPanel"
        Me.DetailsPanel.Size = New System.Drawing.Size(120, 60)
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.DinTextBox)
        Me.FooterPanel.Controls.Add(Me.DimensionLabel)
        Me.FooterPanel.Controls.Add(Me.UnitLabel)
        Me.FooterPanel.Location = New System.Drawing.Point(8, 272)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(446, 60)
        '
        'DinTextBox
        '
        Me.DinTextBox.Location = New System.Drawing.Point(8, 8)
        Me.DinTextBox.Name = "DinTextBox"
        Me.DinTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DimensionLabel
        '
        Me.DimensionLabel.Location = New System.Drawing.Point(154, 8)
        Me.DimensionLabel.Name = "DimensionLabel"
        Me.DimensionLabel.Size = New System.Drawing.Size(140, 24)
        Me.DimensionLabel.Text = "Dimension"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ButtonPanel2
        '
        Me.ButtonPanel2.Controls.Add(Me.ClearanceButton)
        Me.ButtonPanel2.Controls.Add(Me.CclearStopBox)
        Me.ButtonPanel2.Controls.Add(Me.ClearanceLabel)
        Me.ButtonPanel2.Controls.Add(Me.BeffLabel)
        Me.ButtonPanel2.Location = New System.Drawing.Point(8, 340)
        Me.ButtonPanel2.Name = "ButtonPanel2"
        Me.ButtonPanel2.Size = New System.Drawing.Size(592, 60)
        '
        'ClearanceButton
        '
        Me.ClearanceButton.Location = New System.Drawing.Point(8, 8)
        Me.ClearanceButton.Name = "ClearanceButton"
        Me.ClearanceButton.Size = New System.Drawing.Size(140, 24)
        Me.ClearanceButton.Text = "Clearance"
        '
        'CclearStopBox
        '
        Me.CclearStopBox.Location = New System.Drawing.Point(154, 8)
        Me.CclearStopBox.Name = "CclearStopBox"
        Me.CclearStopBox.Size = New System.Drawing.Size(140, 24)
        '
        'ClearanceLabel
        '
        Me.ClearanceLabel.Location = New System.Drawing.Point(300, 8)
        Me.ClearanceLabel.Name = "ClearanceLabel"
        Me.ClearanceLabel.Size = New System.Drawing.Size(140, 24)
        Me.ClearanceLabel.Text = "Clearance"
        '
        'BeffLabel
        '
        Me.BeffLabel.Location = New System.Drawing.Point(446, 8)
        Me.BeffLabel.Name = "BeffLabel"
        Me.BeffLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BeffPanel
        '
        Me.BeffPanel.Controls.Add(Me.BeffButton)
        Me.BeffPanel.Controls.Add(Me.TfTextBox)
        Me.BeffPanel.Controls.Add(Me.TfLabel)
        Me.BeffPanel.Controls.Add(Me.TfUnitLabel)
        Me.BeffPanel.Controls.Add(Me.ThicknessLabel)
        Me.BeffPanel.Controls.Add(Me.BfTextBox)
        Me.BeffPanel.Controls.Add(Me.BfLabel)
        Me.BeffPanel.Controls.Add(Me.BfUnitLabel)
        Me.BeffPanel.Location = New System.Drawing.Point(8, 408)
        Me.BeffPanel.Name = "BeffPanel"
        Me.BeffPanel.Size = New System.Drawing.Size(738, 68)
        '
        'BeffButton
        '
        Me.BeffButton.Location = New System.Drawing.Point(8, 8)
        Me.BeffButton.Name = "BeffButton"
        Me.BeffButton.Size = New System.Drawing.Size(140, 24)
        Me.BeffButton.Text = "Beff"
        '
        'TfTextBox
        '
        Me.TfTextBox.Location = New System.Drawing.Point(154, 8)
        Me.TfTextBox.Name = "TfTextBox"
        Me.TfTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TfLabel
        '
        Me.TfLabel.Location = New System.Drawing.Point(300, 8)
        Me.TfLabel.Name = "TfLabel"
        Me.TfLabel.Size = New System.Drawing.Size(140, 24)
        Me.TfLabel.Text = "Tf"
        '
        'TfUnitLabel
        '
        Me.TfUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.TfUnitLabel.Name = "TfUnitLabel"
        Me.TfUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.Location = New System.Drawing.Point(592, 8)
        Me.ThicknessLabel.Name = "ThicknessLabel"
        Me.ThicknessLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThicknessLabel.Text = "Thickness"
        '
        'BfTextBox
        '
        Me.BfTextBox.Location = New System.Drawing.Point(8, 36)
        Me.BfTextBox.Name = "BfTextBox"
        Me.BfTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BfLabel
        '
        Me.BfLabel.Location = New System.Drawing.Point(154, 36)
        Me.BfLabel.Name = "BfLabel"
        Me.BfLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BfUnitLabel
        '
        Me.BfUnitLabel.Location = New System.Drawing.Point(300, 36)
        Me.BfUnitLabel.Name = "BfUnitLabel"
        Me.BfUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BfPanel
        '
        Me.BfPanel.Controls.Add(Me.BwTextBox)
        Me.BfPanel.Controls.Add(Me.BwLabel)
        Me.BfPanel.Controls.Add(Me.DTextBox)
        Me.BfPanel.Controls.Add(Me.DLabel)
        Me.BfPanel.Controls.Add(Me.DUnitLabel)
        Me.BfPanel.Controls.Add(Me.RLabel)
        Me.BfPanel.Controls.Add(Me.RadiusTextBox)
        Me.BfPanel.Controls.Add(Me.RadiusLabel)
        Me.BfPanel.Location = New System.Drawing.Point(8, 484)
        Me.BfPanel.Name = "BfPanel"
        Me.BfPanel.Size = New System.Drawing.Size(738, 68)
        '
        'BwTextBox
        '
        Me.BwTextBox.Location = New System.Drawing.Point(8, 8)
        Me.BwTextBox.Name = "BwTextBox"
        Me.BwTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BwLabel
        '
        Me.BwLabel.Location = New System.Drawing.Point(154, 8)
        Me.BwLabel.Name = "BwLabel"
        Me.BwLabel.Size = New System.Drawing.Size(140, 24)
        Me.BwLabel.Text = "Bw"
        '
        'DTextBox
        '
        Me.DTextBox.Location = New System.Drawing.Point(300, 8)
        Me.DTextBox.Name = "DTextBox"
        Me.DTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DLabel
        '
        Me.DLabel.Location = New System.Drawing.Point(446, 8)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DUnitLabel
        '
        Me.DUnitLabel.Location = New System.Drawing.Point(592, 8)
        Me.DUnitLabel.Name = "DUnitLabel"
        Me.DUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.DUnitLabel.Text = "DUnit"
        '
        'RLabel
        '
        Me.RLabel.Location = New System.Drawing.Point(8, 36)
        Me.RLabel.Name = "RLabel"
        Me.RLabel.Size = New System.Drawing.Size(140, 24)
        '
        'RadiusTextBox
        '
        Me.RadiusTextBox.Location = New System.Drawing.Point(154, 36)
        Me.RadiusTextBox.Name = "RadiusTextBox"
        Me.RadiusTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RadiusLabel
        '
        Me.RadiusLabel.Location = New System.Drawing.Point(300, 36)
        Me.RadiusLabel.Name = "RadiusLabel"
        Me.RadiusLabel.Size = New System.Drawing.Size(140, 24)
        Me.RadiusLabel.Text = "Radius"
        '
        'RadiusPanel
        '
        Me.RadiusPanel.Controls.Add(Me.RTextBox)
        Me.RadiusPanel.Controls.Add(Me.RUnitLabel)
        Me.RadiusPanel.Controls.Add(Me.WeightLabel)
        Me.RadiusPanel.Controls.Add(Me.WeightUnitLabel)
        Me.RadiusPanel.Controls.Add(Me.ResultLabel)
        Me.RadiusPanel.Controls.Add(Me.ResultTextBox)
        Me.RadiusPanel.Controls.Add(Me.SectionPictureBox)
        Me.RadiusPanel.Location = New System.Drawing.Point(8, 560)
        Me.RadiusPanel.Name = "RadiusPanel"
        Me.RadiusPanel.Size = New System.Drawing.Size(738, 144)
        '
        'RTextBox
        '
        Me.RTextBox.Location = New System.Drawing.Point(8, 8)
        Me.RTextBox.Name = "RTextBox"
        Me.RTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RUnitLabel
        '
        Me.RUnitLabel.Location = New System.Drawing.Point(154, 8)
        Me.RUnitLabel.Name = "RUnitLabel"
        Me.RUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.RUnitLabel.Text = "RUnit"
        '
        'WeightLabel
        '
        Me.WeightLabel.Location = New System.Drawing.Point(300, 8)
        Me.WeightLabel.Name = "WeightLabel"
        Me.WeightLabel.Size = New System.Drawing.Size(140, 24)
        '
        'WeightUnitLabel
        '
        Me.WeightUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.WeightUnitLabel.Name = "WeightUnitLabel"
        Me.WeightUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ResultLabel
        '
        Me.ResultLabel.Location = New System.Drawing.Point(592, 8)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResultLabel.Text = "Result"
        '
        'ResultTextBox
        '
        Me.ResultTextBox.Location = New System.Drawing.Point(8, 36)
        Me.ResultTextBox.Name = "ResultTextBox"
        Me.ResultTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SectionPictureBox
        '
        Me.SectionPictureBox.Location = New System.Drawing.Point(154, 36)
        Me.SectionPictureBox.Name = "SectionPictureBox"
        Me.SectionPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'SectionsTabPage
        '
        Me.SectionsTabPage.Controls.Add(Me.SectionsGroupBox)
        Me.SectionsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SectionsTabPage.Name = "SectionsTabPage"
        Me.SectionsTabPage.Size = New System.Drawing.Size(742, 204)
        Me.SectionsTabPage.AutoScroll = True
        Me.SectionsTabPage.Text = "Sections"
        '
        'SectionsGroupBox
        '
        Me.SectionsGroupBox.Controls.Add(Me.ConfirmButton)
        Me.SectionsGroupBox.Controls.Add(Me.ResetUserBarsButton)
        Me.SectionsGroupBox.Controls.Add(Me.UserSectionsGrid)
        Me.SectionsGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.SectionsGroupBox.Name = "SectionsGroupBox"
        Me.SectionsGroupBox.Size = New System.Drawing.Size(726, 188)
        Me.SectionsGroupBox.Text = "Sections"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(8, 20)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(140, 24)
        Me.ConfirmButton.Text = "Confirm"
        '
        'ResetUserBarsButton
        '
        Me.ResetUserBarsButton.Location = New System.Drawing.Point(154, 20)
        Me.ResetUserBarsButton.Name = "ResetUserBarsButton"
        Me.ResetUserBarsButton.Size = New System.Drawing.Size(140, 24)
        Me.ResetUserBarsButton.Text = "Reset User Bars"
        '
        'UserSectionsGrid
        '
        Me.UserSectionsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.UserTextColumn, Me.UserButtonColumn})
        Me.UserSectionsGrid.Location = New System.Drawing.Point(300, 20)
        Me.UserSectionsGrid.Name = "UserSectionsGrid"
        Me.UserSectionsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'UserTextColumn
        '
        Me.UserTextColumn.Name = "UserTextColumn"
        Me.UserTextColumn.HeaderText = "User Text Column"
        '
        'UserButtonColumn
        '
        Me.UserButtonColumn.Name = "UserButtonColumn"
        Me.UserButtonColumn.HeaderText = "User Button Column"
        '
        'UserTabPage
        '
        Me.UserTabPage.Controls.Add(Me.UserGroupBox)
        Me.UserTabPage.Location = New System.Drawing.Point(4, 22)
        Me.UserTabPage.Name = "UserTabPage"
        Me.UserTabPage.Size = New System.Drawing.Size(608, 232)
        Me.UserTabPage.AutoScroll = True
        Me.UserTabPage.Text = "User"
        '
        'UserGroupBox
        '
        Me.UserGroupBox.Controls.Add(Me.AddSteelSectionButton)
        Me.UserGroupBox.Controls.Add(Me.HasSteelSectionsCheckBox)
        Me.UserGroupBox.Controls.Add(Me.AddSteelSectionRowButton)
        Me.UserGroupBox.Controls.Add(Me.EraseAllSteelSectionsButton)
        Me.UserGroupBox.Controls.Add(Me.SteelBeamsGrid)
        Me.UserGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.UserGroupBox.Name = "UserGroupBox"
        Me.UserGroupBox.Size = New System.Drawing.Size(592, 216)
        Me.UserGroupBox.Text = "User"
        '
        'AddSteelSectionButton
        '
        Me.AddSteelSectionButton.Location = New System.Drawing.Point(8, 20)
        Me.AddSteelSectionButton.Name = "AddSteelSectionButton"
        Me.AddSteelSectionButton.Size = New System.Drawing.Size(140, 24)
        Me.AddSteelSectionButton.Text = "Add Steel Section"
        '
        'HasSteelSectionsCheckBox
        '
        Me.HasSteelSectionsCheckBox.Location = New System.Drawing.Point(154, 20)
        Me.HasSteelSectionsCheckBox.Name = "HasSteelSectionsCheckBox"
        Me.HasSteelSectionsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.HasSteelSectionsCheckBox.Text = "Has Steel Sections"
        '
        'AddSteelSectionRowButton
        '
        Me.AddSteelSectionRowButton.Location = New System.Drawing.Point(300, 20)
        Me.AddSteelSectionRowButton.Name = "AddSteelSectionRowButton"
        Me.AddSteelSectionRowButton.Size = New System.Drawing.Size(140, 24)
        Me.AddSteelSectionRowButton.Text = "Add Steel Section Row"
        '
        'EraseAllSteelSectionsButton
        '
        Me.EraseAllSteelSectionsButton.Location = New System.Drawing.Point(446, 20)
        Me.EraseAllSteelSectionsButton.Name = "EraseAllSteelSectionsButton"
        Me.EraseAllSteelSectionsButton.Size = New System.Drawing.Size(140, 24)
        Me.EraseAllSteelSectionsButton.Text = "Erase All Steel Sections"
        '
        'SteelBeamsGrid
        '
        Me.SteelBeamsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SteelBeamsTextColumn, Me.SteelBeamsButtonColumn})
        Me.SteelBeamsGrid.Location = New System.Drawing.Point(8, 48)
        Me.SteelBeamsGrid.Name = "SteelBeamsGrid"
        Me.SteelBeamsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'SteelBeamsTextColumn
        '
        Me.SteelBeamsTextColumn.Name = "SteelBeamsTextColumn"
        Me.SteelBeamsTextColumn.HeaderText = "Steel Beams Text Column"
        '
        'SteelBeamsButtonColumn
        '
        Me.SteelBeamsButtonColumn.Name = "SteelBeamsButtonColumn"
        Me.SteelBeamsButtonColumn.HeaderText = "Steel Beams Button Column"
        '
        'SteelBeamsTab
        '
        Me.SteelBeamsTab.Controls.Add(Me.RotationGroup)
        Me.SteelBeamsTab.Controls.Add(Me.GroutGroup)
        Me.SteelBeamsTab.Location = New System.Drawing.Point(4, 22)
        Me.SteelBeamsTab.Name = "SteelBeamsTab"
        Me.SteelBeamsTab.Size = New System.Drawing.Size(754, 144)
        Me.SteelBeamsTab.AutoScroll = True
        Me.SteelBeamsTab.Text = "Steel Beams"
        '
        'RotationGroup
        '
        Me.RotationGroup.Controls.Add(Me.RotationTextBox)
        Me.RotationGroup.Controls.Add(Me.RotationLabel)
        Me.RotationGroup.Controls.Add(Me.RotationUnitLabel)
        Me.RotationGroup.Controls.Add(Me.RotationValueTextBox)
        Me.RotationGroup.Location = New System.Drawing.Point(8, 8)
        Me.RotationGroup.Name = "RotationGroup"
        Me.RotationGroup.Size = New System.Drawing.Size(592, 60)
        Me.RotationGroup.Text = "Rotation"
        '
        'RotationTextBox
        '
        Me.RotationTextBox.Location = New System.Drawing.Point(8, 20)
        Me.RotationTextBox.Name = "RotationTextBox"
        Me.RotationTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RotationLabel
        '
        Me.RotationLabel.Location = New System.Drawing.Point(154, 20)
        Me.RotationLabel.Name = "RotationLabel"
        Me.RotationLabel.Size = New System.Drawing.Size(140, 24)
        Me.RotationLabel.Text = "Rotation"
        '
        'RotationUnitLabel
        '
        Me.RotationUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.RotationUnitLabel.Name = "RotationUnitLabel"
        Me.RotationUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.RotationUnitLabel.Text = "Rotation Unit"
        '
        'RotationValueTextBox
        '
        Me.RotationValueTextBox.Location = New System.Drawing.Point(446, 20)
        Me.RotationValueTextBox.Name = "RotationValueTextBox"
        Me.RotationValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'GroutGroup
        '
        Me.GroutGroup.Controls.Add(Me.GroutDiameterLabel)
        Me.GroutGroup.Controls.Add(Me.GroutDiameterTextBox)
        Me.GroutGroup.Controls.Add(Me.GroutDiameterUnitLabel)
        Me.GroutGroup.Controls.Add(Me.SteelSecHasConcCheckBox)
        Me.GroutGroup.Controls.Add(Me.ApplyButton)
        Me.GroutGroup.Location = New System.Drawing.Point(8, 76)
        Me.GroutGroup.Name = "GroutGroup"
        Me.GroutGroup.Size = New System.Drawing.Size(738, 60)
        Me.GroutGroup.Text = "Grout"
        '
        'GroutDiameterLabel
        '
        Me.GroutDiameterLabel.Location = New System.Drawing.Point(8, 20)
        Me.GroutDiameterLabel.Name = "GroutDiameterLabel"
        Me.GroutDiameterLabel.Size = New System.Drawing.Size(140, 24)
        Me.GroutDiameterLabel.Text = "Grout Diameter"
        '
        'GroutDiameterTextBox
        '
        Me.GroutDiameterTextBox.Location = New System.Drawing.Point(154, 20)
        Me.GroutDiameterTextBox.Name = "GroutDiameterTextBox"
        Me.GroutDiameterTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'GroutDiameterUnitLabel
        '
        Me.GroutDiameterUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.GroutDiameterUnitLabel.Name = "GroutDiameterUnitLabel"
        Me.GroutDiameterUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SteelSecHasConcCheckBox
        '
        Me.SteelSecHasConcCheckBox.Location = New System.Drawing.Point(446, 20)
        Me.SteelSecHasConcCheckBox.Name = "SteelSecHasConcCheckBox"
        Me.SteelSecHasConcCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SteelSecHasConcCheckBox.Text = "Steel Sec Has Conc"
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(592, 20)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(140, 24)
        Me.ApplyButton.Text = "Apply"
        '
        'ConcreteTab
        '
        Me.ConcreteTab.Controls.Add(Me.SteelSectionGroup)
        Me.ConcreteTab.Controls.Add(Me.MaterialPanel)
        Me.ConcreteTab.Controls.Add(Me.RebarGroup)
        Me.ConcreteTab.Controls.Add(Me.NameGroup)
        Me.ConcreteTab.Controls.Add(Me.TypeButtonPanel)
        Me.ConcreteTab.Location = New System.Drawing.Point(4, 22)
        Me.ConcreteTab.Name = "ConcreteTab"
        Me.ConcreteTab.Size = New System.Drawing.Size(754, 436)
        Me.ConcreteTab.AutoScroll = True
        Me.ConcreteTab.Text = "Concrete"
        '
        'SteelSectionGroup
        '
        Me.SteelSectionGroup.Controls.Add(Me.SteelSectionLabel)
        Me.SteelSectionGroup.Controls.Add(Me.SteelSectionUnitLabel)
        Me.SteelSectionGroup.Controls.Add(Me.SteelSectionComboBox)
        Me.SteelSectionGroup.Controls.Add(Me.TimberMatLabel)
        Me.SteelSectionGroup.Controls.Add(Me.TimberDimensionLabel)
        Me.SteelSectionGroup.Controls.Add(Me.TimberDimensionTextBox)
        Me.SteelSectionGroup.Controls.Add(Me.TimberMatComboBox)
        Me.SteelSectionGroup.Controls.Add(Me.ConcreteMatLabel)
        Me.SteelSectionGroup.Location = New System.Drawing.Point(8, 8)
        Me.SteelSectionGroup.Name = "SteelSectionGroup"
        Me.SteelSectionGroup.Size = New System.Drawing.Size(738, 80)
        Me.SteelSectionGroup.Text = "Steel Section"
        '
        'SteelSectionLabel
        '
        Me.SteelSectionLabel.Location = New System.Drawing.Point(8, 20)
        Me.SteelSectionLabel.Name = "SteelSectionLabel"
        Me.SteelSectionLabel.Size = New System.Drawing.Size(140, 24)
        Me.SteelSectionLabel.Text = "Steel Section"
        '
        'SteelSectionUnitLabel
        '
        Me.SteelSectionUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.SteelSectionUnitLabel.Name = "SteelSectionUnitLabel"
        Me.SteelSectionUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SteelSectionComboBox
        '
        Me.SteelSectionComboBox.Location = New System.Drawing.Point(300, 20)
        Me.SteelSectionComboBox.Name = "SteelSectionComboBox"
        Me.SteelSectionComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'TimberMatLabel
        '
        Me.TimberMatLabel.Location = New System.Drawing.Point(446, 20)
        Me.TimberMatLabel.Name = "TimberMatLabel"
        Me.TimberMatLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimberMatLabel.Text = "Timber Mat"
        '
        'TimberDimensionLabel
        '
        Me.TimberDimensionLabel.Location = New System.Drawing.Point(592, 20)
        Me.TimberDimensionLabel.Name = "TimberDimensionLabel"
        Me.TimberDimensionLabel.Size = New System.Drawing.Size(140, 24)
        Me.TimberDimensionLabel.Text = "Timber Dimension"
        '
        'TimberDimensionTextBox
        '
        Me.TimberDimensionTextBox.Location = New System.Drawing.Point(8, 48)
        Me.TimberDimensionTextBox.Name = "TimberDimensionTextBox"
        Me.TimberDimensionTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TimberMatComboBox
        '
        Me.TimberMatComboBox.Location = New System.Drawing.Point(154, 48)
        Me.TimberMatComboBox.Name = "TimberMatComboBox"
        Me.TimberMatComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ConcreteMatLabel
        '
        Me.ConcreteMatLabel.Location = New System.Drawing.Point(300, 48)
        Me.ConcreteMatLabel.Name = "ConcreteMatLabel"
        Me.ConcreteMatLabel.Size = New System.Drawing.Size(140, 24)
        Me.ConcreteMatLabel.Text = "Concrete Mat"
        '
        'MaterialPanel
        '
        Me.MaterialPanel.Location = New System.Drawing.Point(8, 96)
        Me.MaterialPanel.Name = "MaterialPanel"
        Me.MaterialPanel.Size = New System.Drawing.Size(120, 60)
        '
        'RebarGroup
        '
        Me.RebarGroup.Controls.Add(Me.RebarLabel)
        Me.RebarGroup.Controls.Add(Me.RebarSizeComboBox)
        Me.RebarGroup.Controls.Add(Me.RebarSizeLabel)
        Me.RebarGroup.Controls.Add(Me.RebarCountComboBox)
        Me.RebarGroup.Controls.Add(Me.RebarMatComboBox)
        Me.RebarGroup.Controls.Add(Me.RebarMatLabel)
        Me.RebarGroup.Controls.Add(Me.ConcMatComboBox)
        Me.RebarGroup.Controls.Add(Me.ConcMatLabel)
        Me.RebarGroup.Controls.Add(Me.NameLabel)
        Me.RebarGroup.Controls.Add(Me.DescriptionLabel)
        Me.RebarGroup.Location = New System.Drawing.Point(8, 164)
        Me.RebarGroup.Name = "RebarGroup"
        Me.RebarGroup.Size = New System.Drawing.Size(738, 80)
        Me.RebarGroup.Text = "Rebar"
        '
        'RebarLabel
        '
        Me.RebarLabel.Location = New System.Drawing.Point(8, 20)
        Me.RebarLabel.Name = "RebarLabel"
        Me.RebarLabel.Size = New System.Drawing.Size(140, 24)
        Me.RebarLabel.Text = "Rebar"
        '
        'RebarSizeComboBox
        '
        Me.RebarSizeComboBox.Location = New System.Drawing.Point(154, 20)
        Me.RebarSizeComboBox.Name = "RebarSizeComboBox"
        Me.RebarSizeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'RebarSizeLabel
        '
        Me.RebarSizeLabel.Location = New System.Drawing.Point(300, 20)
        Me.RebarSizeLabel.Name = "RebarSizeLabel"
        Me.RebarSizeLabel.Size = New System.Drawing.Size(140, 24)
        Me.RebarSizeLabel.Text = "Rebar Size"
        '
        'RebarCountComboBox
        '
        Me.RebarCountComboBox.Location = New System.Drawing.Point(446, 20)
        Me.RebarCountComboBox.Name = "RebarCountComboBox"
        Me.RebarCountComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'RebarMatComboBox
        '
        Me.RebarMatComboBox.Location = New System.Drawing.Point(592, 20)
        Me.RebarMatComboBox.Name = "RebarMatComboBox"
        Me.RebarMatComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'RebarMatLabel
        '
        Me.RebarMatLabel.Location = New System.Drawing.Point(8, 48)
        Me.RebarMatLabel.Name = "RebarMatLabel"
        Me.RebarMatLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ConcMatComboBox
        '
        Me.ConcMatComboBox.Location = New System.Drawing.Point(154, 48)
        Me.ConcMatComboBox.Name = "ConcMatComboBox"
        Me.ConcMatComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ConcMatLabel
        '
        Me.ConcMatLabel.Location = New System.Drawing.Point(300, 48)
        Me.ConcMatLabel.Name = "ConcMatLabel"
        Me.ConcMatLabel.Size = New System.Drawing.Size(140, 24)
        Me.ConcMatLabel.Text = "Conc Mat"
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(446, 48)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(592, 48)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.DescriptionLabel.Text = "Description"
        '
        'NameGroup
        '
        Me.NameGroup.Controls.Add(Me.NameCaptionLabel)
        Me.NameGroup.Controls.Add(Me.NameTextBox)
        Me.NameGroup.Controls.Add(Me.TypeDropDown)
        Me.NameGroup.Controls.Add(Me.TypeRectButton)
        Me.NameGroup.Controls.Add(Me.TypeCircleButton)
        Me.NameGroup.Controls.Add(Me.TypeTeeButton)
        Me.NameGroup.Controls.Add(Me.TypeAngleButton)
        Me.NameGroup.Controls.Add(Me.TypeChannelButton)
        Me.NameGroup.Controls.Add(Me.TypeIButton)
        Me.NameGroup.Controls.Add(Me.TypeBoxButton)
        Me.NameGroup.Controls.Add(Me.TypePipeButton)
        Me.NameGroup.Controls.Add(Me.TypeCustomButton)
        Me.NameGroup.Location = New System.Drawing.Point(8, 252)
        Me.NameGroup.Name = "NameGroup"
        Me.NameGroup.Size = New System.Drawing.Size(738, 108)
        Me.NameGroup.Text = "Name"
        '
        'NameCaptionLabel
        '
        Me.NameCaptionLabel.Location = New System.Drawing.Point(8, 20)
        Me.NameCaptionLabel.Name = "NameCaptionLabel"
        Me.NameCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.NameCaptionLabel.Text = "Name Caption"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(154, 20)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TypeDropDown
        '
        Me.TypeDropDown.Location = New System.Drawing.Point(300, 20)
        Me.TypeDropDown.Name = "TypeDropDown"
        Me.TypeDropDown.Size = New System.Drawing.Size(140, 24)
        '
        'IconImageList
        '
        '
        'InputErrorProvider
        '
        '
        'ActionPopupMenu
        '
        Me.ActionPopupMenu.Name = "ActionPopupMenu"
        '
        'TypeRectButton
        '
        Me.TypeRectButton.Location = New System.Drawing.Point(446, 20)
        Me.TypeRectButton.Name = "TypeRectButton"
        Me.TypeRectButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeRectButton.Text = "Type Rect"
        '
        'TypeCircleButton
        '
        Me.TypeCircleButton.Location = New System.Drawing.Point(592, 20)
        Me.TypeCircleButton.Name = "TypeCircleButton"
        Me.TypeCircleButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeCircleButton.Text = "Type Circle"
        '
        'TypeTeeButton
        '
        Me.TypeTeeButton.Location = New System.Drawing.Point(8, 48)
        Me.TypeTeeButton.Name = "TypeTeeButton"
        Me.TypeTeeButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeTeeButton.Text = "Type Tee"
        '
        'TypeAngleButton
        '
        Me.TypeAngleButton.Location = New System.Drawing.Point(154, 48)
        Me.TypeAngleButton.Name = "TypeAngleButton"
        Me.TypeAngleButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeAngleButton.Text = "Type Angle"
        '
        'TypeChannelButton
        '
        Me.TypeChannelButton.Location = New System.Drawing.Point(300, 48)
        Me.TypeChannelButton.Name = "TypeChannelButton"
        Me.TypeChannelButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeChannelButton.Text = "Type Channel"
        '
        'TypeIButton
        '
        Me.TypeIButton.Location = New System.Drawing.Point(446, 48)
        Me.TypeIButton.Name = "TypeIButton"
        Me.TypeIButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeIButton.Text = "Type I"
        '
        'TypeBoxButton
        '
        Me.TypeBoxButton.Location = New System.Drawing.Point(592, 48)
        Me.TypeBoxButton.Name = "TypeBoxButton"
        Me.TypeBoxButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeBoxButton.Text = "Type Box"
        '
        'TypePipeButton
        '
        Me.TypePipeButton.Location = New System.Drawing.Point(8, 76)
        Me.TypePipeButton.Name = "TypePipeButton"
        Me.TypePipeButton.Size = New System.Drawing.Size(140, 24)
        Me.TypePipeButton.Text = "Type Pipe"
        '
        'TypeCustomButton
        '
        Me.TypeCustomButton.Location = New System.Drawing.Point(154, 76)
        Me.TypeCustomButton.Name = "TypeCustomButton"
        Me.TypeCustomButton.Size = New System.Drawing.Size(140, 24)
        Me.TypeCustomButton.Text = "Type Custom"
        '
        'TypeButtonPanel
        '
        Me.TypeButtonPanel.Location = New System.Drawing.Point(8, 368)
        Me.TypeButtonPanel.Name = "TypeButtonPanel"
        Me.TypeButtonPanel.Size = New System.Drawing.Size(120, 60)
        '
        'EnvironmentTab
        '
        Me.EnvironmentTab.Controls.Add(Me.GenerateEnvButton)
        Me.EnvironmentTab.Controls.Add(Me.CorrelationPicker)
        Me.EnvironmentTab.Controls.Add(Me.LeftPanel2)
        Me.EnvironmentTab.Controls.Add(Me.RightPanel2)
        Me.EnvironmentTab.Controls.Add(Me.SectionGroupBox)
        Me.EnvironmentTab.Controls.Add(Me.DividerPanel)
        Me.EnvironmentTab.Controls.Add(Me.ButtonPanel)
        Me.EnvironmentTab.Controls.Add(Me.FirstInputPanel)
        Me.EnvironmentTab.Location = New System.Drawing.Point(4, 22)
        Me.EnvironmentTab.Name = "EnvironmentTab"
        Me.EnvironmentTab.Size = New System.Drawing.Size(580, 792)
        Me.EnvironmentTab.AutoScroll = True
        Me.EnvironmentTab.Text = "Environment"
        '
        'GenerateEnvButton
        '
        Me.GenerateEnvButton.Location = New System.Drawing.Point(8, 8)
        Me.GenerateEnvButton.Name = "GenerateEnvButton"
        Me.GenerateEnvButton.Size = New System.Drawing.Size(140, 24)
        Me.GenerateEnvButton.Text = "Generate Env"
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.Location = New System.Drawing.Point(154, 8)
        Me.CorrelationPicker.Name = "CorrelationPicker"
        Me.CorrelationPicker.Size = New System.Drawing.Size(420, 300)
        '
        'LeftPanel2
        '
        Me.LeftPanel2.Location = New System.Drawing.Point(8, 316)
        Me.LeftPanel2.Name = "LeftPanel2"
        Me.LeftPanel2.Size = New System.Drawing.Size(120, 60)
        '
        'RightPanel2
        '
        Me.RightPanel2.Location = New System.Drawing.Point(8, 384)
        Me.RightPanel2.Name = "RightPanel2"
        Me.RightPanel2.Size = New System.Drawing.Size(120, 60)
        '
        'SectionGroupBox
        '
        Me.SectionGroupBox.Controls.Add(Me.SectionList)
        Me.SectionGroupBox.Controls.Add(Me.NewButton)
        Me.SectionGroupBox.Controls.Add(Me.DeleteButton)
        Me.SectionGroupBox.Location = New System.Drawing.Point(8, 452)
        Me.SectionGroupBox.Name = "SectionGroupBox"
        Me.SectionGroupBox.Size = New System.Drawing.Size(466, 128)
        Me.SectionGroupBox.Text = "Section"
        '
        'SectionList
        '
        Me.SectionList.Location = New System.Drawing.Point(8, 20)
        Me.SectionList.Name = "SectionList"
        Me.SectionList.Size = New System.Drawing.Size(160, 100)
        '
        'NewButton
        '
        Me.NewButton.Location = New System.Drawing.Point(174, 20)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(140, 24)
        Me.NewButton.Text = "New"
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(320, 20)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(140, 24)
        Me.DeleteButton.Text = "Delete"
        '
        'DividerPanel
        '
        Me.DividerPanel.Controls.Add(Me.TitleLabel)
        Me.DividerPanel.Controls.Add(Me.OkButton)
        Me.DividerPanel.Location = New System.Drawing.Point(8, 588)
        Me.DividerPanel.Name = "DividerPanel"
        Me.DividerPanel.Size = New System.Drawing.Size(300, 60)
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
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.CvalueStopBox)
        Me.ButtonPanel.Controls.Add(Me.FirstInputLabel)
        Me.ButtonPanel.Location = New System.Drawing.Point(8, 656)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(446, 60)
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(8, 8)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'CvalueStopBox
        '
        Me.CvalueStopBox.Location = New System.Drawing.Point(154, 8)
        Me.CvalueStopBox.Name = "CvalueStopBox"
        Me.CvalueStopBox.Size = New System.Drawing.Size(140, 24)
        '
        'FirstInputLabel
        '
        Me.FirstInputLabel.Location = New System.Drawing.Point(300, 8)
        Me.FirstInputLabel.Name = "FirstInputLabel"
        Me.FirstInputLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FirstInputPanel
        '
        Me.FirstInputPanel.Controls.Add(Me.CvalueBottomBox)
        Me.FirstInputPanel.Controls.Add(Me.SecondInputLabel)
        Me.FirstInputPanel.Controls.Add(Me.ThirdInputLabel)
        Me.FirstInputPanel.Location = New System.Drawing.Point(8, 724)
        Me.FirstInputPanel.Name = "FirstInputPanel"
        Me.FirstInputPanel.Size = New System.Drawing.Size(446, 60)
        '
        'CvalueBottomBox
        '
        Me.CvalueBottomBox.Location = New System.Drawing.Point(8, 8)
        Me.CvalueBottomBox.Name = "CvalueBottomBox"
        Me.CvalueBottomBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondInputLabel
        '
        Me.SecondInputLabel.Location = New System.Drawing.Point(154, 8)
        Me.SecondInputLabel.Name = "SecondInputLabel"
        Me.SecondInputLabel.Size = New System.Drawing.Size(140, 24)
        Me.SecondInputLabel.Text = "Second Input"
        '
        'ThirdInputLabel
        '
        Me.ThirdInputLabel.Location = New System.Drawing.Point(300, 8)
        Me.ThirdInputLabel.Name = "ThirdInputLabel"
        Me.ThirdInputLabel.Size = New System.Drawing.Size(140, 24)
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.SectionsTabPage)
        Me.MainTabs.Controls.Add(Me.UserTabPage)
        Me.MainTabs.Controls.Add(Me.SteelBeamsTab)
        Me.MainTabs.Controls.Add(Me.ConcreteTab)
        Me.MainTabs.Controls.Add(Me.EnvironmentTab)
        Me.MainTabs.Controls.Add(Me.MainTab)
        Me.MainTabs.Location = New System.Drawing.Point(8, 712)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.Size = New System.Drawing.Size(802, 1004)
        '
        'MainTab
        '
        Me.MainTab.Controls.Add(Me.DrawPictureBox)
        Me.MainTab.Controls.Add(Me.ShapeGroupBox)
        Me.MainTab.Controls.Add(Me.ReinforcementPanel)
        Me.MainTab.Controls.Add(Me.SecondaryTabs)
        Me.MainTab.Location = New System.Drawing.Point(4, 22)
        Me.MainTab.Name = "MainTab"
        Me.MainTab.Size = New System.Drawing.Size(794, 974)
        Me.MainTab.AutoScroll = True
        Me.MainTab.Text = "Main"
        '
        'DrawPictureBox
        '
        Me.DrawPictureBox.Location = New System.Drawing.Point(8, 8)
        Me.DrawPictureBox.Name = "DrawPictureBox"
        Me.DrawPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'ShapeGroupBox
        '
        Me.ShapeGroupBox.Controls.Add(Me.ShapePanel)
        Me.ShapeGroupBox.Location = New System.Drawing.Point(8, 116)
        Me.ShapeGroupBox.Name = "ShapeGroupBox"
        Me.ShapeGroupBox.Size = New System.Drawing.Size(754, 96)
        Me.ShapeGroupBox.Text = "Shape"
        '
        'ShapePanel
        '
        Me.ShapePanel.Controls.Add(Me.ShapeLabel)
        Me.ShapePanel.Controls.Add(Me.SingleToggle)
        Me.ShapePanel.Controls.Add(Me.LineToggle)
        Me.ShapePanel.Controls.Add(Me.CircularToggle)
        Me.ShapePanel.Controls.Add(Me.CustomReinforcementCheck)
        Me.ShapePanel.Controls.Add(Me.ReinforcementComboBox)
        Me.ShapePanel.Controls.Add(Me.ReinforcementInputBox)
        Me.ShapePanel.Controls.Add(Me.ReinforcementLabel)
        Me.ShapePanel.Controls.Add(Me.ReinforcementUnitLabel)
        Me.ShapePanel.Location = New System.Drawing.Point(8, 20)
        Me.ShapePanel.Name = "ShapePanel"
        Me.ShapePanel.Size = New System.Drawing.Size(738, 68)
        '
        'ShapeLabel
        '
        Me.ShapeLabel.Location = New System.Drawing.Point(8, 8)
        Me.ShapeLabel.Name = "ShapeLabel"
        Me.ShapeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ShapeLabel.Text = "Shape"
        '
        'SingleToggle
        '
        Me.SingleToggle.Location = New System.Drawing.Point(154, 8)
        Me.SingleToggle.Name = "SingleToggle"
        Me.SingleToggle.Size = New System.Drawing.Size(140, 24)
        Me.SingleToggle.Text = "Single Toggle"
        '
        'LineToggle
        '
        Me.LineToggle.Location = New System.Drawing.Point(300, 8)
        Me.LineToggle.Name = "LineToggle"
        Me.LineToggle.Size = New System.Drawing.Size(140, 24)
        Me.LineToggle.Text = "Line Toggle"
        '
        'CircularToggle
        '
        Me.CircularToggle.Location = New System.Drawing.Point(446, 8)
        Me.CircularToggle.Name = "CircularToggle"
        Me.CircularToggle.Size = New System.Drawing.Size(140, 24)
        Me.CircularToggle.Text = "Circular Toggle"
        '
        'CustomReinforcementCheck
        '
        Me.CustomReinforcementCheck.Location = New System.Drawing.Point(592, 8)
        Me.CustomReinforcementCheck.Name = "CustomReinforcementCheck"
        Me.CustomReinforcementCheck.Size = New System.Drawing.Size(140, 24)
        Me.CustomReinforcementCheck.Text = "Custom Reinforcement"
        '
        'ReinforcementComboBox
        '
        Me.ReinforcementComboBox.Location = New System.Drawing.Point(8, 36)
        Me.ReinforcementComboBox.Name = "ReinforcementComboBox"
        Me.ReinforcementComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ReinforcementInputBox
        '
        Me.ReinforcementInputBox.Location = New System.Drawing.Point(154, 36)
        Me.ReinforcementInputBox.Name = "ReinforcementInputBox"
        Me.ReinforcementInputBox.Size = New System.Drawing.Size(140, 24)
        '
        'ReinforcementLabel
        '
        Me.ReinforcementLabel.Location = New System.Drawing.Point(300, 36)
        Me.ReinforcementLabel.Name = "ReinforcementLabel"
        Me.ReinforcementLabel.Size = New System.Drawing.Size(140, 24)
        Me.ReinforcementLabel.Text = "Reinforcement"
        '
        'ReinforcementUnitLabel
        '
        Me.ReinforcementUnitLabel.Location = New System.Drawing.Point(446, 36)
        Me.ReinforcementUnitLabel.Name = "ReinforcementUnitLabel"
        Me.ReinforcementUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ReinforcementUnitLabel.Text = "Reinforcement Unit"
        '
        'ReinforcementPanel
        '
        Me.ReinforcementPanel.Location = New System.Drawing.Point(8, 220)
        Me.ReinforcementPanel.Name = "ReinforcementPanel"
        Me.ReinforcementPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SecondaryTabs
        '
        Me.SecondaryTabs.Controls.Add(Me.SecondaryTab)
        Me.SecondaryTabs.Controls.Add(Me.GfrpTabPage)
        Me.SecondaryTabs.Controls.Add(Me.TendonTab)
        Me.SecondaryTabs.Location = New System.Drawing.Point(8, 288)
        Me.SecondaryTabs.Name = "SecondaryTabs"
        Me.SecondaryTabs.Size = New System.Drawing.Size(778, 678)
        '
        'SecondaryTab
        '
        Me.SecondaryTab.Controls.Add(Me.LeftGroupBox)
        Me.SecondaryTab.Controls.Add(Me.StirrupPanel)
        Me.SecondaryTab.Controls.Add(Me.LeftPanel)
        Me.SecondaryTab.Controls.Add(Me.RightPanel)
        Me.SecondaryTab.Controls.Add(Me.GfrpPanel)
        Me.SecondaryTab.Location = New System.Drawing.Point(4, 22)
        Me.SecondaryTab.Name = "SecondaryTab"
        Me.SecondaryTab.Size = New System.Drawing.Size(770, 440)
        Me.SecondaryTab.AutoScroll = True
        Me.SecondaryTab.Text = "Secondary"
        '
        'LeftGroupBox
        '
        Me.LeftGroupBox.Controls.Add(Me.RightGroupBox)
        Me.LeftGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.LeftGroupBox.Name = "LeftGroupBox"
        Me.LeftGroupBox.Size = New System.Drawing.Size(754, 108)
        Me.LeftGroupBox.Text = "Left"
        '
        'RightGroupBox
        '
        Me.RightGroupBox.Controls.Add(Me.LeftCaptionLabel)
        Me.RightGroupBox.Controls.Add(Me.RightCaptionLabel)
        Me.RightGroupBox.Controls.Add(Me.LeftUnitLabel)
        Me.RightGroupBox.Controls.Add(Me.RightUnitLabel)
        Me.RightGroupBox.Controls.Add(Me.ValidatedComboBox)
        Me.RightGroupBox.Controls.Add(Me.StirrupLegsLabel)
        Me.RightGroupBox.Controls.Add(Me.StirrupLegsComboBox)
        Me.RightGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.RightGroupBox.Name = "RightGroupBox"
        Me.RightGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.RightGroupBox.Text = "Right"
        '
        'LeftCaptionLabel
        '
        Me.LeftCaptionLabel.Location = New System.Drawing.Point(8, 20)
        Me.LeftCaptionLabel.Name = "LeftCaptionLabel"
        Me.LeftCaptionLabel.Size = New System.Drawing.Size(140, 24)
        '
        'RightCaptionLabel
        '
        Me.RightCaptionLabel.Location = New System.Drawing.Point(154, 20)
        Me.RightCaptionLabel.Name = "RightCaptionLabel"
        Me.RightCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.RightCaptionLabel.Text = "Right Caption"
        '
        'LeftUnitLabel
        '
        Me.LeftUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.LeftUnitLabel.Name = "LeftUnitLabel"
        Me.LeftUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.LeftUnitLabel.Text = "Left Unit"
        '
        'RightUnitLabel
        '
        Me.RightUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.RightUnitLabel.Name = "RightUnitLabel"
        Me.RightUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.RightUnitLabel.Text = "Right Unit"
        '
        'ValidatedComboBox
        '
        Me.ValidatedComboBox.Location = New System.Drawing.Point(592, 20)
        Me.ValidatedComboBox.Name = "ValidatedComboBox"
        Me.ValidatedComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'StirrupLegsLabel
        '
        Me.StirrupLegsLabel.Location = New System.Drawing.Point(8, 48)
        Me.StirrupLegsLabel.Name = "StirrupLegsLabel"
        Me.StirrupLegsLabel.Size = New System.Drawing.Size(140, 24)
        Me.StirrupLegsLabel.Text = "Stirrup Legs"
        '
        'StirrupLegsComboBox
        '
        Me.StirrupLegsComboBox.Location = New System.Drawing.Point(154, 48)
        Me.StirrupLegsComboBox.Name = "StirrupLegsComboBox"
        Me.StirrupLegsComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'StirrupPanel
        '
        Me.StirrupPanel.Controls.Add(Me.StirrupCaptionLabel)
        Me.StirrupPanel.Controls.Add(Me.StirrupUnitLabel)
        Me.StirrupPanel.Controls.Add(Me.FirstValueBox)
        Me.StirrupPanel.Controls.Add(Me.SecondValueBox)
        Me.StirrupPanel.Controls.Add(Me.FirstValueLabel)
        Me.StirrupPanel.Controls.Add(Me.SecondValueLabel)
        Me.StirrupPanel.Controls.Add(Me.ThetaBox)
        Me.StirrupPanel.Controls.Add(Me.ThetaLabel)
        Me.StirrupPanel.Controls.Add(Me.ThetaUnitLabel)
        Me.StirrupPanel.Controls.Add(Me.ThirdValueBox)
        Me.StirrupPanel.Controls.Add(Me.ThirdValueLabel)
        Me.StirrupPanel.Controls.Add(Me.ThirdUnitLabel)
        Me.StirrupPanel.Location = New System.Drawing.Point(8, 124)
        Me.StirrupPanel.Name = "StirrupPanel"
        Me.StirrupPanel.Size = New System.Drawing.Size(738, 96)
        '
        'StirrupCaptionLabel
        '
        Me.StirrupCaptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.StirrupCaptionLabel.Name = "StirrupCaptionLabel"
        Me.StirrupCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.StirrupCaptionLabel.Text = "Stirrup Caption"
        '
        'StirrupUnitLabel
        '
        Me.StirrupUnitLabel.Location = New System.Drawing.Point(154, 8)
        Me.StirrupUnitLabel.Name = "StirrupUnitLabel"
        Me.StirrupUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Location = New System.Drawing.Point(300, 8)
        Me.FirstValueBox.Name = "FirstValueBox"
        Me.FirstValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(446, 8)
        Me.SecondValueBox.Name = "SecondValueBox"
        Me.SecondValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'FirstValueLabel
        '
        Me.FirstValueLabel.Location = New System.Drawing.Point(592, 8)
        Me.FirstValueLabel.Name = "FirstValueLabel"
        Me.FirstValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SecondValueLabel
        '
        Me.SecondValueLabel.Location = New System.Drawing.Point(8, 36)
        Me.SecondValueLabel.Name = "SecondValueLabel"
        Me.SecondValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.SecondValueLabel.Text = "Second Value"
        '
        'ThetaBox
        '
        Me.ThetaBox.Location = New System.Drawing.Point(154, 36)
        Me.ThetaBox.Name = "ThetaBox"
        Me.ThetaBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThetaLabel
        '
        Me.ThetaLabel.Location = New System.Drawing.Point(300, 36)
        Me.ThetaLabel.Name = "ThetaLabel"
        Me.ThetaLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThetaLabel.Text = "Theta"
        '
        'ThetaUnitLabel
        '
        Me.ThetaUnitLabel.Location = New System.Drawing.Point(446, 36)
        Me.ThetaUnitLabel.Name = "ThetaUnitLabel"
        Me.ThetaUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThetaUnitLabel.Text = "Theta Unit"
        '
        'ThirdValueBox
        '
        Me.ThirdValueBox.Location = New System.Drawing.Point(592, 36)
        Me.ThirdValueBox.Name = "ThirdValueBox"
        Me.ThirdValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirdValueLabel
        '
        Me.ThirdValueLabel.Location = New System.Drawing.Point(8, 64)
        Me.ThirdValueLabel.Name = "ThirdValueLabel"
        Me.ThirdValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirdValueLabel.Text = "Third Value"
        '
        'ThirdUnitLabel
        '
        Me.ThirdUnitLabel.Location = New System.Drawing.Point(154, 64)
        Me.ThirdUnitLabel.Name = "ThirdUnitLabel"
        Me.ThirdUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirdUnitLabel.Text = "Third Unit"
        '
        'LeftPanel
        '
        Me.LeftPanel.Location = New System.Drawing.Point(8, 228)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(120, 60)
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.NrbotBox)
        Me.RightPanel.Controls.Add(Me.NrbotLabel)
        Me.RightPanel.Controls.Add(Me.NrbotUnitLabel)
        Me.RightPanel.Controls.Add(Me.PrestressEraseButton)
        Me.RightPanel.Controls.Add(Me.PrestressResetButton)
        Me.RightPanel.Controls.Add(Me.ImportDuctilePipeButton)
        Me.RightPanel.Controls.Add(Me.UseGfrpCheckBox)
        Me.RightPanel.Location = New System.Drawing.Point(8, 296)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(738, 68)
        '
        'NrbotBox
        '
        Me.NrbotBox.Location = New System.Drawing.Point(8, 8)
        Me.NrbotBox.Name = "NrbotBox"
        Me.NrbotBox.Size = New System.Drawing.Size(140, 24)
        '
        'NrbotLabel
        '
        Me.NrbotLabel.Location = New System.Drawing.Point(154, 8)
        Me.NrbotLabel.Name = "NrbotLabel"
        Me.NrbotLabel.Size = New System.Drawing.Size(140, 24)
        Me.NrbotLabel.Text = "Nrbot"
        '
        'NrbotUnitLabel
        '
        Me.NrbotUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.NrbotUnitLabel.Name = "NrbotUnitLabel"
        Me.NrbotUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.NrbotUnitLabel.Text = "Nrbot Unit"
        '
        'PrestressEraseButton
        '
        Me.PrestressEraseButton.Location = New System.Drawing.Point(446, 8)
        Me.PrestressEraseButton.Name = "PrestressEraseButton"
        Me.PrestressEraseButton.Size = New System.Drawing.Size(140, 24)
        Me.PrestressEraseButton.Text = "Prestress Erase"
        '
        'PrestressResetButton
        '
        Me.PrestressResetButton.Location = New System.Drawing.Point(592, 8)
        Me.PrestressResetButton.Name = "PrestressResetButton"
        Me.PrestressResetButton.Size = New System.Drawing.Size(140, 24)
        Me.PrestressResetButton.Text = "Prestress Reset"
        '
        'ImportDuctilePipeButton
        '
        Me.ImportDuctilePipeButton.Location = New System.Drawing.Point(8, 36)
        Me.ImportDuctilePipeButton.Name = "ImportDuctilePipeButton"
        Me.ImportDuctilePipeButton.Size = New System.Drawing.Size(140, 24)
        Me.ImportDuctilePipeButton.Text = "Import Ductile Pipe"
        '
        'UseGfrpCheckBox
        '
        Me.UseGfrpCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.UseGfrpCheckBox.Name = "UseGfrpCheckBox"
        Me.UseGfrpCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseGfrpCheckBox.Text = "Use Gfrp"
        '
        'GfrpPanel
        '
        Me.GfrpPanel.Controls.Add(Me.GfrpLabel)
        Me.GfrpPanel.Controls.Add(Me.GfrpComboBox)
        Me.GfrpPanel.Location = New System.Drawing.Point(8, 372)
        Me.GfrpPanel.Name = "GfrpPanel"
        Me.GfrpPanel.Size = New System.Drawing.Size(300, 60)
        '
        'GfrpLabel
        '
        Me.GfrpLabel.Location = New System.Drawing.Point(8, 8)
        Me.GfrpLabel.Name = "GfrpLabel"
        Me.GfrpLabel.Size = New System.Drawing.Size(140, 24)
        Me.GfrpLabel.Text = "Gfrp"
        '
        'GfrpComboBox
        '
        Me.GfrpComboBox.Location = New System.Drawing.Point(154, 8)
        Me.GfrpComboBox.Name = "GfrpComboBox"
        Me.GfrpComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'GfrpTabPage
        '
        Me.GfrpTabPage.Controls.Add(Me.GfrpContentPanel)
        Me.GfrpTabPage.Controls.Add(Me.SectionGroupBox2)
        Me.GfrpTabPage.Controls.Add(Me.MaterialGroupBox)
        Me.GfrpTabPage.Controls.Add(Me.PrestressLayoutPanel)
        Me.GfrpTabPage.Controls.Add(Me.PrestressGroupBox)
        Me.GfrpTabPage.Controls.Add(Me.PrestressInputPanel)
        Me.GfrpTabPage.Controls.Add(Me.PrestressDataGroupBox)
        Me.GfrpTabPage.Location = New System.Drawing.Point(4, 22)
        Me.GfrpTabPage.Name = "GfrpTabPage"
        Me.GfrpTabPage.Size = New System.Drawing.Size(754, 648)
        Me.GfrpTabPage.AutoScroll = True
        Me.GfrpTabPage.Text = "Gfrp"
        '
        'GfrpContentPanel
        '
        Me.GfrpContentPanel.Controls.Add(Me.SectionSubTypeComboBox)
        Me.GfrpContentPanel.Location = New System.Drawing.Point(8, 8)
        Me.GfrpContentPanel.Name = "GfrpContentPanel"
        Me.GfrpContentPanel.Size = New System.Drawing.Size(154, 60)
        '
        'SectionSubTypeComboBox
        '
        Me.SectionSubTypeComboBox.Location = New System.Drawing.Point(8, 8)
        Me.SectionSubTypeComboBox.Name = "SectionSubTypeComboBox"
        Me.SectionSubTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'SectionGroupBox2
        '
        Me.SectionGroupBox2.Controls.Add(Me.MaterialTypeComboBox)
        Me.SectionGroupBox2.Location = New System.Drawing.Point(8, 76)
        Me.SectionGroupBox2.Name = "SectionGroupBox2"
        Me.SectionGroupBox2.Size = New System.Drawing.Size(154, 60)
        Me.SectionGroupBox2.Text = "Section 2"
        '
        'MaterialTypeComboBox
        '
        Me.MaterialTypeComboBox.Location = New System.Drawing.Point(8, 20)
        Me.MaterialTypeComboBox.Name = "MaterialTypeComboBox"
        Me.MaterialTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialGroupBox
        '
        Me.MaterialGroupBox.Controls.Add(Me.PrestressLayoutComboBox)
        Me.MaterialGroupBox.Location = New System.Drawing.Point(8, 144)
        Me.MaterialGroupBox.Name = "MaterialGroupBox"
        Me.MaterialGroupBox.Size = New System.Drawing.Size(154, 60)
        Me.MaterialGroupBox.Text = "Material"
        '
        'PrestressLayoutComboBox
        '
        Me.PrestressLayoutComboBox.Location = New System.Drawing.Point(8, 20)
        Me.PrestressLayoutComboBox.Name = "PrestressLayoutComboBox"
        Me.PrestressLayoutComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressLayoutPanel
        '
        Me.PrestressLayoutPanel.Location = New System.Drawing.Point(8, 212)
        Me.PrestressLayoutPanel.Name = "PrestressLayoutPanel"
        Me.PrestressLayoutPanel.Size = New System.Drawing.Size(120, 60)
        '
        'PrestressGroupBox
        '
        Me.PrestressGroupBox.Controls.Add(Me.PrestressPanel)
        Me.PrestressGroupBox.Location = New System.Drawing.Point(8, 280)
        Me.PrestressGroupBox.Name = "PrestressGroupBox"
        Me.PrestressGroupBox.Size = New System.Drawing.Size(462, 88)
        Me.PrestressGroupBox.Text = "Prestress"
        '
        'PrestressPanel
        '
        Me.PrestressPanel.Controls.Add(Me.PrestressBTextBox)
        Me.PrestressPanel.Controls.Add(Me.PrestressBLabel)
        Me.PrestressPanel.Controls.Add(Me.PrestressNxLabel)
        Me.PrestressPanel.Location = New System.Drawing.Point(8, 20)
        Me.PrestressPanel.Name = "PrestressPanel"
        Me.PrestressPanel.Size = New System.Drawing.Size(446, 60)
        '
        'PrestressBTextBox
        '
        Me.PrestressBTextBox.Location = New System.Drawing.Point(8, 8)
        Me.PrestressBTextBox.Name = "PrestressBTextBox"
        Me.PrestressBTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressBLabel
        '
        Me.PrestressBLabel.Location = New System.Drawing.Point(154, 8)
        Me.PrestressBLabel.Name = "PrestressBLabel"
        Me.PrestressBLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrestressBLabel.Text = "Prestress B"
        '
        'PrestressNxLabel
        '
        Me.PrestressNxLabel.Location = New System.Drawing.Point(300, 8)
        Me.PrestressNxLabel.Name = "PrestressNxLabel"
        Me.PrestressNxLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressInputPanel
        '
        Me.PrestressInputPanel.Controls.Add(Me.PrestressTitleLabel)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressNxTextBox)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressDxTextBox)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressNyLabel)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressDxLabel)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressDyLabel)
        Me.PrestressInputPanel.Controls.Add(Me.PrestressNbarsYBox)
        Me.PrestressInputPanel.Location = New System.Drawing.Point(8, 376)
        Me.PrestressInputPanel.Name = "PrestressInputPanel"
        Me.PrestressInputPanel.Size = New System.Drawing.Size(738, 68)
        '
        'PrestressTitleLabel
        '
        Me.PrestressTitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.PrestressTitleLabel.Name = "PrestressTitleLabel"
        Me.PrestressTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrestressTitleLabel.Text = "Prestress Title"
        '
        'PrestressNxTextBox
        '
        Me.PrestressNxTextBox.Location = New System.Drawing.Point(154, 8)
        Me.PrestressNxTextBox.Name = "PrestressNxTextBox"
        Me.PrestressNxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressDxTextBox
        '
        Me.PrestressDxTextBox.Location = New System.Drawing.Point(300, 8)
        Me.PrestressDxTextBox.Name = "PrestressDxTextBox"
        Me.PrestressDxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressNyLabel
        '
        Me.PrestressNyLabel.Location = New System.Drawing.Point(446, 8)
        Me.PrestressNyLabel.Name = "PrestressNyLabel"
        Me.PrestressNyLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrestressNyLabel.Text = "Prestress Ny"
        '
        'PrestressDxLabel
        '
        Me.PrestressDxLabel.Location = New System.Drawing.Point(592, 8)
        Me.PrestressDxLabel.Name = "PrestressDxLabel"
        Me.PrestressDxLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressDyLabel
        '
        Me.PrestressDyLabel.Location = New System.Drawing.Point(8, 36)
        Me.PrestressDyLabel.Name = "PrestressDyLabel"
        Me.PrestressDyLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrestressDyLabel.Text = "Prestress Dy"
        '
        'PrestressNbarsYBox
        '
        Me.PrestressNbarsYBox.Location = New System.Drawing.Point(154, 36)
        Me.PrestressNbarsYBox.Name = "PrestressNbarsYBox"
        Me.PrestressNbarsYBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressDataGroupBox
        '
        Me.PrestressDataGroupBox.Controls.Add(Me.PrestressBarsGrid)
        Me.PrestressDataGroupBox.Location = New System.Drawing.Point(8, 452)
        Me.PrestressDataGroupBox.Name = "PrestressDataGroupBox"
        Me.PrestressDataGroupBox.Size = New System.Drawing.Size(434, 188)
        Me.PrestressDataGroupBox.Text = "Prestress Data"
        '
        'PrestressBarsGrid
        '
        Me.PrestressBarsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BarNameColumn, Me.BarActionColumn})
        Me.PrestressBarsGrid.Location = New System.Drawing.Point(8, 20)
        Me.PrestressBarsGrid.Name = "PrestressBarsGrid"
        Me.PrestressBarsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'BarNameColumn
        '
        Me.BarNameColumn.Name = "BarNameColumn"
        Me.BarNameColumn.HeaderText = "Bar Name Column"
        '
        'BarActionColumn
        '
        Me.BarActionColumn.Name = "BarActionColumn"
        Me.BarActionColumn.HeaderText = "Bar Action Column"
        '
        'TendonTab
        '
        Me.TendonTab.Controls.Add(Me.TendonLabel)
        Me.TendonTab.Controls.Add(Me.TendonTiTextBox)
        Me.TendonTab.Controls.Add(Me.TendonUnitLabel)
        Me.TendonTab.Controls.Add(Me.TendonForceLabel)
        Me.TendonTab.Controls.Add(Me.TdBox)
        Me.TendonTab.Controls.Add(Me.TendonAreaLabel)
        Me.TendonTab.Controls.Add(Me.TendonDiameterLabel)
        Me.TendonTab.Controls.Add(Me.TendonTfTextBox)
        Me.TendonTab.Controls.Add(Me.TendonCountLabel)
        Me.TendonTab.Controls.Add(Me.TendonLengthLabel)
        Me.TendonTab.Controls.Add(Me.CeBox)
        Me.TendonTab.Controls.Add(Me.TendonModulusLabel)
        Me.TendonTab.Controls.Add(Me.TendonStressLabel)
        Me.TendonTab.Controls.Add(Me.HBox)
        Me.TendonTab.Controls.Add(Me.JackPanel)
        Me.TendonTab.Controls.Add(Me.ClearPanel)
        Me.TendonTab.Location = New System.Drawing.Point(4, 22)
        Me.TendonTab.Name = "TendonTab"
        Me.TendonTab.Size = New System.Drawing.Size(754, 268)
        Me.TendonTab.AutoScroll = True
        Me.TendonTab.Text = "Tendon"
        '
        'TendonLabel
        '
        Me.TendonLabel.Location = New System.Drawing.Point(8, 8)
        Me.TendonLabel.Name = "TendonLabel"
        Me.TendonLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonLabel.Text = "Tendon"
        '
        'TendonTiTextBox
        '
        Me.TendonTiTextBox.Location = New System.Drawing.Point(154, 8)
        Me.TendonTiTextBox.Name = "TendonTiTextBox"
        Me.TendonTiTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TendonUnitLabel
        '
        Me.TendonUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.TendonUnitLabel.Name = "TendonUnitLabel"
        Me.TendonUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonUnitLabel.Text = "Tendon Unit"
        '
        'TendonForceLabel
        '
        Me.TendonForceLabel.Location = New System.Drawing.Point(446, 8)
        Me.TendonForceLabel.Name = "TendonForceLabel"
        Me.TendonForceLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonForceLabel.Text = "Tendon Force"
        '
        'TdBox
        '
        Me.TdBox.Location = New System.Drawing.Point(592, 8)
        Me.TdBox.Name = "TdBox"
        Me.TdBox.Size = New System.Drawing.Size(140, 24)
        '
        'TendonAreaLabel
        '
        Me.TendonAreaLabel.Location = New System.Drawing.Point(8, 36)
        Me.TendonAreaLabel.Name = "TendonAreaLabel"
        Me.TendonAreaLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonAreaLabel.Text = "Tendon Area"
        '
        'TendonDiameterLabel
        '
        Me.TendonDiameterLabel.Location = New System.Drawing.Point(154, 36)
        Me.TendonDiameterLabel.Name = "TendonDiameterLabel"
        Me.TendonDiameterLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonDiameterLabel.Text = "Tendon Diameter"
        '
        'TendonTfTextBox
        '
        Me.TendonTfTextBox.Location = New System.Drawing.Point(300, 36)
        Me.TendonTfTextBox.Name = "TendonTfTextBox"
        Me.TendonTfTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TendonCountLabel
        '
        Me.TendonCountLabel.Location = New System.Drawing.Point(446, 36)
        Me.TendonCountLabel.Name = "TendonCountLabel"
        Me.TendonCountLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonCountLabel.Text = "Tendon Count"
        '
        'TendonLengthLabel
        '
        Me.TendonLengthLabel.Location = New System.Drawing.Point(592, 36)
        Me.TendonLengthLabel.Name = "TendonLengthLabel"
        Me.TendonLengthLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonLengthLabel.Text = "Tendon Length"
        '
        'CeBox
        '
        Me.CeBox.Location = New System.Drawing.Point(8, 64)
        Me.CeBox.Name = "CeBox"
        Me.CeBox.Size = New System.Drawing.Size(140, 24)
        '
        'TendonModulusLabel
        '
        Me.TendonModulusLabel.Location = New System.Drawing.Point(154, 64)
        Me.TendonModulusLabel.Name = "TendonModulusLabel"
        Me.TendonModulusLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonModulusLabel.Text = "Tendon Modulus"
        '
        'TendonStressLabel
        '
        Me.TendonStressLabel.Location = New System.Drawing.Point(300, 64)
        Me.TendonStressLabel.Name = "TendonStressLabel"
        Me.TendonStressLabel.Size = New System.Drawing.Size(140, 24)
        Me.TendonStressLabel.Text = "Tendon Stress"
        '
        'HBox
        '
        Me.HBox.Location = New System.Drawing.Point(446, 64)
        Me.HBox.Name = "HBox"
        Me.HBox.Size = New System.Drawing.Size(140, 24)
        '
        'JackPanel
        '
        Me.JackPanel.Controls.Add(Me.JackLabel)
        Me.JackPanel.Controls.Add(Me.JackMaxLabel)
        Me.JackPanel.Controls.Add(Me.JackMaxPTextBox)
        Me.JackPanel.Controls.Add(Me.JackAtStressLimitCheck)
        Me.JackPanel.Location = New System.Drawing.Point(8, 96)
        Me.JackPanel.Name = "JackPanel"
        Me.JackPanel.Size = New System.Drawing.Size(592, 60)
        '
        'JackLabel
        '
        Me.JackLabel.Location = New System.Drawing.Point(8, 8)
        Me.JackLabel.Name = "JackLabel"
        Me.JackLabel.Size = New System.Drawing.Size(140, 24)
        Me.JackLabel.Text = "Jack"
        '
        'JackMaxLabel
        '
        Me.JackMaxLabel.Location = New System.Drawing.Point(154, 8)
        Me.JackMaxLabel.Name = "JackMaxLabel"
        Me.JackMaxLabel.Size = New System.Drawing.Size(140, 24)
        Me.JackMaxLabel.Text = "Jack Max"
        '
        'JackMaxPTextBox
        '
        Me.JackMaxPTextBox.Location = New System.Drawing.Point(300, 8)
        Me.JackMaxPTextBox.Name = "JackMaxPTextBox"
        Me.JackMaxPTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'JackAtStressLimitCheck
        '
        Me.JackAtStressLimitCheck.Location = New System.Drawing.Point(446, 8)
        Me.JackAtStressLimitCheck.Name = "JackAtStressLimitCheck"
        Me.JackAtStressLimitCheck.Size = New System.Drawing.Size(140, 24)
        Me.JackAtStressLimitCheck.Text = "Jack At Stress Limit"
        '
        'ClearPanel
        '
        Me.ClearPanel.Controls.Add(Me.ClearComboBox)
        Me.ClearPanel.Controls.Add(Me.TXT_RVsH)
        Me.ClearPanel.Controls.Add(Me.TXT_RVsV)
        Me.ClearPanel.Controls.Add(Me.Button2)
        Me.ClearPanel.Controls.Add(Me.TXT_PrestressBy)
        Me.ClearPanel.Controls.Add(Me.TXT_PrestressDy)
        Me.ClearPanel.Controls.Add(Me.TXT_D_VerticalPrestress)
        Me.ClearPanel.Controls.Add(Me.TXT_Prestress_Dc)
        Me.ClearPanel.Controls.Add(Me.TXT_NbarsC)
        Me.ClearPanel.Controls.Add(Me.TXT_NbarsRad)
        Me.ClearPanel.Controls.Add(Me.TXT_PC_Nbars)
        Me.ClearPanel.Location = New System.Drawing.Point(8, 164)
        Me.ClearPanel.Name = "ClearPanel"
        Me.ClearPanel.Size = New System.Drawing.Size(738, 96)
        '
        'ClearComboBox
        '
        Me.ClearComboBox.Location = New System.Drawing.Point(8, 8)
        Me.ClearComboBox.Name = "ClearComboBox"
        Me.ClearComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_RVsH
        '
        Me.TXT_RVsH.Location = New System.Drawing.Point(154, 8)
        Me.TXT_RVsH.Name = "TXT_RVsH"
        Me.TXT_RVsH.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_RVsV
        '
        Me.TXT_RVsV.Location = New System.Drawing.Point(300, 8)
        Me.TXT_RVsV.Name = "TXT_RVsV"
        Me.TXT_RVsV.Size = New System.Drawing.Size(140, 24)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(446, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 24)
        Me.Button2.Text = "2"
        '
        'TXT_PrestressBy
        '
        Me.TXT_PrestressBy.Location = New System.Drawing.Point(592, 8)
        Me.TXT_PrestressBy.Name = "TXT_PrestressBy"
        Me.TXT_PrestressBy.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_PrestressDy
        '
        Me.TXT_PrestressDy.Location = New System.Drawing.Point(8, 36)
        Me.TXT_PrestressDy.Name = "TXT_PrestressDy"
        Me.TXT_PrestressDy.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_D_VerticalPrestress
        '
        Me.TXT_D_VerticalPrestress.Location = New System.Drawing.Point(154, 36)
        Me.TXT_D_VerticalPrestress.Name = "TXT_D_VerticalPrestress"
        Me.TXT_D_VerticalPrestress.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_Prestress_Dc
        '
        Me.TXT_Prestress_Dc.Location = New System.Drawing.Point(300, 36)
        Me.TXT_Prestress_Dc.Name = "TXT_Prestress_Dc"
        Me.TXT_Prestress_Dc.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_NbarsC
        '
        Me.TXT_NbarsC.Location = New System.Drawing.Point(446, 36)
        Me.TXT_NbarsC.Name = "TXT_NbarsC"
        Me.TXT_NbarsC.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_NbarsRad
        '
        Me.TXT_NbarsRad.Location = New System.Drawing.Point(592, 36)
        Me.TXT_NbarsRad.Name = "TXT_NbarsRad"
        Me.TXT_NbarsRad.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_PC_Nbars
        '
        Me.TXT_PC_Nbars.Location = New System.Drawing.Point(8, 64)
        Me.TXT_PC_Nbars.Name = "TXT_PC_Nbars"
        Me.TXT_PC_Nbars.Size = New System.Drawing.Size(140, 24)
        Me.ReinforcementComboBox.Items.AddRange(New Object() {"1"})
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserSectionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SteelBeamsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DrawPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrestressBarsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionPopupMenu.Items.Add(Me.TypeRectButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeCircleButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeTeeButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeAngleButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeChannelButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeIButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeBoxButton)
        Me.ActionPopupMenu.Items.Add(Me.TypePipeButton)
        Me.ActionPopupMenu.Items.Add(Me.TypeCustomButton)
        Me.TypeDropDown.Popup = Me.ActionPopupMenu
        '
        'FRM_ConcreteSectionsNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(834, 700)
        Me.Controls.Add(Me.SectionLabel)
        Me.Controls.Add(Me.RightBottomComboBox)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.DetailsGroupBox)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.ButtonPanel2)
        Me.Controls.Add(Me.BeffPanel)
        Me.Controls.Add(Me.BfPanel)
        Me.Controls.Add(Me.RadiusPanel)
        Me.Controls.Add(Me.MainTabs)
        Me.Name = "FRM_ConcreteSectionsNew"
        Me.ClearPanel.ResumeLayout(False)
        Me.JackPanel.ResumeLayout(False)
        Me.TendonTab.ResumeLayout(False)
        Me.PrestressDataGroupBox.ResumeLayout(False)
        Me.PrestressInputPanel.ResumeLayout(False)
        Me.PrestressPanel.ResumeLayout(False)
        Me.PrestressGroupBox.ResumeLayout(False)
        Me.MaterialGroupBox.ResumeLayout(False)
        Me.SectionGroupBox2.ResumeLayout(False)
        Me.GfrpContentPanel.ResumeLayout(False)
        Me.GfrpTabPage.ResumeLayout(False)
        Me.GfrpPanel.ResumeLayout(False)
        Me.RightPanel.ResumeLayout(False)
        Me.StirrupPanel.ResumeLayout(False)
        Me.RightGroupBox.ResumeLayout(False)
        Me.LeftGroupBox.ResumeLayout(False)
        Me.SecondaryTab.ResumeLayout(False)
        Me.SecondaryTabs.ResumeLayout(False)
        Me.ShapePanel.ResumeLayout(False)
        Me.ShapeGroupBox.ResumeLayout(False)
        Me.MainTab.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.FirstInputPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.DividerPanel.ResumeLayout(False)
        Me.SectionGroupBox.ResumeLayout(False)
        Me.EnvironmentTab.ResumeLayout(False)
        Me.NameGroup.ResumeLayout(False)
        Me.RebarGroup.ResumeLayout(False)
        Me.SteelSectionGroup.ResumeLayout(False)
        Me.ConcreteTab.ResumeLayout(False)
        Me.GroutGroup.ResumeLayout(False)
        Me.RotationGroup.ResumeLayout(False)
        Me.SteelBeamsTab.ResumeLayout(False)
        Me.UserGroupBox.ResumeLayout(False)
        Me.UserTabPage.ResumeLayout(False)
        Me.SectionsGroupBox.ResumeLayout(False)
        Me.SectionsTabPage.ResumeLayout(False)
        Me.RadiusPanel.ResumeLayout(False)
        Me.BfPanel.ResumeLayout(False)
        Me.BeffPanel.ResumeLayout(False)
        Me.ButtonPanel2.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.DetailsGroupBox.ResumeLayout(False)
        Me.HeaderPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
