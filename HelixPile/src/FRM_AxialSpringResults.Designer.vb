<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_AxialSpringResults
    Inherits System.Windows.Forms.Form

    'Form Esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ResultsGroup = New System.Windows.Forms.GroupBox()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModulusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResultColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.AxialOnXCheck = New System.Windows.Forms.CheckBox()
        Me.StageBox = New System.Windows.Forms.ComboBox()
        Me.StageLabel = New System.Windows.Forms.Label()
        Me.DesignSectionBox = New System.Windows.Forms.ComboBox()
        Me.ResultsTabs = New System.Windows.Forms.TabControl()
        Me.ChartTab = New System.Windows.Forms.TabPage()
        Me.StageChart = New correlationControl.CorrelationValuePicker()
        Me.PlatesTab = New System.Windows.Forms.TabPage()
        Me.PlatesChart = New correlationControl.CorrelationValuePicker()
        Me.PlatesGroup = New System.Windows.Forms.GroupBox()
        Me.PlatesGrid = New System.Windows.Forms.DataGridView()
        Me.PlatesSelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PlatesDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlatesNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlatesModulusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlatesResultColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PlatesOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.AxialOnPlatesCheck = New System.Windows.Forms.CheckBox()
        Me.LateralTab = New System.Windows.Forms.TabPage()
        Me.LateralChart = New correlationControl.CorrelationValuePicker()
        Me.LateralGroup = New System.Windows.Forms.GroupBox()
        Me.LateralGrid = New System.Windows.Forms.DataGridView()
        Me.LateralSelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LateralDepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.ResultsGroup.SuspendLayout()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsGroup.SuspendLayout()
        Me.ResultsTabs.SuspendLayout()
        Me.ChartTab.SuspendLayout()
        Me.PlatesTab.SuspendLayout()
        Me.PlatesGroup.SuspendLayout()
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlatesOptionsGroup.SuspendLayout()
        Me.LateralTab.SuspendLayout()
        Me.LateralGroup.SuspendLayout()
        CType(Me.LateralGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ResultsGroup
        '
        Me.ResultsGroup.Controls.Add(Me.ResultsGrid)
        Me.ResultsGroup.Controls.Add(Me.OptionsGroup)
        Me.ResultsGroup.Dock = Global.System.Windows.Forms.DockStyle.Left
        Me.ResultsGroup.Location = New System.Drawing.Point(3, 3)
        Me.ResultsGroup.Name = "ResultsGroup"
        Me.ResultsGroup.Size = New System.Drawing.Size(3829, 2072)
        Me.ResultsGroup.TabIndex = 0
        Me.ResultsGroup.TabStop = False
        Me.ResultsGroup.Text = "Safety Factor"
        '
        'ResultsGrid
        '
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectColumn, Me.DepthColumn, Me.NameColumn, Me.ModulusColumn, Me.ResultColumn})
        Me.ResultsGrid.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.ResultsGrid.Location = New System.Drawing.Point(3, 1088)
        Me.ResultsGrid.Name = "ResultsGrid"
        Me.ResultsGrid.Size = New System.Drawing.Size(1553, 896)
        Me.ResultsGrid.TabIndex = 0
        '
        'SelectColumn
        '
        Me.SelectColumn.FalseValue = "False"
        Me.SelectColumn.HeaderText = "Use"
        Me.SelectColumn.Name = "SelectColumn"
        Me.SelectColumn.TrueValue = "True"
        Me.SelectColumn.Width = 54
        '
        'DepthColumn
        '
        Me.DepthColumn.HeaderText = "Z Level"
        Me.DepthColumn.Name = "DepthColumn"
        Me.DepthColumn.ReadOnly = True
        Me.DepthColumn.Resizable = Global.System.Windows.Forms.DataGridViewTriState.[True]
        Me.DepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DepthColumn.Width = 54
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Layer"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = 54
        '
        'ModulusColumn
        '
        Me.ModulusColumn.HeaderText = "Youngs [kg/cm2]"
        Me.ModulusColumn.Name = "ModulusColumn"
        Me.ModulusColumn.ReadOnly = True
        Me.ModulusColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ModulusColumn.Width = 54
        '
        'ResultColumn
        '
        Me.ResultColumn.HeaderText = "Es [kg/cm]"
        Me.ResultColumn.Name = "ResultColumn"
        Me.ResultColumn.ReadOnly = True
        Me.ResultColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ResultColumn.Width = 54
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.AxialOnXCheck)
        Me.OptionsGroup.Controls.Add(Me.StageBox)
        Me.OptionsGroup.Controls.Add(Me.StageLabel)
        Me.OptionsGroup.Controls.Add(Me.DesignSectionBox)
        Me.OptionsGroup.Dock = Global.System.Windows.Forms.DockStyle.Top
        Me.OptionsGroup.Location = New System.Drawing.Point(3, 27)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(1553, 1086)
        Me.OptionsGroup.TabIndex = 0
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Spring SLs"
        '
        'AxialOnXCheck
        '
        Me.AxialOnXCheck.AutoSize = True
        Me.AxialOnXCheck.Location = New System.Drawing.Point(5, 306)
        Me.AxialOnXCheck.Name = "AxialOnXCheck"
        Me.AxialOnXCheck.Size = New System.Drawing.Size(405, 28)
        Me.AxialOnXCheck.TabIndex = 20
        Me.AxialOnXCheck.Text = "Graph Axial On X"
        Me.AxialOnXCheck.UseVisualStyleBackColor = True
        '
        'StageBox
        '
        Me.StageBox.Dock = Global.System.Windows.Forms.DockStyle.Right
        Me.StageBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StageBox.FormattingEnabled = True
        Me.StageBox.Location = New System.Drawing.Point(1089, 54)
        Me.StageBox.Name = "StageBox"
        Me.StageBox.Size = New System.Drawing.Size(408, 67)
        Me.StageBox.TabIndex = 19
        '
        'StageLabel
        '
        Me.StageLabel.Dock = Global.System.Windows.Forms.DockStyle.Top
        Me.StageLabel.Location = New System.Drawing.Point(3, 82)
        Me.StageLabel.Name = "StageLabel"
        Me.StageLabel.Size = New System.Drawing.Size(416, 24)
        Me.StageLabel.TabIndex = 18
        Me.StageLabel.Text = "Select Stage"
        Me.StageLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DesignSectionBox
        '
        Me.DesignSectionBox.Dock = Global.System.Windows.Forms.DockStyle.Top
        Me.DesignSectionBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesignSectionBox.FormattingEnabled = True
        Me.DesignSectionBox.Location = New System.Drawing.Point(3, 27)
        Me.DesignSectionBox.Name = "DesignSectionBox"
        Me.DesignSectionBox.Size = New System.Drawing.Size(416, 67)
        Me.DesignSectionBox.TabIndex = 17
        '
        'ResultsTabs
        '
        Me.ResultsTabs.Controls.Add(Me.ChartTab)
        Me.ResultsTabs.Controls.Add(Me.PlatesTab)
        Me.ResultsTabs.Controls.Add(Me.LateralTab)
        Me.ResultsTabs.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.ResultsTabs.Location = New System.Drawing.Point(0, 0)
        Me.ResultsTabs.Name = "ResultsTabs"
        Me.ResultsTabs.SelectedIndex = 0
        Me.ResultsTabs.Size = New System.Drawing.Size(5149, 821)
        Me.ResultsTabs.TabIndex = 0
        '
        'ChartTab
        '
        Me.ChartTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.ChartTab.Controls.Add(Me.StageChart)
        Me.ChartTab.Controls.Add(Me.ResultsGroup)
        Me.ChartTab.Location = New System.Drawing.Point(4, 68)
        Me.ChartTab.Name = "ChartTab"
        Me.ChartTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ChartTab.Size = New System.Drawing.Size(5150, 406)
        Me.ChartTab.TabIndex = 0
        Me.ChartTab.Text = "Settlement vs Z - SFs"
        '
        'StageChart
        '
        Me.StageChart.CurveSelectorVisible = False
        Me.StageChart.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.StageChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StageChart.GraphTitle = "Spring SLs - SFs"
        Me.StageChart.Location = New System.Drawing.Point(1558, 3)
        Me.StageChart.Margin = New System.Windows.Forms.Padding(4)
        Me.StageChart.MinimumSize = New System.Drawing.Size(316, 65)
        Me.StageChart.Name = "StageChart"
        Me.StageChart.Size = New System.Drawing.Size(5151, 2072)
        Me.StageChart.SymbolSize = 5
        Me.StageChart.TabIndex = 72
        Me.StageChart.titleReadOnly = False
        Me.StageChart.XAxisTitle = "Spring Safety Factor FS"
        Me.StageChart.YAxisTitle = "Settlements Z [m]"
        '
        'PlatesTab
        '
        Me.PlatesTab.Controls.Add(Me.PlatesChart)
        Me.PlatesTab.Controls.Add(Me.PlatesGroup)
        Me.PlatesTab.Location = New System.Drawing.Point(4, 68)
        Me.PlatesTab.Name = "PlatesTab"
        Me.PlatesTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PlatesTab.Size = New System.Drawing.Size(5150, 406)
        Me.PlatesTab.TabIndex = 1
        Me.PlatesTab.Text = "Settlement vs Z - Plates"
        Me.PlatesTab.UseVisualStyleBackColor = True
        '
        'PlatesChart
        '
        Me.PlatesChart.CurveSelectorVisible = False
        Me.PlatesChart.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.PlatesChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlatesChart.GraphTitle = "Plates - SFs"
        Me.PlatesChart.Location = New System.Drawing.Point(1558, 3)
        Me.PlatesChart.Margin = New System.Windows.Forms.Padding(4)
        Me.PlatesChart.MinimumSize = New System.Drawing.Size(316, 65)
        Me.PlatesChart.Name = "PlatesChart"
        Me.PlatesChart.Size = New System.Drawing.Size(5151, 2072)
        Me.PlatesChart.SymbolSize = 5
        Me.PlatesChart.TabIndex = 74
        Me.PlatesChart.titleReadOnly = False
        Me.PlatesChart.XAxisTitle = "Spring Safety Factor FS"
        Me.PlatesChart.YAxisTitle = "Settlements Z [m]"
        '
        'PlatesGroup
        '
        Me.PlatesGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.PlatesGroup.Controls.Add(Me.PlatesGrid)
        Me.PlatesGroup.Controls.Add(Me.PlatesOptionsGroup)
        Me.PlatesGroup.Dock = Global.System.Windows.Forms.DockStyle.Left
        Me.PlatesGroup.Location = New System.Drawing.Point(3, 3)
        Me.PlatesGroup.Name = "PlatesGroup"
        Me.PlatesGroup.Size = New System.Drawing.Size(3829, 2072)
        Me.PlatesGroup.TabIndex = 73
        Me.PlatesGroup.TabStop = False
        Me.PlatesGroup.Text = "Plates"
        '
        'PlatesGrid
        '
        Me.PlatesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PlatesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PlatesSelectColumn, Me.PlatesDepthColumn, Me.PlatesNameColumn, Me.PlatesModulusColumn, Me.PlatesResultColumn})
        Me.PlatesGrid.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.PlatesGrid.Location = New System.Drawing.Point(3, 291)
        Me.PlatesGrid.Name = "PlatesGrid"
        Me.PlatesGrid.Size = New System.Drawing.Size(1553, 2155)
        Me.PlatesGrid.TabIndex = 0
        '
        'PlatesSelectColumn
        '
        Me.PlatesSelectColumn.FalseValue = "False"
        Me.PlatesSelectColumn.HeaderText = "Use"
        Me.PlatesSelectColumn.Name = "PlatesSelectColumn"
        Me.PlatesSelectColumn.TrueValue = "True"
        Me.PlatesSelectColumn.Width = 54
        '
        'PlatesDepthColumn
        '
        Me.PlatesDepthColumn.HeaderText = "Z Level"
        Me.PlatesDepthColumn.Name = "PlatesDepthColumn"
        Me.PlatesDepthColumn.ReadOnly = True
        Me.PlatesDepthColumn.Resizable = Global.System.Windows.Forms.DataGridViewTriState.[True]
        Me.PlatesDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PlatesDepthColumn.Width = 54
        '
        'PlatesNameColumn
        '
        Me.PlatesNameColumn.HeaderText = "Layer"
        Me.PlatesNameColumn.Name = "PlatesNameColumn"
        Me.PlatesNameColumn.ReadOnly = True
        Me.PlatesNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PlatesNameColumn.Width = 54
        '
        'PlatesModulusColumn
        '
        Me.PlatesModulusColumn.HeaderText = "Youngs [kg/cm2]"
        Me.PlatesModulusColumn.Name = "PlatesModulusColumn"
        Me.PlatesModulusColumn.ReadOnly = True
        Me.PlatesModulusColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PlatesModulusColumn.Width = 54
        '
        'PlatesResultColumn
        '
        Me.PlatesResultColumn.HeaderText = "Es [kg/cm]"
        Me.PlatesResultColumn.Name = "PlatesResultColumn"
        Me.PlatesResultColumn.ReadOnly = True
        Me.PlatesResultColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PlatesResultColumn.Width = 54
        '
        'PlatesOptionsGroup
        '
        Me.PlatesOptionsGroup.Controls.Add(Me.AxialOnPlatesCheck)
        Me.PlatesOptionsGroup.Dock = Global.System.Windows.Forms.DockStyle.Top
        Me.PlatesOptionsGroup.Location = New System.Drawing.Point(3, 27)
        Me.PlatesOptionsGroup.Name = "PlatesOptionsGroup"
        Me.PlatesOptionsGroup.Size = New System.Drawing.Size(1553, 174)
        Me.PlatesOptionsGroup.TabIndex = 0
        Me.PlatesOptionsGroup.TabStop = False
        Me.PlatesOptionsGroup.Text = "Spring SLs"
        '
        'AxialOnPlatesCheck
        '
        Me.AxialOnPlatesCheck.AutoSize = True
        Me.AxialOnPlatesCheck.Checked = True
        Me.AxialOnPlatesCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AxialOnPlatesCheck.Location = New System.Drawing.Point(3, 66)
        Me.AxialOnPlatesCheck.Name = "AxialOnPlatesCheck"
        Me.AxialOnPlatesCheck.Size = New System.Drawing.Size(405, 28)
        Me.AxialOnPlatesCheck.TabIndex = 20
        Me.AxialOnPlatesCheck.Text = "Graph Axial On X"
        Me.AxialOnPlatesCheck.UseVisualStyleBackColor = True
        '
        'LateralTab
        '
        Me.LateralTab.Controls.Add(Me.CopyButton)
        Me.LateralTab.Controls.Add(Me.LateralChart)
        Me.LateralTab.Controls.Add(Me.LateralGroup)
        Me.LateralTab.Location = New System.Drawing.Point(4, 68)
        Me.LateralTab.Name = "LateralTab"
        Me.LateralTab.Size = New System.Drawing.Size(5150, 406)
        Me.LateralTab.TabIndex = 2
        Me.LateralTab.Text = "Spring SFs"
        Me.LateralTab.UseVisualStyleBackColor = True
        '
        'LateralChart
        '
        Me.LateralChart.CurveSelectorVisible = False
        Me.LateralChart.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.LateralChart.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LateralChart.GraphTitle = "Spring SLs - SFs"
        Me.LateralChart.Location = New System.Drawing.Point(3829, 0)
        Me.LateralChart.Margin = New System.Windows.Forms.Padding(4)
        Me.LateralChart.MinimumSize = New System.Drawing.Size(316, 65)
        Me.LateralChart.Name = "LateralChart"
        Me.LateralChart.Size = New System.Drawing.Size(5152, 406)
        Me.LateralChart.SymbolSize = 5
        Me.LateralChart.TabIndex = 73
        Me.LateralChart.titleReadOnly = False
        Me.LateralChart.XAxisTitle = "Settlements Z [m]"
        Me.LateralChart.YAxisTitle = "Spring Safety Factor FS"
        '
        'LateralGroup
        '
        Me.LateralGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.LateralGroup.Controls.Add(Me.LateralGrid)
        Me.LateralGroup.Dock = Global.System.Windows.Forms.DockStyle.Left
        Me.LateralGroup.Location = New System.Drawing.Point(0, 0)
        Me.LateralGroup.Name = "LateralGroup"
        Me.LateralGroup.Size = New System.Drawing.Size(3829, 406)
        Me.LateralGroup.TabIndex = 0
        Me.LateralGroup.TabStop = False
        Me.LateralGroup.Text = "Vertical Springs References"
        '
        'LateralGrid
        '
        Me.LateralGrid.AllowUserToAddRows = False
        Me.LateralGrid.AllowUserToDeleteRows = False
        Me.LateralGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LateralGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LateralSelectColumn, Me.LateralDepthColumn})
        Me.LateralGrid.Dock = Global.System.Windows.Forms.DockStyle.Fill
        Me.LateralGrid.Location = New System.Drawing.Point(3, 27)
        Me.LateralGrid.Name = "LateralGrid"
        Me.LateralGrid.Size = New System.Drawing.Size(1553, 3235)
        Me.LateralGrid.TabIndex = 0
        '
        'LateralSelectColumn
        '
        Me.LateralSelectColumn.FalseValue = "False"
        Me.LateralSelectColumn.HeaderText = "Use"
        Me.LateralSelectColumn.Name = "LateralSelectColumn"
        Me.LateralSelectColumn.TrueValue = "True"
        Me.LateralSelectColumn.Width = 54
        '
        'LateralDepthColumn
        '
        Me.LateralDepthColumn.HeaderText = "Z Level"
        Me.LateralDepthColumn.Name = "LateralDepthColumn"
        Me.LateralDepthColumn.ReadOnly = True
        Me.LateralDepthColumn.Resizable = Global.System.Windows.Forms.DataGridViewTriState.[True]
        Me.LateralDepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LateralDepthColumn.Width = 54
        '
        'CopyButton
        '
        Me.CopyButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.CopyButton.Location = New System.Drawing.Point(1070, 833)
        Me.CopyButton.Name = "CopyButton"
        Me.CopyButton.Size = New System.Drawing.Size(313, 69)
        Me.CopyButton.TabIndex = 74
        Me.CopyButton.Text = "Copy To Excel"
        Me.CopyButton.UseVisualStyleBackColor = False
        '
        'FRM_AxialSpringResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(5149, 821)
        Me.Controls.Add(Me.ResultsTabs)
        Me.MinimizeBox = False
        Me.Name = "FRM_AxialSpringResults"
        Me.ShowIcon = False
        Me.Text = "Spring Resutls"
        Me.ResultsGroup.ResumeLayout(False)
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ResultsTabs.ResumeLayout(False)
        Me.ChartTab.ResumeLayout(False)
        Me.PlatesTab.ResumeLayout(False)
        Me.PlatesGroup.ResumeLayout(False)
        CType(Me.PlatesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlatesOptionsGroup.ResumeLayout(False)
        Me.PlatesOptionsGroup.PerformLayout()
        Me.LateralTab.ResumeLayout(False)
        Me.LateralGroup.ResumeLayout(False)
        CType(Me.LateralGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResultsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ResultsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ResultsTabs As System.Windows.Forms.TabControl
    Friend WithEvents ChartTab As System.Windows.Forms.TabPage
    Friend WithEvents PlatesTab As System.Windows.Forms.TabPage
    Friend WithEvents StageChart As correlationControl.CorrelationValuePicker
    Friend WithEvents DesignSectionBox As System.Windows.Forms.ComboBox
    Friend WithEvents StageLabel As System.Windows.Forms.Label
    Friend WithEvents StageBox As System.Windows.Forms.ComboBox
    Friend WithEvents SelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModulusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResultColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AxialOnXCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PlatesChart As correlationControl.CorrelationValuePicker
    Friend WithEvents PlatesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PlatesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PlatesSelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PlatesDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlatesNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlatesModulusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlatesResultColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlatesOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AxialOnPlatesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LateralTab As System.Windows.Forms.TabPage
    Friend WithEvents LateralChart As correlationControl.CorrelationValuePicker
    Friend WithEvents LateralGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LateralGrid As System.Windows.Forms.DataGridView
    Friend WithEvents LateralSelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LateralDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CopyButton As System.Windows.Forms.Button
End Class
