<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SPT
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
      Me.components = New System.ComponentModel.Container
      Me.LayerGroup = New System.Windows.Forms.GroupBox
      Me.BoringList = New System.Windows.Forms.ListBox
      Me.AddButton = New Elegant.Ui.Button
      Me.DeleteButton = New Elegant.Ui.Button
      Me.ImportButton = New Elegant.Ui.Button
      Me.SptGroup = New System.Windows.Forms.GroupBox
      Me.SptGrid = New System.Windows.Forms.DataGridView
      Me.GridPanel = New System.Windows.Forms.Panel
      Me.InsertButton = New Elegant.Ui.Button
      Me.DeleteLayerButton = New Elegant.Ui.Button
      Me.ButtonPanel = New System.Windows.Forms.Panel
      Me.OkButton = New Elegant.Ui.Button
      Me.CancelSpacerPanel = New System.Windows.Forms.Panel
      Me.CancelButton = New Elegant.Ui.Button
      Me.BoringLabel = New Elegant.Ui.Label
      Me.ProjectLabel = New Elegant.Ui.Label
      Me.CheckLabel = New Elegant.Ui.Label
      Me.InfoGroup = New System.Windows.Forms.GroupBox
      Me.IsTexasConeCheck = New System.Windows.Forms.CheckBox
      Me.EfficiencyLabel = New Elegant.Ui.Label
      Me.EfficiencyUnitLabel = New Elegant.Ui.Label
      Me.EfficiencyBox = New Elegant.Ui.TextBox
      Me.DateLabel = New Elegant.Ui.Label
      Me.DatePicker = New System.Windows.Forms.DateTimePicker
      Me.EfficiencyLabelRight = New Elegant.Ui.Label
      Me.OperatorBox = New Elegant.Ui.TextBox
      Me.OperatorLabel = New Elegant.Ui.Label
      Me.CompanyBox = New Elegant.Ui.TextBox
      Me.TopElevationBox = New Elegant.Ui.TextBox
      Me.NameBox = New Elegant.Ui.TextBox
      Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
      Me.ImportFileDialog = New System.Windows.Forms.OpenFileDialog
      Me.DepthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.SptColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.RqdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.EnergyRatioColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.RecoveryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.LayerGroup.SuspendLayout()
      Me.SptGroup.SuspendLayout()
      CType(Me.SptGrid, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.GridPanel.SuspendLayout()
      Me.ButtonPanel.SuspendLayout()
      Me.InfoGroup.SuspendLayout()
      CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'LayerGroup
      '
      Me.LayerGroup.Controls.Add(Me.BoringList)
      Me.LayerGroup.Controls.Add(Me.AddButton)
      Me.LayerGroup.Controls.Add(Me.DeleteButton)
      Me.LayerGroup.Controls.Add(Me.ImportButton)
      Me.LayerGroup.Dock = System.Windows.Forms.DockStyle.Left
      Me.LayerGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
      Me.LayerGroup.Location = New System.Drawing.Point(0, 0)
      Me.LayerGroup.Name = "LayerGroup"
      Me.LayerGroup.Size = New System.Drawing.Size(309, 1363)
      Me.LayerGroup.TabIndex = 73
      Me.LayerGroup.TabStop = False
      Me.LayerGroup.Text = "Design Sections list"
      '
      'BoringList
      '
      Me.BoringList.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer))
      Me.BoringList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.BoringList.Dock = System.Windows.Forms.DockStyle.Fill
      Me.BoringList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
      Me.BoringList.Location = New System.Drawing.Point(3, 27)
      Me.BoringList.Name = "BoringList"
      Me.BoringList.Size = New System.Drawing.Size(35, 885)
      Me.BoringList.TabIndex = 21
      '
      'AddButton
      '
      Me.AddButton.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.AddButton.Id = "OkButton"
      Me.AddButton.Location = New System.Drawing.Point(3, 2271)
      Me.AddButton.Name = "AddButton"
      Me.AddButton.Size = New System.Drawing.Size(35, 80)
      Me.AddButton.TabIndex = 22
      Me.AddButton.Text = "+"
      '
      'DeleteButton
      '
      Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.DeleteButton.Id = "11132688"
      Me.DeleteButton.Location = New System.Drawing.Point(3, 2075)
      Me.DeleteButton.Name = "DeleteButton"
      Me.DeleteButton.Size = New System.Drawing.Size(35, 80)
      Me.DeleteButton.TabIndex = 23
      Me.DeleteButton.Text = "-"
      Me.DeleteButton.WordWrap = True
      '
      'ImportButton
      '
      Me.ImportButton.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.ImportButton.Id = "1603678"
      Me.ImportButton.Location = New System.Drawing.Point(3, 898)
      Me.ImportButton.Name = "ImportButton"
      Me.ImportButton.Size = New System.Drawing.Size(35, 80)
      Me.ImportButton.TabIndex = 24
      Me.ImportButton.Text = "imp"
      Me.ImportButton.WordWrap = True
      '
      'SptGroup
      '
      Me.SptGroup.Controls.Add(Me.SptGrid)
      Me.SptGroup.Controls.Add(Me.GridPanel)
      Me.SptGroup.Dock = System.Windows.Forms.DockStyle.Fill
      Me.SptGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
      Me.SptGroup.Location = New System.Drawing.Point(309, 309)
      Me.SptGroup.Name = "SptGroup"
      Me.SptGroup.Size = New System.Drawing.Size(3138, 459)
      Me.SptGroup.TabIndex = 76
      Me.SptGroup.TabStop = False
      Me.SptGroup.Text = "Local Condition"
      '
      'SptGrid
      '
      Me.SptGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
      Me.SptGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DepthColumn, Me.SptColumn, Me.RqdColumn, Me.EnergyRatioColumn, Me.RecoveryColumn})
      Me.SptGrid.Dock = System.Windows.Forms.DockStyle.Fill
      Me.SptGrid.Location = New System.Drawing.Point(3, 27)
      Me.SptGrid.Name = "SptGrid"
      Me.SptGrid.Size = New System.Drawing.Size(2294, 1547)
      Me.SptGrid.TabIndex = 42
      '
      'GridPanel
      '
      Me.GridPanel.Controls.Add(Me.InsertButton)
      Me.GridPanel.Controls.Add(Me.DeleteLayerButton)
      Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.GridPanel.Location = New System.Drawing.Point(3, 1097)
      Me.GridPanel.Name = "GridPanel"
      Me.GridPanel.Size = New System.Drawing.Size(2294, 259)
      Me.GridPanel.TabIndex = 67
      '
      'InsertButton
      '
      Me.InsertButton.Id = "DeleteLayer"
      Me.InsertButton.Location = New System.Drawing.Point(19, 15)
      Me.InsertButton.Name = "InsertButton"
      Me.InsertButton.Size = New System.Drawing.Size(892, 80)
      Me.InsertButton.TabIndex = 28
      Me.InsertButton.Text = "Delete Row"
      Me.InsertButton.WordWrap = True
      '
      'DeleteLayerButton
      '
      Me.DeleteLayerButton.Id = "InsertLayer"
      Me.DeleteLayerButton.Location = New System.Drawing.Point(371, 15)
      Me.DeleteLayerButton.Name = "DeleteLayerButton"
      Me.DeleteLayerButton.Size = New System.Drawing.Size(892, 80)
      Me.DeleteLayerButton.TabIndex = 66
      Me.DeleteLayerButton.Text = "Insert Row"
      Me.DeleteLayerButton.WordWrap = True
      '
      'ButtonPanel
      '
      Me.ButtonPanel.Controls.Add(Me.OkButton)
      Me.ButtonPanel.Controls.Add(Me.CancelSpacerPanel)
      Me.ButtonPanel.Controls.Add(Me.CancelButton)
      Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.ButtonPanel.Location = New System.Drawing.Point(0, 1363)
      Me.ButtonPanel.Name = "ButtonPanel"
      Me.ButtonPanel.Size = New System.Drawing.Size(1568, 72)
      Me.ButtonPanel.TabIndex = 43
      '
      'OkButton
      '
      Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
      Me.OkButton.Id = "8663488"
      Me.OkButton.Location = New System.Drawing.Point(2321, 0)
      Me.OkButton.Name = "OkButton"
      Me.OkButton.Size = New System.Drawing.Size(379, 72)
      Me.OkButton.TabIndex = 43
      Me.OkButton.Text = "OK"
      Me.OkButton.WordWrap = True
      '
      'CancelSpacerPanel
      '
      Me.CancelSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
      Me.CancelSpacerPanel.Location = New System.Drawing.Point(394, 0)
      Me.CancelSpacerPanel.Name = "CancelSpacerPanel"
      Me.CancelSpacerPanel.Size = New System.Drawing.Size(14, 72)
      Me.CancelSpacerPanel.TabIndex = 78
      '
      'CancelButton
      '
      Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
      Me.CancelButton.Id = "OkButton"
      Me.CancelButton.Location = New System.Drawing.Point(2149, 0)
      Me.CancelButton.Name = "CancelButton"
      Me.CancelButton.Size = New System.Drawing.Size(379, 72)
      Me.CancelButton.TabIndex = 77
      Me.CancelButton.Text = "Cancel"
      Me.CancelButton.WordWrap = True
      '
      'BoringLabel
      '
      Me.BoringLabel.Location = New System.Drawing.Point(260, 27)
      Me.BoringLabel.Name = "BoringLabel"
      Me.BoringLabel.Size = New System.Drawing.Size(77, 24)
      Me.BoringLabel.TabIndex = 0
      Me.BoringLabel.Text = "Layer"
      Me.BoringLabel.TextAlignment = System.Drawing.ContentAlignment.TopRight
      '
      'ProjectLabel
      '
      Me.ProjectLabel.Location = New System.Drawing.Point(900, 332)
      Me.ProjectLabel.Name = "ProjectLabel"
      Me.ProjectLabel.Size = New System.Drawing.Size(42, 24)
      Me.ProjectLabel.TabIndex = 19
      Me.ProjectLabel.Text = "time"
      '
      'CheckLabel
      '
      Me.CheckLabel.Location = New System.Drawing.Point(23, 321)
      Me.CheckLabel.Name = "CheckLabel"
      Me.CheckLabel.Size = New System.Drawing.Size(334, 28)
      Me.CheckLabel.TabIndex = 21
      Me.CheckLabel.Text = "Performing Company"
      Me.CheckLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
      '
      'InfoGroup
      '
      Me.InfoGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
      Me.InfoGroup.Controls.Add(Me.IsTexasConeCheck)
      Me.InfoGroup.Controls.Add(Me.EfficiencyLabel)
      Me.InfoGroup.Controls.Add(Me.EfficiencyUnitLabel)
      Me.InfoGroup.Controls.Add(Me.EfficiencyBox)
      Me.InfoGroup.Controls.Add(Me.DateLabel)
      Me.InfoGroup.Controls.Add(Me.DatePicker)
      Me.InfoGroup.Controls.Add(Me.EfficiencyLabelRight)
      Me.InfoGroup.Controls.Add(Me.OperatorBox)
      Me.InfoGroup.Controls.Add(Me.OperatorLabel)
      Me.InfoGroup.Controls.Add(Me.CompanyBox)
      Me.InfoGroup.Controls.Add(Me.CheckLabel)
      Me.InfoGroup.Controls.Add(Me.ProjectLabel)
      Me.InfoGroup.Controls.Add(Me.TopElevationBox)
      Me.InfoGroup.Controls.Add(Me.NameBox)
      Me.InfoGroup.Controls.Add(Me.BoringLabel)
      Me.InfoGroup.Dock = System.Windows.Forms.DockStyle.Top
      Me.InfoGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
      Me.InfoGroup.Location = New System.Drawing.Point(309, 0)
      Me.InfoGroup.Name = "InfoGroup"
      Me.InfoGroup.Size = New System.Drawing.Size(3138, 309)
      Me.InfoGroup.TabIndex = 75
      Me.InfoGroup.TabStop = False
      Me.InfoGroup.Text = "Intestation"
      '
      'IsTexasConeCheck
      '
      Me.IsTexasConeCheck.AutoSize = False
      Me.IsTexasConeCheck.Location = New System.Drawing.Point(297, 786)
      Me.IsTexasConeCheck.Name = "IsTexasConeCheck"
      Me.IsTexasConeCheck.Size = New System.Drawing.Size(1088, 28)
      Me.IsTexasConeCheck.TabIndex = 67
      Me.IsTexasConeCheck.Text = "Is Texas Cone"
      Me.IsTexasConeCheck.UseVisualStyleBackColor = False
      '
      'EfficiencyLabel
      '
      Me.EfficiencyLabel.Location = New System.Drawing.Point(3145, 461)
      Me.EfficiencyLabel.Name = "EfficiencyLabel"
      Me.EfficiencyLabel.Size = New System.Drawing.Size(42, 24)
      Me.EfficiencyLabel.TabIndex = 42
      Me.EfficiencyLabel.Text = "F.C."
      '
      'EfficiencyUnitLabel
      '
      Me.EfficiencyUnitLabel.Location = New System.Drawing.Point(1597, 1088)
      Me.EfficiencyUnitLabel.Name = "EfficiencyUnitLabel"
      Me.EfficiencyUnitLabel.Size = New System.Drawing.Size(359, 28)
      Me.EfficiencyUnitLabel.TabIndex = 66
      Me.EfficiencyUnitLabel.Text = "Cumulative Efficiency Factor"
      Me.EfficiencyUnitLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
      '
      'EfficiencyBox
      '
      Me.EfficiencyBox.BackColor = System.Drawing.SystemColors.Window
      Me.EfficiencyBox.Id = "TXTpermeab"
      Me.EfficiencyBox.Location = New System.Drawing.Point(3297, 786)
      Me.EfficiencyBox.Name = "EfficiencyBox"
      Me.EfficiencyBox.Size = New System.Drawing.Size(342, 67)
      Me.EfficiencyBox.TabIndex = 14
      Me.EfficiencyBox.Text = "10"
      Me.EfficiencyBox.TextEditorWidth = 293
      '
      'DateLabel
      '
      Me.DateLabel.Location = New System.Drawing.Point(873, 312)
      Me.DateLabel.Name = "DateLabel"
      Me.DateLabel.Size = New System.Drawing.Size(334, 28)
      Me.DateLabel.TabIndex = 28
      Me.DateLabel.Text = "Date"
      Me.DateLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
      '
      'DatePicker
      '
      Me.DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Short
      Me.DatePicker.Location = New System.Drawing.Point(1602, 312)
      Me.DatePicker.Name = "DatePicker"
      Me.DatePicker.Size = New System.Drawing.Size(442, 42)
      Me.DatePicker.TabIndex = 27
      '
      'EfficiencyLabelRight
      '
      Me.EfficiencyLabelRight.Location = New System.Drawing.Point(1602, 172)
      Me.EfficiencyLabelRight.Name = "EfficiencyLabelRight"
      Me.EfficiencyLabelRight.Size = New System.Drawing.Size(334, 28)
      Me.EfficiencyLabelRight.TabIndex = 26
      Me.EfficiencyLabelRight.Text = "Boring Code"
      Me.EfficiencyLabelRight.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
      '
      'OperatorBox
      '
      Me.OperatorBox.BackColor = System.Drawing.SystemColors.Window
      Me.OperatorBox.Id = "TXTboringcode"
      Me.OperatorBox.Location = New System.Drawing.Point(414, 37)
      Me.OperatorBox.Name = "OperatorBox"
      Me.OperatorBox.Size = New System.Drawing.Size(287, 67)
      Me.OperatorBox.TabIndex = 25
      Me.OperatorBox.Text = "10"
      Me.OperatorBox.TextEditorWidth = 415
      '
      'OperatorLabel
      '
      Me.OperatorLabel.Location = New System.Drawing.Point(23, 172)
      Me.OperatorLabel.Name = "OperatorLabel"
      Me.OperatorLabel.Size = New System.Drawing.Size(334, 28)
      Me.OperatorLabel.TabIndex = 24
      Me.OperatorLabel.Text = "Company"
      Me.OperatorLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
      '
      'CompanyBox
      '
      Me.CompanyBox.BackColor = System.Drawing.SystemColors.Window
      Me.CompanyBox.Id = "TXTboringcode"
      Me.CompanyBox.Location = New System.Drawing.Point(297, 37)
      Me.CompanyBox.Name = "CompanyBox"
      Me.CompanyBox.Size = New System.Drawing.Size(445, 67)
      Me.CompanyBox.TabIndex = 22
      Me.CompanyBox.Text = "10"
      Me.CompanyBox.TextEditorWidth = 430
      '
      'TopElevationBox
      '
      Me.TopElevationBox.BackColor = System.Drawing.SystemColors.Window
      Me.TopElevationBox.Id = "TXTtopel"
      Me.TopElevationBox.Location = New System.Drawing.Point(297, 291)
      Me.TopElevationBox.Name = "TopElevationBox"
      Me.TopElevationBox.Size = New System.Drawing.Size(262, 67)
      Me.TopElevationBox.TabIndex = 4
      Me.TopElevationBox.Text = "[ -1000000, +1000000 ]"
      Me.TopElevationBox.TextEditorWidth = 258
      '
      'NameBox
      '
      Me.NameBox.BackColor = System.Drawing.SystemColors.Window
      Me.NameBox.Id = "TXTboringname"
      Me.NameBox.Location = New System.Drawing.Point(297, 27)
      Me.NameBox.Name = "NameBox"
      Me.NameBox.Size = New System.Drawing.Size(2138, 67)
      Me.NameBox.TabIndex = 1
      Me.NameBox.TextEditorWidth = 834
      '
      'ValidationErrors
      '
      Me.ValidationErrors.ContainerControl = Me
      '
      'ImportFileDialog
      '
      Me.ImportFileDialog.FileName = "Boring layers*.dbr"
      '
      'DepthColumn
      '
      Me.DepthColumn.HeaderText = "Elevation"
      Me.DepthColumn.Name = "DepthColumn"
      Me.DepthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
      Me.DepthColumn.Width = 295
      '
      'SptColumn
      '
      Me.SptColumn.HeaderText = "SPT"
      Me.SptColumn.Name = "SptColumn"
      Me.SptColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
      Me.SptColumn.Width = 54
      '
      'RqdColumn
      '
      Me.RqdColumn.HeaderText = "Eff"
      Me.RqdColumn.Name = "RqdColumn"
      Me.RqdColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
      '
      'EnergyRatioColumn
      '
      Me.EnergyRatioColumn.HeaderText = "TX"
      Me.EnergyRatioColumn.Name = "EnergyRatioColumn"
      Me.EnergyRatioColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
      '
      'RecoveryColumn
      '
      Me.RecoveryColumn.HeaderText = "Rec"
      Me.RecoveryColumn.Name = "RecoveryColumn"
      Me.RecoveryColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
      '
      'FRM_SPT
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
      Me.ClientSize = New System.Drawing.Size(1568, 5166)
      Me.Controls.Add(Me.SptGroup)
      Me.Controls.Add(Me.InfoGroup)
      Me.Controls.Add(Me.LayerGroup)
      Me.Controls.Add(Me.ButtonPanel)
      Me.MinimizeBox = False
      Me.Name = "FRM_SPT"
      Me.ShowIcon = False
      Me.Text = "SPT list"
      Me.LayerGroup.ResumeLayout(False)
      Me.SptGroup.ResumeLayout(False)
      CType(Me.SptGrid, System.ComponentModel.ISupportInitialize).EndInit()
      Me.GridPanel.ResumeLayout(False)
      Me.ButtonPanel.ResumeLayout(False)
      Me.InfoGroup.ResumeLayout(False)
      Me.InfoGroup.PerformLayout()
      CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub
  Friend WithEvents LayerGroup As System.Windows.Forms.GroupBox
  Friend WithEvents DeleteButton As Elegant.Ui.Button
  Friend WithEvents AddButton As Elegant.Ui.Button
  Friend WithEvents BoringList As System.Windows.Forms.ListBox
  Friend WithEvents SptGroup As System.Windows.Forms.GroupBox
  Friend WithEvents SptGrid As System.Windows.Forms.DataGridView
  Friend WithEvents DeleteLayerButton As Elegant.Ui.Button
  Friend WithEvents InsertButton As Elegant.Ui.Button
  Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
  Friend WithEvents GridPanel As System.Windows.Forms.Panel
  Friend WithEvents OkButton As Elegant.Ui.Button
  Friend WithEvents CancelSpacerPanel As System.Windows.Forms.Panel
  Friend WithEvents CancelButton As Elegant.Ui.Button
  Friend WithEvents BoringLabel As Elegant.Ui.Label
  Friend WithEvents ProjectLabel As Elegant.Ui.Label
  Friend WithEvents CheckLabel As Elegant.Ui.Label
  Friend WithEvents InfoGroup As System.Windows.Forms.GroupBox
  Friend WithEvents EfficiencyLabelRight As Elegant.Ui.Label
  Friend WithEvents OperatorBox As Elegant.Ui.TextBox
  Friend WithEvents OperatorLabel As Elegant.Ui.Label
  Friend WithEvents CompanyBox As Elegant.Ui.TextBox
  Friend WithEvents TopElevationBox As Elegant.Ui.TextBox
  Friend WithEvents NameBox As Elegant.Ui.TextBox
  Friend WithEvents DateLabel As Elegant.Ui.Label
  Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
  Friend WithEvents EfficiencyLabel As Elegant.Ui.Label
  Friend WithEvents EfficiencyUnitLabel As Elegant.Ui.Label
  Friend WithEvents EfficiencyBox As Elegant.Ui.TextBox
  Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
  Friend WithEvents ImportButton As Elegant.Ui.Button
  Friend WithEvents ImportFileDialog As System.Windows.Forms.OpenFileDialog
  Friend WithEvents IsTexasConeCheck As System.Windows.Forms.CheckBox
  Friend WithEvents DepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents SptColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents RqdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents EnergyRatioColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents RecoveryColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
