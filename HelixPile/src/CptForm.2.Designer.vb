Partial Class CptForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.GridColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrimaryGroupBox = New System.Windows.Forms.GroupBox()
        Me.GefButton = New System.Windows.Forms.Button()
        Me.AcsButton = New System.Windows.Forms.Button()
        Me.DeleteCptButton = New System.Windows.Forms.Button()
        Me.ImportTabButton = New System.Windows.Forms.Button()
        Me.ImportGregButton = New System.Windows.Forms.Button()
        Me.BoringList = New System.Windows.Forms.ListBox()
        Me.GridColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResultsTabPage = New System.Windows.Forms.TabPage()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.GridColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CptOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.GridColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProcessCptButton = New System.Windows.Forms.Button()
        Me.GridColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.NktTextBox = New System.Windows.Forms.TextBox()
        Me.NktLabel = New System.Windows.Forms.Label()
        Me.GrpEnable = New System.Windows.Forms.GroupBox()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.YTextBox = New System.Windows.Forms.TextBox()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.XTextBox = New System.Windows.Forms.TextBox()
        Me.SixthLabel = New System.Windows.Forms.Label()
        Me.SeventhLabel = New System.Windows.Forms.Label()
        Me.ZTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.TestDepthTextBox = New System.Windows.Forms.TextBox()
        Me.WaterDepthTextBox = New System.Windows.Forms.TextBox()
        Me.CommentTextBox = New System.Windows.Forms.TextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SecondButton2 = New System.Windows.Forms.Button()
        Me.CptGroup = New System.Windows.Forms.GroupBox()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.FirstTextBox = New System.Windows.Forms.TextBox()
        Me.AutoSaveCheck = New System.Windows.Forms.CheckBox()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.ActionButton = New System.Windows.Forms.Button()
        Me.EnableCheck = New System.Windows.Forms.CheckBox()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.NameTextBox2 = New System.Windows.Forms.TextBox()
        Me.OptionCheck = New System.Windows.Forms.CheckBox()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CptGrid = New System.Windows.Forms.DataGridView()
        Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnitColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoteColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPageCpt = New System.Windows.Forms.TabPage()
        Me.TabControlCpt = New System.Windows.Forms.TabControl()
        Me.SettingsGroup = New System.Windows.Forms.GroupBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.FirstOptionCheck = New System.Windows.Forms.CheckBox()
        Me.SecondOptionCheck = New System.Windows.Forms.CheckBox()
        Me.PrimaryGroupBox.SuspendLayout()
        Me.ResultsTabPage.SuspendLayout()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpEnable.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.CptGroup.SuspendLayout()
        CType(Me.CptGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageCpt.SuspendLayout()
        Me.TabControlCpt.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridColumn1
        '
        Me.GridColumn1.HeaderText = "Disable"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Width = NumericConstants.GetInt(290)
        '
        'PrimaryGroupBox
        '
        Me.PrimaryGroupBox.Controls.Add(Me.GefButton)
        Me.PrimaryGroupBox.Controls.Add(Me.AcsButton)
        Me.PrimaryGroupBox.Controls.Add(Me.DeleteCptButton)
        Me.PrimaryGroupBox.Controls.Add(Me.ImportTabButton)
        Me.PrimaryGroupBox.Controls.Add(Me.ImportGregButton)
        Me.PrimaryGroupBox.Controls.Add(Me.BoringList)
        Me.PrimaryGroupBox.Dock = NumericConstants.GetInt(2)
        Me.PrimaryGroupBox.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.PrimaryGroupBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(1))
        Me.PrimaryGroupBox.Name = "PrimaryGroupBox"
        Me.PrimaryGroupBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1523), NumericConstants.GetInt(2241))
        Me.PrimaryGroupBox.TabIndex = NumericConstants.GetInt(26)
        Me.PrimaryGroupBox.TabStop = NumericConstants.GetInt(1) <> 0
        Me.PrimaryGroupBox.Text = "Develop Parameters:"
        '
        'GefButton
        '
        Me.GefButton.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(1076))
        Me.GefButton.Name = "GefButton"
        Me.GefButton.Size = New System.Drawing.Size(NumericConstants.GetInt(1519), NumericConstants.GetInt(69))
        Me.GefButton.TabIndex = NumericConstants.GetInt(18)
        Me.GefButton.Text = "Lấy dữ liệu từ ứng dụng "
        Me.GefButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'AcsButton
        '
        Me.AcsButton.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(2108))
        Me.AcsButton.Name = "AcsButton"
        Me.AcsButton.Size = New System.Drawing.Size(NumericConstants.GetInt(1519), NumericConstants.GetInt(69))
        Me.AcsButton.TabIndex = NumericConstants.GetInt(17)
        Me.AcsButton.Text = "Import ACS"
        Me.AcsButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'DeleteCptButton
        '
        Me.DeleteCptButton.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(2242))
        Me.DeleteCptButton.Name = "DeleteCptButton"
        Me.DeleteCptButton.Size = New System.Drawing.Size(NumericConstants.GetInt(1520), NumericConstants.GetInt(69))
        Me.DeleteCptButton.TabIndex = NumericConstants.GetInt(15)
        Me.DeleteCptButton.Text = "Delete CPT"
        Me.DeleteCptButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'ImportTabButton
        '
        Me.ImportTabButton.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(1587))
        Me.ImportTabButton.Name = "ImportTabButton"
        Me.ImportTabButton.Size = New System.Drawing.Size(NumericConstants.GetInt(1520), NumericConstants.GetInt(69))
        Me.ImportTabButton.TabIndex = NumericConstants.GetInt(2)
        Me.ImportTabButton.Text = "Import TAB file"
        Me.ImportTabButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'ImportGregButton
        '
        Me.ImportGregButton.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(2076))
        Me.ImportGregButton.Name = "ImportGregButton"
        Me.ImportGregButton.Size = New System.Drawing.Size(NumericConstants.GetInt(1520), NumericConstants.GetInt(69))
        Me.ImportGregButton.TabIndex = NumericConstants.GetInt(0)
        Me.ImportGregButton.Text = "Import GREG file"
        Me.ImportGregButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'BoringList
        '
        Me.BoringList.FormattingEnabled = NumericConstants.GetInt(0) <> 0
        Me.BoringList.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(28))
        Me.BoringList.Name = "BoringList"
        Me.BoringList.Size = New System.Drawing.Size(NumericConstants.GetInt(1520), NumericConstants.GetInt(454))
        Me.BoringList.TabIndex = NumericConstants.GetInt(1)
        '
        'GridColumn2
        '
        Me.GridColumn2.HeaderText = "Status"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Width = NumericConstants.GetInt(290)
        '
        'GridColumn3
        '
        Me.GridColumn3.HeaderText = "Index"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Width = NumericConstants.GetInt(290)
        '
        'GridColumn4
        '
        Me.GridColumn4.HeaderText = "Section_type"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Width = NumericConstants.GetInt(290)
        '
        'GridColumn5
        '
        Me.GridColumn5.HeaderText = "Design code"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Width = NumericConstants.GetInt(290)
        '
        'GridColumn6
        '
        Me.GridColumn6.HeaderText = "Unit"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.Width = NumericConstants.GetInt(290)
        '
        'GridColumn7
        '
        Me.GridColumn7.HeaderText = "Design Group"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Width = NumericConstants.GetInt(290)
        '
        'GridColumn8
        '
        Me.GridColumn8.HeaderText = "Design Unit"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Width = NumericConstants.GetInt(290)
        '
        'GridColumn9
        '
        Me.GridColumn9.HeaderText = "Grade_Set"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.Width = NumericConstants.GetInt(290)
        '
        'GridColumn10
        '
        Me.GridColumn10.HeaderText = "Template_set"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn10.Width = NumericConstants.GetInt(290)
        '
        'GridColumn11
        '
        Me.GridColumn11.HeaderText = "Develop_Set"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.Width = NumericConstants.GetInt(290)
        '
        'GridColumn12
        '
        Me.GridColumn12.HeaderText = "Input_Set"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn12.Width = NumericConstants.GetInt(290)
        '
        'ResultsTabPage
        '
        Me.ResultsTabPage.Controls.Add(Me.ResultsGrid)
        Me.ResultsTabPage.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(68))
        Me.ResultsTabPage.Name = "ResultsTabPage"
        Me.ResultsTabPage.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(2))
        Me.ResultsTabPage.Size = New System.Drawing.Size(NumericConstants.GetInt(825), NumericConstants.GetInt(2088))
        Me.ResultsTabPage.TabIndex = NumericConstants.GetInt(0)
        Me.ResultsTabPage.Text = "Results"
        Me.ResultsTabPage.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'ResultsGrid
        '
        Me.ResultsGrid.AllowUserToAddRows = NumericConstants.GetInt(1) <> 0
        Me.ResultsGrid.AllowUserToDeleteRows = NumericConstants.GetInt(1) <> 0
        Me.ResultsGrid.BackgroundColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = NumericConstants.GetInt(3)
        Dim resultColumns As System.Windows.Forms.DataGridViewColumn() = New System.Windows.Forms.DataGridViewColumn(NumericConstants.GetInt(77) - 1) {}
        resultColumns(NumericConstants.GetInt(1)) = Me.GridColumn13
        resultColumns(NumericConstants.GetInt(0)) = Me.GridColumn14
        resultColumns(NumericConstants.GetInt(3)) = Me.GridColumn15
        resultColumns(NumericConstants.GetInt(2)) = Me.GridColumn11
        resultColumns(NumericConstants.GetInt(15)) = Me.GridColumn8
        resultColumns(NumericConstants.GetInt(16)) = Me.GridColumn4
        resultColumns(NumericConstants.GetInt(17)) = Me.GridColumn2
        resultColumns(NumericConstants.GetInt(18)) = Me.GridColumn1
        resultColumns(NumericConstants.GetInt(19)) = Me.GridColumn3
        resultColumns(NumericConstants.GetInt(20)) = Me.GridColumn6
        resultColumns(NumericConstants.GetInt(21)) = Me.GridColumn9
        resultColumns(NumericConstants.GetInt(22)) = Me.GridColumn7
        resultColumns(NumericConstants.GetInt(23)) = Me.GridColumn5
        resultColumns(NumericConstants.GetInt(24)) = Me.GridColumn16
        resultColumns(NumericConstants.GetInt(25)) = Me.GridColumn17
        resultColumns(NumericConstants.GetInt(26)) = Me.GridColumn18
        resultColumns(NumericConstants.GetInt(27)) = Me.GridColumn19
        resultColumns(NumericConstants.GetInt(28)) = Me.GridColumn20
        resultColumns(NumericConstants.GetInt(14)) = Me.GridColumn21
        resultColumns(NumericConstants.GetInt(66)) = Me.GridColumn22
        resultColumns(NumericConstants.GetInt(42)) = Me.GridColumn23
        resultColumns(NumericConstants.GetInt(67)) = Me.GridColumn24
        resultColumns(NumericConstants.GetInt(68)) = Me.GridColumn25
        resultColumns(NumericConstants.GetInt(69)) = Me.GridColumn26
        resultColumns(NumericConstants.GetInt(70)) = Me.GridColumn27
        resultColumns(NumericConstants.GetInt(71)) = Me.GridColumn28
        resultColumns(NumericConstants.GetInt(72)) = Me.GridColumn29
        resultColumns(NumericConstants.GetInt(73)) = Me.GridColumn30
        resultColumns(NumericConstants.GetInt(74)) = Me.GridColumn31
        resultColumns(NumericConstants.GetInt(75)) = Me.GridColumn32
        resultColumns(NumericConstants.GetInt(76)) = Me.GridColumn33
        resultColumns(NumericConstants.GetInt(43)) = Me.GridColumn34
        Me.ResultsGrid.Columns.AddRange(resultColumns)
        Me.ResultsGrid.Dock = NumericConstants.GetInt(16)
        Me.ResultsGrid.GridColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ResultsGrid.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(2))
        Me.ResultsGrid.Name = "ResultsGrid"
        Me.ResultsGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(2243), NumericConstants.GetInt(1067))
        Me.ResultsGrid.TabIndex = NumericConstants.GetInt(15)
        '
        'GridColumn13
        '
        Me.GridColumn13.HeaderText = "Column 13"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.Width = NumericConstants.GetInt(290)
        '
        'GridColumn14
        '
        Me.GridColumn14.HeaderText = "Column 14"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.Width = NumericConstants.GetInt(290)
        '
        'GridColumn15
        '
        Me.GridColumn15.HeaderText = "Column 15"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.Width = NumericConstants.GetInt(290)
        '
        'GridColumn16
        '
        Me.GridColumn16.HeaderText = "Column 16"
        Me.GridColumn16.Name = "GridColumn16"
        Me.GridColumn16.Width = NumericConstants.GetInt(290)
        '
        'GridColumn17
        '
        Me.GridColumn17.HeaderText = "Column 17"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.Width = NumericConstants.GetInt(290)
        '
        'GridColumn18
        '
        Me.GridColumn18.HeaderText = "Column 18"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.Width = NumericConstants.GetInt(290)
        '
        'GridColumn19
        '
        Me.GridColumn19.HeaderText = "Column 19"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.Width = NumericConstants.GetInt(290)
        '
        'GridColumn20
        '
        Me.GridColumn20.HeaderText = "Column 20"
        Me.GridColumn20.Name = "GridColumn20"
        '
        'GridColumn21
        '
        Me.GridColumn21.HeaderText = "Column 21"
        Me.GridColumn21.Name = "GridColumn21"
        Me.GridColumn21.Width = NumericConstants.GetInt(290)
        '
        'GridColumn22
        '
        Me.GridColumn22.HeaderText = "Column 18"
        Me.GridColumn22.Name = "GridColumn22"
        Me.GridColumn22.Width = NumericConstants.GetInt(290)
        '
        'GridColumn23
        '
        Me.GridColumn23.HeaderText = "Column 23"
        Me.GridColumn23.Name = "GridColumn23"
        Me.GridColumn23.Width = NumericConstants.GetInt(290)
        '
        'GridColumn24
        '
        Me.GridColumn24.HeaderText = "Column 24"
        Me.GridColumn24.Name = "GridColumn24"
        Me.GridColumn24.Width = NumericConstants.GetInt(290)
        '
        'GridColumn25
        '
        Me.GridColumn25.HeaderText = "Column 25"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.Width = NumericConstants.GetInt(290)
        '
        'GridColumn26
        '
        Me.GridColumn26.HeaderText = "Column 26"
        Me.GridColumn26.Name = "GridColumn26"
        Me.GridColumn26.Width = NumericConstants.GetInt(290)
        '
        'GridColumn27
        '
        Me.GridColumn27.HeaderText = "Column 27"
        Me.GridColumn27.Name = "GridColumn27"
        Me.GridColumn27.Width = NumericConstants.GetInt(290)
        '
        'GridColumn28
        '
        Me.GridColumn28.HeaderText = "Column 28"
        Me.GridColumn28.Name = "GridColumn28"
        Me.GridColumn28.Width = NumericConstants.GetInt(290)
        '
        'GridColumn29
        '
        Me.GridColumn29.HeaderText = "Column 29"
        Me.GridColumn29.Name = "GridColumn29"
        '
        'GridColumn30
        '
        Me.GridColumn30.HeaderText = "Column 30"
        Me.GridColumn30.Name = "GridColumn30"
        Me.GridColumn30.Width = NumericConstants.GetInt(290)
        '
        'GridColumn31
        '
        Me.GridColumn31.HeaderText = "Column 31"
        Me.GridColumn31.Name = "GridColumn31"
        Me.GridColumn31.Width = NumericConstants.GetInt(290)
        '
        'GridColumn32
        '
        Me.GridColumn32.HeaderText = "Column 32"
        Me.GridColumn32.Name = "GridColumn32"
        Me.GridColumn32.Width = NumericConstants.GetInt(290)
        '
        'GridColumn33
        '
        Me.GridColumn33.HeaderText = "Column 33"
        Me.GridColumn33.Name = "GridColumn33"
        Me.GridColumn33.Width = NumericConstants.GetInt(290)
        '
        'GridColumn34
        '
        Me.GridColumn34.HeaderText = "Column 34"
        Me.GridColumn34.Name = "GridColumn34"
        Me.GridColumn34.Width = NumericConstants.GetInt(290)
        '
        'GridColumn35
        '
        Me.GridColumn35.HeaderText = "Column 35"
        Me.GridColumn35.Name = "GridColumn35"
        Me.GridColumn35.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn35.Width = NumericConstants.GetInt(290)
        '
        'GridColumn36
        '
        Me.GridColumn36.HeaderText = "AutoRotate"
        Me.GridColumn36.Name = "GridColumn36"
        Me.GridColumn36.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn36.Width = NumericConstants.GetInt(290)
        '
        'GridColumn37
        '
        Me.GridColumn37.HeaderText = "RotateAngle"
        Me.GridColumn37.Name = "GridColumn37"
        Me.GridColumn37.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn37.Width = NumericConstants.GetInt(290)
        '
        'ProcessCptButton
        '
        Me.ProcessCptButton.Font = New System.Drawing.Font("Times New Roman", NumericConstants.GetFloat(10), NumericConstants.GetInt(0), NumericConstants.GetInt(2), CType(NumericConstants.GetInt(1), Byte))
        Me.ProcessCptButton.Location = New System.Drawing.Point(NumericConstants.GetInt(896), NumericConstants.GetInt(258))
        Me.ProcessCptButton.Name = "ProcessCptButton"
        Me.ProcessCptButton.Size = New System.Drawing.Size(NumericConstants.GetInt(308), NumericConstants.GetInt(82))
        Me.ProcessCptButton.TabIndex = NumericConstants.GetInt(70)
        Me.ProcessCptButton.Text = "Export desity:"
        Me.ProcessCptButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'GridColumn38
        '
        Me.GridColumn38.HeaderText = "Item_Set"
        Me.GridColumn38.Name = "GridColumn38"
        Me.GridColumn38.SortMode = NumericConstants.GetInt(1)
        Me.GridColumn38.Width = NumericConstants.GetInt(290)
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(864), NumericConstants.GetInt(66))
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(45), NumericConstants.GetInt(67))
        Me.InfoLabel.TabIndex = NumericConstants.GetInt(69)
        Me.InfoLabel.Text = "by"
        Me.InfoLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'NktTextBox
        '
        Me.NktTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(815), NumericConstants.GetInt(66))
        Me.NktTextBox.Name = "NktTextBox"
        Me.NktTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.NktTextBox.TabIndex = NumericConstants.GetInt(68)
        '
        'NktLabel
        '
        Me.NktLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(899), NumericConstants.GetInt(173))
        Me.NktLabel.Name = "NktLabel"
        Me.NktLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(67))
        Me.NktLabel.TabIndex = NumericConstants.GetInt(67)
        Me.NktLabel.Text = "Nkt:"
        Me.NktLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'GrpEnable
        '
        Me.GrpEnable.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.GrpEnable.Controls.Add(Me.SecondLabel)
        Me.GrpEnable.Controls.Add(Me.ThirdLabel)
        Me.GrpEnable.Controls.Add(Me.YTextBox)
        Me.GrpEnable.Controls.Add(Me.FourthLabel)
        Me.GrpEnable.Controls.Add(Me.FifthLabel)
        Me.GrpEnable.Controls.Add(Me.XTextBox)
        Me.GrpEnable.Controls.Add(Me.SixthLabel)
        Me.GrpEnable.Controls.Add(Me.SeventhLabel)
        Me.GrpEnable.Controls.Add(Me.ZTextBox)
        Me.GrpEnable.Controls.Add(Me.ProcessCptButton)
        Me.GrpEnable.Controls.Add(Me.InfoLabel)
        Me.GrpEnable.Controls.Add(Me.NktTextBox)
        Me.GrpEnable.Controls.Add(Me.NktLabel)
        Me.GrpEnable.Controls.Add(Me.DescriptionLabel)
        Me.GrpEnable.Controls.Add(Me.NoteLabel)
        Me.GrpEnable.Controls.Add(Me.UnitLabel)
        Me.GrpEnable.Controls.Add(Me.ValueLabel)
        Me.GrpEnable.Controls.Add(Me.CaptionLabel)
        Me.GrpEnable.Controls.Add(Me.TestDepthTextBox)
        Me.GrpEnable.Controls.Add(Me.WaterDepthTextBox)
        Me.GrpEnable.Controls.Add(Me.CommentTextBox)
        Me.GrpEnable.Controls.Add(Me.NameTextBox)
        Me.GrpEnable.Dock = NumericConstants.GetInt(0)
        Me.GrpEnable.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.GrpEnable.Location = New System.Drawing.Point(NumericConstants.GetInt(1523), NumericConstants.GetInt(1))
        Me.GrpEnable.Name = "GrpEnable"
        Me.GrpEnable.Size = New System.Drawing.Size(NumericConstants.GetInt(814), NumericConstants.GetInt(305))
        Me.GrpEnable.TabIndex = NumericConstants.GetInt(27)
        Me.GrpEnable.TabStop = NumericConstants.GetInt(1) <> 0
        Me.GrpEnable.Text = "Design group:"
        '
        'SecondLabel
        '
        Me.SecondLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2244), NumericConstants.GetInt(290))
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.SecondLabel.TabIndex = NumericConstants.GetInt(78)
        Me.SecondLabel.Text = "Time execute:"
        Me.SecondLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2245), NumericConstants.GetInt(286))
        Me.ThirdLabel.Name = "ThirdLabel"
        Me.ThirdLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.ThirdLabel.TabIndex = NumericConstants.GetInt(77)
        Me.ThirdLabel.Text = "Secon"
        '
        'YTextBox
        '
        Me.YTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1606), NumericConstants.GetInt(342))
        Me.YTextBox.Name = "YTextBox"
        Me.YTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.YTextBox.TabIndex = NumericConstants.GetInt(43)
        '
        'FourthLabel
        '
        Me.FourthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2244), NumericConstants.GetInt(82))
        Me.FourthLabel.Name = "FourthLabel"
        Me.FourthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.FourthLabel.TabIndex = NumericConstants.GetInt(76)
        Me.FourthLabel.Text = "Amount section:"
        Me.FourthLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'FifthLabel
        '
        Me.FifthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2245), NumericConstants.GetInt(37))
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.FifthLabel.TabIndex = NumericConstants.GetInt(75)
        Me.FifthLabel.Text = "Secon"
        '
        'XTextBox
        '
        Me.XTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1606), NumericConstants.GetInt(256))
        Me.XTextBox.Name = "XTextBox"
        Me.XTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.XTextBox.TabIndex = NumericConstants.GetInt(74)
        '
        'SixthLabel
        '
        Me.SixthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2103), NumericConstants.GetInt(22))
        Me.SixthLabel.Name = "SixthLabel"
        Me.SixthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(67))
        Me.SixthLabel.TabIndex = NumericConstants.GetInt(73)
        Me.SixthLabel.Text = "Time initial :"
        Me.SixthLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'SeventhLabel
        '
        Me.SeventhLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2245), NumericConstants.GetInt(25))
        Me.SeventhLabel.Name = "SeventhLabel"
        Me.SeventhLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.SeventhLabel.TabIndex = NumericConstants.GetInt(72)
        Me.SeventhLabel.Text = "Secon"
        '
        'ZTextBox
        '
        Me.ZTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1606), NumericConstants.GetInt(23))
        Me.ZTextBox.Name = "ZTextBox"
        Me.ZTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.ZTextBox.TabIndex = NumericConstants.GetInt(71)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(899), NumericConstants.GetInt(66))
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(67))
        Me.DescriptionLabel.TabIndex = NumericConstants.GetInt(42)
        Me.DescriptionLabel.Text = "Description:"
        Me.DescriptionLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(28), NumericConstants.GetInt(37))
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(257))
        Me.NoteLabel.TabIndex = NumericConstants.GetInt(66)
        Me.NoteLabel.Text = "Note:"
        Me.NoteLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(28), NumericConstants.GetInt(66))
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(830), NumericConstants.GetInt(67))
        Me.UnitLabel.TabIndex = NumericConstants.GetInt(14)
        Me.UnitLabel.Text = "Unit:"
        Me.UnitLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2085), NumericConstants.GetInt(54))
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.ValueLabel.TabIndex = NumericConstants.GetInt(27)
        Me.ValueLabel.Text = "Secon"
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2085), NumericConstants.GetInt(70))
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.CaptionLabel.TabIndex = NumericConstants.GetInt(26)
        Me.CaptionLabel.Text = "Secon"
        '
        'TestDepthTextBox
        '
        Me.TestDepthTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(885), NumericConstants.GetInt(173))
        Me.TestDepthTextBox.Name = "TestDepthTextBox"
        Me.TestDepthTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.TestDepthTextBox.TabIndex = NumericConstants.GetInt(19)
        '
        'WaterDepthTextBox
        '
        Me.WaterDepthTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(885), NumericConstants.GetInt(42))
        Me.WaterDepthTextBox.Name = "WaterDepthTextBox"
        Me.WaterDepthTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.WaterDepthTextBox.TabIndex = NumericConstants.GetInt(18)
        '
        'CommentTextBox
        '
        Me.CommentTextBox.Enabled = NumericConstants.GetInt(1) <> 0
        Me.CommentTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(54))
        Me.CommentTextBox.Name = "CommentTextBox"
        Me.CommentTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(42))
        Me.CommentTextBox.TabIndex = NumericConstants.GetInt(15)
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(34), NumericConstants.GetInt(42))
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(42))
        Me.NameTextBox.TabIndex = NumericConstants.GetInt(3)
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.OkButton)
        Me.Panel.Controls.Add(Me.SecondButton2)
        Me.Panel.Controls.Add(Me.CptGroup)
        Me.Panel.Dock = NumericConstants.GetInt(3)
        Me.Panel.Location = New System.Drawing.Point(NumericConstants.GetInt(1), NumericConstants.GetInt(2241))
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(NumericConstants.GetInt(2246), NumericConstants.GetInt(305))
        Me.Panel.TabIndex = NumericConstants.GetInt(28)
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2247), NumericConstants.GetInt(28))
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(259))
        Me.OkButton.TabIndex = NumericConstants.GetInt(22)
        Me.OkButton.Text = "Lưu thiết kế"
        Me.OkButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'SecondButton2
        '
        Me.SecondButton2.Location = New System.Drawing.Point(NumericConstants.GetInt(2248), NumericConstants.GetInt(28))
        Me.SecondButton2.Name = "SecondButton2"
        Me.SecondButton2.Size = New System.Drawing.Size(NumericConstants.GetInt(344), NumericConstants.GetInt(259))
        Me.SecondButton2.TabIndex = NumericConstants.GetInt(21)
        Me.SecondButton2.Text = "Đọc từ file thiết kế"
        Me.SecondButton2.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'CptGroup
        '
        Me.CptGroup.Controls.Add(Me.FirstOptionCheck)
        Me.CptGroup.Controls.Add(Me.SecondOptionCheck)
        Me.CptGroup.Controls.Add(Me.FirstLabel)
        Me.CptGroup.Controls.Add(Me.FirstTextBox)
        Me.CptGroup.Controls.Add(Me.AutoSaveCheck)
        Me.CptGroup.Controls.Add(Me.EditButton)
        Me.CptGroup.Controls.Add(Me.ActionButton)
        Me.CptGroup.Controls.Add(Me.EnableCheck)
        Me.CptGroup.Controls.Add(Me.DepthLabel)
        Me.CptGroup.Controls.Add(Me.NameTextBox2)
        Me.CptGroup.Controls.Add(Me.OptionCheck)
        Me.CptGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.CptGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(17))
        Me.CptGroup.Name = "CptGroup"
        Me.CptGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(816), NumericConstants.GetInt(295))
        Me.CptGroup.TabIndex = NumericConstants.GetInt(20)
        Me.CptGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.CptGroup.Text = "Option:"
        '
        'FirstLabel
        '
        Me.FirstLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(1583), NumericConstants.GetInt(14))
        Me.FirstLabel.Name = "FirstLabel"
        Me.FirstLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(285), NumericConstants.GetInt(27))
        Me.FirstLabel.TabIndex = NumericConstants.GetInt(74)
        Me.FirstLabel.Text = "Auto check:"
        Me.FirstLabel.TextAlign = NumericConstants.GetInt(291)
        '
        'FirstTextBox
        '
        Me.FirstTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(2249), NumericConstants.GetInt(27))
        Me.FirstTextBox.Name = "FirstTextBox"
        Me.FirstTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.FirstTextBox.TabIndex = NumericConstants.GetInt(73)
        Me.FirstTextBox.Text = "1"
        '
        'AutoSaveCheck
        '
        Me.AutoSaveCheck.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.AutoSaveCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(2250), NumericConstants.GetInt(260))
        Me.AutoSaveCheck.Name = "AutoSaveCheck"
        Me.AutoSaveCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(396), NumericConstants.GetInt(28))
        Me.AutoSaveCheck.TabIndex = NumericConstants.GetInt(72)
        Me.AutoSaveCheck.Text = "Tối ưu khối lượng"
        Me.AutoSaveCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(NumericConstants.GetInt(381), NumericConstants.GetInt(258))
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(69))
        Me.EditButton.TabIndex = NumericConstants.GetInt(71)
        Me.EditButton.Tag = "Thiết kế liên tục, và lưu lại kết quả tốt nhất"
        Me.EditButton.Text = "Thoát kết quả thiết kế"
        Me.EditButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'ActionButton
        '
        Me.ActionButton.Location = New System.Drawing.Point(NumericConstants.GetInt(381), NumericConstants.GetInt(24))
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.Size = New System.Drawing.Size(NumericConstants.GetInt(384), NumericConstants.GetInt(69))
        Me.ActionButton.TabIndex = NumericConstants.GetInt(70)
        Me.ActionButton.Tag = "Thử từng giá trị đưa ra"
        Me.ActionButton.Text = "Bắt đầu chạy khảo sát"
        Me.ActionButton.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'EnableCheck
        '
        Me.EnableCheck.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.EnableCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(393), NumericConstants.GetInt(54))
        Me.EnableCheck.Name = "EnableCheck"
        Me.EnableCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(829), NumericConstants.GetInt(28))
        Me.EnableCheck.TabIndex = NumericConstants.GetInt(69)
        Me.EnableCheck.Text = "Tự động khai báo dữ liệu"
        Me.EnableCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2251), NumericConstants.GetInt(66))
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.DepthLabel.TabIndex = NumericConstants.GetInt(68)
        Me.DepthLabel.Text = "Secon"
        '
        'NameTextBox2
        '
        Me.NameTextBox2.Location = New System.Drawing.Point(NumericConstants.GetInt(1590), NumericConstants.GetInt(27))
        Me.NameTextBox2.Name = "NameTextBox2"
        Me.NameTextBox2.Size = New System.Drawing.Size(NumericConstants.GetInt(332), NumericConstants.GetInt(42))
        Me.NameTextBox2.TabIndex = NumericConstants.GetInt(67)
        '
        'OptionCheck
        '
        Me.OptionCheck.AutoSize = NumericConstants.GetInt(0) <> 0
        Me.OptionCheck.Checked = NumericConstants.GetInt(0) <> 0
        Me.OptionCheck.CheckState = NumericConstants.GetInt(0)
        Me.OptionCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(393), NumericConstants.GetInt(25))
        Me.OptionCheck.Name = "OptionCheck"
        Me.OptionCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(322), NumericConstants.GetInt(76))
        Me.OptionCheck.TabIndex = NumericConstants.GetInt(42)
        Me.OptionCheck.Text = "Thử từng bộ giá trị lựa chọn"
        Me.OptionCheck.TextAlign = NumericConstants.GetInt(1084)
        Me.OptionCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Show_Index"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.SortMode = NumericConstants.GetInt(1)
        Me.NameColumn.Width = NumericConstants.GetInt(290)
        '
        'CptGrid
        '
        Me.CptGrid.AllowUserToAddRows = NumericConstants.GetInt(1) <> 0
        Me.CptGrid.AllowUserToDeleteRows = NumericConstants.GetInt(1) <> 0
        Me.CptGrid.BackgroundColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.CptGrid.ColumnHeadersHeightSizeMode = NumericConstants.GetInt(3)
        Dim cptColumns As System.Windows.Forms.DataGridViewColumn() = New System.Windows.Forms.DataGridViewColumn(NumericConstants.GetInt(23) - 1) {}
        cptColumns(NumericConstants.GetInt(1)) = Me.NameColumn
        cptColumns(NumericConstants.GetInt(0)) = Me.DepthColumn
        cptColumns(NumericConstants.GetInt(3)) = Me.TimeColumn
        cptColumns(NumericConstants.GetInt(2)) = Me.ValueColumn
        cptColumns(NumericConstants.GetInt(15)) = Me.UnitColumn
        cptColumns(NumericConstants.GetInt(16)) = Me.NoteColumn
        cptColumns(NumericConstants.GetInt(17)) = Me.GridColumn38
        cptColumns(NumericConstants.GetInt(18)) = Me.GridColumn37
        cptColumns(NumericConstants.GetInt(19)) = Me.GridColumn36
        cptColumns(NumericConstants.GetInt(20)) = Me.GridColumn35
        cptColumns(NumericConstants.GetInt(21)) = Me.GridColumn12
        cptColumns(NumericConstants.GetInt(22)) = Me.GridColumn10
        Me.CptGrid.Columns.AddRange(cptColumns)
        Me.CptGrid.Dock = NumericConstants.GetInt(16)
        Me.CptGrid.GridColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.CptGrid.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(2))
        Me.CptGrid.Name = "CptGrid"
        Me.CptGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(2243), NumericConstants.GetInt(1067))
        Me.CptGrid.TabIndex = NumericConstants.GetInt(16)
        '
        'DepthColumn
        '
        Me.DepthColumn.HeaderText = "Show Type"
        Me.DepthColumn.Name = "DepthColumn"
        Me.DepthColumn.Width = NumericConstants.GetInt(290)
        '
        'TimeColumn
        '
        Me.TimeColumn.HeaderText = "Show Angle"
        Me.TimeColumn.Name = "TimeColumn"
        Me.TimeColumn.Width = NumericConstants.GetInt(290)
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "Typicals"
        Me.ValueColumn.Name = "ValueColumn"
        Me.ValueColumn.Width = NumericConstants.GetInt(290)
        '
        'UnitColumn
        '
        Me.UnitColumn.HeaderText = "Unit"
        Me.UnitColumn.Name = "UnitColumn"
        Me.UnitColumn.SortMode = NumericConstants.GetInt(1)
        Me.UnitColumn.Width = NumericConstants.GetInt(290)
        '
        'NoteColumn
        '
        Me.NoteColumn.HeaderText = "Note"
        Me.NoteColumn.Name = "NoteColumn"
        Me.NoteColumn.SortMode = NumericConstants.GetInt(1)
        Me.NoteColumn.Width = NumericConstants.GetInt(290)
        '
        'TabPageCpt
        '
        Me.TabPageCpt.Controls.Add(Me.CptGrid)
        Me.TabPageCpt.Location = New System.Drawing.Point(NumericConstants.GetInt(15), NumericConstants.GetInt(68))
        Me.TabPageCpt.Name = "TabPageCpt"
        Me.TabPageCpt.Padding = New System.Windows.Forms.Padding(NumericConstants.GetInt(2))
        Me.TabPageCpt.Size = New System.Drawing.Size(NumericConstants.GetInt(825), NumericConstants.GetInt(2088))
        Me.TabPageCpt.TabIndex = NumericConstants.GetInt(1)
        Me.TabPageCpt.Text = "Line_Database"
        Me.TabPageCpt.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'TabControlCpt
        '
        Me.TabControlCpt.Controls.Add(Me.TabPageCpt)
        Me.TabControlCpt.Controls.Add(Me.ResultsTabPage)
        Me.TabControlCpt.Dock = NumericConstants.GetInt(16)
        Me.TabControlCpt.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(27))
        Me.TabControlCpt.Name = "TabControlCpt"
        Me.TabControlCpt.SelectedIndex = NumericConstants.GetInt(1)
        Me.TabControlCpt.Size = New System.Drawing.Size(NumericConstants.GetInt(2252), NumericConstants.GetInt(2092))
        Me.TabControlCpt.TabIndex = NumericConstants.GetInt(16)
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.TabControlCpt)
        Me.SettingsGroup.Dock = NumericConstants.GetInt(16)
        Me.SettingsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SettingsGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(1523), NumericConstants.GetInt(305))
        Me.SettingsGroup.Name = "SettingsGroup"
        Me.SettingsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(814), NumericConstants.GetInt(2077))
        Me.SettingsGroup.TabIndex = NumericConstants.GetInt(14)
        Me.SettingsGroup.TabStop = NumericConstants.GetInt(1) <> 0
        Me.SettingsGroup.Text = "Auto run:"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'FirstOptionCheck
        '
        Me.FirstOptionCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(19), NumericConstants.GetInt(27))
        Me.FirstOptionCheck.Name = "FirstOptionCheck"
        Me.FirstOptionCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(299), NumericConstants.GetInt(42))
        Me.FirstOptionCheck.TabIndex = NumericConstants.GetInt(77)
        Me.FirstOptionCheck.Text = "Translate By"
        Me.FirstOptionCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'SecondOptionCheck
        '
        Me.SecondOptionCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(79))
        Me.SecondOptionCheck.Name = "SecondOptionCheck"
        Me.SecondOptionCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(1518), NumericConstants.GetInt(259))
        Me.SecondOptionCheck.TabIndex = NumericConstants.GetInt(43)
        Me.SecondOptionCheck.Text = "- Hiện tại chỉ tự động trên giao diện hệ thống chưa chạy đa luồng (A.I) trong qu" & "á trình tính toán thủy văn, thủy lực. Bởi tôi là cá nhân, rất vất vả trong việc " & "tìm tòi và đáp ứng các sản phẩm lên sáng tạo trong đa Lĩnh vực;Mong người nào " & "muốn giúp đỡ tôi thì thông cảm và mời tham gia cùng nhau để thực hiện!"
        Me.SecondOptionCheck.UseVisualStyleBackColor = NumericConstants.GetInt(0) <> 0
        '
        'CptForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = NumericConstants.GetInt(0)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2246), NumericConstants.GetInt(901))
        Me.Controls.Add(Me.SettingsGroup)
        Me.Controls.Add(Me.GrpEnable)
        Me.Controls.Add(Me.PrimaryGroupBox)
        Me.Controls.Add(Me.Panel)
        Me.MinimizeBox = NumericConstants.GetInt(1) <> 0
        Me.Name = "CptForm"
        Me.ShowIcon = NumericConstants.GetInt(1) <> 0
        Me.ShowInTaskbar = NumericConstants.GetInt(1) <> 0
        Me.Text = "Develop Parameters:"
        Me.PrimaryGroupBox.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.ResultsTabPage.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpEnable.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.GrpEnable.PerformLayout()
        Me.Panel.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.CptGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.CptGroup.PerformLayout()
        CType(Me.CptGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageCpt.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.TabControlCpt.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.SettingsGroup.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)

    End Sub
End Class
