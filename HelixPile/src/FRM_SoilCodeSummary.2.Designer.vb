Partial Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.SummaryGroup = New System.Windows.Forms.GroupBox()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.SummaryTab = New System.Windows.Forms.TabPage()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.CaseGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnitColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoteColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.CodeLabel = New System.Windows.Forms.Label()
        Me.CaseComboBox = New System.Windows.Forms.ComboBox()
        Me.CodeComboBox = New System.Windows.Forms.ComboBox()
        Me.CaseGroupBox = New System.Windows.Forms.GroupBox()
        Me.CaseGrid2 = New System.Windows.Forms.DataGridView()
        Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.GridTab = New System.Windows.Forms.TabPage()
        Me.ContentSplitter = New System.Windows.Forms.SplitContainer()
        Me.CombinationGroup = New System.Windows.Forms.GroupBox()
        Me.OkStandardButton = New Elegant.Ui.Button()
        Me.CancelStandButton = New Elegant.Ui.Button()
        Me.StandardLabel = New System.Windows.Forms.Label()
        Me.CombinationLabel = New System.Windows.Forms.Label()
        Me.StandardCombo = New System.Windows.Forms.ComboBox()
        Me.CodeComboBox2 = New System.Windows.Forms.ComboBox()
        Me.SummaryGrid = New System.Windows.Forms.DataGridView()
        Me.DesignSectionGrid = New System.Windows.Forms.DataGridView()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CodeTypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.RowPanel = New System.Windows.Forms.Panel()
        Me.ToolPanel = New System.Windows.Forms.Panel()
        Me.ImportCombinationButton = New Elegant.Ui.Button()
        Me.ImportButton = New Elegant.Ui.Button()
        Me.ExtraButton = New Elegant.Ui.Button()
        Me.CancelImportButton = New Elegant.Ui.Button()
        Me.CancelStandardButton = New Elegant.Ui.Button()
        Me.AddComboButton = New Elegant.Ui.Button()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ImportTextButton = New Elegant.Ui.Button()
        Me.AddCombinationButton = New Elegant.Ui.Button()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ImportDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.CodeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActiveColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MinColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FactorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WeightColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodeColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SoilCodeColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SoilNameColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodeColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StageColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DepthColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseCodeColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseNameColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseValueColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnabledColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.MultipleCodesColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SelectedColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SectionColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionNameColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionValueColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCodeColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserNameColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserValueColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserEnabledColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.UserDescriptionColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserMultipleColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.UserSelectedColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.UserStageColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IntConstants = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StringLookup = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.UserDepthColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseNameColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseValueColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseDescColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseCodeColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserCaseEnabledColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.UserCaseStageColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseSectionColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseSelectColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseUnitColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseFlagColumnProperty = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        UserCaseTextColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseNoteColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        UserCaseLinkColumnProperty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        ActionColumnProperty = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SummaryGroup.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.SummaryTab.SuspendLayout()
        CType(Me.CaseGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsGroup.SuspendLayout()
        Me.CaseGroupBox.SuspendLayout()
        CType(Me.CaseGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridTab.SuspendLayout()
        CType(Me.ContentSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentSplitter.Panel1.SuspendLayout()
        Me.ContentSplitter.Panel2.SuspendLayout()
        Me.ContentSplitter.SuspendLayout()
        Me.CombinationGroup.SuspendLayout()
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DesignSectionGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RowPanel.SuspendLayout()
        Me.ToolPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SummaryGroup
        '
        Me.SummaryGroup.Controls.Add(Me.FooterPanel)
        Me.SummaryGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SummaryGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.SummaryGroup.Location = New System.Drawing.Point(0, 0)
        Me.SummaryGroup.Name = ChrW(65534) & ChrW(65535) & "lz"
        Me.SummaryGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(813), BinaryResources.GetInt(317))
        Me.SummaryGroup.TabIndex = 0
        Me.SummaryGroup.TabStop = False
        Me.SummaryGroup.Text = ChrW(65534) & ChrW(65535) & "ms"
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.MainTabs)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FooterPanel.Location = New System.Drawing.Point(3, 16)
        Me.FooterPanel.Name = ChrW(65534) & ChrW(65535) & "ms"
        Me.FooterPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(814), BinaryResources.GetInt(815))
        Me.FooterPanel.TabIndex = 2
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.SummaryTab)
        Me.MainTabs.Controls.Add(Me.GridTab)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabs.Location = New System.Drawing.Point(0, 0)
        Me.MainTabs.Name = ChrW(65534) & ChrW(65535) & "ml"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(BinaryResources.GetInt(814), BinaryResources.GetInt(815))
        Me.MainTabs.TabIndex = 1
        '
        'SummaryTab
        '
        Me.SummaryTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.SummaryTab.Controls.Add(Me.StatusPanel)
        Me.SummaryTab.Controls.Add(Me.CaseGrid)
        Me.SummaryTab.Controls.Add(Me.OptionsGroup)
        Me.SummaryTab.Controls.Add(Me.CaseGroupBox)
        Me.SummaryTab.Location = New System.Drawing.Point(4, 22)
        Me.SummaryTab.Name = ChrW(65534) & ChrW(65535) & "mm"
        Me.SummaryTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SummaryTab.Size = New System.Drawing.Size(BinaryResources.GetInt(816), BinaryResources.GetInt(817))
        Me.SummaryTab.TabIndex = 0
        Me.SummaryTab.Text = ChrW(65534) & ChrW(65535) & "mp"
        Me.SummaryTab.UseVisualStyleBackColor = True
        '
        'StatusPanel
        '
        Me.StatusPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.StatusPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(366), 3)
        Me.StatusPanel.Name = ChrW(65534) & ChrW(65535) & "np"
        Me.StatusPanel.Size = New System.Drawing.Size(12, BinaryResources.GetInt(818))
        Me.StatusPanel.TabIndex = 15
        '
        'CaseGrid
        '
        Me.CaseGrid.AllowUserToAddRows = False
        Me.CaseGrid.AllowUserToDeleteRows = False
        Me.CaseGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CaseGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.ValueColumn, Me.UnitColumn, Me.NoteColumn})
        Me.CaseGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CaseGrid.Location = New System.Drawing.Point(3, 3)
        Me.CaseGrid.Name = ChrW(65534) & ChrW(65535) & "mb"
        Me.CaseGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(819), BinaryResources.GetInt(818))
        Me.CaseGrid.TabIndex = 0
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = ChrW(65534) & ChrW(65535) & "mt"
        Me.NameColumn.Name = ChrW(65534) & ChrW(65535) & "lt"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = BinaryResources.GetInt(44)
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = ChrW(65534) & ChrW(65535) & "mu"
        Me.ValueColumn.Name = ChrW(65534) & ChrW(65535) & "lu"
        Me.ValueColumn.ReadOnly = True
        Me.ValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ValueColumn.Width = BinaryResources.GetInt(364)
        '
        'UnitColumn
        '
        Me.UnitColumn.HeaderText = ChrW(65534) & ChrW(65535) & "mp"
        Me.UnitColumn.Name = ChrW(65534) & ChrW(65535) & "lp"
        Me.UnitColumn.ReadOnly = True
        Me.UnitColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NoteColumn
        '
        Me.NoteColumn.HeaderText = ChrW(65534) & ChrW(65535) & "mv"
        Me.NoteColumn.Name = ChrW(65534) & ChrW(65535) & "lv"
        Me.NoteColumn.ReadOnly = True
        Me.NoteColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NoteColumn.Width = BinaryResources.GetInt(44)
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ApplyButton)
        Me.OptionsGroup.Controls.Add(Me.DepthLabel)
        Me.OptionsGroup.Controls.Add(Me.CodeLabel)
        Me.OptionsGroup.Controls.Add(Me.CaseComboBox)
        Me.OptionsGroup.Controls.Add(Me.CodeComboBox)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.OptionsGroup.Location = New System.Drawing.Point(3, BinaryResources.GetInt(820))
        Me.OptionsGroup.Name = ChrW(65534) & ChrW(65535) & "mn"
        Me.OptionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(819), BinaryResources.GetInt(331))
        Me.OptionsGroup.TabIndex = 9
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = ChrW(65534) & ChrW(65535) & "mv"
        '
        'ApplyButton
        '
        Me.ApplyButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.ApplyButton.Id = ChrW(65534) & ChrW(65535) & "mw"
        Me.ApplyButton.Location = New System.Drawing.Point(BinaryResources.GetInt(800), 16)
        Me.ApplyButton.Name = ChrW(65534) & ChrW(65535) & "mx"
        Me.ApplyButton.Size = New System.Drawing.Size(BinaryResources.GetInt(362), BinaryResources.GetInt(304))
        Me.ApplyButton.TabIndex = 9
        Me.ApplyButton.Text = ChrW(65534) & ChrW(65535) & "my"
        Me.ApplyButton.WordWrap = True
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(6, 44)
        Me.DepthLabel.Name = ChrW(65534) & ChrW(65535) & "mz"
        Me.DepthLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(428), 19)
        Me.DepthLabel.TabIndex = 8
        Me.DepthLabel.Text = ChrW(65534) & ChrW(65535) & "na"
        Me.DepthLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CodeLabel
        '
        Me.CodeLabel.Location = New System.Drawing.Point(6, 17)
        Me.CodeLabel.Name = ChrW(65534) & ChrW(65535) & "nb"
        Me.CodeLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(428), 19)
        Me.CodeLabel.TabIndex = 7
        Me.CodeLabel.Text = ChrW(65534) & ChrW(65535) & "nc"
        Me.CodeLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CaseComboBox
        '
        Me.CaseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CaseComboBox.Location = New System.Drawing.Point(BinaryResources.GetInt(378), 43)
        Me.CaseComboBox.Name = ChrW(65534) & ChrW(65535) & "nd"
        Me.CaseComboBox.Size = New System.Drawing.Size(BinaryResources.GetInt(41), 21)
        Me.CaseComboBox.TabIndex = 6
        '
        'CodeComboBox
        '
        Me.CodeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CodeComboBox.Location = New System.Drawing.Point(BinaryResources.GetInt(378), 16)
        Me.CodeComboBox.Name = ChrW(65534) & ChrW(65535) & "ne"
        Me.CodeComboBox.Size = New System.Drawing.Size(BinaryResources.GetInt(41), 21)
        Me.CodeComboBox.TabIndex = 5
        '
        'CaseGroupBox
        '
        Me.CaseGroupBox.Controls.Add(Me.CaseGrid2)
        Me.CaseGroupBox.Controls.Add(Me.DescriptionLabel)
        Me.CaseGroupBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.CaseGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.CaseGroupBox.Location = New System.Drawing.Point(BinaryResources.GetInt(821), 3)
        Me.CaseGroupBox.Name = ChrW(65534) & ChrW(65535) & "ma"
        Me.CaseGroupBox.Size = New System.Drawing.Size(BinaryResources.GetInt(822), BinaryResources.GetInt(823))
        Me.CaseGroupBox.TabIndex = 1
        Me.CaseGroupBox.TabStop = False
        Me.CaseGroupBox.Text = ChrW(65534) & ChrW(65535) & "nf"
        '
        'CaseGrid2
        '
        Me.CaseGrid2.AllowUserToAddRows = False
        Me.CaseGrid2.AllowUserToDeleteRows = False
        Me.CaseGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CaseGrid2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DepthColumn})
        Me.CaseGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CaseGrid2.Location = New System.Drawing.Point(3, 16)
        Me.CaseGrid2.Name = ChrW(65534) & ChrW(65535) & "mc"
        Me.CaseGrid2.RowHeadersWidth = BinaryResources.GetInt(302)
        Me.CaseGrid2.Size = New System.Drawing.Size(BinaryResources.GetInt(327), BinaryResources.GetInt(824))
        Me.CaseGrid2.TabIndex = 0
        '
        'DepthColumn
        '
        Me.DepthColumn.HeaderText = ChrW(65534) & ChrW(65535) & "md"
        Me.DepthColumn.Name = ChrW(65534) & ChrW(65535) & "me"
        Me.DepthColumn.ReadOnly = True
        Me.DepthColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, BinaryResources.GetInt(820))
        Me.DescriptionLabel.Name = ChrW(65534) & ChrW(65535) & "nt"
        Me.DescriptionLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(327), BinaryResources.GetInt(321))
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = ChrW(65534) & ChrW(65535) & "qi"
        '
        'GridTab
        '
        Me.GridTab.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GridTab.Controls.Add(Me.ContentSplitter)
        Me.GridTab.Controls.Add(Me.RowPanel)
        Me.GridTab.Location = New System.Drawing.Point(4, 22)
        Me.GridTab.Name = ChrW(65534) & ChrW(65535) & "lp"
        Me.GridTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GridTab.Size = New System.Drawing.Size(BinaryResources.GetInt(816), BinaryResources.GetInt(817))
        Me.GridTab.TabIndex = 1
        Me.GridTab.Text = ChrW(65534) & ChrW(65535) & "ru"
        Me.GridTab.UseVisualStyleBackColor = True
        '
        'ContentSplitter
        '
        Me.ContentSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentSplitter.Location = New System.Drawing.Point(3, 3)
        Me.ContentSplitter.Name = ChrW(65534) & ChrW(65535) & "nn"
        Me.ContentSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ContentSplitter.Panel1
        '
        Me.ContentSplitter.Panel1.Controls.Add(Me.CombinationGroup)
        Me.ContentSplitter.Panel1.Controls.Add(Me.SummaryGrid)
        '
        'ContentSplitter.Panel2
        '
        Me.ContentSplitter.Panel2.Controls.Add(Me.DesignSectionGrid)
        Me.ContentSplitter.Panel2.Controls.Add(Me.StatusLabel)
        Me.ContentSplitter.Size = New System.Drawing.Size(BinaryResources.GetInt(825), BinaryResources.GetInt(826))
        Me.ContentSplitter.SplitterDistance = BinaryResources.GetInt(827)
        Me.ContentSplitter.TabIndex = 4
        '
        'CombinationGroup
        '
        Me.CombinationGroup.Controls.Add(Me.OkStandardButton)
        Me.CombinationGroup.Controls.Add(Me.CancelStandButton)
        Me.CombinationGroup.Controls.Add(Me.StandardLabel)
        Me.CombinationGroup.Controls.Add(Me.CombinationLabel)
        Me.CombinationGroup.Controls.Add(Me.StandardCombo)
        Me.CombinationGroup.Controls.Add(Me.CodeComboBox2)
        Me.CombinationGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(44), BinaryResources.GetInt(390))
        Me.CombinationGroup.Name = ChrW(65534) & ChrW(65535) & "my"
        Me.CombinationGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(828), BinaryResources.GetInt(33))
        Me.CombinationGroup.TabIndex = 31
        Me.CombinationGroup.TabStop = False
        Me.CombinationGroup.Text = ChrW(65534) & ChrW(65535) & "mv"
        Me.CombinationGroup.Visible = False
        '
        'OkStandardButton
        '
        Me.OkStandardButton.Id = ChrW(65534) & ChrW(65535) & "ub"
        Me.OkStandardButton.Location = New System.Drawing.Point(BinaryResources.GetInt(829), BinaryResources.GetInt(312))
        Me.OkStandardButton.Name = ChrW(65534) & ChrW(65535) & "uc"
        Me.OkStandardButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), 23)
        Me.OkStandardButton.TabIndex = 29
        Me.OkStandardButton.Text = ChrW(65534) & ChrW(65535) & "jv"
        '
        'CancelStandButton
        '
        Me.CancelStandButton.Id = ChrW(65534) & ChrW(65535) & "ud"
        Me.CancelStandButton.Location = New System.Drawing.Point(BinaryResources.GetInt(421), BinaryResources.GetInt(312))
        Me.CancelStandButton.Name = ChrW(65534) & ChrW(65535) & "ue"
        Me.CancelStandButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), 23)
        Me.CancelStandButton.TabIndex = 28
        Me.CancelStandButton.Text = ChrW(65534) & ChrW(65535) & "ls"
        '
        'StandardLabel
        '
        Me.StandardLabel.Location = New System.Drawing.Point(3, 42)
        Me.StandardLabel.Name = ChrW(65534) & ChrW(65535) & "uf"
        Me.StandardLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(830), 19)
        Me.StandardLabel.TabIndex = 8
        Me.StandardLabel.Text = ChrW(65534) & ChrW(65535) & "na"
        Me.StandardLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'CombinationLabel
        '
        Me.CombinationLabel.Location = New System.Drawing.Point(3, 17)
        Me.CombinationLabel.Name = ChrW(65534) & ChrW(65535) & "ug"
        Me.CombinationLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(830), 19)
        Me.CombinationLabel.TabIndex = 7
        Me.CombinationLabel.Text = ChrW(65534) & ChrW(65535) & "nc"
        Me.CombinationLabel.TextAlign = CType(BinaryResources.GetInt(291), System.Drawing.ContentAlignment)
        '
        'StandardCombo
        '
        Me.StandardCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StandardCombo.Location = New System.Drawing.Point(BinaryResources.GetInt(786), 41)
        Me.StandardCombo.Name = ChrW(65534) & ChrW(65535) & "uh"
        Me.StandardCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(41), 21)
        Me.StandardCombo.TabIndex = 6
        '
        'CodeComboBox2
        '
        Me.CodeComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CodeComboBox2.Location = New System.Drawing.Point(BinaryResources.GetInt(786), 16)
        Me.CodeComboBox2.Name = ChrW(65534) & ChrW(65535) & "ui"
        Me.CodeComboBox2.Size = New System.Drawing.Size(BinaryResources.GetInt(41), 21)
        Me.CodeComboBox2.TabIndex = 5
        '
        'SummaryGrid
        '
        Me.SummaryGrid.AllowUserToAddRows = False
        Me.SummaryGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.SummaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SummaryGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodeColumn, Me.DescriptionColumn, Me.ActiveColumn, Me.MinColumn, Me.MaxColumn, Me.FactorColumn, Me.WeightColumn, Me.TotalColumn, Me.CodeColumn2, Me.WidthColumn, Me.SoilCodeColumnProperty, Me.SoilNameColumnProperty, Me.CodeColumn3, Me.StageColumnProperty, Me.NameColumn2, Me.DepthColumnProperty, Me.CaseColumn, Me.CaseCodeColumnProperty, Me.CaseNameColumnProperty, Me.CaseValueColumnProperty, Me.EnabledColumnProperty, Me.MultipleCodesColumnProperty, Me.SelectedColumnProperty, Me.SectionColumnProperty, Me.SectionNameColumnProperty, Me.SectionValueColumnProperty, Me.UserCodeColumnProperty, Me.UserNameColumnProperty, Me.UserValueColumnProperty, Me.UserEnabledColumnProperty, Me.UserDescriptionColumnProperty, Me.UserMultipleColumnProperty, Me.UserSelectedColumnProperty, Me.UserStageColumnProperty, Me.IntConstants, Me.StringLookup, Me.UserDepthColumnProperty, Me.UserCaseColumnProperty, Me.UserCaseNameColumnProperty, Me.UserCaseValueColumnProperty, Me.UserCaseDescColumnProperty, Me.UserCaseCodeColumnProperty, Me.UserCaseEnabledColumnProperty, Me.UserCaseStageColumnProperty, UserCaseSectionColumnProperty, UserCaseSelectColumnProperty, UserCaseUnitColumnProperty, UserCaseFlagColumnProperty, UserCaseTextColumnProperty, UserCaseNoteColumnProperty, UserCaseLinkColumnProperty, ActionColumnProperty})
        Me.SummaryGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SummaryGrid.Location = New System.Drawing.Point(0, 0)
        Me.SummaryGrid.MultiSelect = False
        Me.SummaryGrid.Name = ChrW(65534) & ChrW(65535) & "mf"
        Me.SummaryGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(825), BinaryResources.GetInt(827))
        Me.SummaryGrid.TabIndex = 2
        '
        'DesignSectionGrid
        '
        Me.DesignSectionGrid.AllowUserToAddRows = False
        Me.DesignSectionGrid.AllowUserToDeleteRows = False
        Me.DesignSectionGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DesignSectionGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectColumn, Me.CodeTypeColumn})
        Me.DesignSectionGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesignSectionGrid.Location = New System.Drawing.Point(0, 0)
        Me.DesignSectionGrid.Name = ChrW(65534) & ChrW(65535) & "np"
        Me.DesignSectionGrid.RowHeadersWidth = BinaryResources.GetInt(41)
        Me.DesignSectionGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(825), BinaryResources.GetInt(427))
        Me.DesignSectionGrid.TabIndex = 34
        '
        'SelectColumn
        '
        Me.SelectColumn.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.SelectColumn.HeaderText = ChrW(65534) & ChrW(65535) & "ps"
        Me.SelectColumn.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.SelectColumn.Name = ChrW(65534) & ChrW(65535) & "pr"
        Me.SelectColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SelectColumn.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        '
        'CodeTypeColumn
        '
        Me.CodeTypeColumn.HeaderText = ChrW(65534) & ChrW(65535) & "pu"
        Me.CodeTypeColumn.Name = ChrW(65534) & ChrW(65535) & "pv"
        Me.CodeTypeColumn.Width = BinaryResources.GetInt(831)
        '
        'StatusLabel
        '
        Me.StatusLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusLabel.Font = New System.Drawing.Font(ChrW(65534) & ChrW(65535) & "mw", BinaryResources.GetFloat(10), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(0, BinaryResources.GetInt(427))
        Me.StatusLabel.Name = ChrW(65534) & ChrW(65535) & "oe"
        Me.StatusLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(825), 31)
        Me.StatusLabel.TabIndex = 33
        Me.StatusLabel.Text = ChrW(65534) & ChrW(65535) & "os"
        '
        'RowPanel
        '
        Me.RowPanel.Controls.Add(Me.ToolPanel)
        Me.RowPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RowPanel.Location = New System.Drawing.Point(3, BinaryResources.GetInt(832))
        Me.RowPanel.Name = ChrW(65534) & ChrW(65535) & "nz"
        Me.RowPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(825), 51)
        Me.RowPanel.TabIndex = 3
        '
        'ToolPanel
        '
        Me.ToolPanel.Controls.Add(Me.ImportCombinationButton)
        Me.ToolPanel.Controls.Add(Me.ImportButton)
        Me.ToolPanel.Controls.Add(Me.ExtraButton)
        Me.ToolPanel.Controls.Add(Me.CancelImportButton)
        Me.ToolPanel.Controls.Add(Me.CancelStandardButton)
        Me.ToolPanel.Controls.Add(Me.AddComboButton)
        Me.ToolPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolPanel.Location = New System.Drawing.Point(0, 6)
        Me.ToolPanel.Name = ChrW(65534) & ChrW(65535) & "oa"
        Me.ToolPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(825), 45)
        Me.ToolPanel.TabIndex = 30
        '
        'ImportCombinationButton
        '
        Me.ImportCombinationButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImportCombinationButton.Id = ChrW(65534) & ChrW(65535) & "ox"
        Me.ImportCombinationButton.Location = New System.Drawing.Point(BinaryResources.GetInt(833), 0)
        Me.ImportCombinationButton.Name = ChrW(65534) & ChrW(65535) & "oy"
        Me.ImportCombinationButton.Size = New System.Drawing.Size(BinaryResources.GetInt(38), 45)
        Me.ImportCombinationButton.TabIndex = 4
        Me.ImportCombinationButton.Text = ChrW(65534) & ChrW(65535) & "oz"
        Me.ImportCombinationButton.WordWrap = True
        '
        'ImportButton
        '
        Me.ImportButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImportButton.Id = ChrW(65534) & ChrW(65535) & "pa"
        Me.ImportButton.Location = New System.Drawing.Point(BinaryResources.GetInt(834), 0)
        Me.ImportButton.Name = ChrW(65534) & ChrW(65535) & "pb"
        Me.ImportButton.Size = New System.Drawing.Size(BinaryResources.GetInt(35), 45)
        Me.ImportButton.TabIndex = 3
        Me.ImportButton.Text = ChrW(65534) & ChrW(65535) & "pc"
        Me.ImportButton.WordWrap = True
        '
        'ExtraButton
        '
        Me.ExtraButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.ExtraButton.Id = ChrW(65534) & ChrW(65535) & "pd"
        Me.ExtraButton.Location = New System.Drawing.Point(BinaryResources.GetInt(801), 0)
        Me.ExtraButton.Name = ChrW(65534) & ChrW(65535) & "pe"
        Me.ExtraButton.Size = New System.Drawing.Size(BinaryResources.GetInt(35), 45)
        Me.ExtraButton.TabIndex = 5
        Me.ExtraButton.Text = ChrW(65534) & ChrW(65535) & "pf"
        Me.ExtraButton.WordWrap = True
        '
        'CancelImportButton
        '
        Me.CancelImportButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelImportButton.Id = ChrW(65534) & ChrW(65535) & "pg"
        Me.CancelImportButton.Location = New System.Drawing.Point(BinaryResources.GetInt(41), 0)
        Me.CancelImportButton.Name = ChrW(65534) & ChrW(65535) & "ph"
        Me.CancelImportButton.Size = New System.Drawing.Size(BinaryResources.GetInt(35), 45)
        Me.CancelImportButton.TabIndex = 2
        Me.CancelImportButton.Text = ChrW(65534) & ChrW(65535) & "pi"
        Me.CancelImportButton.WordWrap = True
        '
        'CancelStandardButton
        '
        Me.CancelStandardButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelStandardButton.Id = ChrW(65534) & ChrW(65535) & "pj"
        Me.CancelStandardButton.Location = New System.Drawing.Point(BinaryResources.GetInt(45), 0)
        Me.CancelStandardButton.Name = ChrW(65534) & ChrW(65535) & "pk"
        Me.CancelStandardButton.Size = New System.Drawing.Size(BinaryResources.GetInt(45), 45)
        Me.CancelStandardButton.TabIndex = 1
        Me.CancelStandardButton.Text = ChrW(65534) & ChrW(65535) & "pl"
        Me.CancelStandardButton.WordWrap = True
        '
        'AddComboButton
        '
        Me.AddComboButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AddComboButton.Id = ChrW(65534) & ChrW(65535) & "pm"
        Me.AddComboButton.Location = New System.Drawing.Point(0, 0)
        Me.AddComboButton.Name = ChrW(65534) & ChrW(65535) & "pn"
        Me.AddComboButton.Size = New System.Drawing.Size(BinaryResources.GetInt(45), 45)
        Me.AddComboButton.TabIndex = 0
        Me.AddComboButton.Text = ChrW(65534) & ChrW(65535) & "po"
        Me.AddComboButton.WordWrap = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ActionPanel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, BinaryResources.GetInt(795))
        Me.ButtonPanel.Name = ChrW(65534) & ChrW(65535) & "oh"
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(813), 33)
        Me.ButtonPanel.TabIndex = 13
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ImportTextButton)
        Me.ActionPanel.Controls.Add(Me.AddCombinationButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ActionPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(835), 0)
        Me.ActionPanel.Name = ChrW(65534) & ChrW(65535) & "mq"
        Me.ActionPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(41), 33)
        Me.ActionPanel.TabIndex = 29
        '
        'ImportTextButton
        '
        Me.ImportTextButton.Id = ChrW(65534) & ChrW(65535) & "pp"
        Me.ImportTextButton.Location = New System.Drawing.Point(34, 3)
        Me.ImportTextButton.Name = ChrW(65534) & ChrW(65535) & "pq"
        Me.ImportTextButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), 23)
        Me.ImportTextButton.TabIndex = 28
        Me.ImportTextButton.Text = ChrW(65534) & ChrW(65535) & "jv"
        '
        'AddCombinationButton
        '
        Me.AddCombinationButton.Id = ChrW(65534) & ChrW(65535) & "pr"
        Me.AddCombinationButton.Location = New System.Drawing.Point(BinaryResources.GetInt(287), 3)
        Me.AddCombinationButton.Name = ChrW(65534) & ChrW(65535) & "ps"
        Me.AddCombinationButton.Size = New System.Drawing.Size(BinaryResources.GetInt(376), 23)
        Me.AddCombinationButton.TabIndex = 12
        Me.AddCombinationButton.Text = ChrW(65534) & ChrW(65535) & "ls"
        '
        'GridPanel
        '
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridPanel.Location = New System.Drawing.Point(0, BinaryResources.GetInt(317))
        Me.GridPanel.Name = ChrW(65534) & ChrW(65535) & "lj"
        Me.GridPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(813), 8)
        Me.GridPanel.TabIndex = 15
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ImportDialog
        '
        Me.ImportDialog.FileName = ChrW(65534) & ChrW(65535) & "pk"
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'CodeColumn
        '
        Me.CodeColumn.HeaderText = ChrW(65534) & ChrW(65535) & "pl"
        Me.CodeColumn.Name = ChrW(65534) & ChrW(65535) & "pz"
        Me.CodeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CodeColumn.Width = BinaryResources.GetInt(364)
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.FillWeight = BinaryResources.GetFloat(15)
        Me.DescriptionColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qa"
        Me.DescriptionColumn.Name = ChrW(65534) & ChrW(65535) & "qa"
        Me.DescriptionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DescriptionColumn.Width = 50
        '
        'ActiveColumn
        '
        Me.ActiveColumn.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.ActiveColumn.FillWeight = BinaryResources.GetFloat(15)
        Me.ActiveColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qb"
        Me.ActiveColumn.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.ActiveColumn.Name = ChrW(65534) & ChrW(65535) & "qc"
        Me.ActiveColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ActiveColumn.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.ActiveColumn.Width = 50
        '
        'MinColumn
        '
        Me.MinColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qd"
        Me.MinColumn.Name = ChrW(65534) & ChrW(65535) & "qe"
        Me.MinColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MinColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MinColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "qf"
        Me.MinColumn.Width = 50
        '
        'MaxColumn
        '
        Me.MaxColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qg"
        Me.MaxColumn.Name = ChrW(65534) & ChrW(65535) & "qh"
        Me.MaxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MaxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MaxColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "qi"
        Me.MaxColumn.Width = 50
        '
        'FactorColumn
        '
        Me.FactorColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qj"
        Me.FactorColumn.Name = ChrW(65534) & ChrW(65535) & "qk"
        Me.FactorColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FactorColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "ql"
        Me.FactorColumn.Width = 50
        '
        'WeightColumn
        '
        Me.WeightColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qb"
        Me.WeightColumn.Name = ChrW(65534) & ChrW(65535) & "qa"
        Me.WeightColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.WeightColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "qm"
        Me.WeightColumn.Width = 50
        '
        'TotalColumn
        '
        Me.TotalColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qn"
        Me.TotalColumn.Name = ChrW(65534) & ChrW(65535) & "qo"
        Me.TotalColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TotalColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "qp"
        Me.TotalColumn.Width = BinaryResources.GetInt(334)
        '
        'CodeColumn2
        '
        Me.CodeColumn2.HeaderText = ChrW(65534) & ChrW(65535) & "qq"
        Me.CodeColumn2.Name = ChrW(65534) & ChrW(65535) & "qr"
        Me.CodeColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CodeColumn2.ToolTipText = ChrW(65534) & ChrW(65535) & "qs"
        Me.CodeColumn2.Width = BinaryResources.GetInt(334)
        '
        'WidthColumn
        '
        Me.WidthColumn.HeaderText = ChrW(65534) & ChrW(65535) & "qt"
        Me.WidthColumn.Name = ChrW(65534) & ChrW(65535) & "qu"
        Me.WidthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.WidthColumn.ToolTipText = ChrW(65534) & ChrW(65535) & "qv"
        Me.WidthColumn.Width = BinaryResources.GetInt(334)
        '
        'SoilCodeColumnProperty
        '
        Me.SoilCodeColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "pj"
        Me.SoilCodeColumnProperty.Name = ChrW(65534) & ChrW(65535) & "qk"
        Me.SoilCodeColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SoilCodeColumnProperty.ToolTipText = ChrW(65534) & ChrW(65535) & "qw"
        Me.SoilCodeColumnProperty.Width = BinaryResources.GetInt(334)
        '
        'SoilNameColumnProperty
        '
        Me.SoilNameColumnProperty.FillWeight = BinaryResources.GetFloat(15)
        Me.SoilNameColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "qx"
        Me.SoilNameColumnProperty.Name = ChrW(65534) & ChrW(65535) & "qy"
        Me.SoilNameColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SoilNameColumnProperty.ToolTipText = ChrW(65534) & ChrW(65535) & "qz"
        Me.SoilNameColumnProperty.Width = 50
        '
        'CodeColumn3
        '
        Me.CodeColumn3.FillWeight = BinaryResources.GetFloat(15)
        Me.CodeColumn3.HeaderText = ChrW(65534) & ChrW(65535) & "ra"
        Me.CodeColumn3.Name = ChrW(65534) & ChrW(65535) & "rb"
        Me.CodeColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CodeColumn3.Width = 50
        '
        'StageColumnProperty
        '
        Me.StageColumnProperty.FillWeight = BinaryResources.GetFloat(15)
        Me.StageColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "pi"
        Me.StageColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rc"
        Me.StageColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StageColumnProperty.Width = 50
        '
        'NameColumn2
        '
        Me.NameColumn2.FillWeight = BinaryResources.GetFloat(15)
        Me.NameColumn2.HeaderText = ChrW(65534) & ChrW(65535) & "rd"
        Me.NameColumn2.Name = ChrW(65534) & ChrW(65535) & "re"
        Me.NameColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DepthColumnProperty
        '
        Me.DepthColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rf"
        Me.DepthColumnProperty.Name = ChrW(65534) & ChrW(65535) & "mg"
        Me.DepthColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DepthColumnProperty.Width = 50
        '
        'CaseColumn
        '
        Me.CaseColumn.HeaderText = ChrW(65534) & ChrW(65535) & "rg"
        Me.CaseColumn.Name = ChrW(65534) & ChrW(65535) & "rh"
        Me.CaseColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CaseColumn.Width = 50
        '
        'CaseCodeColumnProperty
        '
        Me.CaseCodeColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ri"
        Me.CaseCodeColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rj"
        Me.CaseCodeColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CaseCodeColumnProperty.Width = 50
        '
        'CaseNameColumnProperty
        '
        Me.CaseNameColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rk"
        Me.CaseNameColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rl"
        Me.CaseNameColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CaseNameColumnProperty.Width = 50
        '
        'CaseValueColumnProperty
        '
        Me.CaseValueColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rm"
        Me.CaseValueColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rn"
        Me.CaseValueColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CaseValueColumnProperty.Width = 50
        '
        'EnabledColumnProperty
        '
        Me.EnabledColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.EnabledColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ro"
        Me.EnabledColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.EnabledColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rp"
        Me.EnabledColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.EnabledColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.EnabledColumnProperty.Width = 50
        '
        'MultipleCodesColumnProperty
        '
        Me.MultipleCodesColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.MultipleCodesColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rq"
        Me.MultipleCodesColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.MultipleCodesColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rr"
        Me.MultipleCodesColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MultipleCodesColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        '
        'SelectedColumnProperty
        '
        Me.SelectedColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.SelectedColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rs"
        Me.SelectedColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.SelectedColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rt"
        Me.SelectedColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.SelectedColumnProperty.Width = 50
        '
        'SectionColumnProperty
        '
        Me.SectionColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ru"
        Me.SectionColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rv"
        Me.SectionColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionColumnProperty.Width = 50
        '
        'SectionNameColumnProperty
        '
        Me.SectionNameColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "rw"
        Me.SectionNameColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rx"
        Me.SectionNameColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionNameColumnProperty.Width = 50
        '
        'SectionValueColumnProperty
        '
        Me.SectionValueColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ry"
        Me.SectionValueColumnProperty.Name = ChrW(65534) & ChrW(65535) & "rz"
        Me.SectionValueColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionValueColumnProperty.Width = 50
        '
        'UserCodeColumnProperty
        '
        Me.UserCodeColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sa"
        Me.UserCodeColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sb"
        Me.UserCodeColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCodeColumnProperty.Width = 50
        '
        'UserNameColumnProperty
        '
        Me.UserNameColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sc"
        Me.UserNameColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sd"
        Me.UserNameColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserNameColumnProperty.Width = 50
        '
        'UserValueColumnProperty
        '
        Me.UserValueColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "se"
        Me.UserValueColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sf"
        Me.UserValueColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserValueColumnProperty.Width = 50
        '
        'UserEnabledColumnProperty
        '
        Me.UserEnabledColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserEnabledColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sg"
        Me.UserEnabledColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserEnabledColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sh"
        Me.UserEnabledColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.UserEnabledColumnProperty.Width = BinaryResources.GetInt(364)
        '
        'UserDescriptionColumnProperty
        '
        Me.UserDescriptionColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "si"
        Me.UserDescriptionColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sj"
        Me.UserDescriptionColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UserDescriptionColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserDescriptionColumnProperty.Width = 50
        '
        'UserMultipleColumnProperty
        '
        Me.UserMultipleColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserMultipleColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sk"
        Me.UserMultipleColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserMultipleColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sl"
        Me.UserMultipleColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UserMultipleColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        '
        'UserSelectedColumnProperty
        '
        Me.UserSelectedColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserSelectedColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "oy"
        Me.UserSelectedColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserSelectedColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sn"
        Me.UserSelectedColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UserSelectedColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        '
        'UserStageColumnProperty
        '
        Me.UserStageColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "so"
        Me.UserStageColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sp"
        Me.UserStageColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserStageColumnProperty.Width = 50
        '
        'IntConstants
        '
        Me.IntConstants.HeaderText = ChrW(65534) & ChrW(65535) & "sq"
        Me.IntConstants.Name = ChrW(65534) & ChrW(65535) & "sr"
        Me.IntConstants.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.IntConstants.Width = BinaryResources.GetInt(290)
        '
        'StringLookup
        '
        Me.StringLookup.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.StringLookup.HeaderText = ChrW(65534) & ChrW(65535) & "ss"
        Me.StringLookup.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        Me.StringLookup.Name = ChrW(65534) & ChrW(65535) & "st"
        Me.StringLookup.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.StringLookup.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.StringLookup.Visible = False
        '
        'UserDepthColumnProperty
        '
        Me.UserDepthColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "su"
        Me.UserDepthColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sv"
        Me.UserDepthColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserDepthColumnProperty.Visible = False
        Me.UserDepthColumnProperty.Width = 50
        '
        'UserCaseColumnProperty
        '
        Me.UserCaseColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sw"
        Me.UserCaseColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sx"
        Me.UserCaseColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseColumnProperty.Visible = False
        Me.UserCaseColumnProperty.Width = 50
        '
        'UserCaseNameColumnProperty
        '
        Me.UserCaseNameColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "sy"
        Me.UserCaseNameColumnProperty.Name = ChrW(65534) & ChrW(65535) & "sz"
        Me.UserCaseNameColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseNameColumnProperty.Visible = False
        Me.UserCaseNameColumnProperty.Width = 50
        '
        'UserCaseValueColumnProperty
        '
        Me.UserCaseValueColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ta"
        Me.UserCaseValueColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tb"
        Me.UserCaseValueColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseValueColumnProperty.Visible = False
        Me.UserCaseValueColumnProperty.Width = 50
        '
        'UserCaseDescColumnProperty
        '
        Me.UserCaseDescColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tc"
        Me.UserCaseDescColumnProperty.Name = ChrW(65534) & ChrW(65535) & "td"
        Me.UserCaseDescColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseDescColumnProperty.Visible = False
        Me.UserCaseDescColumnProperty.Width = 50
        '
        'UserCaseCodeColumnProperty
        '
        Me.UserCaseCodeColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "te"
        Me.UserCaseCodeColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tf"
        Me.UserCaseCodeColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseCodeColumnProperty.Visible = False
        Me.UserCaseCodeColumnProperty.Width = 50
        '
        'UserCaseEnabledColumnProperty
        '
        Me.UserCaseEnabledColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        Me.UserCaseEnabledColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tg"
        Me.UserCaseEnabledColumnProperty.Name = ChrW(65534) & ChrW(65535) & "th"
        Me.UserCaseEnabledColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        Me.UserCaseEnabledColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseStageColumnProperty
        '
        Me.UserCaseStageColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "ti"
        Me.UserCaseStageColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tj"
        Me.UserCaseStageColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UserCaseStageColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseSectionColumnProperty
        '
        UserCaseSectionColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tk"
        UserCaseSectionColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tl"
        UserCaseSectionColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        UserCaseSectionColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseSelectColumnProperty
        '
        UserCaseSelectColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "o"
        UserCaseSelectColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tm"
        UserCaseSelectColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'UserCaseUnitColumnProperty
        '
        UserCaseUnitColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tn"
        UserCaseUnitColumnProperty.Name = ChrW(65534) & ChrW(65535) & "to"
        UserCaseUnitColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'UserCaseFlagColumnProperty
        '
        UserCaseFlagColumnProperty.FalseValue = ChrW(65534) & ChrW(65535) & "o"
        UserCaseFlagColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tp"
        UserCaseFlagColumnProperty.IndeterminateValue = ChrW(65534) & ChrW(65535) & "o"
        UserCaseFlagColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tq"
        UserCaseFlagColumnProperty.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        UserCaseFlagColumnProperty.TrueValue = ChrW(65534) & ChrW(65535) & "a"
        UserCaseFlagColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseTextColumnProperty
        '
        UserCaseTextColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tr"
        UserCaseTextColumnProperty.Name = ChrW(65534) & ChrW(65535) & "ts"
        UserCaseTextColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        UserCaseTextColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseNoteColumnProperty
        '
        UserCaseNoteColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tt"
        UserCaseNoteColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tu"
        UserCaseNoteColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        UserCaseNoteColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'UserCaseLinkColumnProperty
        '
        UserCaseLinkColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tv"
        UserCaseLinkColumnProperty.Name = ChrW(65534) & ChrW(65535) & "tw"
        UserCaseLinkColumnProperty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        UserCaseLinkColumnProperty.Width = BinaryResources.GetInt(290)
        '
        'ActionColumnProperty
        '
        ActionColumnProperty.HeaderText = ChrW(65534) & ChrW(65535) & "tx"
        ActionColumnProperty.Name = ChrW(65534) & ChrW(65535) & "ty"
        ActionColumnProperty.Width = BinaryResources.GetInt(364)
        '
        'FRM_SoilCodeSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(813), BinaryResources.GetInt(836))
        Me.Controls.Add(Me.SummaryGroup)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MinimizeBox = False
        Me.Name = ChrW(65534) & ChrW(65535) & "tz"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ChrW(65534) & ChrW(65535) & "qb"
        Me.SummaryGroup.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.SummaryTab.ResumeLayout(False)
        CType(Me.CaseGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsGroup.ResumeLayout(False)
        Me.CaseGroupBox.ResumeLayout(False)
        CType(Me.CaseGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridTab.ResumeLayout(False)
        Me.ContentSplitter.Panel1.ResumeLayout(False)
        Me.ContentSplitter.Panel2.ResumeLayout(False)
        CType(Me.ContentSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentSplitter.ResumeLayout(False)
        Me.CombinationGroup.ResumeLayout(False)
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DesignSectionGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RowPanel.ResumeLayout(False)
        Me.ToolPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
