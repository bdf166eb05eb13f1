Partial Class FRM_ModSupport

    Friend WithEvents SlaveNoButton1 As Elegant.Ui.CheckBox
    Friend WithEvents SlaveNoButton2 As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Lfree As System.Windows.Forms.TextBox
    Friend WithEvents ThermalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BTN_SupportType As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ErrorNotifier = New System.Windows.Forms.ErrorProvider()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.MainTabs2 = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.GeometryTab = New System.Windows.Forms.TabPage()
        Me.MaterialTab = New System.Windows.Forms.TabPage()
        Me.PrestressTab = New System.Windows.Forms.TabPage()
        Me.RfixLabel = New System.Windows.Forms.Label()
        Me.BottomLabel = New System.Windows.Forms.Label()
        Me.RfixTextBox = New System.Windows.Forms.TextBox()
        Me.STextBox = New System.Windows.Forms.TextBox()
        Me.FixedCheckBox = New System.Windows.Forms.CheckBox()
        Me.NoteLabel2 = New System.Windows.Forms.Label()
        Me.LeftOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.LfreeLabel = New System.Windows.Forms.Label()
        Me.LfixLabel = New System.Windows.Forms.Label()
        Me.LfixTextBox = New System.Windows.Forms.TextBox()
        Me.AngleLabel = New System.Windows.Forms.Label()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.ValueLabel2 = New System.Windows.Forms.Label()
        Me.ComponentLabel = New System.Windows.Forms.Label()
        Me.RtWallBox = New System.Windows.Forms.TextBox()
        Me.ZTextBox = New System.Windows.Forms.TextBox()
        Me.ZLabel = New System.Windows.Forms.Label()
        Me.EditButton = New Elegant.Ui.Button()
        Me.IndexComboBox = New System.Windows.Forms.ComboBox()
        Me.IndexLabel = New System.Windows.Forms.Label()
        Me.ActiveCheckBox = New Elegant.Ui.CheckBox()
        Me.NonLinearCheckBox = New Elegant.Ui.CheckBox()
        Me.PrestressLabel = New System.Windows.Forms.Label()
        Me.PrestressTextBox = New System.Windows.Forms.TextBox()
        Me.LuVTextBox = New System.Windows.Forms.TextBox()
        Me.ForceCheckBox = New System.Windows.Forms.CheckBox()
        Me.LuHTextBox = New System.Windows.Forms.TextBox()
        Me.LuHLabel = New System.Windows.Forms.Label()
        Me.LuVLabel = New System.Windows.Forms.Label()
        Me.PrestressTextBox2 = New System.Windows.Forms.TextBox()
        Me.PrestressRadioButton = New System.Windows.Forms.RadioButton()
        Me.MinStageBox = New System.Windows.Forms.TextBox()
        Me.MaxStageBox = New System.Windows.Forms.TextBox()
        Me.AltRadioButton = New System.Windows.Forms.RadioButton()
        Me.PrestFromToRadioButton = New System.Windows.Forms.RadioButton()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.AdjustPrestressCheckBox = New System.Windows.Forms.CheckBox()
        Me.KTextBox = New System.Windows.Forms.TextBox()
        Me.KLabel = New System.Windows.Forms.Label()
        Me.KUnitTextBox = New System.Windows.Forms.TextBox()
        Me.ElplMatIndexComboBox = New System.Windows.Forms.ComboBox()
        Me.MatTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ElplUseMaterialCheckBox = New System.Windows.Forms.CheckBox()
        Me.ElplLabel = New System.Windows.Forms.Label()
        Me.ElplTextBox = New System.Windows.Forms.TextBox()
        Me.ElplUnitLabel = New System.Windows.Forms.Label()
        Me.KeyInputOne = New System.Windows.Forms.TextBox()
        Me.HeaderLabel01 = New System.Windows.Forms.Label()
        Me.HeaderLabel02 = New System.Windows.Forms.Label()
        Me.HeaderLabel03 = New System.Windows.Forms.Label()
        Me.HeaderLabel04 = New System.Windows.Forms.Label()
        Me.HeaderLabel05 = New System.Windows.Forms.Label()
        Me.HeaderLabel06 = New System.Windows.Forms.Label()
        Me.KeyInputTwo = New System.Windows.Forms.TextBox()
        Me.FieldLabel01 = New System.Windows.Forms.Label()
        Me.FieldLabel02 = New System.Windows.Forms.Label()
        Me.FieldLabel03 = New System.Windows.Forms.Label()
        Me.FieldLabel04 = New System.Windows.Forms.Label()
        Me.FieldLabel05 = New System.Windows.Forms.Label()
        Me.FieldLabel06 = New System.Windows.Forms.Label()
        Me.FieldLabel07 = New System.Windows.Forms.Label()
        Me.FieldLabel08 = New System.Windows.Forms.Label()
        Me.FieldLabel09 = New System.Windows.Forms.Label()
        Me.FieldLabel10 = New System.Windows.Forms.Label()
        Me.FieldLabel11 = New System.Windows.Forms.Label()
        Me.FieldLabel12 = New System.Windows.Forms.Label()
        Me.FieldLabel13 = New System.Windows.Forms.Label()
        Me.FieldLabel14 = New System.Windows.Forms.Label()
        Me.FieldLabel15 = New System.Windows.Forms.Label()
        Me.FieldLabel16 = New System.Windows.Forms.Label()
        Me.FieldLabel17 = New System.Windows.Forms.Label()
        Me.FieldLabel18 = New System.Windows.Forms.Label()
        Me.FieldLabel19 = New System.Windows.Forms.Label()
        Me.FieldLabel20 = New System.Windows.Forms.Label()
        Me.FieldLabel21 = New System.Windows.Forms.Label()
        Me.FieldLabel22 = New System.Windows.Forms.Label()
        Me.FieldLabel23 = New System.Windows.Forms.Label()
        Me.FieldLabel24 = New System.Windows.Forms.Label()
        Me.FieldLabel25 = New System.Windows.Forms.Label()
        Me.FieldLabel26 = New System.Windows.Forms.Label()
        Me.FieldLabel27 = New System.Windows.Forms.Label()
        Me.FieldLabel28 = New System.Windows.Forms.Label()
        Me.FieldLabel29 = New System.Windows.Forms.Label()
        Me.FieldLabel30 = New System.Windows.Forms.Label()
        Me.FieldLabel31 = New System.Windows.Forms.Label()
        Me.FieldLabel32 = New System.Windows.Forms.Label()
        Me.FieldLabel33 = New System.Windows.Forms.Label()
        Me.FieldLabel34 = New System.Windows.Forms.Label()
        Me.FieldLabel35 = New System.Windows.Forms.Label()
        Me.FieldLabel36 = New System.Windows.Forms.Label()
        Me.FieldLabel37 = New System.Windows.Forms.Label()
        Me.FieldLabel38 = New System.Windows.Forms.Label()
        Me.FieldLabel39 = New System.Windows.Forms.Label()
        Me.FieldLabel40 = New System.Windows.Forms.Label()
        Me.FieldLabel41 = New System.Windows.Forms.Label()
        Me.FieldLabel42 = New System.Windows.Forms.Label()
        Me.FieldLabel43 = New System.Windows.Forms.Label()
        Me.FieldLabel44 = New System.Windows.Forms.Label()
        Me.FieldLabel45 = New System.Windows.Forms.Label()
        Me.FieldLabel46 = New System.Windows.Forms.Label()
        Me.FieldLabel47 = New System.Windows.Forms.Label()
        Me.FieldLabel48 = New System.Windows.Forms.Label()
        Me.FieldLabel49 = New System.Windows.Forms.Label()
        Me.FieldLabel50 = New System.Windows.Forms.Label()
        Me.FieldLabel51 = New System.Windows.Forms.Label()
        Me.FieldLabel52 = New System.Windows.Forms.Label()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.SectionGroup01 = New System.Windows.Forms.GroupBox()
        Me.FirstOffsetGroup = New System.Windows.Forms.GroupBox()
        Me.SecondOffsetGroup = New System.Windows.Forms.GroupBox()
        Me.SectionGroup04 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup05 = New System.Windows.Forms.GroupBox()
        Me.ActiveGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionGroup07 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup08 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup09 = New System.Windows.Forms.GroupBox()
        Me.PositionGroupBox = New System.Windows.Forms.GroupBox()
        Me.SectionGroup11 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup12 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup13 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup14 = New System.Windows.Forms.GroupBox()
        Me.SectionGroup15 = New System.Windows.Forms.GroupBox()
        Me.StatusLabel01 = New System.Windows.Forms.Label()
        Me.StatusLabel02 = New System.Windows.Forms.Label()
        Me.StatusLabel03 = New System.Windows.Forms.Label()
        Me.DetailLabel01 = New System.Windows.Forms.Label()
        Me.DetailLabel02 = New System.Windows.Forms.Label()
        Me.DetailLabel03 = New System.Windows.Forms.Label()
        Me.DetailLabel04 = New System.Windows.Forms.Label()
        Me.DetailLabel05 = New System.Windows.Forms.Label()
        Me.DetailLabel06 = New System.Windows.Forms.Label()
        Me.DetailTab = New System.Windows.Forms.TabPage()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.DetailLabel07 = New System.Windows.Forms.Label()
        Me.DetailLabel08 = New System.Windows.Forms.Label()
        Me.DetailLabel09 = New System.Windows.Forms.Label()
        Me.DetailLabel10 = New System.Windows.Forms.Label()
        Me.DetailLabel11 = New System.Windows.Forms.Label()
        Me.DetailLabel12 = New System.Windows.Forms.Label()
        Me.DetailLabel13 = New System.Windows.Forms.Label()
        Me.DetailLabel14 = New System.Windows.Forms.Label()
        Me.DetailLabel15 = New System.Windows.Forms.Label()
        Me.DetailLabel16 = New System.Windows.Forms.Label()
        Me.DetailLabel17 = New System.Windows.Forms.Label()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.FirstTab = New System.Windows.Forms.TabPage()
        Me.SecondTab = New System.Windows.Forms.TabPage()
        Me.DetailLabel18 = New System.Windows.Forms.Label()
        Me.DetailLabel19 = New System.Windows.Forms.Label()
        Me.DetailLabel20 = New System.Windows.Forms.Label()
        Me.DetailLabel21 = New System.Windows.Forms.Label()
        Me.DetailLabel22 = New System.Windows.Forms.Label()
        Me.DetailLabel23 = New System.Windows.Forms.Label()
        Me.DetailLabel24 = New System.Windows.Forms.Label()
        Me.DetailLabel25 = New System.Windows.Forms.Label()
        Me.DetailLabel26 = New System.Windows.Forms.Label()
        Me.DetailLabel27 = New System.Windows.Forms.Label()
        Me.DetailLabel28 = New System.Windows.Forms.Label()
        Me.DetailLabel29 = New System.Windows.Forms.Label()
        Me.DetailLabel30 = New System.Windows.Forms.Label()
        Me.DetailLabel31 = New System.Windows.Forms.Label()
        Me.DetailLabel32 = New System.Windows.Forms.Label()
        Me.DetailLabel33 = New System.Windows.Forms.Label()
        Me.DetailLabel34 = New System.Windows.Forms.Label()
        Me.DetailLabel35 = New System.Windows.Forms.Label()
        Me.DetailLabel36 = New System.Windows.Forms.Label()
        Me.DetailLabel37 = New System.Windows.Forms.Label()
        Me.DetailLabel38 = New System.Windows.Forms.Label()
        Me.DetailLabel39 = New System.Windows.Forms.Label()
        Me.DetailLabel40 = New System.Windows.Forms.Label()
        Me.DetailLabel41 = New System.Windows.Forms.Label()
        Me.DetailLabel42 = New System.Windows.Forms.Label()
        Me.DetailLabel43 = New System.Windows.Forms.Label()
        Me.DetailLabel44 = New System.Windows.Forms.Label()
        Me.DepthNumericUpDown = New Elegant.Ui.NumericUpDown()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.DetailLabel45 = New System.Windows.Forms.Label()
        Me.DetailLabel46 = New System.Windows.Forms.Label()
        Me.DetailLabel47 = New System.Windows.Forms.Label()
        Me.ModGroup = New System.Windows.Forms.GroupBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.DetailLabel48 = New System.Windows.Forms.Label()
        Me.ModeDropDown = New Elegant.Ui.DropDown()
        Me.PinMenu = New Elegant.Ui.PopupMenu()
        Me.PinButton = New Elegant.Ui.Button()
        Me.FixButton = New Elegant.Ui.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.StatusPanel = New Elegant.Ui.Panel()
        Me.ConcreteCodeLabel = New System.Windows.Forms.Label()
        Me.PinCheckBox = New Elegant.Ui.CheckBox()
        Me.SlaveGroup = New System.Windows.Forms.GroupBox()
        Me.SlaveDropDown = New Elegant.Ui.DropDown()
        Me.SlaveCheckBox = New Elegant.Ui.CheckBox()
        Me.SlaveMenu = New Elegant.Ui.PopupMenu()
        Me.ConfirmButton = New Elegant.Ui.Button()
        Me.CloseButton = New Elegant.Ui.Button()
        Me.DetailLabel50 = New System.Windows.Forms.Label()
        Me.DetailLabel51 = New System.Windows.Forms.Label()
        Me.DetailLabel52 = New System.Windows.Forms.Label()
        Me.ModGrid = New System.Windows.Forms.DataGridView()
        Me.ModGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FirstGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThirdGridColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChangeTypeCheckBox = New Elegant.Ui.CheckBox()
        Me.ChangeTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ChangeTypeLabel = New System.Windows.Forms.Label()
        Me.ChangeTypeInfoLabel = New System.Windows.Forms.Label()
        Me.ChangeTypeNoteLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.FirstOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.OptionsPanel2 = New System.Windows.Forms.Panel()
        Me.SecondaryComboBox = New System.Windows.Forms.ComboBox()
        Me.SecondaryLabel = New System.Windows.Forms.Label()
        Me.ResultPanel = New System.Windows.Forms.Panel()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.ConnectToHeelBlockCheckBox = New Elegant.Ui.CheckBox()
        Me.HeelBlockComboBox = New System.Windows.Forms.ComboBox()
        Me.HeelBlockPanel = New System.Windows.Forms.Panel()
        Me.HeelBlockLabel = New System.Windows.Forms.Label()
        Me.HeelBlockInfoLabel = New System.Windows.Forms.Label()
        Me.HeelBlockNoteLabel = New System.Windows.Forms.Label()
        Me.ActionButton = New Elegant.Ui.Button()
        Me.RightClickMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.PrimaryMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Right0DegAltMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCalcsButton = New System.Windows.Forms.Button()
        Me.ModeSelector = New System.Windows.Forms.ComboBox()
        Me.IsHelicalCheckBox = New Elegant.Ui.CheckBox()
        Me.IsHelicalLabel = New System.Windows.Forms.Label()
        Me.TreatAsBaseSlabCheck = New Elegant.Ui.CheckBox()
        Me.BaseSlabPanel = New System.Windows.Forms.Panel()
        Me.SupportPanel = New System.Windows.Forms.Panel()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.ResultGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondaryPyCheck = New Elegant.Ui.CheckBox()
        Me.SecondaryPyComboBox = New System.Windows.Forms.ComboBox()
        Me.PyGroupBox = New System.Windows.Forms.GroupBox()
        Me.PyPanel = New System.Windows.Forms.Panel()
        Me.ActiveLabel = New System.Windows.Forms.Label()
        Me.PyDetailPanel = New System.Windows.Forms.Panel()
        Me.SpringGroup = New System.Windows.Forms.GroupBox()
        Me.StiffnessLabel = New System.Windows.Forms.Label()
        Me.StiffnessValueLabel = New System.Windows.Forms.Label()
        Me.StiffnessUnitLabel = New System.Windows.Forms.Label()
        Me.StiffnessTextBox = New System.Windows.Forms.TextBox()
        Me.StiffnessNoteLabel = New System.Windows.Forms.Label()
        Me.StiffnessNoteTextBox = New System.Windows.Forms.TextBox()
        Me.AdjustGroupBox = New System.Windows.Forms.GroupBox()
        Me.AdjustLabel = New System.Windows.Forms.Label()
        Me.AdjustValueLabel = New System.Windows.Forms.Label()
        Me.AdjustTextBox = New System.Windows.Forms.TextBox()
        Me.AdjustUnitLabel = New System.Windows.Forms.Label()
        Me.AdjustNoteLabel = New System.Windows.Forms.Label()
        Me.AdjustNoteTextBox = New System.Windows.Forms.TextBox()
        Me.AdjustPanel = New System.Windows.Forms.Panel()
        Me.AdjustInfoLabel = New System.Windows.Forms.Label()
        Me.AdjustStiffnessCheck = New System.Windows.Forms.CheckBox()
        Me.SpringPanel = New System.Windows.Forms.Panel()
        Me.ElementPanel = New System.Windows.Forms.Panel()
        Me.StiffnessPanel = New System.Windows.Forms.Panel()
        Me.UpperLabel = New System.Windows.Forms.Label()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.MiddleTextBox = New System.Windows.Forms.TextBox()
        Me.ExtraGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExtraPanel = New System.Windows.Forms.Panel()
        Me.ExtraComboBox = New System.Windows.Forms.ComboBox()
        Me.ExtraLabel = New System.Windows.Forms.Label()
        Me.ShareLoadCheck = New System.Windows.Forms.CheckBox()
        Me.SectionTypeCombo = New System.Windows.Forms.ComboBox()
        Me.BaseSlabGroup = New System.Windows.Forms.GroupBox()
        Me.BaseReactionPanel = New System.Windows.Forms.Panel()
        Me.NameTextBox2 = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.ProjectInfoLabel = New System.Windows.Forms.Label()
        Me.BaseReactionCombo = New System.Windows.Forms.ComboBox()
        Me.BaseReactionPanel2 = New System.Windows.Forms.Panel()
        Me.PileTypePanel = New System.Windows.Forms.Panel()
        Me.ReactionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ReactionTypeCombo = New System.Windows.Forms.ComboBox()
        Me.ReactionTypeLabel = New System.Windows.Forms.Label()
        Me.PileTypeCombo = New System.Windows.Forms.ComboBox()
        Me.PileTypeLabel = New System.Windows.Forms.Label()
        Me.PileCheckBox = New System.Windows.Forms.CheckBox()
        Me.PileOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ConnectionPanel = New System.Windows.Forms.Panel()
        Me.PileOptionLabel = New System.Windows.Forms.Label()
        Me.PileTextBox = New System.Windows.Forms.TextBox()
        Me.PileValueLabel = New System.Windows.Forms.Label()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog()
        Me.FooterPanel2 = New System.Windows.Forms.Panel()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.FooterNoteLabel = New System.Windows.Forms.Label()
        Me.FooterTextBox = New System.Windows.Forms.TextBox()
        Me.FooterPrefixLabel = New System.Windows.Forms.Label()
        Me.FooterSuffixLabel = New System.Windows.Forms.Label()
        Me.SuffixTextBox = New System.Windows.Forms.TextBox()
        Me.MseGroup = New System.Windows.Forms.GroupBox()
        Me.ConnectStrengthTypeCombo = New System.Windows.Forms.ComboBox()
        Me.MseFixedPanel = New System.Windows.Forms.Panel()
        Me.StrengthLabel = New System.Windows.Forms.Label()
        Me.StrengthValueLabel = New System.Windows.Forms.Label()
        Me.StrengthTextBox = New System.Windows.Forms.TextBox()
        Me.MseHingePanel = New System.Windows.Forms.Panel()
        Me.StrengthOptionLabel = New System.Windows.Forms.Label()
        Me.StrengthNoteLabel = New System.Windows.Forms.Label()
        Me.StrengthNoteTextBox = New System.Windows.Forms.TextBox()
        Me.NoteGroup = New System.Windows.Forms.GroupBox()
        Me.NoteTitleLabel = New System.Windows.Forms.Label()
        Me.NoteDetailLabel = New System.Windows.Forms.Label()
        Me.NoteHintLabel = New System.Windows.Forms.Label()
        Me.SlaveNoButton1 = New Elegant.Ui.CheckBox()
        Me.SlaveNoButton2 = New Elegant.Ui.CheckBox()
        Me.TXT_Lfree = New System.Windows.Forms.TextBox()
        Me.ThermalTextBox = New System.Windows.Forms.TextBox()
        Me.BTN_SupportType = New System.Windows.Forms.Button()
        Me.MainTabs2.SuspendLayout()
        Me.PrestressTab.SuspendLayout()
        Me.SectionGroup01.SuspendLayout()
        Me.FirstOffsetGroup.SuspendLayout()
        Me.SecondOffsetGroup.SuspendLayout()
        Me.SectionGroup04.SuspendLayout()
        Me.SectionGroup05.SuspendLayout()
        Me.ActiveGroupBox.SuspendLayout()
        Me.SectionGroup07.SuspendLayout()
        Me.SectionGroup08.SuspendLayout()
        Me.SectionGroup09.SuspendLayout()
        Me.PositionGroupBox.SuspendLayout()
        Me.SectionGroup11.SuspendLayout()
        Me.SectionGroup12.SuspendLayout()
        Me.SectionGroup13.SuspendLayout()
        Me.SectionGroup14.SuspendLayout()
        Me.SectionGroup15.SuspendLayout()
        Me.DetailTab.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.SecondTab.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.ModGroup.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.SlaveGroup.SuspendLayout()
        Me.OptionsPanel2.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.HeelBlockPanel.SuspendLayout()
        Me.ResultGroupBox.SuspendLayout()
        Me.PyGroupBox.SuspendLayout()
        Me.PyPanel.SuspendLayout()
        Me.SpringGroup.SuspendLayout()
        Me.AdjustGroupBox.SuspendLayout()
        Me.AdjustPanel.SuspendLayout()
        Me.StiffnessPanel.SuspendLayout()
        Me.ExtraGroupBox.SuspendLayout()
        Me.ExtraPanel.SuspendLayout()
        Me.BaseSlabGroup.SuspendLayout()
        Me.BaseReactionPanel.SuspendLayout()
        Me.PileTypePanel.SuspendLayout()
        Me.ConnectionPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.FooterPanel2.SuspendLayout()
        Me.MseGroup.SuspendLayout()
        Me.MseFixedPanel.SuspendLayout()
        Me.MseHingePanel.SuspendLayout()
        Me.NoteGroup.SuspendLayout()
        CType(Me.DepthNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ModGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorNotifier
        '
        '
        'MainPanel
        '
        Me.MainPanel.Location = New System.Drawing.Point(8, 8)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(120, 60)
        '
        'MainTabs2
        '
        Me.MainTabs2.Controls.Add(Me.GeneralTab)
        Me.MainTabs2.Controls.Add(Me.GeometryTab)
        Me.MainTabs2.Controls.Add(Me.MaterialTab)
        Me.MainTabs2.Controls.Add(Me.PrestressTab)
        Me.MainTabs2.Controls.Add(Me.DetailTab)
        Me.MainTabs2.Location = New System.Drawing.Point(8, 76)
        Me.MainTabs2.Name = "MainTabs2"
        Me.MainTabs2.Size = New System.Drawing.Size(986, 3176)
        '
        'GeneralTab
        '
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Size = New System.Drawing.Size(120, 60)
        Me.GeneralTab.AutoScroll = True
        Me.GeneralTab.Text = "General"
        '
        'GeometryTab
        '
        Me.GeometryTab.Location = New System.Drawing.Point(4, 22)
        Me.GeometryTab.Name = "GeometryTab"
        Me.GeometryTab.Size = New System.Drawing.Size(120, 60)
        Me.GeometryTab.AutoScroll = True
        Me.GeometryTab.Text = "Geometry"
        '
        'MaterialTab
        '
        Me.MaterialTab.Location = New System.Drawing.Point(4, 22)
        Me.MaterialTab.Name = "MaterialTab"
        Me.MaterialTab.Size = New System.Drawing.Size(120, 60)
        Me.MaterialTab.AutoScroll = True
        Me.MaterialTab.Text = "Material"
        '
        'PrestressTab
        '
        Me.PrestressTab.Controls.Add(Me.RfixLabel)
        Me.PrestressTab.Controls.Add(Me.BottomLabel)
        Me.PrestressTab.Controls.Add(Me.RfixTextBox)
        Me.PrestressTab.Controls.Add(Me.STextBox)
        Me.PrestressTab.Controls.Add(Me.FixedCheckBox)
        Me.PrestressTab.Controls.Add(Me.NoteLabel2)
        Me.PrestressTab.Controls.Add(Me.LeftOffsetTextBox)
        Me.PrestressTab.Controls.Add(Me.LfreeLabel)
        Me.PrestressTab.Controls.Add(Me.LfixLabel)
        Me.PrestressTab.Controls.Add(Me.LfixTextBox)
        Me.PrestressTab.Controls.Add(Me.AngleLabel)
        Me.PrestressTab.Controls.Add(Me.AngleTextBox)
        Me.PrestressTab.Controls.Add(Me.ValueTextBox)
        Me.PrestressTab.Controls.Add(Me.ValueLabel2)
        Me.PrestressTab.Controls.Add(Me.ComponentLabel)
        Me.PrestressTab.Controls.Add(Me.RtWallBox)
        Me.PrestressTab.Controls.Add(Me.ZTextBox)
        Me.PrestressTab.Controls.Add(Me.ZLabel)
        Me.PrestressTab.Controls.Add(Me.EditButton)
        Me.PrestressTab.Controls.Add(Me.IndexComboBox)
        Me.PrestressTab.Controls.Add(Me.IndexLabel)
        Me.PrestressTab.Controls.Add(Me.ActiveCheckBox)
        Me.PrestressTab.Controls.Add(Me.NonLinearCheckBox)
        Me.PrestressTab.Controls.Add(Me.PrestressLabel)
        Me.PrestressTab.Controls.Add(Me.PrestressTextBox)
        Me.PrestressTab.Controls.Add(Me.LuVTextBox)
        Me.PrestressTab.Controls.Add(Me.ForceCheckBox)
        Me.PrestressTab.Controls.Add(Me.LuHTextBox)
        Me.PrestressTab.Controls.Add(Me.LuHLabel)
        Me.PrestressTab.Controls.Add(Me.LuVLabel)
        Me.PrestressTab.Controls.Add(Me.PrestressTextBox2)
        Me.PrestressTab.Controls.Add(Me.PrestressRadioButton)
        Me.PrestressTab.Controls.Add(Me.MinStageBox)
        Me.PrestressTab.Controls.Add(Me.MaxStageBox)
        Me.PrestressTab.Controls.Add(Me.AltRadioButton)
        Me.PrestressTab.Controls.Add(Me.PrestFromToRadioButton)
        Me.PrestressTab.Controls.Add(Me.TypeLabel)
        Me.PrestressTab.Controls.Add(Me.AdjustPrestressCheckBox)
        Me.PrestressTab.Controls.Add(Me.KTextBox)
        Me.PrestressTab.Controls.Add(Me.KLabel)
        Me.PrestressTab.Controls.Add(Me.KUnitTextBox)
        Me.PrestressTab.Controls.Add(Me.ElplMatIndexComboBox)
        Me.PrestressTab.Controls.Add(Me.MatTypeComboBox)
        Me.PrestressTab.Controls.Add(Me.ElplUseMaterialCheckBox)
        Me.PrestressTab.Controls.Add(Me.ElplLabel)
        Me.PrestressTab.Controls.Add(Me.ElplTextBox)
        Me.PrestressTab.Controls.Add(Me.ElplUnitLabel)
        Me.PrestressTab.Controls.Add(Me.KeyInputOne)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel01)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel02)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel03)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel04)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel05)
        Me.PrestressTab.Controls.Add(Me.HeaderLabel06)
        Me.PrestressTab.Controls.Add(Me.KeyInputTwo)
        Me.PrestressTab.Controls.Add(Me.FieldLabel01)
        Me.PrestressTab.Controls.Add(Me.FieldLabel02)
        Me.PrestressTab.Controls.Add(Me.FieldLabel03)
        Me.PrestressTab.Controls.Add(Me.FieldLabel04)
        Me.PrestressTab.Controls.Add(Me.FieldLabel05)
        Me.PrestressTab.Controls.Add(Me.FieldLabel06)
        Me.PrestressTab.Controls.Add(Me.FieldLabel07)
        Me.PrestressTab.Controls.Add(Me.FieldLabel08)
        Me.PrestressTab.Controls.Add(Me.FieldLabel09)
        Me.PrestressTab.Controls.Add(Me.FieldLabel10)
        Me.PrestressTab.Controls.Add(Me.FieldLabel11)
        Me.PrestressTab.Controls.Add(Me.FieldLabel12)
        Me.PrestressTab.Controls.Add(Me.FieldLabel13)
        Me.PrestressTab.Controls.Add(Me.FieldLabel14)
        Me.PrestressTab.Controls.Add(Me.FieldLabel15)
        Me.PrestressTab.Controls.Add(Me.FieldLabel16)
        Me.PrestressTab.Controls.Add(Me.FieldLabel17)
        Me.PrestressTab.Controls.Add(Me.FieldLabel18)
        Me.PrestressTab.Controls.Add(Me.FieldLabel19)
        Me.PrestressTab.Controls.Add(Me.FieldLabel20)
        Me.PrestressTab.Controls.Add(Me.FieldLabel21)
        Me.PrestressTab.Controls.Add(Me.FieldLabel22)
        Me.PrestressTab.Controls.Add(Me.FieldLabel23)
        Me.PrestressTab.Controls.Add(Me.FieldLabel24)
        Me.PrestressTab.Controls.Add(Me.FieldLabel25)
        Me.PrestressTab.Controls.Add(Me.FieldLabel26)
        Me.PrestressTab.Controls.Add(Me.FieldLabel27)
        Me.PrestressTab.Controls.Add(Me.FieldLabel28)
        Me.PrestressTab.Controls.Add(Me.FieldLabel29)
        Me.PrestressTab.Controls.Add(Me.FieldLabel30)
        Me.PrestressTab.Controls.Add(Me.FieldLabel31)
        Me.PrestressTab.Controls.Add(Me.FieldLabel32)
        Me.PrestressTab.Controls.Add(Me.FieldLabel33)
        Me.PrestressTab.Controls.Add(Me.FieldLabel34)
        Me.PrestressTab.Controls.Add(Me.FieldLabel35)
        Me.PrestressTab.Controls.Add(Me.FieldLabel36)
        Me.PrestressTab.Controls.Add(Me.FieldLabel37)
        Me.PrestressTab.Controls.Add(Me.FieldLabel38)
        Me.PrestressTab.Controls.Add(Me.FieldLabel39)
        Me.PrestressTab.Controls.Add(Me.FieldLabel40)
        Me.PrestressTab.Controls.Add(Me.FieldLabel41)
        Me.PrestressTab.Controls.Add(Me.FieldLabel42)
        Me.PrestressTab.Controls.Add(Me.FieldLabel43)
        Me.PrestressTab.Controls.Add(Me.FieldLabel44)
        Me.PrestressTab.Controls.Add(Me.FieldLabel45)
        Me.PrestressTab.Controls.Add(Me.FieldLabel46)
        Me.PrestressTab.Controls.Add(Me.FieldLabel47)
        Me.PrestressTab.Controls.Add(Me.FieldLabel48)
        Me.PrestressTab.Controls.Add(Me.FieldLabel49)
        Me.PrestressTab.Controls.Add(Me.FieldLabel50)
        Me.PrestressTab.Controls.Add(Me.FieldLabel51)
        Me.PrestressTab.Controls.Add(Me.FieldLabel52)
        Me.PrestressTab.Controls.Add(Me.SectionGroup01)
        Me.PrestressTab.Location = New System.Drawing.Point(4, 22)
        Me.PrestressTab.Name = "PrestressTab"
        Me.PrestressTab.Size = New System.Drawing.Size(978, 1108)
        Me.PrestressTab.AutoScroll = True
        Me.PrestressTab.Text = "Prestress"
        '
        'RfixLabel
        '
        Me.RfixLabel.Location = New System.Drawing.Point(8, 8)
        Me.RfixLabel.Name = "RfixLabel"
        Me.RfixLabel.Size = New System.Drawing.Size(140, 24)
        Me.RfixLabel.Text = "Rfix"
        '
        'BottomLabel
        '
        Me.BottomLabel.Location = New System.Drawing.Point(154, 8)
        Me.BottomLabel.Name = "BottomLabel"
        Me.BottomLabel.Size = New System.Drawing.Size(140, 24)
        Me.BottomLabel.Text = "Bottom"
        '
        'RfixTextBox
        '
        Me.RfixTextBox.Location = New System.Drawing.Point(300, 8)
        Me.RfixTextBox.Name = "RfixTextBox"
        Me.RfixTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'STextBox
        '
        Me.STextBox.Location = New System.Drawing.Point(446, 8)
        Me.STextBox.Name = "STextBox"
        Me.STextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FixedCheckBox
        '
        Me.FixedCheckBox.Location = New System.Drawing.Point(592, 8)
        Me.FixedCheckBox.Name = "FixedCheckBox"
        Me.FixedCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.FixedCheckBox.Text = "Fixed"
        '
        'NoteLabel2
        '
        Me.NoteLabel2.Location = New System.Drawing.Point(8, 36)
        Me.NoteLabel2.Name = "NoteLabel2"
        Me.NoteLabel2.Size = New System.Drawing.Size(140, 24)
        Me.NoteLabel2.Text = "Note 2"
        '
        'LeftOffsetTextBox
        '
        Me.LeftOffsetTextBox.Location = New System.Drawing.Point(154, 36)
        Me.LeftOffsetTextBox.Name = "LeftOffsetTextBox"
        Me.LeftOffsetTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LfreeLabel
        '
        Me.LfreeLabel.Location = New System.Drawing.Point(300, 36)
        Me.LfreeLabel.Name = "LfreeLabel"
        Me.LfreeLabel.Size = New System.Drawing.Size(140, 24)
        Me.LfreeLabel.Text = "Lfree"
        '
        'LfixLabel
        '
        Me.LfixLabel.Location = New System.Drawing.Point(446, 36)
        Me.LfixLabel.Name = "LfixLabel"
        Me.LfixLabel.Size = New System.Drawing.Size(140, 24)
        Me.LfixLabel.Text = "Lfix"
        '
        'LfixTextBox
        '
        Me.LfixTextBox.Location = New System.Drawing.Point(592, 36)
        Me.LfixTextBox.Name = "LfixTextBox"
        Me.LfixTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'AngleLabel
        '
        Me.AngleLabel.Location = New System.Drawing.Point(8, 64)
        Me.AngleLabel.Name = "AngleLabel"
        Me.AngleLabel.Size = New System.Drawing.Size(140, 24)
        Me.AngleLabel.Text = "Angle"
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(154, 64)
        Me.AngleTextBox.Name = "AngleTextBox"
        Me.AngleTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(300, 64)
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.ValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ValueLabel2
        '
        Me.ValueLabel2.Location = New System.Drawing.Point(446, 64)
        Me.ValueLabel2.Name = "ValueLabel2"
        Me.ValueLabel2.Size = New System.Drawing.Size(140, 24)
        Me.ValueLabel2.Text = "Value 2"
        '
        'ComponentLabel
        '
        Me.ComponentLabel.Location = New System.Drawing.Point(592, 64)
        Me.ComponentLabel.Name = "ComponentLabel"
        Me.ComponentLabel.Size = New System.Drawing.Size(140, 24)
        Me.ComponentLabel.Text = "Component"
        '
        'RtWallBox
        '
        Me.RtWallBox.Location = New System.Drawing.Point(8, 92)
        Me.RtWallBox.Name = "RtWallBox"
        Me.RtWallBox.Size = New System.Drawing.Size(140, 24)
        '
        'ZTextBox
        '
        Me.ZTextBox.Location = New System.Drawing.Point(154, 92)
        Me.ZTextBox.Name = "ZTextBox"
        Me.ZTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(300, 92)
        Me.ZLabel.Name = "ZLabel"
        Me.ZLabel.Size = New System.Drawing.Size(140, 24)
        Me.ZLabel.Text = "Z"
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(446, 92)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(140, 24)
        Me.EditButton.Text = "Edit"
        '
        'IndexComboBox
        '
        Me.IndexComboBox.Location = New System.Drawing.Point(592, 92)
        Me.IndexComboBox.Name = "IndexComboBox"
        Me.IndexComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'IndexLabel
        '
        Me.IndexLabel.Location = New System.Drawing.Point(8, 120)
        Me.IndexLabel.Name = "IndexLabel"
        Me.IndexLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ActiveCheckBox
        '
        Me.ActiveCheckBox.Location = New System.Drawing.Point(154, 120)
        Me.ActiveCheckBox.Name = "ActiveCheckBox"
        Me.ActiveCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ActiveCheckBox.Text = "Active"
        '
        'NonLinearCheckBox
        '
        Me.NonLinearCheckBox.Location = New System.Drawing.Point(300, 120)
        Me.NonLinearCheckBox.Name = "NonLinearCheckBox"
        Me.NonLinearCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.NonLinearCheckBox.Text = "Non Linear"
        '
        'PrestressLabel
        '
        Me.PrestressLabel.Location = New System.Drawing.Point(446, 120)
        Me.PrestressLabel.Name = "PrestressLabel"
        Me.PrestressLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressTextBox
        '
        Me.PrestressTextBox.Location = New System.Drawing.Point(592, 120)
        Me.PrestressTextBox.Name = "PrestressTextBox"
        Me.PrestressTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LuVTextBox
        '
        Me.LuVTextBox.Location = New System.Drawing.Point(8, 148)
        Me.LuVTextBox.Name = "LuVTextBox"
        Me.LuVTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ForceCheckBox
        '
        Me.ForceCheckBox.Location = New System.Drawing.Point(154, 148)
        Me.ForceCheckBox.Name = "ForceCheckBox"
        Me.ForceCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ForceCheckBox.Text = "Force"
        '
        'LuHTextBox
        '
        Me.LuHTextBox.Location = New System.Drawing.Point(300, 148)
        Me.LuHTextBox.Name = "LuHTextBox"
        Me.LuHTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LuHLabel
        '
        Me.LuHLabel.Location = New System.Drawing.Point(446, 148)
        Me.LuHLabel.Name = "LuHLabel"
        Me.LuHLabel.Size = New System.Drawing.Size(140, 24)
        Me.LuHLabel.Text = "Lu H"
        '
        'LuVLabel
        '
        Me.LuVLabel.Location = New System.Drawing.Point(592, 148)
        Me.LuVLabel.Name = "LuVLabel"
        Me.LuVLabel.Size = New System.Drawing.Size(140, 24)
        Me.LuVLabel.Text = "Lu V"
        '
        'PrestressTextBox2
        '
        Me.PrestressTextBox2.Location = New System.Drawing.Point(8, 176)
        Me.PrestressTextBox2.Name = "PrestressTextBox2"
        Me.PrestressTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'PrestressRadioButton
        '
        Me.PrestressRadioButton.Location = New System.Drawing.Point(154, 176)
        Me.PrestressRadioButton.Name = "PrestressRadioButton"
        Me.PrestressRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.PrestressRadioButton.Text = "Prestress"
        '
        'MinStageBox
        '
        Me.MinStageBox.Location = New System.Drawing.Point(300, 176)
        Me.MinStageBox.Name = "MinStageBox"
        Me.MinStageBox.Size = New System.Drawing.Size(140, 24)
        '
        'MaxStageBox
        '
        Me.MaxStageBox.Location = New System.Drawing.Point(446, 176)
        Me.MaxStageBox.Name = "MaxStageBox"
        Me.MaxStageBox.Size = New System.Drawing.Size(140, 24)
        '
        'AltRadioButton
        '
        Me.AltRadioButton.Location = New System.Drawing.Point(592, 176)
        Me.AltRadioButton.Name = "AltRadioButton"
        Me.AltRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.AltRadioButton.Text = "Alt"
        '
        'PrestFromToRadioButton
        '
        Me.PrestFromToRadioButton.Location = New System.Drawing.Point(8, 204)
        Me.PrestFromToRadioButton.Name = "PrestFromToRadioButton"
        Me.PrestFromToRadioButton.Size = New System.Drawing.Size(140, 24)
        Me.PrestFromToRadioButton.Text = "Prest From To"
        '
        'TypeLabel
        '
        Me.TypeLabel.Location = New System.Drawing.Point(154, 204)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(140, 24)
        '
        'AdjustPrestressCheckBox
        '
        Me.AdjustPrestressCheckBox.Location = New System.Drawing.Point(300, 204)
        Me.AdjustPrestressCheckBox.Name = "AdjustPrestressCheckBox"
        Me.AdjustPrestressCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AdjustPrestressCheckBox.Text = "Adjust Prestress"
        '
        'KTextBox
        '
        Me.KTextBox.Location = New System.Drawing.Point(446, 204)
        Me.KTextBox.Name = "KTextBox"
        Me.KTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'KLabel
        '
        Me.KLabel.Location = New System.Drawing.Point(592, 204)
        Me.KLabel.Name = "KLabel"
        Me.KLabel.Size = New System.Drawing.Size(140, 24)
        Me.KLabel.Text = "K"
        '
        'KUnitTextBox
        '
        Me.KUnitTextBox.Location = New System.Drawing.Point(8, 232)
        Me.KUnitTextBox.Name = "KUnitTextBox"
        Me.KUnitTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ElplMatIndexComboBox
        '
        Me.ElplMatIndexComboBox.Location = New System.Drawing.Point(154, 232)
        Me.ElplMatIndexComboBox.Name = "ElplMatIndexComboBox"
        Me.ElplMatIndexComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'MatTypeComboBox
        '
        Me.MatTypeComboBox.Location = New System.Drawing.Point(300, 232)
        Me.MatTypeComboBox.Name = "MatTypeComboBox"
        Me.MatTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ElplUseMaterialCheckBox
        '
        Me.ElplUseMaterialCheckBox.Location = New System.Drawing.Point(446, 232)
        Me.ElplUseMaterialCheckBox.Name = "ElplUseMaterialCheckBox"
        Me.ElplUseMaterialCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ElplUseMaterialCheckBox.Text = "Elpl Use Material"
        '
        'ElplLabel
        '
        Me.ElplLabel.Location = New System.Drawing.Point(592, 232)
        Me.ElplLabel.Name = "ElplLabel"
        Me.ElplLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ElplTextBox
        '
        Me.ElplTextBox.Location = New System.Drawing.Point(8, 260)
        Me.ElplTextBox.Name = "ElplTextBox"
        Me.ElplTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ElplUnitLabel
        '
        Me.ElplUnitLabel.Location = New System.Drawing.Point(154, 260)
        Me.ElplUnitLabel.Name = "ElplUnitLabel"
        Me.ElplUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ElplUnitLabel.Text = "Elpl Unit"
        '
        'KeyInputOne
        '
        Me.KeyInputOne.Location = New System.Drawing.Point(300, 260)
        Me.KeyInputOne.Name = "KeyInputOne"
        Me.KeyInputOne.Size = New System.Drawing.Size(140, 24)
        '
        'HeaderLabel01
        '
        Me.HeaderLabel01.Location = New System.Drawing.Point(446, 260)
        Me.HeaderLabel01.Name = "HeaderLabel01"
        Me.HeaderLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'HeaderLabel02
        '
        Me.HeaderLabel02.Location = New System.Drawing.Point(592, 260)
        Me.HeaderLabel02.Name = "HeaderLabel02"
        Me.HeaderLabel02.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel02.Text = "Header 02"
        '
        'HeaderLabel03
        '
        Me.HeaderLabel03.Location = New System.Drawing.Point(8, 288)
        Me.HeaderLabel03.Name = "HeaderLabel03"
        Me.HeaderLabel03.Size = New System.Drawing.Size(140, 24)
        '
        'HeaderLabel04
        '
        Me.HeaderLabel04.Location = New System.Drawing.Point(154, 288)
        Me.HeaderLabel04.Name = "HeaderLabel04"
        Me.HeaderLabel04.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel04.Text = "Header 04"
        '
        'HeaderLabel05
        '
        Me.HeaderLabel05.Location = New System.Drawing.Point(300, 288)
        Me.HeaderLabel05.Name = "HeaderLabel05"
        Me.HeaderLabel05.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel05.Text = "Header 05"
        '
        'HeaderLabel06
        '
        Me.HeaderLabel06.Location = New System.Drawing.Point(446, 288)
        Me.HeaderLabel06.Name = "HeaderLabel06"
        Me.HeaderLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'KeyInputTwo
        '
        Me.KeyInputTwo.Location = New System.Drawing.Point(592, 288)
        Me.KeyInputTwo.Name = "KeyInputTwo"
        Me.KeyInputTwo.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel01
        '
        Me.FieldLabel01.Location = New System.Drawing.Point(8, 316)
        Me.FieldLabel01.Name = "FieldLabel01"
        Me.FieldLabel01.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel01.Text = "Field 01"
        '
        'FieldLabel02
        '
        Me.FieldLabel02.Location = New System.Drawing.Point(154, 316)
        Me.FieldLabel02.Name = "FieldLabel02"
        Me.FieldLabel02.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel02.Text = "Field 02"
        '
        'FieldLabel03
        '
        Me.FieldLabel03.Location = New System.Drawing.Point(300, 316)
        Me.FieldLabel03.Name = "FieldLabel03"
        Me.FieldLabel03.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel03.Text = "Field 03"
        '
        'FieldLabel04
        '
        Me.FieldLabel04.Location = New System.Drawing.Point(446, 316)
        Me.FieldLabel04.Name = "FieldLabel04"
        Me.FieldLabel04.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel05
        '
        Me.FieldLabel05.Location = New System.Drawing.Point(592, 316)
        Me.FieldLabel05.Name = "FieldLabel05"
        Me.FieldLabel05.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel05.Text = "Field 05"
        '
        'FieldLabel06
        '
        Me.FieldLabel06.Location = New System.Drawing.Point(8, 344)
        Me.FieldLabel06.Name = "FieldLabel06"
        Me.FieldLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel07
        '
        Me.FieldLabel07.Location = New System.Drawing.Point(154, 344)
        Me.FieldLabel07.Name = "FieldLabel07"
        Me.FieldLabel07.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel08
        '
        Me.FieldLabel08.Location = New System.Drawing.Point(300, 344)
        Me.FieldLabel08.Name = "FieldLabel08"
        Me.FieldLabel08.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel08.Text = "Field 08"
        '
        'FieldLabel09
        '
        Me.FieldLabel09.Location = New System.Drawing.Point(446, 344)
        Me.FieldLabel09.Name = "FieldLabel09"
        Me.FieldLabel09.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel10
        '
        Me.FieldLabel10.Location = New System.Drawing.Point(592, 344)
        Me.FieldLabel10.Name = "FieldLabel10"
        Me.FieldLabel10.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel11
        '
        Me.FieldLabel11.Location = New System.Drawing.Point(8, 372)
        Me.FieldLabel11.Name = "FieldLabel11"
        Me.FieldLabel11.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel11.Text = "Field 11"
        '
        'FieldLabel12
        '
        Me.FieldLabel12.Location = New System.Drawing.Point(154, 372)
        Me.FieldLabel12.Name = "FieldLabel12"
        Me.FieldLabel12.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel13
        '
        Me.FieldLabel13.Location = New System.Drawing.Point(300, 372)
        Me.FieldLabel13.Name = "FieldLabel13"
        Me.FieldLabel13.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel14
        '
        Me.FieldLabel14.Location = New System.Drawing.Point(446, 372)
        Me.FieldLabel14.Name = "FieldLabel14"
        Me.FieldLabel14.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel14.Text = "Field 14"
        '
        'FieldLabel15
        '
        Me.FieldLabel15.Location = New System.Drawing.Point(592, 372)
        Me.FieldLabel15.Name = "FieldLabel15"
        Me.FieldLabel15.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel16
        '
        Me.FieldLabel16.Location = New System.Drawing.Point(8, 400)
        Me.FieldLabel16.Name = "FieldLabel16"
        Me.FieldLabel16.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel17
        '
        Me.FieldLabel17.Location = New System.Drawing.Point(154, 400)
        Me.FieldLabel17.Name = "FieldLabel17"
        Me.FieldLabel17.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel17.Text = "Field 17"
        '
        'FieldLabel18
        '
        Me.FieldLabel18.Location = New System.Drawing.Point(300, 400)
        Me.FieldLabel18.Name = "FieldLabel18"
        Me.FieldLabel18.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel19
        '
        Me.FieldLabel19.Location = New System.Drawing.Point(446, 400)
        Me.FieldLabel19.Name = "FieldLabel19"
        Me.FieldLabel19.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel20
        '
        Me.FieldLabel20.Location = New System.Drawing.Point(592, 400)
        Me.FieldLabel20.Name = "FieldLabel20"
        Me.FieldLabel20.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel20.Text = "Field 20"
        '
        'FieldLabel21
        '
        Me.FieldLabel21.Location = New System.Drawing.Point(8, 428)
        Me.FieldLabel21.Name = "FieldLabel21"
        Me.FieldLabel21.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel22
        '
        Me.FieldLabel22.Location = New System.Drawing.Point(154, 428)
        Me.FieldLabel22.Name = "FieldLabel22"
        Me.FieldLabel22.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel23
        '
        Me.FieldLabel23.Location = New System.Drawing.Point(300, 428)
        Me.FieldLabel23.Name = "FieldLabel23"
        Me.FieldLabel23.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel23.Text = "Field 23"
        '
        'FieldLabel24
        '
        Me.FieldLabel24.Location = New System.Drawing.Point(446, 428)
        Me.FieldLabel24.Name = "FieldLabel24"
        Me.FieldLabel24.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel25
        '
        Me.FieldLabel25.Location = New System.Drawing.Point(592, 428)
        Me.FieldLabel25.Name = "FieldLabel25"
        Me.FieldLabel25.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel25.Text = "Field 25"
        '
        'FieldLabel26
        '
        Me.FieldLabel26.Location = New System.Drawing.Point(8, 456)
        Me.FieldLabel26.Name = "FieldLabel26"
        Me.FieldLabel26.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel27
        '
        Me.FieldLabel27.Location = New System.Drawing.Point(154, 456)
        Me.FieldLabel27.Name = "FieldLabel27"
        Me.FieldLabel27.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel28
        '
        Me.FieldLabel28.Location = New System.Drawing.Point(300, 456)
        Me.FieldLabel28.Name = "FieldLabel28"
        Me.FieldLabel28.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel29
        '
        Me.FieldLabel29.Location = New System.Drawing.Point(446, 456)
        Me.FieldLabel29.Name = "FieldLabel29"
        Me.FieldLabel29.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel29.Text = "Field 29"
        '
        'FieldLabel30
        '
        Me.FieldLabel30.Location = New System.Drawing.Point(592, 456)
        Me.FieldLabel30.Name = "FieldLabel30"
        Me.FieldLabel30.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel31
        '
        Me.FieldLabel31.Location = New System.Drawing.Point(8, 484)
        Me.FieldLabel31.Name = "FieldLabel31"
        Me.FieldLabel31.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel31.Text = "Field 31"
        '
        'FieldLabel32
        '
        Me.FieldLabel32.Location = New System.Drawing.Point(154, 484)
        Me.FieldLabel32.Name = "FieldLabel32"
        Me.FieldLabel32.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel33
        '
        Me.FieldLabel33.Location = New System.Drawing.Point(300, 484)
        Me.FieldLabel33.Name = "FieldLabel33"
        Me.FieldLabel33.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel33.Text = "Field 33"
        '
        'FieldLabel34
        '
        Me.FieldLabel34.Location = New System.Drawing.Point(446, 484)
        Me.FieldLabel34.Name = "FieldLabel34"
        Me.FieldLabel34.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel34.Text = "Field 34"
        '
        'FieldLabel35
        '
        Me.FieldLabel35.Location = New System.Drawing.Point(592, 484)
        Me.FieldLabel35.Name = "FieldLabel35"
        Me.FieldLabel35.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel36
        '
        Me.FieldLabel36.Location = New System.Drawing.Point(8, 512)
        Me.FieldLabel36.Name = "FieldLabel36"
        Me.FieldLabel36.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel37
        '
        Me.FieldLabel37.Location = New System.Drawing.Point(154, 512)
        Me.FieldLabel37.Name = "FieldLabel37"
        Me.FieldLabel37.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel38
        '
        Me.FieldLabel38.Location = New System.Drawing.Point(300, 512)
        Me.FieldLabel38.Name = "FieldLabel38"
        Me.FieldLabel38.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel38.Text = "Field 38"
        '
        'FieldLabel39
        '
        Me.FieldLabel39.Location = New System.Drawing.Point(446, 512)
        Me.FieldLabel39.Name = "FieldLabel39"
        Me.FieldLabel39.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel40
        '
        Me.FieldLabel40.Location = New System.Drawing.Point(592, 512)
        Me.FieldLabel40.Name = "FieldLabel40"
        Me.FieldLabel40.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel41
        '
        Me.FieldLabel41.Location = New System.Drawing.Point(8, 540)
        Me.FieldLabel41.Name = "FieldLabel41"
        Me.FieldLabel41.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel41.Text = "Field 41"
        '
        'FieldLabel42
        '
        Me.FieldLabel42.Location = New System.Drawing.Point(154, 540)
        Me.FieldLabel42.Name = "FieldLabel42"
        Me.FieldLabel42.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel43
        '
        Me.FieldLabel43.Location = New System.Drawing.Point(300, 540)
        Me.FieldLabel43.Name = "FieldLabel43"
        Me.FieldLabel43.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel44
        '
        Me.FieldLabel44.Location = New System.Drawing.Point(446, 540)
        Me.FieldLabel44.Name = "FieldLabel44"
        Me.FieldLabel44.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel45
        '
        Me.FieldLabel45.Location = New System.Drawing.Point(592, 540)
        Me.FieldLabel45.Name = "FieldLabel45"
        Me.FieldLabel45.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel46
        '
        Me.FieldLabel46.Location = New System.Drawing.Point(8, 568)
        Me.FieldLabel46.Name = "FieldLabel46"
        Me.FieldLabel46.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel47
        '
        Me.FieldLabel47.Location = New System.Drawing.Point(154, 568)
        Me.FieldLabel47.Name = "FieldLabel47"
        Me.FieldLabel47.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel47.Text = "Field 47"
        '
        'FieldLabel48
        '
        Me.FieldLabel48.Location = New System.Drawing.Point(300, 568)
        Me.FieldLabel48.Name = "FieldLabel48"
        Me.FieldLabel48.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel48.Text = "Field 48"
        '
        'FieldLabel49
        '
        Me.FieldLabel49.Location = New System.Drawing.Point(446, 568)
        Me.FieldLabel49.Name = "FieldLabel49"
        Me.FieldLabel49.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel50
        '
        Me.FieldLabel50.Location = New System.Drawing.Point(592, 568)
        Me.FieldLabel50.Name = "FieldLabel50"
        Me.FieldLabel50.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel50.Text = "Field 50"
        '
        'FieldLabel51
        '
        Me.FieldLabel51.Location = New System.Drawing.Point(8, 596)
        Me.FieldLabel51.Name = "FieldLabel51"
        Me.FieldLabel51.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabel52
        '
        Me.FieldLabel52.Location = New System.Drawing.Point(154, 596)
        Me.FieldLabel52.Name = "FieldLabel52"
        Me.FieldLabel52.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabel52.Text = "Field 52"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'SectionGroup01
        '
        Me.SectionGroup01.Controls.Add(Me.FirstOffsetGroup)
        Me.SectionGroup01.Location = New System.Drawing.Point(8, 628)
        Me.SectionGroup01.Name = "SectionGroup01"
        Me.SectionGroup01.Size = New System.Drawing.Size(962, 472)
        Me.SectionGroup01.Text = "Section 01"
        '
        'FirstOffsetGroup
        '
        Me.FirstOffsetGroup.Controls.Add(Me.SecondOffsetGroup)
        Me.FirstOffsetGroup.Location = New System.Drawing.Point(8, 20)
        Me.FirstOffsetGroup.Name = "FirstOffsetGroup"
        Me.FirstOffsetGroup.Size = New System.Drawing.Size(946, 444)
        Me.FirstOffsetGroup.Text = "First Offset"
        '
        'SecondOffsetGroup
        '
        Me.SecondOffsetGroup.Controls.Add(Me.SectionGroup04)
        Me.SecondOffsetGroup.Location = New System.Drawing.Point(8, 20)
        Me.SecondOffsetGroup.Name = "SecondOffsetGroup"
        Me.SecondOffsetGroup.Size = New System.Drawing.Size(930, 416)
        Me.SecondOffsetGroup.Text = "Second Offset"
        '
        'SectionGroup04
        '
        Me.SectionGroup04.Controls.Add(Me.SectionGroup05)
        Me.SectionGroup04.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup04.Name = "SectionGroup04"
        Me.SectionGroup04.Size = New System.Drawing.Size(914, 388)
        Me.SectionGroup04.Text = "Section 04"
        '
        'SectionGroup05
        '
        Me.SectionGroup05.Controls.Add(Me.ActiveGroupBox)
        Me.SectionGroup05.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup05.Name = "SectionGroup05"
        Me.SectionGroup05.Size = New System.Drawing.Size(898, 360)
        Me.SectionGroup05.Text = "Section 05"
        '
        'ActiveGroupBox
        '
        Me.ActiveGroupBox.Controls.Add(Me.SectionGroup07)
        Me.ActiveGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.ActiveGroupBox.Name = "ActiveGroupBox"
        Me.ActiveGroupBox.Size = New System.Drawing.Size(882, 332)
        Me.ActiveGroupBox.Text = "Active"
        '
        'SectionGroup07
        '
        Me.SectionGroup07.Controls.Add(Me.SectionGroup08)
        Me.SectionGroup07.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup07.Name = "SectionGroup07"
        Me.SectionGroup07.Size = New System.Drawing.Size(866, 304)
        Me.SectionGroup07.Text = "Section 07"
        '
        'SectionGroup08
        '
        Me.SectionGroup08.Controls.Add(Me.SectionGroup09)
        Me.SectionGroup08.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup08.Name = "SectionGroup08"
        Me.SectionGroup08.Size = New System.Drawing.Size(850, 276)
        Me.SectionGroup08.Text = "Section 08"
        '
        'SectionGroup09
        '
        Me.SectionGroup09.Controls.Add(Me.PositionGroupBox)
        Me.SectionGroup09.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup09.Name = "SectionGroup09"
        Me.SectionGroup09.Size = New System.Drawing.Size(834, 248)
        Me.SectionGroup09.Text = "Section 09"
        '
        'PositionGroupBox
        '
        Me.PositionGroupBox.Controls.Add(Me.SectionGroup11)
        Me.PositionGroupBox.Location = New System.Drawing.Point(8, 20)
        Me.PositionGroupBox.Name = "PositionGroupBox"
        Me.PositionGroupBox.Size = New System.Drawing.Size(818, 220)
        Me.PositionGroupBox.Text = "Position"
        '
        'SectionGroup11
        '
        Me.SectionGroup11.Controls.Add(Me.SectionGroup12)
        Me.SectionGroup11.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup11.Name = "SectionGroup11"
        Me.SectionGroup11.Size = New System.Drawing.Size(802, 192)
        Me.SectionGroup11.Text = "Section 11"
        '
        'SectionGroup12
        '
        Me.SectionGroup12.Controls.Add(Me.SectionGroup13)
        Me.SectionGroup12.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup12.Name = "SectionGroup12"
        Me.SectionGroup12.Size = New System.Drawing.Size(786, 164)
        Me.SectionGroup12.Text = "Section 12"
        '
        'SectionGroup13
        '
        Me.SectionGroup13.Controls.Add(Me.SectionGroup14)
        Me.SectionGroup13.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup13.Name = "SectionGroup13"
        Me.SectionGroup13.Size = New System.Drawing.Size(770, 136)
        Me.SectionGroup13.Text = "Section 13"
        '
        'SectionGroup14
        '
        Me.SectionGroup14.Controls.Add(Me.SectionGroup15)
        Me.SectionGroup14.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup14.Name = "SectionGroup14"
        Me.SectionGroup14.Size = New System.Drawing.Size(754, 108)
        Me.SectionGroup14.Text = "Section 14"
        '
        'SectionGroup15
        '
        Me.SectionGroup15.Controls.Add(Me.StatusLabel01)
        Me.SectionGroup15.Controls.Add(Me.StatusLabel02)
        Me.SectionGroup15.Controls.Add(Me.StatusLabel03)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel01)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel02)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel03)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel04)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel05)
        Me.SectionGroup15.Controls.Add(Me.DetailLabel06)
        Me.SectionGroup15.Location = New System.Drawing.Point(8, 20)
        Me.SectionGroup15.Name = "SectionGroup15"
        Me.SectionGroup15.Size = New System.Drawing.Size(738, 80)
        Me.SectionGroup15.Text = "Section 15"
        '
        'StatusLabel01
        '
        Me.StatusLabel01.Location = New System.Drawing.Point(8, 20)
        Me.StatusLabel01.Name = "StatusLabel01"
        Me.StatusLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabel02
        '
        Me.StatusLabel02.Location = New System.Drawing.Point(154, 20)
        Me.StatusLabel02.Name = "StatusLabel02"
        Me.StatusLabel02.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabel03
        '
        Me.StatusLabel03.Location = New System.Drawing.Point(300, 20)
        Me.StatusLabel03.Name = "StatusLabel03"
        Me.StatusLabel03.Size = New System.Drawing.Size(140, 24)
        Me.StatusLabel03.Text = "Status 03"
        '
        'DetailLabel01
        '
        Me.DetailLabel01.Location = New System.Drawing.Point(446, 20)
        Me.DetailLabel01.Name = "DetailLabel01"
        Me.DetailLabel01.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel02
        '
        Me.DetailLabel02.Location = New System.Drawing.Point(592, 20)
        Me.DetailLabel02.Name = "DetailLabel02"
        Me.DetailLabel02.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel03
        '
        Me.DetailLabel03.Location = New System.Drawing.Point(8, 48)
        Me.DetailLabel03.Name = "DetailLabel03"
        Me.DetailLabel03.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel04
        '
        Me.DetailLabel04.Location = New System.Drawing.Point(154, 48)
        Me.DetailLabel04.Name = "DetailLabel04"
        Me.DetailLabel04.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel05
        '
        Me.DetailLabel05.Location = New System.Drawing.Point(300, 48)
        Me.DetailLabel05.Name = "DetailLabel05"
        Me.DetailLabel05.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel06
        '
        Me.DetailLabel06.Location = New System.Drawing.Point(446, 48)
        Me.DetailLabel06.Name = "DetailLabel06"
        Me.DetailLabel06.Size = New System.Drawing.Size(140, 24)
        '
        'DetailTab
        '
        Me.DetailTab.Controls.Add(Me.CorrelationPicker)
        Me.DetailTab.Controls.Add(Me.DetailLabel07)
        Me.DetailTab.Controls.Add(Me.DetailLabel08)
        Me.DetailTab.Controls.Add(Me.DetailLabel09)
        Me.DetailTab.Controls.Add(Me.DetailLabel10)
        Me.DetailTab.Controls.Add(Me.DetailLabel11)
        Me.DetailTab.Controls.Add(Me.DetailLabel12)
        Me.DetailTab.Controls.Add(Me.DetailLabel13)
        Me.DetailTab.Controls.Add(Me.DetailLabel14)
        Me.DetailTab.Controls.Add(Me.DetailLabel15)
        Me.DetailTab.Controls.Add(Me.DetailLabel16)
        Me.DetailTab.Controls.Add(Me.DetailLabel17)
        Me.DetailTab.Controls.Add(Me.MainTabs)
        Me.DetailTab.Location = New System.Drawing.Point(4, 22)
        Me.DetailTab.Name = "DetailTab"
        Me.DetailTab.Size = New System.Drawing.Size(778, 3146)
        Me.DetailTab.AutoScroll = True
        Me.DetailTab.Text = "Detail"
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.Location = New System.Drawing.Point(8, 8)
        Me.CorrelationPicker.Name = "CorrelationPicker"
        Me.CorrelationPicker.Size = New System.Drawing.Size(420, 300)
        '
        'DetailLabel07
        '
        Me.DetailLabel07.Location = New System.Drawing.Point(434, 8)
        Me.DetailLabel07.Name = "DetailLabel07"
        Me.DetailLabel07.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel07.Text = "Detail 07"
        '
        'DetailLabel08
        '
        Me.DetailLabel08.Location = New System.Drawing.Point(580, 8)
        Me.DetailLabel08.Name = "DetailLabel08"
        Me.DetailLabel08.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel09
        '
        Me.DetailLabel09.Location = New System.Drawing.Point(8, 312)
        Me.DetailLabel09.Name = "DetailLabel09"
        Me.DetailLabel09.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel09.Text = "Detail 09"
        '
        'DetailLabel10
        '
        Me.DetailLabel10.Location = New System.Drawing.Point(154, 312)
        Me.DetailLabel10.Name = "DetailLabel10"
        Me.DetailLabel10.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel11
        '
        Me.DetailLabel11.Location = New System.Drawing.Point(300, 312)
        Me.DetailLabel11.Name = "DetailLabel11"
        Me.DetailLabel11.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel11.Text = "Detail 11"
        '
        'DetailLabel12
        '
        Me.DetailLabel12.Location = New System.Drawing.Point(446, 312)
        Me.DetailLabel12.Name = "DetailLabel12"
        Me.DetailLabel12.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel13
        '
        Me.DetailLabel13.Location = New System.Drawing.Point(592, 312)
        Me.DetailLabel13.Name = "DetailLabel13"
        Me.DetailLabel13.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel14
        '
        Me.DetailLabel14.Location = New System.Drawing.Point(8, 340)
        Me.DetailLabel14.Name = "DetailLabel14"
        Me.DetailLabel14.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel14.Text = "Detail 14"
        '
        'DetailLabel15
        '
        Me.DetailLabel15.Location = New System.Drawing.Point(154, 340)
        Me.DetailLabel15.Name = "DetailLabel15"
        Me.DetailLabel15.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel16
        '
        Me.DetailLabel16.Location = New System.Drawing.Point(300, 340)
        Me.DetailLabel16.Name = "DetailLabel16"
        Me.DetailLabel16.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel17
        '
        Me.DetailLabel17.Location = New System.Drawing.Point(446, 340)
        Me.DetailLabel17.Name = "DetailLabel17"
        Me.DetailLabel17.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel17.Text = "Detail 17"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.FirstTab)
        Me.MainTabs.Controls.Add(Me.SecondTab)
        Me.MainTabs.Location = New System.Drawing.Point(8, 372)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.Size = New System.Drawing.Size(762, 2766)
        '
        'FirstTab
        '
        Me.FirstTab.Location = New System.Drawing.Point(4, 22)
        Me.FirstTab.Name = "FirstTab"
        Me.FirstTab.Size = New System.Drawing.Size(120, 60)
        Me.FirstTab.AutoScroll = True
        '
        'SecondTab
        '
        Me.SecondTab.Controls.Add(Me.DetailLabel18)
        Me.SecondTab.Controls.Add(Me.DetailLabel19)
        Me.SecondTab.Controls.Add(Me.DetailLabel20)
        Me.SecondTab.Controls.Add(Me.DetailLabel21)
        Me.SecondTab.Controls.Add(Me.DetailLabel22)
        Me.SecondTab.Controls.Add(Me.DetailLabel23)
        Me.SecondTab.Controls.Add(Me.DetailLabel24)
        Me.SecondTab.Controls.Add(Me.DetailLabel25)
        Me.SecondTab.Controls.Add(Me.DetailLabel26)
        Me.SecondTab.Controls.Add(Me.DetailLabel27)
        Me.SecondTab.Controls.Add(Me.DetailLabel28)
        Me.SecondTab.Controls.Add(Me.DetailLabel29)
        Me.SecondTab.Controls.Add(Me.DetailLabel30)
        Me.SecondTab.Controls.Add(Me.DetailLabel31)
        Me.SecondTab.Controls.Add(Me.DetailLabel32)
        Me.SecondTab.Controls.Add(Me.DetailLabel33)
        Me.SecondTab.Controls.Add(Me.DetailLabel34)
        Me.SecondTab.Controls.Add(Me.DetailLabel35)
        Me.SecondTab.Controls.Add(Me.DetailLabel36)
        Me.SecondTab.Controls.Add(Me.DetailLabel37)
        Me.SecondTab.Controls.Add(Me.DetailLabel38)
        Me.SecondTab.Controls.Add(Me.DetailLabel39)
        Me.SecondTab.Controls.Add(Me.DetailLabel40)
        Me.SecondTab.Controls.Add(Me.DetailLabel41)
        Me.SecondTab.Controls.Add(Me.DetailLabel42)
        Me.SecondTab.Controls.Add(Me.DetailLabel43)
        Me.SecondTab.Controls.Add(Me.DetailLabel44)
        Me.SecondTab.Controls.Add(Me.DepthNumericUpDown)
        Me.SecondTab.Controls.Add(Me.OptionsPanel)
        Me.SecondTab.Controls.Add(Me.ModGroup)
        Me.SecondTab.Controls.Add(Me.ActionPanel)
        Me.SecondTab.Controls.Add(Me.StatusPanel)
        Me.SecondTab.Controls.Add(Me.SlaveGroup)
        Me.SecondTab.Controls.Add(Me.OptionsPanel2)
        Me.SecondTab.Controls.Add(Me.ResultPanel)
        Me.SecondTab.Controls.Add(Me.DetailPanel)
        Me.SecondTab.Controls.Add(Me.HeelBlockPanel)
        Me.SecondTab.Controls.Add(Me.BaseSlabPanel)
        Me.SecondTab.Controls.Add(Me.SupportPanel)
        Me.SecondTab.Controls.Add(Me.FooterPanel)
        Me.SecondTab.Controls.Add(Me.ResultGroupBox)
        Me.SecondTab.Controls.Add(Me.PyGroupBox)
        Me.SecondTab.Controls.Add(Me.PyDetailPanel)
        Me.SecondTab.Controls.Add(Me.SpringGroup)
        Me.SecondTab.Controls.Add(Me.AdjustGroupBox)
        Me.SecondTab.Controls.Add(Me.AdjustPanel)
        Me.SecondTab.Controls.Add(Me.SpringPanel)
        Me.SecondTab.Controls.Add(Me.ElementPanel)
        Me.SecondTab.Controls.Add(Me.StiffnessPanel)
        Me.SecondTab.Controls.Add(Me.ExtraGroupBox)
        Me.SecondTab.Controls.Add(Me.BaseSlabGroup)
        Me.SecondTab.Controls.Add(Me.BaseReactionPanel2)
        Me.SecondTab.Controls.Add(Me.PileTypePanel)
        Me.SecondTab.Controls.Add(Me.ConnectionPanel)
        Me.SecondTab.Controls.Add(Me.ValuePanel)
        Me.SecondTab.Controls.Add(Me.FooterPanel2)
        Me.SecondTab.Controls.Add(Me.MseGroup)
        Me.SecondTab.Controls.Add(Me.MseFixedPanel)
        Me.SecondTab.Controls.Add(Me.MseHingePanel)
        Me.SecondTab.Controls.Add(Me.NoteGroup)
        Me.SecondTab.Location = New System.Drawing.Point(4, 22)
        Me.SecondTab.Name = "SecondTab"
        Me.SecondTab.Size = New System.Drawing.Size(754, 2736)
        Me.SecondTab.AutoScroll = True
        '
        'DetailLabel18
        '
        Me.DetailLabel18.Location = New System.Drawing.Point(8, 8)
        Me.DetailLabel18.Name = "DetailLabel18"
        Me.DetailLabel18.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel19
        '
        Me.DetailLabel19.Location = New System.Drawing.Point(154, 8)
        Me.DetailLabel19.Name = "DetailLabel19"
        Me.DetailLabel19.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel20
        '
        Me.DetailLabel20.Location = New System.Drawing.Point(300, 8)
        Me.DetailLabel20.Name = "DetailLabel20"
        Me.DetailLabel20.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel21
        '
        Me.DetailLabel21.Location = New System.Drawing.Point(446, 8)
        Me.DetailLabel21.Name = "DetailLabel21"
        Me.DetailLabel21.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel21.Text = "Detail 21"
        '
        'DetailLabel22
        '
        Me.DetailLabel22.Location = New System.Drawing.Point(592, 8)
        Me.DetailLabel22.Name = "DetailLabel22"
        Me.DetailLabel22.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel23
        '
        Me.DetailLabel23.Location = New System.Drawing.Point(8, 36)
        Me.DetailLabel23.Name = "DetailLabel23"
        Me.DetailLabel23.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel23.Text = "Detail 23"
        '
        'DetailLabel24
        '
        Me.DetailLabel24.Location = New System.Drawing.Point(154, 36)
        Me.DetailLabel24.Name = "DetailLabel24"
        Me.DetailLabel24.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel25
        '
        Me.DetailLabel25.Location = New System.Drawing.Point(300, 36)
        Me.DetailLabel25.Name = "DetailLabel25"
        Me.DetailLabel25.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel26
        '
        Me.DetailLabel26.Location = New System.Drawing.Point(446, 36)
        Me.DetailLabel26.Name = "DetailLabel26"
        Me.DetailLabel26.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel26.Text = "Detail 26"
        '
        'DetailLabel27
        '
        Me.DetailLabel27.Location = New System.Drawing.Point(592, 36)
        Me.DetailLabel27.Name = "DetailLabel27"
        Me.DetailLabel27.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel28
        '
        Me.DetailLabel28.Location = New System.Drawing.Point(8, 64)
        Me.DetailLabel28.Name = "DetailLabel28"
        Me.DetailLabel28.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel29
        '
        Me.DetailLabel29.Location = New System.Drawing.Point(154, 64)
        Me.DetailLabel29.Name = "DetailLabel29"
        Me.DetailLabel29.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel29.Text = "Detail 29"
        '
        'DetailLabel30
        '
        Me.DetailLabel30.Location = New System.Drawing.Point(300, 64)
        Me.DetailLabel30.Name = "DetailLabel30"
        Me.DetailLabel30.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel31
        '
        Me.DetailLabel31.Location = New System.Drawing.Point(446, 64)
        Me.DetailLabel31.Name = "DetailLabel31"
        Me.DetailLabel31.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel32
        '
        Me.DetailLabel32.Location = New System.Drawing.Point(592, 64)
        Me.DetailLabel32.Name = "DetailLabel32"
        Me.DetailLabel32.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel33
        '
        Me.DetailLabel33.Location = New System.Drawing.Point(8, 92)
        Me.DetailLabel33.Name = "DetailLabel33"
        Me.DetailLabel33.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel33.Text = "Detail 33"
        '
        'DetailLabel34
        '
        Me.DetailLabel34.Location = New System.Drawing.Point(154, 92)
        Me.DetailLabel34.Name = "DetailLabel34"
        Me.DetailLabel34.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel35
        '
        Me.DetailLabel35.Location = New System.Drawing.Point(300, 92)
        Me.DetailLabel35.Name = "DetailLabel35"
        Me.DetailLabel35.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel35.Text = "Detail 35"
        '
        'DetailLabel36
        '
        Me.DetailLabel36.Location = New System.Drawing.Point(446, 92)
        Me.DetailLabel36.Name = "DetailLabel36"
        Me.DetailLabel36.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel37
        '
        Me.DetailLabel37.Location = New System.Drawing.Point(592, 92)
        Me.DetailLabel37.Name = "DetailLabel37"
        Me.DetailLabel37.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel38
        '
        Me.DetailLabel38.Location = New System.Drawing.Point(8, 120)
        Me.DetailLabel38.Name = "DetailLabel38"
        Me.DetailLabel38.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel39
        '
        Me.DetailLabel39.Location = New System.Drawing.Point(154, 120)
        Me.DetailLabel39.Name = "DetailLabel39"
        Me.DetailLabel39.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel39.Text = "Detail 39"
        '
        'DetailLabel40
        '
        Me.DetailLabel40.Location = New System.Drawing.Point(300, 120)
        Me.DetailLabel40.Name = "DetailLabel40"
        Me.DetailLabel40.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel41
        '
        Me.DetailLabel41.Location = New System.Drawing.Point(446, 120)
        Me.DetailLabel41.Name = "DetailLabel41"
        Me.DetailLabel41.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel41.Text = "Detail 41"
        '
        'DetailLabel42
        '
        Me.DetailLabel42.Location = New System.Drawing.Point(592, 120)
        Me.DetailLabel42.Name = "DetailLabel42"
        Me.DetailLabel42.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel43
        '
        Me.DetailLabel43.Location = New System.Drawing.Point(8, 148)
        Me.DetailLabel43.Name = "DetailLabel43"
        Me.DetailLabel43.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel44
        '
        Me.DetailLabel44.Location = New System.Drawing.Point(154, 148)
        Me.DetailLabel44.Name = "DetailLabel44"
        Me.DetailLabel44.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel44.Text = "Detail 44"
        '
        'DepthNumericUpDown
        '
        Me.DepthNumericUpDown.Location = New System.Drawing.Point(300, 148)
        Me.DepthNumericUpDown.Name = "DepthNumericUpDown"
        Me.DepthNumericUpDown.Size = New System.Drawing.Size(140, 24)
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.DetailLabel45)
        Me.OptionsPanel.Controls.Add(Me.DetailLabel46)
        Me.OptionsPanel.Controls.Add(Me.DetailLabel47)
        Me.OptionsPanel.Location = New System.Drawing.Point(8, 180)
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(446, 60)
        '
        'DetailLabel45
        '
        Me.DetailLabel45.Location = New System.Drawing.Point(8, 8)
        Me.DetailLabel45.Name = "DetailLabel45"
        Me.DetailLabel45.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel45.Text = "Detail 45"
        '
        'DetailLabel46
        '
        Me.DetailLabel46.Location = New System.Drawing.Point(154, 8)
        Me.DetailLabel46.Name = "DetailLabel46"
        Me.DetailLabel46.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel47
        '
        Me.DetailLabel47.Location = New System.Drawing.Point(300, 8)
        Me.DetailLabel47.Name = "DetailLabel47"
        Me.DetailLabel47.Size = New System.Drawing.Size(140, 24)
        '
        'ModGroup
        '
        Me.ModGroup.Controls.Add(Me.NameTextBox)
        Me.ModGroup.Controls.Add(Me.DetailLabel48)
        Me.ModGroup.Controls.Add(Me.ModeDropDown)
        Me.ModGroup.Controls.Add(Me.PinButton)
        Me.ModGroup.Controls.Add(Me.FixButton)
        Me.ModGroup.Location = New System.Drawing.Point(8, 248)
        Me.ModGroup.Name = "ModGroup"
        Me.ModGroup.Size = New System.Drawing.Size(738, 60)
        Me.ModGroup.Text = "Mod"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(8, 20)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel48
        '
        Me.DetailLabel48.Location = New System.Drawing.Point(154, 20)
        Me.DetailLabel48.Name = "DetailLabel48"
        Me.DetailLabel48.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel48.Text = "Detail 48"
        '
        'ModeDropDown
        '
        Me.ModeDropDown.Location = New System.Drawing.Point(300, 20)
        Me.ModeDropDown.Name = "ModeDropDown"
        Me.ModeDropDown.Size = New System.Drawing.Size(140, 24)
        Me.ModeDropDown.Text = "Mode Drop Down"
        '
        'PinMenu
        '
        Me.PinMenu.Name = "PinMenu"
        '
        'PinButton
        '
        Me.PinButton.Location = New System.Drawing.Point(446, 20)
        Me.PinButton.Name = "PinButton"
        Me.PinButton.Size = New System.Drawing.Size(140, 24)
        Me.PinButton.Text = "Pin"
        '
        'FixButton
        '
        Me.FixButton.Location = New System.Drawing.Point(592, 20)
        Me.FixButton.Name = "FixButton"
        Me.FixButton.Size = New System.Drawing.Size(140, 24)
        Me.FixButton.Text = "Fix"
        '
        'ActionPanel
        '
        Me.ActionPanel.Location = New System.Drawing.Point(8, 316)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(120, 60)
        '
        'StatusPanel
        '
        Me.StatusPanel.Controls.Add(Me.ConcreteCodeLabel)
        Me.StatusPanel.Controls.Add(Me.PinCheckBox)
        Me.StatusPanel.Location = New System.Drawing.Point(8, 384)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(300, 60)
        '
        'ConcreteCodeLabel
        '
        Me.ConcreteCodeLabel.Location = New System.Drawing.Point(8, 8)
        Me.ConcreteCodeLabel.Name = "ConcreteCodeLabel"
        Me.ConcreteCodeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ConcreteCodeLabel.Text = "Concrete Code"
        '
        'PinCheckBox
        '
        Me.PinCheckBox.Location = New System.Drawing.Point(154, 8)
        Me.PinCheckBox.Name = "PinCheckBox"
        Me.PinCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.PinCheckBox.Text = "Pin"
        '
        'SlaveGroup
        '
        Me.SlaveGroup.Controls.Add(Me.SlaveDropDown)
        Me.SlaveGroup.Controls.Add(Me.SlaveCheckBox)
        Me.SlaveGroup.Controls.Add(Me.ConfirmButton)
        Me.SlaveGroup.Controls.Add(Me.CloseButton)
        Me.SlaveGroup.Controls.Add(Me.DetailLabel50)
        Me.SlaveGroup.Controls.Add(Me.DetailLabel51)
        Me.SlaveGroup.Controls.Add(Me.DetailLabel52)
        Me.SlaveGroup.Controls.Add(Me.ModGrid)
        Me.SlaveGroup.Controls.Add(Me.ChangeTypeCheckBox)
        Me.SlaveGroup.Controls.Add(Me.ChangeTypeComboBox)
        Me.SlaveGroup.Controls.Add(Me.ChangeTypeLabel)
        Me.SlaveGroup.Controls.Add(Me.ChangeTypeInfoLabel)
        Me.SlaveGroup.Controls.Add(Me.ChangeTypeNoteLabel)
        Me.SlaveGroup.Controls.Add(Me.OkButton)
        Me.SlaveGroup.Controls.Add(Me.CancelButton)
        Me.SlaveGroup.Controls.Add(Me.FirstOptionCheckBox)
        Me.SlaveGroup.Location = New System.Drawing.Point(8, 452)
        Me.SlaveGroup.Name = "SlaveGroup"
        Me.SlaveGroup.Size = New System.Drawing.Size(738, 272)
        Me.SlaveGroup.Text = "Slave"
        '
        'SlaveDropDown
        '
        Me.SlaveDropDown.Location = New System.Drawing.Point(8, 20)
        Me.SlaveDropDown.Name = "SlaveDropDown"
        Me.SlaveDropDown.Size = New System.Drawing.Size(140, 24)
        Me.SlaveDropDown.Text = "Slave Drop Down"
        '
        'SlaveCheckBox
        '
        Me.SlaveCheckBox.Location = New System.Drawing.Point(154, 20)
        Me.SlaveCheckBox.Name = "SlaveCheckBox"
        Me.SlaveCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.SlaveCheckBox.Text = "Slave"
        '
        'SlaveMenu
        '
        Me.SlaveMenu.Name = "SlaveMenu"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(300, 20)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(140, 24)
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(446, 20)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel50
        '
        Me.DetailLabel50.Location = New System.Drawing.Point(592, 20)
        Me.DetailLabel50.Name = "DetailLabel50"
        Me.DetailLabel50.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel51
        '
        Me.DetailLabel51.Location = New System.Drawing.Point(8, 48)
        Me.DetailLabel51.Name = "DetailLabel51"
        Me.DetailLabel51.Size = New System.Drawing.Size(140, 24)
        '
        'DetailLabel52
        '
        Me.DetailLabel52.Location = New System.Drawing.Point(154, 48)
        Me.DetailLabel52.Name = "DetailLabel52"
        Me.DetailLabel52.Size = New System.Drawing.Size(140, 24)
        Me.DetailLabel52.Text = "Detail 52"
        '
        'ModGrid
        '
        Me.ModGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ModGridColumn, Me.FirstGridColumn, Me.SecondGridColumn, Me.ThirdGridColumn})
        Me.ModGrid.Location = New System.Drawing.Point(300, 48)
        Me.ModGrid.Name = "ModGrid"
        Me.ModGrid.Size = New System.Drawing.Size(420, 160)
        '
        'ModGridColumn
        '
        Me.ModGridColumn.Name = "ModGridColumn"
        Me.ModGridColumn.HeaderText = "Mod Grid Column"
        '
        'FirstGridColumn
        '
        Me.FirstGridColumn.Name = "FirstGridColumn"
        Me.FirstGridColumn.HeaderText = "First Grid Column"
        '
        'SecondGridColumn
        '
        Me.SecondGridColumn.Name = "SecondGridColumn"
        Me.SecondGridColumn.HeaderText = "Second Grid Column"
        '
        'ThirdGridColumn
        '
        Me.ThirdGridColumn.Name = "ThirdGridColumn"
        Me.ThirdGridColumn.HeaderText = "Third Grid Column"
        '
        'ChangeTypeCheckBox
        '
        Me.ChangeTypeCheckBox.Location = New System.Drawing.Point(8, 212)
        Me.ChangeTypeCheckBox.Name = "ChangeTypeCheckBox"
        Me.ChangeTypeCheckBox.Size = New System.Drawing.Size(140, 24)
        '
        'ChangeTypeComboBox
        '
        Me.ChangeTypeComboBox.Location = New System.Drawing.Point(154, 212)
        Me.ChangeTypeComboBox.Name = "ChangeTypeComboBox"
        Me.ChangeTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ChangeTypeLabel
        '
        Me.ChangeTypeLabel.Location = New System.Drawing.Point(300, 212)
        Me.ChangeTypeLabel.Name = "ChangeTypeLabel"
        Me.ChangeTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ChangeTypeLabel.Text = "Change Type"
        '
        'ChangeTypeInfoLabel
        '
        Me.ChangeTypeInfoLabel.Location = New System.Drawing.Point(446, 212)
        Me.ChangeTypeInfoLabel.Name = "ChangeTypeInfoLabel"
        Me.ChangeTypeInfoLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ChangeTypeNoteLabel
        '
        Me.ChangeTypeNoteLabel.Location = New System.Drawing.Point(592, 212)
        Me.ChangeTypeNoteLabel.Name = "ChangeTypeNoteLabel"
        Me.ChangeTypeNoteLabel.Size = New System.Drawing.Size(140, 24)
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(8, 240)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        Me.OkButton.Text = "Ok"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(154, 240)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'FirstOptionCheckBox
        '
        Me.FirstOptionCheckBox.Location = New System.Drawing.Point(300, 240)
        Me.FirstOptionCheckBox.Name = "FirstOptionCheckBox"
        Me.FirstOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        '
        'OptionsPanel2
        '
        Me.OptionsPanel2.Controls.Add(Me.SecondaryComboBox)
        Me.OptionsPanel2.Controls.Add(Me.SecondaryLabel)
        Me.OptionsPanel2.Location = New System.Drawing.Point(8, 732)
        Me.OptionsPanel2.Name = "OptionsPanel2"
        Me.OptionsPanel2.Size = New System.Drawing.Size(300, 60)
        '
        'SecondaryComboBox
        '
        Me.SecondaryComboBox.Location = New System.Drawing.Point(8, 8)
        Me.SecondaryComboBox.Name = "SecondaryComboBox"
        Me.SecondaryComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'SecondaryLabel
        '
        Me.SecondaryLabel.Location = New System.Drawing.Point(154, 8)
        Me.SecondaryLabel.Name = "SecondaryLabel"
        Me.SecondaryLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ResultPanel
        '
        Me.ResultPanel.Location = New System.Drawing.Point(8, 800)
        Me.ResultPanel.Name = "ResultPanel"
        Me.ResultPanel.Size = New System.Drawing.Size(120, 60)
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.ConnectToHeelBlockCheckBox)
        Me.DetailPanel.Controls.Add(Me.HeelBlockComboBox)
        Me.DetailPanel.Location = New System.Drawing.Point(8, 868)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(300, 60)
        '
        'ConnectToHeelBlockCheckBox
        '
        Me.ConnectToHeelBlockCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.ConnectToHeelBlockCheckBox.Name = "ConnectToHeelBlockCheckBox"
        Me.ConnectToHeelBlockCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ConnectToHeelBlockCheckBox.Text = "Connect To Heel Block"
        '
        'HeelBlockComboBox
        '
        Me.HeelBlockComboBox.Location = New System.Drawing.Point(154, 8)
        Me.HeelBlockComboBox.Name = "HeelBlockComboBox"
        Me.HeelBlockComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'HeelBlockPanel
        '
        Me.HeelBlockPanel.Controls.Add(Me.HeelBlockLabel)
        Me.HeelBlockPanel.Controls.Add(Me.HeelBlockInfoLabel)
        Me.HeelBlockPanel.Controls.Add(Me.HeelBlockNoteLabel)
        Me.HeelBlockPanel.Controls.Add(Me.ActionButton)
        Me.HeelBlockPanel.Controls.Add(Me.ShowCalcsButton)
        Me.HeelBlockPanel.Controls.Add(Me.ModeSelector)
        Me.HeelBlockPanel.Controls.Add(Me.IsHelicalCheckBox)
        Me.HeelBlockPanel.Controls.Add(Me.IsHelicalLabel)
        Me.HeelBlockPanel.Controls.Add(Me.TreatAsBaseSlabCheck)
        Me.HeelBlockPanel.Location = New System.Drawing.Point(8, 936)
        Me.HeelBlockPanel.Name = "HeelBlockPanel"
        Me.HeelBlockPanel.Size = New System.Drawing.Size(738, 68)
        '
        'HeelBlockLabel
        '
        Me.HeelBlockLabel.Location = New System.Drawing.Point(8, 8)
        Me.HeelBlockLabel.Name = "HeelBlockLabel"
        Me.HeelBlockLabel.Size = New System.Drawing.Size(140, 24)
        '
        'HeelBlockInfoLabel
        '
        Me.HeelBlockInfoLabel.Location = New System.Drawing.Point(154, 8)
        Me.HeelBlockInfoLabel.Name = "HeelBlockInfoLabel"
        Me.HeelBlockInfoLabel.Size = New System.Drawing.Size(140, 24)
        '
        'HeelBlockNoteLabel
        '
        Me.HeelBlockNoteLabel.Location = New System.Drawing.Point(300, 8)
        Me.HeelBlockNoteLabel.Name = "HeelBlockNoteLabel"
        Me.HeelBlockNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeelBlockNoteLabel.Text = "Heel Block Note"
        '
        'ActionButton
        '
        Me.ActionButton.Location = New System.Drawing.Point(446, 8)
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.Size = New System.Drawing.Size(140, 24)
        Me.ActionButton.Text = "Action"
        '
        'RightClickMenu
        '
        Me.RightClickMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrimaryMenuItem, Me.Right0DegAltMenuItem})
        Me.RightClickMenu.Name = "RightClickMenu"
        '
        'PrimaryMenuItem
        '
        Me.PrimaryMenuItem.Name = "PrimaryMenuItem"
        '
        'Right0DegAltMenuItem
        '
        Me.Right0DegAltMenuItem.Name = "Right0DegAltMenuItem"
        '
        'ShowCalcsButton
        '
        Me.ShowCalcsButton.Location = New System.Drawing.Point(592, 8)
        Me.ShowCalcsButton.Name = "ShowCalcsButton"
        Me.ShowCalcsButton.Size = New System.Drawing.Size(140, 24)
        Me.ShowCalcsButton.Text = "Show Calcs"
        '
        'ModeSelector
        '
        Me.ModeSelector.Location = New System.Drawing.Point(8, 36)
        Me.ModeSelector.Name = "ModeSelector"
        Me.ModeSelector.Size = New System.Drawing.Size(140, 24)
        '
        'IsHelicalCheckBox
        '
        Me.IsHelicalCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.IsHelicalCheckBox.Name = "IsHelicalCheckBox"
        Me.IsHelicalCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.IsHelicalCheckBox.Text = "Is Helical"
        '
        'IsHelicalLabel
        '
        Me.IsHelicalLabel.Location = New System.Drawing.Point(300, 36)
        Me.IsHelicalLabel.Name = "IsHelicalLabel"
        Me.IsHelicalLabel.Size = New System.Drawing.Size(140, 24)
        Me.IsHelicalLabel.Text = "Is Helical"
        '
        'TreatAsBaseSlabCheck
        '
        Me.TreatAsBaseSlabCheck.Location = New System.Drawing.Point(446, 36)
        Me.TreatAsBaseSlabCheck.Name = "TreatAsBaseSlabCheck"
        Me.TreatAsBaseSlabCheck.Size = New System.Drawing.Size(140, 24)
        Me.TreatAsBaseSlabCheck.Text = "Treat As Base Slab"
        '
        'BaseSlabPanel
        '
        Me.BaseSlabPanel.Location = New System.Drawing.Point(8, 1012)
        Me.BaseSlabPanel.Name = "BaseSlabPanel"
        Me.BaseSlabPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SupportPanel
        '
        Me.SupportPanel.Location = New System.Drawing.Point(8, 1080)
        Me.SupportPanel.Name = "SupportPanel"
        Me.SupportPanel.Size = New System.Drawing.Size(120, 60)
        '
        'FooterPanel
        '
        Me.FooterPanel.Location = New System.Drawing.Point(8, 1148)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(120, 60)
        '
        'ResultGroupBox
        '
        Me.ResultGroupBox.Controls.Add(Me.SecondaryPyCheck)
        Me.ResultGroupBox.Controls.Add(Me.SecondaryPyComboBox)
        Me.ResultGroupBox.Location = New System.Drawing.Point(8, 1216)
        Me.ResultGroupBox.Name = "ResultGroupBox"
        Me.ResultGroupBox.Size = New System.Drawing.Size(300, 60)
        Me.ResultGroupBox.Text = "Result"
        '
        'SecondaryPyCheck
        '
        Me.SecondaryPyCheck.Location = New System.Drawing.Point(8, 20)
        Me.SecondaryPyCheck.Name = "SecondaryPyCheck"
        Me.SecondaryPyCheck.Size = New System.Drawing.Size(140, 24)
        Me.SecondaryPyCheck.Text = "Secondary Py"
        '
        'SecondaryPyComboBox
        '
        Me.SecondaryPyComboBox.Location = New System.Drawing.Point(154, 20)
        Me.SecondaryPyComboBox.Name = "SecondaryPyComboBox"
        Me.SecondaryPyComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'PyGroupBox
        '
        Me.PyGroupBox.Controls.Add(Me.PyPanel)
        Me.PyGroupBox.Location = New System.Drawing.Point(8, 1284)
        Me.PyGroupBox.Name = "PyGroupBox"
        Me.PyGroupBox.Size = New System.Drawing.Size(170, 88)
        Me.PyGroupBox.Text = "Py"
        '
        'PyPanel
        '
        Me.PyPanel.Controls.Add(Me.ActiveLabel)
        Me.PyPanel.Location = New System.Drawing.Point(8, 20)
        Me.PyPanel.Name = "PyPanel"
        Me.PyPanel.Size = New System.Drawing.Size(154, 60)
        '
        'ActiveLabel
        '
        Me.ActiveLabel.Location = New System.Drawing.Point(8, 8)
        Me.ActiveLabel.Name = "ActiveLabel"
        Me.ActiveLabel.Size = New System.Drawing.Size(140, 24)
        Me.ActiveLabel.Text = "Active"
        '
        'PyDetailPanel
        '
        Me.PyDetailPanel.Location = New System.Drawing.Point(8, 1380)
        Me.PyDetailPanel.Name = "PyDetailPanel"
        Me.PyDetailPanel.Size = New System.Drawing.Size(120, 60)
        '
        'SpringGroup
        '
        Me.SpringGroup.Controls.Add(Me.StiffnessLabel)
        Me.SpringGroup.Controls.Add(Me.StiffnessValueLabel)
        Me.SpringGroup.Controls.Add(Me.StiffnessUnitLabel)
        Me.SpringGroup.Controls.Add(Me.StiffnessTextBox)
        Me.SpringGroup.Controls.Add(Me.StiffnessNoteLabel)
        Me.SpringGroup.Controls.Add(Me.StiffnessNoteTextBox)
        Me.SpringGroup.Location = New System.Drawing.Point(8, 1448)
        Me.SpringGroup.Name = "SpringGroup"
        Me.SpringGroup.Size = New System.Drawing.Size(738, 80)
        Me.SpringGroup.Text = "Spring"
        '
        'StiffnessLabel
        '
        Me.StiffnessLabel.Location = New System.Drawing.Point(8, 20)
        Me.StiffnessLabel.Name = "StiffnessLabel"
        Me.StiffnessLabel.Size = New System.Drawing.Size(140, 24)
        '
        'StiffnessValueLabel
        '
        Me.StiffnessValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.StiffnessValueLabel.Name = "StiffnessValueLabel"
        Me.StiffnessValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'StiffnessUnitLabel
        '
        Me.StiffnessUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.StiffnessUnitLabel.Name = "StiffnessUnitLabel"
        Me.StiffnessUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.StiffnessUnitLabel.Text = "Stiffness Unit"
        '
        'StiffnessTextBox
        '
        Me.StiffnessTextBox.Location = New System.Drawing.Point(446, 20)
        Me.StiffnessTextBox.Name = "StiffnessTextBox"
        Me.StiffnessTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'StiffnessNoteLabel
        '
        Me.StiffnessNoteLabel.Location = New System.Drawing.Point(592, 20)
        Me.StiffnessNoteLabel.Name = "StiffnessNoteLabel"
        Me.StiffnessNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.StiffnessNoteLabel.Text = "Stiffness Note"
        '
        'StiffnessNoteTextBox
        '
        Me.StiffnessNoteTextBox.Location = New System.Drawing.Point(8, 48)
        Me.StiffnessNoteTextBox.Name = "StiffnessNoteTextBox"
        Me.StiffnessNoteTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'AdjustGroupBox
        '
        Me.AdjustGroupBox.Controls.Add(Me.AdjustLabel)
        Me.AdjustGroupBox.Controls.Add(Me.AdjustValueLabel)
        Me.AdjustGroupBox.Controls.Add(Me.AdjustTextBox)
        Me.AdjustGroupBox.Controls.Add(Me.AdjustUnitLabel)
        Me.AdjustGroupBox.Controls.Add(Me.AdjustNoteLabel)
        Me.AdjustGroupBox.Controls.Add(Me.AdjustNoteTextBox)
        Me.AdjustGroupBox.Location = New System.Drawing.Point(8, 1536)
        Me.AdjustGroupBox.Name = "AdjustGroupBox"
        Me.AdjustGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.AdjustGroupBox.Text = "Adjust"
        '
        'AdjustLabel
        '
        Me.AdjustLabel.Location = New System.Drawing.Point(8, 20)
        Me.AdjustLabel.Name = "AdjustLabel"
        Me.AdjustLabel.Size = New System.Drawing.Size(140, 24)
        '
        'AdjustValueLabel
        '
        Me.AdjustValueLabel.Location = New System.Drawing.Point(154, 20)
        Me.AdjustValueLabel.Name = "AdjustValueLabel"
        Me.AdjustValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.AdjustValueLabel.Text = "Adjust Value"
        '
        'AdjustTextBox
        '
        Me.AdjustTextBox.Location = New System.Drawing.Point(300, 20)
        Me.AdjustTextBox.Name = "AdjustTextBox"
        Me.AdjustTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'AdjustUnitLabel
        '
        Me.AdjustUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.AdjustUnitLabel.Name = "AdjustUnitLabel"
        Me.AdjustUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.AdjustUnitLabel.Text = "Adjust Unit"
        '
        'AdjustNoteLabel
        '
        Me.AdjustNoteLabel.Location = New System.Drawing.Point(592, 20)
        Me.AdjustNoteLabel.Name = "AdjustNoteLabel"
        Me.AdjustNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.AdjustNoteLabel.Text = "Adjust Note"
        '
        'AdjustNoteTextBox
        '
        Me.AdjustNoteTextBox.Location = New System.Drawing.Point(8, 48)
        Me.AdjustNoteTextBox.Name = "AdjustNoteTextBox"
        Me.AdjustNoteTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'AdjustPanel
        '
        Me.AdjustPanel.Controls.Add(Me.AdjustInfoLabel)
        Me.AdjustPanel.Controls.Add(Me.AdjustStiffnessCheck)
        Me.AdjustPanel.Location = New System.Drawing.Point(8, 1624)
        Me.AdjustPanel.Name = "AdjustPanel"
        Me.AdjustPanel.Size = New System.Drawing.Size(300, 60)
        '
        'AdjustInfoLabel
        '
        Me.AdjustInfoLabel.Location = New System.Drawing.Point(8, 8)
        Me.AdjustInfoLabel.Name = "AdjustInfoLabel"
        Me.AdjustInfoLabel.Size = New System.Drawing.Size(140, 24)
        Me.AdjustInfoLabel.Text = "Adjust Info"
        '
        'AdjustStiffnessCheck
        '
        Me.AdjustStiffnessCheck.Location = New System.Drawing.Point(154, 8)
        Me.AdjustStiffnessCheck.Name = "AdjustStiffnessCheck"
        Me.AdjustStiffnessCheck.Size = New System.Drawing.Size(140, 24)
        Me.AdjustStiffnessCheck.Text = "Adjust Stiffness"
        '
        'SpringPanel
        '
        Me.SpringPanel.Location = New System.Drawing.Point(8, 1692)
        Me.SpringPanel.Name = "SpringPanel"
        Me.SpringPanel.Size = New System.Drawing.Size(120, 60)
        '
        'ElementPanel
        '
        Me.ElementPanel.Location = New System.Drawing.Point(8, 1760)
        Me.ElementPanel.Name = "ElementPanel"
        Me.ElementPanel.Size = New System.Drawing.Size(120, 60)
        '
        'StiffnessPanel
        '
        Me.StiffnessPanel.Controls.Add(Me.UpperLabel)
        Me.StiffnessPanel.Controls.Add(Me.MiddleLabel)
        Me.StiffnessPanel.Controls.Add(Me.MiddleTextBox)
        Me.StiffnessPanel.Location = New System.Drawing.Point(8, 1828)
        Me.StiffnessPanel.Name = "StiffnessPanel"
        Me.StiffnessPanel.Size = New System.Drawing.Size(446, 60)
        '
        'UpperLabel
        '
        Me.UpperLabel.Location = New System.Drawing.Point(8, 8)
        Me.UpperLabel.Name = "UpperLabel"
        Me.UpperLabel.Size = New System.Drawing.Size(140, 24)
        Me.UpperLabel.Text = "Upper"
        '
        'MiddleLabel
        '
        Me.MiddleLabel.Location = New System.Drawing.Point(154, 8)
        Me.MiddleLabel.Name = "MiddleLabel"
        Me.MiddleLabel.Size = New System.Drawing.Size(140, 24)
        Me.MiddleLabel.Text = "Middle"
        '
        'MiddleTextBox
        '
        Me.MiddleTextBox.Location = New System.Drawing.Point(300, 8)
        Me.MiddleTextBox.Name = "MiddleTextBox"
        Me.MiddleTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExtraGroupBox
        '
        Me.ExtraGroupBox.Controls.Add(Me.ExtraPanel)
        Me.ExtraGroupBox.Location = New System.Drawing.Point(8, 1896)
        Me.ExtraGroupBox.Name = "ExtraGroupBox"
        Me.ExtraGroupBox.Size = New System.Drawing.Size(608, 88)
        Me.ExtraGroupBox.Text = "Extra"
        '
        'ExtraPanel
        '
        Me.ExtraPanel.Controls.Add(Me.ExtraComboBox)
        Me.ExtraPanel.Controls.Add(Me.ExtraLabel)
        Me.ExtraPanel.Controls.Add(Me.ShareLoadCheck)
        Me.ExtraPanel.Controls.Add(Me.SectionTypeCombo)
        Me.ExtraPanel.Location = New System.Drawing.Point(8, 20)
        Me.ExtraPanel.Name = "ExtraPanel"
        Me.ExtraPanel.Size = New System.Drawing.Size(592, 60)
        '
        'ExtraComboBox
        '
        Me.ExtraComboBox.Location = New System.Drawing.Point(8, 8)
        Me.ExtraComboBox.Name = "ExtraComboBox"
        Me.ExtraComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExtraLabel
        '
        Me.ExtraLabel.Location = New System.Drawing.Point(154, 8)
        Me.ExtraLabel.Name = "ExtraLabel"
        Me.ExtraLabel.Size = New System.Drawing.Size(140, 24)
        Me.ExtraLabel.Text = "Extra"
        '
        'ShareLoadCheck
        '
        Me.ShareLoadCheck.Location = New System.Drawing.Point(300, 8)
        Me.ShareLoadCheck.Name = "ShareLoadCheck"
        Me.ShareLoadCheck.Size = New System.Drawing.Size(140, 24)
        Me.ShareLoadCheck.Text = "Share Load"
        '
        'SectionTypeCombo
        '
        Me.SectionTypeCombo.Location = New System.Drawing.Point(446, 8)
        Me.SectionTypeCombo.Name = "SectionTypeCombo"
        Me.SectionTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'BaseSlabGroup
        '
        Me.BaseSlabGroup.Controls.Add(Me.BaseReactionPanel)
        Me.BaseSlabGroup.Location = New System.Drawing.Point(8, 1992)
        Me.BaseSlabGroup.Name = "BaseSlabGroup"
        Me.BaseSlabGroup.Size = New System.Drawing.Size(608, 88)
        Me.BaseSlabGroup.Text = "Base Slab"
        '
        'BaseReactionPanel
        '
        Me.BaseReactionPanel.Controls.Add(Me.NameTextBox2)
        Me.BaseReactionPanel.Controls.Add(Me.NameLabel)
        Me.BaseReactionPanel.Controls.Add(Me.ProjectInfoLabel)
        Me.BaseReactionPanel.Controls.Add(Me.BaseReactionCombo)
        Me.BaseReactionPanel.Location = New System.Drawing.Point(8, 20)
        Me.BaseReactionPanel.Name = "BaseReactionPanel"
        Me.BaseReactionPanel.Size = New System.Drawing.Size(592, 60)
        '
        'NameTextBox2
        '
        Me.NameTextBox2.Location = New System.Drawing.Point(8, 8)
        Me.NameTextBox2.Name = "NameTextBox2"
        Me.NameTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(154, 8)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(140, 24)
        Me.NameLabel.Text = "Name"
        '
        'ProjectInfoLabel
        '
        Me.ProjectInfoLabel.Location = New System.Drawing.Point(300, 8)
        Me.ProjectInfoLabel.Name = "ProjectInfoLabel"
        Me.ProjectInfoLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BaseReactionCombo
        '
        Me.BaseReactionCombo.Location = New System.Drawing.Point(446, 8)
        Me.BaseReactionCombo.Name = "BaseReactionCombo"
        Me.BaseReactionCombo.Size = New System.Drawing.Size(140, 24)
        '
        'BaseReactionPanel2
        '
        Me.BaseReactionPanel2.Location = New System.Drawing.Point(8, 2088)
        Me.BaseReactionPanel2.Name = "BaseReactionPanel2"
        Me.BaseReactionPanel2.Size = New System.Drawing.Size(120, 60)
        '
        'PileTypePanel
        '
        Me.PileTypePanel.Controls.Add(Me.ReactionCheckBox)
        Me.PileTypePanel.Controls.Add(Me.ReactionTypeCombo)
        Me.PileTypePanel.Controls.Add(Me.ReactionTypeLabel)
        Me.PileTypePanel.Controls.Add(Me.PileTypeCombo)
        Me.PileTypePanel.Controls.Add(Me.PileTypeLabel)
        Me.PileTypePanel.Controls.Add(Me.PileCheckBox)
        Me.PileTypePanel.Controls.Add(Me.PileOptionCheckBox)
        Me.PileTypePanel.Location = New System.Drawing.Point(8, 2156)
        Me.PileTypePanel.Name = "PileTypePanel"
        Me.PileTypePanel.Size = New System.Drawing.Size(738, 68)
        '
        'ReactionCheckBox
        '
        Me.ReactionCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.ReactionCheckBox.Name = "ReactionCheckBox"
        Me.ReactionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ReactionCheckBox.Text = "Reaction"
        '
        'ReactionTypeCombo
        '
        Me.ReactionTypeCombo.Location = New System.Drawing.Point(154, 8)
        Me.ReactionTypeCombo.Name = "ReactionTypeCombo"
        Me.ReactionTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'ReactionTypeLabel
        '
        Me.ReactionTypeLabel.Location = New System.Drawing.Point(300, 8)
        Me.ReactionTypeLabel.Name = "ReactionTypeLabel"
        Me.ReactionTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.ReactionTypeLabel.Text = "Reaction Type"
        '
        'PileTypeCombo
        '
        Me.PileTypeCombo.Location = New System.Drawing.Point(446, 8)
        Me.PileTypeCombo.Name = "PileTypeCombo"
        Me.PileTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'PileTypeLabel
        '
        Me.PileTypeLabel.Location = New System.Drawing.Point(592, 8)
        Me.PileTypeLabel.Name = "PileTypeLabel"
        Me.PileTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.PileTypeLabel.Text = "Pile Type"
        '
        'PileCheckBox
        '
        Me.PileCheckBox.Location = New System.Drawing.Point(8, 36)
        Me.PileCheckBox.Name = "PileCheckBox"
        Me.PileCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.PileCheckBox.Text = "Pile"
        '
        'PileOptionCheckBox
        '
        Me.PileOptionCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.PileOptionCheckBox.Name = "PileOptionCheckBox"
        Me.PileOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.PileOptionCheckBox.Text = "Pile Option"
        '
        'ConnectionPanel
        '
        Me.ConnectionPanel.Controls.Add(Me.PileOptionLabel)
        Me.ConnectionPanel.Controls.Add(Me.PileTextBox)
        Me.ConnectionPanel.Controls.Add(Me.PileValueLabel)
        Me.ConnectionPanel.Location = New System.Drawing.Point(8, 2232)
        Me.ConnectionPanel.Name = "ConnectionPanel"
        Me.ConnectionPanel.Size = New System.Drawing.Size(446, 60)
        '
        'PileOptionLabel
        '
        Me.PileOptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.PileOptionLabel.Name = "PileOptionLabel"
        Me.PileOptionLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PileTextBox
        '
        Me.PileTextBox.Location = New System.Drawing.Point(154, 8)
        Me.PileTextBox.Name = "PileTextBox"
        Me.PileTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PileValueLabel
        '
        Me.PileValueLabel.Location = New System.Drawing.Point(300, 8)
        Me.PileValueLabel.Name = "PileValueLabel"
        Me.PileValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.PileValueLabel.Text = "Pile Value"
        '
        'ValuePanel
        '
        Me.ValuePanel.Controls.Add(Me.ValueLabel)
        Me.ValuePanel.Controls.Add(Me.UnitLabel)
        Me.ValuePanel.Controls.Add(Me.NoteLabel)
        Me.ValuePanel.Location = New System.Drawing.Point(8, 2300)
        Me.ValuePanel.Name = "ValuePanel"
        Me.ValuePanel.Size = New System.Drawing.Size(446, 60)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(8, 8)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.ValueLabel.Text = "Value"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(154, 8)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(300, 8)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(140, 24)
        '
        'PageSetupDialog
        '
        '
        'FooterPanel2
        '
        Me.FooterPanel2.Controls.Add(Me.FooterLabel)
        Me.FooterPanel2.Controls.Add(Me.FooterNoteLabel)
        Me.FooterPanel2.Controls.Add(Me.FooterTextBox)
        Me.FooterPanel2.Controls.Add(Me.FooterPrefixLabel)
        Me.FooterPanel2.Controls.Add(Me.FooterSuffixLabel)
        Me.FooterPanel2.Controls.Add(Me.SuffixTextBox)
        Me.FooterPanel2.Location = New System.Drawing.Point(8, 2368)
        Me.FooterPanel2.Name = "FooterPanel2"
        Me.FooterPanel2.Size = New System.Drawing.Size(738, 68)
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(8, 8)
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FooterNoteLabel
        '
        Me.FooterNoteLabel.Location = New System.Drawing.Point(154, 8)
        Me.FooterNoteLabel.Name = "FooterNoteLabel"
        Me.FooterNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.FooterNoteLabel.Text = "Footer Note"
        '
        'FooterTextBox
        '
        Me.FooterTextBox.Location = New System.Drawing.Point(300, 8)
        Me.FooterTextBox.Name = "FooterTextBox"
        Me.FooterTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FooterPrefixLabel
        '
        Me.FooterPrefixLabel.Location = New System.Drawing.Point(446, 8)
        Me.FooterPrefixLabel.Name = "FooterPrefixLabel"
        Me.FooterPrefixLabel.Size = New System.Drawing.Size(140, 24)
        Me.FooterPrefixLabel.Text = "Footer Prefix"
        '
        'FooterSuffixLabel
        '
        Me.FooterSuffixLabel.Location = New System.Drawing.Point(592, 8)
        Me.FooterSuffixLabel.Name = "FooterSuffixLabel"
        Me.FooterSuffixLabel.Size = New System.Drawing.Size(140, 24)
        Me.FooterSuffixLabel.Text = "Footer Suffix"
        '
        'SuffixTextBox
        '
        Me.SuffixTextBox.Location = New System.Drawing.Point(8, 36)
        Me.SuffixTextBox.Name = "SuffixTextBox"
        Me.SuffixTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'MseGroup
        '
        Me.MseGroup.Controls.Add(Me.ConnectStrengthTypeCombo)
        Me.MseGroup.Location = New System.Drawing.Point(8, 2444)
        Me.MseGroup.Name = "MseGroup"
        Me.MseGroup.Size = New System.Drawing.Size(154, 60)
        Me.MseGroup.Text = "Mse"
        '
        'ConnectStrengthTypeCombo
        '
        Me.ConnectStrengthTypeCombo.Location = New System.Drawing.Point(8, 20)
        Me.ConnectStrengthTypeCombo.Name = "ConnectStrengthTypeCombo"
        Me.ConnectStrengthTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'MseFixedPanel
        '
        Me.MseFixedPanel.Controls.Add(Me.StrengthLabel)
        Me.MseFixedPanel.Controls.Add(Me.StrengthValueLabel)
        Me.MseFixedPanel.Controls.Add(Me.StrengthTextBox)
        Me.MseFixedPanel.Location = New System.Drawing.Point(8, 2512)
        Me.MseFixedPanel.Name = "MseFixedPanel"
        Me.MseFixedPanel.Size = New System.Drawing.Size(446, 60)
        '
        'StrengthLabel
        '
        Me.StrengthLabel.Location = New System.Drawing.Point(8, 8)
        Me.StrengthLabel.Name = "StrengthLabel"
        Me.StrengthLabel.Size = New System.Drawing.Size(140, 24)
        '
        'StrengthValueLabel
        '
        Me.StrengthValueLabel.Location = New System.Drawing.Point(154, 8)
        Me.StrengthValueLabel.Name = "StrengthValueLabel"
        Me.StrengthValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.StrengthValueLabel.Text = "Strength Value"
        '
        'StrengthTextBox
        '
        Me.StrengthTextBox.Location = New System.Drawing.Point(300, 8)
        Me.StrengthTextBox.Name = "StrengthTextBox"
        Me.StrengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'MseHingePanel
        '
        Me.MseHingePanel.Controls.Add(Me.StrengthOptionLabel)
        Me.MseHingePanel.Controls.Add(Me.StrengthNoteLabel)
        Me.MseHingePanel.Controls.Add(Me.StrengthNoteTextBox)
        Me.MseHingePanel.Location = New System.Drawing.Point(8, 2580)
        Me.MseHingePanel.Name = "MseHingePanel"
        Me.MseHingePanel.Size = New System.Drawing.Size(446, 60)
        '
        'StrengthOptionLabel
        '
        Me.StrengthOptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.StrengthOptionLabel.Name = "StrengthOptionLabel"
        Me.StrengthOptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.StrengthOptionLabel.Text = "Strength Option"
        '
        'StrengthNoteLabel
        '
        Me.StrengthNoteLabel.Location = New System.Drawing.Point(154, 8)
        Me.StrengthNoteLabel.Name = "StrengthNoteLabel"
        Me.StrengthNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.StrengthNoteLabel.Text = "Strength Note"
        '
        'StrengthNoteTextBox
        '
        Me.StrengthNoteTextBox.Location = New System.Drawing.Point(300, 8)
        Me.StrengthNoteTextBox.Name = "StrengthNoteTextBox"
        Me.StrengthNoteTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NoteGroup
        '
        Me.NoteGroup.Controls.Add(Me.NoteTitleLabel)
        Me.NoteGroup.Controls.Add(Me.NoteDetailLabel)
        Me.NoteGroup.Controls.Add(Me.NoteHintLabel)
        Me.NoteGroup.Controls.Add(Me.SlaveNoButton1)
        Me.NoteGroup.Controls.Add(Me.SlaveNoButton2)
        Me.NoteGroup.Controls.Add(Me.TXT_Lfree)
        Me.NoteGroup.Controls.Add(Me.ThermalTextBox)
        Me.NoteGroup.Controls.Add(Me.BTN_SupportType)
        Me.NoteGroup.Location = New System.Drawing.Point(8, 2648)
        Me.NoteGroup.Name = "NoteGroup"
        Me.NoteGroup.Size = New System.Drawing.Size(738, 80)
        Me.NoteGroup.Text = "Note"
        '
        'NoteTitleLabel
        '
        Me.NoteTitleLabel.Location = New System.Drawing.Point(8, 20)
        Me.NoteTitleLabel.Name = "NoteTitleLabel"
        Me.NoteTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.NoteTitleLabel.Text = "Note Title"
        '
        'NoteDetailLabel
        '
        Me.NoteDetailLabel.Location = New System.Drawing.Point(154, 20)
        Me.NoteDetailLabel.Name = "NoteDetailLabel"
        Me.NoteDetailLabel.Size = New System.Drawing.Size(140, 24)
        Me.NoteDetailLabel.Text = "Note Detail"
        '
        'NoteHintLabel
        '
        Me.NoteHintLabel.Location = New System.Drawing.Point(300, 20)
        Me.NoteHintLabel.Name = "NoteHintLabel"
        Me.NoteHintLabel.Size = New System.Drawing.Size(140, 24)
        '
        'SlaveNoButton1
        '
        Me.SlaveNoButton1.Location = New System.Drawing.Point(446, 20)
        Me.SlaveNoButton1.Name = "SlaveNoButton1"
        Me.SlaveNoButton1.Size = New System.Drawing.Size(140, 24)
        Me.SlaveNoButton1.Text = "Slave No 1"
        '
        'SlaveNoButton2
        '
        Me.SlaveNoButton2.Location = New System.Drawing.Point(592, 20)
        Me.SlaveNoButton2.Name = "SlaveNoButton2"
        Me.SlaveNoButton2.Size = New System.Drawing.Size(140, 24)
        Me.SlaveNoButton2.Text = "Slave No 2"
        '
        'TXT_Lfree
        '
        Me.TXT_Lfree.Location = New System.Drawing.Point(8, 48)
        Me.TXT_Lfree.Name = "TXT_Lfree"
        Me.TXT_Lfree.Size = New System.Drawing.Size(140, 24)
        '
        'ThermalTextBox
        '
        Me.ThermalTextBox.Location = New System.Drawing.Point(154, 48)
        Me.ThermalTextBox.Name = "ThermalTextBox"
        Me.ThermalTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BTN_SupportType
        '
        Me.BTN_SupportType.Location = New System.Drawing.Point(300, 48)
        Me.BTN_SupportType.Name = "BTN_SupportType"
        Me.BTN_SupportType.Size = New System.Drawing.Size(140, 24)
        Me.BTN_SupportType.Text = "Support Type"
        Me.ChangeTypeComboBox.Items.AddRange(New Object() {"1", "2"})
        Me.ModeSelector.Items.AddRange(New Object() {"1", "2"})
        Me.ExtraComboBox.Items.AddRange(New Object() {"1"})
        Me.BaseReactionCombo.Items.AddRange(New Object() {"1", "2", "3"})
        CType(Me.DepthNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ModGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PinMenu.Items.Add(Me.PinButton)
        Me.PinMenu.Items.Add(Me.FixButton)
        Me.ModeDropDown.Popup = Me.PinMenu
        Me.SlaveMenu.Items.Add(Me.SlaveNoButton1)
        Me.SlaveMenu.Items.Add(Me.SlaveNoButton2)
        Me.SlaveDropDown.Popup = Me.SlaveMenu
        '
        'FRM_ModSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.MainTabs2)
        Me.Name = "FRM_ModSupport"
        Me.NoteGroup.ResumeLayout(False)
        Me.MseHingePanel.ResumeLayout(False)
        Me.MseFixedPanel.ResumeLayout(False)
        Me.MseGroup.ResumeLayout(False)
        Me.FooterPanel2.ResumeLayout(False)
        Me.ValuePanel.ResumeLayout(False)
        Me.ConnectionPanel.ResumeLayout(False)
        Me.PileTypePanel.ResumeLayout(False)
        Me.BaseReactionPanel.ResumeLayout(False)
        Me.BaseSlabGroup.ResumeLayout(False)
        Me.ExtraPanel.ResumeLayout(False)
        Me.ExtraGroupBox.ResumeLayout(False)
        Me.StiffnessPanel.ResumeLayout(False)
        Me.AdjustPanel.ResumeLayout(False)
        Me.AdjustGroupBox.ResumeLayout(False)
        Me.SpringGroup.ResumeLayout(False)
        Me.PyPanel.ResumeLayout(False)
        Me.PyGroupBox.ResumeLayout(False)
        Me.ResultGroupBox.ResumeLayout(False)
        Me.HeelBlockPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.OptionsPanel2.ResumeLayout(False)
        Me.SlaveGroup.ResumeLayout(False)
        Me.StatusPanel.ResumeLayout(False)
        Me.ModGroup.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.SecondTab.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.DetailTab.ResumeLayout(False)
        Me.SectionGroup15.ResumeLayout(False)
        Me.SectionGroup14.ResumeLayout(False)
        Me.SectionGroup13.ResumeLayout(False)
        Me.SectionGroup12.ResumeLayout(False)
        Me.SectionGroup11.ResumeLayout(False)
        Me.PositionGroupBox.ResumeLayout(False)
        Me.SectionGroup09.ResumeLayout(False)
        Me.SectionGroup08.ResumeLayout(False)
        Me.SectionGroup07.ResumeLayout(False)
        Me.ActiveGroupBox.ResumeLayout(False)
        Me.SectionGroup05.ResumeLayout(False)
        Me.SectionGroup04.ResumeLayout(False)
        Me.SecondOffsetGroup.ResumeLayout(False)
        Me.FirstOffsetGroup.ResumeLayout(False)
        Me.SectionGroup01.ResumeLayout(False)
        Me.PrestressTab.ResumeLayout(False)
        Me.MainTabs2.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
