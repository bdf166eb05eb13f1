Partial Friend Class SettingsForm2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm2))
        Me.EntryList = New System.Windows.Forms.ListBox()
        Me.EntryGroup = New System.Windows.Forms.GroupBox()
        Me.ResetViewButton = New Elegant.Ui.Button()
        Me.UpdateButton = New Elegant.Ui.Button()
        Me.EntryNameBox = New System.Windows.Forms.TextBox()
        Me.EntryNameLabel = New System.Windows.Forms.Label()
        Me.EntryPanel = New System.Windows.Forms.Panel()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.OptionsLabel = New System.Windows.Forms.Label()
        Me.PrimaryCombo = New System.Windows.Forms.ComboBox()
        Me.PrimaryLabel = New System.Windows.Forms.Label()
        Me.SecondaryCombo = New System.Windows.Forms.ComboBox()
        Me.TertiaryCombo = New System.Windows.Forms.ComboBox()
        Me.TertiaryLabel = New System.Windows.Forms.Label()
        Me.QuaternaryCombo = New System.Windows.Forms.ComboBox()
        Me.QuaternaryLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.ActionsDropDown = New Elegant.Ui.DropDown()
        Me.ContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.MenuButton1 = New Elegant.Ui.Button()
        Me.MenuButton2 = New Elegant.Ui.Button()
        Me.MenuButton3 = New Elegant.Ui.Button()
        Me.MenuButton4 = New Elegant.Ui.Button()
        Me.MenuButton5 = New Elegant.Ui.Button()
        Me.MenuButton6 = New Elegant.Ui.Button()
        Me.MenuButton7 = New Elegant.Ui.Button()
        Me.MenuButton8 = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.NavigationButton = New Elegant.Ui.Button()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.FooterButton = New Elegant.Ui.Button()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ToolbarPanel = New System.Windows.Forms.Panel()
        Me.TitleTextBox = New System.Windows.Forms.TextBox()
        Me.OwnerLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.SecondaryTabs = New System.Windows.Forms.TabControl()
        Me.AdvancedTab = New System.Windows.Forms.TabPage()
        Me.AccessGroup = New System.Windows.Forms.GroupBox()
        Me.LockGroup = New System.Windows.Forms.GroupBox()
        Me.AccessLabel = New System.Windows.Forms.Label()
        Me.RoleLabel = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.ModeCombo = New System.Windows.Forms.ComboBox()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.SizeCombo = New System.Windows.Forms.ComboBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.PathCaptionLabel = New System.Windows.Forms.Label()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.BackupPathTextBox = New System.Windows.Forms.TextBox()
        Me.BackupLabel = New System.Windows.Forms.Label()
        Me.LimitLabel = New System.Windows.Forms.Label()
        Me.LimitTextBox = New System.Windows.Forms.TextBox()
        Me.LimitUnitLabel = New System.Windows.Forms.Label()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.CountTextBox = New System.Windows.Forms.TextBox()
        Me.TimeoutLabel = New System.Windows.Forms.Label()
        Me.RetryLabel = New System.Windows.Forms.Label()
        Me.RetryPanel = New System.Windows.Forms.Panel()
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.CommentTextBox = New System.Windows.Forms.TextBox()
        Me.CommentLabel = New System.Windows.Forms.Label()
        Me.AuthorLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.VersionCombo = New System.Windows.Forms.ComboBox()
        Me.VersionPanel = New System.Windows.Forms.Panel()
        Me.KeyLabel = New System.Windows.Forms.Label()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.KeyPanel = New System.Windows.Forms.Panel()
        Me.PrefixLabel = New System.Windows.Forms.Label()
        Me.PrefixTextBox = New System.Windows.Forms.TextBox()
        Me.PrefixCombo = New System.Windows.Forms.ComboBox()
        Me.PrefixGroup = New System.Windows.Forms.GroupBox()
        Me.PrefixPanel = New System.Windows.Forms.Panel()
        Me.FieldPanel1 = New System.Windows.Forms.Panel()
        Me.FieldTextBox1 = New System.Windows.Forms.TextBox()
        Me.FieldLabel1 = New System.Windows.Forms.Label()
        Me.FieldUnitLabel1 = New System.Windows.Forms.Label()
        Me.FieldPanel2 = New System.Windows.Forms.Panel()
        Me.FieldButton2 = New System.Windows.Forms.Button()
        Me.FieldTextBox2 = New System.Windows.Forms.TextBox()
        Me.FieldLabel2 = New System.Windows.Forms.Label()
        Me.FieldUnitLabel2 = New System.Windows.Forms.Label()
        Me.FieldPanel3 = New System.Windows.Forms.Panel()
        Me.FieldButton3 = New System.Windows.Forms.Button()
        Me.FieldTextBox3 = New System.Windows.Forms.TextBox()
        Me.FieldLabel3 = New System.Windows.Forms.Label()
        Me.FieldUnitLabel3 = New System.Windows.Forms.Label()
        Me.FieldCaptionLabel3 = New System.Windows.Forms.Label()
        Me.FieldInputBox3 = New System.Windows.Forms.TextBox()
        Me.FieldInputUnitLabel3 = New System.Windows.Forms.Label()
        Me.ExtraUnitLabel = New System.Windows.Forms.Label()
        Me.FieldPanel4 = New System.Windows.Forms.Panel()
        Me.FieldTextBox4 = New System.Windows.Forms.TextBox()
        Me.FieldLabel4 = New System.Windows.Forms.Label()
        Me.FieldInputBox4 = New System.Windows.Forms.TextBox()
        Me.FieldInputUnitLabel4 = New System.Windows.Forms.Label()
        Me.FieldCaptionLabel4 = New System.Windows.Forms.Label()
        Me.FieldUnitLabel4 = New System.Windows.Forms.Label()
        Me.ExtraTextBox = New System.Windows.Forms.TextBox()
        Me.ExtraLabel = New System.Windows.Forms.Label()
        Me.FieldPanel5 = New System.Windows.Forms.Panel()
        Me.FieldTextBox5 = New System.Windows.Forms.TextBox()
        Me.FieldLabel5 = New System.Windows.Forms.Label()
        Me.FieldUnitLabel5 = New System.Windows.Forms.Label()
        Me.SummaryUnitLabel = New System.Windows.Forms.Label()
        Me.SummaryLabel = New System.Windows.Forms.Label()
        Me.SummaryTextBox = New System.Windows.Forms.TextBox()
        Me.PreviewPicture = New System.Windows.Forms.PictureBox()
        Me.GroupsTab = New System.Windows.Forms.TabPage()
        Me.GroupsGroup = New System.Windows.Forms.GroupBox()
        Me.GroupsResetButton = New Elegant.Ui.Button()
        Me.GroupsAddButton = New Elegant.Ui.Button()
        Me.GroupsGrid = New System.Windows.Forms.DataGridView()
        Me.GroupsNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupsDeleteColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ListsTab = New System.Windows.Forms.TabPage()
        Me.ListsGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.ListsCheck = New System.Windows.Forms.CheckBox()
        Me.ListsUpdateButton = New Elegant.Ui.Button()
        Me.ListsAddButton = New Elegant.Ui.Button()
        Me.ListsGrid = New System.Windows.Forms.DataGridView()
        Me.ListsNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListsDeleteColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.NotesTab = New System.Windows.Forms.TabPage()
        Me.NotesGroup = New System.Windows.Forms.GroupBox()
        Me.NotesTextBox = New System.Windows.Forms.TextBox()
        Me.NotesLabel = New System.Windows.Forms.Label()
        Me.NotesUnitLabel = New System.Windows.Forms.Label()
        Me.NotesInputBox = New System.Windows.Forms.TextBox()
        Me.NotesDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.NotesDetailsLabel = New System.Windows.Forms.Label()
        Me.NotesDetailsTextBox = New System.Windows.Forms.TextBox()
        Me.NotesDetailsUnitLabel = New System.Windows.Forms.Label()
        Me.NotesCheck = New System.Windows.Forms.CheckBox()
        Me.NotesUpdateButton = New Elegant.Ui.Button()
        Me.ChoiceTab = New System.Windows.Forms.TabPage()
        Me.OptionsGroup2 = New System.Windows.Forms.GroupBox()
        Me.ChoiceCaptionLabel = New System.Windows.Forms.Label()
        Me.FooterLabel2 = New System.Windows.Forms.Label()
        Me.ChoiceCombo = New System.Windows.Forms.ComboBox()
        Me.StatusLabel2 = New System.Windows.Forms.Label()
        Me.TitleLabel2 = New System.Windows.Forms.Label()
        Me.InputBox = New System.Windows.Forms.TextBox()
        Me.ChoiceBox = New System.Windows.Forms.ComboBox()
        Me.HintLabel2 = New System.Windows.Forms.Label()
        Me.EnabledCheck = New System.Windows.Forms.CheckBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.LogoPicture = New System.Windows.Forms.PictureBox()
        Me.SortGroup = New System.Windows.Forms.GroupBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.FirstToggle = New Elegant.Ui.ToggleButton()
        Me.SecondToggle = New Elegant.Ui.ToggleButton()
        Me.ThirdToggle = New Elegant.Ui.ToggleButton()
        Me.SortCombo = New System.Windows.Forms.ComboBox()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.SortLabel = New System.Windows.Forms.Label()
        Me.OrderLabel = New System.Windows.Forms.Label()
        Me.IconImages = New System.Windows.Forms.ImageList(Me._components)
        Me.ValidationProvider = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.EntryGroup.SuspendLayout()
        Me.EntryPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LeftPanel.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.SecondaryTabs.SuspendLayout()
        Me.AdvancedTab.SuspendLayout()
        Me.AccessGroup.SuspendLayout()
        Me.LockGroup.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.RetryPanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.VersionPanel.SuspendLayout()
        Me.KeyPanel.SuspendLayout()
        Me.PrefixGroup.SuspendLayout()
        Me.PrefixPanel.SuspendLayout()
        Me.FieldPanel1.SuspendLayout()
        Me.FieldPanel2.SuspendLayout()
        Me.FieldPanel3.SuspendLayout()
        Me.FieldPanel4.SuspendLayout()
        Me.FieldPanel5.SuspendLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupsTab.SuspendLayout()
        Me.GroupsGroup.SuspendLayout()
        CType(Me.GroupsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListsTab.SuspendLayout()
        Me.ListsGroup.SuspendLayout()
        CType(Me.ListsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NotesTab.SuspendLayout()
        Me.NotesGroup.SuspendLayout()
        Me.NotesDetailsGroup.SuspendLayout()
        Me.ChoiceTab.SuspendLayout()
        Me.OptionsGroup2.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SortGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EntryList
        '
        Me.EntryList.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.EntryList.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.EntryList.Name = TextDecoder.Decode("", 59257)
        Me.EntryList.Size = New System.Drawing.Size(BinaryResources.GetInt(38), BinaryResources.GetInt(465))
        Me.EntryList.TabIndex = BinaryResources.GetInt(16)
        '
        'EntryGroup
        '
        Me.EntryGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.EntryGroup.Controls.Add(Me.EntryList)
        Me.EntryGroup.Controls.Add(Me.ResetViewButton)
        Me.EntryGroup.Controls.Add(Me.UpdateButton)
        Me.EntryGroup.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.EntryGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.EntryGroup.Name = TextDecoder.Decode("", 60378)
        Me.EntryGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(829), BinaryResources.GetInt(793))
        Me.EntryGroup.TabIndex = BinaryResources.GetInt(332)
        Me.EntryGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.EntryGroup.Text = TextDecoder.Decode("", 61729)
        '
        'ResetViewButton
        '
        Me.ResetViewButton.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ResetViewButton.Id = TextDecoder.Decode("", 62355)
        Me.ResetViewButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2077))
        Me.ResetViewButton.Name = TextDecoder.Decode("", 58873)
        Me.ResetViewButton.Size = New System.Drawing.Size(BinaryResources.GetInt(38), BinaryResources.GetInt(77))
        Me.ResetViewButton.TabIndex = BinaryResources.GetInt(17)
        Me.ResetViewButton.Text = TextDecoder.Decode("", 62069)
        Me.ResetViewButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'UpdateButton
        '
        Me.UpdateButton.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.UpdateButton.Id = TextDecoder.Decode("", 58317)
        Me.UpdateButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(1583))
        Me.UpdateButton.Name = TextDecoder.Decode("", 61246)
        Me.UpdateButton.Size = New System.Drawing.Size(BinaryResources.GetInt(38), BinaryResources.GetInt(77))
        Me.UpdateButton.TabIndex = BinaryResources.GetInt(18)
        Me.UpdateButton.Text = TextDecoder.Decode("", 63552)
        Me.UpdateButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'EntryNameBox
        '
        Me.EntryNameBox.Location = New System.Drawing.Point(BinaryResources.GetInt(21), BinaryResources.GetInt(80))
        Me.EntryNameBox.Name = TextDecoder.Decode("", 60796)
        Me.EntryNameBox.Size = New System.Drawing.Size(BinaryResources.GetInt(435), BinaryResources.GetInt(42))
        Me.EntryNameBox.TabIndex = BinaryResources.GetInt(18)
        '
        'EntryNameLabel
        '
        Me.EntryNameLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(23), BinaryResources.GetInt(27))
        Me.EntryNameLabel.Name = TextDecoder.Decode("", 62441)
        Me.EntryNameLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(908), BinaryResources.GetInt(27))
        Me.EntryNameLabel.TabIndex = BinaryResources.GetInt(19)
        Me.EntryNameLabel.Text = TextDecoder.Decode("", 61585)
        '
        'EntryPanel
        '
        Me.EntryPanel.Controls.Add(Me.OptionsGroup)
        Me.EntryPanel.Controls.Add(Me.DetailsGroup)
        Me.EntryPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(829), BinaryResources.GetInt(1))
        Me.EntryPanel.Name = TextDecoder.Decode("", 59745)
        Me.EntryPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(868), BinaryResources.GetInt(1096))
        Me.EntryPanel.TabIndex = BinaryResources.GetInt(1086)
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.OptionsLabel)
        Me.OptionsGroup.Controls.Add(Me.PrimaryCombo)
        Me.OptionsGroup.Controls.Add(Me.PrimaryLabel)
        Me.OptionsGroup.Controls.Add(Me.SecondaryCombo)
        Me.OptionsGroup.Controls.Add(Me.TertiaryCombo)
        Me.OptionsGroup.Controls.Add(Me.TertiaryLabel)
        Me.OptionsGroup.Controls.Add(Me.QuaternaryCombo)
        Me.OptionsGroup.Controls.Add(Me.QuaternaryLabel)
        Me.OptionsGroup.Controls.Add(Me.NoteLabel)
        Me.OptionsGroup.Controls.Add(Me.HintLabel)
        Me.OptionsGroup.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.OptionsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(333))
        Me.OptionsGroup.Name = TextDecoder.Decode("", 62930)
        Me.OptionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(868), BinaryResources.GetInt(321))
        Me.OptionsGroup.TabIndex = BinaryResources.GetInt(1086)
        Me.OptionsGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.OptionsGroup.Text = TextDecoder.Decode("", 62745)
        '
        'OptionsLabel
        '
        Me.OptionsLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(72), BinaryResources.GetInt(81))
        Me.OptionsLabel.Name = TextDecoder.Decode("", 63636)
        Me.OptionsLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(359), BinaryResources.GetInt(14))
        Me.OptionsLabel.TabIndex = BinaryResources.GetInt(295)
        Me.OptionsLabel.Text = TextDecoder.Decode("", 59445)
        Me.OptionsLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PrimaryCombo
        '
        Me.PrimaryCombo.Enabled = BinaryResources.GetInt(1) <> 0
        Dim primaryItems As System.Windows.Forms.ComboBox.ObjectCollection = Me.PrimaryCombo.Items
        Dim primaryValues As Object() = New Object(BinaryResources.GetInt(2) - 1) {}
        primaryValues(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61999)
        primaryValues(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57978)
        primaryValues(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59385)
        primaryItems.AddRange(primaryValues)
        Me.PrimaryCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(1084), BinaryResources.GetInt(81))
        Me.PrimaryCombo.Name = TextDecoder.Decode("", 62375)
        Me.PrimaryCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(334), BinaryResources.GetInt(67))
        Me.PrimaryCombo.TabIndex = BinaryResources.GetInt(14)
        '
        'PrimaryLabel
        '
        Me.PrimaryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(77), BinaryResources.GetInt(25))
        Me.PrimaryLabel.Name = TextDecoder.Decode("", 63059)
        Me.PrimaryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(297), BinaryResources.GetInt(27))
        Me.PrimaryLabel.TabIndex = BinaryResources.GetInt(312)
        Me.PrimaryLabel.Text = TextDecoder.Decode("", 61792)
        Me.PrimaryLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SecondaryCombo
        '
        Me.SecondaryCombo.Enabled = BinaryResources.GetInt(1) <> 0
        Dim secondaryItems As System.Windows.Forms.ComboBox.ObjectCollection = Me.SecondaryCombo.Items
        Dim secondaryValues As Object() = New Object(BinaryResources.GetInt(15) - 1) {}
        secondaryValues(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57907)
        secondaryValues(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59483)
        secondaryValues(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58282)
        secondaryValues(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59237)
        secondaryItems.AddRange(secondaryValues)
        Me.SecondaryCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(1084), BinaryResources.GetInt(26))
        Me.SecondaryCombo.Name = TextDecoder.Decode("", 62892)
        Me.SecondaryCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(334), BinaryResources.GetInt(67))
        Me.SecondaryCombo.TabIndex = BinaryResources.GetInt(28)
        '
        'TertiaryCombo
        '
        Me.TertiaryCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.TertiaryCombo.FormattingEnabled = BinaryResources.GetInt(0) <> 0
        Me.TertiaryCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(415), BinaryResources.GetInt(81))
        Me.TertiaryCombo.Name = TextDecoder.Decode("", 61896)
        Me.TertiaryCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(1089), BinaryResources.GetInt(67))
        Me.TertiaryCombo.TabIndex = BinaryResources.GetInt(332)
        '
        'TertiaryLabel
        '
        Me.TertiaryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1592), BinaryResources.GetInt(28))
        Me.TertiaryLabel.Name = TextDecoder.Decode("", 59316)
        Me.TertiaryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(27))
        Me.TertiaryLabel.TabIndex = BinaryResources.GetInt(24)
        Me.TertiaryLabel.Text = TextDecoder.Decode("", 57692)
        '
        'QuaternaryCombo
        '
        Me.QuaternaryCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.QuaternaryCombo.FormattingEnabled = BinaryResources.GetInt(0) <> 0
        Me.QuaternaryCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(415), BinaryResources.GetInt(25))
        Me.QuaternaryCombo.Name = TextDecoder.Decode("", 62994)
        Me.QuaternaryCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(1089), BinaryResources.GetInt(67))
        Me.QuaternaryCombo.TabIndex = BinaryResources.GetInt(292)
        '
        'QuaternaryLabel
        '
        Me.QuaternaryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(319), BinaryResources.GetInt(28))
        Me.QuaternaryLabel.Name = TextDecoder.Decode("", 60251)
        Me.QuaternaryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.QuaternaryLabel.TabIndex = BinaryResources.GetInt(22)
        Me.QuaternaryLabel.Text = TextDecoder.Decode("", 62127)
        Me.QuaternaryLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2091), BinaryResources.GetInt(37))
        Me.NoteLabel.Name = TextDecoder.Decode("", 60371)
        Me.NoteLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(27))
        Me.NoteLabel.TabIndex = BinaryResources.GetInt(21)
        Me.NoteLabel.Text = TextDecoder.Decode("", 57692)
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(802), BinaryResources.GetInt(257))
        Me.HintLabel.Name = TextDecoder.Decode("", 62979)
        Me.HintLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.HintLabel.TabIndex = BinaryResources.GetInt(19)
        Me.HintLabel.Text = TextDecoder.Decode("", 60549)
        Me.HintLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.EntryNameLabel)
        Me.DetailsGroup.Controls.Add(Me.EntryNameBox)
        Me.DetailsGroup.Controls.Add(Me.ActionsDropDown)
        Me.DetailsGroup.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.DetailsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.DetailsGroup.Name = TextDecoder.Decode("", 59505)
        Me.DetailsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(868), BinaryResources.GetInt(333))
        Me.DetailsGroup.TabIndex = BinaryResources.GetInt(405)
        Me.DetailsGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.DetailsGroup.Text = TextDecoder.Decode("", 57793)
        '
        'ActionsDropDown
        '
        Me.ActionsDropDown.Id = TextDecoder.Decode("", 61166)
        Me.ActionsDropDown.Location = New System.Drawing.Point(BinaryResources.GetInt(1084), BinaryResources.GetInt(27))
        Me.ActionsDropDown.Name = TextDecoder.Decode("", 60737)
        Me.ActionsDropDown.Popup = Me.ContextMenu
        Me.ActionsDropDown.Size = New System.Drawing.Size(BinaryResources.GetInt(1100), BinaryResources.GetInt(306))
        Me.ActionsDropDown.TabIndex = BinaryResources.GetInt(17)
        Me.ActionsDropDown.Tag = TextDecoder.Decode("", 60093)
        Me.ActionsDropDown.Text = TextDecoder.Decode("", 62712)
        Me.ActionsDropDown.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        Me.ActionsDropDown.TextImageRelation = CType(BinaryResources.GetInt(15), System.Windows.Forms.TextImageRelation)
        '
        'ContextMenu
        '
        Dim menuItems As Elegant.Ui.ListWithEvents(Of System.Windows.Forms.Control) = Me.ContextMenu.Items
        Dim menuControls As System.Windows.Forms.Control() = New System.Windows.Forms.Control(BinaryResources.GetInt(20) - 1) {}
        menuControls(BinaryResources.GetInt(1)) = Me.MenuButton1
        menuControls(BinaryResources.GetInt(0)) = Me.MenuButton2
        menuControls(BinaryResources.GetInt(3)) = Me.MenuButton3
        menuControls(BinaryResources.GetInt(2)) = Me.MenuButton4
        menuControls(BinaryResources.GetInt(15)) = Me.MenuButton5
        menuControls(BinaryResources.GetInt(16)) = Me.MenuButton6
        menuControls(BinaryResources.GetInt(17)) = Me.MenuButton7
        menuControls(BinaryResources.GetInt(18)) = Me.MenuButton8
        menuControls(BinaryResources.GetInt(19)) = Me.OkButton
        menuItems.AddRange(menuControls)
        Me.ContextMenu.KeepPopupsWithOffsetPlacementWithinPlacementArea = BinaryResources.GetInt(1) <> 0
        Me.ContextMenu.PlacementMode = CType(BinaryResources.GetInt(2), Elegant.Ui.PopupPlacementMode)
        Me.ContextMenu.Size = New System.Drawing.Size(BinaryResources.GetInt(45), BinaryResources.GetInt(45))
        '
        'MenuButton1
        '
        Me.MenuButton1.Id = TextDecoder.Decode("", 62737)
        Me.MenuButton1.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(3))
        Me.MenuButton1.Name = TextDecoder.Decode("", 62127)
        Me.MenuButton1.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button1Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton1.SmallImages.Images
        Dim button1ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button1ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 59269)), System.Drawing.Image))
        button1Images.AddRange(button1ImageArray)
        Me.MenuButton1.TabIndex = BinaryResources.GetInt(2)
        Me.MenuButton1.Tag = TextDecoder.Decode("", 60093)
        Me.MenuButton1.Text = TextDecoder.Decode("", 58769)
        '
        'MenuButton2
        '
        Me.MenuButton2.Id = TextDecoder.Decode("", 59443)
        Me.MenuButton2.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(82))
        Me.MenuButton2.Name = TextDecoder.Decode("", 60341)
        Me.MenuButton2.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button2Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton2.SmallImages.Images
        Dim button2ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button2ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 59700)), System.Drawing.Image))
        button2Images.AddRange(button2ImageArray)
        Me.MenuButton2.TabIndex = BinaryResources.GetInt(16)
        Me.MenuButton2.Tag = TextDecoder.Decode("", 60877)
        Me.MenuButton2.Text = TextDecoder.Decode("", 60546)
        '
        'MenuButton3
        '
        Me.MenuButton3.Id = TextDecoder.Decode("", 59753)
        Me.MenuButton3.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(331))
        Me.MenuButton3.Name = TextDecoder.Decode("", 58305)
        Me.MenuButton3.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button3Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton3.SmallImages.Images
        Dim button3ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button3ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 61248)), System.Drawing.Image))
        button3Images.AddRange(button3ImageArray)
        Me.MenuButton3.TabIndex = BinaryResources.GetInt(17)
        Me.MenuButton3.Tag = TextDecoder.Decode("", 62472)
        Me.MenuButton3.Text = TextDecoder.Decode("", 59900)
        '
        'MenuButton4
        '
        Me.MenuButton4.Id = TextDecoder.Decode("", 61756)
        Me.MenuButton4.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(897))
        Me.MenuButton4.Name = TextDecoder.Decode("", 57484)
        Me.MenuButton4.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button4Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton4.SmallImages.Images
        Dim button4ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button4ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 59356)), System.Drawing.Image))
        button4Images.AddRange(button4ImageArray)
        Me.MenuButton4.TabIndex = BinaryResources.GetInt(18)
        Me.MenuButton4.Tag = TextDecoder.Decode("", 57907)
        Me.MenuButton4.Text = TextDecoder.Decode("", 59875)
        '
        'MenuButton5
        '
        Me.MenuButton5.Id = TextDecoder.Decode("", 60048)
        Me.MenuButton5.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(1096))
        Me.MenuButton5.Name = TextDecoder.Decode("", 60549)
        Me.MenuButton5.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button5Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton5.SmallImages.Images
        Dim button5ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button5ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 59135)), System.Drawing.Image))
        button5Images.AddRange(button5ImageArray)
        Me.MenuButton5.TabIndex = BinaryResources.GetInt(15)
        Me.MenuButton5.Tag = TextDecoder.Decode("", 59483)
        Me.MenuButton5.Text = TextDecoder.Decode("", 58312)
        '
        'MenuButton6
        '
        Me.MenuButton6.Id = TextDecoder.Decode("", 61343)
        Dim button6LargeImages As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton6.LargeImages.Images
        Dim button6LargeImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button6LargeImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 62507)), System.Drawing.Image))
        button6LargeImages.AddRange(button6LargeImageArray)
        Me.MenuButton6.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(397))
        Me.MenuButton6.Name = TextDecoder.Decode("", 58785)
        Me.MenuButton6.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button6Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton6.SmallImages.Images
        Dim button6ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button6ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 58080)), System.Drawing.Image))
        button6Images.AddRange(button6ImageArray)
        Me.MenuButton6.TabIndex = BinaryResources.GetInt(20)
        Me.MenuButton6.Tag = TextDecoder.Decode("", 61937)
        Me.MenuButton6.Text = TextDecoder.Decode("", 58966)
        '
        'MenuButton7
        '
        Me.MenuButton7.Id = TextDecoder.Decode("", 60749)
        Dim button7LargeImages As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton7.LargeImages.Images
        Dim button7LargeImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button7LargeImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 58139)), System.Drawing.Image))
        button7LargeImages.AddRange(button7LargeImageArray)
        Me.MenuButton7.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(811))
        Me.MenuButton7.Name = TextDecoder.Decode("", 62810)
        Me.MenuButton7.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(80))
        Dim button7Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton7.SmallImages.Images
        Dim button7ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button7ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 60773)), System.Drawing.Image))
        button7Images.AddRange(button7ImageArray)
        Me.MenuButton7.TabIndex = BinaryResources.GetInt(22)
        Me.MenuButton7.Tag = TextDecoder.Decode("", 63218)
        Me.MenuButton7.Text = TextDecoder.Decode("", 62202)
        '
        'MenuButton8
        '
        Me.MenuButton8.Id = TextDecoder.Decode("", 58077)
        Me.MenuButton8.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(886))
        Me.MenuButton8.Name = TextDecoder.Decode("", 57633)
        Me.MenuButton8.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(69))
        Dim button8Images As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.MenuButton8.SmallImages.Images
        Dim button8ImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        button8ImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 63253)), System.Drawing.Image))
        button8Images.AddRange(button8ImageArray)
        Me.MenuButton8.TabIndex = BinaryResources.GetInt(24)
        Me.MenuButton8.Tag = TextDecoder.Decode("", 59864)
        Me.MenuButton8.Text = TextDecoder.Decode("", 61861)
        '
        'OkButton
        '
        Me.OkButton.Id = TextDecoder.Decode("", 58153)
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(3), BinaryResources.GetInt(328))
        Me.OkButton.Name = TextDecoder.Decode("", 60475)
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(450), BinaryResources.GetInt(73))
        Dim okImages As Elegant.Ui.ListWithEvents(Of Elegant.Ui.ControlImage) = Me.OkButton.SmallImages.Images
        Dim okImageArray As Elegant.Ui.ControlImage() = New Elegant.Ui.ControlImage(BinaryResources.GetInt(0) - 1) {}
        okImageArray(BinaryResources.GetInt(1)) = New Elegant.Ui.ControlImage(TextDecoder.Decode("", 57857), CType(resources.GetObject(TextDecoder.Decode("", 61975)), System.Drawing.Image))
        okImages.AddRange(okImageArray)
        Me.OkButton.TabIndex = BinaryResources.GetInt(26)
        Me.OkButton.Tag = TextDecoder.Decode("", 62689)
        Me.OkButton.Text = TextDecoder.Decode("", 61002)
        '
        'LeftPanel
        '
        Me.LeftPanel.Controls.Add(Me.DateLabel)
        Me.LeftPanel.Controls.Add(Me.NavigationButton)
        Me.LeftPanel.Controls.Add(Me.FooterPanel)
        Me.LeftPanel.Controls.Add(Me.FooterButton)
        Me.LeftPanel.Controls.Add(Me.DescriptionTextBox)
        Me.LeftPanel.Controls.Add(Me.TitleLabel)
        Me.LeftPanel.Controls.Add(Me.ToolbarPanel)
        Me.LeftPanel.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.LeftPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(829), BinaryResources.GetInt(2634))
        Me.LeftPanel.Name = TextDecoder.Decode("", 58697)
        Me.LeftPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(2635), BinaryResources.GetInt(79))
        Me.LeftPanel.TabIndex = BinaryResources.GetInt(364)
        '
        'DateLabel
        '
        Me.DateLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.DateLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1103), BinaryResources.GetInt(22))
        Me.DateLabel.Name = TextDecoder.Decode("", 63245)
        Me.DateLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(258), BinaryResources.GetInt(27))
        Me.DateLabel.TabIndex = BinaryResources.GetInt(428)
        Me.DateLabel.Text = TextDecoder.Decode("", 60868)
        Me.DateLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        Me.DateLabel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'NavigationButton
        '
        Me.NavigationButton.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.NavigationButton.Id = TextDecoder.Decode("", 62707)
        Me.NavigationButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2153), BinaryResources.GetInt(1))
        Me.NavigationButton.Name = TextDecoder.Decode("", 61684)
        Me.NavigationButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(79))
        Me.NavigationButton.TabIndex = BinaryResources.GetInt(332)
        Me.NavigationButton.Text = TextDecoder.Decode("", 62333)
        '
        'FooterPanel
        '
        Me.FooterPanel.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.FooterPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2103), BinaryResources.GetInt(1))
        Me.FooterPanel.Name = TextDecoder.Decode("", 61131)
        Me.FooterPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(66), BinaryResources.GetInt(79))
        Me.FooterPanel.TabIndex = BinaryResources.GetInt(333)
        '
        'FooterButton
        '
        Me.FooterButton.Dock = CType(BinaryResources.GetInt(15), System.Windows.Forms.DockStyle)
        Me.FooterButton.Id = TextDecoder.Decode("", 63101)
        Me.FooterButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2636), BinaryResources.GetInt(1))
        Me.FooterButton.Name = TextDecoder.Decode("", 63320)
        Me.FooterButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(79))
        Me.FooterButton.TabIndex = BinaryResources.GetInt(312)
        Me.FooterButton.Text = TextDecoder.Decode("", 63259)
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.DescriptionTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(847), BinaryResources.GetInt(20))
        Me.DescriptionTextBox.Name = TextDecoder.Decode("", 58770)
        Me.DescriptionTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(42))
        Me.DescriptionTextBox.TabIndex = BinaryResources.GetInt(284)
        Me.DescriptionTextBox.Text = TextDecoder.Decode("", 57907)
        Me.DescriptionTextBox.Visible = BinaryResources.GetInt(1) <> 0
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1545), BinaryResources.GetInt(22))
        Me.TitleLabel.Name = TextDecoder.Decode("", 58572)
        Me.TitleLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.TitleLabel.TabIndex = BinaryResources.GetInt(1100)
        Me.TitleLabel.Text = TextDecoder.Decode("", 59484)
        Me.TitleLabel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Controls.Add(Me.TitleTextBox)
        Me.ToolbarPanel.Controls.Add(Me.OwnerLabel)
        Me.ToolbarPanel.Controls.Add(Me.DescriptionLabel)
        Me.ToolbarPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(1090), BinaryResources.GetInt(16))
        Me.ToolbarPanel.Name = TextDecoder.Decode("", 58048)
        Me.ToolbarPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(448), BinaryResources.GetInt(72))
        Me.ToolbarPanel.TabIndex = BinaryResources.GetInt(17)
        Me.ToolbarPanel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'TitleTextBox
        '
        Me.TitleTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.TitleTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(78), BinaryResources.GetInt(2))
        Me.TitleTextBox.Name = TextDecoder.Decode("", 59214)
        Me.TitleTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(42))
        Me.TitleTextBox.TabIndex = BinaryResources.GetInt(392)
        Me.TitleTextBox.Text = TextDecoder.Decode("", 57907)
        '
        'OwnerLabel
        '
        Me.OwnerLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.OwnerLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2143), BinaryResources.GetInt(15))
        Me.OwnerLabel.Name = TextDecoder.Decode("", 59926)
        Me.OwnerLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(258), BinaryResources.GetInt(27))
        Me.OwnerLabel.TabIndex = BinaryResources.GetInt(358)
        Me.OwnerLabel.Text = TextDecoder.Decode("", 62512)
        Me.OwnerLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(376), BinaryResources.GetInt(16))
        Me.DescriptionLabel.Name = TextDecoder.Decode("", 62503)
        Me.DescriptionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.DescriptionLabel.TabIndex = BinaryResources.GetInt(311)
        Me.DescriptionLabel.Text = TextDecoder.Decode("", 59484)
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.SecondaryTabs)
        Me.RightPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(829), BinaryResources.GetInt(428))
        Me.RightPanel.Name = TextDecoder.Decode("", 62946)
        Me.RightPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(868), BinaryResources.GetInt(1544))
        Me.RightPanel.TabIndex = BinaryResources.GetInt(297)
        '
        'SecondaryTabs
        '
        Me.SecondaryTabs.Controls.Add(Me.AdvancedTab)
        Me.SecondaryTabs.Controls.Add(Me.GroupsTab)
        Me.SecondaryTabs.Controls.Add(Me.ListsTab)
        Me.SecondaryTabs.Controls.Add(Me.NotesTab)
        Me.SecondaryTabs.Controls.Add(Me.ChoiceTab)
        Me.SecondaryTabs.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.SecondaryTabs.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.SecondaryTabs.Name = TextDecoder.Decode("", 60368)
        Me.SecondaryTabs.SelectedIndex = BinaryResources.GetInt(1)
        Me.SecondaryTabs.Size = New System.Drawing.Size(BinaryResources.GetInt(868), BinaryResources.GetInt(1544))
        Me.SecondaryTabs.TabIndex = BinaryResources.GetInt(364)
        '
        'AdvancedTab
        '
        Me.AdvancedTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.AdvancedTab.Controls.Add(Me.AccessGroup)
        Me.AdvancedTab.Controls.Add(Me.PrefixGroup)
        Me.AdvancedTab.Controls.Add(Me.PreviewPicture)
        Me.AdvancedTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.AdvancedTab.Name = TextDecoder.Decode("", 60151)
        Me.AdvancedTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.AdvancedTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1536))
        Me.AdvancedTab.TabIndex = BinaryResources.GetInt(1)
        Me.AdvancedTab.Text = TextDecoder.Decode("", 60771)
        '
        'AccessGroup
        '
        Me.AccessGroup.Controls.Add(Me.LockGroup)
        Me.AccessGroup.Controls.Add(Me.RetryPanel)
        Me.AccessGroup.Controls.Add(Me.VersionPanel)
        Me.AccessGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.AccessGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(1522), BinaryResources.GetInt(2))
        Me.AccessGroup.Name = TextDecoder.Decode("", 62993)
        Me.AccessGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(407), BinaryResources.GetInt(2097))
        Me.AccessGroup.TabIndex = BinaryResources.GetInt(908)
        Me.AccessGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.AccessGroup.Text = TextDecoder.Decode("", 57990)
        '
        'LockGroup
        '
        Me.LockGroup.Controls.Add(Me.AccessLabel)
        Me.LockGroup.Controls.Add(Me.RoleLabel)
        Me.LockGroup.Controls.Add(Me.StatusLabel)
        Me.LockGroup.Controls.Add(Me.ModeLabel)
        Me.LockGroup.Controls.Add(Me.ModeCombo)
        Me.LockGroup.Controls.Add(Me.SizeLabel)
        Me.LockGroup.Controls.Add(Me.SizeCombo)
        Me.LockGroup.Controls.Add(Me.ActionPanel)
        Me.LockGroup.Controls.Add(Me.LimitTextBox)
        Me.LockGroup.Controls.Add(Me.LimitUnitLabel)
        Me.LockGroup.Controls.Add(Me.CountLabel)
        Me.LockGroup.Controls.Add(Me.CountTextBox)
        Me.LockGroup.Controls.Add(Me.TimeoutLabel)
        Me.LockGroup.Controls.Add(Me.RetryLabel)
        Me.LockGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.LockGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(360))
        Me.LockGroup.Name = TextDecoder.Decode("", 58309)
        Me.LockGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1528), BinaryResources.GetInt(32))
        Me.LockGroup.TabIndex = BinaryResources.GetInt(427)
        Me.LockGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.LockGroup.Text = TextDecoder.Decode("", 61170)
        '
        'AccessLabel
        '
        Me.AccessLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(332), BinaryResources.GetInt(313))
        Me.AccessLabel.Name = TextDecoder.Decode("", 59464)
        Me.AccessLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(14))
        Me.AccessLabel.TabIndex = BinaryResources.GetInt(29)
        Me.AccessLabel.Text = TextDecoder.Decode("", 59333)
        '
        'RoleLabel
        '
        Me.RoleLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(169), BinaryResources.GetInt(33))
        Me.RoleLabel.Name = TextDecoder.Decode("", 61637)
        Me.RoleLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(73), BinaryResources.GetInt(27))
        Me.RoleLabel.TabIndex = BinaryResources.GetInt(875)
        Me.RoleLabel.Text = TextDecoder.Decode("", 62951)
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1088), BinaryResources.GetInt(33))
        Me.StatusLabel.Name = TextDecoder.Decode("", 62385)
        Me.StatusLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(43), BinaryResources.GetInt(27))
        Me.StatusLabel.TabIndex = BinaryResources.GetInt(303)
        Me.StatusLabel.Text = TextDecoder.Decode("", 62951)
        '
        'ModeLabel
        '
        Me.ModeLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.ModeLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(843), BinaryResources.GetInt(26))
        Me.ModeLabel.Name = TextDecoder.Decode("", 59989)
        Me.ModeLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(301), BinaryResources.GetInt(14))
        Me.ModeLabel.TabIndex = BinaryResources.GetInt(427)
        Me.ModeLabel.Text = TextDecoder.Decode("", 57757)
        Me.ModeLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ModeCombo
        '
        Me.ModeCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.ModeCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.ModeCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(63), BinaryResources.GetInt(25))
        Me.ModeCombo.Name = TextDecoder.Decode("", 63499)
        Me.ModeCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(288), BinaryResources.GetInt(67))
        Me.ModeCombo.TabIndex = BinaryResources.GetInt(44)
        '
        'SizeLabel
        '
        Me.SizeLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(22), BinaryResources.GetInt(37))
        Me.SizeLabel.Name = TextDecoder.Decode("", 62548)
        Me.SizeLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(322), BinaryResources.GetInt(67))
        Me.SizeLabel.TabIndex = BinaryResources.GetInt(300)
        Me.SizeLabel.Text = TextDecoder.Decode("", 62819)
        Me.SizeLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SizeCombo
        '
        Me.SizeCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.SizeCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.SizeCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(63), BinaryResources.GetInt(39))
        Me.SizeCombo.Name = TextDecoder.Decode("", 62527)
        Me.SizeCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(288), BinaryResources.GetInt(67))
        Me.SizeCombo.TabIndex = BinaryResources.GetInt(450)
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ContentPanel)
        Me.ActionPanel.Controls.Add(Me.PathLabel)
        Me.ActionPanel.Controls.Add(Me.BackupPathTextBox)
        Me.ActionPanel.Controls.Add(Me.BackupLabel)
        Me.ActionPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(291))
        Me.ActionPanel.Name = TextDecoder.Decode("", 60087)
        Me.ActionPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(1530), BinaryResources.GetInt(75))
        Me.ActionPanel.TabIndex = BinaryResources.GetInt(1518)
        '
        'PathLabel
        '
        Me.PathLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.PathLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(14), BinaryResources.GetInt(18))
        Me.PathLabel.Name = TextDecoder.Decode("", 62302)
        Me.PathLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(27))
        Me.PathLabel.TabIndex = BinaryResources.GetInt(1105)
        Me.PathLabel.Text = TextDecoder.Decode("", 61103)
        Me.PathLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PathCaptionLabel
        '
        Me.PathCaptionLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(405), BinaryResources.GetInt(19))
        Me.PathCaptionLabel.Name = TextDecoder.Decode("", 62670)
        Me.PathCaptionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.PathCaptionLabel.TabIndex = BinaryResources.GetInt(430)
        Me.PathCaptionLabel.Text = TextDecoder.Decode("", 59484)
        '
        'PathTextBox
        '
        Me.PathTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.PathTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(39), BinaryResources.GetInt(16))
        Me.PathTextBox.Name = TextDecoder.Decode("", 62727)
        Me.PathTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(256), BinaryResources.GetInt(42))
        Me.PathTextBox.TabIndex = BinaryResources.GetInt(435)
        Me.PathTextBox.Text = TextDecoder.Decode("", 61077)
        '
        'BackupPathTextBox
        '
        Me.BackupPathTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.BackupPathTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(263), BinaryResources.GetInt(15))
        Me.BackupPathTextBox.Name = TextDecoder.Decode("", 61255)
        Me.BackupPathTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(256), BinaryResources.GetInt(42))
        Me.BackupPathTextBox.TabIndex = BinaryResources.GetInt(447)
        Me.BackupPathTextBox.Text = TextDecoder.Decode("", 59237)
        '
        'BackupLabel
        '
        Me.BackupLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(830), BinaryResources.GetInt(18))
        Me.BackupLabel.Name = TextDecoder.Decode("", 62352)
        Me.BackupLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.BackupLabel.TabIndex = BinaryResources.GetInt(343)
        Me.BackupLabel.Text = TextDecoder.Decode("", 59484)
        '
        'LimitLabel
        '
        Me.LimitLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.LimitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(17))
        Me.LimitLabel.Name = TextDecoder.Decode("", 59844)
        Me.LimitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(27))
        Me.LimitLabel.TabIndex = BinaryResources.GetInt(352)
        Me.LimitLabel.Text = TextDecoder.Decode("", 62347)
        Me.LimitLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'LimitTextBox
        '
        Me.LimitTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(301), BinaryResources.GetInt(1087))
        Me.LimitTextBox.Name = TextDecoder.Decode("", 60933)
        Me.LimitTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(256), BinaryResources.GetInt(42))
        Me.LimitTextBox.TabIndex = BinaryResources.GetInt(299)
        '
        'LimitUnitLabel
        '
        Me.LimitUnitLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.LimitUnitLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 59510), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(1), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(3)))
        Me.LimitUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(33))
        Me.LimitUnitLabel.Name = TextDecoder.Decode("", 61798)
        Me.LimitUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(25), BinaryResources.GetInt(24))
        Me.LimitUnitLabel.TabIndex = BinaryResources.GetInt(1520)
        Me.LimitUnitLabel.Text = TextDecoder.Decode("", 62471)
        Me.LimitUnitLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.CountLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 59510), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(1), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(3)))
        Me.CountLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1516), BinaryResources.GetInt(33))
        Me.CountLabel.Name = TextDecoder.Decode("", 57781)
        Me.CountLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(25), BinaryResources.GetInt(24))
        Me.CountLabel.TabIndex = BinaryResources.GetInt(445)
        Me.CountLabel.Text = TextDecoder.Decode("", 59603)
        Me.CountLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CountTextBox
        '
        Me.CountTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(44), BinaryResources.GetInt(843))
        Me.CountTextBox.Name = TextDecoder.Decode("", 58938)
        Me.CountTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(39), BinaryResources.GetInt(42))
        Me.CountTextBox.TabIndex = BinaryResources.GetInt(1519)
        '
        'TimeoutLabel
        '
        Me.TimeoutLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.TimeoutLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 59510), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(1), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(3)))
        Me.TimeoutLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(293), BinaryResources.GetInt(309))
        Me.TimeoutLabel.Name = TextDecoder.Decode("", 60145)
        Me.TimeoutLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(25), BinaryResources.GetInt(24))
        Me.TimeoutLabel.TabIndex = BinaryResources.GetInt(434)
        Me.TimeoutLabel.Text = TextDecoder.Decode("", 62471)
        Me.TimeoutLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'RetryLabel
        '
        Me.RetryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(313))
        Me.RetryLabel.Name = TextDecoder.Decode("", 59533)
        Me.RetryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(43), BinaryResources.GetInt(27))
        Me.RetryLabel.TabIndex = BinaryResources.GetInt(31)
        Me.RetryLabel.Text = TextDecoder.Decode("", 58939)
        '
        'RetryPanel
        '
        Me.RetryPanel.Controls.Add(Me.BodyPanel)
        Me.RetryPanel.Controls.Add(Me.AuthorLabel)
        Me.RetryPanel.Controls.Add(Me.VersionLabel)
        Me.RetryPanel.Controls.Add(Me.VersionCombo)
        Me.RetryPanel.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.RetryPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(342))
        Me.RetryPanel.Name = TextDecoder.Decode("", 63640)
        Me.RetryPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(1528), BinaryResources.GetInt(304))
        Me.RetryPanel.TabIndex = BinaryResources.GetInt(427)
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.CommentTextBox)
        Me.BodyPanel.Controls.Add(Me.CommentLabel)
        Me.BodyPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(375), BinaryResources.GetInt(25))
        Me.BodyPanel.Name = TextDecoder.Decode("", 58868)
        Me.BodyPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(45), BinaryResources.GetInt(78))
        Me.BodyPanel.TabIndex = BinaryResources.GetInt(1518)
        '
        'CommentTextBox
        '
        Me.CommentTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.CommentTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(79), BinaryResources.GetInt(21))
        Me.CommentTextBox.Name = TextDecoder.Decode("", 61158)
        Me.CommentTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.CommentTextBox.TabIndex = BinaryResources.GetInt(900)
        Me.CommentTextBox.Text = TextDecoder.Decode("", 60093)
        '
        'CommentLabel
        '
        Me.CommentLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.CommentLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(23))
        Me.CommentLabel.Name = TextDecoder.Decode("", 57853)
        Me.CommentLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.CommentLabel.TabIndex = BinaryResources.GetInt(1096)
        Me.CommentLabel.Text = TextDecoder.Decode("", 58605)
        Me.CommentLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'AuthorLabel
        '
        Me.AuthorLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(16), BinaryResources.GetInt(2))
        Me.AuthorLabel.Name = TextDecoder.Decode("", 61387)
        Me.AuthorLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(908), BinaryResources.GetInt(42))
        Me.AuthorLabel.TabIndex = BinaryResources.GetInt(1582)
        Me.AuthorLabel.Text = TextDecoder.Decode("", 57880)
        Me.AuthorLabel.TextAlign = CType(BinaryResources.GetInt(27), System.Drawing.ContentAlignment)
        '
        'VersionLabel
        '
        Me.VersionLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.VersionLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(72))
        Me.VersionLabel.Name = TextDecoder.Decode("", 60949)
        Me.VersionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(301), BinaryResources.GetInt(14))
        Me.VersionLabel.TabIndex = BinaryResources.GetInt(1516)
        Me.VersionLabel.Text = TextDecoder.Decode("", 57757)
        Me.VersionLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'VersionCombo
        '
        Me.VersionCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.VersionCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.VersionCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(296), BinaryResources.GetInt(70))
        Me.VersionCombo.Name = TextDecoder.Decode("", 58128)
        Me.VersionCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
        Me.VersionCombo.TabIndex = BinaryResources.GetInt(446)
        '
        'VersionPanel
        '
        Me.VersionPanel.Controls.Add(Me.KeyLabel)
        Me.VersionPanel.Controls.Add(Me.ValueLabel)
        Me.VersionPanel.Controls.Add(Me.KeyPanel)
        Me.VersionPanel.Controls.Add(Me.PrefixCombo)
        Me.VersionPanel.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.VersionPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.VersionPanel.Name = TextDecoder.Decode("", 60660)
        Me.VersionPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(1528), BinaryResources.GetInt(260))
        Me.VersionPanel.TabIndex = BinaryResources.GetInt(303)
        '
        'KeyLabel
        '
        Me.KeyLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(15))
        Me.KeyLabel.Name = TextDecoder.Decode("", 60811)
        Me.KeyLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(892), BinaryResources.GetInt(27))
        Me.KeyLabel.TabIndex = BinaryResources.GetInt(882)
        Me.KeyLabel.Text = TextDecoder.Decode("", 59284)
        '
        'ValueLabel
        '
        Me.ValueLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.ValueLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(0), BinaryResources.GetInt(67))
        Me.ValueLabel.Name = TextDecoder.Decode("", 58902)
        Me.ValueLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(298), BinaryResources.GetInt(28))
        Me.ValueLabel.TabIndex = BinaryResources.GetInt(1083)
        Me.ValueLabel.Text = TextDecoder.Decode("", 57757)
        Me.ValueLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'KeyPanel
        '
        Me.KeyPanel.Controls.Add(Me.PrefixLabel)
        Me.KeyPanel.Controls.Add(Me.PrefixTextBox)
        Me.KeyPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(371), BinaryResources.GetInt(27))
        Me.KeyPanel.Name = TextDecoder.Decode("", 59878)
        Me.KeyPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(874), BinaryResources.GetInt(78))
        Me.KeyPanel.TabIndex = BinaryResources.GetInt(29)
        '
        'PrefixLabel
        '
        Me.PrefixLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.PrefixLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(19), BinaryResources.GetInt(17))
        Me.PrefixLabel.Name = TextDecoder.Decode("", 63630)
        Me.PrefixLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.PrefixLabel.TabIndex = BinaryResources.GetInt(433)
        Me.PrefixLabel.Text = TextDecoder.Decode("", 58605)
        Me.PrefixLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'PrefixTextBox
        '
        Me.PrefixTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.PrefixTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(77), BinaryResources.GetInt(16))
        Me.PrefixTextBox.Name = TextDecoder.Decode("", 59773)
        Me.PrefixTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.PrefixTextBox.TabIndex = BinaryResources.GetInt(893)
        Me.PrefixTextBox.Text = TextDecoder.Decode("", 60093)
        '
        'PrefixCombo
        '
        Me.PrefixCombo.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.PrefixCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.PrefixCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(296), BinaryResources.GetInt(42))
        Me.PrefixCombo.Name = TextDecoder.Decode("", 63365)
        Me.PrefixCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(390), BinaryResources.GetInt(67))
        Me.PrefixCombo.TabIndex = BinaryResources.GetInt(424)
        '
        'PrefixGroup
        '
        Me.PrefixGroup.Controls.Add(Me.PrefixPanel)
        Me.PrefixGroup.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.PrefixGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.PrefixGroup.Name = TextDecoder.Decode("", 58481)
        Me.PrefixGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1101), BinaryResources.GetInt(2097))
        Me.PrefixGroup.TabIndex = BinaryResources.GetInt(897)
        Me.PrefixGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.PrefixGroup.Text = TextDecoder.Decode("", 59987)
        '
        'PrefixPanel
        '
        Me.PrefixPanel.Controls.Add(Me.FieldPanel1)
        Me.PrefixPanel.Controls.Add(Me.FieldPanel2)
        Me.PrefixPanel.Controls.Add(Me.FieldPanel3)
        Me.PrefixPanel.Controls.Add(Me.ExtraUnitLabel)
        Me.PrefixPanel.Controls.Add(Me.FieldPanel4)
        Me.PrefixPanel.Controls.Add(Me.ExtraTextBox)
        Me.PrefixPanel.Controls.Add(Me.ExtraLabel)
        Me.PrefixPanel.Controls.Add(Me.FieldPanel5)
        Me.PrefixPanel.Controls.Add(Me.SummaryUnitLabel)
        Me.PrefixPanel.Controls.Add(Me.SummaryLabel)
        Me.PrefixPanel.Controls.Add(Me.SummaryTextBox)
        Me.PrefixPanel.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.PrefixPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.PrefixPanel.Name = TextDecoder.Decode("", 62667)
        Me.PrefixPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(315))
        Me.PrefixPanel.TabIndex = BinaryResources.GetInt(892)
        '
        'FieldPanel1
        '
        Me.FieldPanel1.Controls.Add(Me.FieldTextBox1)
        Me.FieldPanel1.Controls.Add(Me.FieldLabel1)
        Me.FieldPanel1.Controls.Add(Me.FieldUnitLabel1)
        Me.FieldPanel1.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FieldPanel1.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(435))
        Me.FieldPanel1.Name = TextDecoder.Decode("", 63316)
        Me.FieldPanel1.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(72))
        Me.FieldPanel1.TabIndex = BinaryResources.GetInt(892)
        '
        'FieldTextBox1
        '
        Me.FieldTextBox1.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldTextBox1.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(2))
        Me.FieldTextBox1.Name = TextDecoder.Decode("", 59787)
        Me.FieldTextBox1.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldTextBox1.TabIndex = BinaryResources.GetInt(33)
        Me.FieldTextBox1.Text = TextDecoder.Decode("", 60093)
        '
        'FieldLabel1
        '
        Me.FieldLabel1.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldLabel1.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(15))
        Me.FieldLabel1.Name = TextDecoder.Decode("", 62370)
        Me.FieldLabel1.Size = New System.Drawing.Size(BinaryResources.GetInt(82), BinaryResources.GetInt(28))
        Me.FieldLabel1.TabIndex = BinaryResources.GetInt(461)
        Me.FieldLabel1.Text = TextDecoder.Decode("", 61536)
        Me.FieldLabel1.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldUnitLabel1
        '
        Me.FieldUnitLabel1.Location = New System.Drawing.Point(BinaryResources.GetInt(389), BinaryResources.GetInt(16))
        Me.FieldUnitLabel1.Name = TextDecoder.Decode("", 57793)
        Me.FieldUnitLabel1.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldUnitLabel1.TabIndex = BinaryResources.GetInt(45)
        Me.FieldUnitLabel1.Text = TextDecoder.Decode("", 59484)
        '
        'FieldPanel2
        '
        Me.FieldPanel2.Controls.Add(Me.FieldButton2)
        Me.FieldPanel2.Controls.Add(Me.FieldTextBox2)
        Me.FieldPanel2.Controls.Add(Me.FieldLabel2)
        Me.FieldPanel2.Controls.Add(Me.FieldUnitLabel2)
        Me.FieldPanel2.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FieldPanel2.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(446))
        Me.FieldPanel2.Name = TextDecoder.Decode("", 57755)
        Me.FieldPanel2.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(75))
        Me.FieldPanel2.TabIndex = BinaryResources.GetInt(1082)
        '
        'FieldButton2
        '
        Me.FieldButton2.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.FieldButton2.Location = New System.Drawing.Point(BinaryResources.GetInt(35), BinaryResources.GetInt(1))
        Me.FieldButton2.Name = TextDecoder.Decode("", 57515)
        Me.FieldButton2.Size = New System.Drawing.Size(BinaryResources.GetInt(74), BinaryResources.GetInt(74))
        Me.FieldButton2.TabIndex = BinaryResources.GetInt(33)
        Me.FieldButton2.Tag = TextDecoder.Decode("", 58129)
        Me.FieldButton2.UseVisualStyleBackColor = BinaryResources.GetInt(1) <> 0
        '
        'FieldTextBox2
        '
        Me.FieldTextBox2.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldTextBox2.Location = New System.Drawing.Point(BinaryResources.GetInt(37), BinaryResources.GetInt(15))
        Me.FieldTextBox2.Name = TextDecoder.Decode("", 60818)
        Me.FieldTextBox2.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldTextBox2.TabIndex = BinaryResources.GetInt(310)
        Me.FieldTextBox2.Text = TextDecoder.Decode("", 60093)
        '
        'FieldLabel2
        '
        Me.FieldLabel2.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(24), BinaryResources.GetInt(18))
        Me.FieldLabel2.Name = TextDecoder.Decode("", 58173)
        Me.FieldLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldLabel2.TabIndex = BinaryResources.GetInt(874)
        Me.FieldLabel2.Text = TextDecoder.Decode("", 62026)
        Me.FieldLabel2.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldUnitLabel2
        '
        Me.FieldUnitLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(389), BinaryResources.GetInt(17))
        Me.FieldUnitLabel2.Name = TextDecoder.Decode("", 62834)
        Me.FieldUnitLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldUnitLabel2.TabIndex = BinaryResources.GetInt(871)
        Me.FieldUnitLabel2.Text = TextDecoder.Decode("", 59484)
        '
        'FieldPanel3
        '
        Me.FieldPanel3.Controls.Add(Me.FieldButton3)
        Me.FieldPanel3.Controls.Add(Me.FieldTextBox3)
        Me.FieldPanel3.Controls.Add(Me.FieldLabel3)
        Me.FieldPanel3.Controls.Add(Me.FieldUnitLabel3)
        Me.FieldPanel3.Controls.Add(Me.FieldCaptionLabel3)
        Me.FieldPanel3.Controls.Add(Me.FieldInputBox3)
        Me.FieldPanel3.Controls.Add(Me.FieldInputUnitLabel3)
        Me.FieldPanel3.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FieldPanel3.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(376))
        Me.FieldPanel3.Name = TextDecoder.Decode("", 62765)
        Me.FieldPanel3.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(293))
        Me.FieldPanel3.TabIndex = BinaryResources.GetInt(871)
        '
        'FieldButton3
        '
        Me.FieldButton3.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.FieldButton3.Location = New System.Drawing.Point(BinaryResources.GetInt(35), BinaryResources.GetInt(3))
        Me.FieldButton3.Name = TextDecoder.Decode("", 58040)
        Me.FieldButton3.Size = New System.Drawing.Size(BinaryResources.GetInt(74), BinaryResources.GetInt(74))
        Me.FieldButton3.TabIndex = BinaryResources.GetInt(461)
        Me.FieldButton3.Tag = TextDecoder.Decode("", 58044)
        Me.FieldButton3.UseVisualStyleBackColor = BinaryResources.GetInt(1) <> 0
        '
        'FieldTextBox3
        '
        Me.FieldTextBox3.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldTextBox3.Location = New System.Drawing.Point(BinaryResources.GetInt(37), BinaryResources.GetInt(43))
        Me.FieldTextBox3.Name = TextDecoder.Decode("", 61442)
        Me.FieldTextBox3.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldTextBox3.TabIndex = BinaryResources.GetInt(1089)
        Me.FieldTextBox3.Text = TextDecoder.Decode("", 60093)
        '
        'FieldLabel3
        '
        Me.FieldLabel3.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldLabel3.Location = New System.Drawing.Point(BinaryResources.GetInt(24), BinaryResources.GetInt(78))
        Me.FieldLabel3.Name = TextDecoder.Decode("", 59369)
        Me.FieldLabel3.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldLabel3.TabIndex = BinaryResources.GetInt(786)
        Me.FieldLabel3.Text = TextDecoder.Decode("", 61656)
        Me.FieldLabel3.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldUnitLabel3
        '
        Me.FieldUnitLabel3.Location = New System.Drawing.Point(BinaryResources.GetInt(830), BinaryResources.GetInt(80))
        Me.FieldUnitLabel3.Name = TextDecoder.Decode("", 63597)
        Me.FieldUnitLabel3.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldUnitLabel3.TabIndex = BinaryResources.GetInt(1088)
        Me.FieldUnitLabel3.Text = TextDecoder.Decode("", 59484)
        '
        'FieldCaptionLabel3
        '
        Me.FieldCaptionLabel3.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldCaptionLabel3.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(15))
        Me.FieldCaptionLabel3.Name = TextDecoder.Decode("", 63628)
        Me.FieldCaptionLabel3.Size = New System.Drawing.Size(BinaryResources.GetInt(82), BinaryResources.GetInt(42))
        Me.FieldCaptionLabel3.TabIndex = BinaryResources.GetInt(1087)
        Me.FieldCaptionLabel3.Text = TextDecoder.Decode("", 57586)
        Me.FieldCaptionLabel3.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldInputBox3
        '
        Me.FieldInputBox3.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldInputBox3.Location = New System.Drawing.Point(BinaryResources.GetInt(37), BinaryResources.GetInt(15))
        Me.FieldInputBox3.Name = TextDecoder.Decode("", 57943)
        Me.FieldInputBox3.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldInputBox3.TabIndex = BinaryResources.GetInt(843)
        Me.FieldInputBox3.Text = TextDecoder.Decode("", 60093)
        '
        'FieldInputUnitLabel3
        '
        Me.FieldInputUnitLabel3.Location = New System.Drawing.Point(BinaryResources.GetInt(830), BinaryResources.GetInt(19))
        Me.FieldInputUnitLabel3.Name = TextDecoder.Decode("", 58118)
        Me.FieldInputUnitLabel3.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldInputUnitLabel3.TabIndex = BinaryResources.GetInt(374)
        Me.FieldInputUnitLabel3.Text = TextDecoder.Decode("", 59484)
        '
        'ExtraUnitLabel
        '
        Me.ExtraUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(389), BinaryResources.GetInt(1527))
        Me.ExtraUnitLabel.Name = TextDecoder.Decode("", 58184)
        Me.ExtraUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(27))
        Me.ExtraUnitLabel.TabIndex = BinaryResources.GetInt(305)
        Me.ExtraUnitLabel.Text = TextDecoder.Decode("", 62095)
        Me.ExtraUnitLabel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'FieldPanel4
        '
        Me.FieldPanel4.Controls.Add(Me.FieldTextBox4)
        Me.FieldPanel4.Controls.Add(Me.FieldLabel4)
        Me.FieldPanel4.Controls.Add(Me.FieldInputBox4)
        Me.FieldPanel4.Controls.Add(Me.FieldInputUnitLabel4)
        Me.FieldPanel4.Controls.Add(Me.FieldCaptionLabel4)
        Me.FieldPanel4.Controls.Add(Me.FieldUnitLabel4)
        Me.FieldPanel4.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FieldPanel4.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(72))
        Me.FieldPanel4.Name = TextDecoder.Decode("", 62562)
        Me.FieldPanel4.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(54))
        Me.FieldPanel4.TabIndex = BinaryResources.GetInt(310)
        '
        'FieldTextBox4
        '
        Me.FieldTextBox4.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldTextBox4.Location = New System.Drawing.Point(BinaryResources.GetInt(257), BinaryResources.GetInt(73))
        Me.FieldTextBox4.Name = TextDecoder.Decode("", 58432)
        Me.FieldTextBox4.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldTextBox4.TabIndex = BinaryResources.GetInt(362)
        Me.FieldTextBox4.Text = TextDecoder.Decode("", 60093)
        '
        'FieldLabel4
        '
        Me.FieldLabel4.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldLabel4.Location = New System.Drawing.Point(BinaryResources.GetInt(23), BinaryResources.GetInt(16))
        Me.FieldLabel4.Name = TextDecoder.Decode("", 59992)
        Me.FieldLabel4.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldLabel4.TabIndex = BinaryResources.GetInt(364)
        Me.FieldLabel4.Text = TextDecoder.Decode("", 62886)
        Me.FieldLabel4.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldInputBox4
        '
        Me.FieldInputBox4.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldInputBox4.Location = New System.Drawing.Point(BinaryResources.GetInt(257), BinaryResources.GetInt(0))
        Me.FieldInputBox4.Name = TextDecoder.Decode("", 62900)
        Me.FieldInputBox4.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldInputBox4.TabIndex = BinaryResources.GetInt(297)
        Me.FieldInputBox4.Text = TextDecoder.Decode("", 60093)
        '
        'FieldInputUnitLabel4
        '
        Me.FieldInputUnitLabel4.Location = New System.Drawing.Point(BinaryResources.GetInt(359), BinaryResources.GetInt(2))
        Me.FieldInputUnitLabel4.Name = TextDecoder.Decode("", 59984)
        Me.FieldInputUnitLabel4.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldInputUnitLabel4.TabIndex = BinaryResources.GetInt(458)
        Me.FieldInputUnitLabel4.Text = TextDecoder.Decode("", 59484)
        '
        'FieldCaptionLabel4
        '
        Me.FieldCaptionLabel4.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldCaptionLabel4.Location = New System.Drawing.Point(BinaryResources.GetInt(24), BinaryResources.GetInt(43))
        Me.FieldCaptionLabel4.Name = TextDecoder.Decode("", 58716)
        Me.FieldCaptionLabel4.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldCaptionLabel4.TabIndex = BinaryResources.GetInt(830)
        Me.FieldCaptionLabel4.Text = TextDecoder.Decode("", 58630)
        Me.FieldCaptionLabel4.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldUnitLabel4
        '
        Me.FieldUnitLabel4.Location = New System.Drawing.Point(BinaryResources.GetInt(359), BinaryResources.GetInt(73))
        Me.FieldUnitLabel4.Name = TextDecoder.Decode("", 58841)
        Me.FieldUnitLabel4.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldUnitLabel4.TabIndex = BinaryResources.GetInt(448)
        Me.FieldUnitLabel4.Text = TextDecoder.Decode("", 59484)
        '
        'ExtraTextBox
        '
        Me.ExtraTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(1527))
        Me.ExtraTextBox.Name = TextDecoder.Decode("", 62547)
        Me.ExtraTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.ExtraTextBox.TabIndex = BinaryResources.GetInt(359)
        Me.ExtraTextBox.Text = TextDecoder.Decode("", 60093)
        Me.ExtraTextBox.Visible = BinaryResources.GetInt(1) <> 0
        '
        'ExtraLabel
        '
        Me.ExtraLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(25), BinaryResources.GetInt(1527))
        Me.ExtraLabel.Name = TextDecoder.Decode("", 60248)
        Me.ExtraLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.ExtraLabel.TabIndex = BinaryResources.GetInt(389)
        Me.ExtraLabel.Text = TextDecoder.Decode("", 58752)
        Me.ExtraLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        Me.ExtraLabel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'FieldPanel5
        '
        Me.FieldPanel5.Controls.Add(Me.FieldTextBox5)
        Me.FieldPanel5.Controls.Add(Me.FieldLabel5)
        Me.FieldPanel5.Controls.Add(Me.FieldUnitLabel5)
        Me.FieldPanel5.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.FieldPanel5.Location = New System.Drawing.Point(BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.FieldPanel5.Name = TextDecoder.Decode("", 63621)
        Me.FieldPanel5.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(72))
        Me.FieldPanel5.TabIndex = BinaryResources.GetInt(403)
        '
        'FieldTextBox5
        '
        Me.FieldTextBox5.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.FieldTextBox5.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(2))
        Me.FieldTextBox5.Name = TextDecoder.Decode("", 58070)
        Me.FieldTextBox5.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.FieldTextBox5.TabIndex = BinaryResources.GetInt(33)
        Me.FieldTextBox5.Text = TextDecoder.Decode("", 60093)
        '
        'FieldLabel5
        '
        Me.FieldLabel5.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.FieldLabel5.Location = New System.Drawing.Point(BinaryResources.GetInt(24), BinaryResources.GetInt(15))
        Me.FieldLabel5.Name = TextDecoder.Decode("", 57557)
        Me.FieldLabel5.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldLabel5.TabIndex = BinaryResources.GetInt(461)
        Me.FieldLabel5.Text = TextDecoder.Decode("", 60655)
        Me.FieldLabel5.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FieldUnitLabel5
        '
        Me.FieldUnitLabel5.Location = New System.Drawing.Point(BinaryResources.GetInt(389), BinaryResources.GetInt(16))
        Me.FieldUnitLabel5.Name = TextDecoder.Decode("", 62829)
        Me.FieldUnitLabel5.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FieldUnitLabel5.TabIndex = BinaryResources.GetInt(45)
        Me.FieldUnitLabel5.Text = TextDecoder.Decode("", 59484)
        '
        'SummaryUnitLabel
        '
        Me.SummaryUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(389), BinaryResources.GetInt(399))
        Me.SummaryUnitLabel.Name = TextDecoder.Decode("", 60165)
        Me.SummaryUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(77), BinaryResources.GetInt(27))
        Me.SummaryUnitLabel.TabIndex = BinaryResources.GetInt(350)
        Me.SummaryUnitLabel.Text = TextDecoder.Decode("", 57676)
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(68), BinaryResources.GetInt(399))
        Me.SummaryLabel.Name = TextDecoder.Decode("", 57877)
        Me.SummaryLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(27), BinaryResources.GetInt(27))
        Me.SummaryLabel.TabIndex = BinaryResources.GetInt(344)
        Me.SummaryLabel.Text = TextDecoder.Decode("", 61563)
        Me.SummaryLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SummaryTextBox
        '
        Me.SummaryTextBox.Enabled = BinaryResources.GetInt(1) <> 0
        Me.SummaryTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(256), BinaryResources.GetInt(399))
        Me.SummaryTextBox.Name = TextDecoder.Decode("", 58353)
        Me.SummaryTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.SummaryTextBox.TabIndex = BinaryResources.GetInt(410)
        Me.SummaryTextBox.Text = TextDecoder.Decode("", 60093)
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Location = New System.Drawing.Point(BinaryResources.GetInt(806), BinaryResources.GetInt(304))
        Me.PreviewPicture.Name = TextDecoder.Decode("", 61924)
        Me.PreviewPicture.Size = New System.Drawing.Size(BinaryResources.GetInt(870), BinaryResources.GetInt(1360))
        Me.PreviewPicture.TabIndex = BinaryResources.GetInt(874)
        Me.PreviewPicture.TabStop = BinaryResources.GetInt(1) <> 0
        '
        'GroupsTab
        '
        Me.GroupsTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GroupsTab.Controls.Add(Me.GroupsGroup)
        Me.GroupsTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.GroupsTab.Name = TextDecoder.Decode("", 57995)
        Me.GroupsTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.GroupsTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1536))
        Me.GroupsTab.TabIndex = BinaryResources.GetInt(0)
        Me.GroupsTab.Text = TextDecoder.Decode("", 57990)
        '
        'GroupsGroup
        '
        Me.GroupsGroup.Controls.Add(Me.GroupsResetButton)
        Me.GroupsGroup.Controls.Add(Me.GroupsAddButton)
        Me.GroupsGroup.Controls.Add(Me.GroupsGrid)
        Me.GroupsGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.GroupsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.GroupsGroup.Name = TextDecoder.Decode("", 62564)
        Me.GroupsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(840), BinaryResources.GetInt(2097))
        Me.GroupsGroup.TabIndex = BinaryResources.GetInt(427)
        Me.GroupsGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.GroupsGroup.Text = TextDecoder.Decode("", 60615)
        Me.GroupsGroup.Visible = BinaryResources.GetInt(1) <> 0
        '
        'GroupsResetButton
        '
        Me.GroupsResetButton.Id = TextDecoder.Decode("", 58580)
        Me.GroupsResetButton.Location = New System.Drawing.Point(BinaryResources.GetInt(324), BinaryResources.GetInt(285))
        Me.GroupsResetButton.Name = TextDecoder.Decode("", 60301)
        Me.GroupsResetButton.Size = New System.Drawing.Size(BinaryResources.GetInt(307), BinaryResources.GetInt(173))
        Me.GroupsResetButton.TabIndex = BinaryResources.GetInt(303)
        Me.GroupsResetButton.Text = TextDecoder.Decode("", 60025)
        Me.GroupsResetButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'GroupsAddButton
        '
        Me.GroupsAddButton.Id = TextDecoder.Decode("", 61280)
        Me.GroupsAddButton.Location = New System.Drawing.Point(BinaryResources.GetInt(324), BinaryResources.GetInt(27))
        Me.GroupsAddButton.Name = TextDecoder.Decode("", 59939)
        Me.GroupsAddButton.Size = New System.Drawing.Size(BinaryResources.GetInt(307), BinaryResources.GetInt(173))
        Me.GroupsAddButton.TabIndex = BinaryResources.GetInt(427)
        Me.GroupsAddButton.Text = TextDecoder.Decode("", 60736)
        Me.GroupsAddButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'GroupsGrid
        '
        Me.GroupsGrid.AllowUserToAddRows = BinaryResources.GetInt(1) <> 0
        Me.GroupsGrid.ColumnHeadersHeightSizeMode = CType(BinaryResources.GetInt(3), System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode)
        Dim groupsColumns As System.Windows.Forms.DataGridViewColumnCollection = Me.GroupsGrid.Columns
        Dim groupsColumnArray As System.Windows.Forms.DataGridViewColumn() = New System.Windows.Forms.DataGridViewColumn(BinaryResources.GetInt(3) - 1) {}
        groupsColumnArray(BinaryResources.GetInt(1)) = Me.GroupsNameColumn
        groupsColumnArray(BinaryResources.GetInt(0)) = Me.GroupsDeleteColumn
        groupsColumns.AddRange(groupsColumnArray)
        Me.GroupsGrid.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.GroupsGrid.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.GroupsGrid.Name = TextDecoder.Decode("", 58499)
        Me.GroupsGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(794), BinaryResources.GetInt(315))
        Me.GroupsGrid.TabIndex = BinaryResources.GetInt(300)
        '
        'GroupsNameColumn
        '
        Me.GroupsNameColumn.HeaderText = TextDecoder.Decode("", 57737)
        Me.GroupsNameColumn.Name = TextDecoder.Decode("", 62875)
        Me.GroupsNameColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        '
        'GroupsDeleteColumn
        '
        Me.GroupsDeleteColumn.HeaderText = TextDecoder.Decode("", 60326)
        Me.GroupsDeleteColumn.Name = TextDecoder.Decode("", 61032)
        '
        'ListsTab
        '
        Me.ListsTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ListsTab.Controls.Add(Me.ListsGroup)
        Me.ListsTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.ListsTab.Name = TextDecoder.Decode("", 60425)
        Me.ListsTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.ListsTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1536))
        Me.ListsTab.TabIndex = BinaryResources.GetInt(3)
        Me.ListsTab.Text = TextDecoder.Decode("", 61456)
        '
        'ListsGroup
        '
        Me.ListsGroup.Controls.Add(Me.CancelButton)
        Me.ListsGroup.Controls.Add(Me.ListsCheck)
        Me.ListsGroup.Controls.Add(Me.ListsUpdateButton)
        Me.ListsGroup.Controls.Add(Me.ListsAddButton)
        Me.ListsGroup.Controls.Add(Me.ListsGrid)
        Me.ListsGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.ListsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.ListsGroup.Name = TextDecoder.Decode("", 57439)
        Me.ListsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(840), BinaryResources.GetInt(2097))
        Me.ListsGroup.TabIndex = BinaryResources.GetInt(303)
        Me.ListsGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.ListsGroup.Text = TextDecoder.Decode("", 59662)
        '
        'CancelButton
        '
        Me.CancelButton.Id = TextDecoder.Decode("", 62670)
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(443), BinaryResources.GetInt(1083))
        Me.CancelButton.Name = TextDecoder.Decode("", 61752)
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(307), BinaryResources.GetInt(173))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(31)
        Me.CancelButton.Text = TextDecoder.Decode("", 63461)
        Me.CancelButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'ListsCheck
        '
        Me.ListsCheck.Location = New System.Drawing.Point(BinaryResources.GetInt(1535), BinaryResources.GetInt(399))
        Me.ListsCheck.Name = TextDecoder.Decode("", 58210)
        Me.ListsCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(309), BinaryResources.GetInt(301))
        Me.ListsCheck.TabIndex = BinaryResources.GetInt(434)
        Me.ListsCheck.Text = TextDecoder.Decode("", 61927)
        Me.ListsCheck.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
        '
        'ListsUpdateButton
        '
        Me.ListsUpdateButton.Id = TextDecoder.Decode("", 60665)
        Me.ListsUpdateButton.Location = New System.Drawing.Point(BinaryResources.GetInt(443), BinaryResources.GetInt(376))
        Me.ListsUpdateButton.Name = TextDecoder.Decode("", 59269)
        Me.ListsUpdateButton.Size = New System.Drawing.Size(BinaryResources.GetInt(307), BinaryResources.GetInt(173))
        Me.ListsUpdateButton.TabIndex = BinaryResources.GetInt(875)
        Me.ListsUpdateButton.Text = TextDecoder.Decode("", 60820)
        Me.ListsUpdateButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'ListsAddButton
        '
        Me.ListsAddButton.Id = TextDecoder.Decode("", 58249)
        Me.ListsAddButton.Location = New System.Drawing.Point(BinaryResources.GetInt(443), BinaryResources.GetInt(27))
        Me.ListsAddButton.Name = TextDecoder.Decode("", 58907)
        Me.ListsAddButton.Size = New System.Drawing.Size(BinaryResources.GetInt(307), BinaryResources.GetInt(173))
        Me.ListsAddButton.TabIndex = BinaryResources.GetInt(303)
        Me.ListsAddButton.Text = TextDecoder.Decode("", 63012)
        Me.ListsAddButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'ListsGrid
        '
        Me.ListsGrid.AllowUserToAddRows = BinaryResources.GetInt(1) <> 0
        Me.ListsGrid.ColumnHeadersHeightSizeMode = CType(BinaryResources.GetInt(3), System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode)
        Dim listsColumns As System.Windows.Forms.DataGridViewColumnCollection = Me.ListsGrid.Columns
        Dim listsColumnArray As System.Windows.Forms.DataGridViewColumn() = New System.Windows.Forms.DataGridViewColumn(BinaryResources.GetInt(3) - 1) {}
        listsColumnArray(BinaryResources.GetInt(1)) = Me.ListsNameColumn
        listsColumnArray(BinaryResources.GetInt(0)) = Me.ListsDeleteColumn
        listsColumns.AddRange(listsColumnArray)
        Me.ListsGrid.Dock = CType(BinaryResources.GetInt(2), System.Windows.Forms.DockStyle)
        Me.ListsGrid.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(27))
        Me.ListsGrid.Name = TextDecoder.Decode("", 57826)
        Me.ListsGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(794), BinaryResources.GetInt(315))
        Me.ListsGrid.TabIndex = BinaryResources.GetInt(300)
        '
        'ListsNameColumn
        '
        Me.ListsNameColumn.HeaderText = TextDecoder.Decode("", 57737)
        Me.ListsNameColumn.Name = TextDecoder.Decode("", 63240)
        Me.ListsNameColumn.ReadOnly = BinaryResources.GetInt(0) <> 0
        '
        'ListsDeleteColumn
        '
        Me.ListsDeleteColumn.HeaderText = TextDecoder.Decode("", 60326)
        Me.ListsDeleteColumn.Name = TextDecoder.Decode("", 58749)
        '
        'NotesTab
        '
        Me.NotesTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.NotesTab.Controls.Add(Me.NotesGroup)
        Me.NotesTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.NotesTab.Name = TextDecoder.Decode("", 63460)
        Me.NotesTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.NotesTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1536))
        Me.NotesTab.TabIndex = BinaryResources.GetInt(2)
        Me.NotesTab.Text = TextDecoder.Decode("", 63409)
        '
        'NotesGroup
        '
        Me.NotesGroup.Controls.Add(Me.NotesTextBox)
        Me.NotesGroup.Controls.Add(Me.NotesLabel)
        Me.NotesGroup.Controls.Add(Me.NotesUnitLabel)
        Me.NotesGroup.Controls.Add(Me.NotesInputBox)
        Me.NotesGroup.Controls.Add(Me.NotesDetailsGroup)
        Me.NotesGroup.Controls.Add(Me.NotesCheck)
        Me.NotesGroup.Controls.Add(Me.NotesUpdateButton)
        Me.NotesGroup.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.NotesGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.NotesGroup.Name = TextDecoder.Decode("", 61823)
        Me.NotesGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(840), BinaryResources.GetInt(1521))
        Me.NotesGroup.TabIndex = BinaryResources.GetInt(1101)
        Me.NotesGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.NotesGroup.Text = TextDecoder.Decode("", 60771)
        '
        'NotesTextBox
        '
        Me.NotesTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.NotesTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(1098), BinaryResources.GetInt(285))
        Me.NotesTextBox.Name = TextDecoder.Decode("", 59646)
        Me.NotesTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.NotesTextBox.TabIndex = BinaryResources.GetInt(1101)
        Me.NotesTextBox.Text = TextDecoder.Decode("", 60093)
        '
        'NotesLabel
        '
        Me.NotesLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.NotesLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(379), BinaryResources.GetInt(363))
        Me.NotesLabel.Name = TextDecoder.Decode("", 63307)
        Me.NotesLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(344), BinaryResources.GetInt(66))
        Me.NotesLabel.TabIndex = BinaryResources.GetInt(31)
        Me.NotesLabel.Text = TextDecoder.Decode("", 57912)
        Me.NotesLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NotesUnitLabel
        '
        Me.NotesUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(417), BinaryResources.GetInt(379))
        Me.NotesUnitLabel.Name = TextDecoder.Decode("", 58536)
        Me.NotesUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(173), BinaryResources.GetInt(14))
        Me.NotesUnitLabel.TabIndex = BinaryResources.GetInt(1521)
        Me.NotesUnitLabel.Text = TextDecoder.Decode("", 62951)
        '
        'NotesInputBox
        '
        Me.NotesInputBox.Enabled = BinaryResources.GetInt(1) <> 0
        Me.NotesInputBox.Location = New System.Drawing.Point(BinaryResources.GetInt(397), BinaryResources.GetInt(37))
        Me.NotesInputBox.Name = TextDecoder.Decode("", 59530)
        Me.NotesInputBox.Size = New System.Drawing.Size(BinaryResources.GetInt(895), BinaryResources.GetInt(42))
        Me.NotesInputBox.TabIndex = BinaryResources.GetInt(20)
        '
        'NotesDetailsGroup
        '
        Me.NotesDetailsGroup.Controls.Add(Me.NotesDetailsLabel)
        Me.NotesDetailsGroup.Controls.Add(Me.NotesDetailsTextBox)
        Me.NotesDetailsGroup.Controls.Add(Me.NotesDetailsUnitLabel)
        Me.NotesDetailsGroup.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.NotesDetailsGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(893))
        Me.NotesDetailsGroup.Name = TextDecoder.Decode("", 60744)
        Me.NotesDetailsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(2113), BinaryResources.GetInt(259))
        Me.NotesDetailsGroup.TabIndex = BinaryResources.GetInt(434)
        Me.NotesDetailsGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.NotesDetailsGroup.Text = TextDecoder.Decode("", 58077)
        Me.NotesDetailsGroup.Visible = BinaryResources.GetInt(1) <> 0
        '
        'NotesDetailsLabel
        '
        Me.NotesDetailsLabel.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.NotesDetailsLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(42))
        Me.NotesDetailsLabel.Name = TextDecoder.Decode("", 62119)
        Me.NotesDetailsLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(1100), BinaryResources.GetInt(26))
        Me.NotesDetailsLabel.TabIndex = BinaryResources.GetInt(344)
        Me.NotesDetailsLabel.Text = TextDecoder.Decode("", 58077)
        Me.NotesDetailsLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'NotesDetailsTextBox
        '
        Me.NotesDetailsTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.NotesDetailsTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(447), BinaryResources.GetInt(14))
        Me.NotesDetailsTextBox.Name = TextDecoder.Decode("", 58335)
        Me.NotesDetailsTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(874), BinaryResources.GetInt(42))
        Me.NotesDetailsTextBox.TabIndex = BinaryResources.GetInt(410)
        Me.NotesDetailsTextBox.Text = TextDecoder.Decode("", 60093)
        '
        'NotesDetailsUnitLabel
        '
        Me.NotesDetailsUnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(1537), BinaryResources.GetInt(42))
        Me.NotesDetailsUnitLabel.Name = TextDecoder.Decode("", 61768)
        Me.NotesDetailsUnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.NotesDetailsUnitLabel.TabIndex = BinaryResources.GetInt(350)
        Me.NotesDetailsUnitLabel.Text = TextDecoder.Decode("", 59484)
        '
        'NotesCheck
        '
        Me.NotesCheck.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.NotesCheck.Location = New System.Drawing.Point(BinaryResources.GetInt(17), BinaryResources.GetInt(892))
        Me.NotesCheck.Name = TextDecoder.Decode("", 60058)
        Me.NotesCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(899), BinaryResources.GetInt(28))
        Me.NotesCheck.TabIndex = BinaryResources.GetInt(875)
        Me.NotesCheck.Text = TextDecoder.Decode("", 63436)
        Me.NotesCheck.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
        '
        'NotesUpdateButton
        '
        Me.NotesUpdateButton.Id = TextDecoder.Decode("", 57836)
        Me.NotesUpdateButton.Location = New System.Drawing.Point(BinaryResources.GetInt(68), BinaryResources.GetInt(82))
        Me.NotesUpdateButton.Name = TextDecoder.Decode("", 61099)
        Me.NotesUpdateButton.Size = New System.Drawing.Size(BinaryResources.GetInt(895), BinaryResources.GetInt(72))
        Me.NotesUpdateButton.TabIndex = BinaryResources.GetInt(303)
        Me.NotesUpdateButton.Text = TextDecoder.Decode("", 58681)
        Me.NotesUpdateButton.WordWrap = BinaryResources.GetInt(0) <> 0
        '
        'ChoiceTab
        '
        Me.ChoiceTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ChoiceTab.Controls.Add(Me.OptionsGroup2)
        Me.ChoiceTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.ChoiceTab.Name = TextDecoder.Decode("", 58846)
        Me.ChoiceTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.ChoiceTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2108), BinaryResources.GetInt(1536))
        Me.ChoiceTab.TabIndex = BinaryResources.GetInt(15)
        Me.ChoiceTab.Text = TextDecoder.Decode("", 58301)
        '
        'OptionsGroup2
        '
        Me.OptionsGroup2.Controls.Add(Me.ChoiceCaptionLabel)
        Me.OptionsGroup2.Controls.Add(Me.FooterLabel2)
        Me.OptionsGroup2.Controls.Add(Me.ChoiceCombo)
        Me.OptionsGroup2.Controls.Add(Me.StatusLabel2)
        Me.OptionsGroup2.Controls.Add(Me.TitleLabel2)
        Me.OptionsGroup2.Controls.Add(Me.InputBox)
        Me.OptionsGroup2.Controls.Add(Me.ChoiceBox)
        Me.OptionsGroup2.Controls.Add(Me.HintLabel2)
        Me.OptionsGroup2.Dock = CType(BinaryResources.GetInt(0), System.Windows.Forms.DockStyle)
        Me.OptionsGroup2.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.OptionsGroup2.Name = TextDecoder.Decode("", 63008)
        Me.OptionsGroup2.Size = New System.Drawing.Size(BinaryResources.GetInt(840), BinaryResources.GetInt(1087))
        Me.OptionsGroup2.TabIndex = BinaryResources.GetInt(1521)
        Me.OptionsGroup2.TabStop = BinaryResources.GetInt(1) <> 0
        Me.OptionsGroup2.Text = TextDecoder.Decode("", 60771)
        '
        'ChoiceCaptionLabel
        '
        Me.ChoiceCaptionLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(66), BinaryResources.GetInt(43))
        Me.ChoiceCaptionLabel.Name = TextDecoder.Decode("", 63063)
        Me.ChoiceCaptionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(297), BinaryResources.GetInt(27))
        Me.ChoiceCaptionLabel.TabIndex = BinaryResources.GetInt(908)
        Me.ChoiceCaptionLabel.Text = TextDecoder.Decode("", 57482)
        Me.ChoiceCaptionLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FooterLabel2
        '
        Me.FooterLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(309), BinaryResources.GetInt(288))
        Me.FooterLabel2.Name = TextDecoder.Decode("", 60313)
        Me.FooterLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.FooterLabel2.TabIndex = BinaryResources.GetInt(871)
        Me.FooterLabel2.Text = TextDecoder.Decode("", 59484)
        '
        'ChoiceCombo
        '
        Me.ChoiceCombo.Enabled = BinaryResources.GetInt(1) <> 0
        Dim choiceItems As System.Windows.Forms.ComboBox.ObjectCollection = Me.ChoiceCombo.Items
        Dim choiceValues As Object() = New Object(BinaryResources.GetInt(15) - 1) {}
        choiceValues(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57907)
        choiceValues(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59483)
        choiceValues(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58282)
        choiceValues(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59237)
        choiceItems.AddRange(choiceValues)
        Me.ChoiceCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(337), BinaryResources.GetInt(74))
        Me.ChoiceCombo.Name = TextDecoder.Decode("", 58528)
        Me.ChoiceCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(334), BinaryResources.GetInt(67))
        Me.ChoiceCombo.TabIndex = BinaryResources.GetInt(892)
        '
        'StatusLabel2
        '
        Me.StatusLabel2.Font = New System.Drawing.Font(TextDecoder.Decode("", 58491), BinaryResources.GetFloat(10), CType(BinaryResources.GetInt(0), System.Drawing.FontStyle), CType(BinaryResources.GetInt(2), System.Drawing.GraphicsUnit), CByte(BinaryResources.GetInt(1)))
        Me.StatusLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(258), BinaryResources.GetInt(342))
        Me.StatusLabel2.Name = TextDecoder.Decode("", 62227)
        Me.StatusLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.StatusLabel2.TabIndex = BinaryResources.GetInt(874)
        Me.StatusLabel2.Text = TextDecoder.Decode("", 60655)
        Me.StatusLabel2.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TitleLabel2
        '
        Me.TitleLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(801), BinaryResources.GetInt(77))
        Me.TitleLabel2.Name = TextDecoder.Decode("", 61539)
        Me.TitleLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(27))
        Me.TitleLabel2.TabIndex = BinaryResources.GetInt(1082)
        Me.TitleLabel2.Text = TextDecoder.Decode("", 57692)
        '
        'InputBox
        '
        Me.InputBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.InputBox.Location = New System.Drawing.Point(BinaryResources.GetInt(332), BinaryResources.GetInt(290))
        Me.InputBox.Name = TextDecoder.Decode("", 62751)
        Me.InputBox.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(42))
        Me.InputBox.TabIndex = BinaryResources.GetInt(310)
        Me.InputBox.Text = TextDecoder.Decode("", 60093)
        '
        'ChoiceBox
        '
        Me.ChoiceBox.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.ChoiceBox.FormattingEnabled = BinaryResources.GetInt(0) <> 0
        Me.ChoiceBox.Location = New System.Drawing.Point(BinaryResources.GetInt(310), BinaryResources.GetInt(74))
        Me.ChoiceBox.Name = TextDecoder.Decode("", 61552)
        Me.ChoiceBox.Size = New System.Drawing.Size(BinaryResources.GetInt(1089), BinaryResources.GetInt(67))
        Me.ChoiceBox.TabIndex = BinaryResources.GetInt(897)
        '
        'HintLabel2
        '
        Me.HintLabel2.Location = New System.Drawing.Point(BinaryResources.GetInt(314), BinaryResources.GetInt(76))
        Me.HintLabel2.Name = TextDecoder.Decode("", 62103)
        Me.HintLabel2.Size = New System.Drawing.Size(BinaryResources.GetInt(70), BinaryResources.GetInt(27))
        Me.HintLabel2.TabIndex = BinaryResources.GetInt(403)
        Me.HintLabel2.Text = TextDecoder.Decode("", 62127)
        Me.HintLabel2.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'EnabledCheck
        '
        Me.EnabledCheck.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.EnabledCheck.Location = New System.Drawing.Point(BinaryResources.GetInt(392), BinaryResources.GetInt(23))
        Me.EnabledCheck.Name = TextDecoder.Decode("", 60932)
        Me.EnabledCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(434), BinaryResources.GetInt(28))
        Me.EnabledCheck.TabIndex = BinaryResources.GetInt(450)
        Me.EnabledCheck.Text = TextDecoder.Decode("", 59964)
        Me.EnabledCheck.UseVisualStyleBackColor = BinaryResources.GetInt(0) <> 0
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Location = New System.Drawing.Point(BinaryResources.GetInt(394), BinaryResources.GetInt(1))
        Me.MainTabs.Name = TextDecoder.Decode("", 62960)
        Me.MainTabs.SelectedIndex = BinaryResources.GetInt(1)
        Me.MainTabs.Size = New System.Drawing.Size(BinaryResources.GetInt(353), BinaryResources.GetInt(1076))
        Me.MainTabs.TabIndex = BinaryResources.GetInt(376)
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GeneralTab.Controls.Add(Me.LogoPicture)
        Me.GeneralTab.Controls.Add(Me.SortGroup)
        Me.GeneralTab.Location = New System.Drawing.Point(BinaryResources.GetInt(15), BinaryResources.GetInt(68))
        Me.GeneralTab.Name = TextDecoder.Decode("", 60707)
        Me.GeneralTab.Padding = New System.Windows.Forms.Padding(BinaryResources.GetInt(2))
        Me.GeneralTab.Size = New System.Drawing.Size(BinaryResources.GetInt(429), BinaryResources.GetInt(2158))
        Me.GeneralTab.TabIndex = BinaryResources.GetInt(1)
        Me.GeneralTab.Text = TextDecoder.Decode("", 61929)
        '
        'LogoPicture
        '
        Me.LogoPicture.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.LogoPicture.BorderStyle = CType(BinaryResources.GetInt(0), System.Windows.Forms.BorderStyle)
        Me.LogoPicture.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.LogoPicture.InitialImage = Nothing
        Me.LogoPicture.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.LogoPicture.Name = TextDecoder.Decode("", 61397)
        Me.LogoPicture.Size = New System.Drawing.Size(BinaryResources.GetInt(1090), BinaryResources.GetInt(1547))
        Me.LogoPicture.SizeMode = CType(BinaryResources.GetInt(0), System.Windows.Forms.PictureBoxSizeMode)
        Me.LogoPicture.TabIndex = BinaryResources.GetInt(1)
        Me.LogoPicture.TabStop = BinaryResources.GetInt(1) <> 0
        '
        'SortGroup
        '
        Me.SortGroup.Controls.Add(Me.ButtonPanel)
        Me.SortGroup.Controls.Add(Me.EnabledCheck)
        Me.SortGroup.Controls.Add(Me.SortCombo)
        Me.SortGroup.Controls.Add(Me.SearchTextBox)
        Me.SortGroup.Controls.Add(Me.SortLabel)
        Me.SortGroup.Controls.Add(Me.OrderLabel)
        Me.SortGroup.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.SortGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(887))
        Me.SortGroup.Name = TextDecoder.Decode("", 61292)
        Me.SortGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1090), BinaryResources.GetInt(892))
        Me.SortGroup.TabIndex = BinaryResources.GetInt(0)
        Me.SortGroup.TabStop = BinaryResources.GetInt(1) <> 0
        Me.SortGroup.Text = TextDecoder.Decode("", 59988)
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.FooterLabel)
        Me.ButtonPanel.Controls.Add(Me.FirstToggle)
        Me.ButtonPanel.Controls.Add(Me.SecondToggle)
        Me.ButtonPanel.Controls.Add(Me.ThirdToggle)
        Me.ButtonPanel.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ButtonPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(256))
        Me.ButtonPanel.Name = TextDecoder.Decode("", 58469)
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(788), BinaryResources.GetInt(70))
        Me.ButtonPanel.TabIndex = BinaryResources.GetInt(300)
        Me.ButtonPanel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(2))
        Me.FooterLabel.Name = TextDecoder.Decode("", 60004)
        Me.FooterLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(445), BinaryResources.GetInt(66))
        Me.FooterLabel.TabIndex = BinaryResources.GetInt(17)
        Me.FooterLabel.Text = TextDecoder.Decode("", 57745)
        Me.FooterLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FirstToggle
        '
        Me.FirstToggle.Id = TextDecoder.Decode("", 60860)
        Me.FirstToggle.Location = New System.Drawing.Point(BinaryResources.GetInt(899), BinaryResources.GetInt(2))
        Me.FirstToggle.Name = TextDecoder.Decode("", 59634)
        Me.FirstToggle.Size = New System.Drawing.Size(BinaryResources.GetInt(75), BinaryResources.GetInt(14))
        Me.FirstToggle.TabIndex = BinaryResources.GetInt(2)
        Me.FirstToggle.Text = TextDecoder.Decode("", 58265)
        '
        'SecondToggle
        '
        Me.SecondToggle.Id = TextDecoder.Decode("", 57699)
        Me.SecondToggle.Location = New System.Drawing.Point(BinaryResources.GetInt(434), BinaryResources.GetInt(2))
        Me.SecondToggle.Name = TextDecoder.Decode("", 58318)
        Me.SecondToggle.Size = New System.Drawing.Size(BinaryResources.GetInt(285), BinaryResources.GetInt(14))
        Me.SecondToggle.TabIndex = BinaryResources.GetInt(15)
        Me.SecondToggle.Text = TextDecoder.Decode("", 59689)
        '
        'ThirdToggle
        '
        Me.ThirdToggle.Id = TextDecoder.Decode("", 59796)
        Me.ThirdToggle.Location = New System.Drawing.Point(BinaryResources.GetInt(1544), BinaryResources.GetInt(2))
        Me.ThirdToggle.Name = TextDecoder.Decode("", 58659)
        Me.ThirdToggle.Size = New System.Drawing.Size(BinaryResources.GetInt(75), BinaryResources.GetInt(14))
        Me.ThirdToggle.TabIndex = BinaryResources.GetInt(16)
        Me.ThirdToggle.Text = TextDecoder.Decode("", 62664)
        '
        'SortCombo
        '
        Me.SortCombo.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.SortCombo.DropDownStyle = CType(BinaryResources.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.SortCombo.FormattingEnabled = BinaryResources.GetInt(0) <> 0
        Dim sortItems As System.Windows.Forms.ComboBox.ObjectCollection = Me.SortCombo.Items
        Dim sortValues As Object() = New Object(BinaryResources.GetInt(2) - 1) {}
        sortValues(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58511)
        sortValues(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62403)
        sortValues(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59728)
        sortItems.AddRange(sortValues)
        Me.SortCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(288))
        Me.SortCombo.Name = TextDecoder.Decode("", 62973)
        Me.SortCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(788), BinaryResources.GetInt(67))
        Me.SortCombo.TabIndex = BinaryResources.GetInt(332)
        Me.SortCombo.Visible = BinaryResources.GetInt(1) <> 0
        '
        'SearchTextBox
        '
        Me.SearchTextBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.SearchTextBox.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.SearchTextBox.Enabled = BinaryResources.GetInt(1) <> 0
        Me.SearchTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(344))
        Me.SearchTextBox.Name = TextDecoder.Decode("", 62780)
        Me.SearchTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(788), BinaryResources.GetInt(42))
        Me.SearchTextBox.TabIndex = BinaryResources.GetInt(3)
        '
        'SortLabel
        '
        Me.SortLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.SortLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(363), BinaryResources.GetInt(23))
        Me.SortLabel.Name = TextDecoder.Decode("", 59048)
        Me.SortLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(26), BinaryResources.GetInt(24))
        Me.SortLabel.TabIndex = BinaryResources.GetInt(0)
        Me.SortLabel.Text = TextDecoder.Decode("", 58293)
        '
        'OrderLabel
        '
        Me.OrderLabel.AutoSize = BinaryResources.GetInt(0) <> 0
        Me.OrderLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(18), BinaryResources.GetInt(25))
        Me.OrderLabel.Name = TextDecoder.Decode("", 63617)
        Me.OrderLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(26), BinaryResources.GetInt(24))
        Me.OrderLabel.TabIndex = BinaryResources.GetInt(1)
        Me.OrderLabel.Text = TextDecoder.Decode("", 60282)
        '
        'IconImages
        '
        Me.IconImages.ImageStream = CType(resources.GetObject(TextDecoder.Decode("", 58300)), System.Windows.Forms.ImageListStreamer)
        Me.IconImages.TransparentColor = System.Drawing.Color.Transparent
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(1), TextDecoder.Decode("", 61051))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(0), TextDecoder.Decode("", 60948))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(3), TextDecoder.Decode("", 63526))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(2), TextDecoder.Decode("", 58588))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(15), TextDecoder.Decode("", 60435))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(16), TextDecoder.Decode("", 60086))
        Me.IconImages.Images.SetKeyName(BinaryResources.GetInt(17), TextDecoder.Decode("", 58010))
        '
        'ValidationProvider
        '
        Me.ValidationProvider.ContainerControl = Me
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.PathCaptionLabel)
        Me.ContentPanel.Controls.Add(Me.PathTextBox)
        Me.ContentPanel.Controls.Add(Me.LimitLabel)
        Me.ContentPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(289), BinaryResources.GetInt(3))
        Me.ContentPanel.Name = TextDecoder.Decode("", 60425)
        Me.ContentPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(35), BinaryResources.GetInt(74))
        Me.ContentPanel.TabIndex = BinaryResources.GetInt(29)
        Me.ContentPanel.Visible = BinaryResources.GetInt(1) <> 0
        '
        'SettingsForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = CType(BinaryResources.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(2247), BinaryResources.GetInt(793))
        Me.Controls.Add(Me.MainTabs)
        Me.Controls.Add(Me.LeftPanel)
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.EntryPanel)
        Me.Controls.Add(Me.EntryGroup)
        Me.FormBorderStyle = CType(BinaryResources.GetInt(0), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = BinaryResources.GetInt(1) <> 0
        Me.MinimizeBox = BinaryResources.GetInt(1) <> 0
        Me.Name = TextDecoder.Decode("", 60416)
        Me.ShowIcon = BinaryResources.GetInt(1) <> 0
        Me.ShowInTaskbar = BinaryResources.GetInt(1) <> 0
        Me.Text = TextDecoder.Decode("", 61729)
        Me.EntryGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.EntryPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.OptionsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.DetailsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.DetailsGroup.PerformLayout()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LeftPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.LeftPanel.PerformLayout()
        Me.ToolbarPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ToolbarPanel.PerformLayout()
        Me.RightPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.SecondaryTabs.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.AdvancedTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.AccessGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.LockGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.LockGroup.PerformLayout()
        Me.ActionPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ActionPanel.PerformLayout()
        Me.RetryPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.BodyPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.BodyPanel.PerformLayout()
        Me.VersionPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.KeyPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.KeyPanel.PerformLayout()
        Me.PrefixGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.PrefixPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.PrefixPanel.PerformLayout()
        Me.FieldPanel1.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.FieldPanel1.PerformLayout()
        Me.FieldPanel2.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.FieldPanel2.PerformLayout()
        Me.FieldPanel3.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.FieldPanel3.PerformLayout()
        Me.FieldPanel4.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.FieldPanel4.PerformLayout()
        Me.FieldPanel5.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.FieldPanel5.PerformLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupsTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.GroupsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        CType(Me.GroupsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListsTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ListsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        CType(Me.ListsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NotesTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.NotesGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.NotesGroup.PerformLayout()
        Me.NotesDetailsGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.NotesDetailsGroup.PerformLayout()
        Me.ChoiceTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.OptionsGroup2.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.OptionsGroup2.PerformLayout()
        Me.MainTabs.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.GeneralTab.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SortGroup.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.SortGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        CType(Me.ValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentPanel.ResumeLayout(BinaryResources.GetInt(1) <> 0)
        Me.ContentPanel.PerformLayout()
        Me.ResumeLayout(BinaryResources.GetInt(1) <> 0)

    End Sub

End Class
