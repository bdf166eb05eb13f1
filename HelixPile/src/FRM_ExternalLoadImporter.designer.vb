<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FRM_ExternalLoadImporter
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
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SpacerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SettingsGroup = New System.Windows.Forms.GroupBox()
        Me.PassAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.ImportButton = New Elegant.Ui.Button()
        Me.FileButton = New Elegant.Ui.Button()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.LoadsGroup = New System.Windows.Forms.GroupBox()
        Me.LoadsGrid = New System.Windows.Forms.DataGridView()
        Me.JointColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OutputCaseColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StepTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FzColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MxxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MyyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MzzColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SectionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.XColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeepTypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BottomPanel.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.LoadsGroup.SuspendLayout()
        CType(Me.LoadsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.SpacerPanel)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 1369)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(2263, 77)
        Me.BottomPanel.TabIndex = 54
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2264, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(2265, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(66, 77)
        Me.SpacerPanel.TabIndex = 259
        Me.SpacerPanel.Text = "SpacerPanel"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(2266, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.PassAllCheckBox)
        Me.SettingsGroup.Controls.Add(Me.NoteLabel)
        Me.SettingsGroup.Controls.Add(Me.ImportButton)
        Me.SettingsGroup.Controls.Add(Me.FileButton)
        Me.SettingsGroup.Controls.Add(Me.PathTextBox)
        Me.SettingsGroup.Controls.Add(Me.PathLabel)
        Me.SettingsGroup.Controls.Add(Me.TypeComboBox)
        Me.SettingsGroup.Controls.Add(Me.TypeLabel)
        Me.SettingsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SettingsGroup.Location = New System.Drawing.Point(0, 0)
        Me.SettingsGroup.Name = "SettingsGroup"
        Me.SettingsGroup.Size = New System.Drawing.Size(2263, 364)
        Me.SettingsGroup.TabIndex = 263
        Me.SettingsGroup.TabStop = False
        Me.SettingsGroup.Tag = ""
        Me.SettingsGroup.Text = "General Options"
        '
        'PassAllCheckBox
        '
        Me.PassAllCheckBox.Location = New System.Drawing.Point(2267, 54)
        Me.PassAllCheckBox.Name = "PassAllCheckBox"
        Me.PassAllCheckBox.Size = New System.Drawing.Size(1377, 67)
        Me.PassAllCheckBox.TabIndex = 174
        Me.PassAllCheckBox.Text = "Pass All to Single Material"
        Me.PassAllCheckBox.UseVisualStyleBackColor = True
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(2268, 72)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(890, 172)
        Me.NoteLabel.TabIndex = 261
        Me.NoteLabel.Text = "Imported loads are listed per joint and load case."
        '
        'ImportButton
        '
        Me.ImportButton.Id = "FRM_ExternalLoadImporter_BTN_IMPORT"
        Me.ImportButton.Location = New System.Drawing.Point(1580, 54)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(410, 42)
        Me.ImportButton.TabIndex = 5
        Me.ImportButton.Text = "Import"
        '
        'FileButton
        '
        Me.FileButton.Id = "FRM_ExternalLoadImporter_BTN_FILE"
        Me.FileButton.Location = New System.Drawing.Point(2269, 263)
        Me.FileButton.Name = "FileButton"
        Me.FileButton.Size = New System.Drawing.Size(410, 14)
        Me.FileButton.TabIndex = 4
        Me.FileButton.Text = "Open"
        '
        'PathTextBox
        '
        Me.PathTextBox.Location = New System.Drawing.Point(313, 54)
        Me.PathTextBox.Name = "PathTextBox"
        Me.PathTextBox.Size = New System.Drawing.Size(1691, 42)
        Me.PathTextBox.TabIndex = 3
        '
        'PathLabel
        '
        Me.PathLabel.Location = New System.Drawing.Point(12, 54)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(33, 14)
        Me.PathLabel.TabIndex = 2
        Me.PathLabel.Text = "File"
        Me.PathLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TypeComboBox
        '
        Me.TypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Items.AddRange(New Object() {"CSV", "TXT", "XLS", "SAP2000", "ETABS", "XLSX"})
        Me.TypeComboBox.Location = New System.Drawing.Point(313, 69)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(444, 67)
        Me.TypeComboBox.TabIndex = 1
        '
        'TypeLabel
        '
        Me.TypeLabel.Location = New System.Drawing.Point(12, 69)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(33, 14)
        Me.TypeLabel.TabIndex = 0
        Me.TypeLabel.Text = "Type"
        Me.TypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LoadsGroup
        '
        Me.LoadsGroup.Controls.Add(Me.LoadsGrid)
        Me.LoadsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadsGroup.Location = New System.Drawing.Point(0, 364)
        Me.LoadsGroup.Name = "LoadsGroup"
        Me.LoadsGroup.Size = New System.Drawing.Size(2263, 838)
        Me.LoadsGroup.TabIndex = 306
        Me.LoadsGroup.TabStop = False
        Me.LoadsGroup.Text = "Entered Footings"
        '
        'LoadsGrid
        '
        Me.LoadsGrid.AllowUserToAddRows = False
        Me.LoadsGrid.AllowUserToDeleteRows = False
        Me.LoadsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LoadsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.JointColumn, Me.OutputCaseColumn, Me.CaseTypeColumn, Me.StepTypeColumn, Me.FxColumn, Me.FyColumn, Me.FzColumn, Me.MxxColumn, Me.MyyColumn, Me.MzzColumn, Me.SectionColumn, Me.XColumn, Me.YColumn, Me.ZColumn, Me.DeepTypeColumn, Me.DxColumn, Me.DyColumn})
        Me.LoadsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadsGrid.Location = New System.Drawing.Point(3, 16)
        Me.LoadsGrid.Name = "LoadsGrid"
        Me.LoadsGrid.Size = New System.Drawing.Size(2270, 840)
        Me.LoadsGrid.TabIndex = 1
        '
        'JointColumn
        '
        Me.JointColumn.HeaderText = "ID"
        Me.JointColumn.Name = "JointColumn"
        Me.JointColumn.ReadOnly = True
        Me.JointColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.JointColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.JointColumn.Width = 364
        '
        'OutputCaseColumn
        '
        Me.OutputCaseColumn.HeaderText = "Case"
        Me.OutputCaseColumn.Name = "OutputCaseColumn"
        Me.OutputCaseColumn.ReadOnly = True
        Me.OutputCaseColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CaseTypeColumn
        '
        Me.CaseTypeColumn.HeaderText = "Type"
        Me.CaseTypeColumn.Name = "CaseTypeColumn"
        Me.CaseTypeColumn.ReadOnly = True
        Me.CaseTypeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'StepTypeColumn
        '
        Me.StepTypeColumn.HeaderText = "Step Type"
        Me.StepTypeColumn.Name = "StepTypeColumn"
        Me.StepTypeColumn.ReadOnly = True
        Me.StepTypeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StepTypeColumn.Width = 364
        '
        'FxColumn
        '
        Me.FxColumn.HeaderText = "F1 [kN]"
        Me.FxColumn.Name = "FxColumn"
        Me.FxColumn.ReadOnly = True
        Me.FxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FxColumn.Width = 364
        '
        'FyColumn
        '
        Me.FyColumn.HeaderText = "F2 [kN]"
        Me.FyColumn.Name = "FyColumn"
        Me.FyColumn.ReadOnly = True
        Me.FyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FyColumn.Width = 364
        '
        'FzColumn
        '
        Me.FzColumn.HeaderText = "F3 [kN]"
        Me.FzColumn.Name = "FzColumn"
        Me.FzColumn.ReadOnly = True
        Me.FzColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FzColumn.Width = 364
        '
        'MxxColumn
        '
        Me.MxxColumn.HeaderText = "M1 [kNm]"
        Me.MxxColumn.Name = "MxxColumn"
        Me.MxxColumn.ReadOnly = True
        Me.MxxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MxxColumn.Width = 364
        '
        'MyyColumn
        '
        Me.MyyColumn.HeaderText = "M2 [kNm]"
        Me.MyyColumn.Name = "MyyColumn"
        Me.MyyColumn.ReadOnly = True
        Me.MyyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MyyColumn.Width = 364
        '
        'MzzColumn
        '
        Me.MzzColumn.HeaderText = "M3 [kNm]"
        Me.MzzColumn.Name = "MzzColumn"
        Me.MzzColumn.ReadOnly = True
        Me.MzzColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MzzColumn.Width = 364
        '
        'SectionColumn
        '
        Me.SectionColumn.HeaderText = "MATERIAL"
        Me.SectionColumn.Name = "SectionColumn"
        '
        'XColumn
        '
        Me.XColumn.HeaderText = "ApplicationX [m]"
        Me.XColumn.Name = "XColumn"
        Me.XColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.XColumn.Width = 364
        '
        'YColumn
        '
        Me.YColumn.HeaderText = "ApplicationY [m]"
        Me.YColumn.Name = "YColumn"
        Me.YColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.YColumn.Width = 364
        '
        'ZColumn
        '
        Me.ZColumn.HeaderText = "ApplicationZ [m]"
        Me.ZColumn.Name = "ZColumn"
        Me.ZColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ZColumn.Width = 364
        '
        'DeepTypeColumn
        '
        Me.DeepTypeColumn.HeaderText = "BEARING"
        Me.DeepTypeColumn.Items.AddRange(New Object() {"KOSINUSI", "POVŠINE"})
        Me.DeepTypeColumn.Name = "DeepTypeColumn"
        Me.DeepTypeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'DxColumn
        '
        Me.DxColumn.HeaderText = "Dx"
        Me.DxColumn.Name = "DxColumn"
        Me.DxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DxColumn.Width = 290
        '
        'DyColumn
        '
        Me.DyColumn.HeaderText = "Dy"
        Me.DyColumn.Name = "DyColumn"
        Me.DyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DyColumn.Width = 290
        '
        'FRM_ExternalLoadImporter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2263, 1578)
        Me.Controls.Add(Me.LoadsGroup)
        Me.Controls.Add(Me.SettingsGroup)
        Me.Controls.Add(Me.BottomPanel)
        Me.MinimizeBox = False
        Me.Name = "FRM_ExternalLoadImporter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "External Loads"
        Me.BottomPanel.ResumeLayout(False)
        Me.SettingsGroup.ResumeLayout(False)
        Me.SettingsGroup.PerformLayout()
        Me.LoadsGroup.ResumeLayout(False)
        CType(Me.LoadsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SpacerPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents SettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FileButton As Elegant.Ui.Button
    Friend WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents ImportButton As Elegant.Ui.Button
    Friend WithEvents LoadsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LoadsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents JointColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OutputCaseColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CaseTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StepTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FzColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MxxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MyyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MzzColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SectionColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents XColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeepTypeColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PassAllCheckBox As System.Windows.Forms.CheckBox
End Class
