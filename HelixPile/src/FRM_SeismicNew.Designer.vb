Partial Class FRM_SeismicNew
 Inherits Form

 <System.Diagnostics.DebuggerStepThrough()>
 Private Sub InitializeComponent()
  Me._components = New System.ComponentModel.Container()
  Me.WallGroup = New GroupBox()
  Me.UnitsLabel = New Elegant.Ui.Label()
  Me.ValueLabel = New Elegant.Ui.Label()
  Me.OptionCheckBox = New Elegant.Ui.CheckBox()
  Me.FirstValueBox = New Elegant.Ui.TextBox()
  Me.FirstValueLabel = New Elegant.Ui.Label()
  Me.AxResultBox = New Elegant.Ui.TextBox()
  Me.SecondValueLabel = New Elegant.Ui.Label()
  Me.FlexibleWallGroup = New GroupBox()
  Me.FlexibleDetailsGroup = New GroupBox()
  Me.ColumnGroupRight = New GroupBox()
  Me.VmaxByAmaxButton = New Elegant.Ui.Button()
  Me.UnitLabelOne = New Elegant.Ui.Label()
  Me.NoteLabel = New Elegant.Ui.Label()
  Me.UnitLabel = New Elegant.Ui.Label()
  Me.CalcRdisplacementButton = New Elegant.Ui.Button()
  Me.DisplacementXTextBox = New Elegant.Ui.TextBox()
  Me.WidthLabel = New Elegant.Ui.Label()
  Me.DisplacementYTextBox = New Elegant.Ui.TextBox()
  Me.HeightLabel = New Elegant.Ui.Label()
  Me.DepthBox = New Elegant.Ui.TextBox()
  Me.DepthLabel = New Elegant.Ui.Label()
  Me.DxBox = New Elegant.Ui.TextBox()
  Me.ItemLabel = New Elegant.Ui.Label()
  Me.CodeDetailsGroup = New GroupBox()
  Me.EqRightButton = New Elegant.Ui.Button()
  Me.ActionDropDown = New Elegant.Ui.DropDown()
  Me.OutputBox = New Elegant.Ui.TextBox()
  Me.OutputLabel = New Elegant.Ui.Label()
  Me.ActionGroup = New GroupBox()
  Me.R_DM08CalcButton = New Elegant.Ui.Button()
  Me.ManualLabel = New Elegant.Ui.Label()
  Me.ManualNoteLabel = New Elegant.Ui.Label()
  Me.ManualBox = New Elegant.Ui.TextBox()
  Me.ManualValueLabel = New Elegant.Ui.Label()
  Me.ManualValueBox = New Elegant.Ui.TextBox()
  Me.ManualUnitLabel = New Elegant.Ui.Label()
  Me.ItaManualTextBox = New Elegant.Ui.TextBox()
  Me.ThirdLabel = New Elegant.Ui.Label()
  Me.ManualTextBox = New Elegant.Ui.TextBox()
  Me.ThirdUnitLabel = New Elegant.Ui.Label()
  Me.ItaManualCheck = New Elegant.Ui.CheckBox()
  Me.FlexibleOptionsGroup = New GroupBox()
  Me.LiaoWhitmanRadio = New Elegant.Ui.RadioButton()
  Me.RichardsElmsRadio = New Elegant.Ui.RadioButton()
  Me.BuildingCodeRadio = New Elegant.Ui.RadioButton()
  Me.UserDefinedRadio = New Elegant.Ui.RadioButton()
  Me.DesignGroup = New GroupBox()
  Me.WallRigidRadio = New Elegant.Ui.RadioButton()
  Me.WallFlexibleRadio = New Elegant.Ui.RadioButton()
  Me.ActionPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
  Me.AnchorGroup = New GroupBox()
  Me.ColumnGroupInner = New GroupBox()
  Me.WidthTextBox = New Elegant.Ui.TextBox()
  Me.TopTrapLabel = New Elegant.Ui.Label()
  Me.EqStateButton = New Elegant.Ui.Button()
  Me.EqSButton = New Elegant.Ui.Button()
  Me.AnchorButton = New Elegant.Ui.Button()
  Me.BaseButton = New Elegant.Ui.Button()
  Me.ActionLabel = New Elegant.Ui.Label()
  Me.ParameterThreeBox = New Elegant.Ui.TextBox()
  Me.ParameterThreeLabel = New Elegant.Ui.Label()
  Me.ParameterFourBox = New Elegant.Ui.TextBox()
  Me.ParameterFourLabel = New Elegant.Ui.Label()
  Me.CoefficientBox = New Elegant.Ui.TextBox()
  Me.ParameterOneLabel = New Elegant.Ui.Label()
  Me.BaseValueBox = New Elegant.Ui.TextBox()
  Me.ParameterTwoLabel = New Elegant.Ui.Label()
  Me.CodeGroup = New GroupBox()
  Me.SoilClassCombo = New Elegant.Ui.ComboBox()
  Me.SoilClassLabel = New Elegant.Ui.Label()
  Me.CodeSelectionCombo = New Elegant.Ui.ComboBox()
  Me.CodeLabel = New Elegant.Ui.Label()
  Me.UseCodeCheck = New Elegant.Ui.CheckBox()
  Me.WallOptionRadio = New Elegant.Ui.RadioButton()
  Me.LoadGroup = New GroupBox()
  Me.FactorComboBox = New ComboBox()
  Me.FirstPanel = New Elegant.Ui.Panel()
  Me.CustomPressButton = New Button()
  Me.ParametersGroup = New GroupBox()
  Me.EditPanel = New Panel()
  Me.ValueBoxOne = New Elegant.Ui.TextBox()
  Me.ValueBoxTwo = New Elegant.Ui.TextBox()
  Me.ValueBoxThree = New Elegant.Ui.TextBox()
  Me.ValueBoxFour = New Elegant.Ui.TextBox()
  Me.UnitLabelTwo = New Elegant.Ui.Label()
  Me.UnitLabelThree = New Elegant.Ui.Label()
  Me.UnitLabelFour = New Elegant.Ui.Label()
  Me.UnitLabelFive = New Elegant.Ui.Label()
  Me.ValueLabelThree = New Elegant.Ui.Label()
  Me.ValueLabelFour = New Elegant.Ui.Label()
  Me.BottomPanel = New Elegant.Ui.Panel()
  Me.LeftPanel = New Elegant.Ui.Panel()
  Me.WarningLabel = New Label()
  Me.TrapezoidGroupBox = New GroupBox()
  Me.SecondaryComboBox = New ComboBox()
  Me.UseCustomTrapezoidCheckBox = New CheckBox()
  Me.CustomPanel = New Panel()
  Me.MinLabel = New Elegant.Ui.Label()
  Me.MaxLabel = New Elegant.Ui.Label()
  Me.TopTrapTextBox = New Elegant.Ui.TextBox()
  Me.RightPanel = New Elegant.Ui.Panel()
  Me.InputLabel = New Elegant.Ui.Label()
  Me.CodeValueTextBox = New Elegant.Ui.TextBox()
  Me.RigidPanel = New Elegant.Ui.Panel()
  Me.ContentPanel = New Elegant.Ui.Panel()
  Me.NoteLabel2 = New Label()
  Me.ResultsGroup = New GroupBox()
  Me.LockCheckBox = New Elegant.Ui.CheckBox()
  Me.CustomCheckBox = New Elegant.Ui.CheckBox()
  Me.OptionsPanel = New Elegant.Ui.Panel()
  Me.SectionLabel = New Elegant.Ui.Label()
  Me.EqRuBox = New Elegant.Ui.TextBox()
  Me.EqRuLabel = New Elegant.Ui.Label()
  Me.AlluvialOption = New Elegant.Ui.RadioButton()
  Me.FirstOptionRadio = New Elegant.Ui.RadioButton()
  Me.RigidOptionTwoRadio = New Elegant.Ui.RadioButton()
  Me.ContextMenuProvider = New Elegant.Ui.ContextMenuExtenderProvider(Me._components)
  Me.HostPanel = New Panel()
  Me.OptionsGroup = New GroupBox()
  Me.ExtraCheck = New Elegant.Ui.CheckBox()
  Me.ResultsGroup2 = New GroupBox()
  Me.AutoCheck = New Elegant.Ui.CheckBox()
  Me.SourceGroup = New GroupBox()
  Me.RockOption = New Elegant.Ui.RadioButton()
  Me.SoilOption = New Elegant.Ui.RadioButton()
  Me.BuildingsMenu = New ContextMenuStrip(Me._components)
  Me.BuildingsCat1Item = New ToolStripMenuItem()
  Me.BuildingsCat2Item = New ToolStripMenuItem()
  Me.BuildingsCat3Item = New ToolStripMenuItem()
  Me.BuildingsCat4Item = New ToolStripMenuItem()
  Me.BuildingsCat5Item = New ToolStripMenuItem()
  Me.ContextMenuVmax = New ContextMenuStrip(Me._components)
  Me.VmaxRockItem = New ToolStripMenuItem()
  Me.VmaxOtherItem = New ToolStripMenuItem()
  Me.ContextMenuABase = New ContextMenuStrip(Me._components)
  Me.Zone1Item = New ToolStripMenuItem()
  Me.Zone2Item = New ToolStripMenuItem()
  Me.Zone3Item = New ToolStripMenuItem()
  Me.Zone4Item = New ToolStripMenuItem()
  Me.Zone1MenuItem = New ToolStripMenuItem()
  Me.MenuItemSix = New ToolStripMenuItem()
  Me.CatAMenu = New ContextMenuStrip(Me._components)
  Me.CatAItemOne = New ToolStripMenuItem()
  Me.CatAItemTwo = New ToolStripMenuItem()
  Me.CatAMenuItem = New ToolStripMenuItem()
  Me.CatCMenuItem = New ToolStripMenuItem()
  Me.CatAItemThree = New ToolStripMenuItem()
  Me.CatBMenuItem = New ToolStripMenuItem()
  Me.CatOtherMenuItem = New ToolStripMenuItem()
  Me.ContextMenuEqR = New ContextMenuStrip(Me._components)
  Me.SetRTo1Item = New ToolStripMenuItem()
  Me.SetRAdmitableItem = New ToolStripMenuItem()
  Me.SetRAdmitableEqItem = New ToolStripMenuItem()
  Me.AnchorContextMenu = New ContextMenuStrip(Me._components)
  Me.TopoAItemOne = New ToolStripMenuItem()
  Me.TopoAItemTwo = New ToolStripMenuItem()
  Me.TopoAItemThree = New ToolStripMenuItem()
  Me.TopoAItemFour = New ToolStripMenuItem()
  Me.MainContextMenu = New ContextMenuStrip(Me._components)
  Me.MenuItemOne = New ToolStripMenuItem()
  Me.MenuItemTwo = New ToolStripMenuItem()
  Me.MenuItemThree = New ToolStripMenuItem()
  Me.ComputeAxButton = New Elegant.Ui.Button()
  Me.ThirdPanel = New Elegant.Ui.Panel()
  Me.CancelButton = New Elegant.Ui.Button()
  Me.OkButton = New Elegant.Ui.Button()
  Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
  Me.ValidationProvider = New ErrorProvider(Me._components)
  Me.MethodPanel = New Panel()
  Me.ButtonPanel = New Panel()
  Me.WallGroup.SuspendLayout()
  Me.FlexibleWallGroup.SuspendLayout()
  Me.FlexibleDetailsGroup.SuspendLayout()
  Me.ColumnGroupRight.SuspendLayout()
  Me.CodeDetailsGroup.SuspendLayout()
  Me.ActionGroup.SuspendLayout()
  Me.FlexibleOptionsGroup.SuspendLayout()
  Me.DesignGroup.SuspendLayout()
  CType(Me.ActionPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
  Me.AnchorGroup.SuspendLayout()
  Me.ColumnGroupInner.SuspendLayout()
  Me.CodeGroup.SuspendLayout()
  Me.LoadGroup.SuspendLayout()
  Me.FirstPanel.SuspendLayout()
  Me.ParametersGroup.SuspendLayout()
  Me.EditPanel.SuspendLayout()
  Me.LeftPanel.SuspendLayout()
  Me.TrapezoidGroupBox.SuspendLayout()
  Me.CustomPanel.SuspendLayout()
  Me.RightPanel.SuspendLayout()
  Me.RigidPanel.SuspendLayout()
  Me.ContentPanel.SuspendLayout()
  Me.ResultsGroup.SuspendLayout()
  Me.OptionsPanel.SuspendLayout()
  Me.HostPanel.SuspendLayout()
  Me.OptionsGroup.SuspendLayout()
  Me.ResultsGroup2.SuspendLayout()
  Me.SourceGroup.SuspendLayout()
  Me.BuildingsMenu.SuspendLayout()
  Me.ContextMenuVmax.SuspendLayout()
  Me.ContextMenuABase.SuspendLayout()
  Me.CatAMenu.SuspendLayout()
  Me.ContextMenuEqR.SuspendLayout()
  Me.AnchorContextMenu.SuspendLayout()
  Me.MainContextMenu.SuspendLayout()
  CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
  Me.MethodPanel.SuspendLayout()
  Me.SuspendLayout()
  '
  'WallGroup
  '
  Me.WallGroup.Controls.Add(Me.UnitsLabel)
  Me.WallGroup.Controls.Add(Me.ValueLabel)
  Me.WallGroup.Controls.Add(Me.OptionCheckBox)
  Me.WallGroup.Controls.Add(Me.FirstValueBox)
  Me.WallGroup.Controls.Add(Me.FirstValueLabel)
  Me.WallGroup.Controls.Add(Me.AxResultBox)
  Me.WallGroup.Controls.Add(Me.SecondValueLabel)
  Me.WallGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.WallGroup.Location = New Point(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
  Me.WallGroup.Name = TextDecoder.Decode("", 58637)
  Me.WallGroup.Size = New Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(290))
  Me.WallGroup.TabIndex = BinaryResources.GetInt(1)
  Me.WallGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.WallGroup.Text = TextDecoder.Decode("", 62887)
  '
  'UnitsLabel
  '
  Me.UnitsLabel.Location = New Point(BinaryResources.GetInt(2109), BinaryResources.GetInt(256))
  Me.UnitsLabel.Name = TextDecoder.Decode("", 60720)
  Me.UnitsLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(27))
  Me.UnitsLabel.TabIndex = BinaryResources.GetInt(27)
  Me.UnitsLabel.Text = TextDecoder.Decode("", 58694)
  '
  'ValueLabel
  '
  Me.ValueLabel.Location = New Point(BinaryResources.GetInt(882), BinaryResources.GetInt(256))
  Me.ValueLabel.Name = TextDecoder.Decode("", 61106)
  Me.ValueLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(27))
  Me.ValueLabel.TabIndex = BinaryResources.GetInt(26)
  Me.ValueLabel.Text = TextDecoder.Decode("", 58694)
  '
  'OptionCheckBox
  '
  Me.OptionCheckBox.Id = TextDecoder.Decode("", 57418)
  Me.OptionCheckBox.Location = New Point(BinaryResources.GetInt(27), BinaryResources.GetInt(27))
  Me.OptionCheckBox.Name = TextDecoder.Decode("", 57444)
  Me.OptionCheckBox.Size = New Size(BinaryResources.GetInt(870), BinaryResources.GetInt(14))
  Me.OptionCheckBox.TabIndex = BinaryResources.GetInt(25)
  Me.OptionCheckBox.Text = TextDecoder.Decode("", 62289)
  '
  'FirstValueBox
  '
  Me.FirstValueBox.BackColor = SystemColors.Window
  Me.FirstValueBox.Id = TextDecoder.Decode("", 60452)
  Me.FirstValueBox.Location = New Point(BinaryResources.GetInt(1552), BinaryResources.GetInt(80))
  Me.FirstValueBox.Name = TextDecoder.Decode("", 58000)
  Me.FirstValueBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.FirstValueBox.TabIndex = BinaryResources.GetInt(24)
  Me.FirstValueBox.Text = TextDecoder.Decode("", 61269)
  '
  'FirstValueLabel
  '
  Me.FirstValueLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.FirstValueLabel.Location = New Point(BinaryResources.GetInt(345), BinaryResources.GetInt(80))
  Me.FirstValueLabel.Name = TextDecoder.Decode("", 60648)
  Me.FirstValueLabel.Size = New Size(BinaryResources.GetInt(448), BinaryResources.GetInt(68))
  Me.FirstValueLabel.TabIndex = BinaryResources.GetInt(23)
  Me.FirstValueLabel.Text = TextDecoder.Decode("", 58344)
  Me.FirstValueLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'AxResultBox
  '
  Me.AxResultBox.BackColor = SystemColors.Window
  Me.AxResultBox.Id = TextDecoder.Decode("", 63384)
  Me.AxResultBox.Location = New Point(BinaryResources.GetInt(312), BinaryResources.GetInt(80))
  Me.AxResultBox.Name = TextDecoder.Decode("", 57961)
  Me.AxResultBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.AxResultBox.TabIndex = BinaryResources.GetInt(22)
  Me.AxResultBox.Text = TextDecoder.Decode("", 62067)
  '
  'SecondValueLabel
  '
  Me.SecondValueLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.SecondValueLabel.Location = New Point(BinaryResources.GetInt(15), BinaryResources.GetInt(79))
  Me.SecondValueLabel.Name = TextDecoder.Decode("", 61143)
  Me.SecondValueLabel.Size = New Size(BinaryResources.GetInt(291), BinaryResources.GetInt(70))
  Me.SecondValueLabel.TabIndex = BinaryResources.GetInt(21)
  Me.SecondValueLabel.Text = TextDecoder.Decode("", 59084)
  Me.SecondValueLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'FlexibleWallGroup
  '
  Me.FlexibleWallGroup.Controls.Add(Me.FlexibleDetailsGroup)
  Me.FlexibleWallGroup.Controls.Add(Me.FlexibleOptionsGroup)
  Me.FlexibleWallGroup.Controls.Add(Me.DesignGroup)
  Me.FlexibleWallGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.FlexibleWallGroup.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(1534))
  Me.FlexibleWallGroup.Name = TextDecoder.Decode("", 60742)
  Me.FlexibleWallGroup.Size = New Size(BinaryResources.GetInt(796), BinaryResources.GetInt(1558))
  Me.FlexibleWallGroup.TabIndex = BinaryResources.GetInt(0)
  Me.FlexibleWallGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.FlexibleWallGroup.Text = TextDecoder.Decode("", 61741)
  '
  'FlexibleDetailsGroup
  '
  Me.FlexibleDetailsGroup.Controls.Add(Me.ColumnGroupRight)
  Me.FlexibleDetailsGroup.Controls.Add(Me.CodeDetailsGroup)
  Me.FlexibleDetailsGroup.Controls.Add(Me.ActionGroup)
  Me.FlexibleDetailsGroup.Dock = CType(BinaryResources.GetInt(16), DockStyle)
  Me.FlexibleDetailsGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.FlexibleDetailsGroup.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(897))
  Me.FlexibleDetailsGroup.Name = TextDecoder.Decode("", 58677)
  Me.FlexibleDetailsGroup.Size = New Size(BinaryResources.GetInt(2110), BinaryResources.GetInt(870))
  Me.FlexibleDetailsGroup.TabIndex = BinaryResources.GetInt(19)
  Me.FlexibleDetailsGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.FlexibleDetailsGroup.Text = TextDecoder.Decode("", 57545)
  '
  'ColumnGroupRight
  '
  Me.ColumnGroupRight.Controls.Add(Me.VmaxByAmaxButton)
  Me.ColumnGroupRight.Controls.Add(Me.UnitLabelOne)
  Me.ColumnGroupRight.Controls.Add(Me.NoteLabel)
  Me.ColumnGroupRight.Controls.Add(Me.UnitLabel)
  Me.ColumnGroupRight.Controls.Add(Me.CalcRdisplacementButton)
  Me.ColumnGroupRight.Controls.Add(Me.DisplacementXTextBox)
  Me.ColumnGroupRight.Controls.Add(Me.WidthLabel)
  Me.ColumnGroupRight.Controls.Add(Me.DisplacementYTextBox)
  Me.ColumnGroupRight.Controls.Add(Me.HeightLabel)
  Me.ColumnGroupRight.Controls.Add(Me.DepthBox)
  Me.ColumnGroupRight.Controls.Add(Me.DepthLabel)
  Me.ColumnGroupRight.Controls.Add(Me.DxBox)
  Me.ColumnGroupRight.Controls.Add(Me.ItemLabel)
  Me.ColumnGroupRight.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ColumnGroupRight.Location = New Point(BinaryResources.GetInt(16), BinaryResources.GetInt(298))
  Me.ColumnGroupRight.Name = TextDecoder.Decode("", 62222)
  Me.ColumnGroupRight.Size = New Size(BinaryResources.GetInt(357), BinaryResources.GetInt(433))
  Me.ColumnGroupRight.TabIndex = BinaryResources.GetInt(19)
  Me.ColumnGroupRight.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ColumnGroupRight.Text = TextDecoder.Decode("", 59560)
  '
  'VmaxByAmaxButton
  '
  Me.VmaxByAmaxButton.Id = TextDecoder.Decode("", 63566)
  Me.VmaxByAmaxButton.Location = New Point(BinaryResources.GetInt(29), BinaryResources.GetInt(291))
  Me.VmaxByAmaxButton.Name = TextDecoder.Decode("", 62548)
  Me.VmaxByAmaxButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.VmaxByAmaxButton.TabIndex = BinaryResources.GetInt(75)
  Me.VmaxByAmaxButton.Text = TextDecoder.Decode("", 58065)
  '
  'UnitLabelOne
  '
  Me.UnitLabelOne.Location = New Point(BinaryResources.GetInt(29), BinaryResources.GetInt(80))
  Me.UnitLabelOne.Name = TextDecoder.Decode("", 59971)
  Me.UnitLabelOne.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.UnitLabelOne.TabIndex = BinaryResources.GetInt(74)
  Me.UnitLabelOne.Text = TextDecoder.Decode("", 60203)
  Me.UnitLabelOne.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'NoteLabel
  '
  Me.NoteLabel.Location = New Point(BinaryResources.GetInt(2111), BinaryResources.GetInt(334))
  Me.NoteLabel.Name = TextDecoder.Decode("", 60835)
  Me.NoteLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.NoteLabel.TabIndex = BinaryResources.GetInt(14)
  Me.NoteLabel.Text = TextDecoder.Decode("", 60203)
  Me.NoteLabel.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'UnitLabel
  '
  Me.UnitLabel.Location = New Point(BinaryResources.GetInt(2111), BinaryResources.GetInt(81))
  Me.UnitLabel.Name = TextDecoder.Decode("", 58684)
  Me.UnitLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.UnitLabel.TabIndex = BinaryResources.GetInt(28)
  Me.UnitLabel.Text = TextDecoder.Decode("", 60203)
  Me.UnitLabel.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'CalcRdisplacementButton
  '
  Me.CalcRdisplacementButton.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.CalcRdisplacementButton.Id = TextDecoder.Decode("", 62012)
  Me.CalcRdisplacementButton.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(360))
  Me.CalcRdisplacementButton.Name = TextDecoder.Decode("", 57838)
  Me.CalcRdisplacementButton.Size = New Size(BinaryResources.GetInt(370), BinaryResources.GetInt(70))
  Me.CalcRdisplacementButton.TabIndex = BinaryResources.GetInt(27)
  Me.CalcRdisplacementButton.Tag = TextDecoder.Decode("", 61202)
  Me.CalcRdisplacementButton.Text = TextDecoder.Decode("", 57989)
  Me.CalcRdisplacementButton.WordWrap = BinaryResources.GetInt(0) <> 0
  '
  'DisplacementXTextBox
  '
  Me.DisplacementXTextBox.BackColor = SystemColors.Window
  Me.DisplacementXTextBox.Id = TextDecoder.Decode("", 59349)
  Me.DisplacementXTextBox.Location = New Point(BinaryResources.GetInt(328), BinaryResources.GetInt(291))
  Me.DisplacementXTextBox.Name = TextDecoder.Decode("", 63486)
  Me.DisplacementXTextBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.DisplacementXTextBox.TabIndex = BinaryResources.GetInt(26)
  '
  'WidthLabel
  '
  Me.WidthLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.WidthLabel.Location = New Point(BinaryResources.GetInt(1530), BinaryResources.GetInt(291))
  Me.WidthLabel.Name = TextDecoder.Decode("", 57373)
  Me.WidthLabel.Size = New Size(BinaryResources.GetInt(262), BinaryResources.GetInt(67))
  Me.WidthLabel.TabIndex = BinaryResources.GetInt(25)
  Me.WidthLabel.Text = TextDecoder.Decode("", 63668)
  Me.WidthLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'DisplacementYTextBox
  '
  Me.DisplacementYTextBox.BackColor = SystemColors.Window
  Me.DisplacementYTextBox.Id = TextDecoder.Decode("", 61814)
  Me.DisplacementYTextBox.Location = New Point(BinaryResources.GetInt(328), BinaryResources.GetInt(77))
  Me.DisplacementYTextBox.Name = TextDecoder.Decode("", 57569)
  Me.DisplacementYTextBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.DisplacementYTextBox.TabIndex = BinaryResources.GetInt(24)
  '
  'HeightLabel
  '
  Me.HeightLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.HeightLabel.Location = New Point(BinaryResources.GetInt(811), BinaryResources.GetInt(76))
  Me.HeightLabel.Name = TextDecoder.Decode("", 58873)
  Me.HeightLabel.Size = New Size(BinaryResources.GetInt(298), BinaryResources.GetInt(42))
  Me.HeightLabel.TabIndex = BinaryResources.GetInt(23)
  Me.HeightLabel.Text = TextDecoder.Decode("", 62836)
  Me.HeightLabel.TextAlignment = CType(BinaryResources.GetInt(2112), ContentAlignment)
  '
  'DepthBox
  '
  Me.DepthBox.BackColor = SystemColors.Window
  Me.DepthBox.Id = TextDecoder.Decode("", 63102)
  Me.DepthBox.Location = New Point(BinaryResources.GetInt(1082), BinaryResources.GetInt(291))
  Me.DepthBox.Name = TextDecoder.Decode("", 59473)
  Me.DepthBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.DepthBox.TabIndex = BinaryResources.GetInt(22)
  '
  'DepthLabel
  '
  Me.DepthLabel.Location = New Point(BinaryResources.GetInt(15), BinaryResources.GetInt(321))
  Me.DepthLabel.Name = TextDecoder.Decode("", 61748)
  Me.DepthLabel.Size = New Size(BinaryResources.GetInt(33), BinaryResources.GetInt(28))
  Me.DepthLabel.TabIndex = BinaryResources.GetInt(21)
  Me.DepthLabel.Text = TextDecoder.Decode("", 59725)
  Me.DepthLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'DxBox
  '
  Me.DxBox.BackColor = SystemColors.Window
  Me.DxBox.Id = TextDecoder.Decode("", 60452)
  Me.DxBox.Location = New Point(BinaryResources.GetInt(1082), BinaryResources.GetInt(78))
  Me.DxBox.Name = TextDecoder.Decode("", 60542)
  Me.DxBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.DxBox.TabIndex = BinaryResources.GetInt(20)
  '
  'ItemLabel
  '
  Me.ItemLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ItemLabel.Location = New Point(BinaryResources.GetInt(16), BinaryResources.GetInt(25))
  Me.ItemLabel.Name = TextDecoder.Decode("", 59474)
  Me.ItemLabel.Size = New Size(BinaryResources.GetInt(33), BinaryResources.GetInt(37))
  Me.ItemLabel.TabIndex = BinaryResources.GetInt(19)
  Me.ItemLabel.Text = TextDecoder.Decode("", 59287)
  Me.ItemLabel.TextAlignment = CType(BinaryResources.GetInt(2112), ContentAlignment)
  '
  'CodeDetailsGroup
  '
  Me.CodeDetailsGroup.Controls.Add(Me.EqRightButton)
  Me.CodeDetailsGroup.Controls.Add(Me.ActionDropDown)
  Me.CodeDetailsGroup.Controls.Add(Me.OutputBox)
  Me.CodeDetailsGroup.Controls.Add(Me.OutputLabel)
  Me.CodeDetailsGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.CodeDetailsGroup.Location = New Point(BinaryResources.GetInt(16), BinaryResources.GetInt(26))
  Me.CodeDetailsGroup.Name = TextDecoder.Decode("", 63465)
  Me.CodeDetailsGroup.Size = New Size(BinaryResources.GetInt(2113), BinaryResources.GetInt(39))
  Me.CodeDetailsGroup.TabIndex = BinaryResources.GetInt(19)
  Me.CodeDetailsGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.CodeDetailsGroup.Text = TextDecoder.Decode("", 62646)
  '
  'EqRightButton
  '
  Me.EqRightButton.Id = TextDecoder.Decode("", 57466)
  Me.EqRightButton.Location = New Point(BinaryResources.GetInt(352), BinaryResources.GetInt(27))
  Me.EqRightButton.Name = TextDecoder.Decode("", 63729)
  Me.EqRightButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.EqRightButton.TabIndex = BinaryResources.GetInt(20)
  Me.EqRightButton.Text = TextDecoder.Decode("", 58065)
  '
  'ActionDropDown
  '
  Me.ActionDropDown.Id = TextDecoder.Decode("", 57513)
  Me.ActionDropDown.Location = New Point(BinaryResources.GetInt(899), BinaryResources.GetInt(27))
  Me.ActionDropDown.Name = TextDecoder.Decode("", 60470)
  Me.ActionDropDown.Size = New Size(BinaryResources.GetInt(359), BinaryResources.GetInt(42))
  Me.ActionDropDown.TabIndex = BinaryResources.GetInt(19)
  Me.ActionDropDown.Text = TextDecoder.Decode("", 60026)
  Me.ActionDropDown.Visible = BinaryResources.GetInt(1) <> 0
  '
  'OutputBox
  '
  Me.OutputBox.BackColor = SystemColors.Window
  Me.OutputBox.Id = TextDecoder.Decode("", 60686)
  Me.OutputBox.Location = New Point(BinaryResources.GetInt(843), BinaryResources.GetInt(27))
  Me.OutputBox.Name = TextDecoder.Decode("", 63143)
  Me.OutputBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.OutputBox.TabIndex = BinaryResources.GetInt(18)
  '
  'OutputLabel
  '
  Me.OutputLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.OutputLabel.Location = New Point(BinaryResources.GetInt(390), BinaryResources.GetInt(25))
  Me.OutputLabel.Name = TextDecoder.Decode("", 58003)
  Me.OutputLabel.Size = New Size(BinaryResources.GetInt(81), BinaryResources.GetInt(71))
  Me.OutputLabel.TabIndex = BinaryResources.GetInt(17)
  Me.OutputLabel.Text = TextDecoder.Decode("", 58400)
  Me.OutputLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'ActionGroup
  '
  Me.ActionGroup.Controls.Add(Me.R_DM08CalcButton)
  Me.ActionGroup.Controls.Add(Me.ManualLabel)
  Me.ActionGroup.Controls.Add(Me.ManualNoteLabel)
  Me.ActionGroup.Controls.Add(Me.ManualBox)
  Me.ActionGroup.Controls.Add(Me.ManualValueLabel)
  Me.ActionGroup.Controls.Add(Me.ManualValueBox)
  Me.ActionGroup.Controls.Add(Me.ManualUnitLabel)
  Me.ActionGroup.Controls.Add(Me.ItaManualTextBox)
  Me.ActionGroup.Controls.Add(Me.ThirdLabel)
  Me.ActionGroup.Controls.Add(Me.ManualTextBox)
  Me.ActionGroup.Controls.Add(Me.ThirdUnitLabel)
  Me.ActionGroup.Controls.Add(Me.ItaManualCheck)
  Me.ActionGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ActionGroup.Location = New Point(BinaryResources.GetInt(37), BinaryResources.GetInt(41))
  Me.ActionGroup.Name = TextDecoder.Decode("", 61888)
  Me.ActionGroup.Size = New Size(BinaryResources.GetInt(357), BinaryResources.GetInt(1102))
  Me.ActionGroup.TabIndex = BinaryResources.GetInt(19)
  Me.ActionGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ActionGroup.Text = TextDecoder.Decode("", 61568)
  '
  'R_DM08CalcButton
  '
  Me.R_DM08CalcButton.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.R_DM08CalcButton.Id = TextDecoder.Decode("", 58450)
  Me.R_DM08CalcButton.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(1087))
  Me.R_DM08CalcButton.Name = TextDecoder.Decode("", 60124)
  Me.R_DM08CalcButton.Size = New Size(BinaryResources.GetInt(370), BinaryResources.GetInt(70))
  Me.R_DM08CalcButton.TabIndex = BinaryResources.GetInt(75)
  Me.R_DM08CalcButton.Text = TextDecoder.Decode("", 62219)
  '
  'ManualLabel
  '
  Me.ManualLabel.Location = New Point(BinaryResources.GetInt(893), BinaryResources.GetInt(256))
  Me.ManualLabel.Name = TextDecoder.Decode("", 62360)
  Me.ManualLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.ManualLabel.TabIndex = BinaryResources.GetInt(74)
  Me.ManualLabel.Text = TextDecoder.Decode("", 63520)
  Me.ManualLabel.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'ManualNoteLabel
  '
  Me.ManualNoteLabel.Location = New Point(BinaryResources.GetInt(893), BinaryResources.GetInt(312))
  Me.ManualNoteLabel.Name = TextDecoder.Decode("", 60809)
  Me.ManualNoteLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.ManualNoteLabel.TabIndex = BinaryResources.GetInt(73)
  Me.ManualNoteLabel.Text = TextDecoder.Decode("", 60203)
  Me.ManualNoteLabel.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'ManualBox
  '
  Me.ManualBox.BackColor = SystemColors.Window
  Me.ManualBox.Enabled = BinaryResources.GetInt(1) <> 0
  Me.ManualBox.Id = TextDecoder.Decode("", 63131)
  Me.ManualBox.Location = New Point(BinaryResources.GetInt(847), BinaryResources.GetInt(312))
  Me.ManualBox.Name = TextDecoder.Decode("", 61164)
  Me.ManualBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ManualBox.TabIndex = BinaryResources.GetInt(72)
  '
  'ManualValueLabel
  '
  Me.ManualValueLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ManualValueLabel.Font = New Font(TextDecoder.Decode("", 61461), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(1), FontStyle), CType(BinaryResources.GetInt(2), GraphicsUnit), CType(BinaryResources.GetInt(3), Byte))
  Me.ManualValueLabel.Location = New Point(BinaryResources.GetInt(846), BinaryResources.GetInt(332))
  Me.ManualValueLabel.Name = TextDecoder.Decode("", 59008)
  Me.ManualValueLabel.Size = New Size(BinaryResources.GetInt(262), BinaryResources.GetInt(67))
  Me.ManualValueLabel.TabIndex = BinaryResources.GetInt(71)
  Me.ManualValueLabel.Text = TextDecoder.Decode("", 61589)
  Me.ManualValueLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'ManualValueBox
  '
  Me.ManualValueBox.BackColor = SystemColors.Window
  Me.ManualValueBox.Enabled = BinaryResources.GetInt(1) <> 0
  Me.ManualValueBox.Id = TextDecoder.Decode("", 57476)
  Me.ManualValueBox.Location = New Point(BinaryResources.GetInt(847), BinaryResources.GetInt(256))
  Me.ManualValueBox.Name = TextDecoder.Decode("", 58746)
  Me.ManualValueBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ManualValueBox.TabIndex = BinaryResources.GetInt(70)
  '
  'ManualUnitLabel
  '
  Me.ManualUnitLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ManualUnitLabel.Font = New Font(TextDecoder.Decode("", 61461), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(1), FontStyle), CType(BinaryResources.GetInt(2), GraphicsUnit), CType(BinaryResources.GetInt(3), Byte))
  Me.ManualUnitLabel.Location = New Point(BinaryResources.GetInt(380), BinaryResources.GetInt(82))
  Me.ManualUnitLabel.Name = TextDecoder.Decode("", 61054)
  Me.ManualUnitLabel.Size = New Size(BinaryResources.GetInt(298), BinaryResources.GetInt(42))
  Me.ManualUnitLabel.TabIndex = BinaryResources.GetInt(69)
  Me.ManualUnitLabel.Text = TextDecoder.Decode("", 59693)
  Me.ManualUnitLabel.TextAlignment = CType(BinaryResources.GetInt(2112), ContentAlignment)
  '
  'ItaManualTextBox
  '
  Me.ItaManualTextBox.BackColor = SystemColors.Window
  Me.ItaManualTextBox.Enabled = BinaryResources.GetInt(1) <> 0
  Me.ItaManualTextBox.Id = TextDecoder.Decode("", 59529)
  Me.ItaManualTextBox.Location = New Point(BinaryResources.GetInt(331), BinaryResources.GetInt(82))
  Me.ItaManualTextBox.Name = TextDecoder.Decode("", 60918)
  Me.ItaManualTextBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ItaManualTextBox.TabIndex = BinaryResources.GetInt(68)
  '
  'ThirdLabel
  '
  Me.ThirdLabel.Location = New Point(BinaryResources.GetInt(21), BinaryResources.GetInt(256))
  Me.ThirdLabel.Name = TextDecoder.Decode("", 62270)
  Me.ThirdLabel.Size = New Size(BinaryResources.GetInt(342), BinaryResources.GetInt(14))
  Me.ThirdLabel.TabIndex = BinaryResources.GetInt(67)
  Me.ThirdLabel.Text = TextDecoder.Decode("", 59533)
  Me.ThirdLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'ManualTextBox
  '
  Me.ManualTextBox.BackColor = SystemColors.Window
  Me.ManualTextBox.Enabled = BinaryResources.GetInt(1) <> 0
  Me.ManualTextBox.Id = TextDecoder.Decode("", 58386)
  Me.ManualTextBox.Location = New Point(BinaryResources.GetInt(331), BinaryResources.GetInt(332))
  Me.ManualTextBox.Name = TextDecoder.Decode("", 57437)
  Me.ManualTextBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ManualTextBox.TabIndex = BinaryResources.GetInt(42)
  '
  'ThirdUnitLabel
  '
  Me.ThirdUnitLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ThirdUnitLabel.Location = New Point(BinaryResources.GetInt(22), BinaryResources.GetInt(332))
  Me.ThirdUnitLabel.Name = TextDecoder.Decode("", 62184)
  Me.ThirdUnitLabel.Size = New Size(BinaryResources.GetInt(290), BinaryResources.GetInt(14))
  Me.ThirdUnitLabel.TabIndex = BinaryResources.GetInt(66)
  Me.ThirdUnitLabel.Text = TextDecoder.Decode("", 58174)
  Me.ThirdUnitLabel.TextAlignment = CType(BinaryResources.GetInt(2112), ContentAlignment)
  '
  'ItaManualCheck
  '
  Me.ItaManualCheck.Id = TextDecoder.Decode("", 58017)
  Me.ItaManualCheck.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(26))
  Me.ItaManualCheck.Name = TextDecoder.Decode("", 58381)
  Me.ItaManualCheck.Size = New Size(BinaryResources.GetInt(349), BinaryResources.GetInt(67))
  Me.ItaManualCheck.TabIndex = BinaryResources.GetInt(1)
  Me.ItaManualCheck.Text = TextDecoder.Decode("", 58549)
  '
  'FlexibleOptionsGroup
  '
  Me.FlexibleOptionsGroup.Controls.Add(Me.LiaoWhitmanRadio)
  Me.FlexibleOptionsGroup.Controls.Add(Me.RichardsElmsRadio)
  Me.FlexibleOptionsGroup.Controls.Add(Me.BuildingCodeRadio)
  Me.FlexibleOptionsGroup.Controls.Add(Me.UserDefinedRadio)
  Me.FlexibleOptionsGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.FlexibleOptionsGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.FlexibleOptionsGroup.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(54))
  Me.FlexibleOptionsGroup.Name = TextDecoder.Decode("", 58141)
  Me.FlexibleOptionsGroup.Size = New Size(BinaryResources.GetInt(2110), BinaryResources.GetInt(298))
  Me.FlexibleOptionsGroup.TabIndex = BinaryResources.GetInt(15)
  Me.FlexibleOptionsGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.FlexibleOptionsGroup.Text = TextDecoder.Decode("", 59282)
  '
  'LiaoWhitmanRadio
  '
  Me.LiaoWhitmanRadio.Id = TextDecoder.Decode("", 60102)
  Me.LiaoWhitmanRadio.Location = New Point(BinaryResources.GetInt(434), BinaryResources.GetInt(77))
  Me.LiaoWhitmanRadio.Name = TextDecoder.Decode("", 63569)
  Me.LiaoWhitmanRadio.RadioGroupName = TextDecoder.Decode("", 60515)
  Me.LiaoWhitmanRadio.Size = New Size(BinaryResources.GetInt(300), BinaryResources.GetInt(69))
  Me.LiaoWhitmanRadio.TabIndex = BinaryResources.GetInt(2)
  Me.LiaoWhitmanRadio.Text = TextDecoder.Decode("", 62052)
  '
  'RichardsElmsRadio
  '
  Me.RichardsElmsRadio.Id = TextDecoder.Decode("", 59122)
  Me.RichardsElmsRadio.Location = New Point(BinaryResources.GetInt(434), BinaryResources.GetInt(23))
  Me.RichardsElmsRadio.Name = TextDecoder.Decode("", 60517)
  Me.RichardsElmsRadio.RadioGroupName = TextDecoder.Decode("", 60515)
  Me.RichardsElmsRadio.Size = New Size(BinaryResources.GetInt(300), BinaryResources.GetInt(69))
  Me.RichardsElmsRadio.TabIndex = BinaryResources.GetInt(3)
  Me.RichardsElmsRadio.Text = TextDecoder.Decode("", 61554)
  '
  'BuildingCodeRadio
  '
  Me.BuildingCodeRadio.Id = TextDecoder.Decode("", 62322)
  Me.BuildingCodeRadio.Location = New Point(BinaryResources.GetInt(16), BinaryResources.GetInt(43))
  Me.BuildingCodeRadio.Name = TextDecoder.Decode("", 60414)
  Me.BuildingCodeRadio.RadioGroupName = TextDecoder.Decode("", 60515)
  Me.BuildingCodeRadio.Size = New Size(BinaryResources.GetInt(300), BinaryResources.GetInt(69))
  Me.BuildingCodeRadio.TabIndex = BinaryResources.GetInt(0)
  Me.BuildingCodeRadio.Text = TextDecoder.Decode("", 62079)
  '
  'UserDefinedRadio
  '
  Me.UserDefinedRadio.Id = TextDecoder.Decode("", 58976)
  Me.UserDefinedRadio.Location = New Point(BinaryResources.GetInt(16), BinaryResources.GetInt(23))
  Me.UserDefinedRadio.Name = TextDecoder.Decode("", 58839)
  Me.UserDefinedRadio.RadioGroupName = TextDecoder.Decode("", 60515)
  Me.UserDefinedRadio.Size = New Size(BinaryResources.GetInt(893), BinaryResources.GetInt(69))
  Me.UserDefinedRadio.TabIndex = BinaryResources.GetInt(1)
  Me.UserDefinedRadio.Text = TextDecoder.Decode("", 61293)
  '
  'DesignGroup
  '
  Me.DesignGroup.Controls.Add(Me.WallRigidRadio)
  Me.DesignGroup.Controls.Add(Me.WallFlexibleRadio)
  Me.DesignGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.DesignGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.DesignGroup.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
  Me.DesignGroup.Name = TextDecoder.Decode("", 62680)
  Me.DesignGroup.Size = New Size(BinaryResources.GetInt(2110), BinaryResources.GetInt(79))
  Me.DesignGroup.TabIndex = BinaryResources.GetInt(17)
  Me.DesignGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.DesignGroup.Text = TextDecoder.Decode("", 60121)
  '
  'WallRigidRadio
  '
  Me.WallRigidRadio.Id = TextDecoder.Decode("", 60034)
  Me.WallRigidRadio.Location = New Point(BinaryResources.GetInt(322), BinaryResources.GetInt(23))
  Me.WallRigidRadio.Name = TextDecoder.Decode("", 63167)
  Me.WallRigidRadio.Size = New Size(BinaryResources.GetInt(311), BinaryResources.GetInt(66))
  Me.WallRigidRadio.TabIndex = BinaryResources.GetInt(0)
  Me.WallRigidRadio.Text = TextDecoder.Decode("", 57574)
  '
  'WallFlexibleRadio
  '
  Me.WallFlexibleRadio.Id = TextDecoder.Decode("", 59542)
  Me.WallFlexibleRadio.Location = New Point(BinaryResources.GetInt(17), BinaryResources.GetInt(23))
  Me.WallFlexibleRadio.Name = TextDecoder.Decode("", 60306)
  Me.WallFlexibleRadio.Size = New Size(BinaryResources.GetInt(1082), BinaryResources.GetInt(66))
  Me.WallFlexibleRadio.TabIndex = BinaryResources.GetInt(1)
  Me.WallFlexibleRadio.Text = TextDecoder.Decode("", 60126)
  '
  'ActionPopupMenu
  '
  Me.ActionPopupMenu.KeepPopupsWithOffsetPlacementWithinPlacementArea = BinaryResources.GetInt(1) <> 0
  Me.ActionPopupMenu.PlacementMode = CType(BinaryResources.GetInt(2), Elegant.Ui.PopupPlacementMode)
  Me.ActionPopupMenu.Size = New Size(BinaryResources.GetInt(45), BinaryResources.GetInt(45))
  '
  'AnchorGroup
  '
  Me.AnchorGroup.Controls.Add(Me.ColumnGroupInner)
  Me.AnchorGroup.Controls.Add(Me.CodeGroup)
  Me.AnchorGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.AnchorGroup.Location = New Point(BinaryResources.GetInt(3), BinaryResources.GetInt(291))
  Me.AnchorGroup.Name = TextDecoder.Decode("", 62023)
  Me.AnchorGroup.Size = New Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1523))
  Me.AnchorGroup.TabIndex = BinaryResources.GetInt(3)
  Me.AnchorGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.AnchorGroup.Text = TextDecoder.Decode("", 61782)
  '
  'ColumnGroupInner
  '
  Me.ColumnGroupInner.Controls.Add(Me.WidthTextBox)
  Me.ColumnGroupInner.Controls.Add(Me.TopTrapLabel)
  Me.ColumnGroupInner.Controls.Add(Me.EqStateButton)
  Me.ColumnGroupInner.Controls.Add(Me.EqSButton)
  Me.ColumnGroupInner.Controls.Add(Me.AnchorButton)
  Me.ColumnGroupInner.Controls.Add(Me.BaseButton)
  Me.ColumnGroupInner.Controls.Add(Me.ActionLabel)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterThreeBox)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterThreeLabel)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterFourBox)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterFourLabel)
  Me.ColumnGroupInner.Controls.Add(Me.CoefficientBox)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterOneLabel)
  Me.ColumnGroupInner.Controls.Add(Me.BaseValueBox)
  Me.ColumnGroupInner.Controls.Add(Me.ParameterTwoLabel)
  Me.ColumnGroupInner.Dock = CType(BinaryResources.GetInt(16), DockStyle)
  Me.ColumnGroupInner.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ColumnGroupInner.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(376))
  Me.ColumnGroupInner.Name = TextDecoder.Decode("", 62519)
  Me.ColumnGroupInner.Size = New Size(BinaryResources.GetInt(840), BinaryResources.GetInt(45))
  Me.ColumnGroupInner.TabIndex = BinaryResources.GetInt(18)
  Me.ColumnGroupInner.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ColumnGroupInner.Text = TextDecoder.Decode("", 59952)
  '
  'WidthTextBox
  '
  Me.WidthTextBox.BackColor = SystemColors.Window
  Me.WidthTextBox.Id = TextDecoder.Decode("", 57408)
  Me.WidthTextBox.Location = New Point(BinaryResources.GetInt(310), BinaryResources.GetInt(331))
  Me.WidthTextBox.Name = TextDecoder.Decode("", 63624)
  Me.WidthTextBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.WidthTextBox.TabIndex = BinaryResources.GetInt(27)
  Me.WidthTextBox.Text = TextDecoder.Decode("", 59222)
  Me.WidthTextBox.Visible = BinaryResources.GetInt(1) <> 0
  '
  'TopTrapLabel
  '
  Me.TopTrapLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.TopTrapLabel.Location = New Point(BinaryResources.GetInt(17), BinaryResources.GetInt(262))
  Me.TopTrapLabel.Name = TextDecoder.Decode("", 62070)
  Me.TopTrapLabel.Size = New Size(BinaryResources.GetInt(786), BinaryResources.GetInt(260))
  Me.TopTrapLabel.TabIndex = BinaryResources.GetInt(26)
  Me.TopTrapLabel.Text = TextDecoder.Decode("", 61644)
  Me.TopTrapLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  Me.TopTrapLabel.Visible = BinaryResources.GetInt(1) <> 0
  '
  'EqStateButton
  '
  Me.EqStateButton.Id = TextDecoder.Decode("", 62022)
  Me.EqStateButton.Location = New Point(BinaryResources.GetInt(881), BinaryResources.GetInt(54))
  Me.EqStateButton.Name = TextDecoder.Decode("", 61417)
  Me.EqStateButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.EqStateButton.TabIndex = BinaryResources.GetInt(25)
  Me.EqStateButton.Text = TextDecoder.Decode("", 58065)
  '
  'EqSButton
  '
  Me.EqSButton.Id = TextDecoder.Decode("", 58969)
  Me.EqSButton.Location = New Point(BinaryResources.GetInt(881), BinaryResources.GetInt(67))
  Me.EqSButton.Name = TextDecoder.Decode("", 59397)
  Me.EqSButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.EqSButton.TabIndex = BinaryResources.GetInt(24)
  Me.EqSButton.Text = TextDecoder.Decode("", 58065)
  '
  'AnchorButton
  '
  Me.AnchorButton.Id = TextDecoder.Decode("", 61781)
  Me.AnchorButton.Location = New Point(BinaryResources.GetInt(881), BinaryResources.GetInt(379))
  Me.AnchorButton.Name = TextDecoder.Decode("", 60841)
  Me.AnchorButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.AnchorButton.TabIndex = BinaryResources.GetInt(23)
  Me.AnchorButton.Text = TextDecoder.Decode("", 58065)
  '
  'BaseButton
  '
  Me.BaseButton.Id = TextDecoder.Decode("", 60876)
  Me.BaseButton.Location = New Point(BinaryResources.GetInt(1521), BinaryResources.GetInt(67))
  Me.BaseButton.Name = TextDecoder.Decode("", 58856)
  Me.BaseButton.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(67))
  Me.BaseButton.TabIndex = BinaryResources.GetInt(22)
  Me.BaseButton.Text = TextDecoder.Decode("", 58065)
  Me.BaseButton.Visible = BinaryResources.GetInt(1) <> 0
  '
  'ActionLabel
  '
  Me.ActionLabel.Location = New Point(BinaryResources.GetInt(430), BinaryResources.GetInt(70))
  Me.ActionLabel.Name = TextDecoder.Decode("", 60203)
  Me.ActionLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(27))
  Me.ActionLabel.TabIndex = BinaryResources.GetInt(21)
  Me.ActionLabel.Text = TextDecoder.Decode("", 58694)
  '
  'ParameterThreeBox
  '
  Me.ParameterThreeBox.BackColor = SystemColors.Window
  Me.ParameterThreeBox.Id = TextDecoder.Decode("", 61351)
  Me.ParameterThreeBox.Location = New Point(BinaryResources.GetInt(1555), BinaryResources.GetInt(54))
  Me.ParameterThreeBox.Name = TextDecoder.Decode("", 59226)
  Me.ParameterThreeBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ParameterThreeBox.TabIndex = BinaryResources.GetInt(20)
  Me.ParameterThreeBox.Text = TextDecoder.Decode("", 61269)
  '
  'ParameterThreeLabel
  '
  Me.ParameterThreeLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ParameterThreeLabel.Location = New Point(BinaryResources.GetInt(318), BinaryResources.GetInt(173))
  Me.ParameterThreeLabel.Name = TextDecoder.Decode("", 60039)
  Me.ParameterThreeLabel.Size = New Size(BinaryResources.GetInt(448), BinaryResources.GetInt(72))
  Me.ParameterThreeLabel.TabIndex = BinaryResources.GetInt(19)
  Me.ParameterThreeLabel.Text = TextDecoder.Decode("", 59331)
  Me.ParameterThreeLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'ParameterFourBox
  '
  Me.ParameterFourBox.BackColor = SystemColors.Window
  Me.ParameterFourBox.Id = TextDecoder.Decode("", 63390)
  Me.ParameterFourBox.Location = New Point(BinaryResources.GetInt(1555), BinaryResources.GetInt(67))
  Me.ParameterFourBox.Name = TextDecoder.Decode("", 60578)
  Me.ParameterFourBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ParameterFourBox.TabIndex = BinaryResources.GetInt(18)
  Me.ParameterFourBox.Text = TextDecoder.Decode("", 62926)
  '
  'ParameterFourLabel
  '
  Me.ParameterFourLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ParameterFourLabel.Location = New Point(BinaryResources.GetInt(318), BinaryResources.GetInt(24))
  Me.ParameterFourLabel.Name = TextDecoder.Decode("", 61970)
  Me.ParameterFourLabel.Size = New Size(BinaryResources.GetInt(448), BinaryResources.GetInt(78))
  Me.ParameterFourLabel.TabIndex = BinaryResources.GetInt(17)
  Me.ParameterFourLabel.Text = TextDecoder.Decode("", 62619)
  Me.ParameterFourLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'CoefficientBox
  '
  Me.CoefficientBox.BackColor = SystemColors.Window
  Me.CoefficientBox.Id = TextDecoder.Decode("", 63492)
  Me.CoefficientBox.Location = New Point(BinaryResources.GetInt(1555), BinaryResources.GetInt(379))
  Me.CoefficientBox.Name = TextDecoder.Decode("", 58919)
  Me.CoefficientBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.CoefficientBox.TabIndex = BinaryResources.GetInt(16)
  Me.CoefficientBox.Text = TextDecoder.Decode("", 62067)
  '
  'ParameterOneLabel
  '
  Me.ParameterOneLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ParameterOneLabel.Location = New Point(BinaryResources.GetInt(1524), BinaryResources.GetInt(331))
  Me.ParameterOneLabel.Name = TextDecoder.Decode("", 58767)
  Me.ParameterOneLabel.Size = New Size(BinaryResources.GetInt(897), BinaryResources.GetInt(68))
  Me.ParameterOneLabel.TabIndex = BinaryResources.GetInt(15)
  Me.ParameterOneLabel.Text = TextDecoder.Decode("", 57466)
  Me.ParameterOneLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'BaseValueBox
  '
  Me.BaseValueBox.BackColor = SystemColors.Window
  Me.BaseValueBox.Id = TextDecoder.Decode("", 63337)
  Me.BaseValueBox.Location = New Point(BinaryResources.GetInt(310), BinaryResources.GetInt(67))
  Me.BaseValueBox.Name = TextDecoder.Decode("", 62470)
  Me.BaseValueBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.BaseValueBox.TabIndex = BinaryResources.GetInt(2)
  Me.BaseValueBox.Text = TextDecoder.Decode("", 59222)
  '
  'ParameterTwoLabel
  '
  Me.ParameterTwoLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ParameterTwoLabel.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(24))
  Me.ParameterTwoLabel.Name = TextDecoder.Decode("", 59441)
  Me.ParameterTwoLabel.Size = New Size(BinaryResources.GetInt(448), BinaryResources.GetInt(78))
  Me.ParameterTwoLabel.TabIndex = BinaryResources.GetInt(3)
  Me.ParameterTwoLabel.Text = TextDecoder.Decode("", 60893)
  Me.ParameterTwoLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'CodeGroup
  '
  Me.CodeGroup.Controls.Add(Me.SoilClassCombo)
  Me.CodeGroup.Controls.Add(Me.SoilClassLabel)
  Me.CodeGroup.Controls.Add(Me.CodeSelectionCombo)
  Me.CodeGroup.Controls.Add(Me.CodeLabel)
  Me.CodeGroup.Controls.Add(Me.UseCodeCheck)
  Me.CodeGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.CodeGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.CodeGroup.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
  Me.CodeGroup.Name = TextDecoder.Decode("", 63067)
  Me.CodeGroup.Size = New Size(BinaryResources.GetInt(840), BinaryResources.GetInt(290))
  Me.CodeGroup.TabIndex = BinaryResources.GetInt(17)
  Me.CodeGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.CodeGroup.Text = TextDecoder.Decode("", 59307)
  '
  'SoilClassCombo
  '
  Me.SoilClassCombo.BackColor = SystemColors.Window
  Me.SoilClassCombo.Editable = BinaryResources.GetInt(1) <> 0
  Me.SoilClassCombo.FormattingEnabled = BinaryResources.GetInt(1) <> 0
  Me.SoilClassCombo.Id = TextDecoder.Decode("", 57860)
  Me.SoilClassCombo.Location = New Point(BinaryResources.GetInt(886), BinaryResources.GetInt(80))
  Me.SoilClassCombo.Name = TextDecoder.Decode("", 57522)
  Me.SoilClassCombo.Size = New Size(BinaryResources.GetInt(893), BinaryResources.GetInt(67))
  Me.SoilClassCombo.TabIndex = BinaryResources.GetInt(15)
  Me.SoilClassCombo.TextEditorWidth = BinaryResources.GetInt(35)
  '
  'SoilClassLabel
  '
  Me.SoilClassLabel.Location = New Point(BinaryResources.GetInt(352), BinaryResources.GetInt(80))
  Me.SoilClassLabel.Name = TextDecoder.Decode("", 57671)
  Me.SoilClassLabel.Size = New Size(BinaryResources.GetInt(359), BinaryResources.GetInt(67))
  Me.SoilClassLabel.TabIndex = BinaryResources.GetInt(2)
  Me.SoilClassLabel.Text = TextDecoder.Decode("", 59811)
  Me.SoilClassLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'CodeSelectionCombo
  '
  Me.CodeSelectionCombo.BackColor = SystemColors.Window
  Me.CodeSelectionCombo.Editable = BinaryResources.GetInt(1) <> 0
  Me.CodeSelectionCombo.FormattingEnabled = BinaryResources.GetInt(1) <> 0
  Me.CodeSelectionCombo.Id = TextDecoder.Decode("", 63391)
  Me.CodeSelectionCombo.Items.AddRange(New Object() {TextDecoder.Decode("", 63637), TextDecoder.Decode("", 59954)})
  Me.CodeSelectionCombo.Location = New Point(BinaryResources.GetInt(64), BinaryResources.GetInt(21))
  Me.CodeSelectionCombo.Name = TextDecoder.Decode("", 60201)
  Me.CodeSelectionCombo.Size = New Size(BinaryResources.GetInt(343), BinaryResources.GetInt(67))
  Me.CodeSelectionCombo.TabIndex = BinaryResources.GetInt(3)
  Me.CodeSelectionCombo.Text = TextDecoder.Decode("", 63637)
  Me.CodeSelectionCombo.TextEditorWidth = BinaryResources.GetInt(322)
  '
  'CodeLabel
  '
  Me.CodeLabel.Location = New Point(BinaryResources.GetInt(307), BinaryResources.GetInt(21))
  Me.CodeLabel.Name = TextDecoder.Decode("", 62388)
  Me.CodeLabel.Size = New Size(BinaryResources.GetInt(396), BinaryResources.GetInt(67))
  Me.CodeLabel.TabIndex = BinaryResources.GetInt(0)
  Me.CodeLabel.Text = TextDecoder.Decode("", 59231)
  Me.CodeLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'UseCodeCheck
  '
  Me.UseCodeCheck.Id = TextDecoder.Decode("", 61673)
  Me.UseCodeCheck.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(26))
  Me.UseCodeCheck.Name = TextDecoder.Decode("", 58456)
  Me.UseCodeCheck.Size = New Size(BinaryResources.GetInt(360), BinaryResources.GetInt(81))
  Me.UseCodeCheck.TabIndex = BinaryResources.GetInt(1)
  Me.UseCodeCheck.Text = TextDecoder.Decode("", 63688)
  '
  'WallOptionRadio
  '
  Me.WallOptionRadio.Checked = BinaryResources.GetInt(0) <> 0
  Me.WallOptionRadio.Id = TextDecoder.Decode("", 63428)
  Me.WallOptionRadio.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.WallOptionRadio.Name = TextDecoder.Decode("", 61725)
  Me.WallOptionRadio.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(76))
  Me.WallOptionRadio.TabIndex = BinaryResources.GetInt(0)
  Me.WallOptionRadio.Text = TextDecoder.Decode("", 62072)
  Me.WallOptionRadio.WordWrap = BinaryResources.GetInt(0) <> 0
  '
  'LoadGroup
  '
  Me.LoadGroup.Controls.Add(Me.FactorComboBox)
  Me.LoadGroup.Controls.Add(Me.FirstPanel)
  Me.LoadGroup.Controls.Add(Me.RigidPanel)
  Me.LoadGroup.Controls.Add(Me.ContentPanel)
  Me.LoadGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.LoadGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.LoadGroup.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.LoadGroup.Name = TextDecoder.Decode("", 60490)
  Me.LoadGroup.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(422))
  Me.LoadGroup.TabIndex = BinaryResources.GetInt(16)
  Me.LoadGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.LoadGroup.Text = TextDecoder.Decode("", 57598)
  '
  'FactorComboBox
  '
  Me.FactorComboBox.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.FactorComboBox.DropDownStyle = CType(BinaryResources.GetInt(3), ComboBoxStyle)
  Me.FactorComboBox.FormattingEnabled = BinaryResources.GetInt(0) <> 0
  Me.FactorComboBox.Items.AddRange(New Object() {TextDecoder.Decode("", 57453), TextDecoder.Decode("", 60672), TextDecoder.Decode("", 59750), TextDecoder.Decode("", 60952), TextDecoder.Decode("", 58529), TextDecoder.Decode("", 63174), TextDecoder.Decode("", 62677), TextDecoder.Decode("", 58097), TextDecoder.Decode("", 62095)})
  Me.FactorComboBox.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(291))
  Me.FactorComboBox.Name = TextDecoder.Decode("", 58365)
  Me.FactorComboBox.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(67))
  Me.FactorComboBox.TabIndex = BinaryResources.GetInt(26)
  '
  'FirstPanel
  '
  Me.FirstPanel.Controls.Add(Me.CustomPressButton)
  Me.FirstPanel.Controls.Add(Me.ParametersGroup)
  Me.FirstPanel.Controls.Add(Me.BottomPanel)
  Me.FirstPanel.Controls.Add(Me.LeftPanel)
  Me.FirstPanel.Controls.Add(Me.TrapezoidGroupBox)
  Me.FirstPanel.Controls.Add(Me.RightPanel)
  Me.FirstPanel.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(1089))
  Me.FirstPanel.Name = TextDecoder.Decode("", 60177)
  Me.FirstPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(423))
  Me.FirstPanel.TabIndex = BinaryResources.GetInt(3)
  Me.FirstPanel.Text = TextDecoder.Decode("", 60845)
  '
  'CustomPressButton
  '
  Me.CustomPressButton.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.CustomPressButton.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(450))
  Me.CustomPressButton.Name = TextDecoder.Decode("", 61865)
  Me.CustomPressButton.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(68))
  Me.CustomPressButton.TabIndex = BinaryResources.GetInt(172)
  Me.CustomPressButton.Text = TextDecoder.Decode("", 61143)
  Me.CustomPressButton.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
  Me.CustomPressButton.Visible = BinaryResources.GetInt(1) <> 0
  '
  'ParametersGroup
  '
  Me.ParametersGroup.Controls.Add(Me.EditPanel)
  Me.ParametersGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.ParametersGroup.Enabled = BinaryResources.GetInt(1) <> 0
  Me.ParametersGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ParametersGroup.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(410))
  Me.ParametersGroup.Name = TextDecoder.Decode("", 61867)
  Me.ParametersGroup.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(410))
  Me.ParametersGroup.TabIndex = BinaryResources.GetInt(20)
  Me.ParametersGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ParametersGroup.Text = TextDecoder.Decode("", 59727)
  '
  'EditPanel
  '
  Me.EditPanel.Controls.Add(Me.ValueBoxOne)
  Me.EditPanel.Controls.Add(Me.ValueBoxTwo)
  Me.EditPanel.Controls.Add(Me.ValueBoxThree)
  Me.EditPanel.Controls.Add(Me.ValueBoxFour)
  Me.EditPanel.Controls.Add(Me.UnitLabelTwo)
  Me.EditPanel.Controls.Add(Me.UnitLabelThree)
  Me.EditPanel.Controls.Add(Me.UnitLabelFour)
  Me.EditPanel.Controls.Add(Me.UnitLabelFive)
  Me.EditPanel.Controls.Add(Me.ValueLabelThree)
  Me.EditPanel.Controls.Add(Me.ValueLabelFour)
  Me.EditPanel.Location = New Point(BinaryResources.GetInt(27), BinaryResources.GetInt(23))
  Me.EditPanel.Name = TextDecoder.Decode("", 60985)
  Me.EditPanel.Size = New Size(BinaryResources.GetInt(1556), BinaryResources.GetInt(292))
  Me.EditPanel.TabIndex = BinaryResources.GetInt(39)
  '
  'ValueBoxOne
  '
  Me.ValueBoxOne.BackColor = SystemColors.Window
  Me.ValueBoxOne.Id = TextDecoder.Decode("", 63431)
  Me.ValueBoxOne.Location = New Point(BinaryResources.GetInt(439), BinaryResources.GetInt(37))
  Me.ValueBoxOne.Name = TextDecoder.Decode("", 62263)
  Me.ValueBoxOne.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ValueBoxOne.TabIndex = BinaryResources.GetInt(81)
  '
  'ValueBoxTwo
  '
  Me.ValueBoxTwo.BackColor = SystemColors.Window
  Me.ValueBoxTwo.Id = TextDecoder.Decode("", 60453)
  Me.ValueBoxTwo.Location = New Point(BinaryResources.GetInt(439), BinaryResources.GetInt(66))
  Me.ValueBoxTwo.Name = TextDecoder.Decode("", 59417)
  Me.ValueBoxTwo.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ValueBoxTwo.TabIndex = BinaryResources.GetInt(79)
  '
  'ValueBoxThree
  '
  Me.ValueBoxThree.BackColor = SystemColors.Window
  Me.ValueBoxThree.Id = TextDecoder.Decode("", 63494)
  Me.ValueBoxThree.Location = New Point(BinaryResources.GetInt(363), BinaryResources.GetInt(37))
  Me.ValueBoxThree.Name = TextDecoder.Decode("", 58701)
  Me.ValueBoxThree.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ValueBoxThree.TabIndex = BinaryResources.GetInt(77)
  '
  'ValueBoxFour
  '
  Me.ValueBoxFour.BackColor = SystemColors.Window
  Me.ValueBoxFour.Id = TextDecoder.Decode("", 57352)
  Me.ValueBoxFour.Location = New Point(BinaryResources.GetInt(363), BinaryResources.GetInt(66))
  Me.ValueBoxFour.Name = TextDecoder.Decode("", 61882)
  Me.ValueBoxFour.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.ValueBoxFour.TabIndex = BinaryResources.GetInt(76)
  '
  'UnitLabelTwo
  '
  Me.UnitLabelTwo.Location = New Point(BinaryResources.GetInt(41), BinaryResources.GetInt(3))
  Me.UnitLabelTwo.Name = TextDecoder.Decode("", 63293)
  Me.UnitLabelTwo.Size = New Size(BinaryResources.GetInt(333), BinaryResources.GetInt(14))
  Me.UnitLabelTwo.TabIndex = BinaryResources.GetInt(37)
  Me.UnitLabelTwo.Text = TextDecoder.Decode("", 62868)
  Me.UnitLabelTwo.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'UnitLabelThree
  '
  Me.UnitLabelThree.Location = New Point(BinaryResources.GetInt(376), BinaryResources.GetInt(2))
  Me.UnitLabelThree.Name = TextDecoder.Decode("", 58337)
  Me.UnitLabelThree.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(14))
  Me.UnitLabelThree.TabIndex = BinaryResources.GetInt(257)
  Me.UnitLabelThree.Text = TextDecoder.Decode("", 62302)
  Me.UnitLabelThree.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'UnitLabelFour
  '
  Me.UnitLabelFour.Location = New Point(BinaryResources.GetInt(1535), BinaryResources.GetInt(172))
  Me.UnitLabelFour.Name = TextDecoder.Decode("", 62856)
  Me.UnitLabelFour.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.UnitLabelFour.TabIndex = BinaryResources.GetInt(256)
  Me.UnitLabelFour.Text = TextDecoder.Decode("", 60203)
  Me.UnitLabelFour.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'UnitLabelFive
  '
  Me.UnitLabelFive.Location = New Point(BinaryResources.GetInt(1084), BinaryResources.GetInt(42))
  Me.UnitLabelFive.Name = TextDecoder.Decode("", 63151)
  Me.UnitLabelFive.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.UnitLabelFive.TabIndex = BinaryResources.GetInt(82)
  Me.UnitLabelFive.Text = TextDecoder.Decode("", 60203)
  Me.UnitLabelFive.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'ValueLabelThree
  '
  Me.ValueLabelThree.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(37))
  Me.ValueLabelThree.Name = TextDecoder.Decode("", 60889)
  Me.ValueLabelThree.Size = New Size(BinaryResources.GetInt(334), BinaryResources.GetInt(66))
  Me.ValueLabelThree.TabIndex = BinaryResources.GetInt(43)
  Me.ValueLabelThree.Text = TextDecoder.Decode("", 60312)
  Me.ValueLabelThree.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'ValueLabelFour
  '
  Me.ValueLabelFour.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.ValueLabelFour.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(68))
  Me.ValueLabelFour.Name = TextDecoder.Decode("", 58144)
  Me.ValueLabelFour.Size = New Size(BinaryResources.GetInt(321), BinaryResources.GetInt(14))
  Me.ValueLabelFour.TabIndex = BinaryResources.GetInt(75)
  Me.ValueLabelFour.Text = TextDecoder.Decode("", 61818)
  Me.ValueLabelFour.TextAlignment = CType(BinaryResources.GetInt(2112), ContentAlignment)
  '
  'BottomPanel
  '
  Me.BottomPanel.BackColor = Color.CornflowerBlue
  Me.BottomPanel.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.BottomPanel.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(458))
  Me.BottomPanel.Name = TextDecoder.Decode("", 57990)
  Me.BottomPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(3))
  Me.BottomPanel.TabIndex = BinaryResources.GetInt(25)
  Me.BottomPanel.Text = TextDecoder.Decode("", 57990)
  Me.BottomPanel.UseVisualThemeForBackground = BinaryResources.GetInt(1) <> 0
  '
  'LeftPanel
  '
  Me.LeftPanel.BackColor = Color.CornflowerBlue
  Me.LeftPanel.Controls.Add(Me.WarningLabel)
  Me.LeftPanel.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.LeftPanel.ForeColor = Color.Black
  Me.LeftPanel.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(332))
  Me.LeftPanel.Name = TextDecoder.Decode("", 59775)
  Me.LeftPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(25))
  Me.LeftPanel.TabIndex = BinaryResources.GetInt(24)
  Me.LeftPanel.Text = TextDecoder.Decode("", 61176)
  Me.LeftPanel.UseVisualThemeForBackground = BinaryResources.GetInt(1) <> 0
  '
  'WarningLabel
  '
  Me.WarningLabel.AutoSize = BinaryResources.GetInt(0) <> 0
  Me.WarningLabel.Dock = CType(BinaryResources.GetInt(16), DockStyle)
  Me.WarningLabel.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.WarningLabel.Name = TextDecoder.Decode("", 57485)
  Me.WarningLabel.Size = New Size(BinaryResources.GetInt(1554), BinaryResources.GetInt(24))
  Me.WarningLabel.TabIndex = BinaryResources.GetInt(1)
  Me.WarningLabel.Text = TextDecoder.Decode("", 60593)
  '
  'TrapezoidGroupBox
  '
  Me.TrapezoidGroupBox.Controls.Add(Me.SecondaryComboBox)
  Me.TrapezoidGroupBox.Controls.Add(Me.UseCustomTrapezoidCheckBox)
  Me.TrapezoidGroupBox.Controls.Add(Me.CustomPanel)
  Me.TrapezoidGroupBox.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.TrapezoidGroupBox.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(14))
  Me.TrapezoidGroupBox.Name = TextDecoder.Decode("", 60976)
  Me.TrapezoidGroupBox.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(54))
  Me.TrapezoidGroupBox.TabIndex = BinaryResources.GetInt(27)
  Me.TrapezoidGroupBox.TabStop = BinaryResources.GetInt(1) <> 0
  Me.TrapezoidGroupBox.Text = TextDecoder.Decode("", 59093)
  Me.TrapezoidGroupBox.Visible = BinaryResources.GetInt(1) <> 0
  '
  'SecondaryComboBox
  '
  Me.SecondaryComboBox.DropDownStyle = CType(BinaryResources.GetInt(3), ComboBoxStyle)
  Me.SecondaryComboBox.FormattingEnabled = BinaryResources.GetInt(0) <> 0
  Me.SecondaryComboBox.Items.AddRange(New Object() {TextDecoder.Decode("", 58097), TextDecoder.Decode("", 61903)})
  Me.SecondaryComboBox.Location = New Point(BinaryResources.GetInt(14), BinaryResources.GetInt(75))
  Me.SecondaryComboBox.Name = TextDecoder.Decode("", 57388)
  Me.SecondaryComboBox.Size = New Size(BinaryResources.GetInt(1559), BinaryResources.GetInt(67))
  Me.SecondaryComboBox.TabIndex = BinaryResources.GetInt(334)
  '
  'UseCustomTrapezoidCheckBox
  '
  Me.UseCustomTrapezoidCheckBox.AutoSize = BinaryResources.GetInt(0) <> 0
  Me.UseCustomTrapezoidCheckBox.Location = New Point(BinaryResources.GetInt(3), BinaryResources.GetInt(25))
  Me.UseCustomTrapezoidCheckBox.Name = TextDecoder.Decode("", 61983)
  Me.UseCustomTrapezoidCheckBox.Size = New Size(BinaryResources.GetInt(322), BinaryResources.GetInt(28))
  Me.UseCustomTrapezoidCheckBox.TabIndex = BinaryResources.GetInt(1)
  Me.UseCustomTrapezoidCheckBox.Text = TextDecoder.Decode("", 63721)
  Me.UseCustomTrapezoidCheckBox.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
  '
  'CustomPanel
  '
  Me.CustomPanel.Controls.Add(Me.MinLabel)
  Me.CustomPanel.Controls.Add(Me.MaxLabel)
  Me.CustomPanel.Controls.Add(Me.TopTrapTextBox)
  Me.CustomPanel.Location = New Point(BinaryResources.GetInt(846), BinaryResources.GetInt(17))
  Me.CustomPanel.Name = TextDecoder.Decode("", 58182)
  Me.CustomPanel.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.CustomPanel.TabIndex = BinaryResources.GetInt(291)
  Me.CustomPanel.Visible = BinaryResources.GetInt(1) <> 0
  '
  'MinLabel
  '
  Me.MinLabel.Location = New Point(BinaryResources.GetInt(1102), BinaryResources.GetInt(15))
  Me.MinLabel.Name = TextDecoder.Decode("", 61959)
  Me.MinLabel.Size = New Size(BinaryResources.GetInt(71), BinaryResources.GetInt(27))
  Me.MinLabel.TabIndex = BinaryResources.GetInt(286)
  Me.MinLabel.Text = TextDecoder.Decode("", 60699)
  '
  'MaxLabel
  '
  Me.MaxLabel.Location = New Point(BinaryResources.GetInt(0), BinaryResources.GetInt(3))
  Me.MaxLabel.Name = TextDecoder.Decode("", 60098)
  Me.MaxLabel.Size = New Size(BinaryResources.GetInt(312), BinaryResources.GetInt(14))
  Me.MaxLabel.TabIndex = BinaryResources.GetInt(288)
  Me.MaxLabel.Text = TextDecoder.Decode("", 62426)
  Me.MaxLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'TopTrapTextBox
  '
  Me.TopTrapTextBox.BackColor = SystemColors.Window
  Me.TopTrapTextBox.Id = TextDecoder.Decode("", 57617)
  Me.TopTrapTextBox.Location = New Point(BinaryResources.GetInt(285), BinaryResources.GetInt(0))
  Me.TopTrapTextBox.Name = TextDecoder.Decode("", 61225)
  Me.TopTrapTextBox.Size = New Size(BinaryResources.GetInt(174), BinaryResources.GetInt(67))
  Me.TopTrapTextBox.TabIndex = BinaryResources.GetInt(342)
  Me.TopTrapTextBox.Text = TextDecoder.Decode("", 59222)
  Me.TopTrapTextBox.TextEditorWidth = BinaryResources.GetInt(172)
  '
  'RightPanel
  '
  Me.RightPanel.Controls.Add(Me.InputLabel)
  Me.RightPanel.Controls.Add(Me.CodeValueTextBox)
  Me.RightPanel.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.RightPanel.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.RightPanel.Name = TextDecoder.Decode("", 62030)
  Me.RightPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(14))
  Me.RightPanel.TabIndex = BinaryResources.GetInt(26)
  Me.RightPanel.Text = TextDecoder.Decode("", 62030)
  '
  'InputLabel
  '
  Me.InputLabel.Location = New Point(BinaryResources.GetInt(351), BinaryResources.GetInt(0))
  Me.InputLabel.Name = TextDecoder.Decode("", 58352)
  Me.InputLabel.Size = New Size(BinaryResources.GetInt(69), BinaryResources.GetInt(14))
  Me.InputLabel.TabIndex = BinaryResources.GetInt(290)
  Me.InputLabel.Text = TextDecoder.Decode("", 62471)
  Me.InputLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'CodeValueTextBox
  '
  Me.CodeValueTextBox.BackColor = SystemColors.Window
  Me.CodeValueTextBox.Id = TextDecoder.Decode("", 58667)
  Me.CodeValueTextBox.Location = New Point(BinaryResources.GetInt(1538), BinaryResources.GetInt(1))
  Me.CodeValueTextBox.Name = TextDecoder.Decode("", 59904)
  Me.CodeValueTextBox.Size = New Size(BinaryResources.GetInt(379), BinaryResources.GetInt(67))
  Me.CodeValueTextBox.TabIndex = BinaryResources.GetInt(294)
  Me.CodeValueTextBox.Text = TextDecoder.Decode("", 59222)
  Me.CodeValueTextBox.TextEditorWidth = BinaryResources.GetInt(312)
  '
  'RigidPanel
  '
  Me.RigidPanel.Controls.Add(Me.WallOptionRadio)
  Me.RigidPanel.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.RigidPanel.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(76))
  Me.RigidPanel.Name = TextDecoder.Decode("", 58928)
  Me.RigidPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(79))
  Me.RigidPanel.TabIndex = BinaryResources.GetInt(15)
  Me.RigidPanel.Text = TextDecoder.Decode("", 60845)
  '
  'ContentPanel
  '
  Me.ContentPanel.BackColor = Color.CornflowerBlue
  Me.ContentPanel.Controls.Add(Me.NoteLabel2)
  Me.ContentPanel.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.ContentPanel.ForeColor = Color.Black
  Me.ContentPanel.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
  Me.ContentPanel.Name = TextDecoder.Decode("", 60527)
  Me.ContentPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(25))
  Me.ContentPanel.TabIndex = BinaryResources.GetInt(25)
  Me.ContentPanel.Text = TextDecoder.Decode("", 60001)
  Me.ContentPanel.UseVisualThemeForBackground = BinaryResources.GetInt(1) <> 0
  '
  'NoteLabel2
  '
  Me.NoteLabel2.AutoSize = BinaryResources.GetInt(0) <> 0
  Me.NoteLabel2.Dock = CType(BinaryResources.GetInt(2), DockStyle)
  Me.NoteLabel2.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.NoteLabel2.Name = TextDecoder.Decode("", 62076)
  Me.NoteLabel2.Size = New Size(BinaryResources.GetInt(802), BinaryResources.GetInt(24))
  Me.NoteLabel2.TabIndex = BinaryResources.GetInt(0)
  Me.NoteLabel2.Text = TextDecoder.Decode("", 58854)
  '
  'ResultsGroup
  '
  Me.ResultsGroup.Controls.Add(Me.LockCheckBox)
  Me.ResultsGroup.Controls.Add(Me.CustomCheckBox)
  Me.ResultsGroup.Controls.Add(Me.OptionsPanel)
  Me.ResultsGroup.Controls.Add(Me.AlluvialOption)
  Me.ResultsGroup.Controls.Add(Me.FirstOptionRadio)
  Me.ResultsGroup.Controls.Add(Me.RigidOptionTwoRadio)
  Me.ResultsGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.ResultsGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ResultsGroup.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(422))
  Me.ResultsGroup.Name = TextDecoder.Decode("", 60995)
  Me.ResultsGroup.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(33))
  Me.ResultsGroup.TabIndex = BinaryResources.GetInt(18)
  Me.ResultsGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ResultsGroup.Text = TextDecoder.Decode("", 60317)
  '
  'LockCheckBox
  '
  Me.LockCheckBox.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.LockCheckBox.Id = TextDecoder.Decode("", 62826)
  Me.LockCheckBox.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(78))
  Me.LockCheckBox.Name = TextDecoder.Decode("", 60087)
  Me.LockCheckBox.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(66))
  Me.LockCheckBox.TabIndex = BinaryResources.GetInt(16)
  Me.LockCheckBox.Text = TextDecoder.Decode("", 62457)
  '
  'CustomCheckBox
  '
  Me.CustomCheckBox.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.CustomCheckBox.Id = TextDecoder.Decode("", 59386)
  Me.CustomCheckBox.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(306))
  Me.CustomCheckBox.Name = TextDecoder.Decode("", 60975)
  Me.CustomCheckBox.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(66))
  Me.CustomCheckBox.TabIndex = BinaryResources.GetInt(15)
  Me.CustomCheckBox.Text = TextDecoder.Decode("", 62108)
  '
  'OptionsPanel
  '
  Me.OptionsPanel.Controls.Add(Me.SectionLabel)
  Me.OptionsPanel.Controls.Add(Me.EqRuBox)
  Me.OptionsPanel.Controls.Add(Me.EqRuLabel)
  Me.OptionsPanel.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.OptionsPanel.Location = New Point(BinaryResources.GetInt(2), BinaryResources.GetInt(333))
  Me.OptionsPanel.Name = TextDecoder.Decode("", 62284)
  Me.OptionsPanel.Size = New Size(BinaryResources.GetInt(885), BinaryResources.GetInt(71))
  Me.OptionsPanel.TabIndex = BinaryResources.GetInt(2)
  Me.OptionsPanel.Text = TextDecoder.Decode("", 59775)
  '
  'SectionLabel
  '
  Me.SectionLabel.Location = New Point(BinaryResources.GetInt(437), BinaryResources.GetInt(15))
  Me.SectionLabel.Name = TextDecoder.Decode("", 58982)
  Me.SectionLabel.Size = New Size(BinaryResources.GetInt(256), BinaryResources.GetInt(14))
  Me.SectionLabel.TabIndex = BinaryResources.GetInt(257)
  Me.SectionLabel.Text = TextDecoder.Decode("", 59215)
  Me.SectionLabel.TextAlignment = CType(BinaryResources.GetInt(27), ContentAlignment)
  '
  'EqRuBox
  '
  Me.EqRuBox.BackColor = SystemColors.Window
  Me.EqRuBox.Id = TextDecoder.Decode("", 62774)
  Me.EqRuBox.Location = New Point(BinaryResources.GetInt(1529), BinaryResources.GetInt(0))
  Me.EqRuBox.Name = TextDecoder.Decode("", 59910)
  Me.EqRuBox.Size = New Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
  Me.EqRuBox.TabIndex = BinaryResources.GetInt(20)
  '
  'EqRuLabel
  '
  Me.EqRuLabel.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.EqRuLabel.Location = New Point(BinaryResources.GetInt(0), BinaryResources.GetInt(0))
  Me.EqRuLabel.Name = TextDecoder.Decode("", 61497)
  Me.EqRuLabel.Size = New Size(BinaryResources.GetInt(421), BinaryResources.GetInt(69))
  Me.EqRuLabel.TabIndex = BinaryResources.GetInt(19)
  Me.EqRuLabel.Text = TextDecoder.Decode("", 61155)
  Me.EqRuLabel.TextAlignment = CType(BinaryResources.GetInt(291), ContentAlignment)
  '
  'AlluvialOption
  '
  Me.AlluvialOption.Id = TextDecoder.Decode("", 58628)
  Me.AlluvialOption.Location = New Point(BinaryResources.GetInt(431), BinaryResources.GetInt(21))
  Me.AlluvialOption.Name = TextDecoder.Decode("", 62187)
  Me.AlluvialOption.RadioGroupName = TextDecoder.Decode("", 59556)
  Me.AlluvialOption.Size = New Size(BinaryResources.GetInt(1516), BinaryResources.GetInt(69))
  Me.AlluvialOption.TabIndex = BinaryResources.GetInt(3)
  Me.AlluvialOption.Text = TextDecoder.Decode("", 57714)
  '
  'FirstOptionRadio
  '
  Me.FirstOptionRadio.Id = TextDecoder.Decode("", 60091)
  Me.FirstOptionRadio.Location = New Point(BinaryResources.GetInt(289), BinaryResources.GetInt(21))
  Me.FirstOptionRadio.Name = TextDecoder.Decode("", 58114)
  Me.FirstOptionRadio.RadioGroupName = TextDecoder.Decode("", 59556)
  Me.FirstOptionRadio.Size = New Size(BinaryResources.GetInt(389), BinaryResources.GetInt(69))
  Me.FirstOptionRadio.TabIndex = BinaryResources.GetInt(0)
  Me.FirstOptionRadio.Text = TextDecoder.Decode("", 59293)
  '
  'RigidOptionTwoRadio
  '
  Me.RigidOptionTwoRadio.Id = TextDecoder.Decode("", 62939)
  Me.RigidOptionTwoRadio.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(24))
  Me.RigidOptionTwoRadio.Name = TextDecoder.Decode("", 60054)
  Me.RigidOptionTwoRadio.RadioGroupName = TextDecoder.Decode("", 59556)
  Me.RigidOptionTwoRadio.Size = New Size(BinaryResources.GetInt(448), BinaryResources.GetInt(42))
  Me.RigidOptionTwoRadio.TabIndex = BinaryResources.GetInt(1)
  Me.RigidOptionTwoRadio.Text = TextDecoder.Decode("", 60955)
  '
  'HostPanel
  '
  Me.HostPanel.Controls.Add(Me.OptionsGroup)
  Me.HostPanel.Controls.Add(Me.ResultsGroup2)
  Me.HostPanel.Controls.Add(Me.SourceGroup)
  Me.HostPanel.Controls.Add(Me.ResultsGroup)
  Me.HostPanel.Controls.Add(Me.LoadGroup)
  Me.HostPanel.Location = New Point(BinaryResources.GetInt(834), BinaryResources.GetInt(3))
  Me.HostPanel.Name = TextDecoder.Decode("", 57988)
  Me.HostPanel.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(2115))
  Me.HostPanel.TabIndex = BinaryResources.GetInt(21)
  '
  'OptionsGroup
  '
  Me.OptionsGroup.Controls.Add(Me.ExtraCheck)
  Me.OptionsGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.OptionsGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.OptionsGroup.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(2080))
  Me.OptionsGroup.Name = TextDecoder.Decode("", 63473)
  Me.OptionsGroup.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(37))
  Me.OptionsGroup.TabIndex = BinaryResources.GetInt(21)
  Me.OptionsGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.OptionsGroup.Text = TextDecoder.Decode("", 61024)
  '
  'ExtraCheck
  '
  Me.ExtraCheck.Checked = BinaryResources.GetInt(0) <> 0
  Me.ExtraCheck.CheckState = CType(BinaryResources.GetInt(0), CheckState)
  Me.ExtraCheck.Id = TextDecoder.Decode("", 63498)
  Me.ExtraCheck.Location = New Point(BinaryResources.GetInt(19), BinaryResources.GetInt(26))
  Me.ExtraCheck.Name = TextDecoder.Decode("", 58292)
  Me.ExtraCheck.Size = New Size(BinaryResources.GetInt(454), BinaryResources.GetInt(67))
  Me.ExtraCheck.TabIndex = BinaryResources.GetInt(1)
  Me.ExtraCheck.Text = TextDecoder.Decode("", 62903)
  '
  'ResultsGroup2
  '
  Me.ResultsGroup2.Controls.Add(Me.AutoCheck)
  Me.ResultsGroup2.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.ResultsGroup2.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.ResultsGroup2.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(2116))
  Me.ResultsGroup2.Name = TextDecoder.Decode("", 57976)
  Me.ResultsGroup2.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(258))
  Me.ResultsGroup2.TabIndex = BinaryResources.GetInt(20)
  Me.ResultsGroup2.TabStop = BinaryResources.GetInt(1) <> 0
  Me.ResultsGroup2.Text = TextDecoder.Decode("", 63421)
  '
  'AutoCheck
  '
  Me.AutoCheck.Id = TextDecoder.Decode("", 60391)
  Me.AutoCheck.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(24))
  Me.AutoCheck.Name = TextDecoder.Decode("", 61320)
  Me.AutoCheck.Size = New Size(BinaryResources.GetInt(1199), BinaryResources.GetInt(73))
  Me.AutoCheck.TabIndex = BinaryResources.GetInt(1)
  Me.AutoCheck.Text = TextDecoder.Decode("", 58310)
  '
  'SourceGroup
  '
  Me.SourceGroup.Controls.Add(Me.RockOption)
  Me.SourceGroup.Controls.Add(Me.SoilOption)
  Me.SourceGroup.Dock = CType(BinaryResources.GetInt(0), DockStyle)
  Me.SourceGroup.ForeColor = Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
  Me.SourceGroup.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(65))
  Me.SourceGroup.Name = TextDecoder.Decode("", 62431)
  Me.SourceGroup.Size = New Size(BinaryResources.GetInt(2114), BinaryResources.GetInt(263))
  Me.SourceGroup.TabIndex = BinaryResources.GetInt(19)
  Me.SourceGroup.TabStop = BinaryResources.GetInt(1) <> 0
  Me.SourceGroup.Text = TextDecoder.Decode("", 63306)
  '
  'RockOption
  '
  Me.RockOption.Id = TextDecoder.Decode("", 60406)
  Me.RockOption.Location = New Point(BinaryResources.GetInt(442), BinaryResources.GetInt(27))
  Me.RockOption.Name = TextDecoder.Decode("", 63537)
  Me.RockOption.RadioGroupName = TextDecoder.Decode("", 59965)
  Me.RockOption.Size = New Size(BinaryResources.GetInt(1096), BinaryResources.GetInt(73))
  Me.RockOption.TabIndex = BinaryResources.GetInt(0)
  Me.RockOption.Text = TextDecoder.Decode("", 60287)
  Me.RockOption.WordWrap = BinaryResources.GetInt(0) <> 0
  '
  'SoilOption
  '
  Me.SoilOption.Id = TextDecoder.Decode("", 61177)
  Me.SoilOption.Location = New Point(BinaryResources.GetInt(18), BinaryResources.GetInt(26))
  Me.SoilOption.Name = TextDecoder.Decode("", 62673)
  Me.SoilOption.RadioGroupName = TextDecoder.Decode("", 59965)
  Me.SoilOption.Size = New Size(BinaryResources.GetInt(1096), BinaryResources.GetInt(73))
  Me.SoilOption.TabIndex = BinaryResources.GetInt(1)
  Me.SoilOption.Text = TextDecoder.Decode("", 60849)
  Me.SoilOption.WordWrap = BinaryResources.GetInt(0) <> 0
  '
  'BuildingsMenu
  '
  Me.BuildingsMenu.Items.AddRange(New ToolStripItem() {Me.BuildingsCat1Item, Me.BuildingsCat2Item, Me.BuildingsCat3Item, Me.BuildingsCat4Item, Me.BuildingsCat5Item})
  Me.BuildingsMenu.Name = TextDecoder.Decode("", 62129)
  Me.BuildingsMenu.Size = New Size(BinaryResources.GetInt(381), BinaryResources.GetInt(360))
  '
  'BuildingsCat1Item
  '
  Me.BuildingsCat1Item.DisplayStyle = CType(BinaryResources.GetInt(0), ToolStripItemDisplayStyle)
  Me.BuildingsCat1Item.ImageAlign = CType(BinaryResources.GetInt(291), ContentAlignment)
  Me.BuildingsCat1Item.Name = TextDecoder.Decode("", 61937)
  Me.BuildingsCat1Item.Size = New Size(BinaryResources.GetInt(380), BinaryResources.GetInt(68))
  Me.BuildingsCat1Item.Tag = TextDecoder.Decode("", 62369)
  Me.BuildingsCat1Item.Text = TextDecoder.Decode("", 61359)
  Me.BuildingsCat1Item.TextAlign = CType(BinaryResources.GetInt(27), ContentAlignment)
  Me.BuildingsCat1Item.TextImageRelation = CType(BinaryResources.GetInt(19), TextImageRelation)
  '
  'BuildingsCat2Item
  '
  Me.BuildingsCat2Item.Name = TextDecoder.Decode("", 60885)
  Me.BuildingsCat2Item.Size = New Size(BinaryResources.GetInt(380), BinaryResources.GetInt(68))
  Me.BuildingsCat2Item.Tag = TextDecoder.Decode("", 60642)
  Me.BuildingsCat2Item.Text = TextDecoder.Decode("", 62850)
  '
  'BuildingsCat3Item
  '
  Me.BuildingsCat3Item.Name = TextDecoder.Decode("", 61663)
  Me.BuildingsCat3Item.Size = New Size(BinaryResources.GetInt(380), BinaryResources.GetInt(68))
  Me.BuildingsCat3Item.Tag = TextDecoder.Decode("", 61961)
  Me.BuildingsCat3Item.Text = TextDecoder.Decode("", 63267)
  '
  'BuildingsCat4Item
  '
  Me.BuildingsCat4Item.Name = TextDecoder.Decode("", 60677)
  Me.BuildingsCat4Item.Size = New Size(BinaryResources.GetInt(380), BinaryResources.GetInt(68))
  Me.BuildingsCat4Item.Tag = TextDecoder.Decode("", 60021)
  Me.BuildingsCat4Item.Text = TextDecoder.Decode("", 61144)
  '
  'BuildingsCat5Item
  '
  Me.BuildingsCat5Item.Name = TextDecoder.Decode("", 59884)
  Me.BuildingsCat5Item.Size = New Size(BinaryResources.GetInt(380), BinaryResources.GetInt(68))
  Me.BuildingsCat5Item.Tag = TextDecoder.Decode("", 61961)
  Me.BuildingsCat5Item.Text = TextDecoder.Decode("", 61504)
  '
  'ContextMenuVmax
  '
  Me.ContextMenuVmax.Items.AddRange(New ToolStripItem() {Me.VmaxRockItem, Me.VmaxOtherItem})
  Me.ContextMenuVmax.Name = TextDecoder.Decode("", 59955)
  Me.ContextMenuVmax.Size = New Size(BinaryResources.GetInt(889), BinaryResources.GetInt(174))
  '
  'VmaxRockItem
  '
  Me.VmaxRockItem.Name = TextDecoder.Decode("", 58330)
  Me.VmaxRockItem.Size = New Size(BinaryResources.GetInt(1373), BinaryResources.GetInt(68))
  Me.VmaxRockItem.Tag = TextDecoder.Decode("", 61184)
  Me.VmaxRockItem.Text = TextDecoder.Decode("", 61984)
  '
  'VmaxOtherItem
  '
  Me.VmaxOtherItem.Name = TextDecoder.Decode("", 59734)
  Me.VmaxOtherItem.Size = New Size(BinaryResources.GetInt(1373), BinaryResources.GetInt(68))
  Me.VmaxOtherItem.Tag = TextDecoder.Decode("", 62156)
  Me.VmaxOtherItem.Text = TextDecoder.Decode("", 62844)
  '
  'ContextMenuABase
  '
  Me.ContextMenuABase.Items.AddRange(New ToolStripItem() {Me.Zone1Item, Me.Zone2Item, Me.Zone3Item, Me.Zone4Item, Me.Zone1MenuItem, Me.MenuItemSix})
  Me.ContextMenuABase.Name = TextDecoder.Decode("", 61599)
  Me.ContextMenuABase.Size = New Size(BinaryResources.GetInt(44), BinaryResources.GetInt(32))
  '
  'Zone1Item
  '
  Me.Zone1Item.Name = TextDecoder.Decode("", 62101)
  Me.Zone1Item.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.Zone1Item.Tag = TextDecoder.Decode("", 63547)
  Me.Zone1Item.Text = TextDecoder.Decode("", 58283)
  Me.Zone1Item.Visible = BinaryResources.GetInt(1) <> 0
  '
  'Zone2Item
  '
  Me.Zone2Item.Name = TextDecoder.Decode("", 62040)
  Me.Zone2Item.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.Zone2Item.Tag = TextDecoder.Decode("", 58717)
  Me.Zone2Item.Text = TextDecoder.Decode("", 60127)
  Me.Zone2Item.Visible = BinaryResources.GetInt(1) <> 0
  '
  'Zone3Item
  '
  Me.Zone3Item.Name = TextDecoder.Decode("", 61781)
  Me.Zone3Item.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.Zone3Item.Tag = TextDecoder.Decode("", 62156)
  Me.Zone3Item.Text = TextDecoder.Decode("", 60134)
  Me.Zone3Item.Visible = BinaryResources.GetInt(1) <> 0
  '
  'Zone4Item
  '
  Me.Zone4Item.AutoSize = BinaryResources.GetInt(1) <> 0
  Me.Zone4Item.Name = TextDecoder.Decode("", 62219)
  Me.Zone4Item.Size = New Size(BinaryResources.GetInt(1068), BinaryResources.GetInt(68))
  Me.Zone4Item.Tag = TextDecoder.Decode("", 61184)
  Me.Zone4Item.Text = TextDecoder.Decode("", 60485)
  Me.Zone4Item.Visible = BinaryResources.GetInt(1) <> 0
  '
  'Zone1MenuItem
  '
  Me.Zone1MenuItem.Name = TextDecoder.Decode("", 63506)
  Me.Zone1MenuItem.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.Zone1MenuItem.Text = TextDecoder.Decode("", 63138)
  Me.Zone1MenuItem.Visible = BinaryResources.GetInt(1) <> 0
  '
  'MenuItemSix
  '
  Me.MenuItemSix.Name = TextDecoder.Decode("", 58202)
  Me.MenuItemSix.Size = New Size(BinaryResources.GetInt(378), BinaryResources.GetInt(68))
  Me.MenuItemSix.Text = TextDecoder.Decode("", 62199)
  Me.MenuItemSix.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatAMenu
  '
  Me.CatAMenu.Items.AddRange(New ToolStripItem() {Me.CatAItemOne, Me.CatAItemTwo, Me.CatAMenuItem, Me.CatCMenuItem, Me.CatAItemThree, Me.CatBMenuItem, Me.CatOtherMenuItem})
  Me.CatAMenu.Name = TextDecoder.Decode("", 63740)
  Me.CatAMenu.Size = New Size(BinaryResources.GetInt(421), BinaryResources.GetInt(343))
  '
  'CatAItemOne
  '
  Me.CatAItemOne.DisplayStyle = CType(BinaryResources.GetInt(0), ToolStripItemDisplayStyle)
  Me.CatAItemOne.Name = TextDecoder.Decode("", 63145)
  Me.CatAItemOne.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatAItemOne.Tag = TextDecoder.Decode("", 61616)
  Me.CatAItemOne.Text = TextDecoder.Decode("", 58633)
  Me.CatAItemOne.TextAlign = CType(BinaryResources.GetInt(27), ContentAlignment)
  Me.CatAItemOne.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatAItemTwo
  '
  Me.CatAItemTwo.DisplayStyle = CType(BinaryResources.GetInt(0), ToolStripItemDisplayStyle)
  Me.CatAItemTwo.Name = TextDecoder.Decode("", 61151)
  Me.CatAItemTwo.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatAItemTwo.Tag = TextDecoder.Decode("", 58391)
  Me.CatAItemTwo.Text = TextDecoder.Decode("", 59150)
  Me.CatAItemTwo.TextAlign = CType(BinaryResources.GetInt(27), ContentAlignment)
  Me.CatAItemTwo.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatAMenuItem
  '
  Me.CatAMenuItem.Name = TextDecoder.Decode("", 63456)
  Me.CatAMenuItem.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatAMenuItem.Tag = TextDecoder.Decode("", 58391)
  Me.CatAMenuItem.Text = TextDecoder.Decode("", 60499)
  Me.CatAMenuItem.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatCMenuItem
  '
  Me.CatCMenuItem.Name = TextDecoder.Decode("", 58384)
  Me.CatCMenuItem.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatCMenuItem.Tag = TextDecoder.Decode("", 58391)
  Me.CatCMenuItem.Text = TextDecoder.Decode("", 63001)
  Me.CatCMenuItem.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatAItemThree
  '
  Me.CatAItemThree.DisplayStyle = CType(BinaryResources.GetInt(0), ToolStripItemDisplayStyle)
  Me.CatAItemThree.Name = TextDecoder.Decode("", 58917)
  Me.CatAItemThree.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatAItemThree.Tag = TextDecoder.Decode("", 58801)
  Me.CatAItemThree.Text = TextDecoder.Decode("", 59645)
  Me.CatAItemThree.TextAlign = CType(BinaryResources.GetInt(27), ContentAlignment)
  Me.CatAItemThree.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatBMenuItem
  '
  Me.CatBMenuItem.Name = TextDecoder.Decode("", 59678)
  Me.CatBMenuItem.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatBMenuItem.Tag = TextDecoder.Decode("", 58240)
  Me.CatBMenuItem.Text = TextDecoder.Decode("", 63000)
  Me.CatBMenuItem.Visible = BinaryResources.GetInt(1) <> 0
  '
  'CatOtherMenuItem
  '
  Me.CatOtherMenuItem.Name = TextDecoder.Decode("", 63463)
  Me.CatOtherMenuItem.Size = New Size(BinaryResources.GetInt(398), BinaryResources.GetInt(68))
  Me.CatOtherMenuItem.Text = TextDecoder.Decode("", 59773)
  Me.CatOtherMenuItem.Visible = BinaryResources.GetInt(1) <> 0
  '
  'ContextMenuEqR
  '
  Me.ContextMenuEqR.Items.AddRange(New ToolStripItem() {Me.SetRTo1Item, Me.SetRAdmitableItem, Me.SetRAdmitableEqItem})
  Me.ContextMenuEqR.Name = TextDecoder.Decode("", 61151)
  Me.ContextMenuEqR.Size = New Size(BinaryResources.GetInt(1091), BinaryResources.GetInt(295))
  '
  'SetRTo1Item
  '
  Me.SetRTo1Item.Name = TextDecoder.Decode("", 59444)
  Me.SetRTo1Item.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.SetRTo1Item.Tag = TextDecoder.Decode("", 61616)
  Me.SetRTo1Item.Text = TextDecoder.Decode("", 60480)
  '
  'SetRAdmitableItem
  '
  Me.SetRAdmitableItem.Name = TextDecoder.Decode("", 57347)
  Me.SetRAdmitableItem.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.SetRAdmitableItem.Text = TextDecoder.Decode("", 58562)
  '
  'SetRAdmitableEqItem
  '
  Me.SetRAdmitableEqItem.Name = TextDecoder.Decode("", 60350)
  Me.SetRAdmitableEqItem.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.SetRAdmitableEqItem.Text = TextDecoder.Decode("", 62523)
  '
  'AnchorContextMenu
  '
  Me.AnchorContextMenu.Items.AddRange(New ToolStripItem() {Me.TopoAItemOne, Me.TopoAItemTwo, Me.TopoAItemThree, Me.TopoAItemFour})
  Me.AnchorContextMenu.Name = TextDecoder.Decode("", 60718)
  Me.AnchorContextMenu.Size = New Size(BinaryResources.GetInt(324), BinaryResources.GetInt(786))
  '
  'TopoAItemOne
  '
  Me.TopoAItemOne.Name = TextDecoder.Decode("", 61485)
  Me.TopoAItemOne.Size = New Size(BinaryResources.GetInt(2097), BinaryResources.GetInt(68))
  Me.TopoAItemOne.Tag = TextDecoder.Decode("", 61616)
  Me.TopoAItemOne.Text = TextDecoder.Decode("", 62302)
  '
  'TopoAItemTwo
  '
  Me.TopoAItemTwo.Name = TextDecoder.Decode("", 60677)
  Me.TopoAItemTwo.Size = New Size(BinaryResources.GetInt(2097), BinaryResources.GetInt(68))
  Me.TopoAItemTwo.Tag = TextDecoder.Decode("", 60642)
  Me.TopoAItemTwo.Text = TextDecoder.Decode("", 60662)
  '
  'TopoAItemThree
  '
  Me.TopoAItemThree.Name = TextDecoder.Decode("", 58177)
  Me.TopoAItemThree.Size = New Size(BinaryResources.GetInt(2097), BinaryResources.GetInt(68))
  Me.TopoAItemThree.Tag = TextDecoder.Decode("", 60642)
  Me.TopoAItemThree.Text = TextDecoder.Decode("", 58601)
  '
  'TopoAItemFour
  '
  Me.TopoAItemFour.Name = TextDecoder.Decode("", 57830)
  Me.TopoAItemFour.Size = New Size(BinaryResources.GetInt(2097), BinaryResources.GetInt(68))
  Me.TopoAItemFour.Tag = TextDecoder.Decode("", 62369)
  Me.TopoAItemFour.Text = TextDecoder.Decode("", 57586)
  '
  'MainContextMenu
  '
  Me.MainContextMenu.Items.AddRange(New ToolStripItem() {Me.MenuItemOne, Me.MenuItemTwo, Me.MenuItemThree})
  Me.MainContextMenu.Name = TextDecoder.Decode("", 61151)
  Me.MainContextMenu.Size = New Size(BinaryResources.GetInt(1091), BinaryResources.GetInt(295))
  '
  'MenuItemOne
  '
  Me.MenuItemOne.Name = TextDecoder.Decode("", 61185)
  Me.MenuItemOne.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.MenuItemOne.Tag = TextDecoder.Decode("", 61616)
  Me.MenuItemOne.Text = TextDecoder.Decode("", 60480)
  '
  'MenuItemTwo
  '
  Me.MenuItemTwo.Name = TextDecoder.Decode("", 58678)
  Me.MenuItemTwo.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.MenuItemTwo.Text = TextDecoder.Decode("", 58562)
  '
  'MenuItemThree
  '
  Me.MenuItemThree.Name = TextDecoder.Decode("", 62760)
  Me.MenuItemThree.Size = New Size(BinaryResources.GetInt(1552), BinaryResources.GetInt(68))
  Me.MenuItemThree.Text = TextDecoder.Decode("", 62523)
  Me.MenuItemThree.Visible = BinaryResources.GetInt(1) <> 0
  '
  'ComputeAxButton
  '
  Me.ComputeAxButton.Dock = CType(BinaryResources.GetInt(2), DockStyle)
  Me.ComputeAxButton.Id = TextDecoder.Decode("", 61938)
  Me.ComputeAxButton.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
  Me.ComputeAxButton.Name = TextDecoder.Decode("", 60797)
  Me.ComputeAxButton.Size = New Size(BinaryResources.GetInt(2117), BinaryResources.GetInt(260))
  Me.ComputeAxButton.TabIndex = BinaryResources.GetInt(22)
  Me.ComputeAxButton.Text = TextDecoder.Decode("", 57421)
  Me.ComputeAxButton.WordWrap = BinaryResources.GetInt(0) <> 0
  '
  'ThirdPanel
  '
  Me.ThirdPanel.BackColor = Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
  Me.ThirdPanel.Location = New Point(BinaryResources.GetInt(790), BinaryResources.GetInt(0))
  Me.ThirdPanel.Name = TextDecoder.Decode("", 60845)
  Me.ThirdPanel.Size = New Size(BinaryResources.GetInt(21), BinaryResources.GetInt(2106))
  Me.ThirdPanel.TabIndex = BinaryResources.GetInt(20)
  Me.ThirdPanel.Text = TextDecoder.Decode("", 60845)
  Me.ThirdPanel.UseVisualThemeForBackground = BinaryResources.GetInt(1) <> 0
  '
  'CancelButton
  '
  Me.CancelButton.Dock = CType(BinaryResources.GetInt(15), DockStyle)
  Me.CancelButton.Id = TextDecoder.Decode("", 62245)
  Me.CancelButton.Location = New Point(BinaryResources.GetInt(1368), BinaryResources.GetInt(1))
  Me.CancelButton.Name = TextDecoder.Decode("", 62658)
  Me.CancelButton.Size = New Size(BinaryResources.GetInt(379), BinaryResources.GetInt(260))
  Me.CancelButton.TabIndex = BinaryResources.GetInt(296)
  Me.CancelButton.Text = TextDecoder.Decode("", 60889)
  '
  'OkButton
  '
  Me.OkButton.Dock = CType(BinaryResources.GetInt(15), DockStyle)
  Me.OkButton.Id = TextDecoder.Decode("", 63574)
  Me.OkButton.Location = New Point(BinaryResources.GetInt(2118), BinaryResources.GetInt(1))
  Me.OkButton.Name = TextDecoder.Decode("", 62378)
  Me.OkButton.Size = New Size(BinaryResources.GetInt(379), BinaryResources.GetInt(260))
  Me.OkButton.TabIndex = BinaryResources.GetInt(298)
  Me.OkButton.Text = TextDecoder.Decode("", 62842)
  '
  'FrameSkinner
  '
  Me.FrameSkinner.Form = Me
  '
  'ValidationProvider
  '
  Me.ValidationProvider.ContainerControl = Me
  '
  'MethodPanel
  '
  Me.MethodPanel.Controls.Add(Me.OkButton)
  Me.MethodPanel.Controls.Add(Me.ButtonPanel)
  Me.MethodPanel.Controls.Add(Me.CancelButton)
  Me.MethodPanel.Controls.Add(Me.ComputeAxButton)
  Me.MethodPanel.Dock = CType(BinaryResources.GetInt(3), DockStyle)
  Me.MethodPanel.Location = New Point(BinaryResources.GetInt(1), BinaryResources.GetInt(901))
  Me.MethodPanel.Name = TextDecoder.Decode("", 63469)
  Me.MethodPanel.Size = New Size(BinaryResources.GetInt(2119), BinaryResources.GetInt(260))
  Me.MethodPanel.TabIndex = BinaryResources.GetInt(294)
  '
  'ButtonPanel
  '
  Me.ButtonPanel.Dock = CType(BinaryResources.GetInt(15), DockStyle)
  Me.ButtonPanel.Location = New Point(BinaryResources.GetInt(335), BinaryResources.GetInt(1))
  Me.ButtonPanel.Name = TextDecoder.Decode("", 60649)
  Me.ButtonPanel.Size = New Size(BinaryResources.GetInt(27), BinaryResources.GetInt(260))
  Me.ButtonPanel.TabIndex = BinaryResources.GetInt(294)
  '
  'Me
  '
  Me.AutoScaleDimensions = New SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
  Me.AutoScaleMode = CType(BinaryResources.GetInt(0), AutoScaleMode)
  Me.BackColor = Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
  Me.ClientSize = New Size(BinaryResources.GetInt(2119), BinaryResources.GetInt(2120))
  Me.Controls.Add(Me.MethodPanel)
  Me.Controls.Add(Me.HostPanel)
  Me.Controls.Add(Me.ThirdPanel)
  Me.Controls.Add(Me.FlexibleWallGroup)
  Me.Controls.Add(Me.AnchorGroup)
  Me.Controls.Add(Me.WallGroup)
  Me.FormBorderStyle = CType(BinaryResources.GetInt(0), FormBorderStyle)
  Me.MaximizeBox = BinaryResources.GetInt(1) <> 0
  Me.MinimizeBox = BinaryResources.GetInt(1) <> 0
  Me.Name = TextDecoder.Decode("", 59082)
  Me.ShowIcon = BinaryResources.GetInt(1) <> 0
  Me.ShowInTaskbar = BinaryResources.GetInt(1) <> 0
  Me.Text = TextDecoder.Decode("", 57617)
  Me.WallGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.WallGroup.PerformLayout()
  Me.FlexibleWallGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.FlexibleDetailsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ColumnGroupRight.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ColumnGroupRight.PerformLayout()
  Me.CodeDetailsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.CodeDetailsGroup.PerformLayout()
  Me.ActionGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ActionGroup.PerformLayout()
  Me.FlexibleOptionsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.DesignGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  CType(Me.ActionPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
  Me.AnchorGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ColumnGroupInner.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ColumnGroupInner.PerformLayout()
  Me.CodeGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.CodeGroup.PerformLayout()
  Me.LoadGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.FirstPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ParametersGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.EditPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.EditPanel.PerformLayout()
  Me.LeftPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.LeftPanel.PerformLayout()
  Me.TrapezoidGroupBox.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.TrapezoidGroupBox.PerformLayout()
  Me.CustomPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.CustomPanel.PerformLayout()
  Me.RightPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.RightPanel.PerformLayout()
  Me.RigidPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ContentPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ContentPanel.PerformLayout()
  Me.ResultsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.OptionsPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.OptionsPanel.PerformLayout()
  Me.HostPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.OptionsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ResultsGroup2.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.SourceGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.BuildingsMenu.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ContextMenuVmax.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ContextMenuABase.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.CatAMenu.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ContextMenuEqR.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.AnchorContextMenu.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.MainContextMenu.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
  Me.MethodPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
  Me.ResumeLayout(BinaryResources.GetInt(1) <> 0)

 End Sub

End Class
