<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_CPT2
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.CptListGroup = New System.Windows.Forms.GroupBox()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.ImportGregButton = New System.Windows.Forms.Button()
        Me.CptListBox = New System.Windows.Forms.ListBox()
        Me.CptDataGroup = New System.Windows.Forms.GroupBox()
        Me.ProcessButton = New System.Windows.Forms.Button()
        Me.NktLabel = New System.Windows.Forms.Label()
        Me.NktTextBox = New System.Windows.Forms.TextBox()
        Me.TestDepthLabel = New System.Windows.Forms.Label()
        Me.WaterDepthLabel = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.SampleCountLabel = New System.Windows.Forms.Label()
        Me.DepthUnitLabel = New System.Windows.Forms.Label()
        Me.WaterUnitLabel = New System.Windows.Forms.Label()
        Me.TestDepthTextBox = New System.Windows.Forms.TextBox()
        Me.WaterDepthTextBox = New System.Windows.Forms.TextBox()
        Me.SampleCountTextBox = New System.Windows.Forms.TextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ProcessOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.RunButton = New System.Windows.Forms.Button()
        Me.ReviewButton = New System.Windows.Forms.Button()
        Me.ApplyCheckBox = New System.Windows.Forms.CheckBox()
        Me.ValueUnitLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.ValueCheckBox = New System.Windows.Forms.CheckBox()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.SummaryTab = New System.Windows.Forms.TabPage()
        Me.SummaryGrid = New System.Windows.Forms.DataGridView()
        Me.SummaryStartDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryEndDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryColorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanQtColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanFrictionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanPhiColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanSuColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanGammaColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanOcrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanEsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanDrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SummaryMeanN60Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsTab = New System.Windows.Forms.TabPage()
        Me.DetailsGrid = New System.Windows.Forms.DataGridView()
        Me.DetailsStartDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsEndDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsColorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanQtColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanFrictionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanPhiColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanSuColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanGammaColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanOcrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanEsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanDrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanN60Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanIcColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanG0Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanKsbtColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsMeanSuRatioColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsSbtnDescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsSbtnColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevSuColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevPhiColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevDrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevQtColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevOcrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevN60Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevMColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevKsbtColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevGammaColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevFrictionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevG0Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevSuRatioColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsStdDevEsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DetailsRemarkColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImportFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ImportTabButton = New System.Windows.Forms.Button()
        Me.CptListGroup.SuspendLayout()
        Me.CptDataGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.ProcessOptionsGroup.SuspendLayout()
        Me.GridGroup.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.SummaryTab.SuspendLayout()
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsTab.SuspendLayout()
        CType(Me.DetailsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CptListGroup
        '
        Me.CptListGroup.Controls.Add(Me.ImportTabButton)
        Me.CptListGroup.Controls.Add(Me.DeleteButton)
        Me.CptListGroup.Controls.Add(Me.ImportGregButton)
        Me.CptListGroup.Controls.Add(Me.CptListBox)
        Me.CptListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.CptListGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.CptListGroup.Location = New System.Drawing.Point(0, 0)
        Me.CptListGroup.Name = "gez"
        Me.CptListGroup.Size = New System.Drawing.Size(1523, 5154)
        Me.CptListGroup.TabIndex = 11
        Me.CptListGroup.TabStop = False
        Me.CptListGroup.Text = "Select Project Point"
        '
        'DeleteButton
        '
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Location = New System.Drawing.Point(7, 3137)
        Me.DeleteButton.Name = "Button3"
        Me.DeleteButton.Size = New System.Drawing.Size(1520, 23)
        Me.DeleteButton.TabIndex = 2
        Me.DeleteButton.Text = "Delete CPT"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'ImportGregButton
        '
        Me.ImportGregButton.Location = New System.Drawing.Point(7, 1576)
        Me.ImportGregButton.Name = "BTN_ImportGreg"
        Me.ImportGregButton.Size = New System.Drawing.Size(1520, 23)
        Me.ImportGregButton.TabIndex = 1
        Me.ImportGregButton.Text = "Import From Tab file"
        Me.ImportGregButton.UseVisualStyleBackColor = True
        '
        'CptListBox
        '
        Me.CptListBox.FormattingEnabled = True
        Me.CptListBox.Location = New System.Drawing.Point(6, 17)
        Me.CptListBox.Name = "LST_CPT"
        Me.CptListBox.Size = New System.Drawing.Size(1520, 1583)
        Me.CptListBox.TabIndex = 0
        '
        'CptDataGroup
        '
        Me.CptDataGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.CptDataGroup.Controls.Add(Me.ProcessButton)
        Me.CptDataGroup.Controls.Add(Me.NktLabel)
        Me.CptDataGroup.Controls.Add(Me.NktTextBox)
        Me.CptDataGroup.Controls.Add(Me.TestDepthLabel)
        Me.CptDataGroup.Controls.Add(Me.WaterDepthLabel)
        Me.CptDataGroup.Controls.Add(Me.NameLabel)
        Me.CptDataGroup.Controls.Add(Me.SampleCountLabel)
        Me.CptDataGroup.Controls.Add(Me.DepthUnitLabel)
        Me.CptDataGroup.Controls.Add(Me.WaterUnitLabel)
        Me.CptDataGroup.Controls.Add(Me.TestDepthTextBox)
        Me.CptDataGroup.Controls.Add(Me.WaterDepthTextBox)
        Me.CptDataGroup.Controls.Add(Me.SampleCountTextBox)
        Me.CptDataGroup.Controls.Add(Me.NameTextBox)
        Me.CptDataGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.CptDataGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.CptDataGroup.Location = New System.Drawing.Point(1523, 0)
        Me.CptDataGroup.Name = "gfd"
        Me.CptDataGroup.Size = New System.Drawing.Size(5155, 305)
        Me.CptDataGroup.TabIndex = 12
        Me.CptDataGroup.TabStop = False
        Me.CptDataGroup.Text = "CPT Data"
        '
        'ProcessButton
        '
        Me.ProcessButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessButton.Location = New System.Drawing.Point(2098, 260)
        Me.ProcessButton.Name = "BTN_ProcessCPT"
        Me.ProcessButton.Size = New System.Drawing.Size(318, 82)
        Me.ProcessButton.TabIndex = 24
        Me.ProcessButton.Text = "Process CPT Data"
        Me.ProcessButton.UseVisualStyleBackColor = True
        '
        'NktLabel
        '
        Me.NktLabel.Location = New System.Drawing.Point(864, 19)
        Me.NktLabel.Name = "Label3"
        Me.NktLabel.Size = New System.Drawing.Size(45, 21)
        Me.NktLabel.TabIndex = 23
        Me.NktLabel.Text = "Nkt"
        Me.NktLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NktTextBox
        '
        Me.NktTextBox.Location = New System.Drawing.Point(815, 19)
        Me.NktTextBox.Name = "TXT_Nkt"
        Me.NktTextBox.Size = New System.Drawing.Size(332, 20)
        Me.NktTextBox.TabIndex = 22
        '
        'TestDepthLabel
        '
        Me.TestDepthLabel.Location = New System.Drawing.Point(899, 173)
        Me.TestDepthLabel.Name = "Label6"
        Me.TestDepthLabel.Size = New System.Drawing.Size(830, 21)
        Me.TestDepthLabel.TabIndex = 21
        Me.TestDepthLabel.Text = "Water level in ground model [length unit]"
        Me.TestDepthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WaterDepthLabel
        '
        Me.WaterDepthLabel.Location = New System.Drawing.Point(899, 19)
        Me.WaterDepthLabel.Name = "Label24"
        Me.WaterDepthLabel.Size = New System.Drawing.Size(830, 21)
        Me.WaterDepthLabel.TabIndex = 20
        Me.WaterDepthLabel.Text = "Test depth in the ground model  [length unit]"
        Me.WaterDepthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(17, 37)
        Me.NameLabel.Name = "TXTUnitsMin"
        Me.NameLabel.Size = New System.Drawing.Size(830, 257)
        Me.NameLabel.TabIndex = 19
        Me.NameLabel.Text = "CPT spatial coordinates related to the offset point and water line as defined in " &
    "the  Project Menu"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SampleCountLabel
        '
        Me.SampleCountLabel.Location = New System.Drawing.Point(17, 19)
        Me.SampleCountLabel.Name = "Label1"
        Me.SampleCountLabel.Size = New System.Drawing.Size(830, 21)
        Me.SampleCountLabel.TabIndex = 18
        Me.SampleCountLabel.Text = "CPT Name"
        Me.SampleCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DepthUnitLabel
        '
        Me.DepthUnitLabel.Location = New System.Drawing.Point(2085, 54)
        Me.DepthUnitLabel.Name = "Label2"
        Me.DepthUnitLabel.Size = New System.Drawing.Size(77, 16)
        Me.DepthUnitLabel.TabIndex = 16
        Me.DepthUnitLabel.Text = "Label2"
        '
        'WaterUnitLabel
        '
        Me.WaterUnitLabel.Location = New System.Drawing.Point(2085, 24)
        Me.WaterUnitLabel.Name = "Label5"
        Me.WaterUnitLabel.Size = New System.Drawing.Size(77, 16)
        Me.WaterUnitLabel.TabIndex = 15
        Me.WaterUnitLabel.Text = "Label2"
        '
        'TestDepthTextBox
        '
        Me.TestDepthTextBox.Location = New System.Drawing.Point(885, 173)
        Me.TestDepthTextBox.Name = "TXTtestDepth"
        Me.TestDepthTextBox.Size = New System.Drawing.Size(332, 20)
        Me.TestDepthTextBox.TabIndex = 8
        '
        'WaterDepthTextBox
        '
        Me.WaterDepthTextBox.Location = New System.Drawing.Point(885, 20)
        Me.WaterDepthTextBox.Name = "TXTWaterDepth"
        Me.WaterDepthTextBox.Size = New System.Drawing.Size(332, 20)
        Me.WaterDepthTextBox.TabIndex = 7
        '
        'SampleCountTextBox
        '
        Me.SampleCountTextBox.Enabled = False
        Me.SampleCountTextBox.Location = New System.Drawing.Point(34, 54)
        Me.SampleCountTextBox.Name = "TXTSamples"
        Me.SampleCountTextBox.Size = New System.Drawing.Size(390, 20)
        Me.SampleCountTextBox.TabIndex = 4
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(34, 20)
        Me.NameTextBox.Name = "TXTname"
        Me.NameTextBox.Size = New System.Drawing.Size(289, 20)
        Me.NameTextBox.TabIndex = 2
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CloseButton)
        Me.ButtonPanel.Controls.Add(Me.ProcessOptionsGroup)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 5154)
        Me.ButtonPanel.Name = "gfl"
        Me.ButtonPanel.Size = New System.Drawing.Size(5156, 305)
        Me.ButtonPanel.TabIndex = 13
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2247, 17)
        Me.OkButton.Name = "Button2"
        Me.OkButton.Size = New System.Drawing.Size(344, 259)
        Me.OkButton.TabIndex = 11
        Me.OkButton.Text = "&Cancel"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(2248, 17)
        Me.CloseButton.Name = "BTN_Ok"
        Me.CloseButton.Size = New System.Drawing.Size(344, 259)
        Me.CloseButton.TabIndex = 10
        Me.CloseButton.Text = "&OK"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ProcessOptionsGroup
        '
        Me.ProcessOptionsGroup.Controls.Add(Me.RunButton)
        Me.ProcessOptionsGroup.Controls.Add(Me.ReviewButton)
        Me.ProcessOptionsGroup.Controls.Add(Me.ApplyCheckBox)
        Me.ProcessOptionsGroup.Controls.Add(Me.ValueUnitLabel)
        Me.ProcessOptionsGroup.Controls.Add(Me.ValueTextBox)
        Me.ProcessOptionsGroup.Controls.Add(Me.ValueCheckBox)
        Me.ProcessOptionsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.ProcessOptionsGroup.Location = New System.Drawing.Point(3, 6)
        Me.ProcessOptionsGroup.Name = "gfo"
        Me.ProcessOptionsGroup.Size = New System.Drawing.Size(2281, 295)
        Me.ProcessOptionsGroup.TabIndex = 9
        Me.ProcessOptionsGroup.TabStop = False
        Me.ProcessOptionsGroup.Text = "Set number of strata to be used for processing"
        '
        'RunButton
        '
        Me.RunButton.Location = New System.Drawing.Point(10, 261)
        Me.RunButton.Name = "Button4"
        Me.RunButton.Size = New System.Drawing.Size(1555, 23)
        Me.RunButton.TabIndex = 25
        Me.RunButton.Tag = "One Only"
        Me.RunButton.Text = "Process CPT in Sections from offshore raybase"
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'ReviewButton
        '
        Me.ReviewButton.Location = New System.Drawing.Point(10, 19)
        Me.ReviewButton.Name = "Button1"
        Me.ReviewButton.Size = New System.Drawing.Size(1555, 23)
        Me.ReviewButton.TabIndex = 24
        Me.ReviewButton.Tag = "One Only"
        Me.ReviewButton.Text = "Process CPT in Sections from offshore mid raydepth"
        Me.ReviewButton.UseVisualStyleBackColor = True
        '
        'ApplyCheckBox
        '
        Me.ApplyCheckBox.AutoSize = True
        Me.ApplyCheckBox.Location = New System.Drawing.Point(1572, 293)
        Me.ApplyCheckBox.Name = "CheckBox2"
        Me.ApplyCheckBox.Size = New System.Drawing.Size(829, 17)
        Me.ApplyCheckBox.TabIndex = 23
        Me.ApplyCheckBox.Text = "Process whole depth at onshore section"
        Me.ApplyCheckBox.UseVisualStyleBackColor = True
        '
        'ValueUnitLabel
        '
        Me.ValueUnitLabel.Location = New System.Drawing.Point(449, 27)
        Me.ValueUnitLabel.Name = "Label4"
        Me.ValueUnitLabel.Size = New System.Drawing.Size(77, 16)
        Me.ValueUnitLabel.TabIndex = 22
        Me.ValueUnitLabel.Text = "Label2"
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(807, 24)
        Me.ValueTextBox.Name = "TXT_CPT_TestDepth"
        Me.ValueTextBox.Size = New System.Drawing.Size(332, 20)
        Me.ValueTextBox.TabIndex = 21
        '
        'ValueCheckBox
        '
        Me.ValueCheckBox.AutoSize = True
        Me.ValueCheckBox.Checked = True
        Me.ValueCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ValueCheckBox.Location = New System.Drawing.Point(1572, 19)
        Me.ValueCheckBox.Name = "CheckBox1"
        Me.ValueCheckBox.Size = New System.Drawing.Size(322, 30)
        Me.ValueCheckBox.TabIndex = 20
        Me.ValueCheckBox.Text = "Process whole depth at onshore section"
        Me.ValueCheckBox.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ValueCheckBox.UseVisualStyleBackColor = True
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.MainTabControl)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(71, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.GridGroup.Location = New System.Drawing.Point(1523, 305)
        Me.GridGroup.Name = "gfv"
        Me.GridGroup.Size = New System.Drawing.Size(5155, 879)
        Me.GridGroup.TabIndex = 14
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "CPT Records"
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.SummaryTab)
        Me.MainTabControl.Controls.Add(Me.DetailsTab)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(3, 16)
        Me.MainTabControl.Name = "gfw"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(5157, 3301)
        Me.MainTabControl.TabIndex = 5
        '
        'SummaryTab
        '
        Me.SummaryTab.Controls.Add(Me.SummaryGrid)
        Me.SummaryTab.Location = New System.Drawing.Point(4, 22)
        Me.SummaryTab.Name = "gfx"
        Me.SummaryTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SummaryTab.Size = New System.Drawing.Size(2247, 2108)
        Me.SummaryTab.TabIndex = 0
        Me.SummaryTab.Text = "cyclic normalized CPT's"
        Me.SummaryTab.UseVisualStyleBackColor = True
        '
        'SummaryGrid
        '
        Me.SummaryGrid.AllowUserToAddRows = False
        Me.SummaryGrid.AllowUserToDeleteRows = False
        Me.SummaryGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.SummaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SummaryGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SummaryStartDepthColumn, Me.SummaryEndDepthColumn, Me.SummaryColorColumn, Me.SummaryMeanQtColumn, Me.SummaryMeanFrictionColumn, Me.SummaryMeanPhiColumn, Me.SummaryMeanSuColumn, Me.SummaryMeanGammaColumn, Me.SummaryMeanOcrColumn, Me.SummaryMeanEsColumn, Me.SummaryMeanDrColumn, Me.SummaryMeanN60Column})
        Me.SummaryGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SummaryGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.SummaryGrid.Location = New System.Drawing.Point(3, 3)
        Me.SummaryGrid.Name = "gfy"
        Me.SummaryGrid.Size = New System.Drawing.Size(5158, 840)
        Me.SummaryGrid.TabIndex = 5
        '
        'SummaryStartDepthColumn
        '
        Me.SummaryStartDepthColumn.HeaderText = "Start Depth"
        Me.SummaryStartDepthColumn.Name = "gfz"
        Me.SummaryStartDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryStartDepthColumn.Width = 290
        '
        'SummaryEndDepthColumn
        '
        Me.SummaryEndDepthColumn.HeaderText = "End Depth"
        Me.SummaryEndDepthColumn.Name = "gga"
        Me.SummaryEndDepthColumn.Width = 290
        '
        'SummaryColorColumn
        '
        Me.SummaryColorColumn.HeaderText = "Color"
        Me.SummaryColorColumn.Name = "ggb"
        Me.SummaryColorColumn.Width = 290
        '
        'SummaryMeanQtColumn
        '
        Me.SummaryMeanQtColumn.HeaderText = "Qt (Mpa)"
        Me.SummaryMeanQtColumn.Name = "ggc"
        Me.SummaryMeanQtColumn.Width = 290
        '
        'SummaryMeanFrictionColumn
        '
        Me.SummaryMeanFrictionColumn.HeaderText = "Friction (kPa)"
        Me.SummaryMeanFrictionColumn.Name = "ggd"
        Me.SummaryMeanFrictionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanFrictionColumn.Width = 290
        '
        'SummaryMeanPhiColumn
        '
        Me.SummaryMeanPhiColumn.HeaderText = "Phi (Degrees)"
        Me.SummaryMeanPhiColumn.Name = "gge"
        Me.SummaryMeanPhiColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanPhiColumn.Width = 290
        '
        'SummaryMeanSuColumn
        '
        Me.SummaryMeanSuColumn.HeaderText = "Su (kPa)"
        Me.SummaryMeanSuColumn.Name = "ggf"
        Me.SummaryMeanSuColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanSuColumn.Width = 290
        '
        'SummaryMeanGammaColumn
        '
        Me.SummaryMeanGammaColumn.HeaderText = "Gamma (kN/m3)"
        Me.SummaryMeanGammaColumn.Name = "ggg"
        Me.SummaryMeanGammaColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanGammaColumn.Width = 290
        '
        'SummaryMeanOcrColumn
        '
        Me.SummaryMeanOcrColumn.HeaderText = "OCR"
        Me.SummaryMeanOcrColumn.Name = "ggh"
        Me.SummaryMeanOcrColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanOcrColumn.Width = 290
        '
        'SummaryMeanEsColumn
        '
        Me.SummaryMeanEsColumn.HeaderText = "Es (MPa)"
        Me.SummaryMeanEsColumn.Name = "ggi"
        Me.SummaryMeanEsColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanEsColumn.Width = 290
        '
        'SummaryMeanDrColumn
        '
        Me.SummaryMeanDrColumn.HeaderText = "Dr (%)"
        Me.SummaryMeanDrColumn.Name = "ggj"
        Me.SummaryMeanDrColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanDrColumn.Width = 290
        '
        'SummaryMeanN60Column
        '
        Me.SummaryMeanN60Column.HeaderText = "N60"
        Me.SummaryMeanN60Column.Name = "ggk"
        Me.SummaryMeanN60Column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SummaryMeanN60Column.Width = 290
        '
        'DetailsTab
        '
        Me.DetailsTab.Controls.Add(Me.DetailsGrid)
        Me.DetailsTab.Location = New System.Drawing.Point(4, 22)
        Me.DetailsTab.Name = "ggl"
        Me.DetailsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailsTab.Size = New System.Drawing.Size(2247, 2108)
        Me.DetailsTab.TabIndex = 1
        Me.DetailsTab.Text = "CPT's"
        Me.DetailsTab.UseVisualStyleBackColor = True
        '
        'DetailsGrid
        '
        Me.DetailsGrid.AllowUserToAddRows = False
        Me.DetailsGrid.AllowUserToDeleteRows = False
        Me.DetailsGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.DetailsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DetailsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DetailsStartDepthColumn, Me.DetailsEndDepthColumn, Me.DetailsColorColumn, Me.DetailsMeanQtColumn, Me.DetailsMeanFrictionColumn, Me.DetailsMeanPhiColumn, Me.DetailsMeanSuColumn, Me.DetailsMeanGammaColumn, Me.DetailsMeanOcrColumn, Me.DetailsMeanEsColumn, Me.DetailsMeanDrColumn, Me.DetailsMeanN60Column, Me.DetailsMeanIcColumn, Me.DetailsMeanG0Column, Me.DetailsMeanKsbtColumn, Me.DetailsMeanSuRatioColumn, Me.DetailsSbtnDescriptionColumn, Me.DetailsSbtnColumn, Me.DetailsStdDevSuColumn, Me.DetailsStdDevPhiColumn, Me.DetailsStdDevDrColumn, Me.DetailsStdDevQtColumn, Me.DetailsStdDevOcrColumn, Me.DetailsStdDevN60Column, Me.DetailsStdDevMColumn, Me.DetailsStdDevKsbtColumn, Me.DetailsStdDevGammaColumn, Me.DetailsStdDevFrictionColumn, Me.DetailsStdDevG0Column, Me.DetailsStdDevSuRatioColumn, Me.DetailsStdDevEsColumn, Me.DetailsRemarkColumn})
        Me.DetailsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.DetailsGrid.Location = New System.Drawing.Point(3, 3)
        Me.DetailsGrid.Name = "ggm"
        Me.DetailsGrid.Size = New System.Drawing.Size(5158, 840)
        Me.DetailsGrid.TabIndex = 4
        '
        'DetailsStartDepthColumn
        '
        Me.DetailsStartDepthColumn.HeaderText = "Start Depth"
        Me.DetailsStartDepthColumn.Name = "ggn"
        Me.DetailsStartDepthColumn.Width = 290
        '
        'DetailsEndDepthColumn
        '
        Me.DetailsEndDepthColumn.HeaderText = "End Depth"
        Me.DetailsEndDepthColumn.Name = "ggo"
        Me.DetailsEndDepthColumn.Width = 290
        '
        'DetailsColorColumn
        '
        Me.DetailsColorColumn.HeaderText = "Color"
        Me.DetailsColorColumn.Name = "ggp"
        Me.DetailsColorColumn.Width = 290
        '
        'DetailsMeanQtColumn
        '
        Me.DetailsMeanQtColumn.HeaderText = "Qt (Mpa)"
        Me.DetailsMeanQtColumn.Name = "ggq"
        Me.DetailsMeanQtColumn.Width = 290
        '
        'DetailsMeanFrictionColumn
        '
        Me.DetailsMeanFrictionColumn.HeaderText = "Friction (kPa)"
        Me.DetailsMeanFrictionColumn.Name = "ggr"
        Me.DetailsMeanFrictionColumn.Width = 290
        '
        'DetailsMeanPhiColumn
        '
        Me.DetailsMeanPhiColumn.HeaderText = "Phi (Degrees)"
        Me.DetailsMeanPhiColumn.Name = "ggs"
        Me.DetailsMeanPhiColumn.Width = 290
        '
        'DetailsMeanSuColumn
        '
        Me.DetailsMeanSuColumn.HeaderText = "Su (kPa)"
        Me.DetailsMeanSuColumn.Name = "ggt"
        Me.DetailsMeanSuColumn.Width = 290
        '
        'DetailsMeanGammaColumn
        '
        Me.DetailsMeanGammaColumn.HeaderText = "Gamma (kN/m3)"
        Me.DetailsMeanGammaColumn.Name = "ggu"
        Me.DetailsMeanGammaColumn.Width = 290
        '
        'DetailsMeanOcrColumn
        '
        Me.DetailsMeanOcrColumn.HeaderText = "OCR"
        Me.DetailsMeanOcrColumn.Name = "ggv"
        Me.DetailsMeanOcrColumn.Width = 290
        '
        'DetailsMeanEsColumn
        '
        Me.DetailsMeanEsColumn.HeaderText = "Es (MPa)"
        Me.DetailsMeanEsColumn.Name = "ggw"
        Me.DetailsMeanEsColumn.Width = 290
        '
        'DetailsMeanDrColumn
        '
        Me.DetailsMeanDrColumn.HeaderText = "Dr (%)"
        Me.DetailsMeanDrColumn.Name = "ggx"
        Me.DetailsMeanDrColumn.Width = 290
        '
        'DetailsMeanN60Column
        '
        Me.DetailsMeanN60Column.HeaderText = "N60"
        Me.DetailsMeanN60Column.Name = "ggy"
        Me.DetailsMeanN60Column.Width = 290
        '
        'DetailsMeanIcColumn
        '
        Me.DetailsMeanIcColumn.HeaderText = "M"
        Me.DetailsMeanIcColumn.Name = "ggz"
        Me.DetailsMeanIcColumn.Width = 290
        '
        'DetailsMeanG0Column
        '
        Me.DetailsMeanG0Column.HeaderText = "Ksbt"
        Me.DetailsMeanG0Column.Name = "gha"
        Me.DetailsMeanG0Column.Width = 290
        '
        'DetailsMeanKsbtColumn
        '
        Me.DetailsMeanKsbtColumn.HeaderText = "Soil Behav. T. Description"
        Me.DetailsMeanKsbtColumn.Name = "ghb"
        Me.DetailsMeanKsbtColumn.Width = 290
        '
        'DetailsMeanSuRatioColumn
        '
        Me.DetailsMeanSuRatioColumn.HeaderText = "SBTn"
        Me.DetailsMeanSuRatioColumn.Name = "ghc"
        Me.DetailsMeanSuRatioColumn.Width = 290
        '
        'DetailsSbtnDescriptionColumn
        '
        Me.DetailsSbtnDescriptionColumn.HeaderText = "Su ST Dev"
        Me.DetailsSbtnDescriptionColumn.Name = "ghd"
        Me.DetailsSbtnDescriptionColumn.Width = 290
        '
        'DetailsSbtnColumn
        '
        Me.DetailsSbtnColumn.HeaderText = "Phi ST Dev"
        Me.DetailsSbtnColumn.Name = "ghe"
        '
        'DetailsStdDevSuColumn
        '
        Me.DetailsStdDevSuColumn.HeaderText = "Dr ST Dev"
        Me.DetailsStdDevSuColumn.Name = "ghf"
        Me.DetailsStdDevSuColumn.Width = 290
        '
        'DetailsStdDevPhiColumn
        '
        Me.DetailsStdDevPhiColumn.HeaderText = "Qt ST Dev"
        Me.DetailsStdDevPhiColumn.Name = "ghg"
        Me.DetailsStdDevPhiColumn.Width = 290
        '
        'DetailsStdDevDrColumn
        '
        Me.DetailsStdDevDrColumn.HeaderText = "OCR ST Dev"
        Me.DetailsStdDevDrColumn.Name = "ghh"
        Me.DetailsStdDevDrColumn.Width = 290
        '
        'DetailsStdDevQtColumn
        '
        Me.DetailsStdDevQtColumn.HeaderText = "N60 ST Dev"
        Me.DetailsStdDevQtColumn.Name = "ghi"
        Me.DetailsStdDevQtColumn.Width = 290
        '
        'DetailsStdDevOcrColumn
        '
        Me.DetailsStdDevOcrColumn.HeaderText = "M ST Dev"
        Me.DetailsStdDevOcrColumn.Name = "ghj"
        Me.DetailsStdDevOcrColumn.Width = 290
        '
        'DetailsStdDevN60Column
        '
        Me.DetailsStdDevN60Column.HeaderText = "Ksbt ST Dev"
        Me.DetailsStdDevN60Column.Name = "ghk"
        Me.DetailsStdDevN60Column.Width = 290
        '
        'DetailsStdDevMColumn
        '
        Me.DetailsStdDevMColumn.HeaderText = "Gamma ST Dev"
        Me.DetailsStdDevMColumn.Name = "ghl"
        Me.DetailsStdDevMColumn.Width = 290
        '
        'DetailsStdDevKsbtColumn
        '
        Me.DetailsStdDevKsbtColumn.HeaderText = "Friction ST Dev"
        Me.DetailsStdDevKsbtColumn.Name = "ghm"
        Me.DetailsStdDevKsbtColumn.Width = 290
        '
        'DetailsStdDevGammaColumn
        '
        Me.DetailsStdDevGammaColumn.HeaderText = "G·Go/(Su·Sigmapr)"
        Me.DetailsStdDevGammaColumn.Name = "ghn"
        '
        'DetailsStdDevFrictionColumn
        '
        Me.DetailsStdDevFrictionColumn.HeaderText = "e ST Dev"
        Me.DetailsStdDevFrictionColumn.Name = "gho"
        Me.DetailsStdDevFrictionColumn.Width = 290
        '
        'DetailsStdDevG0Column
        '
        Me.DetailsStdDevG0Column.HeaderText = "su ST Dev (Mean/SD)"
        Me.DetailsStdDevG0Column.Name = "ghp"
        Me.DetailsStdDevG0Column.Width = 290
        '
        'DetailsStdDevSuRatioColumn
        '
        Me.DetailsStdDevSuRatioColumn.HeaderText = "phi ST Dev (Mean/SD)"
        Me.DetailsStdDevSuRatioColumn.Name = "ghq"
        Me.DetailsStdDevSuRatioColumn.Width = 290
        '
        'DetailsStdDevEsColumn
        '
        Me.DetailsStdDevEsColumn.HeaderText = "Fr ST Dev (Mean/SD)"
        Me.DetailsStdDevEsColumn.Name = "ghr"
        Me.DetailsStdDevEsColumn.Width = 290
        '
        'DetailsRemarkColumn
        '
        Me.DetailsRemarkColumn.HeaderText = "M ST Dev (Mean/SD)"
        Me.DetailsRemarkColumn.Name = "ghs"
        Me.DetailsRemarkColumn.Width = 290
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'ImportTabButton
        '
        Me.ImportTabButton.Location = New System.Drawing.Point(7, 2242)
        Me.ImportTabButton.Name = "Button5"
        Me.ImportTabButton.Size = New System.Drawing.Size(1520, 23)
        Me.ImportTabButton.TabIndex = 3
        Me.ImportTabButton.Text = "Import From Excel file"
        Me.ImportTabButton.UseVisualStyleBackColor = True
        '
        'FRM_CPT2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(5156, 1365)
        Me.Controls.Add(Me.GridGroup)
        Me.Controls.Add(Me.CptDataGroup)
        Me.Controls.Add(Me.CptListGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MinimizeBox = False
        Me.Name = "FRM_CPT2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "CPT Database"
        Me.CptListGroup.ResumeLayout(False)
        Me.CptDataGroup.ResumeLayout(False)
        Me.CptDataGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ProcessOptionsGroup.ResumeLayout(False)
        Me.ProcessOptionsGroup.PerformLayout()
        Me.GridGroup.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.SummaryTab.ResumeLayout(False)
        CType(Me.SummaryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsTab.ResumeLayout(False)
        CType(Me.DetailsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CptListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ImportGregButton As System.Windows.Forms.Button
    Friend WithEvents CptListBox As System.Windows.Forms.ListBox
    Friend WithEvents CptDataGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SampleCountLabel As System.Windows.Forms.Label
    Friend WithEvents DepthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents WaterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TestDepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WaterDepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SampleCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ProcessOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents ReviewButton As System.Windows.Forms.Button
    Friend WithEvents ApplyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ValueUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GridGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents SummaryTab As System.Windows.Forms.TabPage
    Friend WithEvents SummaryGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SummaryStartDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryEndDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryColorColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanQtColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanFrictionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanPhiColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanSuColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanGammaColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanOcrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanEsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanDrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SummaryMeanN60Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsTab As System.Windows.Forms.TabPage
    Friend WithEvents DetailsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents DetailsStartDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsEndDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsColorColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanQtColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanFrictionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanPhiColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanSuColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanGammaColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanOcrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanEsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanDrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanN60Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanIcColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanG0Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanKsbtColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsMeanSuRatioColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsSbtnDescriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsSbtnColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevSuColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevPhiColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevDrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevQtColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevOcrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevN60Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevMColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevKsbtColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevGammaColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevFrictionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevG0Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevSuRatioColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsStdDevEsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetailsRemarkColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TestDepthLabel As System.Windows.Forms.Label
    Friend WithEvents WaterDepthLabel As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents ImportFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents NktLabel As System.Windows.Forms.Label
    Friend WithEvents NktTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProcessButton As System.Windows.Forms.Button
    Friend WithEvents ImportTabButton As System.Windows.Forms.Button
End Class
