Partial Class FootingDesignForm

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents die As System.Windows.Forms.TextBox
    Friend WithEvents dio As System.Windows.Forms.TextBox
    Friend WithEvents dhs As System.Windows.Forms.TextBox
    Friend WithEvents dhz As System.Windows.Forms.TextBox
    Friend WithEvents dij As System.Windows.Forms.TextBox
    Friend WithEvents dhp As System.Windows.Forms.TextBox
    Friend WithEvents dhw As System.Windows.Forms.TextBox
    Friend WithEvents dig As System.Windows.Forms.TextBox
    Friend WithEvents diq As System.Windows.Forms.TextBox
    Friend WithEvents djz As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.PanLabelDy = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.XTextBox = New System.Windows.Forms.TextBox()
        Me.BxTextBox = New System.Windows.Forms.TextBox()
        Me.ThetaTextBox = New System.Windows.Forms.TextBox()
        Me.ZTextBox = New System.Windows.Forms.TextBox()
        Me.BxValueTextBox = New System.Windows.Forms.TextBox()
        Me.YTextBox = New System.Windows.Forms.TextBox()
        Me.XUnitLabel = New System.Windows.Forms.Label()
        Me.YUnitLabel = New System.Windows.Forms.Label()
        Me.ZUnitLabel = New System.Windows.Forms.Label()
        Me.ThetaLabel = New System.Windows.Forms.Label()
        Me.BxLabel = New System.Windows.Forms.Label()
        Me.LoadLabel = New System.Windows.Forms.Label()
        Me.SpanLabel = New System.Windows.Forms.Label()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.ModulusLabel = New System.Windows.Forms.Label()
        Me.PilesTab = New System.Windows.Forms.TabPage()
        Me.PilesGrid = New System.Windows.Forms.DataGridView()
        Me.PilesHintLabel = New System.Windows.Forms.Label()
        Me.PilesGroupBox = New System.Windows.Forms.GroupBox()
        Me.AutoSizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.AddPileButton = New Elegant.Ui.Button()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.PanLabelEz = New System.Windows.Forms.Label()
        Me.SettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.UnitComboBox = New System.Windows.Forms.ComboBox()
        Me.NMinLabel = New System.Windows.Forms.Label()
        Me.SpacingTextBox = New System.Windows.Forms.TextBox()
        Me.DxTextBox = New System.Windows.Forms.TextBox()
        Me.NMinTextBox = New System.Windows.Forms.TextBox()
        Me.DxMaxTextBox = New System.Windows.Forms.TextBox()
        Me.DxMinTextBox = New System.Windows.Forms.TextBox()
        Me.SpacingLabel = New System.Windows.Forms.Label()
        Me.DxLabel = New System.Windows.Forms.Label()
        Me.NLabel = New System.Windows.Forms.Label()
        Me.DyLabel = New System.Windows.Forms.Label()
        Me.TreatAsPointLoadCheckBox = New System.Windows.Forms.CheckBox()
        Me.AverageLoadCheckBox = New System.Windows.Forms.CheckBox()
        Me.AverageLoadLabel = New System.Windows.Forms.Label()
        Me.PointLoadLabel = New System.Windows.Forms.Label()
        Me.GroupLabel = New System.Windows.Forms.Label()
        Me.PanLabelFr = New System.Windows.Forms.Label()
        Me.LoadsTab = New System.Windows.Forms.TabPage()
        Me.LoadsGrid = New System.Windows.Forms.DataGridView()
        Me.LoadNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadPositionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeleteColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.LoadGroupBox = New System.Windows.Forms.GroupBox()
        Me.CalculateButton = New Elegant.Ui.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ResultsTab = New System.Windows.Forms.TabPage()
        Me.AreaLoadsGrid = New System.Windows.Forms.DataGridView()
        Me.AreaLoadsTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AreaLoadsButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.AreaLoadsGroup = New GroupBox()
        Me.AreaLoadsButton = New Elegant.Ui.Button()
        Me.AreaLoadsTab = New TabPage()
        Me.LinearLoadsGrid = New DataGridView()
        Me.LinearLoadsTextColumn = New DataGridViewTextBoxColumn()
        Me.LinearLoadsButtonColumn = New DataGridViewButtonColumn()
        Me.LinearLoadsGroup = New GroupBox()
        Me.AddLinearLoadButton = New Elegant.Ui.Button()
        Me.LinearLoadsTab = New TabPage()
        Me.SpringsGrid = New DataGridView()
        Me.SpringsTextColumn = New DataGridViewTextBoxColumn()
        Me.SpringsButtonColumn = New DataGridViewButtonColumn()
        Me.SpringsGroup = New GroupBox()
        Me.AddSpringButton = New Elegant.Ui.Button()
        Me.SpringsTab = New TabPage()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.PlainDataGrid = New DataGridView()
        Me.ShapeRectToggle1 = New Elegant.Ui.ToggleButton()
        Me.ShapeRectToggle2 = New Elegant.Ui.ToggleButton()
        Me.ShapeRectToggle3 = New Elegant.Ui.ToggleButton()
        Me.ShapeRectToggle4 = New Elegant.Ui.ToggleButton()
        Me.ShapeRectToggle5 = New Elegant.Ui.ToggleButton()
        Me.ShapeRectToggle6 = New Elegant.Ui.ToggleButton()
        Me.ValueTextColumn = New DataGridViewTextBoxColumn()
        Me.DescriptionTextColumn = New DataGridViewTextBoxColumn()
        Me.SelectionComboBox = New ComboBox()
        Me.ImportPilesButton = New Elegant.Ui.Button()
        Me.ImportPointLoadsButton = New Elegant.Ui.Button()
        Me.ActionButton = New Elegant.Ui.Button()
        Me.ExtraTab = New TabPage()
        Me.RegenReinforcementButton = New Elegant.Ui.Button()
        Me.PilesGroup = New GroupBox()
        Me.InputPanel = New Panel()
        Me.CaptionLabel = New Label()
        Me.UnitLabel = New Label()
        Me.RTopComboBox = New ComboBox()
        Me.RTopTextBox = New TextBox()
        Me.RTopLabel = New Label()
        Me.RBottomLabel = New Label()
        Me.CTopTextBox = New TextBox()
        Me.CTopLabel = New Label()
        Me.CBottomLabel = New Label()
        Me.ValuesPanel = New Panel()
        Me.BottomXSpaceBox = New TextBox()
        Me.RBottomTitleLabel = New Label()
        Me.RBottomUnitLabel = New Label()
        Me.BottomXCoverBox = New TextBox()
        Me.CBottomTitleLabel = New Label()
        Me.BottomXLabel = New Label()
        Me.ExtraLabel = New Label()
        Me.MainGroupBox = New GroupBox()
        Me.SecondaryGroupBox = New GroupBox()
        Me.EnableOptionCheckBox = New CheckBox()
        Me.FirstRadioButton = New RadioButton()
        Me.MinStagesTextBox = New TextBox()
        Me.SecondRadioButton = New RadioButton()
        Me.MaxStagesTextBox = New TextBox()
        Me.ThirdRadioButton = New RadioButton()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.MainTabControl = New TabControl()
        Me.MainTabPage = New TabPage()
        Me.TitleLabel = New Label()
        Me.TypeGroupBox = New GroupBox()
        Me.TypeComboBox = New ComboBox()
        Me.PileMethodsCombo = New ComboBox()
        Me.AuxCheckBox = New CheckBox()
        Me.TreatAsPileRaftCheckBox = New CheckBox()
        Me.TypeLabel1 = New Label()
        Me.AxialPFactorsComboBox = New ComboBox()
        Me.TypeLabel2 = New Label()
        Me.LateralPyComboBox = New ComboBox()
        Me.ConcreteCombo = New ComboBox()
        Me.TypeLabel3 = New Label()
        Me.LoadingTypeComboBox = New ComboBox()
        Me.UserPointsGroupBox = New GroupBox()
        Me.UserPointsPanel = New Panel()
        Me.EditUserPointsButton = New Elegant.Ui.Button()
        Me.UserPointsRowPanel1 = New Panel()
        Me.UserPointsLabel1 = New Label()
        Me.UserPointsTextBox1 = New TextBox()
        Me.PanLabelCo = New Label()
        Me.UserPointsRowPanel2 = New Panel()
        Me.UserPointsLabel3 = New Label()
        Me.UserPointsTextBox2 = New TextBox()
        Me.PanLabelCs = New Label()
        Me.UserPointsRowPanel3 = New Panel()
        Me.BxTextBox1 = New TextBox()
        Me.BxLabel1 = New Label()
        Me.BxLabel2 = New Label()
        Me.BxTextBox2 = New TextBox()
        Me.BxLabel3 = New Label()
        Me.BxLabel4 = New Label()
        Me.SplitButton = New Elegant.Ui.SplitButton()
        Me.PopupMenu = New Elegant.Ui.PopupMenu()
        Me.SurfaceCheckBox = New CheckBox()
        Me.DetailPanel = New Panel()
        Me.RUnitLabelDe = New Label()
        Me.SurfaceTextBox1 = New TextBox()
        Me.SurfaceLabel2 = New Label()
        Me.RUnitLabelDh = New Label()
        Me.SurfaceTextBox2 = New TextBox()
        Me.SurfaceLabel4 = New Label()
        Me.SecondaryUnitLabelDk = New Label()
        Me.RUnitLabelDl = New Label()
        Me.SurfaceTextBox3 = New TextBox()
        Me.SurfaceLabel7 = New Label()
        Me.SecondaryUnitLabelDo = New Label()
        Me.PTextBox = New TextBox()
        Me.PLabel1 = New Label()
        Me.PTextBox2 = New TextBox()
        Me.PLabel2 = New Label()
        Me.PLabel3 = New Label()
        Me.PTextBox3 = New TextBox()
        Me.PLabel4 = New Label()
        Me.PLabel5 = New Label()
        Me.BTNOk = New Button()
        Me.BTNCancel = New Button()
        Me.HeaderLabel2 = New System.Windows.Forms.Label()
        Me.BottomXRebarCombo = New System.Windows.Forms.ComboBox()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.BottomYSpaceBox = New System.Windows.Forms.TextBox()
        Me.TopLabel = New System.Windows.Forms.Label()
        Me.BottomLabel = New System.Windows.Forms.Label()
        Me.BottomYCoverBox = New System.Windows.Forms.TextBox()
        Me.CenterLabel = New System.Windows.Forms.Label()
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.RightLabel = New System.Windows.Forms.Label()
        Me.BottomRightRowComboBox = New System.Windows.Forms.ComboBox()
        Me.MiddlePanel = New System.Windows.Forms.Panel()
        Me.RightTopValueTextBox = New System.Windows.Forms.TextBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.RebarLabelD = New System.Windows.Forms.Label()
        Me.CenterValueTextBox = New System.Windows.Forms.TextBox()
        Me.CenterUnitLabel = New System.Windows.Forms.Label()
        Me.BottomYLabel = New System.Windows.Forms.Label()
        Me.OffsetLabel = New System.Windows.Forms.Label()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.TopRightComboBox = New System.Windows.Forms.ComboBox()
        Me.ReinforcementCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReinforcementPanel = New System.Windows.Forms.Panel()
        Me.RegenDefaultButton = New Elegant.Ui.Button()
        Me.RegenStripReinforcementsButton = New Elegant.Ui.Button()
        Me.EmbedCheckBox = New System.Windows.Forms.CheckBox()
        Me.SettingsTabControl = New System.Windows.Forms.TabControl()
        Me.MainTabPage2 = New System.Windows.Forms.TabPage()
        Me.PileTabPage = New System.Windows.Forms.TabPage()
        Me.SlabStripGrid = New System.Windows.Forms.DataGridView()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.GridCaptionLabel = New System.Windows.Forms.Label()
        Me.BarSizeComboBox = New System.Windows.Forms.ComboBox()
        Me.BarIdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BarDiameterColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BarLengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuantityColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SpacingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectedColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MarkColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NotesColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HeightColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemoveColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.WidthLabel2 = New System.Windows.Forms.Label()
        Me.GeneralNotesBox = New System.Windows.Forms.TextBox()
        Me.PanLabelKa = New System.Windows.Forms.Label()
        Me.StripModeLabel = New System.Windows.Forms.Label()
        Me.DesignCodeCombo = New System.Windows.Forms.ComboBox()
        Me.MaterialPanelPrimary = New System.Windows.Forms.Panel()
        Me.MaterialLabel = New System.Windows.Forms.Label()
        Me.GradeComboBox = New System.Windows.Forms.ComboBox()
        Me.MaterialPanel = New System.Windows.Forms.Panel()
        Me.MaterialTypeLabel = New System.Windows.Forms.Label()
        Me.MaterialTypeBox = New System.Windows.Forms.ComboBox()
        Me.MatchEmbedButton = New Elegant.Ui.Button()
        Me.MatchPileLengthsButton = New Elegant.Ui.Button()
        Me.RegenPlacedButton = New Elegant.Ui.Button()
        Me.HiddenCheck = New System.Windows.Forms.CheckBox()
        Me.SideWallsCheck = New System.Windows.Forms.CheckBox()
        Me.ParametersGroup = New System.Windows.Forms.GroupBox()
        Me.FirstValueBox = New System.Windows.Forms.TextBox()
        Me.FirstValueLabel = New System.Windows.Forms.Label()
        Me.PanLabelKr = New System.Windows.Forms.Label()
        Me.SecondValueBox = New System.Windows.Forms.TextBox()
        Me.ThirdValueLabel = New System.Windows.Forms.Label()
        Me.FourthValueLabel = New System.Windows.Forms.Label()
        Me.StripIdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripWidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripLengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripNotesColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripActionColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.StripDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripBarColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripSpacingColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EmbedmentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StripSelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PlateBColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlateTColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.CenterPanel = New System.Windows.Forms.Panel()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.MatchUnbracedButton = New Elegant.Ui.Button()
        Me.InputErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.die = New System.Windows.Forms.TextBox()
        Me.dio = New System.Windows.Forms.TextBox()
        Me.dhs = New System.Windows.Forms.TextBox()
        Me.dhz = New System.Windows.Forms.TextBox()
        Me.dij = New System.Windows.Forms.TextBox()
        Me.dhp = New System.Windows.Forms.TextBox()
        Me.dhw = New System.Windows.Forms.TextBox()
        Me.dig = New System.Windows.Forms.TextBox()
        Me.diq = New System.Windows.Forms.TextBox()
        Me.djz = New System.Windows.Forms.TextBox()
        Me.PilesTab.SuspendLayout()
        Me.PilesGroupBox.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.SettingsGroupBox.SuspendLayout()
        Me.LoadsTab.SuspendLayout()
        Me.LoadGroupBox.SuspendLayout()
        Me.ResultsTab.SuspendLayout()
        Me.AreaLoadsGroup.SuspendLayout()
        Me.AreaLoadsTab.SuspendLayout()
        Me.LinearLoadsGroup.SuspendLayout()
        Me.LinearLoadsTab.SuspendLayout()
        Me.SpringsGroup.SuspendLayout()
        Me.SpringsTab.SuspendLayout()
        Me.ExtraTab.SuspendLayout()
        Me.PilesGroup.SuspendLayout()
        Me.InputPanel.SuspendLayout()
        Me.ValuesPanel.SuspendLayout()
        Me.MainGroupBox.SuspendLayout()
        Me.SecondaryGroupBox.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.TypeGroupBox.SuspendLayout()
        Me.UserPointsGroupBox.SuspendLayout()
        Me.UserPointsPanel.SuspendLayout()
        Me.UserPointsRowPanel1.SuspendLayout()
        Me.UserPointsRowPanel2.SuspendLayout()
        Me.UserPointsRowPanel3.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.MiddlePanel.SuspendLayout()
        Me.ReinforcementPanel.SuspendLayout()
        Me.SettingsTabControl.SuspendLayout()
        Me.PileTabPage.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.MaterialPanelPrimary.SuspendLayout()
        Me.MaterialPanel.SuspendLayout()
        Me.ParametersGroup.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PilesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LoadsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AreaLoadsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LinearLoadsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpringsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlainDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SlabStripGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Location = New System.Drawing.Point(8, 8)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(120, 100)
        '
        'PanLabelDy
        '
        Me.PanLabelDy.Location = New System.Drawing.Point(134, 8)
        Me.PanLabelDy.Name = "PanLabelDy"
        Me.PanLabelDy.Size = New System.Drawing.Size(140, 24)
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(280, 8)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'XTextBox
        '
        Me.XTextBox.Location = New System.Drawing.Point(426, 8)
        Me.XTextBox.Name = "XTextBox"
        Me.XTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BxTextBox
        '
        Me.BxTextBox.Location = New System.Drawing.Point(572, 8)
        Me.BxTextBox.Name = "BxTextBox"
        Me.BxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThetaTextBox
        '
        Me.ThetaTextBox.Location = New System.Drawing.Point(8, 112)
        Me.ThetaTextBox.Name = "ThetaTextBox"
        Me.ThetaTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ZTextBox
        '
        Me.ZTextBox.Location = New System.Drawing.Point(154, 112)
        Me.ZTextBox.Name = "ZTextBox"
        Me.ZTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BxValueTextBox
        '
        Me.BxValueTextBox.Location = New System.Drawing.Point(300, 112)
        Me.BxValueTextBox.Name = "BxValueTextBox"
        Me.BxValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'YTextBox
        '
        Me.YTextBox.Location = New System.Drawing.Point(446, 112)
        Me.YTextBox.Name = "YTextBox"
        Me.YTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'XUnitLabel
        '
        Me.XUnitLabel.Location = New System.Drawing.Point(592, 112)
        Me.XUnitLabel.Name = "XUnitLabel"
        Me.XUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.XUnitLabel.Text = "XUnit"
        '
        'YUnitLabel
        '
        Me.YUnitLabel.Location = New System.Drawing.Point(8, 140)
        Me.YUnitLabel.Name = "YUnitLabel"
        Me.YUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.YUnitLabel.Text = "YUnit"
        '
        'ZUnitLabel
        '
        Me.ZUnitLabel.Location = New System.Drawing.Point(154, 140)
        Me.ZUnitLabel.Name = "ZUnitLabel"
        Me.ZUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ZUnitLabel.Text = "ZUnit"
        '
        'ThetaLabel
        '
        Me.ThetaLabel.Location = New System.Drawing.Point(300, 140)
        Me.ThetaLabel.Name = "ThetaLabel"
        Me.ThetaLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThetaLabel.Text = "Theta"
        '
        'BxLabel
        '
        Me.BxLabel.Location = New System.Drawing.Point(446, 140)
        Me.BxLabel.Name = "BxLabel"
        Me.BxLabel.Size = New System.Drawing.Size(140, 24)
        '
        'LoadLabel
        '
        Me.LoadLabel.Location = New System.Drawing.Point(592, 140)
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(140, 24)
        Me.LoadLabel.Text = "Load"
        '
        'SpanLabel
        '
        Me.SpanLabel.Location = New System.Drawing.Point(8, 168)
        Me.SpanLabel.Name = "SpanLabel"
        Me.SpanLabel.Size = New System.Drawing.Size(140, 24)
        Me.SpanLabel.Text = "Span"
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(154, 168)
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(300, 168)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(140, 24)
        Me.WidthLabel.Text = "Width"
        '
        'HeightLabel
        '
        Me.HeightLabel.Location = New System.Drawing.Point(446, 168)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ModulusLabel
        '
        Me.ModulusLabel.Location = New System.Drawing.Point(592, 168)
        Me.ModulusLabel.Name = "ModulusLabel"
        Me.ModulusLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PilesTab
        '
        Me.PilesTab.Controls.Add(Me.PilesGrid)
        Me.PilesTab.Controls.Add(Me.PilesHintLabel)
        Me.PilesTab.Controls.Add(Me.PilesGroupBox)
        Me.PilesTab.Location = New System.Drawing.Point(4, 22)
        Me.PilesTab.Name = "PilesTab"
        Me.PilesTab.Size = New System.Drawing.Size(580, 244)
        Me.PilesTab.AutoScroll = True
        Me.PilesTab.Text = "Piles"
        '
        'PilesGrid
        '
        Me.PilesGrid.Location = New System.Drawing.Point(8, 8)
        Me.PilesGrid.Name = "PilesGrid"
        Me.PilesGrid.Size = New System.Drawing.Size(420, 160)
        '
        'PilesHintLabel
        '
        Me.PilesHintLabel.Location = New System.Drawing.Point(434, 8)
        Me.PilesHintLabel.Name = "PilesHintLabel"
        Me.PilesHintLabel.Size = New System.Drawing.Size(140, 24)
        Me.PilesHintLabel.Text = "Piles Hint"
        '
        'PilesGroupBox
        '
        Me.PilesGroupBox.Controls.Add(Me.AutoSizeCheckBox)
        Me.PilesGroupBox.Controls.Add(Me.AddPileButton)
        Me.PilesGroupBox.Location = New System.Drawing.Point(8, 176)
        Me.PilesGroupBox.Name = "PilesGroupBox"
        Me.PilesGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.PilesGroupBox.Text = "Piles"
        '
        'AutoSizeCheckBox
        '
        Me.AutoSizeCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.AutoSizeCheckBox.Name = "AutoSizeCheckBox"
        Me.AutoSizeCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AutoSizeCheckBox.Text = "Auto Size"
        '
        'AddPileButton
        '
        Me.AddPileButton.Location = New System.Drawing.Point(154, 20)
        Me.AddPileButton.Name = "AddPileButton"
        Me.AddPileButton.Size = New System.Drawing.Size(140, 24)
        Me.AddPileButton.Text = "Add Pile"
        '
        'GeneralTab
        '
        Me.GeneralTab.Controls.Add(Me.HeaderLabel)
        Me.GeneralTab.Controls.Add(Me.PanLabelEz)
        Me.GeneralTab.Controls.Add(Me.SettingsGroupBox)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Size = New System.Drawing.Size(754, 184)
        Me.GeneralTab.AutoScroll = True
        Me.GeneralTab.Text = "General"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(8, 8)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel.Text = "Header"
        '
        'PanLabelEz
        '
        Me.PanLabelEz.Location = New System.Drawing.Point(154, 8)
        Me.PanLabelEz.Name = "PanLabelEz"
        Me.PanLabelEz.Size = New System.Drawing.Size(140, 24)
        '
        'SettingsGroupBox
        '
        Me.SettingsGroupBox.Controls.Add(Me.UnitComboBox)
        Me.SettingsGroupBox.Controls.Add(Me.NMinLabel)
        Me.SettingsGroupBox.Controls.Add(Me.SpacingTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.DxTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.NMinTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.DxMaxTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.DxMinTextBox)
        Me.SettingsGroupBox.Controls.Add(Me.SpacingLabel)
        Me.SettingsGroupBox.Controls.Add(Me.DxLabel)
        Me.SettingsGroupBox.Controls.Add(Me.NLabel)
        Me.SettingsGroupBox.Controls.Add(Me.DyLabel)
        Me.SettingsGroupBox.Controls.Add(Me.TreatAsPointLoadCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.AverageLoadCheckBox)
        Me.SettingsGroupBox.Controls.Add(Me.AverageLoadLabel)
        Me.SettingsGroupBox.Controls.Add(Me.PointLoadLabel)
        Me.SettingsGroupBox.Controls.Add(Me.GroupLabel)
        Me.SettingsGroupBox.Controls.Add(Me.PanLabelFr)
        Me.SettingsGroupBox.Location = New System.Drawing.Point(8, 40)
        Me.SettingsGroupBox.Name = "SettingsGroupBox"
        Me.SettingsGroupBox.Size = New System.Drawing.Size(738, 136)
        Me.SettingsGroupBox.Text = "Settings"
        '
        'UnitComboBox
        '
        Me.UnitComboBox.Location = New System.Drawing.Point(8, 20)
        Me.UnitComboBox.Name = "UnitComboBox"
        Me.UnitComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'NMinLabel
        '
        Me.NMinLabel.Location = New System.Drawing.Point(154, 20)
        Me.NMinLabel.Name = "NMinLabel"
        Me.NMinLabel.Size = New System.Drawing.Size(140, 24)
        Me.NMinLabel.Text = "NMin"
        '
        'SpacingTextBox
        '
        Me.SpacingTextBox.Location = New System.Drawing.Point(300, 20)
        Me.SpacingTextBox.Name = "SpacingTextBox"
        Me.SpacingTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DxTextBox
        '
        Me.DxTextBox.Location = New System.Drawing.Point(446, 20)
        Me.DxTextBox.Name = "DxTextBox"
        Me.DxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NMinTextBox
        '
        Me.NMinTextBox.Location = New System.Drawing.Point(592, 20)
        Me.NMinTextBox.Name = "NMinTextBox"
        Me.NMinTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DxMaxTextBox
        '
        Me.DxMaxTextBox.Location = New System.Drawing.Point(8, 48)
        Me.DxMaxTextBox.Name = "DxMaxTextBox"
        Me.DxMaxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DxMinTextBox
        '
        Me.DxMinTextBox.Location = New System.Drawing.Point(154, 48)
        Me.DxMinTextBox.Name = "DxMinTextBox"
        Me.DxMinTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SpacingLabel
        '
        Me.SpacingLabel.Location = New System.Drawing.Point(300, 48)
        Me.SpacingLabel.Name = "SpacingLabel"
        Me.SpacingLabel.Size = New System.Drawing.Size(140, 24)
        Me.SpacingLabel.Text = "Spacing"
        '
        'DxLabel
        '
        Me.DxLabel.Location = New System.Drawing.Point(446, 48)
        Me.DxLabel.Name = "DxLabel"
        Me.DxLabel.Size = New System.Drawing.Size(140, 24)
        '
        'NLabel
        '
        Me.NLabel.Location = New System.Drawing.Point(592, 48)
        Me.NLabel.Name = "NLabel"
        Me.NLabel.Size = New System.Drawing.Size(140, 24)
        Me.NLabel.Text = "N"
        '
        'DyLabel
        '
        Me.DyLabel.Location = New System.Drawing.Point(8, 76)
        Me.DyLabel.Name = "DyLabel"
        Me.DyLabel.Size = New System.Drawing.Size(140, 24)
        Me.DyLabel.Text = "Dy"
        '
        'TreatAsPointLoadCheckBox
        '
        Me.TreatAsPointLoadCheckBox.Location = New System.Drawing.Point(154, 76)
        Me.TreatAsPointLoadCheckBox.Name = "TreatAsPointLoadCheckBox"
        Me.TreatAsPointLoadCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.TreatAsPointLoadCheckBox.Text = "Treat As Point Load"
        '
        'AverageLoadCheckBox
        '
        Me.AverageLoadCheckBox.Location = New System.Drawing.Point(300, 76)
        Me.AverageLoadCheckBox.Name = "AverageLoadCheckBox"
        Me.AverageLoadCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AverageLoadCheckBox.Text = "Average Load"
        '
        'AverageLoadLabel
        '
        Me.AverageLoadLabel.Location = New System.Drawing.Point(446, 76)
        Me.AverageLoadLabel.Name = "AverageLoadLabel"
        Me.AverageLoadLabel.Size = New System.Drawing.Size(140, 24)
        Me.AverageLoadLabel.Text = "Average Load"
        '
        'PointLoadLabel
        '
        Me.PointLoadLabel.Location = New System.Drawing.Point(592, 76)
        Me.PointLoadLabel.Name = "PointLoadLabel"
        Me.PointLoadLabel.Size = New System.Drawing.Size(140, 24)
        Me.PointLoadLabel.Text = "Point Load"
        '
        'GroupLabel
        '
        Me.GroupLabel.Location = New System.Drawing.Point(8, 104)
        Me.GroupLabel.Name = "GroupLabel"
        Me.GroupLabel.Size = New System.Drawing.Size(140, 24)
        Me.GroupLabel.Text = "Group"
        '
        'PanLabelFr
        '
        Me.PanLabelFr.Location = New System.Drawing.Point(154, 104)
        Me.PanLabelFr.Name = "PanLabelFr"
        Me.PanLabelFr.Size = New System.Drawing.Size(140, 24)
        '
        'LoadsTab
        '
        Me.LoadsTab.Controls.Add(Me.LoadsGrid)
        Me.LoadsTab.Controls.Add(Me.LoadGroupBox)
        Me.LoadsTab.Location = New System.Drawing.Point(4, 22)
        Me.LoadsTab.Name = "LoadsTab"
        Me.LoadsTab.Size = New System.Drawing.Size(434, 244)
        Me.LoadsTab.AutoScroll = True
        Me.LoadsTab.Text = "Loads"
        '
        'LoadsGrid
        '
        Me.LoadsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LoadNameColumn, Me.LoadValueColumn, Me.LoadPositionColumn, Me.DeleteColumn})
        Me.LoadsGrid.Location = New System.Drawing.Point(8, 8)
        Me.LoadsGrid.Name = "LoadsGrid"
        Me.LoadsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'LoadNameColumn
        '
        Me.LoadNameColumn.Name = "LoadNameColumn"
        Me.LoadNameColumn.HeaderText = "Load Name Column"
        '
        'LoadValueColumn
        '
        Me.LoadValueColumn.Name = "LoadValueColumn"
        Me.LoadValueColumn.HeaderText = "Load Value Column"
        '
        'LoadPositionColumn
        '
        Me.LoadPositionColumn.Name = "LoadPositionColumn"
        Me.LoadPositionColumn.HeaderText = "Load Position Column"
        '
        'DeleteColumn
        '
        Me.DeleteColumn.Name = "DeleteColumn"
        Me.DeleteColumn.HeaderText = "Delete Column"
        '
        'LoadGroupBox
        '
        Me.LoadGroupBox.Controls.Add(Me.CalculateButton)
        Me.LoadGroupBox.Controls.Add(Me.StatusLabel)
        Me.LoadGroupBox.Location = New System.Drawing.Point(8, 176)
        Me.LoadGroupBox.Name = "LoadGroupBox"
        Me.LoadGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.LoadGroupBox.Text = "Load"
        '
        'CalculateButton
        '
        Me.CalculateButton.Location = New System.Drawing.Point(8, 20)
        Me.CalculateButton.Name = "CalculateButton"
        Me.CalculateButton.Size = New System.Drawing.Size(140, 24)
        Me.CalculateButton.Text = "Calculate"
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(154, 20)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(140, 24)
        Me.StatusLabel.Text = "Status"
        '
        'ResultsTab
        '
        Me.ResultsTab.Controls.Add(Me.AreaLoadsGrid)
        Me.ResultsTab.Controls.Add(Me.AreaLoadsGroup)
        Me.ResultsTab.Location = New System.Drawing.Point(4, 22)
        Me.ResultsTab.Name = "ResultsTab"
        Me.ResultsTab.Size = New System.Drawing.Size(434, 244)
        Me.ResultsTab.AutoScroll = True
        Me.ResultsTab.Text = "Results"
        '
        'AreaLoadsGrid
        '
        Me.AreaLoadsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.AreaLoadsTextColumn, Me.AreaLoadsButtonColumn})
        Me.AreaLoadsGrid.Location = New System.Drawing.Point(8, 8)
        Me.AreaLoadsGrid.Name = "AreaLoadsGrid"
        Me.AreaLoadsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'AreaLoadsTextColumn
        '
        Me.AreaLoadsTextColumn.Name = "AreaLoadsTextColumn"
        Me.AreaLoadsTextColumn.HeaderText = "Area Loads Text Column"
        '
        'AreaLoadsButtonColumn
        '
        Me.AreaLoadsButtonColumn.Name = "AreaLoadsButtonColumn"
        Me.AreaLoadsButtonColumn.HeaderText = "Area Loads Button Column"
        '
        'AreaLoadsGroup
        '
        Me.AreaLoadsGroup.Controls.Add(Me.AreaLoadsButton)
        Me.AreaLoadsGroup.Location = New System.Drawing.Point(8, 176)
        Me.AreaLoadsGroup.Name = "AreaLoadsGroup"
        Me.AreaLoadsGroup.Size = New System.Drawing.Size(154, 60)
        Me.AreaLoadsGroup.Text = "Area Loads"
        '
        'AreaLoadsButton
        '
        Me.AreaLoadsButton.Location = New System.Drawing.Point(8, 20)
        Me.AreaLoadsButton.Name = "AreaLoadsButton"
        Me.AreaLoadsButton.Size = New System.Drawing.Size(140, 24)
        Me.AreaLoadsButton.Text = "Area Loads"
        '
        'AreaLoadsTab
        '
        Me.AreaLoadsTab.Controls.Add(Me.LinearLoadsGrid)
        Me.AreaLoadsTab.Controls.Add(Me.LinearLoadsGroup)
        Me.AreaLoadsTab.Location = New System.Drawing.Point(4, 22)
        Me.AreaLoadsTab.Name = "AreaLoadsTab"
        Me.AreaLoadsTab.Size = New System.Drawing.Size(434, 244)
        Me.AreaLoadsTab.AutoScroll = True
        Me.AreaLoadsTab.Text = "Area Loads"
        '
        'LinearLoadsGrid
        '
        Me.LinearLoadsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LinearLoadsTextColumn, Me.LinearLoadsButtonColumn})
        Me.LinearLoadsGrid.Location = New System.Drawing.Point(8, 8)
        Me.LinearLoadsGrid.Name = "LinearLoadsGrid"
        Me.LinearLoadsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'LinearLoadsTextColumn
        '
        Me.LinearLoadsTextColumn.Name = "LinearLoadsTextColumn"
        Me.LinearLoadsTextColumn.HeaderText = "Linear Loads Text Column"
        '
        'LinearLoadsButtonColumn
        '
        Me.LinearLoadsButtonColumn.Name = "LinearLoadsButtonColumn"
        Me.LinearLoadsButtonColumn.HeaderText = "Linear Loads Button Column"
        '
        'LinearLoadsGroup
        '
        Me.LinearLoadsGroup.Controls.Add(Me.AddLinearLoadButton)
        Me.LinearLoadsGroup.Location = New System.Drawing.Point(8, 176)
        Me.LinearLoadsGroup.Name = "LinearLoadsGroup"
        Me.LinearLoadsGroup.Size = New System.Drawing.Size(154, 60)
        Me.LinearLoadsGroup.Text = "Linear Loads"
        '
        'AddLinearLoadButton
        '
        Me.AddLinearLoadButton.Location = New System.Drawing.Point(8, 20)
        Me.AddLinearLoadButton.Name = "AddLinearLoadButton"
        Me.AddLinearLoadButton.Size = New System.Drawing.Size(140, 24)
        Me.AddLinearLoadButton.Text = "Add Linear Load"
        '
        'LinearLoadsTab
        '
        Me.LinearLoadsTab.Controls.Add(Me.SpringsGrid)
        Me.LinearLoadsTab.Controls.Add(Me.SpringsGroup)
        Me.LinearLoadsTab.Location = New System.Drawing.Point(4, 22)
        Me.LinearLoadsTab.Name = "LinearLoadsTab"
        Me.LinearLoadsTab.Size = New System.Drawing.Size(434, 244)
        Me.LinearLoadsTab.AutoScroll = True
        Me.LinearLoadsTab.Text = "Linear Loads"
        '
        'SpringsGrid
        '
        Me.SpringsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SpringsTextColumn, Me.SpringsButtonColumn})
        Me.SpringsGrid.Location = New System.Drawing.Point(8, 8)
        Me.SpringsGrid.Name = "SpringsGrid"
        Me.SpringsGrid.Size = New System.Drawing.Size(420, 160)
        '
        'SpringsTextColumn
        '
        Me.SpringsTextColumn.Name = "SpringsTextColumn"
        Me.SpringsTextColumn.HeaderText = "Springs Text Column"
        '
        'SpringsButtonColumn
        '
        Me.SpringsButtonColumn.Name = "SpringsButtonColumn"
        Me.SpringsButtonColumn.HeaderText = "Springs Button Column"
        '
        'SpringsGroup
        '
        Me.SpringsGroup.Controls.Add(Me.AddSpringButton)
        Me.SpringsGroup.Location = New System.Drawing.Point(8, 176)
        Me.SpringsGroup.Name = "SpringsGroup"
        Me.SpringsGroup.Size = New System.Drawing.Size(154, 60)
        Me.SpringsGroup.Text = "Springs"
        '
        'AddSpringButton
        '
        Me.AddSpringButton.Location = New System.Drawing.Point(8, 20)
        Me.AddSpringButton.Name = "AddSpringButton"
        Me.AddSpringButton.Size = New System.Drawing.Size(140, 24)
        Me.AddSpringButton.Text = "Add Spring"
        '
        'SpringsTab
        '
        Me.SpringsTab.Controls.Add(Me.CorrelationPicker)
        Me.SpringsTab.Controls.Add(Me.PlainDataGrid)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle1)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle2)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle3)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle4)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle5)
        Me.SpringsTab.Controls.Add(Me.ShapeRectToggle6)
        Me.SpringsTab.Controls.Add(Me.SelectionComboBox)
        Me.SpringsTab.Controls.Add(Me.ImportPilesButton)
        Me.SpringsTab.Controls.Add(Me.ImportPointLoadsButton)
        Me.SpringsTab.Controls.Add(Me.ActionButton)
        Me.SpringsTab.Location = New System.Drawing.Point(4, 22)
        Me.SpringsTab.Name = "SpringsTab"
        Me.SpringsTab.Size = New System.Drawing.Size(738, 536)
        Me.SpringsTab.AutoScroll = True
        Me.SpringsTab.Text = "Springs"
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.Location = New System.Drawing.Point(8, 8)
        Me.CorrelationPicker.Name = "CorrelationPicker"
        Me.CorrelationPicker.Size = New System.Drawing.Size(420, 300)
        '
        'PlainDataGrid
        '
        Me.PlainDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ValueTextColumn, Me.DescriptionTextColumn})
        Me.PlainDataGrid.Location = New System.Drawing.Point(8, 312)
        Me.PlainDataGrid.Name = "PlainDataGrid"
        Me.PlainDataGrid.Size = New System.Drawing.Size(420, 160)
        '
        'ShapeRectToggle1
        '
        Me.ShapeRectToggle1.Location = New System.Drawing.Point(434, 312)
        Me.ShapeRectToggle1.Name = "ShapeRectToggle1"
        Me.ShapeRectToggle1.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle1.Text = "Shape Rect Toggle1"
        '
        'ShapeRectToggle2
        '
        Me.ShapeRectToggle2.Location = New System.Drawing.Point(580, 312)
        Me.ShapeRectToggle2.Name = "ShapeRectToggle2"
        Me.ShapeRectToggle2.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle2.Text = "Shape Rect Toggle2"
        '
        'ShapeRectToggle3
        '
        Me.ShapeRectToggle3.Location = New System.Drawing.Point(8, 476)
        Me.ShapeRectToggle3.Name = "ShapeRectToggle3"
        Me.ShapeRectToggle3.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle3.Text = "Shape Rect Toggle3"
        '
        'ShapeRectToggle4
        '
        Me.ShapeRectToggle4.Location = New System.Drawing.Point(154, 476)
        Me.ShapeRectToggle4.Name = "ShapeRectToggle4"
        Me.ShapeRectToggle4.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle4.Text = "Shape Rect Toggle4"
        '
        'ShapeRectToggle5
        '
        Me.ShapeRectToggle5.Location = New System.Drawing.Point(300, 476)
        Me.ShapeRectToggle5.Name = "ShapeRectToggle5"
        Me.ShapeRectToggle5.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle5.Text = "Shape Rect Toggle5"
        '
        'ShapeRectToggle6
        '
        Me.ShapeRectToggle6.Location = New System.Drawing.Point(446, 476)
        Me.ShapeRectToggle6.Name = "ShapeRectToggle6"
        Me.ShapeRectToggle6.Size = New System.Drawing.Size(140, 24)
        Me.ShapeRectToggle6.Text = "Shape Rect Toggle6"
        '
        'ValueTextColumn
        '
        Me.ValueTextColumn.Name = "ValueTextColumn"
        Me.ValueTextColumn.HeaderText = "Value Text Column"
        '
        'DescriptionTextColumn
        '
        Me.DescriptionTextColumn.Name = "DescriptionTextColumn"
        Me.DescriptionTextColumn.HeaderText = "Description Text Column"
        '
        'SelectionComboBox
        '
        Me.SelectionComboBox.Location = New System.Drawing.Point(592, 476)
        Me.SelectionComboBox.Name = "SelectionComboBox"
        Me.SelectionComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ImportPilesButton
        '
        Me.ImportPilesButton.Location = New System.Drawing.Point(8, 504)
        Me.ImportPilesButton.Name = "ImportPilesButton"
        Me.ImportPilesButton.Size = New System.Drawing.Size(140, 24)
        Me.ImportPilesButton.Text = "Import Piles"
        '
        'ImportPointLoadsButton
        '
        Me.ImportPointLoadsButton.Location = New System.Drawing.Point(154, 504)
        Me.ImportPointLoadsButton.Name = "ImportPointLoadsButton"
        Me.ImportPointLoadsButton.Size = New System.Drawing.Size(140, 24)
        Me.ImportPointLoadsButton.Text = "Import Point Loads"
        '
        'ActionButton
        '
        Me.ActionButton.Location = New System.Drawing.Point(300, 504)
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.Size = New System.Drawing.Size(140, 24)
        Me.ActionButton.Text = "Action"
        '
        'ExtraTab
        '
        Me.ExtraTab.Controls.Add(Me.RegenReinforcementButton)
        Me.ExtraTab.Controls.Add(Me.PilesGroup)
        Me.ExtraTab.Controls.Add(Me.ValuesPanel)
        Me.ExtraTab.Controls.Add(Me.MainGroupBox)
        Me.ExtraTab.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab.Name = "ExtraTab"
        Me.ExtraTab.Size = New System.Drawing.Size(770, 336)
        Me.ExtraTab.AutoScroll = True
        Me.ExtraTab.Text = "Extra"
        '
        'RegenReinforcementButton
        '
        Me.RegenReinforcementButton.Location = New System.Drawing.Point(8, 8)
        Me.RegenReinforcementButton.Name = "RegenReinforcementButton"
        Me.RegenReinforcementButton.Size = New System.Drawing.Size(140, 24)
        Me.RegenReinforcementButton.Text = "Regen Reinforcement"
        '
        'PilesGroup
        '
        Me.PilesGroup.Controls.Add(Me.InputPanel)
        Me.PilesGroup.Location = New System.Drawing.Point(8, 40)
        Me.PilesGroup.Name = "PilesGroup"
        Me.PilesGroup.Size = New System.Drawing.Size(754, 96)
        Me.PilesGroup.Text = "Piles"
        '
        'InputPanel
        '
        Me.InputPanel.Controls.Add(Me.CaptionLabel)
        Me.InputPanel.Controls.Add(Me.UnitLabel)
        Me.InputPanel.Controls.Add(Me.RTopComboBox)
        Me.InputPanel.Controls.Add(Me.RTopTextBox)
        Me.InputPanel.Controls.Add(Me.RTopLabel)
        Me.InputPanel.Controls.Add(Me.RBottomLabel)
        Me.InputPanel.Controls.Add(Me.CTopTextBox)
        Me.InputPanel.Controls.Add(Me.CTopLabel)
        Me.InputPanel.Controls.Add(Me.CBottomLabel)
        Me.InputPanel.Location = New System.Drawing.Point(8, 20)
        Me.InputPanel.Name = "InputPanel"
        Me.InputPanel.Size = New System.Drawing.Size(738, 68)
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel.Text = "Caption"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(154, 8)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.UnitLabel.Text = "Unit"
        '
        'RTopComboBox
        '
        Me.RTopComboBox.Location = New System.Drawing.Point(300, 8)
        Me.RTopComboBox.Name = "RTopComboBox"
        Me.RTopComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'RTopTextBox
        '
        Me.RTopTextBox.Location = New System.Drawing.Point(446, 8)
        Me.RTopTextBox.Name = "RTopTextBox"
        Me.RTopTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RTopLabel
        '
        Me.RTopLabel.Location = New System.Drawing.Point(592, 8)
        Me.RTopLabel.Name = "RTopLabel"
        Me.RTopLabel.Size = New System.Drawing.Size(140, 24)
        Me.RTopLabel.Text = "RTop"
        '
        'RBottomLabel
        '
        Me.RBottomLabel.Location = New System.Drawing.Point(8, 36)
        Me.RBottomLabel.Name = "RBottomLabel"
        Me.RBottomLabel.Size = New System.Drawing.Size(140, 24)
        '
        'CTopTextBox
        '
        Me.CTopTextBox.Location = New System.Drawing.Point(154, 36)
        Me.CTopTextBox.Name = "CTopTextBox"
        Me.CTopTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CTopLabel
        '
        Me.CTopLabel.Location = New System.Drawing.Point(300, 36)
        Me.CTopLabel.Name = "CTopLabel"
        Me.CTopLabel.Size = New System.Drawing.Size(140, 24)
        Me.CTopLabel.Text = "CTop"
        '
        'CBottomLabel
        '
        Me.CBottomLabel.Location = New System.Drawing.Point(446, 36)
        Me.CBottomLabel.Name = "CBottomLabel"
        Me.CBottomLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ValuesPanel
        '
        Me.ValuesPanel.Controls.Add(Me.BottomXSpaceBox)
        Me.ValuesPanel.Controls.Add(Me.RBottomTitleLabel)
        Me.ValuesPanel.Controls.Add(Me.RBottomUnitLabel)
        Me.ValuesPanel.Controls.Add(Me.BottomXCoverBox)
        Me.ValuesPanel.Controls.Add(Me.CBottomTitleLabel)
        Me.ValuesPanel.Controls.Add(Me.BottomXLabel)
        Me.ValuesPanel.Controls.Add(Me.ExtraLabel)
        Me.ValuesPanel.Location = New System.Drawing.Point(8, 144)
        Me.ValuesPanel.Name = "ValuesPanel"
        Me.ValuesPanel.Size = New System.Drawing.Size(738, 68)
        '
        'BottomXSpaceBox
        '
        Me.BottomXSpaceBox.Location = New System.Drawing.Point(8, 8)
        Me.BottomXSpaceBox.Name = "BottomXSpaceBox"
        Me.BottomXSpaceBox.Size = New System.Drawing.Size(140, 24)
        '
        'RBottomTitleLabel
        '
        Me.RBottomTitleLabel.Location = New System.Drawing.Point(154, 8)
        Me.RBottomTitleLabel.Name = "RBottomTitleLabel"
        Me.RBottomTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.RBottomTitleLabel.Text = "ottom Title"
        '
        'RBottomUnitLabel
        '
        Me.RBottomUnitLabel.Location = New System.Drawing.Point(300, 8)
        Me.RBottomUnitLabel.Name = "RBottomUnitLabel"
        Me.RBottomUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BottomXCoverBox
        '
        Me.BottomXCoverBox.Location = New System.Drawing.Point(446, 8)
        Me.BottomXCoverBox.Name = "BottomXCoverBox"
        Me.BottomXCoverBox.Size = New System.Drawing.Size(140, 24)
        '
        'CBottomTitleLabel
        '
        Me.CBottomTitleLabel.Location = New System.Drawing.Point(592, 8)
        Me.CBottomTitleLabel.Name = "CBottomTitleLabel"
        Me.CBottomTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.CBottomTitleLabel.Text = "CBottom Title"
        '
        'BottomXLabel
        '
        Me.BottomXLabel.Location = New System.Drawing.Point(8, 36)
        Me.BottomXLabel.Name = "BottomXLabel"
        Me.BottomXLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ExtraLabel
        '
        Me.ExtraLabel.Location = New System.Drawing.Point(154, 36)
        Me.ExtraLabel.Name = "ExtraLabel"
        Me.ExtraLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExtraLabel.Text = "Extra"
        '
        'MainGroupBox
        '
        Me.MainGroupBox.Controls.Add(Me.SecondaryGroupBox)
        Me.MainGroupBox.Location = New System.Drawing.Point(8, 220)
        Me.MainGroupBox.Name = "MainGroupBox"
        Me.MainGroupBox.Size = New System.Drawing.Size(754, 108)
        Me.MainGroupBox.Text = "Main"
        '
        'SecondaryGroupBox
        '
        Me.SecondaryGroupBox.Controls.Add(Me.EnableOptionCheckBox)
        Me.SecondaryGroupBox.Controls.Add(Me.FirstRadioButton)
        Me.SecondaryGroupBox.Controls.Add(Me.MinStagesTextBox)
        Me.SecondaryGroupBox.Controls.Add(Me.SecondRadioButton)
        Me.SecondaryGroupBox.Controls.Add(Me.MaxStagesTextBox)
        Me.SecondaryGroupBox.Controls.Add(Me.ThirdRadioButton)
        Me.SecondaryGroupBox.Controls.Add(Me.CancelButton)
        Me.SecondaryGroupBox.Controls.Add(Me.OkButton)
        Me.SecondaryGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.SecondaryGroupBox.Name = "SecondaryGroupBox"
        Me.SecondaryGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.SecondaryGroupBox.Text = "Secondary"
        '
        'EnableOptionCheckBox
        '
        Me.EnableOptionCheckBox.Location = New System.Drawing.Point(8, 20)
        Me.EnableOptionCheckBox.Name = "EnableOptionCheckBox"
        Me.EnableOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.EnableOptionCheckBox.Text = "Enable Option"
        '
        'FirstRadioButton
        '
        Me.FirstRadioButton.Location = New System.Drawing.Point(154, 20)
        Me.FirstRadioButton.Name = "FirstRadioButton"
        Me.FirstRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.FirstRadioButton.Text = "First"
        '
        'MinStagesTextBox
        '
        Me.MinStagesTextBox.Location = New System.Drawing.Point(300, 20)
        Me.MinStagesTextBox.Name = "MinStagesTextBox"
        Me.MinStagesTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondRadioButton
        '
        Me.SecondRadioButton.Location = New System.Drawing.Point(446, 20)
        Me.SecondRadioButton.Name = "SecondRadioButton"
        Me.SecondRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.SecondRadioButton.Text = "Second"
        '
        'MaxStagesTextBox
        '
        Me.MaxStagesTextBox.Location = New System.Drawing.Point(592, 20)
        Me.MaxStagesTextBox.Name = "MaxStagesTextBox"
        Me.MaxStagesTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirdRadioButton
        '
        Me.ThirdRadioButton.Location = New System.Drawing.Point(8, 48)
        Me.ThirdRadioButton.Name = "ThirdRadioButton"
        Me.ThirdRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.ThirdRadioButton.Text = "Third"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(154, 48)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(300, 48)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        Me.OkButton.Text = "Ok"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.PilesTab)
        Me.MainTabControl.Controls.Add(Me.GeneralTab)
        Me.MainTabControl.Controls.Add(Me.LoadsTab)
        Me.MainTabControl.Controls.Add(Me.ResultsTab)
        Me.MainTabControl.Controls.Add(Me.AreaLoadsTab)
        Me.MainTabControl.Controls.Add(Me.LinearLoadsTab)
        Me.MainTabControl.Controls.Add(Me.SpringsTab)
        Me.MainTabControl.Controls.Add(Me.ExtraTab)
        Me.MainTabControl.Controls.Add(Me.MainTabPage)
        Me.MainTabControl.Location = New System.Drawing.Point(8, 200)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.Size = New System.Drawing.Size(786, 1696)
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.TitleLabel)
        Me.MainTabPage.Controls.Add(Me.TypeGroupBox)
        Me.MainTabPage.Controls.Add(Me.UserPointsGroupBox)
        Me.MainTabPage.Controls.Add(Me.UserPointsRowPanel1)
        Me.MainTabPage.Controls.Add(Me.UserPointsRowPanel2)
        Me.MainTabPage.Controls.Add(Me.UserPointsRowPanel3)
        Me.MainTabPage.Controls.Add(Me.DetailPanel)
        Me.MainTabPage.Controls.Add(Me.TopPanel)
        Me.MainTabPage.Controls.Add(Me.MiddlePanel)
        Me.MainTabPage.Controls.Add(Me.ReinforcementPanel)
        Me.MainTabPage.Controls.Add(Me.SettingsTabControl)
        Me.MainTabPage.Location = New System.Drawing.Point(4, 22)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Size = New System.Drawing.Size(778, 1666)
        Me.MainTabPage.AutoScroll = True
        Me.MainTabPage.Text = "Main"
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(8, 8)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.TitleLabel.Text = "Title"
        '
        'TypeGroupBox
        '
        Me.TypeGroupBox.Controls.Add(Me.TypeComboBox)
        Me.TypeGroupBox.Controls.Add(Me.PileMethodsCombo)
        Me.TypeGroupBox.Controls.Add(Me.AuxCheckBox)
        Me.TypeGroupBox.Controls.Add(Me.TreatAsPileRaftCheckBox)
        Me.TypeGroupBox.Controls.Add(Me.TypeLabel1)
        Me.TypeGroupBox.Controls.Add(Me.AxialPFactorsComboBox)
        Me.TypeGroupBox.Controls.Add(Me.TypeLabel2)
        Me.TypeGroupBox.Controls.Add(Me.LateralPyComboBox)
        Me.TypeGroupBox.Controls.Add(Me.ConcreteCombo)
        Me.TypeGroupBox.Controls.Add(Me.TypeLabel3)
        Me.TypeGroupBox.Controls.Add(Me.LoadingTypeComboBox)
        Me.TypeGroupBox.Location = New System.Drawing.Point(8, 40)
        Me.TypeGroupBox.Name = "TypeGroupBox"
        Me.TypeGroupBox.Size = New System.Drawing.Size(738, 108)
        Me.TypeGroupBox.Text = "Type"
        '
        'TypeComboBox
        '
        Me.TypeComboBox.Location = New System.Drawing.Point(8, 20)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'PileMethodsCombo
        '
        Me.PileMethodsCombo.Location = New System.Drawing.Point(154, 20)
        Me.PileMethodsCombo.Name = "PileMethodsCombo"
        Me.PileMethodsCombo.Size = New System.Drawing.Size(140, 24)
        '
        'AuxCheckBox
        '
        Me.AuxCheckBox.Location = New System.Drawing.Point(300, 20)
        Me.AuxCheckBox.Name = "AuxCheckBox"
        Me.AuxCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AuxCheckBox.Text = "Aux"
        '
        'TreatAsPileRaftCheckBox
        '
        Me.TreatAsPileRaftCheckBox.Location = New System.Drawing.Point(446, 20)
        Me.TreatAsPileRaftCheckBox.Name = "TreatAsPileRaftCheckBox"
        Me.TreatAsPileRaftCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.TreatAsPileRaftCheckBox.Text = "Treat As Pile Raft"
        '
        'TypeLabel1
        '
        Me.TypeLabel1.Location = New System.Drawing.Point(592, 20)
        Me.TypeLabel1.Name = "TypeLabel1"
        Me.TypeLabel1.Size = New System.Drawing.Size(140, 24)
        Me.TypeLabel1.Text = "Type 1"
        '
        'AxialPFactorsComboBox
        '
        Me.AxialPFactorsComboBox.Location = New System.Drawing.Point(8, 48)
        Me.AxialPFactorsComboBox.Name = "AxialPFactorsComboBox"
        Me.AxialPFactorsComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'TypeLabel2
        '
        Me.TypeLabel2.Location = New System.Drawing.Point(154, 48)
        Me.TypeLabel2.Name = "TypeLabel2"
        Me.TypeLabel2.Size = New System.Drawing.Size(140, 24)
        Me.TypeLabel2.Text = "Type 2"
        '
        'LateralPyComboBox
        '
        Me.LateralPyComboBox.Location = New System.Drawing.Point(300, 48)
        Me.LateralPyComboBox.Name = "LateralPyComboBox"
        Me.LateralPyComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ConcreteCombo
        '
        Me.ConcreteCombo.Location = New System.Drawing.Point(446, 48)
        Me.ConcreteCombo.Name = "ConcreteCombo"
        Me.ConcreteCombo.Size = New System.Drawing.Size(140, 24)
        '
        'TypeLabel3
        '
        Me.TypeLabel3.Location = New System.Drawing.Point(592, 48)
        Me.TypeLabel3.Name = "TypeLabel3"
        Me.TypeLabel3.Size = New System.Drawing.Size(140, 24)
        Me.TypeLabel3.Text = "Type 3"
        '
        'LoadingTypeComboBox
        '
        Me.LoadingTypeComboBox.Location = New System.Drawing.Point(8, 76)
        Me.LoadingTypeComboBox.Name = "LoadingTypeComboBox"
        Me.LoadingTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'UserPointsGroupBox
        '
        Me.UserPointsGroupBox.Controls.Add(Me.UserPointsPanel)
        Me.UserPointsGroupBox.Location = New System.Drawing.Point(8, 156)
        Me.UserPointsGroupBox.Name = "UserPointsGroupBox"
        Me.UserPointsGroupBox.Size = New System.Drawing.Size(170, 88)
        Me.UserPointsGroupBox.Text = "User Points"
        '
        'UserPointsPanel
        '
        Me.UserPointsPanel.Controls.Add(Me.EditUserPointsButton)
        Me.UserPointsPanel.Location = New System.Drawing.Point(8, 20)
        Me.UserPointsPanel.Name = "UserPointsPanel"
        Me.UserPointsPanel.Size = New System.Drawing.Size(154, 60)
        '
        'EditUserPointsButton
        '
        Me.EditUserPointsButton.Location = New System.Drawing.Point(8, 8)
        Me.EditUserPointsButton.Name = "EditUserPointsButton"
        Me.EditUserPointsButton.Size = New System.Drawing.Size(140, 24)
        Me.EditUserPointsButton.Text = "Edit User Points"
        '
        'UserPointsRowPanel1
        '
        Me.UserPointsRowPanel1.Controls.Add(Me.UserPointsLabel1)
        Me.UserPointsRowPanel1.Controls.Add(Me.UserPointsTextBox1)
        Me.UserPointsRowPanel1.Controls.Add(Me.PanLabelCo)
        Me.UserPointsRowPanel1.Location = New System.Drawing.Point(8, 252)
        Me.UserPointsRowPanel1.Name = "UserPointsRowPanel1"
        Me.UserPointsRowPanel1.Size = New System.Drawing.Size(446, 60)
        '
        'UserPointsLabel1
        '
        Me.UserPointsLabel1.Location = New System.Drawing.Point(8, 8)
        Me.UserPointsLabel1.Name = "UserPointsLabel1"
        Me.UserPointsLabel1.Size = New System.Drawing.Size(140, 24)
        Me.UserPointsLabel1.Text = "User Points 1"
        '
        'UserPointsTextBox1
        '
        Me.UserPointsTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.UserPointsTextBox1.Name = "UserPointsTextBox1"
        Me.UserPointsTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'PanLabelCo
        '
        Me.PanLabelCo.Location = New System.Drawing.Point(300, 8)
        Me.PanLabelCo.Name = "PanLabelCo"
        Me.PanLabelCo.Size = New System.Drawing.Size(140, 24)
        '
        'UserPointsRowPanel2
        '
        Me.UserPointsRowPanel2.Controls.Add(Me.UserPointsLabel3)
        Me.UserPointsRowPanel2.Controls.Add(Me.UserPointsTextBox2)
        Me.UserPointsRowPanel2.Controls.Add(Me.PanLabelCs)
        Me.UserPointsRowPanel2.Location = New System.Drawing.Point(8, 320)
        Me.UserPointsRowPanel2.Name = "UserPointsRowPanel2"
        Me.UserPointsRowPanel2.Size = New System.Drawing.Size(446, 60)
        '
        'UserPointsLabel3
        '
        Me.UserPointsLabel3.Location = New System.Drawing.Point(8, 8)
        Me.UserPointsLabel3.Name = "UserPointsLabel3"
        Me.UserPointsLabel3.Size = New System.Drawing.Size(140, 24)
        Me.UserPointsLabel3.Text = "User Points 3"
        '
        'UserPointsTextBox2
        '
        Me.UserPointsTextBox2.Location = New System.Drawing.Point(154, 8)
        Me.UserPointsTextBox2.Name = "UserPointsTextBox2"
        Me.UserPointsTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'PanLabelCs
        '
        Me.PanLabelCs.Location = New System.Drawing.Point(300, 8)
        Me.PanLabelCs.Name = "PanLabelCs"
        Me.PanLabelCs.Size = New System.Drawing.Size(140, 24)
        '
        'UserPointsRowPanel3
        '
        Me.UserPointsRowPanel3.Controls.Add(Me.BxTextBox1)
        Me.UserPointsRowPanel3.Controls.Add(Me.BxLabel1)
        Me.UserPointsRowPanel3.Controls.Add(Me.BxLabel2)
        Me.UserPointsRowPanel3.Controls.Add(Me.BxTextBox2)
        Me.UserPointsRowPanel3.Controls.Add(Me.BxLabel3)
        Me.UserPointsRowPanel3.Controls.Add(Me.BxLabel4)
        Me.UserPointsRowPanel3.Controls.Add(Me.SplitButton)
        Me.UserPointsRowPanel3.Controls.Add(Me.SurfaceCheckBox)
        Me.UserPointsRowPanel3.Location = New System.Drawing.Point(8, 388)
        Me.UserPointsRowPanel3.Name = "UserPointsRowPanel3"
        Me.UserPointsRowPanel3.Size = New System.Drawing.Size(738, 68)
        '
        'BxTextBox1
        '
        Me.BxTextBox1.Location = New System.Drawing.Point(8, 8)
        Me.BxTextBox1.Name = "BxTextBox1"
        Me.BxTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'BxLabel1
        '
        Me.BxLabel1.Location = New System.Drawing.Point(154, 8)
        Me.BxLabel1.Name = "BxLabel1"
        Me.BxLabel1.Size = New System.Drawing.Size(140, 24)
        Me.BxLabel1.Text = "Bx 1"
        '
        'BxLabel2
        '
        Me.BxLabel2.Location = New System.Drawing.Point(300, 8)
        Me.BxLabel2.Name = "BxLabel2"
        Me.BxLabel2.Size = New System.Drawing.Size(140, 24)
        Me.BxLabel2.Text = "Bx 2"
        '
        'BxTextBox2
        '
        Me.BxTextBox2.Location = New System.Drawing.Point(446, 8)
        Me.BxTextBox2.Name = "BxTextBox2"
        Me.BxTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'BxLabel3
        '
        Me.BxLabel3.Location = New System.Drawing.Point(592, 8)
        Me.BxLabel3.Name = "BxLabel3"
        Me.BxLabel3.Size = New System.Drawing.Size(140, 24)
        '
        'BxLabel4
        '
        Me.BxLabel4.Location = New System.Drawing.Point(8, 36)
        Me.BxLabel4.Name = "BxLabel4"
        Me.BxLabel4.Size = New System.Drawing.Size(140, 24)
        '
        'SplitButton
        '
        Me.SplitButton.Location = New System.Drawing.Point(154, 36)
        Me.SplitButton.Name = "SplitButton"
        Me.SplitButton.Size = New System.Drawing.Size(140, 24)
        '
        'PopupMenu
        '
        Me.PopupMenu.Name = "PopupMenu"
        '
        'SurfaceCheckBox
        '
        Me.SurfaceCheckBox.Location = New System.Drawing.Point(300, 36)
        Me.SurfaceCheckBox.Name = "SurfaceCheckBox"
        Me.SurfaceCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SurfaceCheckBox.Text = "Surface"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.RUnitLabelDe)
        Me.DetailPanel.Controls.Add(Me.SurfaceTextBox1)
        Me.DetailPanel.Controls.Add(Me.SurfaceLabel2)
        Me.DetailPanel.Controls.Add(Me.RUnitLabelDh)
        Me.DetailPanel.Controls.Add(Me.SurfaceTextBox2)
        Me.DetailPanel.Controls.Add(Me.SurfaceLabel4)
        Me.DetailPanel.Controls.Add(Me.SecondaryUnitLabelDk)
        Me.DetailPanel.Controls.Add(Me.RUnitLabelDl)
        Me.DetailPanel.Controls.Add(Me.SurfaceTextBox3)
        Me.DetailPanel.Controls.Add(Me.SurfaceLabel7)
        Me.DetailPanel.Controls.Add(Me.SecondaryUnitLabelDo)
        Me.DetailPanel.Controls.Add(Me.PTextBox)
        Me.DetailPanel.Controls.Add(Me.PLabel1)
        Me.DetailPanel.Controls.Add(Me.PTextBox2)
        Me.DetailPanel.Controls.Add(Me.PLabel2)
        Me.DetailPanel.Controls.Add(Me.PLabel3)
        Me.DetailPanel.Controls.Add(Me.PTextBox3)
        Me.DetailPanel.Controls.Add(Me.PLabel4)
        Me.DetailPanel.Controls.Add(Me.PLabel5)
        Me.DetailPanel.Controls.Add(Me.BTNOk)
        Me.DetailPanel.Controls.Add(Me.BTNCancel)
        Me.DetailPanel.Controls.Add(Me.HeaderLabel2)
        Me.DetailPanel.Controls.Add(Me.BottomXRebarCombo)
        Me.DetailPanel.Location = New System.Drawing.Point(8, 464)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(738, 152)
        '
        'RUnitLabelDe
        '
        Me.RUnitLabelDe.Location = New System.Drawing.Point(8, 8)
        Me.RUnitLabelDe.Name = "RUnitLabelDe"
        Me.RUnitLabelDe.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceTextBox1
        '
        Me.SurfaceTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.SurfaceTextBox1.Name = "SurfaceTextBox1"
        Me.SurfaceTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceLabel2
        '
        Me.SurfaceLabel2.Location = New System.Drawing.Point(300, 8)
        Me.SurfaceLabel2.Name = "SurfaceLabel2"
        Me.SurfaceLabel2.Size = New System.Drawing.Size(140, 24)
        Me.SurfaceLabel2.Text = "Surface 2"
        '
        'RUnitLabelDh
        '
        Me.RUnitLabelDh.Location = New System.Drawing.Point(446, 8)
        Me.RUnitLabelDh.Name = "RUnitLabelDh"
        Me.RUnitLabelDh.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceTextBox2
        '
        Me.SurfaceTextBox2.Location = New System.Drawing.Point(592, 8)
        Me.SurfaceTextBox2.Name = "SurfaceTextBox2"
        Me.SurfaceTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceLabel4
        '
        Me.SurfaceLabel4.Location = New System.Drawing.Point(8, 36)
        Me.SurfaceLabel4.Name = "SurfaceLabel4"
        Me.SurfaceLabel4.Size = New System.Drawing.Size(140, 24)
        Me.SurfaceLabel4.Text = "Surface 4"
        '
        'SecondaryUnitLabelDk
        '
        Me.SecondaryUnitLabelDk.Location = New System.Drawing.Point(154, 36)
        Me.SecondaryUnitLabelDk.Name = "SecondaryUnitLabelDk"
        Me.SecondaryUnitLabelDk.Size = New System.Drawing.Size(140, 24)
        '
        'RUnitLabelDl
        '
        Me.RUnitLabelDl.Location = New System.Drawing.Point(300, 36)
        Me.RUnitLabelDl.Name = "RUnitLabelDl"
        Me.RUnitLabelDl.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceTextBox3
        '
        Me.SurfaceTextBox3.Location = New System.Drawing.Point(446, 36)
        Me.SurfaceTextBox3.Name = "SurfaceTextBox3"
        Me.SurfaceTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'SurfaceLabel7
        '
        Me.SurfaceLabel7.Location = New System.Drawing.Point(592, 36)
        Me.SurfaceLabel7.Name = "SurfaceLabel7"
        Me.SurfaceLabel7.Size = New System.Drawing.Size(140, 24)
        Me.SurfaceLabel7.Text = "Surface 7"
        '
        'SecondaryUnitLabelDo
        '
        Me.SecondaryUnitLabelDo.Location = New System.Drawing.Point(8, 64)
        Me.SecondaryUnitLabelDo.Name = "SecondaryUnitLabelDo"
        Me.SecondaryUnitLabelDo.Size = New System.Drawing.Size(140, 24)
        '
        'PTextBox
        '
        Me.PTextBox.Location = New System.Drawing.Point(154, 64)
        Me.PTextBox.Name = "PTextBox"
        Me.PTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PLabel1
        '
        Me.PLabel1.Location = New System.Drawing.Point(300, 64)
        Me.PLabel1.Name = "PLabel1"
        Me.PLabel1.Size = New System.Drawing.Size(140, 24)
        Me.PLabel1.Text = "P 1"
        '
        'PTextBox2
        '
        Me.PTextBox2.Location = New System.Drawing.Point(446, 64)
        Me.PTextBox2.Name = "PTextBox2"
        Me.PTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'PLabel2
        '
        Me.PLabel2.Location = New System.Drawing.Point(592, 64)
        Me.PLabel2.Name = "PLabel2"
        Me.PLabel2.Size = New System.Drawing.Size(140, 24)
        Me.PLabel2.Text = "P 2"
        '
        'PLabel3
        '
        Me.PLabel3.Location = New System.Drawing.Point(8, 92)
        Me.PLabel3.Name = "PLabel3"
        Me.PLabel3.Size = New System.Drawing.Size(140, 24)
        '
        'PTextBox3
        '
        Me.PTextBox3.Location = New System.Drawing.Point(154, 92)
        Me.PTextBox3.Name = "PTextBox3"
        Me.PTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'PLabel4
        '
        Me.PLabel4.Location = New System.Drawing.Point(300, 92)
        Me.PLabel4.Name = "PLabel4"
        Me.PLabel4.Size = New System.Drawing.Size(140, 24)
        Me.PLabel4.Text = "P 4"
        '
        'PLabel5
        '
        Me.PLabel5.Location = New System.Drawing.Point(446, 92)
        Me.PLabel5.Name = "PLabel5"
        Me.PLabel5.Size = New System.Drawing.Size(140, 24)
        Me.PLabel5.Text = "P 5"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(592, 92)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(140, 24)
        Me.BTNOk.Text = "Ok"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(8, 120)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(140, 24)
        Me.BTNCancel.Text = "Cancel"
        '
        'HeaderLabel2
        '
        Me.HeaderLabel2.Location = New System.Drawing.Point(154, 120)
        Me.HeaderLabel2.Name = "HeaderLabel2"
        Me.HeaderLabel2.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel2.Text = "Header 2"
        '
        'BottomXRebarCombo
        '
        Me.BottomXRebarCombo.Location = New System.Drawing.Point(300, 120)
        Me.BottomXRebarCombo.Name = "BottomXRebarCombo"
        Me.BottomXRebarCombo.Size = New System.Drawing.Size(140, 24)
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.BottomYSpaceBox)
        Me.TopPanel.Controls.Add(Me.TopLabel)
        Me.TopPanel.Controls.Add(Me.BottomLabel)
        Me.TopPanel.Controls.Add(Me.BottomYCoverBox)
        Me.TopPanel.Controls.Add(Me.CenterLabel)
        Me.TopPanel.Controls.Add(Me.LeftLabel)
        Me.TopPanel.Controls.Add(Me.MiddleLabel)
        Me.TopPanel.Controls.Add(Me.RightLabel)
        Me.TopPanel.Controls.Add(Me.BottomRightRowComboBox)
        Me.TopPanel.Location = New System.Drawing.Point(8, 624)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(738, 68)
        '
        'BottomYSpaceBox
        '
        Me.BottomYSpaceBox.Location = New System.Drawing.Point(8, 8)
        Me.BottomYSpaceBox.Name = "BottomYSpaceBox"
        Me.BottomYSpaceBox.Size = New System.Drawing.Size(140, 24)
        '
        'TopLabel
        '
        Me.TopLabel.Location = New System.Drawing.Point(154, 8)
        Me.TopLabel.Name = "TopLabel"
        Me.TopLabel.Size = New System.Drawing.Size(140, 24)
        Me.TopLabel.Text = "Top"
        '
        'BottomLabel
        '
        Me.BottomLabel.Location = New System.Drawing.Point(300, 8)
        Me.BottomLabel.Name = "BottomLabel"
        Me.BottomLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BottomYCoverBox
        '
        Me.BottomYCoverBox.Location = New System.Drawing.Point(446, 8)
        Me.BottomYCoverBox.Name = "BottomYCoverBox"
        Me.BottomYCoverBox.Size = New System.Drawing.Size(140, 24)
        '
        'CenterLabel
        '
        Me.CenterLabel.Location = New System.Drawing.Point(592, 8)
        Me.CenterLabel.Name = "CenterLabel"
        Me.CenterLabel.Size = New System.Drawing.Size(140, 24)
        Me.CenterLabel.Text = "Center"
        '
        'LeftLabel
        '
        Me.LeftLabel.Location = New System.Drawing.Point(8, 36)
        Me.LeftLabel.Name = "LeftLabel"
        Me.LeftLabel.Size = New System.Drawing.Size(140, 24)
        '
        'MiddleLabel
        '
        Me.MiddleLabel.Location = New System.Drawing.Point(154, 36)
        Me.MiddleLabel.Name = "MiddleLabel"
        Me.MiddleLabel.Size = New System.Drawing.Size(140, 24)
        Me.MiddleLabel.Text = "Middle"
        '
        'RightLabel
        '
        Me.RightLabel.Location = New System.Drawing.Point(300, 36)
        Me.RightLabel.Name = "RightLabel"
        Me.RightLabel.Size = New System.Drawing.Size(140, 24)
        Me.RightLabel.Text = "Right"
        '
        'BottomRightRowComboBox
        '
        Me.BottomRightRowComboBox.Location = New System.Drawing.Point(446, 36)
        Me.BottomRightRowComboBox.Name = "BottomRightRowComboBox"
        Me.BottomRightRowComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'MiddlePanel
        '
        Me.MiddlePanel.Controls.Add(Me.RightTopValueTextBox)
        Me.MiddlePanel.Controls.Add(Me.ValueLabel)
        Me.MiddlePanel.Controls.Add(Me.RebarLabelD)
        Me.MiddlePanel.Controls.Add(Me.CenterValueTextBox)
        Me.MiddlePanel.Controls.Add(Me.CenterUnitLabel)
        Me.MiddlePanel.Controls.Add(Me.BottomYLabel)
        Me.MiddlePanel.Controls.Add(Me.OffsetLabel)
        Me.MiddlePanel.Controls.Add(Me.CountLabel)
        Me.MiddlePanel.Controls.Add(Me.TopRightComboBox)
        Me.MiddlePanel.Controls.Add(Me.ReinforcementCheckBox)
        Me.MiddlePanel.Location = New System.Drawing.Point(8, 700)
        Me.MiddlePanel.Name = "MiddlePanel"
        Me.MiddlePanel.Size = New System.Drawing.Size(738, 68)
        '
        'RightTopValueTextBox
        '
        Me.RightTopValueTextBox.Location = New System.Drawing.Point(8, 8)
        Me.RightTopValueTextBox.Name = "RightTopValueTextBox"
        Me.RightTopValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(154, 8)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ValueLabel.Text = "Value"
        '
        'RebarLabelD
        '
        Me.RebarLabelD.Location = New System.Drawing.Point(300, 8)
        Me.RebarLabelD.Name = "RebarLabelD"
        Me.RebarLabelD.Size = New System.Drawing.Size(140, 24)
        '
        'CenterValueTextBox
        '
        Me.CenterValueTextBox.Location = New System.Drawing.Point(446, 8)
        Me.CenterValueTextBox.Name = "CenterValueTextBox"
        Me.CenterValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CenterUnitLabel
        '
        Me.CenterUnitLabel.Location = New System.Drawing.Point(592, 8)
        Me.CenterUnitLabel.Name = "CenterUnitLabel"
        Me.CenterUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CenterUnitLabel.Text = "Center Unit"
        '
        'BottomYLabel
        '
        Me.BottomYLabel.Location = New System.Drawing.Point(8, 36)
        Me.BottomYLabel.Name = "BottomYLabel"
        Me.BottomYLabel.Size = New System.Drawing.Size(140, 24)
        '
        'OffsetLabel
        '
        Me.OffsetLabel.Location = New System.Drawing.Point(154, 36)
        Me.OffsetLabel.Name = "OffsetLabel"
        Me.OffsetLabel.Size = New System.Drawing.Size(140, 24)
        Me.OffsetLabel.Text = "Offset"
        '
        'CountLabel
        '
        Me.CountLabel.Location = New System.Drawing.Point(300, 36)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(140, 24)
        Me.CountLabel.Text = "Count"
        '
        'TopRightComboBox
        '
        Me.TopRightComboBox.Location = New System.Drawing.Point(446, 36)
        Me.TopRightComboBox.Name = "TopRightComboBox"
        Me.TopRightComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ReinforcementCheckBox
        '
        Me.ReinforcementCheckBox.Location = New System.Drawing.Point(592, 36)
        Me.ReinforcementCheckBox.Name = "ReinforcementCheckBox"
        Me.ReinforcementCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ReinforcementCheckBox.Text = "Reinforcement"
        '
        'ReinforcementPanel
        '
        Me.ReinforcementPanel.Controls.Add(Me.RegenDefaultButton)
        Me.ReinforcementPanel.Controls.Add(Me.RegenStripReinforcementsButton)
        Me.ReinforcementPanel.Controls.Add(Me.EmbedCheckBox)
        Me.ReinforcementPanel.Location = New System.Drawing.Point(8, 776)
        Me.ReinforcementPanel.Name = "ReinforcementPanel"
        Me.ReinforcementPanel.Size = New System.Drawing.Size(446, 60)
        '
        'RegenDefaultButton
        '
        Me.RegenDefaultButton.Location = New System.Drawing.Point(8, 8)
        Me.RegenDefaultButton.Name = "RegenDefaultButton"
        Me.RegenDefaultButton.Size = New System.Drawing.Size(140, 24)
        Me.RegenDefaultButton.Text = "Regen Default"
        '
        'RegenStripReinforcementsButton
        '
        Me.RegenStripReinforcementsButton.Location = New System.Drawing.Point(154, 8)
        Me.RegenStripReinforcementsButton.Name = "RegenStripReinforcementsButton"
        Me.RegenStripReinforcementsButton.Size = New System.Drawing.Size(140, 24)
        Me.RegenStripReinforcementsButton.Text = "Regen Strip Reinforcements"
        '
        'EmbedCheckBox
        '
        Me.EmbedCheckBox.Location = New System.Drawing.Point(300, 8)
        Me.EmbedCheckBox.Name = "EmbedCheckBox"
        Me.EmbedCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.EmbedCheckBox.Text = "Embed"
        '
        'SettingsTabControl
        '
        Me.SettingsTabControl.Controls.Add(Me.MainTabPage2)
        Me.SettingsTabControl.Controls.Add(Me.PileTabPage)
        Me.SettingsTabControl.Location = New System.Drawing.Point(8, 844)
        Me.SettingsTabControl.Name = "SettingsTabControl"
        Me.SettingsTabControl.Size = New System.Drawing.Size(762, 814)
        '
        'MainTabPage2
        '
        Me.MainTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.MainTabPage2.Name = "MainTabPage2"
        Me.MainTabPage2.Size = New System.Drawing.Size(120, 60)
        Me.MainTabPage2.AutoScroll = True
        Me.MainTabPage2.Text = "Main 2"
        '
        'PileTabPage
        '
        Me.PileTabPage.Controls.Add(Me.SlabStripGrid)
        Me.PileTabPage.Controls.Add(Me.GridPanel)
        Me.PileTabPage.Controls.Add(Me.ActionPanel)
        Me.PileTabPage.Controls.Add(Me.MaterialPanelPrimary)
        Me.PileTabPage.Controls.Add(Me.MaterialPanel)
        Me.PileTabPage.Controls.Add(Me.ParametersGroup)
        Me.PileTabPage.Controls.Add(Me.LeftPanel)
        Me.PileTabPage.Controls.Add(Me.CenterPanel)
        Me.PileTabPage.Controls.Add(Me.RightPanel)
        Me.PileTabPage.Location = New System.Drawing.Point(4, 22)
        Me.PileTabPage.Name = "PileTabPage"
        Me.PileTabPage.Size = New System.Drawing.Size(754, 784)
        Me.PileTabPage.AutoScroll = True
        Me.PileTabPage.Text = "Pile"
        '
        'SlabStripGrid
        '
        Me.SlabStripGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BarIdColumn, Me.BarDiameterColumn, Me.BarLengthColumn, Me.QuantityColumn, Me.SpacingColumn, Me.SelectedColumn, Me.MarkColumn, Me.NotesColumn, Me.WidthColumn, Me.HeightColumn, Me.RemoveColumn, Me.StripIdColumn, Me.StripNameColumn, Me.StripWidthColumn, Me.StripLengthColumn, Me.StripNotesColumn, Me.StripActionColumn, Me.StripDepthColumn, Me.StripBarColumn, Me.StripSpacingColumn, Me.EmbedmentColumn, Me.StripSelectColumn, Me.PlateBColumn, Me.PlateTColumn})
        Me.SlabStripGrid.Location = New System.Drawing.Point(8, 8)
        Me.SlabStripGrid.Name = "SlabStripGrid"
        Me.SlabStripGrid.Size = New System.Drawing.Size(420, 160)
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.GridPanel.Controls.Add(Me.GridCaptionLabel)
        Me.GridPanel.Controls.Add(Me.BarSizeComboBox)
        Me.GridPanel.Location = New System.Drawing.Point(8, 176)
        Me.GridPanel.Name = "GridPanel"
        Me.GridPanel.Size = New System.Drawing.Size(446, 60)
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.SelectAllCheckBox.Name = "SelectAllCheckBox"
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SelectAllCheckBox.Text = "Select All"
        '
        'GridCaptionLabel
        '
        Me.GridCaptionLabel.Location = New System.Drawing.Point(154, 8)
        Me.GridCaptionLabel.Name = "GridCaptionLabel"
        Me.GridCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.GridCaptionLabel.Text = "Grid Caption"
        '
        'BarSizeComboBox
        '
        Me.BarSizeComboBox.Location = New System.Drawing.Point(300, 8)
        Me.BarSizeComboBox.Name = "BarSizeComboBox"
        Me.BarSizeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'BarIdColumn
        '
        Me.BarIdColumn.Name = "BarIdColumn"
        Me.BarIdColumn.HeaderText = "Bar Id Column"
        '
        'BarDiameterColumn
        '
        Me.BarDiameterColumn.Name = "BarDiameterColumn"
        Me.BarDiameterColumn.HeaderText = "Bar Diameter Column"
        '
        'BarLengthColumn
        '
        Me.BarLengthColumn.Name = "BarLengthColumn"
        Me.BarLengthColumn.HeaderText = "Bar Length Column"
        '
        'QuantityColumn
        '
        Me.QuantityColumn.Name = "QuantityColumn"
        Me.QuantityColumn.HeaderText = "Quantity Column"
        '
        'SpacingColumn
        '
        Me.SpacingColumn.Name = "SpacingColumn"
        Me.SpacingColumn.HeaderText = "Spacing Column"
        '
        'SelectedColumn
        '
        Me.SelectedColumn.Name = "SelectedColumn"
        Me.SelectedColumn.HeaderText = "Selected Column"
        '
        'MarkColumn
        '
        Me.MarkColumn.Name = "MarkColumn"
        Me.MarkColumn.HeaderText = "Mark Column"
        '
        'NotesColumn
        '
        Me.NotesColumn.Name = "NotesColumn"
        Me.NotesColumn.HeaderText = "Notes Column"
        '
        'WidthColumn
        '
        Me.WidthColumn.Name = "WidthColumn"
        Me.WidthColumn.HeaderText = "Width Column"
        '
        'HeightColumn
        '
        Me.HeightColumn.Name = "HeightColumn"
        Me.HeightColumn.HeaderText = "Height Column"
        '
        'RemoveColumn
        '
        Me.RemoveColumn.Name = "RemoveColumn"
        Me.RemoveColumn.HeaderText = "Remove Column"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.WidthLabel2)
        Me.ActionPanel.Controls.Add(Me.GeneralNotesBox)
        Me.ActionPanel.Controls.Add(Me.PanLabelKa)
        Me.ActionPanel.Controls.Add(Me.StripModeLabel)
        Me.ActionPanel.Controls.Add(Me.DesignCodeCombo)
        Me.ActionPanel.Location = New System.Drawing.Point(8, 244)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(738, 60)
        '
        'WidthLabel2
        '
        Me.WidthLabel2.Location = New System.Drawing.Point(8, 8)
        Me.WidthLabel2.Name = "WidthLabel2"
        Me.WidthLabel2.Size = New System.Drawing.Size(140, 24)
        Me.WidthLabel2.Text = "Width 2"
        '
        'GeneralNotesBox
        '
        Me.GeneralNotesBox.Location = New System.Drawing.Point(154, 8)
        Me.GeneralNotesBox.Name = "GeneralNotesBox"
        Me.GeneralNotesBox.Size = New System.Drawing.Size(140, 24)
        '
        'PanLabelKa
        '
        Me.PanLabelKa.Location = New System.Drawing.Point(300, 8)
        Me.PanLabelKa.Name = "PanLabelKa"
        Me.PanLabelKa.Size = New System.Drawing.Size(140, 24)
        '
        'StripModeLabel
        '
        Me.StripModeLabel.Location = New System.Drawing.Point(446, 8)
        Me.StripModeLabel.Name = "StripModeLabel"
        Me.StripModeLabel.Size = New System.Drawing.Size(140, 24)
        Me.StripModeLabel.Text = "Strip Mode"
        '
        'DesignCodeCombo
        '
        Me.DesignCodeCombo.Location = New System.Drawing.Point(592, 8)
        Me.DesignCodeCombo.Name = "DesignCodeCombo"
        Me.DesignCodeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialPanelPrimary
        '
        Me.MaterialPanelPrimary.Controls.Add(Me.MaterialLabel)
        Me.MaterialPanelPrimary.Controls.Add(Me.GradeComboBox)
        Me.MaterialPanelPrimary.Location = New System.Drawing.Point(8, 312)
        Me.MaterialPanelPrimary.Name = "MaterialPanelPrimary"
        Me.MaterialPanelPrimary.Size = New System.Drawing.Size(300, 60)
        '
        'MaterialLabel
        '
        Me.MaterialLabel.Location = New System.Drawing.Point(8, 8)
        Me.MaterialLabel.Name = "MaterialLabel"
        Me.MaterialLabel.Size = New System.Drawing.Size(140, 24)
        Me.MaterialLabel.Text = "Material"
        '
        'GradeComboBox
        '
        Me.GradeComboBox.Location = New System.Drawing.Point(154, 8)
        Me.GradeComboBox.Name = "GradeComboBox"
        Me.GradeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'MaterialPanel
        '
        Me.MaterialPanel.Controls.Add(Me.MaterialTypeLabel)
        Me.MaterialPanel.Controls.Add(Me.MaterialTypeBox)
        Me.MaterialPanel.Controls.Add(Me.MatchEmbedButton)
        Me.MaterialPanel.Controls.Add(Me.MatchPileLengthsButton)
        Me.MaterialPanel.Controls.Add(Me.RegenPlacedButton)
        Me.MaterialPanel.Controls.Add(Me.HiddenCheck)
        Me.MaterialPanel.Controls.Add(Me.SideWallsCheck)
        Me.MaterialPanel.Location = New System.Drawing.Point(8, 380)
        Me.MaterialPanel.Name = "MaterialPanel"
        Me.MaterialPanel.Size = New System.Drawing.Size(738, 68)
        '
        'MaterialTypeLabel
        '
        Me.MaterialTypeLabel.Location = New System.Drawing.Point(8, 8)
        Me.MaterialTypeLabel.Name = "MaterialTypeLabel"
        Me.MaterialTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.MaterialTypeLabel.Text = "Material Type"
        '
        'MaterialTypeBox
        '
        Me.MaterialTypeBox.Location = New System.Drawing.Point(154, 8)
        Me.MaterialTypeBox.Name = "MaterialTypeBox"
        Me.MaterialTypeBox.Size = New System.Drawing.Size(140, 24)
        '
        'MatchEmbedButton
        '
        Me.MatchEmbedButton.Location = New System.Drawing.Point(300, 8)
        Me.MatchEmbedButton.Name = "MatchEmbedButton"
        Me.MatchEmbedButton.Size = New System.Drawing.Size(140, 24)
        Me.MatchEmbedButton.Text = "Match Embed"
        '
        'MatchPileLengthsButton
        '
        Me.MatchPileLengthsButton.Location = New System.Drawing.Point(446, 8)
        Me.MatchPileLengthsButton.Name = "MatchPileLengthsButton"
        Me.MatchPileLengthsButton.Size = New System.Drawing.Size(140, 24)
        Me.MatchPileLengthsButton.Text = "Match Pile Lengths"
        '
        'RegenPlacedButton
        '
        Me.RegenPlacedButton.Location = New System.Drawing.Point(592, 8)
        Me.RegenPlacedButton.Name = "RegenPlacedButton"
        Me.RegenPlacedButton.Size = New System.Drawing.Size(140, 24)
        Me.RegenPlacedButton.Text = "Regen Placed"
        '
        'HiddenCheck
        '
        Me.HiddenCheck.Location = New System.Drawing.Point(8, 36)
        Me.HiddenCheck.Name = "HiddenCheck"
        Me.HiddenCheck.Size = New System.Drawing.Size(140, 24)
        Me.HiddenCheck.Text = "Hidden"
        '
        'SideWallsCheck
        '
        Me.SideWallsCheck.Location = New System.Drawing.Point(154, 36)
        Me.SideWallsCheck.Name = "SideWallsCheck"
        Me.SideWallsCheck.Size = New System.Drawing.Size(140, 24)
        Me.SideWallsCheck.Text = "Side Walls"
        '
        'ParametersGroup
        '
        Me.ParametersGroup.Controls.Add(Me.FirstValueBox)
        Me.ParametersGroup.Controls.Add(Me.FirstValueLabel)
        Me.ParametersGroup.Controls.Add(Me.PanLabelKr)
        Me.ParametersGroup.Controls.Add(Me.SecondValueBox)
        Me.ParametersGroup.Controls.Add(Me.ThirdValueLabel)
        Me.ParametersGroup.Controls.Add(Me.FourthValueLabel)
        Me.ParametersGroup.Location = New System.Drawing.Point(8, 456)
        Me.ParametersGroup.Name = "ParametersGroup"
        Me.ParametersGroup.Size = New System.Drawing.Size(738, 80)
        Me.ParametersGroup.Text = "Parameters"
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Location = New System.Drawing.Point(8, 20)
        Me.FirstValueBox.Name = "FirstValueBox"
        Me.FirstValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'FirstValueLabel
        '
        Me.FirstValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.FirstValueLabel.Name = "FirstValueLabel"
        Me.FirstValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.FirstValueLabel.Text = "First Value"
        '
        'PanLabelKr
        '
        Me.PanLabelKr.Location = New System.Drawing.Point(300, 20)
        Me.PanLabelKr.Name = "PanLabelKr"
        Me.PanLabelKr.Size = New System.Drawing.Size(140, 24)
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(446, 20)
        Me.SecondValueBox.Name = "SecondValueBox"
        Me.SecondValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'ThirdValueLabel
        '
        Me.ThirdValueLabel.Location = New System.Drawing.Point(592, 20)
        Me.ThirdValueLabel.Name = "ThirdValueLabel"
        Me.ThirdValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ThirdValueLabel.Text = "Third Value"
        '
        'FourthValueLabel
        '
        Me.FourthValueLabel.Location = New System.Drawing.Point(8, 48)
        Me.FourthValueLabel.Name = "FourthValueLabel"
        Me.FourthValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'StripIdColumn
        '
        Me.StripIdColumn.Name = "StripIdColumn"
        Me.StripIdColumn.HeaderText = "Strip Id Column"
        '
        'StripNameColumn
        '
        Me.StripNameColumn.Name = "StripNameColumn"
        Me.StripNameColumn.HeaderText = "Strip Name Column"
        '
        'StripWidthColumn
        '
        Me.StripWidthColumn.Name = "StripWidthColumn"
        Me.StripWidthColumn.HeaderText = "Strip Width Column"
        '
        'StripLengthColumn
        '
        Me.StripLengthColumn.Name = "StripLengthColumn"
        Me.StripLengthColumn.HeaderText = "Strip Length Column"
        '
        'StripNotesColumn
        '
        Me.StripNotesColumn.Name = "StripNotesColumn"
        Me.StripNotesColumn.HeaderText = "Strip Notes Column"
        '
        'StripActionColumn
        '
        Me.StripActionColumn.Name = "StripActionColumn"
        Me.StripActionColumn.HeaderText = "Strip Action Column"
        '
        'StripDepthColumn
        '
        Me.StripDepthColumn.Name = "StripDepthColumn"
        Me.StripDepthColumn.HeaderText = "Strip Depth Column"
        '
        'StripBarColumn
        '
        Me.StripBarColumn.Name = "StripBarColumn"
        Me.StripBarColumn.HeaderText = "Strip Bar Column"
        '
        'StripSpacingColumn
        '
        Me.StripSpacingColumn.Name = "StripSpacingColumn"
        Me.StripSpacingColumn.HeaderText = "Strip Spacing Column"
        '
        'EmbedmentColumn
        '
        Me.EmbedmentColumn.Name = "EmbedmentColumn"
        Me.EmbedmentColumn.HeaderText = "Embedment Column"
        '
        'StripSelectColumn
        '
        Me.StripSelectColumn.Name = "StripSelectColumn"
        Me.StripSelectColumn.HeaderText = "Strip Select Column"
        '
        'PlateBColumn
        '
        Me.PlateBColumn.Name = "PlateBColumn"
        Me.PlateBColumn.HeaderText = "Plate BColumn"
        '
        'PlateTColumn
        '
        Me.PlateTColumn.Name = "PlateTColumn"
        Me.PlateTColumn.HeaderText = "Plate TColumn"
        '
        'LeftPanel
        '
        Me.LeftPanel.Location = New System.Drawing.Point(8, 544)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(120, 60)
        '
        'CenterPanel
        '
        Me.CenterPanel.Location = New System.Drawing.Point(8, 612)
        Me.CenterPanel.Name = "CenterPanel"
        Me.CenterPanel.Size = New System.Drawing.Size(120, 60)
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.MatchUnbracedButton)
        Me.RightPanel.Controls.Add(Me.Button1)
        Me.RightPanel.Controls.Add(Me.die)
        Me.RightPanel.Controls.Add(Me.dio)
        Me.RightPanel.Controls.Add(Me.dhs)
        Me.RightPanel.Controls.Add(Me.dhz)
        Me.RightPanel.Controls.Add(Me.dij)
        Me.RightPanel.Controls.Add(Me.dhp)
        Me.RightPanel.Controls.Add(Me.dhw)
        Me.RightPanel.Controls.Add(Me.dig)
        Me.RightPanel.Controls.Add(Me.diq)
        Me.RightPanel.Controls.Add(Me.djz)
        Me.RightPanel.Location = New System.Drawing.Point(8, 680)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(738, 96)
        '
        'MatchUnbracedButton
        '
        Me.MatchUnbracedButton.Location = New System.Drawing.Point(8, 8)
        Me.MatchUnbracedButton.Name = "MatchUnbracedButton"
        Me.MatchUnbracedButton.Size = New System.Drawing.Size(140, 24)
        Me.MatchUnbracedButton.Text = "Match Unbraced"
        '
        'InputErrorProvider
        '
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(154, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 24)
        Me.Button1.Text = "1"
        '
        'die
        '
        Me.die.Location = New System.Drawing.Point(300, 8)
        Me.die.Name = "die"
        Me.die.Size = New System.Drawing.Size(140, 24)
        '
        'dio
        '
        Me.dio.Location = New System.Drawing.Point(446, 8)
        Me.dio.Name = "dio"
        Me.dio.Size = New System.Drawing.Size(140, 24)
        '
        'dhs
        '
        Me.dhs.Location = New System.Drawing.Point(592, 8)
        Me.dhs.Name = "dhs"
        Me.dhs.Size = New System.Drawing.Size(140, 24)
        '
        'dhz
        '
        Me.dhz.Location = New System.Drawing.Point(8, 36)
        Me.dhz.Name = "dhz"
        Me.dhz.Size = New System.Drawing.Size(140, 24)
        '
        'dij
        '
        Me.dij.Location = New System.Drawing.Point(154, 36)
        Me.dij.Name = "dij"
        Me.dij.Size = New System.Drawing.Size(140, 24)
        '
        'dhp
        '
        Me.dhp.Location = New System.Drawing.Point(300, 36)
        Me.dhp.Name = "dhp"
        Me.dhp.Size = New System.Drawing.Size(140, 24)
        '
        'dhw
        '
        Me.dhw.Location = New System.Drawing.Point(446, 36)
        Me.dhw.Name = "dhw"
        Me.dhw.Size = New System.Drawing.Size(140, 24)
        '
        'dig
        '
        Me.dig.Location = New System.Drawing.Point(592, 36)
        Me.dig.Name = "dig"
        Me.dig.Size = New System.Drawing.Size(140, 24)
        '
        'diq
        '
        Me.diq.Location = New System.Drawing.Point(8, 64)
        Me.diq.Name = "diq"
        Me.diq.Size = New System.Drawing.Size(140, 24)
        '
        'djz
        '
        Me.djz.Location = New System.Drawing.Point(154, 64)
        Me.djz.Name = "djz"
        Me.djz.Size = New System.Drawing.Size(140, 24)
        Me.PilesGrid.ColumnCount = 20
        Me.DesignCodeCombo.Items.AddRange(New Object() {"1", "2", "3"})
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PilesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoadsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AreaLoadsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LinearLoadsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpringsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlainDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SlabStripGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitButton.Popup = Me.PopupMenu
        '
        'FootingDesignForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(818, 700)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.PanLabelDy)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.XTextBox)
        Me.Controls.Add(Me.BxTextBox)
        Me.Controls.Add(Me.ThetaTextBox)
        Me.Controls.Add(Me.ZTextBox)
        Me.Controls.Add(Me.BxValueTextBox)
        Me.Controls.Add(Me.YTextBox)
        Me.Controls.Add(Me.XUnitLabel)
        Me.Controls.Add(Me.YUnitLabel)
        Me.Controls.Add(Me.ZUnitLabel)
        Me.Controls.Add(Me.ThetaLabel)
        Me.Controls.Add(Me.BxLabel)
        Me.Controls.Add(Me.LoadLabel)
        Me.Controls.Add(Me.SpanLabel)
        Me.Controls.Add(Me.DepthLabel)
        Me.Controls.Add(Me.WidthLabel)
        Me.Controls.Add(Me.HeightLabel)
        Me.Controls.Add(Me.ModulusLabel)
        Me.Controls.Add(Me.MainTabControl)
        Me.Name = "FootingDesignForm"
        Me.RightPanel.ResumeLayout(False)
        Me.ParametersGroup.ResumeLayout(False)
        Me.MaterialPanel.ResumeLayout(False)
        Me.MaterialPanelPrimary.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.GridPanel.ResumeLayout(False)
        Me.PileTabPage.ResumeLayout(False)
        Me.SettingsTabControl.ResumeLayout(False)
        Me.ReinforcementPanel.ResumeLayout(False)
        Me.MiddlePanel.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.UserPointsRowPanel3.ResumeLayout(False)
        Me.UserPointsRowPanel2.ResumeLayout(False)
        Me.UserPointsRowPanel1.ResumeLayout(False)
        Me.UserPointsPanel.ResumeLayout(False)
        Me.UserPointsGroupBox.ResumeLayout(False)
        Me.TypeGroupBox.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.SecondaryGroupBox.ResumeLayout(False)
        Me.MainGroupBox.ResumeLayout(False)
        Me.ValuesPanel.ResumeLayout(False)
        Me.InputPanel.ResumeLayout(False)
        Me.PilesGroup.ResumeLayout(False)
        Me.ExtraTab.ResumeLayout(False)
        Me.SpringsTab.ResumeLayout(False)
        Me.SpringsGroup.ResumeLayout(False)
        Me.LinearLoadsTab.ResumeLayout(False)
        Me.LinearLoadsGroup.ResumeLayout(False)
        Me.AreaLoadsTab.ResumeLayout(False)
        Me.AreaLoadsGroup.ResumeLayout(False)
        Me.ResultsTab.ResumeLayout(False)
        Me.LoadGroupBox.ResumeLayout(False)
        Me.LoadsTab.ResumeLayout(False)
        Me.SettingsGroupBox.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.PilesGroupBox.ResumeLayout(False)
        Me.PilesTab.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
