Partial Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_StructuralMaterials))
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.ConcreteTab = New System.Windows.Forms.TabPage()
        Me.SteelVInput = New System.Windows.Forms.TextBox()
        Me.SteelVLabel = New System.Windows.Forms.Label()
        Me.SectionGrid = New System.Windows.Forms.DataGridView()
        Me.SectionColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelGrid = New System.Windows.Forms.DataGridView()
        Me.SteelColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SteelList = New System.Windows.Forms.ListBox()
        Me.ConcreteUnitLabel = New System.Windows.Forms.Label()
        Me.SteelNameTextBox = New System.Windows.Forms.TextBox()
        Me.SteelModulusTextBox = New System.Windows.Forms.TextBox()
        Me.ConcreteSymbolLabel = New System.Windows.Forms.Label()
        Me.ConcreteHeaderLabel = New System.Windows.Forms.Label()
        Me.ConcreteFactorLabel = New System.Windows.Forms.Label()
        Me.FutValueBox = New System.Windows.Forms.TextBox()
        Me.FtValueBox = New System.Windows.Forms.TextBox()
        Me.ConcreteDensityLabel = New System.Windows.Forms.Label()
        Me.ConcretePictureBox = New System.Windows.Forms.PictureBox()
        Me.ConcreteNameLabel = New System.Windows.Forms.Label()
        Me.ConcreteStrengthLabel = New System.Windows.Forms.Label()
        Me.ConcreteCodeLabel = New System.Windows.Forms.Label()
        Me.SteelUnitWeightTextBox = New System.Windows.Forms.TextBox()
        Me.ConcreteAreaLabel = New System.Windows.Forms.Label()
        Me.ConcreteGroup = New System.Windows.Forms.GroupBox()
        Me.ConcreteDeleteButton = New System.Windows.Forms.Button()
        Me.ConcreteDefinedLabel = New System.Windows.Forms.Label()
        Me.MaterialComboBox = New System.Windows.Forms.ComboBox()
        Me.ImportSteelButton = New System.Windows.Forms.Button()
        Me.ConcreteStandardLabel = New System.Windows.Forms.Label()
        Me.StandardComboBox = New System.Windows.Forms.ComboBox()
        Me.SteelTab = New System.Windows.Forms.TabPage()
        Me.ConcVInput = New System.Windows.Forms.TextBox()
        Me.ConcVLabel = New System.Windows.Forms.Label()
        Me.SteelGroup = New System.Windows.Forms.GroupBox()
        Me.AddConcreteButton = New System.Windows.Forms.Button()
        Me.SteelDefinedLabel = New System.Windows.Forms.Label()
        Me.ConcreteGradeBox = New System.Windows.Forms.ComboBox()
        Me.ImportConcreteButton = New System.Windows.Forms.Button()
        Me.SteelStandardLabel = New System.Windows.Forms.Label()
        Me.ConcreteStandardBox = New System.Windows.Forms.ComboBox()
        Me.SteelPictureBox = New System.Windows.Forms.PictureBox()
        Me.ConcreteGrid = New System.Windows.Forms.DataGridView()
        Me.ConcreteColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConcreteColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConcreteColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConcreteColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConcreteColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConcreteList = New System.Windows.Forms.ListBox()
        Me.SteelDiameterLabel = New System.Windows.Forms.Label()
        Me.SteelHeaderLabel = New System.Windows.Forms.Label()
        Me._elasticityBox = New System.Windows.Forms.TextBox()
        Me.SteelNoteLabel = New System.Windows.Forms.Label()
        Me.ConcreteStrengthTextBox = New System.Windows.Forms.TextBox()
        Me.SteelFactorLabel = New System.Windows.Forms.Label()
        Me.FctpTextBox = New System.Windows.Forms.TextBox()
        Me.FctpLabel = New System.Windows.Forms.Label()
        Me.FctpUnitLabel = New System.Windows.Forms.Label()
        Me.FctpValueLabel = New System.Windows.Forms.Label()
        Me.CustomNameTextBox = New System.Windows.Forms.TextBox()
        Me.CustomNameLabel = New System.Windows.Forms.Label()
        Me.CustomUnitLabel = New System.Windows.Forms.Label()
        Me.ConcreteTextBox = New System.Windows.Forms.TextBox()
        Me.RebarTab = New System.Windows.Forms.TabPage()
        Me.RebarGroup = New System.Windows.Forms.GroupBox()
        Me.AddRebarSteelButton = New System.Windows.Forms.Button()
        Me.RebarSteelLabel = New System.Windows.Forms.Label()
        Me.RebarComboBox = New System.Windows.Forms.ComboBox()
        Me.ImportRebarSteelButton = New System.Windows.Forms.Button()
        Me.RebarStandardLabel = New System.Windows.Forms.Label()
        Me.ConcreteUnits = New System.Windows.Forms.ComboBox()
        Me.RebarList = New System.Windows.Forms.ListBox()
        Me.RebarUnitLabel = New System.Windows.Forms.Label()
        Me.RebarNameTextBox = New System.Windows.Forms.TextBox()
        Me.RebarFyTextBox = New System.Windows.Forms.TextBox()
        Me.FyRebarLabel = New System.Windows.Forms.Label()
        Me.RebarModulusLabel = New System.Windows.Forms.Label()
        Me.RebarPictureBox = New System.Windows.Forms.PictureBox()
        Me.EsteelLabel = New System.Windows.Forms.Label()
        Me.EsteelTextBox = New System.Windows.Forms.TextBox()
        Me.EsteelPictureBox = New System.Windows.Forms.PictureBox()
        Me.ErebarLabel = New System.Windows.Forms.Label()
        Me.ErebarUnitLabel = New System.Windows.Forms.Label()
        Me.ErebarSymbolLabel = New System.Windows.Forms.Label()
        Me.GfrpTab = New System.Windows.Forms.TabPage()
        Me.SteelPanel = New System.Windows.Forms.Panel()
        Me.SteelLabel = New System.Windows.Forms.Label()
        Me.RebarYieldLabel = New System.Windows.Forms.Label()
        Me.SteelSymbolLabel = New System.Windows.Forms.Label()
        Me.UserTextBox = New System.Windows.Forms.TextBox()
        Me.UserLabel = New System.Windows.Forms.Label()
        Me.SecondaryList = New System.Windows.Forms.ListBox()
        Me.UserNameTextBox = New System.Windows.Forms.TextBox()
        Me.ColumnTab = New System.Windows.Forms.TabPage()
        Me.FbuWoodInput = New System.Windows.Forms.TextBox()
        Me.FbuWoodLabel2 = New System.Windows.Forms.Label()
        Me.FcuWoodLabel = New System.Windows.Forms.Label()
        Me.TimberDefaultButton = New Elegant.Ui.Button()
        Me.SteelSectionLabel = New System.Windows.Forms.Label()
        Me.UserUnitLabel = New System.Windows.Forms.Label()
        Me.TimberGBox = New System.Windows.Forms.TextBox()
        Me.FvuWoodTextBox = New System.Windows.Forms.TextBox()
        Me.WoodLabel = New System.Windows.Forms.Label()
        Me.TimberUnitLabelA = New System.Windows.Forms.Label()
        Me.FtuWoodTextBox = New System.Windows.Forms.TextBox()
        Me.FtuWoodLabel = New System.Windows.Forms.Label()
        Me.FvuWoodLabel = New System.Windows.Forms.Label()
        Me.OtherList = New System.Windows.Forms.ListBox()
        Me.TimberNameBox = New System.Windows.Forms.TextBox()
        Me.FbuWoodTextBox = New System.Windows.Forms.TextBox()
        Me.FbuWoodLabel = New System.Windows.Forms.Label()
        Me.WNameLabel = New System.Windows.Forms.Label()
        Me.EwoodTextBox = New System.Windows.Forms.TextBox()
        Me.EwoodLabel = New System.Windows.Forms.Label()
        Me.EwoodUnitLabel = New System.Windows.Forms.Label()
        Me.EwoodSymbolLabel = New System.Windows.Forms.Label()
        Me.GfrpTabPage = New System.Windows.Forms.TabPage()
        Me.GfrpGroup = New System.Windows.Forms.GroupBox()
        Me.GfrpGrid = New System.Windows.Forms.DataGridView()
        Me.GfrpDescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GfrpMaterialColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GfrpEBox = New System.Windows.Forms.TextBox()
        Me.GfrpELabel = New System.Windows.Forms.Label()
        Me.GfrpMaterialLabel = New System.Windows.Forms.Label()
        Me.GfrpNameBox = New System.Windows.Forms.TextBox()
        Me.GfrpNameLabel = New System.Windows.Forms.Label()
        Me.GfrpList = New System.Windows.Forms.ListBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ApplyButton = New Elegant.Ui.Button()
        Me.AddButton = New Elegant.Ui.Button()
        Me.NewMaterialButton = New Elegant.Ui.Button()
        Me.DeleteMaterialButton = New Elegant.Ui.Button()
        Me.FrameSkin = New Elegant.Ui.FormFrameSkinner()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.RUnitLabel = New System.Windows.Forms.Label()
        Me.RValueLabel = New System.Windows.Forms.Label()
        Me.RValueInput = New System.Windows.Forms.TextBox()
        Me.MainTabs.SuspendLayout()
        Me.ConcreteTab.SuspendLayout()
        CType(Me.SectionGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SteelGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConcretePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConcreteGroup.SuspendLayout()
        Me.SteelTab.SuspendLayout()
        Me.SteelGroup.SuspendLayout()
        CType(Me.SteelPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConcreteGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RebarTab.SuspendLayout()
        Me.RebarGroup.SuspendLayout()
        CType(Me.RebarPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EsteelPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GfrpTab.SuspendLayout()
        Me.SteelPanel.SuspendLayout()
        Me.ColumnTab.SuspendLayout()
        Me.GfrpTabPage.SuspendLayout()
        Me.GfrpGroup.SuspendLayout()
        CType(Me.GfrpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.ConcreteTab)
        Me.MainTabs.Controls.Add(Me.SteelTab)
        Me.MainTabs.Controls.Add(Me.RebarTab)
        Me.MainTabs.Controls.Add(Me.GfrpTab)
        Me.MainTabs.Controls.Add(Me.ColumnTab)
        Me.MainTabs.Controls.Add(Me.GfrpTabPage)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainTabs.Location = New System.Drawing.Point(0, 0)
        Me.MainTabs.Name = "TabControlsubsto"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(2617, 1538)
        Me.MainTabs.TabIndex = 1
        '
        'ConcreteTab
        '
        Me.ConcreteTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ConcreteTab.Controls.Add(Me.SteelVInput)
        Me.ConcreteTab.Controls.Add(Me.SteelVLabel)
        Me.ConcreteTab.Controls.Add(Me.SectionGrid)
        Me.ConcreteTab.Controls.Add(Me.SteelGrid)
        Me.ConcreteTab.Controls.Add(Me.SteelList)
        Me.ConcreteTab.Controls.Add(Me.ConcreteUnitLabel)
        Me.ConcreteTab.Controls.Add(Me.SteelNameTextBox)
        Me.ConcreteTab.Controls.Add(Me.SteelModulusTextBox)
        Me.ConcreteTab.Controls.Add(Me.ConcreteSymbolLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcreteHeaderLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcreteFactorLabel)
        Me.ConcreteTab.Controls.Add(Me.FutValueBox)
        Me.ConcreteTab.Controls.Add(Me.FtValueBox)
        Me.ConcreteTab.Controls.Add(Me.ConcreteDensityLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcretePictureBox)
        Me.ConcreteTab.Controls.Add(Me.ConcreteNameLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcreteStrengthLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcreteCodeLabel)
        Me.ConcreteTab.Controls.Add(Me.SteelUnitWeightTextBox)
        Me.ConcreteTab.Controls.Add(Me.ConcreteAreaLabel)
        Me.ConcreteTab.Controls.Add(Me.ConcreteGroup)
        Me.ConcreteTab.Location = New System.Drawing.Point(4, 68)
        Me.ConcreteTab.Name = "TabPage_circular"
        Me.ConcreteTab.Size = New System.Drawing.Size(5164, 337)
        Me.ConcreteTab.TabIndex = 0
        Me.ConcreteTab.Text = "Circular Hollowed Sec[Ø ;t]"
        '
        'SteelVInput
        '
        Me.SteelVInput.Location = New System.Drawing.Point(44, 468)
        Me.SteelVInput.Name = ""
        Me.SteelVInput.Size = New System.Drawing.Size(379, 42)
        Me.SteelVInput.TabIndex = 14
        '
        'SteelVLabel
        '
        Me.SteelVLabel.Location = New System.Drawing.Point(1089, 424)
        Me.SteelVLabel.Name = ""
        Me.SteelVLabel.Size = New System.Drawing.Size(298, 25)
        Me.SteelVLabel.TabIndex = 66
        Me.SteelVLabel.Text = ""
        Me.SteelVLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SectionGrid
        '
        Me.SectionGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SectionGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SectionColumn1, Me.SectionColumn2, Me.SectionColumn3, Me.SectionColumn4})
        Me.SectionGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SectionGrid.Location = New System.Drawing.Point(333, 378)
        Me.SectionGrid.Name = "CritSlender_CircDataGridView"
        Me.SectionGrid.Size = New System.Drawing.Size(2114, 362)
        Me.SectionGrid.TabIndex = 27
        '
        'SectionColumn1
        '
        Me.SectionColumn1.FillWeight = 63.0!
        Me.SectionColumn1.HeaderText = ""
        Me.SectionColumn1.Name = ""
        Me.SectionColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionColumn1.Width = 290
        '
        'SectionColumn2
        '
        Me.SectionColumn2.FillWeight = 15.0!
        Me.SectionColumn2.HeaderText = ""
        Me.SectionColumn2.Name = ""
        Me.SectionColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionColumn2.Width = 54
        '
        'SectionColumn3
        '
        Me.SectionColumn3.FillWeight = 15.0!
        Me.SectionColumn3.HeaderText = ""
        Me.SectionColumn3.Name = ""
        Me.SectionColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SectionColumn3.Width = 54
        '
        'SectionColumn4
        '
        Me.SectionColumn4.FillWeight = 63.0!
        Me.SectionColumn4.HeaderText = ""
        Me.SectionColumn4.Name = ""
        Me.SectionColumn4.Width = 290
        '
        'SteelGrid
        '
        Me.SteelGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SteelGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SteelColumn1, Me.SteelColumn2, Me.SteelColumn3, Me.SteelColumn4})
        Me.SteelGrid.Location = New System.Drawing.Point(795, 892)
        Me.SteelGrid.Name = "Length_RectDataGridView"
        Me.SteelGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.SteelGrid.Size = New System.Drawing.Size(2101, 374)
        Me.SteelGrid.TabIndex = 0
        Me.SteelGrid.Visible = False
        '
        'SteelColumn1
        '
        Me.SteelColumn1.HeaderText = ""
        Me.SteelColumn1.Name = ""
        Me.SteelColumn1.Width = 290
        '
        'SteelColumn2
        '
        Me.SteelColumn2.HeaderText = ""
        Me.SteelColumn2.Name = ""
        Me.SteelColumn2.Width = 295
        '
        'SteelColumn3
        '
        Me.SteelColumn3.HeaderText = ""
        Me.SteelColumn3.Name = ""
        Me.SteelColumn3.Width = 295
        '
        'SteelColumn4
        '
        Me.SteelColumn4.HeaderText = ""
        Me.SteelColumn4.Name = ""
        Me.SteelColumn4.Width = 295
        '
        'SteelList
        '
        Me.SteelList.Dock = System.Windows.Forms.DockStyle.Left
        Me.SteelList.FormattingEnabled = True
        Me.SteelList.Location = New System.Drawing.Point(0, 0)
        Me.SteelList.Name = "ListBoxCircSections"
        Me.SteelList.Size = New System.Drawing.Size(333, 337)
        Me.SteelList.TabIndex = 1
        '
        'ConcreteUnitLabel
        '
        Me.ConcreteUnitLabel.AutoSize = True
        Me.ConcreteUnitLabel.Location = New System.Drawing.Point(319, 296)
        Me.ConcreteUnitLabel.Name = "Label_Column8"
        Me.ConcreteUnitLabel.Size = New System.Drawing.Size(260, 24)
        Me.ConcreteUnitLabel.TabIndex = 26
        Me.ConcreteUnitLabel.Text = "Electrodes Diameter ["
        '
        'SteelNameTextBox
        '
        Me.SteelNameTextBox.Location = New System.Drawing.Point(44, 18)
        Me.SteelNameTextBox.Name = "Textbox_diameter"
        Me.SteelNameTextBox.Size = New System.Drawing.Size(377, 42)
        Me.SteelNameTextBox.TabIndex = 0
        '
        'SteelModulusTextBox
        '
        Me.SteelModulusTextBox.Location = New System.Drawing.Point(44, 376)
        Me.SteelModulusTextBox.Name = "TextBoxRadius"
        Me.SteelModulusTextBox.Size = New System.Drawing.Size(379, 42)
        Me.SteelModulusTextBox.TabIndex = 16
        '
        'ConcreteSymbolLabel
        '
        Me.ConcreteSymbolLabel.Location = New System.Drawing.Point(297, 293)
        Me.ConcreteSymbolLabel.Name = "Label_Column9"
        Me.ConcreteSymbolLabel.Size = New System.Drawing.Size(332, 66)
        Me.ConcreteSymbolLabel.TabIndex = 25
        Me.ConcreteSymbolLabel.Text = "Ø ["
        Me.ConcreteSymbolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteHeaderLabel
        '
        Me.ConcreteHeaderLabel.Location = New System.Drawing.Point(333, 72)
        Me.ConcreteHeaderLabel.Name = "Label_Column10"
        Me.ConcreteHeaderLabel.Size = New System.Drawing.Size(364, 72)
        Me.ConcreteHeaderLabel.TabIndex = 15
        Me.ConcreteHeaderLabel.Text = "Ø" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[mm]"
        Me.ConcreteHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteFactorLabel
        '
        Me.ConcreteFactorLabel.Location = New System.Drawing.Point(1089, 405)
        Me.ConcreteFactorLabel.Name = "Label_Column11"
        Me.ConcreteFactorLabel.Size = New System.Drawing.Size(298, 25)
        Me.ConcreteFactorLabel.TabIndex = 17
        Me.ConcreteFactorLabel.Text = "K"
        Me.ConcreteFactorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FutValueBox
        '
        Me.FutValueBox.Location = New System.Drawing.Point(44, 304)
        Me.FutValueBox.Name = "TextBoxThickness"
        Me.FutValueBox.Size = New System.Drawing.Size(379, 42)
        Me.FutValueBox.TabIndex = 24
        '
        'FtValueBox
        '
        Me.FtValueBox.Location = New System.Drawing.Point(44, 75)
        Me.FtValueBox.Name = "Textbox_J"
        Me.FtValueBox.Size = New System.Drawing.Size(379, 42)
        Me.FtValueBox.TabIndex = 3
        '
        'ConcreteDensityLabel
        '
        Me.ConcreteDensityLabel.AutoSize = True
        Me.ConcreteDensityLabel.Location = New System.Drawing.Point(319, 81)
        Me.ConcreteDensityLabel.Name = "Label_Column12"
        Me.ConcreteDensityLabel.Size = New System.Drawing.Size(306, 24)
        Me.ConcreteDensityLabel.TabIndex = 18
        Me.ConcreteDensityLabel.Text = "Electrodes length ["
        '
        'ConcretePictureBox
        '
        Me.ConcretePictureBox.Image = CType(resources.GetObject("PictureBox.Image"), System.Drawing.Image)
        Me.ConcretePictureBox.Location = New System.Drawing.Point(1547, 73)
        Me.ConcretePictureBox.Name = "PictureBox"
        Me.ConcretePictureBox.Size = New System.Drawing.Size(379, 892)
        Me.ConcretePictureBox.TabIndex = 23
        Me.ConcretePictureBox.TabStop = False
        '
        'ConcreteNameLabel
        '
        Me.ConcreteNameLabel.Location = New System.Drawing.Point(359, 20)
        Me.ConcreteNameLabel.Name = "Label_Column13"
        Me.ConcreteNameLabel.Size = New System.Drawing.Size(298, 25)
        Me.ConcreteNameLabel.TabIndex = 2
        Me.ConcreteNameLabel.Text = "D"
        Me.ConcreteNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteStrengthLabel
        '
        Me.ConcreteStrengthLabel.AutoSize = True
        Me.ConcreteStrengthLabel.Location = New System.Drawing.Point(319, 364)
        Me.ConcreteStrengthLabel.Name = "Label_Column14"
        Me.ConcreteStrengthLabel.Size = New System.Drawing.Size(306, 24)
        Me.ConcreteStrengthLabel.TabIndex = 19
        Me.ConcreteStrengthLabel.Text = "Radius of gyration ["
        '
        'ConcreteCodeLabel
        '
        Me.ConcreteCodeLabel.AutoSize = True
        Me.ConcreteCodeLabel.Location = New System.Drawing.Point(319, 403)
        Me.ConcreteCodeLabel.Name = "Label_Column15"
        Me.ConcreteCodeLabel.Size = New System.Drawing.Size(260, 24)
        Me.ConcreteCodeLabel.TabIndex = 22
        Me.ConcreteCodeLabel.Text = "Electrodes section ["
        '
        'SteelUnitWeightTextBox
        '
        Me.SteelUnitWeightTextBox.Location = New System.Drawing.Point(44, 45)
        Me.SteelUnitWeightTextBox.Name = "Textbox_area"
        Me.SteelUnitWeightTextBox.Size = New System.Drawing.Size(379, 42)
        Me.SteelUnitWeightTextBox.TabIndex = 20
        '
        'ConcreteAreaLabel
        '
        Me.ConcreteAreaLabel.Location = New System.Drawing.Point(1089, 403)
        Me.ConcreteAreaLabel.Name = "Label_Column16"
        Me.ConcreteAreaLabel.Size = New System.Drawing.Size(298, 25)
        Me.ConcreteAreaLabel.TabIndex = 21
        Me.ConcreteAreaLabel.Text = "[Ay]"
        Me.ConcreteAreaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteGroup
        '
        Me.ConcreteGroup.Controls.Add(Me.ConcreteDeleteButton)
        Me.ConcreteGroup.Controls.Add(Me.ConcreteDefinedLabel)
        Me.ConcreteGroup.Controls.Add(Me.MaterialComboBox)
        Me.ConcreteGroup.Controls.Add(Me.ImportSteelButton)
        Me.ConcreteGroup.Controls.Add(Me.ConcreteStandardLabel)
        Me.ConcreteGroup.Controls.Add(Me.StandardComboBox)
        Me.ConcreteGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConcreteGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.ConcreteGroup.Location = New System.Drawing.Point(866, 0)
        Me.ConcreteGroup.Name = "GroupBox2"
        Me.ConcreteGroup.Size = New System.Drawing.Size(1361, 337)
        Me.ConcreteGroup.TabIndex = 28
        Me.ConcreteGroup.TabStop = False
        Me.ConcreteGroup.Text = "Add Section "
        '
        'ConcreteDeleteButton
        '
        Me.ConcreteDeleteButton.Location = New System.Drawing.Point(24, 846)
        Me.ConcreteDeleteButton.Name = "Button_delete"
        Me.ConcreteDeleteButton.Size = New System.Drawing.Size(875, 39)
        Me.ConcreteDeleteButton.TabIndex = 16
        Me.ConcreteDeleteButton.Text = "Delete"
        Me.ConcreteDeleteButton.UseVisualStyleBackColor = True
        '
        'ConcreteDefinedLabel
        '
        Me.ConcreteDefinedLabel.Location = New System.Drawing.Point(27, 73)
        Me.ConcreteDefinedLabel.Name = "Label_friction"
        Me.ConcreteDefinedLabel.Size = New System.Drawing.Size(427, 14)
        Me.ConcreteDefinedLabel.TabIndex = 1
        Me.ConcreteDefinedLabel.Text = "Defined Sections"
        Me.ConcreteDefinedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ConcreteDefinedLabel.Visible = False
        '
        'MaterialComboBox
        '
        Me.MaterialComboBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.MaterialComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MaterialComboBox.FormattingEnabled = True
        Me.MaterialComboBox.Location = New System.Drawing.Point(24, 461)
        Me.MaterialComboBox.Name = "ComboBoxfric"
        Me.MaterialComboBox.Size = New System.Drawing.Size(434, 67)
        Me.MaterialComboBox.TabIndex = 2
        '
        'ImportSteelButton
        '
        Me.ImportSteelButton.Location = New System.Drawing.Point(24, 1100)
        Me.ImportSteelButton.Name = "Button_add"
        Me.ImportSteelButton.Size = New System.Drawing.Size(31, 39)
        Me.ImportSteelButton.TabIndex = 15
        Me.ImportSteelButton.Text = "+"
        Me.ImportSteelButton.UseVisualStyleBackColor = True
        '
        'ConcreteStandardLabel
        '
        Me.ConcreteStandardLabel.Location = New System.Drawing.Point(26, 364)
        Me.ConcreteStandardLabel.Name = "Label_friction1"
        Me.ConcreteStandardLabel.Size = New System.Drawing.Size(427, 14)
        Me.ConcreteStandardLabel.TabIndex = 3
        Me.ConcreteStandardLabel.Text = "Friction angle"
        Me.ConcreteStandardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StandardComboBox
        '
        Me.StandardComboBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.StandardComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StandardComboBox.FormattingEnabled = True
        Me.StandardComboBox.Items.AddRange(New Object() {"Rectangle ", "Square-Add Section[-mm]", "Circular-Add Section[Ø]", "Hollowed-Add Circular Section[Ø ;t]"})
        Me.StandardComboBox.Location = New System.Drawing.Point(25, 260)
        Me.StandardComboBox.Name = "ComboBoxCirc_sections"
        Me.StandardComboBox.Size = New System.Drawing.Size(434, 67)
        Me.StandardComboBox.TabIndex = 0
        Me.StandardComboBox.Visible = False
        '
        'SteelTab
        '
        Me.SteelTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SteelTab.Controls.Add(Me.ConcVInput)
        Me.SteelTab.Controls.Add(Me.ConcVLabel)
        Me.SteelTab.Controls.Add(Me.SteelGroup)
        Me.SteelTab.Controls.Add(Me.SteelPictureBox)
        Me.SteelTab.Controls.Add(Me.ConcreteGrid)
        Me.SteelTab.Controls.Add(Me.ConcreteList)
        Me.SteelTab.Controls.Add(Me.SteelDiameterLabel)
        Me.SteelTab.Controls.Add(Me.SteelHeaderLabel)
        Me.SteelTab.Controls.Add(Me._elasticityBox)
        Me.SteelTab.Controls.Add(Me.SteelNoteLabel)
        Me.SteelTab.Controls.Add(Me.ConcreteStrengthTextBox)
        Me.SteelTab.Controls.Add(Me.SteelFactorLabel)
        Me.SteelTab.Controls.Add(Me.FctpTextBox)
        Me.SteelTab.Controls.Add(Me.FctpLabel)
        Me.SteelTab.Controls.Add(Me.FctpUnitLabel)
        Me.SteelTab.Controls.Add(Me.FctpValueLabel)
        Me.SteelTab.Controls.Add(Me.CustomNameTextBox)
        Me.SteelTab.Controls.Add(Me.CustomNameLabel)
        Me.SteelTab.Controls.Add(Me.CustomUnitLabel)
        Me.SteelTab.Controls.Add(Me.ConcreteTextBox)
        Me.SteelTab.Location = New System.Drawing.Point(4, 68)
        Me.SteelTab.Name = "TabPage_Rectangular"
        Me.SteelTab.Size = New System.Drawing.Size(5164, 337)
        Me.SteelTab.TabIndex = 1
        Me.SteelTab.Text = "Rectangular section[-; t]"
        '
        'ConcVInput
        '
        Me.ConcVInput.Location = New System.Drawing.Point(44, 307)
        Me.ConcVInput.Name = "txtAx"
        Me.ConcVInput.Size = New System.Drawing.Size(379, 42)
        Me.ConcVInput.TabIndex = 333
        '
        'ConcVLabel
        '
        Me.ConcVLabel.Location = New System.Drawing.Point(1089, 358)
        Me.ConcVLabel.Name = "Label44"
        Me.ConcVLabel.Size = New System.Drawing.Size(298, 25)
        Me.ConcVLabel.TabIndex = 331
        Me.ConcVLabel.Text = "Ax[cm2]"
        Me.ConcVLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SteelGroup
        '
        Me.SteelGroup.Controls.Add(Me.AddConcreteButton)
        Me.SteelGroup.Controls.Add(Me.SteelDefinedLabel)
        Me.SteelGroup.Controls.Add(Me.ConcreteGradeBox)
        Me.SteelGroup.Controls.Add(Me.ImportConcreteButton)
        Me.SteelGroup.Controls.Add(Me.SteelStandardLabel)
        Me.SteelGroup.Controls.Add(Me.ConcreteStandardBox)
        Me.SteelGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.SteelGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.SteelGroup.Location = New System.Drawing.Point(866, 0)
        Me.SteelGroup.Name = "GroupBoxCircSect"
        Me.SteelGroup.Size = New System.Drawing.Size(1361, 337)
        Me.SteelGroup.TabIndex = 295
        Me.SteelGroup.TabStop = False
        Me.SteelGroup.Text = "Add Section "
        '
        'AddConcreteButton
        '
        Me.AddConcreteButton.Location = New System.Drawing.Point(21, 308)
        Me.AddConcreteButton.Name = "Btn_delete"
        Me.AddConcreteButton.Size = New System.Drawing.Size(303, 39)
        Me.AddConcreteButton.TabIndex = 16
        Me.AddConcreteButton.Text = "Delete"
        Me.AddConcreteButton.UseVisualStyleBackColor = True
        '
        'SteelDefinedLabel
        '
        Me.SteelDefinedLabel.Location = New System.Drawing.Point(23, 27)
        Me.SteelDefinedLabel.Name = "Label_friction2"
        Me.SteelDefinedLabel.Size = New System.Drawing.Size(427, 14)
        Me.SteelDefinedLabel.TabIndex = 1
        Me.SteelDefinedLabel.Text = "Defined Sections"
        Me.SteelDefinedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConcreteGradeBox
        '
        Me.ConcreteGradeBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ConcreteGradeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConcreteGradeBox.FormattingEnabled = True
        Me.ConcreteGradeBox.Location = New System.Drawing.Point(20, 359)
        Me.ConcreteGradeBox.Name = "ComboBoxRectfric"
        Me.ConcreteGradeBox.Size = New System.Drawing.Size(434, 67)
        Me.ConcreteGradeBox.TabIndex = 2
        '
        'ImportConcreteButton
        '
        Me.ImportConcreteButton.Location = New System.Drawing.Point(20, 30)
        Me.ImportConcreteButton.Name = "BtnAddRect"
        Me.ImportConcreteButton.Size = New System.Drawing.Size(31, 39)
        Me.ImportConcreteButton.TabIndex = 15
        Me.ImportConcreteButton.Text = "+"
        Me.ImportConcreteButton.UseVisualStyleBackColor = True
        '
        'SteelStandardLabel
        '
        Me.SteelStandardLabel.Location = New System.Drawing.Point(22, 312)
        Me.SteelStandardLabel.Name = "Label_friction3"
        Me.SteelStandardLabel.Size = New System.Drawing.Size(427, 14)
        Me.SteelStandardLabel.TabIndex = 3
        Me.SteelStandardLabel.Text = "Friction angle"
        Me.SteelStandardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConcreteStandardBox
        '
        Me.ConcreteStandardBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ConcreteStandardBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConcreteStandardBox.FormattingEnabled = True
        Me.ConcreteStandardBox.Items.AddRange(New Object() {"Rectangle ", "Square-Add Section[-mm]", "Circular-Add Section[Ø]", "Hollowed-Add Circular Section[Ø ;t]", "", ""})
        Me.ConcreteStandardBox.Location = New System.Drawing.Point(21, 79)
        Me.ConcreteStandardBox.Name = "ComboBoxRectSection"
        Me.ConcreteStandardBox.Size = New System.Drawing.Size(434, 67)
        Me.ConcreteStandardBox.TabIndex = 0
        '
        'SteelPictureBox
        '
        Me.SteelPictureBox.Image = CType(resources.GetObject("PictureBox_Rect.Image"), System.Drawing.Image)
        Me.SteelPictureBox.Location = New System.Drawing.Point(1547, 309)
        Me.SteelPictureBox.Name = "PictureBox_Rect"
        Me.SteelPictureBox.Size = New System.Drawing.Size(379, 892)
        Me.SteelPictureBox.TabIndex = 26
        Me.SteelPictureBox.TabStop = False
        '
        'ConcreteGrid
        '
        Me.ConcreteGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ConcreteGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ConcreteColumn1, Me.ConcreteColumn2, Me.ConcreteColumn3, Me.ConcreteColumn4, Me.ConcreteColumn5})
        Me.ConcreteGrid.Location = New System.Drawing.Point(2102, 892)
        Me.ConcreteGrid.Name = "CritSlender_RectDataGridView"
        Me.ConcreteGrid.Size = New System.Drawing.Size(2101, 376)
        Me.ConcreteGrid.TabIndex = 0
        Me.ConcreteGrid.Visible = False
        '
        'ConcreteColumn1
        '
        Me.ConcreteColumn1.HeaderText = ""
        Me.ConcreteColumn1.Name = ""
        Me.ConcreteColumn1.Width = 295
        '
        'ConcreteColumn2
        '
        Me.ConcreteColumn2.HeaderText = ""
        Me.ConcreteColumn2.Name = ""
        Me.ConcreteColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ConcreteColumn2.ToolTipText = ""
        Me.ConcreteColumn2.Width = 290
        '
        'ConcreteColumn3
        '
        Me.ConcreteColumn3.HeaderText = ""
        Me.ConcreteColumn3.Name = ""
        Me.ConcreteColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ConcreteColumn3.ToolTipText = ""
        Me.ConcreteColumn3.Width = 290
        '
        'ConcreteColumn4
        '
        Me.ConcreteColumn4.HeaderText = ""
        Me.ConcreteColumn4.Name = ""
        Me.ConcreteColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ConcreteColumn4.ToolTipText = ""
        Me.ConcreteColumn4.Width = 290
        '
        'ConcreteColumn5
        '
        Me.ConcreteColumn5.HeaderText = ""
        Me.ConcreteColumn5.Name = ""
        Me.ConcreteColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ConcreteColumn5.ToolTipText = ""
        Me.ConcreteColumn5.Width = 290
        '
        'ConcreteList
        '
        Me.ConcreteList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConcreteList.FormattingEnabled = True
        Me.ConcreteList.Location = New System.Drawing.Point(0, 0)
        Me.ConcreteList.Name = "ListBoxRect"
        Me.ConcreteList.Size = New System.Drawing.Size(333, 337)
        Me.ConcreteList.TabIndex = 1
        '
        'SteelDiameterLabel
        '
        Me.SteelDiameterLabel.AutoSize = True
        Me.SteelDiameterLabel.Location = New System.Drawing.Point(319, 371)
        Me.SteelDiameterLabel.Name = "Label24"
        Me.SteelDiameterLabel.Size = New System.Drawing.Size(256, 24)
        Me.SteelDiameterLabel.TabIndex = 25
        Me.SteelDiameterLabel.Text = "b"
        '
        'SteelHeaderLabel
        '
        Me.SteelHeaderLabel.Location = New System.Drawing.Point(1086, 76)
        Me.SteelHeaderLabel.Name = "Label_column38"
        Me.SteelHeaderLabel.Size = New System.Drawing.Size(331, 72)
        Me.SteelHeaderLabel.TabIndex = 15
        Me.SteelHeaderLabel.Text = "[mm]"
        Me.SteelHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_elasticityBox
        '
        Me._elasticityBox.Location = New System.Drawing.Point(44, 294)
        Me._elasticityBox.Name = "Textbox_width"
        Me._elasticityBox.Size = New System.Drawing.Size(379, 42)
        Me._elasticityBox.TabIndex = 16
        '
        'SteelNoteLabel
        '
        Me.SteelNoteLabel.Location = New System.Drawing.Point(297, 892)
        Me.SteelNoteLabel.Name = ""
        Me.SteelNoteLabel.Size = New System.Drawing.Size(312, 79)
        Me.SteelNoteLabel.TabIndex = 24
        Me.SteelNoteLabel.Text = ""
        Me.SteelNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteStrengthTextBox
        '
        Me.ConcreteStrengthTextBox.Location = New System.Drawing.Point(44, 78)
        Me.ConcreteStrengthTextBox.Name = ""
        Me.ConcreteStrengthTextBox.Size = New System.Drawing.Size(379, 42)
        Me.ConcreteStrengthTextBox.TabIndex = 3
        '
        'SteelFactorLabel
        '
        Me.SteelFactorLabel.Location = New System.Drawing.Point(396, 288)
        Me.SteelFactorLabel.Name = "Label27"
        Me.SteelFactorLabel.Size = New System.Drawing.Size(285, 27)
        Me.SteelFactorLabel.TabIndex = 17
        Me.SteelFactorLabel.Text = "t"
        Me.SteelFactorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FctpTextBox
        '
        Me.FctpTextBox.Location = New System.Drawing.Point(44, 360)
        Me.FctpTextBox.Name = ""
        Me.FctpTextBox.Size = New System.Drawing.Size(379, 42)
        Me.FctpTextBox.TabIndex = 23
        '
        'FctpLabel
        '
        Me.FctpLabel.Location = New System.Drawing.Point(1089, 23)
        Me.FctpLabel.Name = ""
        Me.FctpLabel.Size = New System.Drawing.Size(298, 25)
        Me.FctpLabel.TabIndex = 2
        Me.FctpLabel.Text = ""
        Me.FctpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FctpUnitLabel
        '
        Me.FctpUnitLabel.AutoSize = True
        Me.FctpUnitLabel.Location = New System.Drawing.Point(891, 82)
        Me.FctpUnitLabel.Name = "Label28"
        Me.FctpUnitLabel.Size = New System.Drawing.Size(260, 24)
        Me.FctpUnitLabel.TabIndex = 18
        Me.FctpUnitLabel.Text = "Electrodes length ["
        '
        'FctpValueLabel
        '
        Me.FctpValueLabel.AutoSize = True
        Me.FctpValueLabel.Location = New System.Drawing.Point(891, 305)
        Me.FctpValueLabel.Name = "Label30"
        Me.FctpValueLabel.Size = New System.Drawing.Size(260, 24)
        Me.FctpValueLabel.TabIndex = 22
        Me.FctpValueLabel.Text = "Shear Area section ["
        '
        'CustomNameTextBox
        '
        Me.CustomNameTextBox.Location = New System.Drawing.Point(44, 18)
        Me.CustomNameTextBox.Name = "Textbox_Jw"
        Me.CustomNameTextBox.Size = New System.Drawing.Size(377, 42)
        Me.CustomNameTextBox.TabIndex = 0
        '
        'CustomNameLabel
        '
        Me.CustomNameLabel.AutoSize = True
        Me.CustomNameLabel.Location = New System.Drawing.Point(891, 288)
        Me.CustomNameLabel.Name = "Label29"
        Me.CustomNameLabel.Size = New System.Drawing.Size(260, 24)
        Me.CustomNameLabel.TabIndex = 19
        Me.CustomNameLabel.Text = "Radius of gyration ["
        '
        'CustomUnitLabel
        '
        Me.CustomUnitLabel.Location = New System.Drawing.Point(286, 359)
        Me.CustomUnitLabel.Name = ""
        Me.CustomUnitLabel.Size = New System.Drawing.Size(359, 14)
        Me.CustomUnitLabel.TabIndex = 21
        Me.CustomUnitLabel.Text = ""
        Me.CustomUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConcreteTextBox
        '
        Me.ConcreteTextBox.Location = New System.Drawing.Point(44, 350)
        Me.ConcreteTextBox.Name = "Textbox_Ay"
        Me.ConcreteTextBox.Size = New System.Drawing.Size(379, 42)
        Me.ConcreteTextBox.TabIndex = 20
        '
        'RebarTab
        '
        Me.RebarTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.RebarTab.Controls.Add(Me.RValueInput)
        Me.RebarTab.Controls.Add(Me.RValueLabel)
        Me.RebarTab.Controls.Add(Me.RUnitLabel)
        Me.RebarTab.Controls.Add(Me.RebarGroup)
        Me.RebarTab.Controls.Add(Me.RebarList)
        Me.RebarTab.Controls.Add(Me.RebarUnitLabel)
        Me.RebarTab.Controls.Add(Me.RebarNameTextBox)
        Me.RebarTab.Controls.Add(Me.RebarFyTextBox)
        Me.RebarTab.Controls.Add(Me.FyRebarLabel)
        Me.RebarTab.Controls.Add(Me.RebarModulusLabel)
        Me.RebarTab.Controls.Add(Me.RebarPictureBox)
        Me.RebarTab.Controls.Add(Me.EsteelLabel)
        Me.RebarTab.Controls.Add(Me.EsteelTextBox)
        Me.RebarTab.Controls.Add(Me.EsteelPictureBox)
        Me.RebarTab.Controls.Add(Me.ErebarLabel)
        Me.RebarTab.Controls.Add(Me.ErebarUnitLabel)
        Me.RebarTab.Controls.Add(Me.ErebarSymbolLabel)
        Me.RebarTab.Location = New System.Drawing.Point(4, 68)
        Me.RebarTab.Name = "TabPage_Custom"
        Me.RebarTab.Size = New System.Drawing.Size(5164, 337)
        Me.RebarTab.TabIndex = 2
        Me.RebarTab.Text = "User Defined Section"
        '
        'RebarGroup
        '
        Me.RebarGroup.Controls.Add(Me.AddRebarSteelButton)
        Me.RebarGroup.Controls.Add(Me.RebarSteelLabel)
        Me.RebarGroup.Controls.Add(Me.RebarComboBox)
        Me.RebarGroup.Controls.Add(Me.ImportRebarSteelButton)
        Me.RebarGroup.Controls.Add(Me.RebarStandardLabel)
        Me.RebarGroup.Controls.Add(Me.ConcreteUnits)
        Me.RebarGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.RebarGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.RebarGroup.Location = New System.Drawing.Point(866, 0)
        Me.RebarGroup.Name = "groupBoxcustomSectoionAxis"
        Me.RebarGroup.Size = New System.Drawing.Size(1361, 337)
        Me.RebarGroup.TabIndex = 295
        Me.RebarGroup.TabStop = False
        Me.RebarGroup.Text = "Add Section "
        '
        'AddRebarSteelButton
        '
        Me.AddRebarSteelButton.Location = New System.Drawing.Point(21, 1374)
        Me.AddRebarSteelButton.Name = "btnDeleteCustomSection"
        Me.AddRebarSteelButton.Size = New System.Drawing.Size(303, 39)
        Me.AddRebarSteelButton.TabIndex = 16
        Me.AddRebarSteelButton.Text = "Delete"
        Me.AddRebarSteelButton.UseVisualStyleBackColor = True
        '
        'RebarSteelLabel
        '
        Me.RebarSteelLabel.Location = New System.Drawing.Point(24, 27)
        Me.RebarSteelLabel.Name = ""
        Me.RebarSteelLabel.Size = New System.Drawing.Size(427, 14)
        Me.RebarSteelLabel.TabIndex = 1
        Me.RebarSteelLabel.Text = ""
        Me.RebarSteelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RebarComboBox
        '
        Me.RebarComboBox.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.RebarComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RebarComboBox.FormattingEnabled = True
        Me.RebarComboBox.Location = New System.Drawing.Point(21, 359)
        Me.RebarComboBox.Name = ""
        Me.RebarComboBox.Size = New System.Drawing.Size(434, 67)
        Me.RebarComboBox.TabIndex = 2
        '
        'ImportRebarSteelButton
        '
        Me.ImportRebarSteelButton.Location = New System.Drawing.Point(21, 30)
        Me.ImportRebarSteelButton.Name = "Btnrenameobject"
        Me.ImportRebarSteelButton.Size = New System.Drawing.Size(31, 39)
        Me.ImportRebarSteelButton.TabIndex = 15
        Me.ImportRebarSteelButton.Text = "Rename"
        Me.ImportRebarSteelButton.UseVisualStyleBackColor = True
        '
        'RebarStandardLabel
        '
        Me.RebarStandardLabel.Location = New System.Drawing.Point(23, 312)
        Me.RebarStandardLabel.Name = ""
        Me.RebarStandardLabel.Size = New System.Drawing.Size(427, 14)
        Me.RebarStandardLabel.TabIndex = 3
        Me.RebarStandardLabel.Text = ""
        Me.RebarStandardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConcreteUnits
        '
        Me.ConcreteUnits.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ConcreteUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConcreteUnits.FormattingEnabled = True
        Me.ConcreteUnits.Items.AddRange(New Object() {"", "", "", "", "", ""})
        Me.ConcreteUnits.Location = New System.Drawing.Point(22, 79)
        Me.ConcreteUnits.Name = ""
        Me.ConcreteUnits.Size = New System.Drawing.Size(434, 67)
        Me.ConcreteUnits.TabIndex = 0
        '
        'RebarList
        '
        Me.RebarList.Dock = System.Windows.Forms.DockStyle.Left
        Me.RebarList.FormattingEnabled = True
        Me.RebarList.Location = New System.Drawing.Point(0, 0)
        Me.RebarList.Name = "Listboxuser_def"
        Me.RebarList.Size = New System.Drawing.Size(333, 337)
        Me.RebarList.TabIndex = 1
        '
        'RebarUnitLabel
        '
        Me.RebarUnitLabel.AutoSize = True
        Me.RebarUnitLabel.Location = New System.Drawing.Point(325, 44)
        Me.RebarUnitLabel.Name = ""
        Me.RebarUnitLabel.Size = New System.Drawing.Size(362, 24)
        Me.RebarUnitLabel.TabIndex = 23
        Me.RebarUnitLabel.Text = ""
        '
        'RebarNameTextBox
        '
        Me.RebarNameTextBox.Location = New System.Drawing.Point(397, 19)
        Me.RebarNameTextBox.Name = ""
        Me.RebarNameTextBox.Size = New System.Drawing.Size(287, 42)
        Me.RebarNameTextBox.TabIndex = 0
        '
        'RebarFyTextBox
        '
        Me.RebarFyTextBox.Location = New System.Drawing.Point(397, 79)
        Me.RebarFyTextBox.Name = ""
        Me.RebarFyTextBox.Size = New System.Drawing.Size(379, 42)
        Me.RebarFyTextBox.TabIndex = 3
        '
        'FyRebarLabel
        '
        Me.FyRebarLabel.AutoSize = True
        Me.FyRebarLabel.Location = New System.Drawing.Point(297, 377)
        Me.FyRebarLabel.Name = ""
        Me.FyRebarLabel.Size = New System.Drawing.Size(360, 24)
        Me.FyRebarLabel.TabIndex = 22
        Me.FyRebarLabel.Text = ""
        '
        'RebarModulusLabel
        '
        Me.RebarModulusLabel.Location = New System.Drawing.Point(396, 79)
        Me.RebarModulusLabel.Name = ""
        Me.RebarModulusLabel.Size = New System.Drawing.Size(45, 66)
        Me.RebarModulusLabel.TabIndex = 15
        Me.RebarModulusLabel.Text = ""
        Me.RebarModulusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RebarPictureBox
        '
        Me.RebarPictureBox.Image = CType(resources.GetObject(""), System.Drawing.Image)
        Me.RebarPictureBox.Location = New System.Drawing.Point(314, 1520)
        Me.RebarPictureBox.Name = ""
        Me.RebarPictureBox.Size = New System.Drawing.Size(433, 256)
        Me.RebarPictureBox.TabIndex = 21
        Me.RebarPictureBox.TabStop = False
        '
        'EsteelLabel
        '
        Me.EsteelLabel.Location = New System.Drawing.Point(389, 19)
        Me.EsteelLabel.Name = ""
        Me.EsteelLabel.Size = New System.Drawing.Size(448, 66)
        Me.EsteelLabel.TabIndex = 2
        Me.EsteelLabel.Text = ""
        Me.EsteelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EsteelTextBox
        '
        Me.EsteelTextBox.Location = New System.Drawing.Point(397, 290)
        Me.EsteelTextBox.Name = ""
        Me.EsteelTextBox.Size = New System.Drawing.Size(379, 42)
        Me.EsteelTextBox.TabIndex = 16
        '
        'EsteelPictureBox
        '
        Me.EsteelPictureBox.Image = CType(resources.GetObject(""), System.Drawing.Image)
        Me.EsteelPictureBox.Location = New System.Drawing.Point(396, 433)
        Me.EsteelPictureBox.Name = ""
        Me.EsteelPictureBox.Size = New System.Drawing.Size(882, 1089)
        Me.EsteelPictureBox.TabIndex = 20
        Me.EsteelPictureBox.TabStop = False
        '
        'ErebarLabel
        '
        Me.ErebarLabel.Location = New System.Drawing.Point(396, 290)
        Me.ErebarLabel.Name = ""
        Me.ErebarLabel.Size = New System.Drawing.Size(45, 28)
        Me.ErebarLabel.TabIndex = 17
        Me.ErebarLabel.Text = ""
        Me.ErebarLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ErebarUnitLabel
        '
        Me.ErebarUnitLabel.AutoSize = True
        Me.ErebarUnitLabel.Location = New System.Drawing.Point(1535, 256)
        Me.ErebarUnitLabel.Name = ""
        Me.ErebarUnitLabel.Size = New System.Drawing.Size(306, 24)
        Me.ErebarUnitLabel.TabIndex = 18
        Me.ErebarUnitLabel.Text = ""
        '
        'ErebarSymbolLabel
        '
        Me.ErebarSymbolLabel.AutoSize = True
        Me.ErebarSymbolLabel.Location = New System.Drawing.Point(1535, 291)
        Me.ErebarSymbolLabel.Name = ""
        Me.ErebarSymbolLabel.Size = New System.Drawing.Size(306, 24)
        Me.ErebarSymbolLabel.TabIndex = 19
        Me.ErebarSymbolLabel.Text = ""
        '
        'GfrpTab
        '
        Me.GfrpTab.Controls.Add(Me.SteelPanel)
        Me.GfrpTab.Location = New System.Drawing.Point(4, 68)
        Me.GfrpTab.Name = "TabPage_DefinedSections"
        Me.GfrpTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GfrpTab.Size = New System.Drawing.Size(3311, 337)
        Me.GfrpTab.TabIndex = 3
        Me.GfrpTab.Text = "Defined Sections"
        Me.GfrpTab.UseVisualStyleBackColor = True
        '
        'SteelPanel
        '
        Me.SteelPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SteelPanel.Controls.Add(Me.SteelLabel)
        Me.SteelPanel.Controls.Add(Me.RebarYieldLabel)
        Me.SteelPanel.Controls.Add(Me.SteelSymbolLabel)
        Me.SteelPanel.Controls.Add(Me.UserTextBox)
        Me.SteelPanel.Controls.Add(Me.UserLabel)
        Me.SteelPanel.Controls.Add(Me.SecondaryList)
        Me.SteelPanel.Controls.Add(Me.UserNameTextBox)
        Me.SteelPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SteelPanel.Location = New System.Drawing.Point(3, 3)
        Me.SteelPanel.Name = ""
        Me.SteelPanel.Size = New System.Drawing.Size(4610, 1085)
        Me.SteelPanel.TabIndex = 74
        '
        'SteelLabel
        '
        Me.SteelLabel.Location = New System.Drawing.Point(396, 786)
        Me.SteelLabel.Name = ""
        Me.SteelLabel.Size = New System.Drawing.Size(1090, 288)
        Me.SteelLabel.TabIndex = 20
        Me.SteelLabel.Text = ""
        '
        'RebarYieldLabel
        '
        Me.RebarYieldLabel.AutoSize = True
        Me.RebarYieldLabel.Location = New System.Drawing.Point(1533, 82)
        Me.RebarYieldLabel.Name = ""
        Me.RebarYieldLabel.Size = New System.Drawing.Size(260, 24)
        Me.RebarYieldLabel.TabIndex = 19
        Me.RebarYieldLabel.Text = ""
        '
        'SteelSymbolLabel
        '
        Me.SteelSymbolLabel.Location = New System.Drawing.Point(396, 80)
        Me.SteelSymbolLabel.Name = ""
        Me.SteelSymbolLabel.Size = New System.Drawing.Size(285, 42)
        Me.SteelSymbolLabel.TabIndex = 17
        Me.SteelSymbolLabel.Text = ""
        Me.SteelSymbolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UserTextBox
        '
        Me.UserTextBox.Location = New System.Drawing.Point(44, 78)
        Me.UserTextBox.Name = ""
        Me.UserTextBox.Size = New System.Drawing.Size(379, 42)
        Me.UserTextBox.TabIndex = 16
        '
        'UserLabel
        '
        Me.UserLabel.Location = New System.Drawing.Point(396, 18)
        Me.UserLabel.Name = ""
        Me.UserLabel.Size = New System.Drawing.Size(285, 66)
        Me.UserLabel.TabIndex = 2
        Me.UserLabel.Text = ""
        Me.UserLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SecondaryList
        '
        Me.SecondaryList.Dock = System.Windows.Forms.DockStyle.Left
        Me.SecondaryList.FormattingEnabled = True
        Me.SecondaryList.Location = New System.Drawing.Point(0, 0)
        Me.SecondaryList.Name = ""
        Me.SecondaryList.Size = New System.Drawing.Size(333, 1085)
        Me.SecondaryList.TabIndex = 1
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Location = New System.Drawing.Point(44, 18)
        Me.UserNameTextBox.Name = ""
        Me.UserNameTextBox.Size = New System.Drawing.Size(287, 42)
        Me.UserNameTextBox.TabIndex = 0
        '
        'ColumnTab
        '
        Me.ColumnTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ColumnTab.Controls.Add(Me.FbuWoodInput)
        Me.ColumnTab.Controls.Add(Me.FbuWoodLabel2)
        Me.ColumnTab.Controls.Add(Me.FcuWoodLabel)
        Me.ColumnTab.Controls.Add(Me.TimberDefaultButton)
        Me.ColumnTab.Controls.Add(Me.SteelSectionLabel)
        Me.ColumnTab.Controls.Add(Me.UserUnitLabel)
        Me.ColumnTab.Controls.Add(Me.TimberGBox)
        Me.ColumnTab.Controls.Add(Me.FvuWoodTextBox)
        Me.ColumnTab.Controls.Add(Me.WoodLabel)
        Me.ColumnTab.Controls.Add(Me.TimberUnitLabelA)
        Me.ColumnTab.Controls.Add(Me.FtuWoodTextBox)
        Me.ColumnTab.Controls.Add(Me.FtuWoodLabel)
        Me.ColumnTab.Controls.Add(Me.FvuWoodLabel)
        Me.ColumnTab.Controls.Add(Me.OtherList)
        Me.ColumnTab.Controls.Add(Me.TimberNameBox)
        Me.ColumnTab.Controls.Add(Me.FbuWoodTextBox)
        Me.ColumnTab.Controls.Add(Me.FbuWoodLabel)
        Me.ColumnTab.Controls.Add(Me.WNameLabel)
        Me.ColumnTab.Controls.Add(Me.EwoodTextBox)
        Me.ColumnTab.Controls.Add(Me.EwoodLabel)
        Me.ColumnTab.Controls.Add(Me.EwoodUnitLabel)
        Me.ColumnTab.Controls.Add(Me.EwoodSymbolLabel)
        Me.ColumnTab.Location = New System.Drawing.Point(4, 68)
        Me.ColumnTab.Name = "TabPage_OutsourceSecProp"
        Me.ColumnTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ColumnTab.Size = New System.Drawing.Size(3311, 337)
        Me.ColumnTab.TabIndex = 4
        Me.ColumnTab.Text = "Section from exe"
        '
        'FbuWoodInput
        '
        Me.FbuWoodInput.Location = New System.Drawing.Point(1538, 332)
        Me.FbuWoodInput.Name = ""
        Me.FbuWoodInput.Size = New System.Drawing.Size(379, 42)
        Me.FbuWoodInput.TabIndex = 259
        '
        'FbuWoodLabel2
        '
        Me.FbuWoodLabel2.Location = New System.Drawing.Point(829, 291)
        Me.FbuWoodLabel2.Name = ""
        Me.FbuWoodLabel2.Size = New System.Drawing.Size(895, 75)
        Me.FbuWoodLabel2.TabIndex = 260
        Me.FbuWoodLabel2.Text = ""
        Me.FbuWoodLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FcuWoodLabel
        '
        Me.FcuWoodLabel.AutoSize = True
        Me.FcuWoodLabel.Location = New System.Drawing.Point(885, 331)
        Me.FcuWoodLabel.Name = ""
        Me.FcuWoodLabel.Size = New System.Drawing.Size(306, 24)
        Me.FcuWoodLabel.TabIndex = 173
        Me.FcuWoodLabel.Text = ""
        '
        'TimberDefaultButton
        '
        Me.TimberDefaultButton.Id = "SectionPropertyAddCustomLabel"
        Me.TimberDefaultButton.Location = New System.Drawing.Point(3280, 350)
        Me.TimberDefaultButton.Name = "LblUnDefCustom"
        Me.TimberDefaultButton.Size = New System.Drawing.Size(313, 334)
        Me.TimberDefaultButton.TabIndex = 258
        Me.TimberDefaultButton.Text = "Import Custom Sections"
        Me.TimberDefaultButton.WordWrap = True
        '
        'SteelSectionLabel
        '
        Me.SteelSectionLabel.AutoSize = True
        Me.SteelSectionLabel.Location = New System.Drawing.Point(885, 299)
        Me.SteelSectionLabel.Name = "Label9"
        Me.SteelSectionLabel.Size = New System.Drawing.Size(260, 24)
        Me.SteelSectionLabel.TabIndex = 72
        Me.SteelSectionLabel.Text = "Electrodes Diameter ["
        '
        'UserUnitLabel
        '
        Me.UserUnitLabel.Location = New System.Drawing.Point(62, 299)
        Me.UserUnitLabel.Name = "Label20"
        Me.UserUnitLabel.Size = New System.Drawing.Size(298, 25)
        Me.UserUnitLabel.TabIndex = 71
        Me.UserUnitLabel.Text = "Name"
        Me.UserUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimberGBox
        '
        Me.TimberGBox.Location = New System.Drawing.Point(1538, 430)
        Me.TimberGBox.Name = "Textbox_Izz"
        Me.TimberGBox.Size = New System.Drawing.Size(379, 42)
        Me.TimberGBox.TabIndex = 70
        '
        'FvuWoodTextBox
        '
        Me.FvuWoodTextBox.Location = New System.Drawing.Point(822, 1083)
        Me.FvuWoodTextBox.Name = ""
        Me.FvuWoodTextBox.Size = New System.Drawing.Size(379, 42)
        Me.FvuWoodTextBox.TabIndex = 67
        '
        'WoodLabel
        '
        Me.WoodLabel.Location = New System.Drawing.Point(447, 829)
        Me.WoodLabel.Name = ""
        Me.WoodLabel.Size = New System.Drawing.Size(908, 75)
        Me.WoodLabel.TabIndex = 68
        Me.WoodLabel.Text = ""
        Me.WoodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TimberUnitLabelA
        '
        Me.TimberUnitLabelA.AutoSize = True
        Me.TimberUnitLabelA.Location = New System.Drawing.Point(1079, 1516)
        Me.TimberUnitLabelA.Name = "Label21"
        Me.TimberUnitLabelA.Size = New System.Drawing.Size(306, 24)
        Me.TimberUnitLabelA.TabIndex = 69
        Me.TimberUnitLabelA.Text = ""
        '
        'FtuWoodTextBox
        '
        Me.FtuWoodTextBox.Location = New System.Drawing.Point(822, 461)
        Me.FtuWoodTextBox.Name = ""
        Me.FtuWoodTextBox.Size = New System.Drawing.Size(379, 42)
        Me.FtuWoodTextBox.TabIndex = 14
        '
        'FtuWoodLabel
        '
        Me.FtuWoodLabel.Location = New System.Drawing.Point(447, 1088)
        Me.FtuWoodLabel.Name = ""
        Me.FtuWoodLabel.Size = New System.Drawing.Size(908, 75)
        Me.FtuWoodLabel.TabIndex = 66
        Me.FtuWoodLabel.Text = ""
        Me.FtuWoodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FvuWoodLabel
        '
        Me.FvuWoodLabel.AutoSize = True
        Me.FvuWoodLabel.Location = New System.Drawing.Point(1079, 310)
        Me.FvuWoodLabel.Name = ""
        Me.FvuWoodLabel.Size = New System.Drawing.Size(306, 24)
        Me.FvuWoodLabel.TabIndex = 42
        Me.FvuWoodLabel.Text = ""
        '
        'OtherList
        '
        Me.OtherList.Dock = System.Windows.Forms.DockStyle.Left
        Me.OtherList.FormattingEnabled = True
        Me.OtherList.Location = New System.Drawing.Point(3, 3)
        Me.OtherList.Name = "ListBox_custom"
        Me.OtherList.Size = New System.Drawing.Size(310, 1085)
        Me.OtherList.TabIndex = 21
        '
        'TimberNameBox
        '
        Me.TimberNameBox.Location = New System.Drawing.Point(822, 20)
        Me.TimberNameBox.Name = ""
        Me.TimberNameBox.Size = New System.Drawing.Size(287, 42)
        Me.TimberNameBox.TabIndex = 20
        '
        'FbuWoodTextBox
        '
        Me.FbuWoodTextBox.Location = New System.Drawing.Point(822, 256)
        Me.FbuWoodTextBox.Name = ""
        Me.FbuWoodTextBox.Size = New System.Drawing.Size(379, 42)
        Me.FbuWoodTextBox.TabIndex = 23
        '
        'FbuWoodLabel
        '
        Me.FbuWoodLabel.Location = New System.Drawing.Point(447, 79)
        Me.FbuWoodLabel.Name = "Label_Izz"
        Me.FbuWoodLabel.Size = New System.Drawing.Size(908, 75)
        Me.FbuWoodLabel.TabIndex = 24
        Me.FbuWoodLabel.Text = "Izz[cm4]"
        Me.FbuWoodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WNameLabel
        '
        Me.WNameLabel.Location = New System.Drawing.Point(62, 22)
        Me.WNameLabel.Name = ""
        Me.WNameLabel.Size = New System.Drawing.Size(298, 25)
        Me.WNameLabel.TabIndex = 22
        Me.WNameLabel.Text = ""
        Me.WNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EwoodTextBox
        '
        Me.EwoodTextBox.Location = New System.Drawing.Point(822, 846)
        Me.EwoodTextBox.Name = ""
        Me.EwoodTextBox.Size = New System.Drawing.Size(379, 42)
        Me.EwoodTextBox.TabIndex = 25
        '
        'EwoodLabel
        '
        Me.EwoodLabel.Location = New System.Drawing.Point(62, 1524)
        Me.EwoodLabel.Name = ""
        Me.EwoodLabel.Size = New System.Drawing.Size(298, 25)
        Me.EwoodLabel.TabIndex = 26
        Me.EwoodLabel.Text = ""
        Me.EwoodLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EwoodUnitLabel
        '
        Me.EwoodUnitLabel.AutoSize = True
        Me.EwoodUnitLabel.Location = New System.Drawing.Point(1079, 172)
        Me.EwoodUnitLabel.Name = "Label_J"
        Me.EwoodUnitLabel.Size = New System.Drawing.Size(306, 24)
        Me.EwoodUnitLabel.TabIndex = 27
        Me.EwoodUnitLabel.Text = "J[cm4]"
        '
        'EwoodSymbolLabel
        '
        Me.EwoodSymbolLabel.AutoSize = True
        Me.EwoodSymbolLabel.Location = New System.Drawing.Point(1079, 456)
        Me.EwoodSymbolLabel.Name = ""
        Me.EwoodSymbolLabel.Size = New System.Drawing.Size(306, 24)
        Me.EwoodSymbolLabel.TabIndex = 28
        Me.EwoodSymbolLabel.Text = ""
        '
        'GfrpTabPage
        '
        Me.GfrpTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GfrpTabPage.Controls.Add(Me.GfrpGroup)
        Me.GfrpTabPage.Controls.Add(Me.GfrpEBox)
        Me.GfrpTabPage.Controls.Add(Me.GfrpELabel)
        Me.GfrpTabPage.Controls.Add(Me.GfrpMaterialLabel)
        Me.GfrpTabPage.Controls.Add(Me.GfrpNameBox)
        Me.GfrpTabPage.Controls.Add(Me.GfrpNameLabel)
        Me.GfrpTabPage.Controls.Add(Me.GfrpList)
        Me.GfrpTabPage.Location = New System.Drawing.Point(4, 68)
        Me.GfrpTabPage.Name = ""
        Me.GfrpTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.GfrpTabPage.Size = New System.Drawing.Size(3311, 337)
        Me.GfrpTabPage.TabIndex = 5
        Me.GfrpTabPage.Text = ""
        '
        'GfrpGroup
        '
        Me.GfrpGroup.Controls.Add(Me.GfrpGrid)
        Me.GfrpGroup.Location = New System.Drawing.Point(1099, 342)
        Me.GfrpGroup.Name = ""
        Me.GfrpGroup.Size = New System.Drawing.Size(455, 31)
        Me.GfrpGroup.TabIndex = 67
        Me.GfrpGroup.TabStop = False
        Me.GfrpGroup.Text = ""
        '
        'GfrpGrid
        '
        Me.GfrpGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GfrpGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GfrpDescriptionColumn, Me.GfrpMaterialColumn})
        Me.GfrpGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GfrpGrid.Location = New System.Drawing.Point(3, 27)
        Me.GfrpGrid.Name = ""
        Me.GfrpGrid.Size = New System.Drawing.Size(1547, 302)
        Me.GfrpGrid.TabIndex = 28
        '
        'GfrpDescriptionColumn
        '
        Me.GfrpDescriptionColumn.FillWeight = 77.0!
        Me.GfrpDescriptionColumn.HeaderText = ""
        Me.GfrpDescriptionColumn.Name = ""
        Me.GfrpDescriptionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GfrpDescriptionColumn.Width = 364
        '
        'GfrpMaterialColumn
        '
        Me.GfrpMaterialColumn.FillWeight = 15.0!
        Me.GfrpMaterialColumn.HeaderText = ""
        Me.GfrpMaterialColumn.Name = ""
        Me.GfrpMaterialColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GfrpMaterialColumn.Width = 364
        '
        'GfrpEBox
        '
        Me.GfrpEBox.Location = New System.Drawing.Point(1523, 77)
        Me.GfrpEBox.Name = ""
        Me.GfrpEBox.Size = New System.Drawing.Size(379, 42)
        Me.GfrpEBox.TabIndex = 14
        '
        'GfrpELabel
        '
        Me.GfrpELabel.Location = New System.Drawing.Point(287, 81)
        Me.GfrpELabel.Name = ""
        Me.GfrpELabel.Size = New System.Drawing.Size(298, 25)
        Me.GfrpELabel.TabIndex = 66
        Me.GfrpELabel.Text = ""
        Me.GfrpELabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GfrpMaterialLabel
        '
        Me.GfrpMaterialLabel.AutoSize = True
        Me.GfrpMaterialLabel.Location = New System.Drawing.Point(1536, 80)
        Me.GfrpMaterialLabel.Name = ""
        Me.GfrpMaterialLabel.Size = New System.Drawing.Size(306, 24)
        Me.GfrpMaterialLabel.TabIndex = 42
        Me.GfrpMaterialLabel.Text = ""
        '
        'GfrpNameBox
        '
        Me.GfrpNameBox.Location = New System.Drawing.Point(1523, 17)
        Me.GfrpNameBox.Name = ""
        Me.GfrpNameBox.Size = New System.Drawing.Size(287, 42)
        Me.GfrpNameBox.TabIndex = 23
        '
        'GfrpNameLabel
        '
        Me.GfrpNameLabel.Location = New System.Drawing.Point(287, 19)
        Me.GfrpNameLabel.Name = ""
        Me.GfrpNameLabel.Size = New System.Drawing.Size(298, 25)
        Me.GfrpNameLabel.TabIndex = 24
        Me.GfrpNameLabel.Text = ""
        Me.GfrpNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GfrpList
        '
        Me.GfrpList.Dock = System.Windows.Forms.DockStyle.Left
        Me.GfrpList.FormattingEnabled = True
        Me.GfrpList.Location = New System.Drawing.Point(3, 3)
        Me.GfrpList.Name = ""
        Me.GfrpList.Size = New System.Drawing.Size(310, 1085)
        Me.GfrpList.TabIndex = 22
        '
        'CancelButton
        '
        Me.CancelButton.Id = "SectionPropertyOutSourceButton"
        Me.CancelButton.Location = New System.Drawing.Point(3303, 2)
        Me.CancelButton.Name = "BtnOutSource"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 37
        Me.CancelButton.Text = "User defined Section"
        '
        'OkButton
        '
        Me.OkButton.Id = "SectionPropertyImportDefualt"
        Me.OkButton.Location = New System.Drawing.Point(1095, 2)
        Me.OkButton.Name = "BtnDefault"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 257
        Me.OkButton.Text = "Add Section Default [_,t]"
        '
        'ApplyButton
        '
        Me.ApplyButton.Id = "SectionPropertyAddCustomButton"
        Me.ApplyButton.Location = New System.Drawing.Point(362, 2)
        Me.ApplyButton.Name = "BtnCustom"
        Me.ApplyButton.Size = New System.Drawing.Size(379, 69)
        Me.ApplyButton.TabIndex = 172
        Me.ApplyButton.Text = "Define Imported Section"
        '
        'AddButton
        '
        Me.AddButton.Id = "SectionPropertyAddDefinedButton"
        Me.AddButton.Location = New System.Drawing.Point(21, 2)
        Me.AddButton.Name = "BtnDefinedSection"
        Me.AddButton.Size = New System.Drawing.Size(379, 69)
        Me.AddButton.TabIndex = 39
        Me.AddButton.Text = "Add Section [-mm]"
        '
        'NewMaterialButton
        '
        Me.NewMaterialButton.Location = New System.Drawing.Point(1476, 2)
        Me.NewMaterialButton.Name = "NewMaterialButton"
        Me.NewMaterialButton.Size = New System.Drawing.Size(379, 69)
        Me.NewMaterialButton.TabIndex = 259
        Me.NewMaterialButton.Text = "New"
        '
        'DeleteMaterialButton
        '
        Me.DeleteMaterialButton.Location = New System.Drawing.Point(1857, 2)
        Me.DeleteMaterialButton.Name = "DeleteMaterialButton"
        Me.DeleteMaterialButton.Size = New System.Drawing.Size(379, 69)
        Me.DeleteMaterialButton.TabIndex = 260
        Me.DeleteMaterialButton.Text = "Delete"
        '
        'FrameSkin
        '
        Me.FrameSkin.Form = Me
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.AddButton)
        Me.HeaderPanel.Controls.Add(Me.ApplyButton)
        Me.HeaderPanel.Controls.Add(Me.OkButton)
        Me.HeaderPanel.Controls.Add(Me.CancelButton)
        Me.HeaderPanel.Controls.Add(Me.NewMaterialButton)
        Me.HeaderPanel.Controls.Add(Me.DeleteMaterialButton)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 1541)
        Me.HeaderPanel.Name = "Panel3"
        Me.HeaderPanel.Size = New System.Drawing.Size(2617, 81)
        Me.HeaderPanel.TabIndex = 258
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.MainTabs)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = "Panel1"
        Me.ContentPanel.Size = New System.Drawing.Size(2617, 1538)
        Me.ContentPanel.TabIndex = 259
        '
        'RUnitLabel
        '
        Me.RUnitLabel.Location = New System.Drawing.Point(1100, 830)
        Me.RUnitLabel.Name = ""
        Me.RUnitLabel.Size = New System.Drawing.Size(75, 25)
        Me.RUnitLabel.TabIndex = 285
        Me.RUnitLabel.Text = ""
        Me.RUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RValueLabel
        '
        Me.RValueLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.RValueLabel.Location = New System.Drawing.Point(1582, 359)
        Me.RValueLabel.Name = ""
        Me.RValueLabel.Size = New System.Drawing.Size(75, 25)
        Me.RValueLabel.TabIndex = 363
        Me.RValueLabel.Text = ""
        Me.RValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RValueInput
        '
        Me.RValueInput.Location = New System.Drawing.Point(397, 305)
        Me.RValueInput.Name = "txtcustomMaterialArea"
        Me.RValueInput.Size = New System.Drawing.Size(379, 42)
        Me.RValueInput.TabIndex = 379
        '
        'FRM_StructuralMaterials
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2617, 1093)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_StructuralMaterials"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Cross Sections"
        Me.MainTabs.ResumeLayout(False)
        Me.ConcreteTab.ResumeLayout(False)
        Me.ConcreteTab.PerformLayout()
        CType(Me.SectionGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SteelGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConcretePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConcreteGroup.ResumeLayout(False)
        Me.SteelTab.ResumeLayout(False)
        Me.SteelTab.PerformLayout()
        Me.SteelGroup.ResumeLayout(False)
        CType(Me.SteelPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConcreteGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RebarTab.ResumeLayout(False)
        Me.RebarTab.PerformLayout()
        Me.RebarGroup.ResumeLayout(False)
        CType(Me.RebarPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EsteelPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GfrpTab.ResumeLayout(False)
        Me.SteelPanel.ResumeLayout(False)
        Me.SteelPanel.PerformLayout()
        Me.ColumnTab.ResumeLayout(False)
        Me.ColumnTab.PerformLayout()
        Me.GfrpTabPage.ResumeLayout(False)
        Me.GfrpTabPage.PerformLayout()
        Me.GfrpGroup.ResumeLayout(False)
        CType(Me.GfrpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
