<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LateralPileAnalysis
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonPanel2 = New System.Windows.Forms.Panel()
        Me.ApplyToAllStagesCheck2 = New System.Windows.Forms.CheckBox()
        Me.ApplyToAllSectionsCheck2 = New System.Windows.Forms.CheckBox()
        Me.CancelButton2 = New Elegant.Ui.Button()
        Me.OkButton2 = New Elegant.Ui.Button()
        Me.PileGroup2 = New System.Windows.Forms.GroupBox()
        Me.UseCustomToleranceCheck2 = New System.Windows.Forms.CheckBox()
        Me.CustomTolerancePanel2 = New System.Windows.Forms.Panel()
        Me.TolerancePercentLabel2 = New System.Windows.Forms.Label()
        Me.TolerancePromptLabel2 = New System.Windows.Forms.Label()
        Me.TolerancePercentBox2 = New System.Windows.Forms.TextBox()
        Me.ApplyGlobalOptionCheck2 = New System.Windows.Forms.CheckBox()
        Me.IgnoreGeorgiadisCheck2 = New System.Windows.Forms.CheckBox()
        Me.CyclicDeflectionCheck2 = New System.Windows.Forms.CheckBox()
        Me.DxGroup = New System.Windows.Forms.GroupBox()
        Me.DxGrid = New System.Windows.Forms.DataGridView()
        Me.DxValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResetDxButton = New Elegant.Ui.Button()
        Me.DxReportGroup2 = New System.Windows.Forms.GroupBox()
        Me.DxReportLabel2 = New System.Windows.Forms.Label()
        Me.DxReportBox2 = New System.Windows.Forms.TextBox()
        Me.ReportAtDxCheck2 = New System.Windows.Forms.CheckBox()
        Me.CyclePanel = New System.Windows.Forms.Panel()
        Me.CycleCountLabel = New System.Windows.Forms.Label()
        Me.CycleCountBox = New System.Windows.Forms.TextBox()
        Me.NonLinearCheck2 = New System.Windows.Forms.CheckBox()
        Me.CyclicLoadingCheck = New System.Windows.Forms.CheckBox()
        Me.HeadFixedCheck = New System.Windows.Forms.CheckBox()
        Me.SettingsTabs = New System.Windows.Forms.TabControl()
        Me.PileTab = New System.Windows.Forms.TabPage()
        Me.PyTab = New System.Windows.Forms.TabPage()
        Me.PyGroup = New System.Windows.Forms.GroupBox()
        Me.PyGrid = New System.Windows.Forms.DataGridView()
        Me.PyDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PyPColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PyYColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResetPyButton = New Elegant.Ui.Button()
        Me.UsePyMultipliersCheck = New System.Windows.Forms.CheckBox()
        Me.PDeltaEffectsCheck2 = New System.Windows.Forms.CheckBox()
        Me.ButtonPanel2.SuspendLayout()
        Me.PileGroup2.SuspendLayout()
        Me.CustomTolerancePanel2.SuspendLayout()
        Me.DxGroup.SuspendLayout()
        CType(Me.DxGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DxReportGroup2.SuspendLayout()
        Me.CyclePanel.SuspendLayout()
        Me.SettingsTabs.SuspendLayout()
        Me.PileTab.SuspendLayout()
        Me.PyTab.SuspendLayout()
        Me.PyGroup.SuspendLayout()
        CType(Me.PyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel2
        '
        Me.ButtonPanel2.Controls.Add(Me.ApplyToAllStagesCheck2)
        Me.ButtonPanel2.Controls.Add(Me.ApplyToAllSectionsCheck2)
        Me.ButtonPanel2.Controls.Add(Me.CancelButton2)
        Me.ButtonPanel2.Controls.Add(Me.OkButton2)
        Me.ButtonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonPanel2.Location = New System.Drawing.Point(0, 3271)
        Me.ButtonPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonPanel2.Name = ""
        Me.ButtonPanel2.Size = New System.Drawing.Size(1566, 258)
        Me.ButtonPanel2.TabIndex = 390
        '
        'ApplyToAllStagesCheck2
        '
        Me.ApplyToAllStagesCheck2.Checked = True
        Me.ApplyToAllStagesCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ApplyToAllStagesCheck2.Location = New System.Drawing.Point(1085, 5)
        Me.ApplyToAllStagesCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ApplyToAllStagesCheck2.Name = ""
        Me.ApplyToAllStagesCheck2.Size = New System.Drawing.Size(894, 73)
        Me.ApplyToAllStagesCheck2.TabIndex = 293
        Me.ApplyToAllStagesCheck2.Text = ""
        '
        'ApplyToAllSectionsCheck2
        '
        Me.ApplyToAllSectionsCheck2.Location = New System.Drawing.Point(20, 4)
        Me.ApplyToAllSectionsCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ApplyToAllSectionsCheck2.Name = ""
        Me.ApplyToAllSectionsCheck2.Size = New System.Drawing.Size(1530, 73)
        Me.ApplyToAllSectionsCheck2.TabIndex = 301
        Me.ApplyToAllSectionsCheck2.Text = ""
        '
        'CancelButton2
        '
        Me.CancelButton2.Id = ""
        Me.CancelButton2.Location = New System.Drawing.Point(5162, 4)
        Me.CancelButton2.Name = ""
        Me.CancelButton2.Size = New System.Drawing.Size(1087, 74)
        Me.CancelButton2.TabIndex = 304
        Me.CancelButton2.Text = ""
        '
        'OkButton2
        '
        Me.OkButton2.Id = ""
        Me.OkButton2.Location = New System.Drawing.Point(2241, 4)
        Me.OkButton2.Name = ""
        Me.OkButton2.Size = New System.Drawing.Size(786, 74)
        Me.OkButton2.TabIndex = 306
        Me.OkButton2.Text = ""
        '
        'PileGroup2
        '
        Me.PileGroup2.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PileGroup2.Controls.Add(Me.PDeltaEffectsCheck2)
        Me.PileGroup2.Controls.Add(Me.UseCustomToleranceCheck2)
        Me.PileGroup2.Controls.Add(Me.CustomTolerancePanel2)
        Me.PileGroup2.Controls.Add(Me.ApplyGlobalOptionCheck2)
        Me.PileGroup2.Controls.Add(Me.IgnoreGeorgiadisCheck2)
        Me.PileGroup2.Controls.Add(Me.CyclicDeflectionCheck2)
        Me.PileGroup2.Controls.Add(Me.DxGroup)
        Me.PileGroup2.Controls.Add(Me.CyclePanel)
        Me.PileGroup2.Controls.Add(Me.NonLinearCheck2)
        Me.PileGroup2.Controls.Add(Me.CyclicLoadingCheck)
        Me.PileGroup2.Controls.Add(Me.HeadFixedCheck)
        Me.PileGroup2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PileGroup2.Location = New System.Drawing.Point(4, 4)
        Me.PileGroup2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PileGroup2.Name = ""
        Me.PileGroup2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PileGroup2.Size = New System.Drawing.Size(3828, 3316)
        Me.PileGroup2.TabIndex = 296
        Me.PileGroup2.TabStop = False
        Me.PileGroup2.Text = ""
        '
        'UseCustomToleranceCheck2
        '
        Me.UseCustomToleranceCheck2.AutoSize = True
        Me.UseCustomToleranceCheck2.Location = New System.Drawing.Point(28, 788)
        Me.UseCustomToleranceCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UseCustomToleranceCheck2.Name = ""
        Me.UseCustomToleranceCheck2.Size = New System.Drawing.Size(445, 67)
        Me.UseCustomToleranceCheck2.TabIndex = 66
        Me.UseCustomToleranceCheck2.Text = ""
        Me.UseCustomToleranceCheck2.UseVisualStyleBackColor = True
        '
        'CustomTolerancePanel2
        '
        Me.CustomTolerancePanel2.Controls.Add(Me.TolerancePercentLabel2)
        Me.CustomTolerancePanel2.Controls.Add(Me.TolerancePromptLabel2)
        Me.CustomTolerancePanel2.Controls.Add(Me.TolerancePercentBox2)
        Me.CustomTolerancePanel2.Location = New System.Drawing.Point(28, 1596)
        Me.CustomTolerancePanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CustomTolerancePanel2.Name = ""
        Me.CustomTolerancePanel2.Size = New System.Drawing.Size(2271, 79)
        Me.CustomTolerancePanel2.TabIndex = 14
        Me.CustomTolerancePanel2.Visible = False
        '
        'TolerancePercentLabel2
        '
        Me.TolerancePercentLabel2.AutoSize = True
        Me.TolerancePercentLabel2.Location = New System.Drawing.Point(828, 22)
        Me.TolerancePercentLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TolerancePercentLabel2.Name = ""
        Me.TolerancePercentLabel2.Size = New System.Drawing.Size(42, 28)
        Me.TolerancePercentLabel2.TabIndex = 14
        Me.TolerancePercentLabel2.Text = ""
        '
        'TolerancePromptLabel2
        '
        Me.TolerancePromptLabel2.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TolerancePromptLabel2.Location = New System.Drawing.Point(261, 17)
        Me.TolerancePromptLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TolerancePromptLabel2.Name = ""
        Me.TolerancePromptLabel2.Size = New System.Drawing.Size(311, 72)
        Me.TolerancePromptLabel2.TabIndex = 26
        Me.TolerancePromptLabel2.Text = ""
        Me.TolerancePromptLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TolerancePercentBox2
        '
        Me.TolerancePercentBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TolerancePercentBox2.Location = New System.Drawing.Point(439, 17)
        Me.TolerancePercentBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TolerancePercentBox2.Name = ""
        Me.TolerancePercentBox2.Size = New System.Drawing.Size(448, 68)
        Me.TolerancePercentBox2.TabIndex = 25
        '
        'ApplyGlobalOptionCheck2
        '
        Me.ApplyGlobalOptionCheck2.Location = New System.Drawing.Point(28, 465)
        Me.ApplyGlobalOptionCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ApplyGlobalOptionCheck2.Name = ""
        Me.ApplyGlobalOptionCheck2.Size = New System.Drawing.Size(353, 71)
        Me.ApplyGlobalOptionCheck2.TabIndex = 28
        Me.ApplyGlobalOptionCheck2.Text = ""
        Me.ApplyGlobalOptionCheck2.UseVisualStyleBackColor = True
        '
        'IgnoreGeorgiadisCheck2
        '
        Me.IgnoreGeorgiadisCheck2.Location = New System.Drawing.Point(28, 829)
        Me.IgnoreGeorgiadisCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.IgnoreGeorgiadisCheck2.Name = ""
        Me.IgnoreGeorgiadisCheck2.Size = New System.Drawing.Size(794, 257)
        Me.IgnoreGeorgiadisCheck2.TabIndex = 17
        Me.IgnoreGeorgiadisCheck2.Text = ""
        Me.IgnoreGeorgiadisCheck2.UseVisualStyleBackColor = True
        '
        'CyclicDeflectionCheck2
        '
        Me.CyclicDeflectionCheck2.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CyclicDeflectionCheck2.Location = New System.Drawing.Point(28, 349)
        Me.CyclicDeflectionCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CyclicDeflectionCheck2.Name = ""
        Me.CyclicDeflectionCheck2.Size = New System.Drawing.Size(2090, 332)
        Me.CyclicDeflectionCheck2.TabIndex = 5
        Me.CyclicDeflectionCheck2.Text = ""
        Me.CyclicDeflectionCheck2.UseVisualStyleBackColor = True
        '
        'DxGroup
        '
        Me.DxGroup.Controls.Add(Me.DxGrid)
        Me.DxGroup.Controls.Add(Me.ResetDxButton)
        Me.DxGroup.Controls.Add(Me.DxReportGroup2)
        Me.DxGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.DxGroup.Location = New System.Drawing.Point(414, 66)
        Me.DxGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxGroup.Name = ""
        Me.DxGroup.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxGroup.Size = New System.Drawing.Size(885, 820)
        Me.DxGroup.TabIndex = 4
        Me.DxGroup.TabStop = False
        Me.DxGroup.Text = ""
        '
        'DxGrid
        '
        Me.DxGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DxGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DxValueColumn})
        Me.DxGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DxGrid.Location = New System.Drawing.Point(4, 66)
        Me.DxGrid.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxGrid.Name = ""
        Me.DxGrid.RowHeadersWidth = 263
        Me.DxGrid.Size = New System.Drawing.Size(1584, 429)
        Me.DxGrid.TabIndex = 301
        '
        'DxValueColumn
        '
        Me.DxValueColumn.HeaderText = ""
        Me.DxValueColumn.MinimumWidth = 17
        Me.DxValueColumn.Name = ""
        Me.DxValueColumn.Width = 377
        '
        'ResetDxButton
        '
        Me.ResetDxButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ResetDxButton.Id = ""
        Me.ResetDxButton.Location = New System.Drawing.Point(4, 2114)
        Me.ResetDxButton.Name = ""
        Me.ResetDxButton.Size = New System.Drawing.Size(1584, 74)
        Me.ResetDxButton.TabIndex = 304
        Me.ResetDxButton.Text = ""
        '
        'DxReportGroup2
        '
        Me.DxReportGroup2.Controls.Add(Me.DxReportLabel2)
        Me.DxReportGroup2.Controls.Add(Me.DxReportBox2)
        Me.DxReportGroup2.Controls.Add(Me.ReportAtDxCheck2)
        Me.DxReportGroup2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DxReportGroup2.Location = New System.Drawing.Point(4, 863)
        Me.DxReportGroup2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxReportGroup2.Name = ""
        Me.DxReportGroup2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxReportGroup2.Size = New System.Drawing.Size(1584, 376)
        Me.DxReportGroup2.TabIndex = 293
        Me.DxReportGroup2.TabStop = False
        Me.DxReportGroup2.Text = ""
        '
        'DxReportLabel2
        '
        Me.DxReportLabel2.AutoSize = True
        Me.DxReportLabel2.Location = New System.Drawing.Point(437, 257)
        Me.DxReportLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DxReportLabel2.Name = ""
        Me.DxReportLabel2.Size = New System.Drawing.Size(263, 28)
        Me.DxReportLabel2.TabIndex = 28
        Me.DxReportLabel2.Text = ""
        '
        'DxReportBox2
        '
        Me.DxReportBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DxReportBox2.Location = New System.Drawing.Point(169, 81)
        Me.DxReportBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DxReportBox2.Name = ""
        Me.DxReportBox2.Size = New System.Drawing.Size(376, 68)
        Me.DxReportBox2.TabIndex = 26
        '
        'ReportAtDxCheck2
        '
        Me.ReportAtDxCheck2.Location = New System.Drawing.Point(23, 67)
        Me.ReportAtDxCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ReportAtDxCheck2.Name = ""
        Me.ReportAtDxCheck2.Size = New System.Drawing.Size(875, 293)
        Me.ReportAtDxCheck2.TabIndex = 27
        Me.ReportAtDxCheck2.Text = ""
        Me.ReportAtDxCheck2.UseVisualStyleBackColor = True
        '
        'CyclePanel
        '
        Me.CyclePanel.Controls.Add(Me.CycleCountLabel)
        Me.CyclePanel.Controls.Add(Me.CycleCountBox)
        Me.CyclePanel.Location = New System.Drawing.Point(26, 870)
        Me.CyclePanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CyclePanel.Name = ""
        Me.CyclePanel.Size = New System.Drawing.Size(1557, 294)
        Me.CyclePanel.TabIndex = 3
        Me.CyclePanel.Visible = False
        '
        'CycleCountLabel
        '
        Me.CycleCountLabel.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CycleCountLabel.Location = New System.Drawing.Point(18, 26)
        Me.CycleCountLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CycleCountLabel.Name = ""
        Me.CycleCountLabel.Size = New System.Drawing.Size(442, 74)
        Me.CycleCountLabel.TabIndex = 26
        Me.CycleCountLabel.Text = ""
        Me.CycleCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CycleCountBox
        '
        Me.CycleCountBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CycleCountBox.Location = New System.Drawing.Point(439, 27)
        Me.CycleCountBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CycleCountBox.Name = ""
        Me.CycleCountBox.Size = New System.Drawing.Size(448, 68)
        Me.CycleCountBox.TabIndex = 25
        '
        'NonLinearCheck2
        '
        Me.NonLinearCheck2.Location = New System.Drawing.Point(27, 291)
        Me.NonLinearCheck2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NonLinearCheck2.Name = ""
        Me.NonLinearCheck2.Size = New System.Drawing.Size(827, 258)
        Me.NonLinearCheck2.TabIndex = 2
        Me.NonLinearCheck2.Text = ""
        Me.NonLinearCheck2.UseVisualStyleBackColor = True
        '
        'CyclicLoadingCheck
        '
        Me.CyclicLoadingCheck.AutoSize = True
        Me.CyclicLoadingCheck.Location = New System.Drawing.Point(28, 1522)
        Me.CyclicLoadingCheck.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CyclicLoadingCheck.Name = ""
        Me.CyclicLoadingCheck.Size = New System.Drawing.Size(31, 67)
        Me.CyclicLoadingCheck.TabIndex = 1
        Me.CyclicLoadingCheck.Text = ""
        Me.CyclicLoadingCheck.UseVisualStyleBackColor = True
        '
        'HeadFixedCheck
        '
        Me.HeadFixedCheck.AutoSize = True
        Me.HeadFixedCheck.Location = New System.Drawing.Point(27, 69)
        Me.HeadFixedCheck.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.HeadFixedCheck.Name = ""
        Me.HeadFixedCheck.Size = New System.Drawing.Size(1377, 67)
        Me.HeadFixedCheck.TabIndex = 0
        Me.HeadFixedCheck.Text = ""
        Me.HeadFixedCheck.UseVisualStyleBackColor = True
        '
        'SettingsTabs
        '
        Me.SettingsTabs.Controls.Add(Me.PileTab)
        Me.SettingsTabs.Controls.Add(Me.PyTab)
        Me.SettingsTabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.SettingsTabs.Location = New System.Drawing.Point(0, 0)
        Me.SettingsTabs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SettingsTabs.Name = ""
        Me.SettingsTabs.SelectedIndex = 0
        Me.SettingsTabs.Size = New System.Drawing.Size(1566, 3271)
        Me.SettingsTabs.TabIndex = 294
        '
        'PileTab
        '
        Me.PileTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PileTab.Controls.Add(Me.PileGroup2)
        Me.PileTab.Location = New System.Drawing.Point(4, 71)
        Me.PileTab.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PileTab.Name = ""
        Me.PileTab.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PileTab.Size = New System.Drawing.Size(1590, 1316)
        Me.PileTab.TabIndex = 0
        Me.PileTab.Text = ""
        '
        'PyTab
        '
        Me.PyTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PyTab.Controls.Add(Me.PyGroup)
        Me.PyTab.Controls.Add(Me.UsePyMultipliersCheck)
        Me.PyTab.Location = New System.Drawing.Point(4, 71)
        Me.PyTab.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PyTab.Name = ""
        Me.PyTab.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PyTab.Size = New System.Drawing.Size(1590, 1316)
        Me.PyTab.TabIndex = 1
        Me.PyTab.Text = ""
        '
        'PyGroup
        '
        Me.PyGroup.Controls.Add(Me.PyGrid)
        Me.PyGroup.Controls.Add(Me.ResetPyButton)
        Me.PyGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PyGroup.Location = New System.Drawing.Point(4, 1088)
        Me.PyGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PyGroup.Name = ""
        Me.PyGroup.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PyGroup.Size = New System.Drawing.Size(3828, 459)
        Me.PyGroup.TabIndex = 5
        Me.PyGroup.TabStop = False
        Me.PyGroup.Text = ""
        Me.PyGroup.Visible = False
        '
        'PyGrid
        '
        Me.PyGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PyGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PyDColumn, Me.PyPColumn, Me.PyYColumn2})
        Me.PyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PyGrid.Location = New System.Drawing.Point(4, 66)
        Me.PyGrid.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PyGrid.Name = ""
        Me.PyGrid.RowHeadersWidth = 263
        Me.PyGrid.Size = New System.Drawing.Size(3834, 1552)
        Me.PyGrid.TabIndex = 301
        '
        'PyDColumn
        '
        Me.PyDColumn.HeaderText = ""
        Me.PyDColumn.MinimumWidth = 17
        Me.PyDColumn.Name = ""
        Me.PyDColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PyDColumn.Width = 377
        '
        'PyPColumn
        '
        Me.PyPColumn.HeaderText = ""
        Me.PyPColumn.MinimumWidth = 17
        Me.PyPColumn.Name = ""
        Me.PyPColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PyPColumn.Width = 377
        '
        'PyYColumn2
        '
        Me.PyYColumn2.HeaderText = ""
        Me.PyYColumn2.MinimumWidth = 17
        Me.PyYColumn2.Name = ""
        Me.PyYColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PyYColumn2.Width = 377
        '
        'ResetPyButton
        '
        Me.ResetPyButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ResetPyButton.Id = ""
        Me.ResetPyButton.Location = New System.Drawing.Point(4, 3295)
        Me.ResetPyButton.Name = ""
        Me.ResetPyButton.Size = New System.Drawing.Size(3834, 74)
        Me.ResetPyButton.TabIndex = 304
        Me.ResetPyButton.Text = ""
        '
        'UsePyMultipliersCheck
        '
        Me.UsePyMultipliersCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me.UsePyMultipliersCheck.Font = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsePyMultipliersCheck.Location = New System.Drawing.Point(4, 4)
        Me.UsePyMultipliersCheck.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.UsePyMultipliersCheck.Name = ""
        Me.UsePyMultipliersCheck.Size = New System.Drawing.Size(3828, 362)
        Me.UsePyMultipliersCheck.TabIndex = 390
        Me.UsePyMultipliersCheck.Text = ""
        '
        'PDeltaEffectsCheck2
        '
        Me.PDeltaEffectsCheck2.Location = New System.Drawing.Point(26, 2320)
        Me.PDeltaEffectsCheck2.Margin = New System.Windows.Forms.Padding(4)
        Me.PDeltaEffectsCheck2.Name = ""
        Me.PDeltaEffectsCheck2.Size = New System.Drawing.Size(827, 258)
        Me.PDeltaEffectsCheck2.TabIndex = 42
        Me.PDeltaEffectsCheck2.Text = ""
        Me.PDeltaEffectsCheck2.UseVisualStyleBackColor = True
        '
        'FRM_LateralPileAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 74.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1566, 5163)
        Me.Controls.Add(Me.ButtonPanel2)
        Me.Controls.Add(Me.SettingsTabs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ""
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ""
        Me.ButtonPanel2.ResumeLayout(False)
        Me.PileGroup2.ResumeLayout(False)
        Me.PileGroup2.PerformLayout()
        Me.CustomTolerancePanel2.ResumeLayout(False)
        Me.CustomTolerancePanel2.PerformLayout()
        Me.DxGroup.ResumeLayout(False)
        CType(Me.DxGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DxReportGroup2.ResumeLayout(False)
        Me.DxReportGroup2.PerformLayout()
        Me.CyclePanel.ResumeLayout(False)
        Me.CyclePanel.PerformLayout()
        Me.SettingsTabs.ResumeLayout(False)
        Me.PileTab.ResumeLayout(False)
        Me.PyTab.ResumeLayout(False)
        Me.PyGroup.ResumeLayout(False)
        CType(Me.PyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel2 As System.Windows.Forms.Panel
    Friend WithEvents ApplyToAllStagesCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents ApplyToAllSectionsCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents CancelButton2 As Elegant.Ui.Button
    Friend WithEvents OkButton2 As Elegant.Ui.Button
    Friend WithEvents PileGroup2 As System.Windows.Forms.GroupBox
    Friend WithEvents NonLinearCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents CyclicLoadingCheck As System.Windows.Forms.CheckBox
    Friend WithEvents HeadFixedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CyclePanel As System.Windows.Forms.Panel
    Friend WithEvents CycleCountLabel As System.Windows.Forms.Label
    Friend WithEvents CycleCountBox As System.Windows.Forms.TextBox
    Friend WithEvents DxGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DxGrid As System.Windows.Forms.DataGridView
    Friend WithEvents DxValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResetDxButton As Elegant.Ui.Button
    Friend WithEvents SettingsTabs As System.Windows.Forms.TabControl
    Friend WithEvents PileTab As System.Windows.Forms.TabPage
    Friend WithEvents PyTab As System.Windows.Forms.TabPage
    Friend WithEvents PyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PyGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ResetPyButton As Elegant.Ui.Button
    Friend WithEvents UsePyMultipliersCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PyDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PyPColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PyYColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CyclicDeflectionCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents DxReportGroup2 As System.Windows.Forms.GroupBox
    Friend WithEvents DxReportLabel2 As System.Windows.Forms.Label
    Friend WithEvents DxReportBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ReportAtDxCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents IgnoreGeorgiadisCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents ApplyGlobalOptionCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents UseCustomToleranceCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents CustomTolerancePanel2 As System.Windows.Forms.Panel
    Friend WithEvents TolerancePercentLabel2 As System.Windows.Forms.Label
    Friend WithEvents TolerancePromptLabel2 As System.Windows.Forms.Label
    Friend WithEvents TolerancePercentBox2 As System.Windows.Forms.TextBox
    Friend WithEvents PDeltaEffectsCheck2 As System.Windows.Forms.CheckBox
End Class
