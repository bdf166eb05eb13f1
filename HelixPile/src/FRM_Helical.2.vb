Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Helical))
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.ThetaPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.McCleanPanel = New System.Windows.Forms.Panel()
        Me.SaveAllButton = New Elegant.Ui.Button()
        Me.DataBaseSaveButton = New Elegant.Ui.Button()
        Me.DataBaseButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.MechanicalPanel = New System.Windows.Forms.Panel()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.GeneralGroup = New System.Windows.Forms.GroupBox()
        Me.DetailPanel = New Elegant.Ui.Panel()
        Me.PlatesGrid = New System.Windows.Forms.DataGridView()
        Me.TopDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MidDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LowDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopPanColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomPanColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridHost = New System.Windows.Forms.Panel()
        Me.AddConfigButton = New Elegant.Ui.Button()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.SaveConfigButton = New Elegant.Ui.Button()
        Me.DelPlateButton = New Elegant.Ui.Button()
        Me.AddPlateButton = New Elegant.Ui.Button()
        Me.HostPanel = New Elegant.Ui.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.HelixSizeLabel = New System.Windows.Forms.Label()
        Me.OffsetLabel = New System.Windows.Forms.Label()
        Me.SLabel = New System.Windows.Forms.Label()
        Me.HelixNoteLabel = New System.Windows.Forms.Label()
        Me.SBox = New System.Windows.Forms.TextBox()
        Me.EffectiveHelixBox = New System.Windows.Forms.TextBox()
        Me.NHelixTitleLabel = New System.Windows.Forms.Label()
        Me.HelixNameBox = New System.Windows.Forms.TextBox()
        Me.HelixCountLabel = New System.Windows.Forms.Label()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.PitchUnitLabel = New System.Windows.Forms.Label()
        Me.QsBox = New System.Windows.Forms.TextBox()
        Me.PitchBox = New System.Windows.Forms.TextBox()
        Me.QsLabel = New System.Windows.Forms.Label()
        Me.PitchLabel2 = New System.Windows.Forms.Label()
        Me.QshaftLabel = New System.Windows.Forms.Label()
        Me.HelixLabel = New System.Windows.Forms.Label()
        Me.QshaftBox = New System.Windows.Forms.TextBox()
        Me.PlatePanel = New Elegant.Ui.Panel()
        Me.SelectConfigButton = New Elegant.Ui.Button()
        Me.PileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.PileTypeLabel = New System.Windows.Forms.Label()
        Me.SectionPanel = New System.Windows.Forms.Panel()
        Me.NHelixBox = New System.Windows.Forms.TextBox()
        Me.TorqueLabel = New System.Windows.Forms.Label()
        Me.UseDifferentPlatesCheck = New System.Windows.Forms.CheckBox()
        Me.NHelixLabel = New System.Windows.Forms.Label()
        Me.EndOffsetBox = New System.Windows.Forms.TextBox()
        Me.EndOffsetLabel = New System.Windows.Forms.Label()
        Me.PropertiesGroup = New System.Windows.Forms.GroupBox()
        Me.TiebackLabel = New System.Windows.Forms.Label()
        Me.PlateShapeComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.SectionTypeBox = New System.Windows.Forms.ComboBox()
        Me.PipeUnitLabel = New System.Windows.Forms.Label()
        Me.IxxTextBox = New System.Windows.Forms.TextBox()
        Me.SxyCaptionLabel = New System.Windows.Forms.Label()
        Me.PerPanel = New System.Windows.Forms.Panel()
        Me.PerLabel = New System.Windows.Forms.Label()
        Me.PerTextBox = New System.Windows.Forms.TextBox()
        Me.IxxLabel = New System.Windows.Forms.Label()
        Me.SxyLabel = New System.Windows.Forms.Label()
        Me.PipeLabel = New System.Windows.Forms.Label()
        Me.MechanicalConnectionCheck = New System.Windows.Forms.CheckBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.ShaftBox = New System.Windows.Forms.TextBox()
        Me.ShaftLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.QtensionBox = New System.Windows.Forms.TextBox()
        Me.QtensionLabel = New System.Windows.Forms.Label()
        Me.JUnitLabel = New System.Windows.Forms.Label()
        Me.TelasticBox = New System.Windows.Forms.TextBox()
        Me.TelasticLabel = New System.Windows.Forms.Label()
        Me.TyLabel = New System.Windows.Forms.Label()
        Me.TplasticBox = New System.Windows.Forms.TextBox()
        Me.TitleLabel2 = New System.Windows.Forms.Label()
        Me.ShaftHeaderLabel = New System.Windows.Forms.Label()
        Me.ZxLabel = New System.Windows.Forms.Label()
        Me.ZxBox = New System.Windows.Forms.TextBox()
        Me.IxLabel = New System.Windows.Forms.Label()
        Me.IxUnitLabel = New System.Windows.Forms.Label()
        Me.JBox = New System.Windows.Forms.TextBox()
        Me.JLabel = New System.Windows.Forms.Label()
        Me.DpLabel = New System.Windows.Forms.Label()
        Me.RBox = New System.Windows.Forms.TextBox()
        Me.RLabel = New System.Windows.Forms.Label()
        Me.RUnitLabel = New System.Windows.Forms.Label()
        Me.ValueBox = New System.Windows.Forms.TextBox()
        Me.SuffixLabel = New System.Windows.Forms.Label()
        Me.PrefixLabel = New System.Windows.Forms.Label()
        Me.SxBox = New System.Windows.Forms.TextBox()
        Me.SxLabel = New System.Windows.Forms.Label()
        Me.TpBox = New System.Windows.Forms.TextBox()
        Me.TpLabel = New System.Windows.Forms.Label()
        Me.TpUnitLabel = New System.Windows.Forms.Label()
        Me.DpBox = New System.Windows.Forms.TextBox()
        Me.PitchLabel = New System.Windows.Forms.Label()
        Me.ParameterLabelOne = New System.Windows.Forms.Label()
        Me.TurnsLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.AngleLabel = New System.Windows.Forms.Label()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.DiameterLabel = New System.Windows.Forms.Label()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.LengthLabel = New System.Windows.Forms.Label()
        Me.PipeNameBox = New System.Windows.Forms.TextBox()
        Me.FuComboBox = New System.Windows.Forms.ComboBox()
        Me.FamilyComboBox = New System.Windows.Forms.ComboBox()
        Me.TubeNameBox = New System.Windows.Forms.TextBox()
        Me.TubeLabel = New System.Windows.Forms.Label()
        Me.PlateLabel = New System.Windows.Forms.Label()
        Me.ConnectionPanel = New System.Windows.Forms.Panel()
        Me.ShaftLabel2 = New System.Windows.Forms.Label()
        Me.ShaftTextBox = New System.Windows.Forms.TextBox()
        Me.MechanicalLabel = New System.Windows.Forms.Label()
        Me.TubeGroup = New System.Windows.Forms.GroupBox()
        Me.ManBox = New System.Windows.Forms.TextBox()
        Me.ManLabel = New System.Windows.Forms.Label()
        Me.TelBox = New System.Windows.Forms.TextBox()
        Me.TelLabel = New System.Windows.Forms.Label()
        Me.ManShortBox = New System.Windows.Forms.TextBox()
        Me.ManNoteLabel = New System.Windows.Forms.Label()
        Me.NameBox = New System.Windows.Forms.TextBox()
        Me.ExtraTab = New System.Windows.Forms.TabPage()
        Me.ChecksGroup = New System.Windows.Forms.GroupBox()
        Me.SettingsGroup = New System.Windows.Forms.GroupBox()
        Me.EstButton = New Elegant.Ui.Button()
        Me.SummaryLabel = New System.Windows.Forms.Label()
        Me.WebLabel = New System.Windows.Forms.Label()
        Me.LoadLabel = New System.Windows.Forms.Label()
        Me.KtBox = New System.Windows.Forms.TextBox()
        Me.TorqueRatingBox = New System.Windows.Forms.TextBox()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.EnabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.TorqueUnitLabel = New System.Windows.Forms.Label()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.MainTabPage = New System.Windows.Forms.TabPage()
        Me.EditRcButton = New Elegant.Ui.Button()
        Me.UseRcCheckBox = New System.Windows.Forms.CheckBox()
        Me.TitleLabel3 = New System.Windows.Forms.Label()
        Me.UnitLabel2 = New System.Windows.Forms.Label()
        Me.NoteLabel2 = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.FcComboBox = New System.Windows.Forms.ComboBox()
        Me.ECTextBox = New System.Windows.Forms.TextBox()
        Me.SectionTabPage = New System.Windows.Forms.TabPage()
        Me.ExternalPipeGroup = New System.Windows.Forms.GroupBox()
        Me.ExternalPipeLabel = New System.Windows.Forms.Label()
        Me.JPipeTextBox = New System.Windows.Forms.TextBox()
        Me.JPipeLabel = New System.Windows.Forms.Label()
        Me.SectionTitleLabel = New System.Windows.Forms.Label()
        Me.PipeZxxTextBox = New System.Windows.Forms.TextBox()
        Me.PipeZxxLabel = New System.Windows.Forms.Label()
        Me.PipeRLabel = New System.Windows.Forms.Label()
        Me.PipeRTextBox = New System.Windows.Forms.TextBox()
        Me.PipeIxxLabel = New System.Windows.Forms.Label()
        Me.PipeSxxLabel = New System.Windows.Forms.Label()
        Me.PipeIxxTextBox = New System.Windows.Forms.TextBox()
        Me.PipeIxxUnitLabel = New System.Windows.Forms.Label()
        Me.PipeSxxUnitLabel = New System.Windows.Forms.Label()
        Me.PipeSxxTextBox = New System.Windows.Forms.TextBox()
        Me.PipeSxxNoteLabel = New System.Windows.Forms.Label()
        Me.TopPipeTextBox = New System.Windows.Forms.TextBox()
        Me.TopPipeLabel = New System.Windows.Forms.Label()
        Me.TopPipeUnitLabel = New System.Windows.Forms.Label()
        Me.DpPipeTextBox = New System.Windows.Forms.TextBox()
        Me.DpPipeLabel = New System.Windows.Forms.Label()
        Me.DpPipeUnitLabel = New System.Windows.Forms.Label()
        Me.DpPipeNoteLabel = New System.Windows.Forms.Label()
        Me.ApPipeTextBox = New System.Windows.Forms.TextBox()
        Me.ApPipeLabel = New System.Windows.Forms.Label()
        Me.ExternalPipeCheck = New System.Windows.Forms.CheckBox()
        Me.ConfigTabPage = New System.Windows.Forms.TabPage()
        Me.ConfigPanel = New System.Windows.Forms.Panel()
        Me.FinThetaTextBox = New System.Windows.Forms.TextBox()
        Me.FinThetaLabel = New System.Windows.Forms.Label()
        Me.McCleanLabel = New System.Windows.Forms.Label()
        Me.EditFinsButton = New Elegant.Ui.Button()
        Me.FinStartTextBox = New System.Windows.Forms.TextBox()
        Me.FinStartLabel = New System.Windows.Forms.Label()
        Me.FinSizeLabel = New System.Windows.Forms.Label()
        Me.FinSpacingLabel = New System.Windows.Forms.Label()
        Me.PileFinComboBox = New System.Windows.Forms.ComboBox()
        Me.UseFinsCheckBox = New System.Windows.Forms.CheckBox()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.NewButton = New Elegant.Ui.Button()
        Me.ActionButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.ChanceButton = New Elegant.Ui.Button()
        Me.IdealButton = New Elegant.Ui.Button()
        Me.SectionList = New System.Windows.Forms.ListBox()
        Me.MagnumButton = New Elegant.Ui.Button()
        Me.McCleanButton = New Elegant.Ui.Button()
        Me.RamJackButton = New Elegant.Ui.Button()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.InchKt10ftMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MetricMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImperialMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeaderPanel.SuspendLayout()
        Me.ThetaPanel.SuspendLayout()
        Me.MechanicalPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.GeneralGroup.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridHost.SuspendLayout()
        Me.HostPanel.SuspendLayout()
        Me.PlatePanel.SuspendLayout()
        Me.SectionPanel.SuspendLayout()
        Me.PropertiesGroup.SuspendLayout()
        Me.PerPanel.SuspendLayout()
        Me.ConnectionPanel.SuspendLayout()
        Me.TubeGroup.SuspendLayout()
        Me.ExtraTab.SuspendLayout()
        Me.ChecksGroup.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.SectionTabPage.SuspendLayout()
        Me.ExternalPipeGroup.SuspendLayout()
        Me.ConfigTabPage.SuspendLayout()
        Me.ConfigPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.HeaderPanel.Controls.Add(Me.ThetaPanel)
        Me.HeaderPanel.Controls.Add(Me.MechanicalPanel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(3306, 5160)
        Me.HeaderPanel.TabIndex = 306
        '
        'ThetaPanel
        '
        Me.ThetaPanel.Controls.Add(Me.OkButton)
        Me.ThetaPanel.Controls.Add(Me.McCleanPanel)
        Me.ThetaPanel.Controls.Add(Me.SaveAllButton)
        Me.ThetaPanel.Controls.Add(Me.DataBaseSaveButton)
        Me.ThetaPanel.Controls.Add(Me.DataBaseButton)
        Me.ThetaPanel.Controls.Add(Me.CancelButton)
        Me.ThetaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ThetaPanel.Location = New System.Drawing.Point(0, 833)
        Me.ThetaPanel.Name = "ThetaPanel"
        Me.ThetaPanel.Size = New System.Drawing.Size(3306, 342)
        Me.ThetaPanel.TabIndex = 376
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "94EB74DE"
        Me.OkButton.Location = New System.Drawing.Point(5224, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(312, 342)
        Me.OkButton.TabIndex = 54
        Me.OkButton.Text = "Exit"
        '
        'McCleanPanel
        '
        Me.McCleanPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.McCleanPanel.Location = New System.Drawing.Point(3314, 0)
        Me.McCleanPanel.Name = "McCleanPanel"
        Me.McCleanPanel.Size = New System.Drawing.Size(77, 342)
        Me.McCleanPanel.TabIndex = 376
        '
        'SaveAllButton
        '
        Me.SaveAllButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SaveAllButton.Id = "0A0E45B3"
        Me.SaveAllButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SaveAllButton.Location = New System.Drawing.Point(388, 0)
        Me.SaveAllButton.Name = "SaveAllButton"
        Me.SaveAllButton.Size = New System.Drawing.Size(435, 342)
        Me.SaveAllButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("SaveAllButton.SmallImages"), System.Drawing.Image))})
        Me.SaveAllButton.TabIndex = 379
        Me.SaveAllButton.Text = "Save Results"
        '
        'DataBaseSaveButton
        '
        Me.DataBaseSaveButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.DataBaseSaveButton.Id = "294F8448"
        Me.DataBaseSaveButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DataBaseSaveButton.Location = New System.Drawing.Point(1099, 0)
        Me.DataBaseSaveButton.Name = "DataBaseSaveButton"
        Me.DataBaseSaveButton.Size = New System.Drawing.Size(1099, 342)
        Me.DataBaseSaveButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("DataBaseSaveButton.SmallImages"), System.Drawing.Image))})
        Me.DataBaseSaveButton.TabIndex = 285
        Me.DataBaseSaveButton.Text = "Delete"
        '
        'DataBaseButton
        '
        Me.DataBaseButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.DataBaseButton.Id = "EF454290"
        Me.DataBaseButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DataBaseButton.Location = New System.Drawing.Point(0, 0)
        Me.DataBaseButton.Name = "DataBaseButton"
        Me.DataBaseButton.Size = New System.Drawing.Size(1099, 342)
        Me.DataBaseButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("DataBaseButton.SmallImages"), System.Drawing.Image))})
        Me.DataBaseButton.TabIndex = 331
        Me.DataBaseButton.Text = "Delete"
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "1709D1A7"
        Me.CancelButton.Location = New System.Drawing.Point(5225, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 342)
        Me.CancelButton.TabIndex = 263
        Me.CancelButton.Text = "Preview"
        '
        'MechanicalPanel
        '
        Me.MechanicalPanel.Controls.Add(Me.MainTabs)
        Me.MechanicalPanel.Controls.Add(Me.OptionsGroup)
        Me.MechanicalPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MechanicalPanel.Location = New System.Drawing.Point(0, 0)
        Me.MechanicalPanel.Name = "MechanicalPanel"
        Me.MechanicalPanel.Size = New System.Drawing.Size(3306, 833)
        Me.MechanicalPanel.TabIndex = 363
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Controls.Add(Me.ExtraTab)
        Me.MainTabs.Controls.Add(Me.MainTabPage)
        Me.MainTabs.Controls.Add(Me.SectionTabPage)
        Me.MainTabs.Controls.Add(Me.ConfigTabPage)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabs.Location = New System.Drawing.Point(846, 0)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(2817, 833)
        Me.MainTabs.TabIndex = 27
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.GeneralTab.Controls.Add(Me.GeneralGroup)
        Me.GeneralTab.Controls.Add(Me.PropertiesGroup)
        Me.GeneralTab.Controls.Add(Me.TubeGroup)
        Me.GeneralTab.Location = New System.Drawing.Point(15, 68)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GeneralTab.Size = New System.Drawing.Size(2613, 2098)
        Me.GeneralTab.TabIndex = 0
        Me.GeneralTab.Text = "User Input"
        Me.GeneralTab.UseVisualStyleBackColor = True
        '
        'GeneralGroup
        '
        Me.GeneralGroup.Controls.Add(Me.DetailPanel)
        Me.GeneralGroup.Controls.Add(Me.HostPanel)
        Me.GeneralGroup.Controls.Add(Me.PlatePanel)
        Me.GeneralGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GeneralGroup.Location = New System.Drawing.Point(3, 1551)
        Me.GeneralGroup.Name = "GeneralGroup"
        Me.GeneralGroup.Size = New System.Drawing.Size(2808, 1525)
        Me.GeneralGroup.TabIndex = 173
        Me.GeneralGroup.TabStop = False
        Me.GeneralGroup.Text = "GroupBox2"
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.PlatesGrid)
        Me.DetailPanel.Controls.Add(Me.GridHost)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(3, 362)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(1366, 35)
        Me.DetailPanel.TabIndex = 371
        Me.DetailPanel.Text = "Panel5"
        '
        'PlatesGrid
        '
        Me.PlatesGrid.AllowUserToAddRows = False
        Me.PlatesGrid.AllowUserToDeleteRows = False
        Me.PlatesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PlatesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TopDepthColumn, Me.MidDepthColumn, Me.LowDepthColumn, Me.TopPanColumn, Me.BottomDepthColumn, Me.BottomPanColumn, Me.WidthColumn})
        Me.PlatesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlatesGrid.Location = New System.Drawing.Point(0, 0)
        Me.PlatesGrid.Name = "PlatesGrid"
        Me.PlatesGrid.RowHeadersWidth = 54
        Me.PlatesGrid.Size = New System.Drawing.Size(1366, 458)
        Me.PlatesGrid.TabIndex = 0
        '
        'TopDepthColumn
        '
        Me.TopDepthColumn.HeaderText = "Layer"
        Me.TopDepthColumn.Name = "TopDepthColumn"
        Me.TopDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TopDepthColumn.Width = 295
        '
        'MidDepthColumn
        '
        Me.MidDepthColumn.HeaderText = "Su"
        Me.MidDepthColumn.Name = "MidDepthColumn"
        Me.MidDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MidDepthColumn.Width = 290
        '
        'LowDepthColumn
        '
        Me.LowDepthColumn.HeaderText = "Phi"
        Me.LowDepthColumn.Name = "LowDepthColumn"
        Me.LowDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LowDepthColumn.Width = 290
        '
        'TopPanColumn
        '
        Me.TopPanColumn.HeaderText = "Skin Friction"
        Me.TopPanColumn.Name = "TopPanColumn"
        Me.TopPanColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TopPanColumn.Width = 364
        '
        'BottomDepthColumn
        '
        Me.BottomDepthColumn.HeaderText = "Thickness"
        Me.BottomDepthColumn.Name = "BottomDepthColumn"
        Me.BottomDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.BottomDepthColumn.Width = 295
        '
        'BottomPanColumn
        '
        Me.BottomPanColumn.HeaderText = "GWT"
        Me.BottomPanColumn.Name = "BottomPanColumn"
        Me.BottomPanColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.BottomPanColumn.Width = 362
        '
        'WidthColumn
        '
        Me.WidthColumn.HeaderText = "Plasticity"
        Me.WidthColumn.Name = "WidthColumn"
        Me.WidthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.WidthColumn.Width = 362
        '
        'GridHost
        '
        Me.GridHost.Controls.Add(Me.AddConfigButton)
        Me.GridHost.Controls.Add(Me.ApplyButton)
        Me.GridHost.Controls.Add(Me.SaveConfigButton)
        Me.GridHost.Controls.Add(Me.DelPlateButton)
        Me.GridHost.Controls.Add(Me.AddPlateButton)
        Me.GridHost.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridHost.Location = New System.Drawing.Point(0, 458)
        Me.GridHost.Name = "GridHost"
        Me.GridHost.Size = New System.Drawing.Size(1366, 74)
        Me.GridHost.TabIndex = 0
        '
        'AddConfigButton
        '
        Me.AddConfigButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AddConfigButton.Id = "D936D5E5"
        Me.AddConfigButton.Location = New System.Drawing.Point(2224, 0)
        Me.AddConfigButton.Name = "AddConfigButton"
        Me.AddConfigButton.Size = New System.Drawing.Size(892, 74)
        Me.AddConfigButton.TabIndex = 468
        Me.AddConfigButton.Text = "Refresh"
        Me.AddConfigButton.WordWrap = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ApplyButton.Id = "DB07D07E"
        Me.ApplyButton.Location = New System.Drawing.Point(1584, 0)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(285, 74)
        Me.ApplyButton.TabIndex = 1102
        Me.ApplyButton.Text = "Edit"
        Me.ApplyButton.WordWrap = True
        '
        'SaveConfigButton
        '
        Me.SaveConfigButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SaveConfigButton.Id = "376C5430"
        Me.SaveConfigButton.Location = New System.Drawing.Point(325, 0)
        Me.SaveConfigButton.Name = "SaveConfigButton"
        Me.SaveConfigButton.Size = New System.Drawing.Size(892, 74)
        Me.SaveConfigButton.TabIndex = 287
        Me.SaveConfigButton.Text = "Delete Strata"
        Me.SaveConfigButton.WordWrap = True
        '
        'DelPlateButton
        '
        Me.DelPlateButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.DelPlateButton.Id = "F2F59CB5"
        Me.DelPlateButton.Location = New System.Drawing.Point(309, 0)
        Me.DelPlateButton.Name = "DelPlateButton"
        Me.DelPlateButton.Size = New System.Drawing.Size(415, 74)
        Me.DelPlateButton.TabIndex = 306
        Me.DelPlateButton.Text = "Add Strata"
        Me.DelPlateButton.WordWrap = True
        '
        'AddPlateButton
        '
        Me.AddPlateButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AddPlateButton.Id = "F160E337"
        Me.AddPlateButton.Location = New System.Drawing.Point(0, 0)
        Me.AddPlateButton.Name = "AddPlateButton"
        Me.AddPlateButton.Size = New System.Drawing.Size(309, 74)
        Me.AddPlateButton.TabIndex = 263
        Me.AddPlateButton.Text = "Edit"
        Me.AddPlateButton.WordWrap = True
        '
        'HostPanel
        '
        Me.HostPanel.Controls.Add(Me.TitleLabel)
        Me.HostPanel.Controls.Add(Me.HelixSizeLabel)
        Me.HostPanel.Controls.Add(Me.OffsetLabel)
        Me.HostPanel.Controls.Add(Me.SLabel)
        Me.HostPanel.Controls.Add(Me.HelixNoteLabel)
        Me.HostPanel.Controls.Add(Me.SBox)
        Me.HostPanel.Controls.Add(Me.EffectiveHelixBox)
        Me.HostPanel.Controls.Add(Me.NHelixTitleLabel)
        Me.HostPanel.Controls.Add(Me.HelixNameBox)
        Me.HostPanel.Controls.Add(Me.HelixCountLabel)
        Me.HostPanel.Controls.Add(Me.ValueLabel)
        Me.HostPanel.Controls.Add(Me.PitchUnitLabel)
        Me.HostPanel.Controls.Add(Me.QsBox)
        Me.HostPanel.Controls.Add(Me.PitchBox)
        Me.HostPanel.Controls.Add(Me.QsLabel)
        Me.HostPanel.Controls.Add(Me.PitchLabel2)
        Me.HostPanel.Controls.Add(Me.QshaftLabel)
        Me.HostPanel.Controls.Add(Me.HelixLabel)
        Me.HostPanel.Controls.Add(Me.QshaftBox)
        Me.HostPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HostPanel.Location = New System.Drawing.Point(3, 321)
        Me.HostPanel.Name = "HostPanel"
        Me.HostPanel.Size = New System.Drawing.Size(1366, 70)
        Me.HostPanel.TabIndex = 313
        Me.HostPanel.Text = "Panel5"
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Location = New System.Drawing.Point(3, 20)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(458, 66)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Static Compression (ton/ sqm)"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HelixSizeLabel
        '
        Me.HelixSizeLabel.Location = New System.Drawing.Point(44, 23)
        Me.HelixSizeLabel.Name = "HelixSizeLabel"
        Me.HelixSizeLabel.Size = New System.Drawing.Size(70, 27)
        Me.HelixSizeLabel.TabIndex = 4
        Me.HelixSizeLabel.Text = "≤"
        '
        'OffsetLabel
        '
        Me.OffsetLabel.Location = New System.Drawing.Point(2082, 334)
        Me.OffsetLabel.Name = "OffsetLabel"
        Me.OffsetLabel.Size = New System.Drawing.Size(174, 66)
        Me.OffsetLabel.TabIndex = 403
        Me.OffsetLabel.Text = "kN/sqm"
        '
        'SLabel
        '
        Me.SLabel.Location = New System.Drawing.Point(3, 81)
        Me.SLabel.Name = "SLabel"
        Me.SLabel.Size = New System.Drawing.Size(458, 66)
        Me.SLabel.TabIndex = 892
        Me.SLabel.Text = "Static Compression Limit (ton/ sqm)"
        Me.SLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HelixNoteLabel
        '
        Me.HelixNoteLabel.BackColor = System.Drawing.Color.Transparent
        Me.HelixNoteLabel.Location = New System.Drawing.Point(441, 6)
        Me.HelixNoteLabel.Name = "HelixNoteLabel"
        Me.HelixNoteLabel.Size = New System.Drawing.Size(364, 72)
        Me.HelixNoteLabel.TabIndex = 23
        Me.HelixNoteLabel.Text = "Limit Tip Area (sqm)"
        Me.HelixNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SBox
        '
        Me.SBox.Location = New System.Drawing.Point(448, 80)
        Me.SBox.Name = "SBox"
        Me.SBox.Size = New System.Drawing.Size(293, 42)
        Me.SBox.TabIndex = 897
        '
        'EffectiveHelixBox
        '
        Me.EffectiveHelixBox.Location = New System.Drawing.Point(1069, 8)
        Me.EffectiveHelixBox.Name = "EffectiveHelixBox"
        Me.EffectiveHelixBox.Size = New System.Drawing.Size(293, 42)
        Me.EffectiveHelixBox.TabIndex = 24
        '
        'NHelixTitleLabel
        '
        Me.NHelixTitleLabel.Location = New System.Drawing.Point(44, 257)
        Me.NHelixTitleLabel.Name = "NHelixTitleLabel"
        Me.NHelixTitleLabel.Size = New System.Drawing.Size(70, 27)
        Me.NHelixTitleLabel.TabIndex = 908
        Me.NHelixTitleLabel.Text = "≤"
        '
        'HelixNameBox
        '
        Me.HelixNameBox.Location = New System.Drawing.Point(448, 8)
        Me.HelixNameBox.Name = "HelixNameBox"
        Me.HelixNameBox.Size = New System.Drawing.Size(293, 42)
        Me.HelixNameBox.TabIndex = 2
        '
        'HelixCountLabel
        '
        Me.HelixCountLabel.Location = New System.Drawing.Point(809, 74)
        Me.HelixCountLabel.Name = "HelixCountLabel"
        Me.HelixCountLabel.Size = New System.Drawing.Size(1096, 73)
        Me.HelixCountLabel.TabIndex = 1082
        Me.HelixCountLabel.Text = "Groundwater Level Below Existing Ground (m)"
        Me.HelixCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(1597, 22)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(77, 27)
        Me.ValueLabel.TabIndex = 25
        Me.ValueLabel.Text = "Above"
        '
        'PitchUnitLabel
        '
        Me.PitchUnitLabel.Location = New System.Drawing.Point(1597, 37)
        Me.PitchUnitLabel.Name = "PitchUnitLabel"
        Me.PitchUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.PitchUnitLabel.TabIndex = 28
        Me.PitchUnitLabel.Text = "≤"
        '
        'QsBox
        '
        Me.QsBox.Location = New System.Drawing.Point(787, 286)
        Me.QsBox.Name = "QsBox"
        Me.QsBox.Size = New System.Drawing.Size(174, 42)
        Me.QsBox.TabIndex = 871
        '
        'PitchBox
        '
        Me.PitchBox.Location = New System.Drawing.Point(1069, 81)
        Me.PitchBox.Name = "PitchBox"
        Me.PitchBox.Size = New System.Drawing.Size(293, 42)
        Me.PitchBox.TabIndex = 27
        '
        'QsLabel
        '
        Me.QsLabel.BackColor = System.Drawing.Color.Transparent
        Me.QsLabel.Location = New System.Drawing.Point(414, 21)
        Me.QsLabel.Name = "QsLabel"
        Me.QsLabel.Size = New System.Drawing.Size(396, 14)
        Me.QsLabel.TabIndex = 310
        Me.QsLabel.Text = "Limit Side Resistance (Kpa)"
        Me.QsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PitchLabel2
        '
        Me.PitchLabel2.Location = New System.Drawing.Point(381, 82)
        Me.PitchLabel2.Name = "PitchLabel2"
        Me.PitchLabel2.Size = New System.Drawing.Size(458, 66)
        Me.PitchLabel2.TabIndex = 26
        Me.PitchLabel2.Text = ""
        Me.PitchLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'QshaftLabel
        '
        Me.QshaftLabel.Location = New System.Drawing.Point(1, 288)
        Me.QshaftLabel.Name = "QshaftLabel"
        Me.QshaftLabel.Size = New System.Drawing.Size(458, 66)
        Me.QshaftLabel.TabIndex = 14
        Me.QshaftLabel.Text = ""
        Me.QshaftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HelixLabel
        '
        Me.HelixLabel.Location = New System.Drawing.Point(1100, 334)
        Me.HelixLabel.Name = "HelixLabel"
        Me.HelixLabel.Size = New System.Drawing.Size(70, 27)
        Me.HelixLabel.TabIndex = 42
        Me.HelixLabel.Text = "≤"
        '
        'QshaftBox
        '
        Me.QshaftBox.Location = New System.Drawing.Point(830, 342)
        Me.QshaftBox.Name = "QshaftBox"
        Me.QshaftBox.Size = New System.Drawing.Size(293, 42)
        Me.QshaftBox.TabIndex = 66
        '
        'PlatePanel
        '
        Me.PlatePanel.Controls.Add(Me.SelectConfigButton)
        Me.PlatePanel.Controls.Add(Me.PileTypeComboBox)
        Me.PlatePanel.Controls.Add(Me.PileTypeLabel)
        Me.PlatePanel.Controls.Add(Me.SectionPanel)
        Me.PlatePanel.Controls.Add(Me.UseDifferentPlatesCheck)
        Me.PlatePanel.Controls.Add(Me.NHelixLabel)
        Me.PlatePanel.Controls.Add(Me.EndOffsetBox)
        Me.PlatePanel.Controls.Add(Me.EndOffsetLabel)
        Me.PlatePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlatePanel.Location = New System.Drawing.Point(3, 27)
        Me.PlatePanel.Name = "PlatePanel"
        Me.PlatePanel.Size = New System.Drawing.Size(1366, 54)
        Me.PlatePanel.TabIndex = 309
        Me.PlatePanel.Text = "PlatePanel"
        '
        'SelectConfigButton
        '
        Me.SelectConfigButton.Id = ""
        Me.SelectConfigButton.Location = New System.Drawing.Point(3268, 1)
        Me.SelectConfigButton.Name = "SelectConfigButton"
        Me.SelectConfigButton.Size = New System.Drawing.Size(312, 69)
        Me.SelectConfigButton.TabIndex = 38
        Me.SelectConfigButton.Text = ""
        '
        'PileTypeComboBox
        '
        Me.PileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PileTypeComboBox.FormattingEnabled = True
        Me.PileTypeComboBox.Location = New System.Drawing.Point(872, 2)
        Me.PileTypeComboBox.Name = "PileTypeComboBox"
        Me.PileTypeComboBox.Size = New System.Drawing.Size(445, 67)
        Me.PileTypeComboBox.TabIndex = 375
        '
        'PileTypeLabel
        '
        Me.PileTypeLabel.BackColor = System.Drawing.Color.Transparent
        Me.PileTypeLabel.Location = New System.Drawing.Point(1068, 2)
        Me.PileTypeLabel.Name = "PileTypeLabel"
        Me.PileTypeLabel.Size = New System.Drawing.Size(322, 27)
        Me.PileTypeLabel.TabIndex = 371
        Me.PileTypeLabel.Text = ""
        Me.PileTypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SectionPanel
        '
        Me.SectionPanel.Controls.Add(Me.NHelixBox)
        Me.SectionPanel.Controls.Add(Me.TorqueLabel)
        Me.SectionPanel.Location = New System.Drawing.Point(3, 42)
        Me.SectionPanel.Name = "SectionPanel"
        Me.SectionPanel.Size = New System.Drawing.Size(788, 74)
        Me.SectionPanel.TabIndex = 313
        '
        'NHelixBox
        '
        Me.NHelixBox.Location = New System.Drawing.Point(387, 6)
        Me.NHelixBox.Name = "NHelixBox"
        Me.NHelixBox.Size = New System.Drawing.Size(174, 42)
        Me.NHelixBox.TabIndex = 35
        '
        'TorqueLabel
        '
        Me.TorqueLabel.BackColor = System.Drawing.Color.Transparent
        Me.TorqueLabel.Location = New System.Drawing.Point(3, 0)
        Me.TorqueLabel.Name = "TorqueLabel"
        Me.TorqueLabel.Size = New System.Drawing.Size(315, 73)
        Me.TorqueLabel.TabIndex = 34
        Me.TorqueLabel.Text = "Consider Skin Friction from Strata Below Selected Layer "
        Me.TorqueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UseDifferentPlatesCheck
        '
        Me.UseDifferentPlatesCheck.AutoSize = True
        Me.UseDifferentPlatesCheck.BackColor = System.Drawing.Color.Transparent
        Me.UseDifferentPlatesCheck.Location = New System.Drawing.Point(6, 3)
        Me.UseDifferentPlatesCheck.Name = "UseDifferentPlatesCheck"
        Me.UseDifferentPlatesCheck.Size = New System.Drawing.Size(895, 28)
        Me.UseDifferentPlatesCheck.TabIndex = 309
        Me.UseDifferentPlatesCheck.Text = "Skin Friction Factor for Open Condition"
        Me.UseDifferentPlatesCheck.UseVisualStyleBackColor = False
        '
        'NHelixLabel
        '
        Me.NHelixLabel.BackColor = System.Drawing.Color.Transparent
        Me.NHelixLabel.Location = New System.Drawing.Point(1071, 72)
        Me.NHelixLabel.Name = "NHelixLabel"
        Me.NHelixLabel.Size = New System.Drawing.Size(458, 66)
        Me.NHelixLabel.TabIndex = 36
        Me.NHelixLabel.Text = "Comment"
        Me.NHelixLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EndOffsetBox
        '
        Me.EndOffsetBox.Location = New System.Drawing.Point(787, 71)
        Me.EndOffsetBox.Name = "EndOffsetBox"
        Me.EndOffsetBox.Size = New System.Drawing.Size(262, 42)
        Me.EndOffsetBox.TabIndex = 360
        '
        'EndOffsetLabel
        '
        Me.EndOffsetLabel.Location = New System.Drawing.Point(820, 73)
        Me.EndOffsetLabel.Name = "EndOffsetLabel"
        Me.EndOffsetLabel.Size = New System.Drawing.Size(70, 27)
        Me.EndOffsetLabel.TabIndex = 415
        Me.EndOffsetLabel.Text = "≤"
        '
        'PropertiesGroup
        '
        Me.PropertiesGroup.Controls.Add(Me.TiebackLabel)
        Me.PropertiesGroup.Controls.Add(Me.PlateShapeComboBox)
        Me.PropertiesGroup.Controls.Add(Me.SectionLabel)
        Me.PropertiesGroup.Controls.Add(Me.SectionTypeBox)
        Me.PropertiesGroup.Controls.Add(Me.PipeUnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.IxxTextBox)
        Me.PropertiesGroup.Controls.Add(Me.SxyCaptionLabel)
        Me.PropertiesGroup.Controls.Add(Me.PerPanel)
        Me.PropertiesGroup.Controls.Add(Me.MechanicalConnectionCheck)
        Me.PropertiesGroup.Controls.Add(Me.HeaderLabel)
        Me.PropertiesGroup.Controls.Add(Me.ShaftBox)
        Me.PropertiesGroup.Controls.Add(Me.ShaftLabel)
        Me.PropertiesGroup.Controls.Add(Me.UnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.QtensionBox)
        Me.PropertiesGroup.Controls.Add(Me.QtensionLabel)
        Me.PropertiesGroup.Controls.Add(Me.JUnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.TelasticBox)
        Me.PropertiesGroup.Controls.Add(Me.TelasticLabel)
        Me.PropertiesGroup.Controls.Add(Me.TyLabel)
        Me.PropertiesGroup.Controls.Add(Me.TplasticBox)
        Me.PropertiesGroup.Controls.Add(Me.TitleLabel2)
        Me.PropertiesGroup.Controls.Add(Me.ShaftHeaderLabel)
        Me.PropertiesGroup.Controls.Add(Me.ZxLabel)
        Me.PropertiesGroup.Controls.Add(Me.ZxBox)
        Me.PropertiesGroup.Controls.Add(Me.IxLabel)
        Me.PropertiesGroup.Controls.Add(Me.IxUnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.JBox)
        Me.PropertiesGroup.Controls.Add(Me.JLabel)
        Me.PropertiesGroup.Controls.Add(Me.DpLabel)
        Me.PropertiesGroup.Controls.Add(Me.RBox)
        Me.PropertiesGroup.Controls.Add(Me.RLabel)
        Me.PropertiesGroup.Controls.Add(Me.RUnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.ValueBox)
        Me.PropertiesGroup.Controls.Add(Me.SuffixLabel)
        Me.PropertiesGroup.Controls.Add(Me.PrefixLabel)
        Me.PropertiesGroup.Controls.Add(Me.SxBox)
        Me.PropertiesGroup.Controls.Add(Me.SxLabel)
        Me.PropertiesGroup.Controls.Add(Me.TpBox)
        Me.PropertiesGroup.Controls.Add(Me.TpLabel)
        Me.PropertiesGroup.Controls.Add(Me.TpUnitLabel)
        Me.PropertiesGroup.Controls.Add(Me.DpBox)
        Me.PropertiesGroup.Controls.Add(Me.PitchLabel)
        Me.PropertiesGroup.Controls.Add(Me.ParameterLabelOne)
        Me.PropertiesGroup.Controls.Add(Me.TurnsLabel)
        Me.PropertiesGroup.Controls.Add(Me.NoteLabel)
        Me.PropertiesGroup.Controls.Add(Me.AngleLabel)
        Me.PropertiesGroup.Controls.Add(Me.HeightLabel)
        Me.PropertiesGroup.Controls.Add(Me.DiameterLabel)
        Me.PropertiesGroup.Controls.Add(Me.FooterLabel)
        Me.PropertiesGroup.Controls.Add(Me.LengthLabel)
        Me.PropertiesGroup.Controls.Add(Me.PipeNameBox)
        Me.PropertiesGroup.Controls.Add(Me.FuComboBox)
        Me.PropertiesGroup.Controls.Add(Me.FamilyComboBox)
        Me.PropertiesGroup.Controls.Add(Me.TubeNameBox)
        Me.PropertiesGroup.Controls.Add(Me.TubeLabel)
        Me.PropertiesGroup.Controls.Add(Me.PlateLabel)
        Me.PropertiesGroup.Controls.Add(Me.ConnectionPanel)
        Me.PropertiesGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PropertiesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PropertiesGroup.Location = New System.Drawing.Point(3, 334)
        Me.PropertiesGroup.Name = "PropertiesGroup"
        Me.PropertiesGroup.Size = New System.Drawing.Size(2808, 1085)
        Me.PropertiesGroup.TabIndex = 260
        Me.PropertiesGroup.TabStop = False
        Me.PropertiesGroup.Text = "Pile Properties"
        '
        'TiebackLabel
        '
        Me.TiebackLabel.Location = New System.Drawing.Point(27, 62)
        Me.TiebackLabel.Name = "TiebackLabel"
        Me.TiebackLabel.Size = New System.Drawing.Size(331, 27)
        Me.TiebackLabel.TabIndex = 424
        Me.TiebackLabel.Text = "Point Type"
        Me.TiebackLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlateShapeComboBox
        '
        Me.PlateShapeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlateShapeComboBox.FormattingEnabled = True
        Me.PlateShapeComboBox.Items.AddRange(New Object() {"Concrete", "HSS Closed End", "", ""})
        Me.PlateShapeComboBox.Location = New System.Drawing.Point(1088, 1525)
        Me.PlateShapeComboBox.Name = "PlateShapeComboBox"
        Me.PlateShapeComboBox.Size = New System.Drawing.Size(1083, 67)
        Me.PlateShapeComboBox.TabIndex = 829
        '
        'SectionLabel
        '
        Me.SectionLabel.Location = New System.Drawing.Point(27, 295)
        Me.SectionLabel.Name = "SectionLabel"
        Me.SectionLabel.Size = New System.Drawing.Size(331, 27)
        Me.SectionLabel.TabIndex = 377
        Me.SectionLabel.Text = "Point Option"
        Me.SectionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SectionTypeBox
        '
        Me.SectionTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SectionTypeBox.FormattingEnabled = True
        Me.SectionTypeBox.Items.AddRange(New Object() {"Auger Cast", "Driven", "Open Ended"})
        Me.SectionTypeBox.Location = New System.Drawing.Point(1088, 292)
        Me.SectionTypeBox.Name = "SectionTypeBox"
        Me.SectionTypeBox.Size = New System.Drawing.Size(1083, 67)
        Me.SectionTypeBox.TabIndex = 586
        '
        'PipeUnitLabel
        '
        Me.PipeUnitLabel.Location = New System.Drawing.Point(1553, 311)
        Me.PipeUnitLabel.Name = "PipeUnitLabel"
        Me.PipeUnitLabel.Size = New System.Drawing.Size(77, 27)
        Me.PipeUnitLabel.TabIndex = 468
        Me.PipeUnitLabel.Text = "kN/sqm"
        '
        'IxxTextBox
        '
        Me.IxxTextBox.Location = New System.Drawing.Point(1535, 284)
        Me.IxxTextBox.Name = "IxxTextBox"
        Me.IxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.IxxTextBox.TabIndex = 1102
        '
        'SxyCaptionLabel
        '
        Me.SxyCaptionLabel.Location = New System.Drawing.Point(1532, 392)
        Me.SxyCaptionLabel.Name = "SxyCaptionLabel"
        Me.SxyCaptionLabel.Size = New System.Drawing.Size(78, 14)
        Me.SxyCaptionLabel.TabIndex = 287
        Me.SxyCaptionLabel.Text = "Static Comp."
        Me.SxyCaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PerPanel
        '
        Me.PerPanel.Controls.Add(Me.PerLabel)
        Me.PerPanel.Controls.Add(Me.PerTextBox)
        Me.PerPanel.Controls.Add(Me.IxxLabel)
        Me.PerPanel.Controls.Add(Me.SxyLabel)
        Me.PerPanel.Controls.Add(Me.PipeLabel)
        Me.PerPanel.Location = New System.Drawing.Point(25, 427)
        Me.PerPanel.Name = "PerPanel"
        Me.PerPanel.Size = New System.Drawing.Size(380, 73)
        Me.PerPanel.TabIndex = 38
        Me.PerPanel.Visible = False
        '
        'PerLabel
        '
        Me.PerLabel.Location = New System.Drawing.Point(2, 4)
        Me.PerLabel.Name = "PerLabel"
        Me.PerLabel.Size = New System.Drawing.Size(331, 27)
        Me.PerLabel.TabIndex = 304
        Me.PerLabel.Text = "Selected Layer"
        Me.PerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PerTextBox
        '
        Me.PerTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PerTextBox.Location = New System.Drawing.Point(364, 3)
        Me.PerTextBox.Name = "PerTextBox"
        Me.PerTextBox.Size = New System.Drawing.Size(293, 42)
        Me.PerTextBox.TabIndex = 301
        '
        'IxxLabel
        '
        Me.IxxLabel.Location = New System.Drawing.Point(895, 6)
        Me.IxxLabel.Name = "IxxLabel"
        Me.IxxLabel.Size = New System.Drawing.Size(77, 25)
        Me.IxxLabel.TabIndex = 306
        Me.IxxLabel.Text = "≤"
        '
        'SxyLabel
        '
        Me.SxyLabel.Location = New System.Drawing.Point(3, 4)
        Me.SxyLabel.Name = "SxyLabel"
        Me.SxyLabel.Size = New System.Drawing.Size(331, 27)
        Me.SxyLabel.TabIndex = 304
        Me.SxyLabel.Text = "Layer"
        Me.SxyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PipeLabel
        '
        Me.PipeLabel.Location = New System.Drawing.Point(307, 6)
        Me.PipeLabel.Name = "PipeLabel"
        Me.PipeLabel.Size = New System.Drawing.Size(77, 25)
        Me.PipeLabel.TabIndex = 306
        Me.PipeLabel.Text = "≤"
        '
        'MechanicalConnectionCheck
        '
        Me.MechanicalConnectionCheck.BackColor = System.Drawing.Color.Transparent
        Me.MechanicalConnectionCheck.Location = New System.Drawing.Point(1074, 300)
        Me.MechanicalConnectionCheck.Name = "MechanicalConnectionCheck"
        Me.MechanicalConnectionCheck.Size = New System.Drawing.Size(373, 77)
        Me.MechanicalConnectionCheck.TabIndex = 371
        Me.MechanicalConnectionCheck.Text = "Open Point Condition , First Layer Phi*Nq"
        Me.MechanicalConnectionCheck.UseVisualStyleBackColor = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(2276, 44)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(174, 28)
        Me.HeaderLabel.TabIndex = 1099
        Me.HeaderLabel.Text = "kN/sqm"
        '
        'ShaftBox
        '
        Me.ShaftBox.Location = New System.Drawing.Point(2277, 1100)
        Me.ShaftBox.Name = "ShaftBox"
        Me.ShaftBox.Size = New System.Drawing.Size(174, 42)
        Me.ShaftBox.TabIndex = 35
        '
        'ShaftLabel
        '
        Me.ShaftLabel.BackColor = System.Drawing.Color.Transparent
        Me.ShaftLabel.Location = New System.Drawing.Point(2630, 378)
        Me.ShaftLabel.Name = "ShaftLabel"
        Me.ShaftLabel.Size = New System.Drawing.Size(396, 14)
        Me.ShaftLabel.TabIndex = 289
        Me.ShaftLabel.Text = "Selected Layer Depth (m)"
        Me.ShaftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(2276, 424)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(174, 28)
        Me.UnitLabel.TabIndex = 45
        Me.UnitLabel.Text = "kN/sqm"
        '
        'QtensionBox
        '
        Me.QtensionBox.Location = New System.Drawing.Point(2277, 377)
        Me.QtensionBox.Name = "QtensionBox"
        Me.QtensionBox.Size = New System.Drawing.Size(174, 42)
        Me.QtensionBox.TabIndex = 33
        '
        'QtensionLabel
        '
        Me.QtensionLabel.BackColor = System.Drawing.Color.Transparent
        Me.QtensionLabel.Location = New System.Drawing.Point(2630, 829)
        Me.QtensionLabel.Name = "QtensionLabel"
        Me.QtensionLabel.Size = New System.Drawing.Size(396, 14)
        Me.QtensionLabel.TabIndex = 461
        Me.QtensionLabel.Text = "Point Depth (Below Selected Layer) (m)"
        Me.QtensionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JUnitLabel
        '
        Me.JUnitLabel.BackColor = System.Drawing.Color.Transparent
        Me.JUnitLabel.Location = New System.Drawing.Point(1079, 321)
        Me.JUnitLabel.Name = "JUnitLabel"
        Me.JUnitLabel.Size = New System.Drawing.Size(292, 27)
        Me.JUnitLabel.TabIndex = 786
        Me.JUnitLabel.Text = "N"
        Me.JUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TelasticBox
        '
        Me.TelasticBox.Location = New System.Drawing.Point(2277, 321)
        Me.TelasticBox.Name = "TelasticBox"
        Me.TelasticBox.Size = New System.Drawing.Size(174, 42)
        Me.TelasticBox.TabIndex = 1089
        '
        'TelasticLabel
        '
        Me.TelasticLabel.Location = New System.Drawing.Point(2276, 362)
        Me.TelasticLabel.Name = "TelasticLabel"
        Me.TelasticLabel.Size = New System.Drawing.Size(263, 66)
        Me.TelasticLabel.TabIndex = 374
        Me.TelasticLabel.Text = "kN/sqm"
        '
        'TyLabel
        '
        Me.TyLabel.Location = New System.Drawing.Point(2276, 321)
        Me.TyLabel.Name = "TyLabel"
        Me.TyLabel.Size = New System.Drawing.Size(37, 27)
        Me.TyLabel.TabIndex = 1088
        Me.TyLabel.Text = "Nq"
        '
        'TplasticBox
        '
        Me.TplasticBox.Location = New System.Drawing.Point(2277, 362)
        Me.TplasticBox.Name = "TplasticBox"
        Me.TplasticBox.Size = New System.Drawing.Size(174, 42)
        Me.TplasticBox.TabIndex = 843
        '
        'TitleLabel2
        '
        Me.TitleLabel2.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel2.Location = New System.Drawing.Point(2630, 448)
        Me.TitleLabel2.Name = "TitleLabel2"
        Me.TitleLabel2.Size = New System.Drawing.Size(396, 14)
        Me.TitleLabel2.TabIndex = 1087
        Me.TitleLabel2.Text = "Allowable Capacity at Bottom of stratam F*q (kPa)"
        Me.TitleLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ShaftHeaderLabel
        '
        Me.ShaftHeaderLabel.BackColor = System.Drawing.Color.Transparent
        Me.ShaftHeaderLabel.Location = New System.Drawing.Point(2109, 174)
        Me.ShaftHeaderLabel.Name = "ShaftHeaderLabel"
        Me.ShaftHeaderLabel.Size = New System.Drawing.Size(428, 23)
        Me.ShaftHeaderLabel.TabIndex = 448
        Me.ShaftHeaderLabel.Text = ""
        Me.ShaftHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ZxLabel
        '
        Me.ZxLabel.Location = New System.Drawing.Point(1553, 292)
        Me.ZxLabel.Name = "ZxLabel"
        Me.ZxLabel.Size = New System.Drawing.Size(37, 27)
        Me.ZxLabel.TabIndex = 362
        Me.ZxLabel.Text = "kN/sqm"
        '
        'ZxBox
        '
        Me.ZxBox.Location = New System.Drawing.Point(1535, 292)
        Me.ZxBox.Name = "ZxBox"
        Me.ZxBox.Size = New System.Drawing.Size(174, 42)
        Me.ZxBox.TabIndex = 830
        '
        'IxLabel
        '
        Me.IxLabel.Location = New System.Drawing.Point(407, 292)
        Me.IxLabel.Name = "IxLabel"
        Me.IxLabel.Size = New System.Drawing.Size(79, 42)
        Me.IxLabel.TabIndex = 305
        Me.IxLabel.Text = "Diameter (m)"
        Me.IxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IxUnitLabel
        '
        Me.IxUnitLabel.Location = New System.Drawing.Point(1085, 287)
        Me.IxUnitLabel.Name = "IxUnitLabel"
        Me.IxUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.IxUnitLabel.TabIndex = 350
        Me.IxUnitLabel.Text = "<"
        Me.IxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JBox
        '
        Me.JBox.Location = New System.Drawing.Point(1535, 375)
        Me.JBox.Name = "JBox"
        Me.JBox.Size = New System.Drawing.Size(174, 42)
        Me.JBox.TabIndex = 389
        '
        'JLabel
        '
        Me.JLabel.Location = New System.Drawing.Point(1553, 1102)
        Me.JLabel.Name = "JLabel"
        Me.JLabel.Size = New System.Drawing.Size(77, 27)
        Me.JLabel.TabIndex = 359
        Me.JLabel.Text = "Nq"
        '
        'DpLabel
        '
        Me.DpLabel.Location = New System.Drawing.Point(325, 1087)
        Me.DpLabel.Name = "DpLabel"
        Me.DpLabel.Size = New System.Drawing.Size(70, 27)
        Me.DpLabel.TabIndex = 376
        Me.DpLabel.Text = ""
        Me.DpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RBox
        '
        Me.RBox.Location = New System.Drawing.Point(443, 1088)
        Me.RBox.Name = "RBox"
        Me.RBox.Size = New System.Drawing.Size(174, 42)
        Me.RBox.TabIndex = 396
        '
        'RLabel
        '
        Me.RLabel.Location = New System.Drawing.Point(1097, 374)
        Me.RLabel.Name = "RLabel"
        Me.RLabel.Size = New System.Drawing.Size(262, 27)
        Me.RLabel.TabIndex = 1086
        Me.RLabel.Text = "≤"
        '
        'RUnitLabel
        '
        Me.RUnitLabel.Location = New System.Drawing.Point(1085, 26)
        Me.RUnitLabel.Name = "RUnitLabel"
        Me.RUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.RUnitLabel.TabIndex = 295
        Me.RUnitLabel.Text = ""
        Me.RUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValueBox
        '
        Me.ValueBox.Location = New System.Drawing.Point(1535, 26)
        Me.ValueBox.Name = "ValueBox"
        Me.ValueBox.Size = New System.Drawing.Size(174, 42)
        Me.ValueBox.TabIndex = 333
        '
        'SuffixLabel
        '
        Me.SuffixLabel.Location = New System.Drawing.Point(1553, 257)
        Me.SuffixLabel.Name = "SuffixLabel"
        Me.SuffixLabel.Size = New System.Drawing.Size(77, 27)
        Me.SuffixLabel.TabIndex = 379
        Me.SuffixLabel.Text = "kN/sqm"
        '
        'PrefixLabel
        '
        Me.PrefixLabel.Location = New System.Drawing.Point(1553, 26)
        Me.PrefixLabel.Name = "PrefixLabel"
        Me.PrefixLabel.Size = New System.Drawing.Size(37, 27)
        Me.PrefixLabel.TabIndex = 331
        Me.PrefixLabel.Text = "Nq"
        '
        'SxBox
        '
        Me.SxBox.Location = New System.Drawing.Point(1535, 257)
        Me.SxBox.Name = "SxBox"
        Me.SxBox.Size = New System.Drawing.Size(174, 42)
        Me.SxBox.TabIndex = 363
        '
        'SxLabel
        '
        Me.SxLabel.Location = New System.Drawing.Point(1532, 37)
        Me.SxLabel.Name = "SxLabel"
        Me.SxLabel.Size = New System.Drawing.Size(78, 14)
        Me.SxLabel.TabIndex = 285
        Me.SxLabel.Text = "Plasticity"
        Me.SxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TpBox
        '
        Me.TpBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TpBox.Location = New System.Drawing.Point(1088, 375)
        Me.TpBox.Name = "TpBox"
        Me.TpBox.Size = New System.Drawing.Size(293, 42)
        Me.TpBox.TabIndex = 301
        '
        'TpLabel
        '
        Me.TpLabel.Location = New System.Drawing.Point(27, 38)
        Me.TpLabel.Name = "TpLabel"
        Me.TpLabel.Size = New System.Drawing.Size(331, 27)
        Me.TpLabel.TabIndex = 304
        Me.TpLabel.Text = "Bottom El."
        Me.TpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TpUnitLabel
        '
        Me.TpUnitLabel.Location = New System.Drawing.Point(63, 1102)
        Me.TpUnitLabel.Name = "TpUnitLabel"
        Me.TpUnitLabel.Size = New System.Drawing.Size(77, 25)
        Me.TpUnitLabel.TabIndex = 306
        Me.TpUnitLabel.Text = "≤"
        '
        'DpBox
        '
        Me.DpBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DpBox.Location = New System.Drawing.Point(1088, 1089)
        Me.DpBox.Name = "DpBox"
        Me.DpBox.Size = New System.Drawing.Size(293, 42)
        Me.DpBox.TabIndex = 263
        '
        'PitchLabel
        '
        Me.PitchLabel.BackColor = System.Drawing.Color.Transparent
        Me.PitchLabel.Location = New System.Drawing.Point(2075, 28)
        Me.PitchLabel.Name = "PitchLabel"
        Me.PitchLabel.Size = New System.Drawing.Size(24, 27)
        Me.PitchLabel.TabIndex = 54
        Me.PitchLabel.Text = "≤"
        Me.PitchLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ParameterLabelOne
        '
        Me.ParameterLabelOne.Location = New System.Drawing.Point(27, 1088)
        Me.ParameterLabelOne.Name = "ParameterLabelOne"
        Me.ParameterLabelOne.Size = New System.Drawing.Size(331, 27)
        Me.ParameterLabelOne.TabIndex = 27
        Me.ParameterLabelOne.Text = "Layer"
        Me.ParameterLabelOne.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TurnsLabel
        '
        Me.TurnsLabel.Location = New System.Drawing.Point(63, 843)
        Me.TurnsLabel.Name = "TurnsLabel"
        Me.TurnsLabel.Size = New System.Drawing.Size(77, 25)
        Me.TurnsLabel.TabIndex = 26
        Me.TurnsLabel.Text = "≤"
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(396, 258)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(27, 27)
        Me.NoteLabel.TabIndex = 8
        Me.NoteLabel.Text = ""
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AngleLabel
        '
        Me.AngleLabel.Location = New System.Drawing.Point(1086, 27)
        Me.AngleLabel.Name = "AngleLabel"
        Me.AngleLabel.Size = New System.Drawing.Size(27, 27)
        Me.AngleLabel.TabIndex = 8
        Me.AngleLabel.Text = ""
        Me.AngleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeightLabel
        '
        Me.HeightLabel.Location = New System.Drawing.Point(3, 378)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(305, 14)
        Me.HeightLabel.TabIndex = 66
        Me.HeightLabel.Text = "kN/Sqm"
        Me.HeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DiameterLabel
        '
        Me.DiameterLabel.Location = New System.Drawing.Point(2276, 27)
        Me.DiameterLabel.Name = "DiameterLabel"
        Me.DiameterLabel.Size = New System.Drawing.Size(77, 27)
        Me.DiameterLabel.TabIndex = 25
        Me.DiameterLabel.Text = ""
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(352, 258)
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(257, 27)
        Me.FooterLabel.TabIndex = 21
        Me.FooterLabel.Text = ""
        '
        'LengthLabel
        '
        Me.LengthLabel.Location = New System.Drawing.Point(435, 27)
        Me.LengthLabel.Name = "LengthLabel"
        Me.LengthLabel.Size = New System.Drawing.Size(257, 27)
        Me.LengthLabel.TabIndex = 21
        Me.LengthLabel.Text = ""
        '
        'PipeNameBox
        '
        Me.PipeNameBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PipeNameBox.Location = New System.Drawing.Point(1088, 311)
        Me.PipeNameBox.Name = "PipeNameBox"
        Me.PipeNameBox.Size = New System.Drawing.Size(304, 42)
        Me.PipeNameBox.TabIndex = 42
        '
        'FuComboBox
        '
        Me.FuComboBox.Items.AddRange(New Object() {"Fill", "Clay", "Sand", "Gravel", "Rock"})
        Me.FuComboBox.Location = New System.Drawing.Point(1089, 258)
        Me.FuComboBox.Name = "FuComboBox"
        Me.FuComboBox.Size = New System.Drawing.Size(291, 67)
        Me.FuComboBox.TabIndex = 68
        '
        'FamilyComboBox
        '
        Me.FamilyComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FamilyComboBox.Items.AddRange(New Object() {"Fill", "Clay", "Sand", "Gravel", "Rock"})
        Me.FamilyComboBox.Location = New System.Drawing.Point(1088, 27)
        Me.FamilyComboBox.Name = "FamilyComboBox"
        Me.FamilyComboBox.Size = New System.Drawing.Size(291, 67)
        Me.FamilyComboBox.TabIndex = 68
        '
        'TubeNameBox
        '
        Me.TubeNameBox.Location = New System.Drawing.Point(2277, 26)
        Me.TubeNameBox.Name = "TubeNameBox"
        Me.TubeNameBox.Size = New System.Drawing.Size(174, 42)
        Me.TubeNameBox.TabIndex = 24
        '
        'TubeLabel
        '
        Me.TubeLabel.Location = New System.Drawing.Point(63, 311)
        Me.TubeLabel.Name = "TubeLabel"
        Me.TubeLabel.Size = New System.Drawing.Size(77, 27)
        Me.TubeLabel.TabIndex = 67
        Me.TubeLabel.Text = "Above"
        '
        'PlateLabel
        '
        Me.PlateLabel.BackColor = System.Drawing.Color.Transparent
        Me.PlateLabel.Font = New System.Drawing.Font("Bodoni MT", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlateLabel.Location = New System.Drawing.Point(2271, 897)
        Me.PlateLabel.Name = "PlateLabel"
        Me.PlateLabel.Size = New System.Drawing.Size(1100, 66)
        Me.PlateLabel.TabIndex = 874
        Me.PlateLabel.Text = "Tip Area Ratio Table"
        Me.PlateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConnectionPanel
        '
        Me.ConnectionPanel.Controls.Add(Me.ShaftLabel2)
        Me.ConnectionPanel.Controls.Add(Me.ShaftTextBox)
        Me.ConnectionPanel.Controls.Add(Me.MechanicalLabel)
        Me.ConnectionPanel.Location = New System.Drawing.Point(3829, 1526)
        Me.ConnectionPanel.Name = "ConnectionPanel"
        Me.ConnectionPanel.Size = New System.Drawing.Size(811, 73)
        Me.ConnectionPanel.TabIndex = 375
        Me.ConnectionPanel.Visible = False
        '
        'ShaftLabel2
        '
        Me.ShaftLabel2.Location = New System.Drawing.Point(44, 6)
        Me.ShaftLabel2.Name = "ShaftLabel2"
        Me.ShaftLabel2.Size = New System.Drawing.Size(174, 28)
        Me.ShaftLabel2.TabIndex = 360
        Me.ShaftLabel2.Text = "kN/sqm"
        '
        'ShaftTextBox
        '
        Me.ShaftTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ShaftTextBox.Location = New System.Drawing.Point(310, 4)
        Me.ShaftTextBox.Name = "ShaftTextBox"
        Me.ShaftTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ShaftTextBox.TabIndex = 36
        '
        'MechanicalLabel
        '
        Me.MechanicalLabel.BackColor = System.Drawing.Color.Transparent
        Me.MechanicalLabel.Location = New System.Drawing.Point(5, 5)
        Me.MechanicalLabel.Name = "MechanicalLabel"
        Me.MechanicalLabel.Size = New System.Drawing.Size(374, 14)
        Me.MechanicalLabel.TabIndex = 34
        Me.MechanicalLabel.Text = "Selected Layer Thickness (m)"
        Me.MechanicalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TubeGroup
        '
        Me.TubeGroup.Controls.Add(Me.ManBox)
        Me.TubeGroup.Controls.Add(Me.ManLabel)
        Me.TubeGroup.Controls.Add(Me.TelBox)
        Me.TubeGroup.Controls.Add(Me.TelLabel)
        Me.TubeGroup.Controls.Add(Me.ManShortBox)
        Me.TubeGroup.Controls.Add(Me.ManNoteLabel)
        Me.TubeGroup.Controls.Add(Me.NameBox)
        Me.TubeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TubeGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TubeGroup.Location = New System.Drawing.Point(3, 3)
        Me.TubeGroup.Name = "TubeGroup"
        Me.TubeGroup.Size = New System.Drawing.Size(2808, 288)
        Me.TubeGroup.TabIndex = 259
        Me.TubeGroup.TabStop = False
        Me.TubeGroup.Text = "Layering"
        '
        'ManBox
        '
        Me.ManBox.Location = New System.Drawing.Point(1589, 82)
        Me.ManBox.Name = "ManBox"
        Me.ManBox.Size = New System.Drawing.Size(875, 42)
        Me.ManBox.TabIndex = 290
        '
        'ManLabel
        '
        Me.ManLabel.Location = New System.Drawing.Point(438, 37)
        Me.ManLabel.Name = "ManLabel"
        Me.ManLabel.Size = New System.Drawing.Size(364, 27)
        Me.ManLabel.TabIndex = 294
        Me.ManLabel.Text = "kN/Sqm"
        Me.ManLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TelBox
        '
        Me.TelBox.Location = New System.Drawing.Point(458, 81)
        Me.TelBox.Name = "TelBox"
        Me.TelBox.Size = New System.Drawing.Size(1068, 42)
        Me.TelBox.TabIndex = 296
        '
        'TelLabel
        '
        Me.TelLabel.Location = New System.Drawing.Point(6, 256)
        Me.TelLabel.Name = "TelLabel"
        Me.TelLabel.Size = New System.Drawing.Size(331, 27)
        Me.TelLabel.TabIndex = 298
        Me.TelLabel.Text = "Cut Off Elev."
        Me.TelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ManShortBox
        '
        Me.ManShortBox.Location = New System.Drawing.Point(454, 25)
        Me.ManShortBox.Name = "ManShortBox"
        Me.ManShortBox.Size = New System.Drawing.Size(875, 42)
        Me.ManShortBox.TabIndex = 390
        '
        'ManNoteLabel
        '
        Me.ManNoteLabel.Location = New System.Drawing.Point(315, 28)
        Me.ManNoteLabel.Name = "ManNoteLabel"
        Me.ManNoteLabel.Size = New System.Drawing.Size(1088, 28)
        Me.ManNoteLabel.TabIndex = 293
        Me.ManNoteLabel.Text = ""
        Me.ManNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NameBox
        '
        Me.NameBox.Location = New System.Drawing.Point(6, 25)
        Me.NameBox.Name = "NameBox"
        Me.NameBox.Size = New System.Drawing.Size(319, 42)
        Me.NameBox.TabIndex = 0
        '
        'ExtraTab
        '
        Me.ExtraTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ExtraTab.Controls.Add(Me.ChecksGroup)
        Me.ExtraTab.Location = New System.Drawing.Point(15, 68)
        Me.ExtraTab.Name = "ExtraTab"
        Me.ExtraTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ExtraTab.Size = New System.Drawing.Size(2318, 2098)
        Me.ExtraTab.TabIndex = 1
        Me.ExtraTab.Text = "Capacity"
        Me.ExtraTab.UseVisualStyleBackColor = True
        '
        'ChecksGroup
        '
        Me.ChecksGroup.Controls.Add(Me.SettingsGroup)
        Me.ChecksGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChecksGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ChecksGroup.Location = New System.Drawing.Point(3, 3)
        Me.ChecksGroup.Name = "ChecksGroup"
        Me.ChecksGroup.Size = New System.Drawing.Size(2102, 2145)
        Me.ChecksGroup.TabIndex = 173
        Me.ChecksGroup.TabStop = False
        Me.ChecksGroup.Text = "Capacity using undrained shear strengths (Coh. soils) and SPT and CPT values(gran" & _
            "ular soils)"
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.EstButton)
        Me.SettingsGroup.Controls.Add(Me.SummaryLabel)
        Me.SettingsGroup.Controls.Add(Me.WebLabel)
        Me.SettingsGroup.Controls.Add(Me.LoadLabel)
        Me.SettingsGroup.Controls.Add(Me.KtBox)
        Me.SettingsGroup.Controls.Add(Me.TorqueRatingBox)
        Me.SettingsGroup.Controls.Add(Me.ButtonsGroup)
        Me.SettingsGroup.Controls.Add(Me.TorqueUnitLabel)
        Me.SettingsGroup.Controls.Add(Me.ResultLabel)
        Me.SettingsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SettingsGroup.Location = New System.Drawing.Point(3, 27)
        Me.SettingsGroup.Name = "SettingsGroup"
        Me.SettingsGroup.Size = New System.Drawing.Size(1364, 2113)
        Me.SettingsGroup.TabIndex = 262
        Me.SettingsGroup.TabStop = False
        Me.SettingsGroup.Text = "Granular Soil Capacity"
        '
        'EstButton
        '
        Me.EstButton.Id = "D641D44F"
        Me.EstButton.Location = New System.Drawing.Point(446, 36)
        Me.EstButton.Name = "EstButton"
        Me.EstButton.Size = New System.Drawing.Size(42, 42)
        Me.EstButton.TabIndex = 1099
        Me.EstButton.Text = "..."
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SummaryLabel.Location = New System.Drawing.Point(3, 1518)
        Me.SummaryLabel.Name = "SummaryLabel"
        Me.SummaryLabel.Size = New System.Drawing.Size(836, 802)
        Me.SummaryLabel.TabIndex = 35
        Me.SummaryLabel.Text = resources.GetString("SummaryLabel.Text")
        '
        'WebLabel
        '
        Me.WebLabel.Location = New System.Drawing.Point(6, 305)
        Me.WebLabel.Name = "WebLabel"
        Me.WebLabel.Size = New System.Drawing.Size(284, 67)
        Me.WebLabel.TabIndex = 289
        Me.WebLabel.Text = "Safety Factor Applied to Soil Capacity Parameters"
        Me.WebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoadLabel
        '
        Me.LoadLabel.Location = New System.Drawing.Point(1086, 415)
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(259, 66)
        Me.LoadLabel.TabIndex = 908
        Me.LoadLabel.Text = "kN/sqm"
        '
        'KtBox
        '
        Me.KtBox.Location = New System.Drawing.Point(22, 34)
        Me.KtBox.Name = "KtBox"
        Me.KtBox.Size = New System.Drawing.Size(342, 42)
        Me.KtBox.TabIndex = 897
        '
        'TorqueRatingBox
        '
        Me.TorqueRatingBox.Location = New System.Drawing.Point(20, 262)
        Me.TorqueRatingBox.Name = "TorqueRatingBox"
        Me.TorqueRatingBox.Size = New System.Drawing.Size(286, 42)
        Me.TorqueRatingBox.TabIndex = 403
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.EnabledCheckBox)
        Me.ButtonsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonsGroup.Location = New System.Drawing.Point(331, 872)
        Me.ButtonsGroup.Name = "ButtonsGroup"
        Me.ButtonsGroup.Size = New System.Drawing.Size(2117, 306)
        Me.ButtonsGroup.TabIndex = 304
        Me.ButtonsGroup.TabStop = False
        Me.ButtonsGroup.Text = "Factor Sqrt(Qf) is applied otherwise only 80% of pile capcity is computed"
        Me.ButtonsGroup.Visible = False
        '
        'EnabledCheckBox
        '
        Me.EnabledCheckBox.ForeColor = System.Drawing.Color.Red
        Me.EnabledCheckBox.Location = New System.Drawing.Point(81, 66)
        Me.EnabledCheckBox.Name = "EnabledCheckBox"
        Me.EnabledCheckBox.Size = New System.Drawing.Size(65, 78)
        Me.EnabledCheckBox.TabIndex = 5
        Me.EnabledCheckBox.Text = "Apply Minimum Shaft"
        Me.EnabledCheckBox.UseVisualStyleBackColor = True
        Me.EnabledCheckBox.Visible = False
        '
        'TorqueUnitLabel
        '
        Me.TorqueUnitLabel.Location = New System.Drawing.Point(1086, 304)
        Me.TorqueUnitLabel.Name = "TorqueUnitLabel"
        Me.TorqueUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.TorqueUnitLabel.TabIndex = 1082
        Me.TorqueUnitLabel.Text = "Nq"
        '
        'ResultLabel
        '
        Me.ResultLabel.Location = New System.Drawing.Point(5, 67)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(352, 71)
        Me.ResultLabel.TabIndex = 310
        Me.ResultLabel.Text = "Pile Capacity Using Pile Section (SF=3) kPa"
        Me.ResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MainTabPage
        '
        Me.MainTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.MainTabPage.Controls.Add(Me.EditRcButton)
        Me.MainTabPage.Controls.Add(Me.UseRcCheckBox)
        Me.MainTabPage.Controls.Add(Me.TitleLabel3)
        Me.MainTabPage.Controls.Add(Me.UnitLabel2)
        Me.MainTabPage.Controls.Add(Me.NoteLabel2)
        Me.MainTabPage.Controls.Add(Me.DescriptionLabel)
        Me.MainTabPage.Controls.Add(Me.CaptionLabel)
        Me.MainTabPage.Controls.Add(Me.FcComboBox)
        Me.MainTabPage.Controls.Add(Me.ECTextBox)
        Me.MainTabPage.Location = New System.Drawing.Point(15, 68)
        Me.MainTabPage.Name = "MainTabPage"
        Me.MainTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.MainTabPage.Size = New System.Drawing.Size(2318, 2098)
        Me.MainTabPage.TabIndex = 2
        Me.MainTabPage.Text = "Cu Selection"
        '
        'EditRcButton
        '
        Me.EditRcButton.Id = ""
        Me.EditRcButton.Location = New System.Drawing.Point(81, 897)
        Me.EditRcButton.Name = "EditRcButton"
        Me.EditRcButton.Size = New System.Drawing.Size(324, 69)
        Me.EditRcButton.TabIndex = 294
        Me.EditRcButton.Text = ""
        '
        'UseRcCheckBox
        '
        Me.UseRcCheckBox.AutoSize = True
        Me.UseRcCheckBox.Location = New System.Drawing.Point(81, 359)
        Me.UseRcCheckBox.Name = "UseRcCheckBox"
        Me.UseRcCheckBox.Size = New System.Drawing.Size(324, 28)
        Me.UseRcCheckBox.TabIndex = 296
        Me.UseRcCheckBox.Text = "FHWA Method"
        Me.UseRcCheckBox.UseVisualStyleBackColor = True
        '
        'TitleLabel3
        '
        Me.TitleLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel3.Location = New System.Drawing.Point(3, 3)
        Me.TitleLabel3.Name = "TitleLabel3"
        Me.TitleLabel3.Size = New System.Drawing.Size(2102, 256)
        Me.TitleLabel3.TabIndex = 298
        Me.TitleLabel3.Text = resources.GetString("TitleLabel3.Text")
        '
        'UnitLabel2
        '
        Me.UnitLabel2.BackColor = System.Drawing.Color.Transparent
        Me.UnitLabel2.Location = New System.Drawing.Point(1096, 342)
        Me.UnitLabel2.Name = "UnitLabel2"
        Me.UnitLabel2.Size = New System.Drawing.Size(72, 26)
        Me.UnitLabel2.TabIndex = 390
        Me.UnitLabel2.Text = ""
        Me.UnitLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NoteLabel2
        '
        Me.NoteLabel2.Location = New System.Drawing.Point(42, 290)
        Me.NoteLabel2.Name = "NoteLabel2"
        Me.NoteLabel2.Size = New System.Drawing.Size(27, 27)
        Me.NoteLabel2.TabIndex = 263
        Me.NoteLabel2.Text = ""
        Me.NoteLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(1531, 288)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(77, 27)
        Me.DescriptionLabel.TabIndex = 301
        Me.DescriptionLabel.Text = ""
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(871, 288)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(257, 27)
        Me.CaptionLabel.TabIndex = 306
        Me.CaptionLabel.Text = ""
        '
        'FcComboBox
        '
        Me.FcComboBox.Items.AddRange(New Object() {"Fill", "Clay", "Sand", "Gravel", "Rock"})
        Me.FcComboBox.Location = New System.Drawing.Point(81, 290)
        Me.FcComboBox.Name = "FcComboBox"
        Me.FcComboBox.Size = New System.Drawing.Size(291, 67)
        Me.FcComboBox.TabIndex = 293
        '
        'ECTextBox
        '
        Me.ECTextBox.Location = New System.Drawing.Point(303, 290)
        Me.ECTextBox.Name = "ECTextBox"
        Me.ECTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ECTextBox.TabIndex = 304
        '
        'SectionTabPage
        '
        Me.SectionTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.SectionTabPage.Controls.Add(Me.ExternalPipeGroup)
        Me.SectionTabPage.Controls.Add(Me.ExternalPipeCheck)
        Me.SectionTabPage.Location = New System.Drawing.Point(15, 68)
        Me.SectionTabPage.Name = "SectionTabPage"
        Me.SectionTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SectionTabPage.Size = New System.Drawing.Size(2318, 2098)
        Me.SectionTabPage.TabIndex = 3
        Me.SectionTabPage.Text = "Nq Selection"
        '
        'ExternalPipeGroup
        '
        Me.ExternalPipeGroup.Controls.Add(Me.ExternalPipeLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.JPipeTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.JPipeLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.SectionTitleLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeZxxTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeZxxLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeRLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeRTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeIxxLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeSxxLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeIxxTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeIxxUnitLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeSxxUnitLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeSxxTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.PipeSxxNoteLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.TopPipeTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.TopPipeLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.TopPipeUnitLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.DpPipeTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.DpPipeLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.DpPipeUnitLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.DpPipeNoteLabel)
        Me.ExternalPipeGroup.Controls.Add(Me.ApPipeTextBox)
        Me.ExternalPipeGroup.Controls.Add(Me.ApPipeLabel)
        Me.ExternalPipeGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExternalPipeGroup.Enabled = False
        Me.ExternalPipeGroup.Location = New System.Drawing.Point(3, 42)
        Me.ExternalPipeGroup.Name = "ExternalPipeGroup"
        Me.ExternalPipeGroup.Size = New System.Drawing.Size(2102, 5221)
        Me.ExternalPipeGroup.TabIndex = 0
        Me.ExternalPipeGroup.TabStop = False
        Me.ExternalPipeGroup.Text = ""
        '
        'ExternalPipeLabel
        '
        Me.ExternalPipeLabel.Location = New System.Drawing.Point(318, 829)
        Me.ExternalPipeLabel.Name = "ExternalPipeLabel"
        Me.ExternalPipeLabel.Size = New System.Drawing.Size(70, 27)
        Me.ExternalPipeLabel.TabIndex = 871
        Me.ExternalPipeLabel.Text = "<"
        Me.ExternalPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JPipeTextBox
        '
        Me.JPipeTextBox.Location = New System.Drawing.Point(413, 586)
        Me.JPipeTextBox.Name = "JPipeTextBox"
        Me.JPipeTextBox.Size = New System.Drawing.Size(174, 42)
        Me.JPipeTextBox.TabIndex = 403
        '
        'JPipeLabel
        '
        Me.JPipeLabel.Location = New System.Drawing.Point(1544, 424)
        Me.JPipeLabel.Name = "JPipeLabel"
        Me.JPipeLabel.Size = New System.Drawing.Size(77, 27)
        Me.JPipeLabel.TabIndex = 1082
        Me.JPipeLabel.Text = "Nq"
        '
        'SectionTitleLabel
        '
        Me.SectionTitleLabel.Location = New System.Drawing.Point(1543, 333)
        Me.SectionTitleLabel.Name = "SectionTitleLabel"
        Me.SectionTitleLabel.Size = New System.Drawing.Size(37, 27)
        Me.SectionTitleLabel.TabIndex = 310
        Me.SectionTitleLabel.Text = "kN/sqm"
        '
        'PipeZxxTextBox
        '
        Me.PipeZxxTextBox.Location = New System.Drawing.Point(330, 333)
        Me.PipeZxxTextBox.Name = "PipeZxxTextBox"
        Me.PipeZxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.PipeZxxTextBox.TabIndex = 874
        '
        'PipeZxxLabel
        '
        Me.PipeZxxLabel.Location = New System.Drawing.Point(1098, 333)
        Me.PipeZxxLabel.Name = "PipeZxxLabel"
        Me.PipeZxxLabel.Size = New System.Drawing.Size(79, 42)
        Me.PipeZxxLabel.TabIndex = 45
        Me.PipeZxxLabel.Text = "Diameter (m)"
        Me.PipeZxxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PipeRLabel
        '
        Me.PipeRLabel.Location = New System.Drawing.Point(345, 33)
        Me.PipeRLabel.Name = "PipeRLabel"
        Me.PipeRLabel.Size = New System.Drawing.Size(70, 27)
        Me.PipeRLabel.TabIndex = 374
        Me.PipeRLabel.Text = ""
        Me.PipeRLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PipeRTextBox
        '
        Me.PipeRTextBox.Location = New System.Drawing.Point(413, 461)
        Me.PipeRTextBox.Name = "PipeRTextBox"
        Me.PipeRTextBox.Size = New System.Drawing.Size(174, 42)
        Me.PipeRTextBox.TabIndex = 461
        '
        'PipeIxxLabel
        '
        Me.PipeIxxLabel.Location = New System.Drawing.Point(1544, 874)
        Me.PipeIxxLabel.Name = "PipeIxxLabel"
        Me.PipeIxxLabel.Size = New System.Drawing.Size(262, 27)
        Me.PipeIxxLabel.TabIndex = 33
        Me.PipeIxxLabel.Text = "≤"
        '
        'PipeSxxLabel
        '
        Me.PipeSxxLabel.Location = New System.Drawing.Point(811, 66)
        Me.PipeSxxLabel.Name = "PipeSxxLabel"
        Me.PipeSxxLabel.Size = New System.Drawing.Size(70, 27)
        Me.PipeSxxLabel.TabIndex = 448
        Me.PipeSxxLabel.Text = ""
        Me.PipeSxxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PipeIxxTextBox
        '
        Me.PipeIxxTextBox.Location = New System.Drawing.Point(330, 66)
        Me.PipeIxxTextBox.Name = "PipeIxxTextBox"
        Me.PipeIxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.PipeIxxTextBox.TabIndex = 786
        '
        'PipeIxxUnitLabel
        '
        Me.PipeIxxUnitLabel.Location = New System.Drawing.Point(1543, 258)
        Me.PipeIxxUnitLabel.Name = "PipeIxxUnitLabel"
        Me.PipeIxxUnitLabel.Size = New System.Drawing.Size(77, 27)
        Me.PipeIxxUnitLabel.TabIndex = 843
        Me.PipeIxxUnitLabel.Text = "kN/sqm"
        '
        'PipeSxxUnitLabel
        '
        Me.PipeSxxUnitLabel.Location = New System.Drawing.Point(1543, 66)
        Me.PipeSxxUnitLabel.Name = "PipeSxxUnitLabel"
        Me.PipeSxxUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.PipeSxxUnitLabel.TabIndex = 1089
        Me.PipeSxxUnitLabel.Text = "Nq"
        '
        'PipeSxxTextBox
        '
        Me.PipeSxxTextBox.Location = New System.Drawing.Point(330, 258)
        Me.PipeSxxTextBox.Name = "PipeSxxTextBox"
        Me.PipeSxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.PipeSxxTextBox.TabIndex = 1087
        '
        'PipeSxxNoteLabel
        '
        Me.PipeSxxNoteLabel.Location = New System.Drawing.Point(1525, 259)
        Me.PipeSxxNoteLabel.Name = "PipeSxxNoteLabel"
        Me.PipeSxxNoteLabel.Size = New System.Drawing.Size(78, 14)
        Me.PipeSxxNoteLabel.TabIndex = 1088
        Me.PipeSxxNoteLabel.Text = "Plasticity"
        Me.PipeSxxNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopPipeTextBox
        '
        Me.TopPipeTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TopPipeTextBox.Location = New System.Drawing.Point(461, 260)
        Me.TopPipeTextBox.Name = "TopPipeTextBox"
        Me.TopPipeTextBox.Size = New System.Drawing.Size(293, 42)
        Me.TopPipeTextBox.TabIndex = 286
        '
        'TopPipeLabel
        '
        Me.TopPipeLabel.Location = New System.Drawing.Point(42, 173)
        Me.TopPipeLabel.Name = "TopPipeLabel"
        Me.TopPipeLabel.Size = New System.Drawing.Size(331, 27)
        Me.TopPipeLabel.TabIndex = 288
        Me.TopPipeLabel.Text = "Bottom El."
        Me.TopPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopPipeUnitLabel
        '
        Me.TopPipeUnitLabel.Location = New System.Drawing.Point(447, 174)
        Me.TopPipeUnitLabel.Name = "TopPipeUnitLabel"
        Me.TopPipeUnitLabel.Size = New System.Drawing.Size(77, 25)
        Me.TopPipeUnitLabel.TabIndex = 342
        Me.TopPipeUnitLabel.Text = "≤"
        '
        'DpPipeTextBox
        '
        Me.DpPipeTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DpPipeTextBox.Location = New System.Drawing.Point(461, 66)
        Me.DpPipeTextBox.Name = "DpPipeTextBox"
        Me.DpPipeTextBox.Size = New System.Drawing.Size(293, 42)
        Me.DpPipeTextBox.TabIndex = 290
        '
        'DpPipeLabel
        '
        Me.DpPipeLabel.Location = New System.Drawing.Point(42, 42)
        Me.DpPipeLabel.Name = "DpPipeLabel"
        Me.DpPipeLabel.Size = New System.Drawing.Size(331, 27)
        Me.DpPipeLabel.TabIndex = 390
        Me.DpPipeLabel.Text = "Layer"
        Me.DpPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DpPipeUnitLabel
        '
        Me.DpPipeUnitLabel.Location = New System.Drawing.Point(447, 68)
        Me.DpPipeUnitLabel.Name = "DpPipeUnitLabel"
        Me.DpPipeUnitLabel.Size = New System.Drawing.Size(77, 25)
        Me.DpPipeUnitLabel.TabIndex = 293
        Me.DpPipeUnitLabel.Text = "≤"
        '
        'DpPipeNoteLabel
        '
        Me.DpPipeNoteLabel.Location = New System.Drawing.Point(7, 379)
        Me.DpPipeNoteLabel.Name = "DpPipeNoteLabel"
        Me.DpPipeNoteLabel.Size = New System.Drawing.Size(305, 14)
        Me.DpPipeNoteLabel.TabIndex = 298
        Me.DpPipeNoteLabel.Text = "kN/Sqm"
        Me.DpPipeNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ApPipeTextBox
        '
        Me.ApPipeTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ApPipeTextBox.Location = New System.Drawing.Point(461, 285)
        Me.ApPipeTextBox.Name = "ApPipeTextBox"
        Me.ApPipeTextBox.Size = New System.Drawing.Size(304, 42)
        Me.ApPipeTextBox.TabIndex = 296
        '
        'ApPipeLabel
        '
        Me.ApPipeLabel.Location = New System.Drawing.Point(447, 285)
        Me.ApPipeLabel.Name = "ApPipeLabel"
        Me.ApPipeLabel.Size = New System.Drawing.Size(77, 27)
        Me.ApPipeLabel.TabIndex = 294
        Me.ApPipeLabel.Text = "Above"
        '
        'ExternalPipeCheck
        '
        Me.ExternalPipeCheck.AutoSize = True
        Me.ExternalPipeCheck.BackColor = System.Drawing.Color.Transparent
        Me.ExternalPipeCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExternalPipeCheck.Location = New System.Drawing.Point(3, 3)
        Me.ExternalPipeCheck.Name = "ExternalPipeCheck"
        Me.ExternalPipeCheck.Size = New System.Drawing.Size(2102, 28)
        Me.ExternalPipeCheck.TabIndex = 313
        Me.ExternalPipeCheck.Text = "Based on FHWA-ASCE (Page 250 of 396)"
        Me.ExternalPipeCheck.UseVisualStyleBackColor = False
        '
        'ConfigTabPage
        '
        Me.ConfigTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ConfigTabPage.Controls.Add(Me.ConfigPanel)
        Me.ConfigTabPage.Controls.Add(Me.UseFinsCheckBox)
        Me.ConfigTabPage.Location = New System.Drawing.Point(15, 68)
        Me.ConfigTabPage.Name = "ConfigTabPage"
        Me.ConfigTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfigTabPage.Size = New System.Drawing.Size(2318, 2098)
        Me.ConfigTabPage.TabIndex = 4
        Me.ConfigTabPage.Text = "Codes"
        '
        'ConfigPanel
        '
        Me.ConfigPanel.Controls.Add(Me.FinThetaTextBox)
        Me.ConfigPanel.Controls.Add(Me.FinThetaLabel)
        Me.ConfigPanel.Controls.Add(Me.McCleanLabel)
        Me.ConfigPanel.Controls.Add(Me.EditFinsButton)
        Me.ConfigPanel.Controls.Add(Me.FinStartTextBox)
        Me.ConfigPanel.Controls.Add(Me.FinStartLabel)
        Me.ConfigPanel.Controls.Add(Me.FinSizeLabel)
        Me.ConfigPanel.Controls.Add(Me.FinSpacingLabel)
        Me.ConfigPanel.Controls.Add(Me.PileFinComboBox)
        Me.ConfigPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConfigPanel.Location = New System.Drawing.Point(3, 71)
        Me.ConfigPanel.Name = "ConfigPanel"
        Me.ConfigPanel.Size = New System.Drawing.Size(2102, 30)
        Me.ConfigPanel.TabIndex = 1
        Me.ConfigPanel.Visible = False
        '
        'FinThetaTextBox
        '
        Me.FinThetaTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FinThetaTextBox.Location = New System.Drawing.Point(829, 362)
        Me.FinThetaTextBox.Name = "FinThetaTextBox"
        Me.FinThetaTextBox.Size = New System.Drawing.Size(293, 42)
        Me.FinThetaTextBox.TabIndex = 900
        '
        'FinThetaLabel
        '
        Me.FinThetaLabel.Location = New System.Drawing.Point(6, 364)
        Me.FinThetaLabel.Name = "FinThetaLabel"
        Me.FinThetaLabel.Size = New System.Drawing.Size(360, 257)
        Me.FinThetaLabel.TabIndex = 1582
        Me.FinThetaLabel.Text = "Soil-Water Table Selected Layer Soil Interaction:"
        Me.FinThetaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'McCleanLabel
        '
        Me.McCleanLabel.Location = New System.Drawing.Point(442, 1089)
        Me.McCleanLabel.Name = "McCleanLabel"
        Me.McCleanLabel.Size = New System.Drawing.Size(77, 25)
        Me.McCleanLabel.TabIndex = 446
        Me.McCleanLabel.Text = ""
        '
        'EditFinsButton
        '
        Me.EditFinsButton.Id = ""
        Me.EditFinsButton.Location = New System.Drawing.Point(831, 6)
        Me.EditFinsButton.Name = "EditFinsButton"
        Me.EditFinsButton.Size = New System.Drawing.Size(382, 69)
        Me.EditFinsButton.TabIndex = 1083
        Me.EditFinsButton.Text = ""
        '
        'FinStartTextBox
        '
        Me.FinStartTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FinStartTextBox.Location = New System.Drawing.Point(829, 259)
        Me.FinStartTextBox.Name = "FinStartTextBox"
        Me.FinStartTextBox.Size = New System.Drawing.Size(293, 42)
        Me.FinStartTextBox.TabIndex = 893
        '
        'FinStartLabel
        '
        Me.FinStartLabel.Location = New System.Drawing.Point(6, 79)
        Me.FinStartLabel.Name = "FinStartLabel"
        Me.FinStartLabel.Size = New System.Drawing.Size(360, 257)
        Me.FinStartLabel.TabIndex = 882
        Me.FinStartLabel.Text = ""
        Me.FinStartLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FinSizeLabel
        '
        Me.FinSizeLabel.Location = New System.Drawing.Point(442, 261)
        Me.FinSizeLabel.Name = "FinSizeLabel"
        Me.FinSizeLabel.Size = New System.Drawing.Size(77, 25)
        Me.FinSizeLabel.TabIndex = 424
        Me.FinSizeLabel.Text = "≤"
        '
        'FinSpacingLabel
        '
        Me.FinSpacingLabel.Location = New System.Drawing.Point(3, 8)
        Me.FinSpacingLabel.Name = "FinSpacingLabel"
        Me.FinSpacingLabel.Size = New System.Drawing.Size(375, 27)
        Me.FinSpacingLabel.TabIndex = 829
        Me.FinSpacingLabel.Text = ""
        Me.FinSpacingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PileFinComboBox
        '
        Me.PileFinComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PileFinComboBox.FormattingEnabled = True
        Me.PileFinComboBox.Location = New System.Drawing.Point(829, 6)
        Me.PileFinComboBox.Name = "PileFinComboBox"
        Me.PileFinComboBox.Size = New System.Drawing.Size(303, 67)
        Me.PileFinComboBox.TabIndex = 0
        '
        'UseFinsCheckBox
        '
        Me.UseFinsCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.UseFinsCheckBox.Location = New System.Drawing.Point(3, 3)
        Me.UseFinsCheckBox.Name = "UseFinsCheckBox"
        Me.UseFinsCheckBox.Size = New System.Drawing.Size(2102, 68)
        Me.UseFinsCheckBox.TabIndex = 0
        Me.UseFinsCheckBox.Text = ""
        Me.UseFinsCheckBox.UseVisualStyleBackColor = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.FooterPanel)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.OptionsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 0)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(846, 833)
        Me.OptionsGroup.TabIndex = 258
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Layering"
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.NewButton)
        Me.FooterPanel.Controls.Add(Me.ActionButton)
        Me.FooterPanel.Controls.Add(Me.DeleteButton)
        Me.FooterPanel.Controls.Add(Me.ChanceButton)
        Me.FooterPanel.Controls.Add(Me.IdealButton)
        Me.FooterPanel.Controls.Add(Me.SectionList)
        Me.FooterPanel.Controls.Add(Me.MagnumButton)
        Me.FooterPanel.Controls.Add(Me.McCleanButton)
        Me.FooterPanel.Controls.Add(Me.RamJackButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FooterPanel.Location = New System.Drawing.Point(3, 27)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(442, 2294)
        Me.FooterPanel.TabIndex = 67
        '
        'NewButton
        '
        Me.NewButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewButton.Id = ""
        Me.NewButton.Location = New System.Drawing.Point(0, 1199)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(442, 76)
        Me.NewButton.TabIndex = 66
        Me.NewButton.Text = ""
        Me.NewButton.WordWrap = True
        '
        'ActionButton
        '
        Me.ActionButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionButton.Id = ""
        Me.ActionButton.Location = New System.Drawing.Point(0, 884)
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.Size = New System.Drawing.Size(442, 76)
        Me.ActionButton.TabIndex = 71
        Me.ActionButton.Text = ""
        Me.ActionButton.WordWrap = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Id = ""
        Me.DeleteButton.Location = New System.Drawing.Point(0, 1556)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(442, 258)
        Me.DeleteButton.TabIndex = 42
        Me.DeleteButton.Text = ""
        Me.DeleteButton.WordWrap = True
        '
        'ChanceButton
        '
        Me.ChanceButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ChanceButton.Id = ""
        Me.ChanceButton.InformativenessMinimumLevel = ""
        Me.ChanceButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("ChanceButton.LargeImages"), System.Drawing.Image))})
        Me.ChanceButton.Location = New System.Drawing.Point(0, 1587)
        Me.ChanceButton.Name = "ChanceButton"
        Me.ChanceButton.Size = New System.Drawing.Size(442, 78)
        Me.ChanceButton.TabIndex = 71
        Me.ChanceButton.WordWrap = True
        '
        'IdealButton
        '
        Me.IdealButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.IdealButton.Id = ""
        Me.IdealButton.InformativenessMinimumLevel = ""
        Me.IdealButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("IdealButton.LargeImages"), System.Drawing.Image))})
        Me.IdealButton.Location = New System.Drawing.Point(0, 465)
        Me.IdealButton.Name = "IdealButton"
        Me.IdealButton.Size = New System.Drawing.Size(442, 78)
        Me.IdealButton.TabIndex = 72
        Me.IdealButton.WordWrap = True
        '
        'SectionList
        '
        Me.SectionList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionList.FormattingEnabled = True
        Me.SectionList.Location = New System.Drawing.Point(0, 0)
        Me.SectionList.Name = "SectionList"
        Me.SectionList.Size = New System.Drawing.Size(442, 867)
        Me.SectionList.TabIndex = 28
        '
        'MagnumButton
        '
        Me.MagnumButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MagnumButton.Id = ""
        Me.MagnumButton.InformativenessMinimumLevel = ""
        Me.MagnumButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("MagnumButton.LargeImages"), System.Drawing.Image))})
        Me.MagnumButton.Location = New System.Drawing.Point(0, 867)
        Me.MagnumButton.Name = "MagnumButton"
        Me.MagnumButton.Size = New System.Drawing.Size(442, 76)
        Me.MagnumButton.TabIndex = 69
        Me.MagnumButton.WordWrap = True
        '
        'McCleanButton
        '
        Me.McCleanButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.McCleanButton.Id = ""
        Me.McCleanButton.InformativenessMinimumLevel = ""
        Me.McCleanButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("McCleanButton.LargeImages"), System.Drawing.Image))})
        Me.McCleanButton.Location = New System.Drawing.Point(0, 2151)
        Me.McCleanButton.Name = "McCleanButton"
        Me.McCleanButton.Size = New System.Drawing.Size(442, 78)
        Me.McCleanButton.TabIndex = 73
        Me.McCleanButton.WordWrap = True
        '
        'RamJackButton
        '
        Me.RamJackButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RamJackButton.Id = ""
        Me.RamJackButton.InformativenessMinimumLevel = ""
        Me.RamJackButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("0A0E45B3", CType(resources.GetObject("RamJackButton.LargeImages"), System.Drawing.Image))})
        Me.RamJackButton.Location = New System.Drawing.Point(0, 5221)
        Me.RamJackButton.Name = "RamJackButton"
        Me.RamJackButton.Size = New System.Drawing.Size(442, 76)
        Me.RamJackButton.TabIndex = 70
        Me.RamJackButton.WordWrap = True
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InchKt10ftMenuItem, Me.MetricMenuItem, Me.ImperialMenuItem, Me.ExportMenuItem, Me.ImportMenuItem, Me.SettingsMenuItem, Me.HelpMenuItem, Me.AboutMenuItem})
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(388, 373)
        '
        'InchKt10ftMenuItem
        '
        Me.InchKt10ftMenuItem.Name = "InchKt10ftMenuItem"
        Me.InchKt10ftMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.InchKt10ftMenuItem.Tag = ""
        Me.InchKt10ftMenuItem.Text = ""
        '
        'MetricMenuItem
        '
        Me.MetricMenuItem.Name = "MetricMenuItem"
        Me.MetricMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.MetricMenuItem.Tag = ""
        Me.MetricMenuItem.Text = ""
        '
        'ImperialMenuItem
        '
        Me.ImperialMenuItem.Name = "ImperialMenuItem"
        Me.ImperialMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.ImperialMenuItem.Tag = ""
        Me.ImperialMenuItem.Text = ""
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Name = "ExportMenuItem"
        Me.ExportMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.ExportMenuItem.Tag = ""
        Me.ExportMenuItem.Text = ""
        '
        'ImportMenuItem
        '
        Me.ImportMenuItem.Name = "ImportMenuItem"
        Me.ImportMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.ImportMenuItem.Tag = ""
        Me.ImportMenuItem.Text = ""
        '
        'SettingsMenuItem
        '
        Me.SettingsMenuItem.Name = "SettingsMenuItem"
        Me.SettingsMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.SettingsMenuItem.Tag = ""
        Me.SettingsMenuItem.Text = ""
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.HelpMenuItem.Tag = ""
        Me.HelpMenuItem.Text = ""
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "AboutMenuItem"
        Me.AboutMenuItem.Size = New System.Drawing.Size(1531, 68)
        Me.AboutMenuItem.Tag = ""
        Me.AboutMenuItem.Text = ""
        '
        'FRM_Helical
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 22.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3306, 5160)
        Me.Controls.Add(Me.HeaderPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Helical"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Wall Settings"
        Me.HeaderPanel.ResumeLayout(False)
        Me.ThetaPanel.ResumeLayout(False)
        Me.MechanicalPanel.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.GeneralGroup.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridHost.ResumeLayout(False)
        Me.HostPanel.ResumeLayout(False)
        Me.HostPanel.PerformLayout()
        Me.PlatePanel.ResumeLayout(False)
        Me.PlatePanel.PerformLayout()
        Me.SectionPanel.ResumeLayout(False)
        Me.SectionPanel.PerformLayout()
        Me.PropertiesGroup.ResumeLayout(False)
        Me.PropertiesGroup.PerformLayout()
        Me.PerPanel.ResumeLayout(False)
        Me.PerPanel.PerformLayout()
        Me.ConnectionPanel.ResumeLayout(False)
        Me.ConnectionPanel.PerformLayout()
        Me.TubeGroup.ResumeLayout(False)
        Me.TubeGroup.PerformLayout()
        Me.ExtraTab.ResumeLayout(False)
        Me.ChecksGroup.ResumeLayout(False)
        Me.SettingsGroup.ResumeLayout(False)
        Me.SettingsGroup.PerformLayout()
        Me.ButtonsGroup.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.MainTabPage.PerformLayout()
        Me.SectionTabPage.ResumeLayout(False)
        Me.SectionTabPage.PerformLayout()
        Me.ExternalPipeGroup.ResumeLayout(False)
        Me.ExternalPipeGroup.PerformLayout()
        Me.ConfigTabPage.ResumeLayout(False)
        Me.ConfigPanel.ResumeLayout(False)
        Me.ConfigPanel.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
