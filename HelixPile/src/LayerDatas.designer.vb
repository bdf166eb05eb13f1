Partial Class LayerData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayerData))
        Me.InputErrorProvider = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.BoringListBox = New System.Windows.Forms.ListBox()
        Me.LayerContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.EditSoilPropertiesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayerGrid = New System.Windows.Forms.DataGrid()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.CloneButton = New Elegant.Ui.Button()
        Me.DeleteBoringButton = New Elegant.Ui.Button()
        Me.AddBoringButton = New Elegant.Ui.Button()
        Me.BoringGroup = New System.Windows.Forms.GroupBox()
        Me.YLabel = New Elegant.Ui.Label()
        Me.XLabel = New Elegant.Ui.Label()
        Me.NameLabel = New Elegant.Ui.Label()
        Me.DepthLabel = New Elegant.Ui.Label()
        Me.ThicknessLabel = New Elegant.Ui.Label()
        Me.ColourLabel = New Elegant.Ui.Label()
        Me.MaxValueBox = New Elegant.Ui.TextBox()
        Me.YCoordinateTextBox = New Elegant.Ui.TextBox()
        Me.XCoordinateTextBox = New Elegant.Ui.TextBox()
        Me.BoringNameTextBox = New Elegant.Ui.TextBox()
        Me.ZLabel = New Elegant.Ui.Label()
        Me.ElevationGroup = New System.Windows.Forms.GroupBox()
        Me.LayerGrid2 = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProfileColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.DeleteLayerButton = New Elegant.Ui.Button()
        Me.ActiveCheckBox = New Elegant.Ui.CheckBox()
        Me.EditButton = New Elegant.Ui.Button()
        Me.KoTextBox = New Elegant.Ui.TextBox()
        Me.OcrLabel = New Elegant.Ui.Label()
        Me.OcrBox = New Elegant.Ui.TextBox()
        Me.OcrTitleLabel = New Elegant.Ui.Label()
        Me.ElevationLabel = New Elegant.Ui.Label()
        Me.ElevationBox = New Elegant.Ui.TextBox()
        Me.KoLabel = New Elegant.Ui.Label()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.BoringGroup2 = New System.Windows.Forms.GroupBox()
        Me.OptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.EditSptButton = New Elegant.Ui.Button()
        Me.SptLabel = New System.Windows.Forms.Label()
        Me.SptCombo = New System.Windows.Forms.ComboBox()
        Me.CptGroup = New System.Windows.Forms.GroupBox()
        Me.CptButton = New Elegant.Ui.Button()
        Me.CptLabel = New System.Windows.Forms.Label()
        Me.CptCombo = New System.Windows.Forms.ComboBox()
        Me.SuGroup = New System.Windows.Forms.GroupBox()
        Me.SuProfilesButton = New Elegant.Ui.Button()
        Me.SuLabel = New System.Windows.Forms.Label()
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayerContextMenu.SuspendLayout()
        CType(Me.LayerGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainGroup.SuspendLayout()
        Me.BoringGroup.SuspendLayout()
        Me.ElevationGroup.SuspendLayout()
        CType(Me.LayerGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BoringGroup2.SuspendLayout()
        Me.CptGroup.SuspendLayout()
        Me.SuGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'InputErrorProvider
        '
        Me.InputErrorProvider.ContainerControl = Me
        Me.InputErrorProvider.DataMember = ""
        '
        'LayerComboBox
        '
        Me.LayerComboBox.Location = New System.Drawing.Point(872, 331)
        Me.LayerComboBox.Name = "ComboBox1"
        Me.LayerComboBox.Size = New System.Drawing.Size(364, 67)
        Me.LayerComboBox.TabIndex = 19
        Me.HelpToolTip.SetToolTip(Me.LayerComboBox, "ستون لایه")
        '
        'BoringListBox
        '
        Me.BoringListBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.BoringListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BoringListBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BoringListBox.Location = New System.Drawing.Point(18, 27)
        Me.BoringListBox.Name = "ListBox3"
        Me.BoringListBox.Size = New System.Drawing.Size(874, 353)
        Me.BoringListBox.TabIndex = 21
        Me.HelpToolTip.SetToolTip(Me.BoringListBox, "دنباله ای از لایه هایی که می خواهید کپی شوند" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "را شماره گذاری کنید")
        '
        'LayerContextMenu
        '
        Me.LayerContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditSoilPropertiesMenuItem})
        Me.LayerContextMenu.Name = "ContextMenuStrip1"
        Me.LayerContextMenu.Size = New System.Drawing.Size(875, 72)
        '
        'EditSoilPropertiesMenuItem
        '
        Me.EditSoilPropertiesMenuItem.Name = "گزینهToolStripMenuItem"
        Me.EditSoilPropertiesMenuItem.Size = New System.Drawing.Size(303, 68)
        Me.EditSoilPropertiesMenuItem.Text = "گزینه"
        '
        'LayerGrid
        '
        Me.LayerGrid.AllowSorting = True
        Me.LayerGrid.CaptionText = "لیست عملیات کپی"
        Me.LayerGrid.DataMember = ""
        Me.LayerGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerGrid.Location = New System.Drawing.Point(18, 378)
        Me.LayerGrid.Name = "DataGrid1"
        Me.LayerGrid.PreferredColumnWidth = 54
        Me.LayerGrid.Size = New System.Drawing.Size(876, 331)
        Me.LayerGrid.TabIndex = 1
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TitleLabel.Location = New System.Drawing.Point(2, 342)
        Me.TitleLabel.Name = "Label2"
        Me.TitleLabel.Size = New System.Drawing.Size(877, 257)
        Me.TitleLabel.TabIndex = 28
        Me.TitleLabel.Text = "Label2"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.AllowGlass = True
        Me.FrameSkinner.Form = Me
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.CloneButton)
        Me.MainGroup.Controls.Add(Me.DeleteBoringButton)
        Me.MainGroup.Controls.Add(Me.AddBoringButton)
        Me.MainGroup.Controls.Add(Me.BoringListBox)
        Me.MainGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MainGroup.Location = New System.Drawing.Point(17, 2)
        Me.MainGroup.Name = "GroupBox4"
        Me.MainGroup.Size = New System.Drawing.Size(309, 878)
        Me.MainGroup.TabIndex = 72
        Me.MainGroup.TabStop = True
        Me.MainGroup.Text = "لایه ها"
        '
        'CloneButton
        '
        Me.CloneButton.Id = "save-btn"
        Me.CloneButton.Location = New System.Drawing.Point(18, 879)
        Me.CloneButton.Name = "Antonbut9"
        Me.CloneButton.Size = New System.Drawing.Size(874, 80)
        Me.CloneButton.TabIndex = 24
        Me.CloneButton.Text = "ذخیره اطلاعات لایه"
        '
        'DeleteBoringButton
        '
        Me.DeleteBoringButton.Id = "modfy-btn"
        Me.DeleteBoringButton.Location = New System.Drawing.Point(18, 880)
        Me.DeleteBoringButton.Name = "Antonbut7"
        Me.DeleteBoringButton.Size = New System.Drawing.Size(874, 80)
        Me.DeleteBoringButton.TabIndex = 23
        Me.DeleteBoringButton.Text = "تغییر اطلاعات یک لایه"
        Me.DeleteBoringButton.WordWrap = False
        '
        'AddBoringButton
        '
        Me.AddBoringButton.Id = "AddLayerButton"
        Me.AddBoringButton.Location = New System.Drawing.Point(18, 881)
        Me.AddBoringButton.Name = "Antonbut8"
        Me.AddBoringButton.Size = New System.Drawing.Size(874, 80)
        Me.AddBoringButton.TabIndex = 22
        Me.AddBoringButton.Text = "افزودن یک لایه"
        '
        'BoringGroup
        '
        Me.BoringGroup.Controls.Add(Me.TitleLabel)
        Me.BoringGroup.Controls.Add(Me.YLabel)
        Me.BoringGroup.Controls.Add(Me.XLabel)
        Me.BoringGroup.Controls.Add(Me.NameLabel)
        Me.BoringGroup.Controls.Add(Me.DepthLabel)
        Me.BoringGroup.Controls.Add(Me.ThicknessLabel)
        Me.BoringGroup.Controls.Add(Me.ColourLabel)
        Me.BoringGroup.Controls.Add(Me.MaxValueBox)
        Me.BoringGroup.Controls.Add(Me.YCoordinateTextBox)
        Me.BoringGroup.Controls.Add(Me.XCoordinateTextBox)
        Me.BoringGroup.Controls.Add(Me.BoringNameTextBox)
        Me.BoringGroup.Controls.Add(Me.ZLabel)
        Me.BoringGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BoringGroup.Location = New System.Drawing.Point(882, 2)
        Me.BoringGroup.Name = "GroupBox5"
        Me.BoringGroup.Size = New System.Drawing.Size(883, 871)
        Me.BoringGroup.TabIndex = 73
        Me.BoringGroup.TabStop = True
        Me.BoringGroup.Text = "اطلاعات آنالیز سازه"
        '
        'YLabel
        '
        Me.YLabel.Location = New System.Drawing.Point(884, 259)
        Me.YLabel.Name = "Label13"
        Me.YLabel.Size = New System.Drawing.Size(21, 24)
        Me.YLabel.TabIndex = 21
        Me.YLabel.Text = "----"
        Me.YLabel.Visible = True
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(380, 259)
        Me.XLabel.Name = "Label9"
        Me.XLabel.Size = New System.Drawing.Size(21, 24)
        Me.XLabel.TabIndex = 20
        Me.XLabel.Text = "Label9"
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(885, 259)
        Me.NameLabel.Name = "Label3"
        Me.NameLabel.Size = New System.Drawing.Size(42, 24)
        Me.NameLabel.TabIndex = 19
        Me.NameLabel.Text = "---/---"
        Me.NameLabel.Visible = True
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(886, 259)
        Me.DepthLabel.Name = "Label4"
        Me.DepthLabel.Size = New System.Drawing.Size(42, 24)
        Me.DepthLabel.TabIndex = 18
        Me.DepthLabel.Text = "---/---"
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.Location = New System.Drawing.Point(61, 259)
        Me.ThicknessLabel.Name = "Label5"
        Me.ThicknessLabel.Size = New System.Drawing.Size(42, 24)
        Me.ThicknessLabel.TabIndex = 17
        Me.ThicknessLabel.Text = "---/---"
        '
        'ColourLabel
        '
        Me.ColourLabel.Location = New System.Drawing.Point(22, 259)
        Me.ColourLabel.Name = "Label1"
        Me.ColourLabel.Size = New System.Drawing.Size(321, 24)
        Me.ColourLabel.TabIndex = 16
        Me.ColourLabel.Text = "  ---/---"
        Me.ColourLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxValueBox
        '
        Me.MaxValueBox.BackColor = System.Drawing.SystemColors.Window
        Me.MaxValueBox.Id = "axis-emis"
        Me.MaxValueBox.Location = New System.Drawing.Point(887, 37)
        Me.MaxValueBox.Name = "uzunai"
        Me.MaxValueBox.Size = New System.Drawing.Size(262, 67)
        Me.MaxValueBox.TabIndex = 15
        Me.MaxValueBox.Text = "Empty"
        Me.MaxValueBox.TextEditorWidth = 258
        Me.MaxValueBox.Visible = True
        '
        'YCoordinateTextBox
        '
        Me.YCoordinateTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.YCoordinateTextBox.Id = "radial-emis"
        Me.YCoordinateTextBox.Location = New System.Drawing.Point(382, 37)
        Me.YCoordinateTextBox.Name = "geniai"
        Me.YCoordinateTextBox.Size = New System.Drawing.Size(262, 67)
        Me.YCoordinateTextBox.TabIndex = 2
        Me.YCoordinateTextBox.Text = "Empty"
        Me.YCoordinateTextBox.TextEditorWidth = 258
        '
        'XCoordinateTextBox
        '
        Me.XCoordinateTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.XCoordinateTextBox.Id = "height-emis"
        Me.XCoordinateTextBox.Location = New System.Drawing.Point(310, 37)
        Me.XCoordinateTextBox.Name = "yuksekai"
        Me.XCoordinateTextBox.Size = New System.Drawing.Size(262, 67)
        Me.XCoordinateTextBox.TabIndex = 3
        Me.XCoordinateTextBox.Text = "Empty"
        Me.XCoordinateTextBox.TextEditorWidth = 258
        '
        'BoringNameTextBox
        '
        Me.BoringNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.BoringNameTextBox.Id = "slice-no"
        Me.BoringNameTextBox.Location = New System.Drawing.Point(297, 27)
        Me.BoringNameTextBox.Name = "qatlarSocaq"
        Me.BoringNameTextBox.Size = New System.Drawing.Size(888, 67)
        Me.BoringNameTextBox.TabIndex = 0
        Me.BoringNameTextBox.TextEditorWidth = 889
        '
        'ZLabel
        '
        Me.ZLabel.Location = New System.Drawing.Point(260, 42)
        Me.ZLabel.Name = "Label7"
        Me.ZLabel.Size = New System.Drawing.Size(77, 24)
        Me.ZLabel.TabIndex = 1
        Me.ZLabel.Text = "تعداد مقاطع:"
        Me.ZLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ElevationGroup
        '
        Me.ElevationGroup.Controls.Add(Me.LayerGrid2)
        Me.ElevationGroup.Controls.Add(Me.DeleteLayerButton)
        Me.ElevationGroup.Controls.Add(Me.ActiveCheckBox)
        Me.ElevationGroup.Controls.Add(Me.EditButton)
        Me.ElevationGroup.Controls.Add(Me.KoTextBox)
        Me.ElevationGroup.Controls.Add(Me.OcrLabel)
        Me.ElevationGroup.Controls.Add(Me.OcrBox)
        Me.ElevationGroup.Controls.Add(Me.OcrTitleLabel)
        Me.ElevationGroup.Controls.Add(Me.ElevationLabel)
        Me.ElevationGroup.Controls.Add(Me.ElevationBox)
        Me.ElevationGroup.Controls.Add(Me.KoLabel)
        Me.ElevationGroup.Controls.Add(Me.LayerGrid)
        Me.ElevationGroup.Controls.Add(Me.LayerComboBox)
        Me.ElevationGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ElevationGroup.Location = New System.Drawing.Point(446, 890)
        Me.ElevationGroup.Name = "MultiLayerHelix"
        Me.ElevationGroup.Size = New System.Drawing.Size(883, 822)
        Me.ElevationGroup.TabIndex = 74
        Me.ElevationGroup.TabStop = True
        Me.ElevationGroup.Text = "مدلسازی سازه به صورت چند لایه"
        '
        'LayerGrid2
        '
        Me.LayerGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LayerGrid2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.ProfileColumn, Me.DepthColumn, Me.ValueColumn, Me.EditColumn})
        Me.LayerGrid2.Location = New System.Drawing.Point(0, 14)
        Me.LayerGrid2.Name = "DataGridView3"
        Me.LayerGrid2.Size = New System.Drawing.Size(866, 408)
        Me.LayerGrid2.TabIndex = 42
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "نام تراز آنالیز"
        Me.NameColumn.Name = "Column4"
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = 295
        '
        'ProfileColumn
        '
        Me.ProfileColumn.HeaderText = "ستون لایه"
        Me.ProfileColumn.Name = "Column1"
        '
        'DepthColumn
        '
        Me.DepthColumn.HeaderText = "تراز دال"
        Me.DepthColumn.Name = "Column2"
        Me.DepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DepthColumn.Width = 54
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "زاویه آزیموت"
        Me.ValueColumn.Name = "Column3"
        Me.ValueColumn.ReadOnly = False
        Me.ValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ValueColumn.Width = 54
        '
        'EditColumn
        '
        Me.EditColumn.HeaderText = "بارگذاری خروجی آنالیز"
        Me.EditColumn.Name = "DataGridViewButtonColumn1"
        Me.EditColumn.ReadOnly = False
        Me.EditColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EditColumn.Text = "بارگذاری خروجی آنالیز"
        Me.EditColumn.Width = 290
        '
        'DeleteLayerButton
        '
        Me.DeleteLayerButton.Id = "read-calc"
        Me.DeleteLayerButton.Location = New System.Drawing.Point(313, 891)
        Me.DeleteLayerButton.Name = "Button1"
        Me.DeleteLayerButton.Size = New System.Drawing.Size(892, 80)
        Me.DeleteLayerButton.TabIndex = 66
        Me.DeleteLayerButton.Text = "بارگذاری خروجی آنالیز"
        Me.DeleteLayerButton.WordWrap = False
        '
        'ActiveCheckBox
        '
        Me.ActiveCheckBox.Checked = False
        Me.ActiveCheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ActiveCheckBox.Id = "geo-external-conversion"
        Me.ActiveCheckBox.Location = New System.Drawing.Point(351, 891)
        Me.ActiveCheckBox.Name = "CheckBox1"
        Me.ActiveCheckBox.Size = New System.Drawing.Size(893, 80)
        Me.ActiveCheckBox.TabIndex = 14
        Me.ActiveCheckBox.Text = "استفاده از فایل گنث هلیکس آماده"
        Me.ActiveCheckBox.Visible = True
        Me.ActiveCheckBox.WordWrap = False
        '
        'EditButton
        '
        Me.EditButton.Id = "edit-btn"
        Me.EditButton.Location = New System.Drawing.Point(18, 891)
        Me.EditButton.Name = "Button4"
        Me.EditButton.Size = New System.Drawing.Size(892, 80)
        Me.EditButton.TabIndex = 28
        Me.EditButton.Text = "اصلاح اطلاعات"
        Me.EditButton.WordWrap = False
        '
        'KoTextBox
        '
        Me.KoTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.KoTextBox.Id = "geo-azimuth"
        Me.KoTextBox.Location = New System.Drawing.Point(872, 894)
        Me.KoTextBox.Name = "Qayimazimut"
        Me.KoTextBox.Size = New System.Drawing.Size(259, 67)
        Me.KoTextBox.TabIndex = 23
        Me.KoTextBox.TextEditorWidth = 256
        '
        'OcrLabel
        '
        Me.OcrLabel.Location = New System.Drawing.Point(872, 895)
        Me.OcrLabel.Name = "Label11"
        Me.OcrLabel.Size = New System.Drawing.Size(77, 24)
        Me.OcrLabel.TabIndex = 22
        Me.OcrLabel.Text = "زاویه آزیموت"
        '
        'OcrBox
        '
        Me.OcrBox.BackColor = System.Drawing.SystemColors.Window
        Me.OcrBox.Id = "geo-distance"
        Me.OcrBox.Location = New System.Drawing.Point(872, 34)
        Me.OcrBox.Name = "gaziFasil"
        Me.OcrBox.Size = New System.Drawing.Size(259, 67)
        Me.OcrBox.TabIndex = 21
        Me.OcrBox.TextEditorWidth = 256
        '
        'OcrTitleLabel
        '
        Me.OcrTitleLabel.Location = New System.Drawing.Point(872, 461)
        Me.OcrTitleLabel.Name = "Label15"
        Me.OcrTitleLabel.Size = New System.Drawing.Size(77, 24)
        Me.OcrTitleLabel.TabIndex = 20
        Me.OcrTitleLabel.Text = "تراز دال"
        '
        'ElevationLabel
        '
        Me.ElevationLabel.Location = New System.Drawing.Point(872, 296)
        Me.ElevationLabel.Name = "Label6"
        Me.ElevationLabel.Size = New System.Drawing.Size(259, 24)
        Me.ElevationLabel.TabIndex = 2
        Me.ElevationLabel.Text = "فاصله گام های زمان آنالیز سازه:"
        '
        'ElevationBox
        '
        Me.ElevationBox.BackColor = System.Drawing.SystemColors.Window
        Me.ElevationBox.Id = "time-steps"
        Me.ElevationBox.Location = New System.Drawing.Point(872, 77)
        Me.ElevationBox.Name = "etalonSaat"
        Me.ElevationBox.Size = New System.Drawing.Size(364, 67)
        Me.ElevationBox.TabIndex = 3
        Me.ElevationBox.TextEditorWidth = 363
        '
        'KoLabel
        '
        Me.KoLabel.Location = New System.Drawing.Point(872, 14)
        Me.KoLabel.Name = "Label14"
        Me.KoLabel.Size = New System.Drawing.Size(285, 24)
        Me.KoLabel.TabIndex = 0
        Me.KoLabel.Text = "جدول اطلاعات گام های زمان آنالیز سازه"
        '
        'OkButton
        '
        Me.OkButton.Id = "suggest-dt"
        Me.OkButton.Location = New System.Drawing.Point(420, 463)
        Me.OkButton.Name = "Button5"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 75
        Me.OkButton.Text = "پیشنهادی بر اساس دیگر لایه ها"
        Me.OkButton.WordWrap = False
        '
        'CancelButton
        '
        Me.CancelButton.Id = "cost"
        Me.CancelButton.Location = New System.Drawing.Point(896, 463)
        Me.CancelButton.Name = "cost"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 76
        Me.CancelButton.Text = "محاسبه مقاطع دال"
        Me.CancelButton.WordWrap = False
        '
        'BoringGroup2
        '
        Me.BoringGroup2.Controls.Add(Me.OptionCheckBox)
        Me.BoringGroup2.Controls.Add(Me.EditSptButton)
        Me.BoringGroup2.Controls.Add(Me.SptLabel)
        Me.BoringGroup2.Controls.Add(Me.SptCombo)
        Me.BoringGroup2.Location = New System.Drawing.Point(893, 897)
        Me.BoringGroup2.Name = "GroupBox6"
        Me.BoringGroup2.Size = New System.Drawing.Size(898, 291)
        Me.BoringGroup2.TabIndex = 43
        Me.BoringGroup2.TabStop = True
        Me.BoringGroup2.Text = "جانمایی لایه فعلی بر حسب اطلاعات آنالیز ناپایا"
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.AutoSize = False
        Me.OptionCheckBox.Checked = False
        Me.OptionCheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.OptionCheckBox.Location = New System.Drawing.Point(80, 258)
        Me.OptionCheckBox.Name = "increaseDf"
        Me.OptionCheckBox.Size = New System.Drawing.Size(899, 28)
        Me.OptionCheckBox.TabIndex = 66
        Me.OptionCheckBox.Text = "افزودن تراز دال"
        Me.OptionCheckBox.UseVisualStyleBackColor = False
        '
        'EditSptButton
        '
        Me.EditSptButton.Id = "add-break-btn"
        Me.EditSptButton.Location = New System.Drawing.Point(320, 28)
        Me.EditSptButton.Name = "Button3"
        Me.EditSptButton.Size = New System.Drawing.Size(894, 69)
        Me.EditSptButton.TabIndex = 14
        Me.EditSptButton.Text = "اعمال تغییرات"
        Me.EditSptButton.WordWrap = False
        '
        'SptLabel
        '
        Me.SptLabel.Location = New System.Drawing.Point(21, 14)
        Me.SptLabel.Name = "Label8"
        Me.SptLabel.Size = New System.Drawing.Size(362, 67)
        Me.SptLabel.TabIndex = 0
        Me.SptLabel.Text = "نام  نقطه آنالیز:"
        Me.SptLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SptCombo
        '
        Me.SptCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SptCombo.FormattingEnabled = False
        Me.SptCombo.Location = New System.Drawing.Point(874, 66)
        Me.SptCombo.Name = "breaksField"
        Me.SptCombo.Size = New System.Drawing.Size(30, 67)
        Me.SptCombo.TabIndex = 1
        '
        'CptGroup
        '
        Me.CptGroup.Controls.Add(Me.CptButton)
        Me.CptGroup.Controls.Add(Me.CptLabel)
        Me.CptGroup.Controls.Add(Me.CptCombo)
        Me.CptGroup.Location = New System.Drawing.Point(882, 397)
        Me.CptGroup.Name = "GroupBox1"
        Me.CptGroup.Size = New System.Drawing.Size(898, 259)
        Me.CptGroup.TabIndex = 77
        Me.CptGroup.TabStop = True
        Me.CptGroup.Text = "Label8"
        '
        'CptButton
        '
        Me.CptButton.Id = "add-layers-btn"
        Me.CptButton.Location = New System.Drawing.Point(320, 28)
        Me.CptButton.Name = "Button2"
        Me.CptButton.Size = New System.Drawing.Size(894, 69)
        Me.CptButton.TabIndex = 14
        Me.CptButton.Text = "افزودن لایه"
        Me.CptButton.WordWrap = False
        '
        'CptLabel
        '
        Me.CptLabel.Location = New System.Drawing.Point(21, 14)
        Me.CptLabel.Name = "Label10"
        Me.CptLabel.Size = New System.Drawing.Size(362, 67)
        Me.CptLabel.TabIndex = 0
        Me.CptLabel.Text = "تراز ستون:"
        Me.CptLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CptCombo
        '
        Me.CptCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CptCombo.FormattingEnabled = False
        Me.CptCombo.Location = New System.Drawing.Point(874, 66)
        Me.CptCombo.Name = "lineNo"
        Me.CptCombo.Size = New System.Drawing.Size(30, 67)
        Me.CptCombo.TabIndex = 1
        '
        'SuGroup
        '
        Me.SuGroup.Controls.Add(Me.SuLabel)
        Me.SuGroup.Controls.Add(Me.SuProfilesButton)
        Me.SuGroup.Location = New System.Drawing.Point(900, 388)
        Me.SuGroup.Name = "GroupBox7"
        Me.SuGroup.Size = New System.Drawing.Size(877, 257)
        Me.SuGroup.TabIndex = 78
        Me.SuGroup.TabStop = True
        Me.SuGroup.Text = "ستون بندی"
        '
        'SuProfilesButton
        '
        Me.SuProfilesButton.Id = "multiply-time-pile-btn"
        Me.SuProfilesButton.Location = New System.Drawing.Point(413, 26)
        Me.SuProfilesButton.Name = "Button8"
        Me.SuProfilesButton.Size = New System.Drawing.Size(894, 69)
        Me.SuProfilesButton.TabIndex = 66
        Me.SuProfilesButton.Text = "تکثیر ستون های محاسباتی روی زمان آنالیز"
        Me.SuProfilesButton.WordWrap = False
        '
        'SuLabel
        '
        Me.SuLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SuLabel.Location = New System.Drawing.Point(79, 27)
        Me.SuLabel.Name = "Label16"
        Me.SuLabel.Size = New System.Drawing.Size(431, 68)
        Me.SuLabel.TabIndex = 42
        Me.SuLabel.Text = "Label16"
        '
        'LayerData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(901, 902)
        Me.Controls.Add(Me.SuGroup)
        Me.Controls.Add(Me.CptGroup)
        Me.Controls.Add(Me.BoringGroup2)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ElevationGroup)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.BoringGroup)
        Me.Controls.Add(Me.MainGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HelpButton = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "LayerData"
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "جدول اطلاعات 2 بعدی فاز 1"
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayerContextMenu.ResumeLayout(True)
        CType(Me.LayerGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainGroup.ResumeLayout(True)
        Me.BoringGroup.ResumeLayout(True)
        Me.BoringGroup.PerformLayout()
        Me.ElevationGroup.ResumeLayout(True)
        Me.ElevationGroup.PerformLayout()
        CType(Me.LayerGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BoringGroup2.ResumeLayout(True)
        Me.BoringGroup2.PerformLayout()
        Me.CptGroup.ResumeLayout(True)
        Me.SuGroup.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub

End Class
