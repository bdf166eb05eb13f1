<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_AreaLoad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.NameGroupBox = New System.Windows.Forms.GroupBox()
        Me.FullAreaCheckBox = New System.Windows.Forms.CheckBox()
        Me.EditPointsButton = New Elegant.Ui.Button()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.StageGroupBox = New System.Windows.Forms.GroupBox()
        Me.LoadTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.StagesGroupBox = New System.Windows.Forms.GroupBox()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.StagesGrid = New System.Windows.Forms.DataGridView()
        Me.ActiveColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueGroupBox = New System.Windows.Forms.GroupBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.ActiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.SameAllStagesCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SpacerPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.NameGroupBox.SuspendLayout()
        Me.StageGroupBox.SuspendLayout()
        Me.StagesGroupBox.SuspendLayout()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.StagesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ValueGroupBox.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'NameGroupBox
        '
        Me.NameGroupBox.Controls.Add(Me.FullAreaCheckBox)
        Me.NameGroupBox.Controls.Add(Me.EditPointsButton)
        Me.NameGroupBox.Controls.Add(Me.NameTextBox)
        Me.NameGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(321, Short), Integer), CType(CType(322, Short), Integer))
        Me.NameGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NameGroupBox.Name = "NameGroupBox"
        Me.NameGroupBox.Size = New System.Drawing.Size(1097, 1099)
        Me.NameGroupBox.TabIndex = 173
        Me.NameGroupBox.TabStop = False
        Me.NameGroupBox.Text = "Geometry"
        '
        'FullAreaCheckBox
        '
        Me.FullAreaCheckBox.AutoSize = True
        Me.FullAreaCheckBox.Location = New System.Drawing.Point(18, 259)
        Me.FullAreaCheckBox.Name = "FullAreaCheckBox"
        Me.FullAreaCheckBox.Size = New System.Drawing.Size(403, 28)
        Me.FullAreaCheckBox.TabIndex = 39
        Me.FullAreaCheckBox.Text = "Apply to full area"
        Me.FullAreaCheckBox.UseVisualStyleBackColor = True
        '
        'EditPointsButton
        '
        Me.EditPointsButton.Id = "EditPointsButton"
        Me.EditPointsButton.Location = New System.Drawing.Point(37, 291)
        Me.EditPointsButton.Name = "EditPointsButton"
        Me.EditPointsButton.Size = New System.Drawing.Size(1531, 69)
        Me.EditPointsButton.TabIndex = 37
        Me.EditPointsButton.Text = "Edit Points"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(17, 66)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(444, 42)
        Me.NameTextBox.TabIndex = 0
        '
        'StageGroupBox
        '
        Me.StageGroupBox.Controls.Add(Me.LoadTypeComboBox)
        Me.StageGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.StageGroupBox.Location = New System.Drawing.Point(0, 1099)
        Me.StageGroupBox.Name = "StageGroupBox"
        Me.StageGroupBox.Size = New System.Drawing.Size(1097, 172)
        Me.StageGroupBox.TabIndex = 261
        Me.StageGroupBox.TabStop = False
        Me.StageGroupBox.Text = "Type of Load"
        '
        'LoadTypeComboBox
        '
        Me.LoadTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoadTypeComboBox.FormattingEnabled = True
        Me.LoadTypeComboBox.Location = New System.Drawing.Point(37, 25)
        Me.LoadTypeComboBox.Name = "LoadTypeComboBox"
        Me.LoadTypeComboBox.Size = New System.Drawing.Size(1531, 67)
        Me.LoadTypeComboBox.TabIndex = 0
        '
        'StagesGroupBox
        '
        Me.StagesGroupBox.Controls.Add(Me.GridGroupBox)
        Me.StagesGroupBox.Controls.Add(Me.ValueGroupBox)
        Me.StagesGroupBox.Controls.Add(Me.ActiveCheckBox)
        Me.StagesGroupBox.Controls.Add(Me.SameAllStagesCheckBox)
        Me.StagesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StagesGroupBox.Location = New System.Drawing.Point(0, 63)
        Me.StagesGroupBox.Name = "StagesGroupBox"
        Me.StagesGroupBox.Size = New System.Drawing.Size(1097, 1551)
        Me.StagesGroupBox.TabIndex = 174
        Me.StagesGroupBox.TabStop = False
        Me.StagesGroupBox.Text = "Loading History"
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.StagesGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.Location = New System.Drawing.Point(2, 389)
        Me.GridGroupBox.Name = "GridGroupBox"
        Me.GridGroupBox.Size = New System.Drawing.Size(831, 408)
        Me.GridGroupBox.TabIndex = 261
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "Stage Load"
        Me.GridGroupBox.Visible = False
        '
        'StagesGrid
        '
        Me.StagesGrid.AllowUserToAddRows = False
        Me.StagesGrid.AllowUserToDeleteRows = False
        Me.StagesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StagesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActiveColumn, Me.ValueColumn})
        Me.StagesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StagesGrid.Location = New System.Drawing.Point(2, 27)
        Me.StagesGrid.Name = "StagesGrid"
        Me.StagesGrid.RowHeadersWidth = 45
        Me.StagesGrid.Size = New System.Drawing.Size(1549, 1360)
        Me.StagesGrid.TabIndex = 0
        '
        'ActiveColumn
        '
        Me.ActiveColumn.FalseValue = ""
        Me.ActiveColumn.HeaderText = "Active"
        Me.ActiveColumn.IndeterminateValue = ""
        Me.ActiveColumn.Name = "ActiveColumn"
        Me.ActiveColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ActiveColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ActiveColumn.TrueValue = ""
        Me.ActiveColumn.Width = 290
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "Surcharge "
        Me.ValueColumn.Name = "ValueColumn"
        Me.ValueColumn.Width = 364
        '
        'ValueGroupBox
        '
        Me.ValueGroupBox.Controls.Add(Me.ValueLabel)
        Me.ValueGroupBox.Controls.Add(Me.UnitLabel)
        Me.ValueGroupBox.Controls.Add(Me.ValueTextBox)
        Me.ValueGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ValueGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(321, Short), Integer), CType(CType(322, Short), Integer))
        Me.ValueGroupBox.Location = New System.Drawing.Point(2, 54)
        Me.ValueGroupBox.Name = "ValueGroupBox"
        Me.ValueGroupBox.Size = New System.Drawing.Size(831, 81)
        Me.ValueGroupBox.TabIndex = 173
        Me.ValueGroupBox.TabStop = False
        Me.ValueGroupBox.Text = "Surcharge "
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(17, 25)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(830, 27)
        Me.ValueLabel.TabIndex = 2
        Me.ValueLabel.Text = "Surcharge "
        Me.ValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(430, 23)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(77, 27)
        Me.UnitLabel.TabIndex = 16
        Me.UnitLabel.Text = "kN/m2"
        Me.UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(374, 23)
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.ValueTextBox.Size = New System.Drawing.Size(291, 42)
        Me.ValueTextBox.TabIndex = 2
        '
        'ActiveCheckBox
        '
        Me.ActiveCheckBox.AutoSize = True
        Me.ActiveCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActiveCheckBox.Location = New System.Drawing.Point(2, 78)
        Me.ActiveCheckBox.Name = "ActiveCheckBox"
        Me.ActiveCheckBox.Size = New System.Drawing.Size(831, 28)
        Me.ActiveCheckBox.TabIndex = 18
        Me.ActiveCheckBox.Text = "Active"
        Me.ActiveCheckBox.UseVisualStyleBackColor = True
        '
        'SameAllStagesCheckBox
        '
        Me.SameAllStagesCheckBox.AutoSize = True
        Me.SameAllStagesCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SameAllStagesCheckBox.Location = New System.Drawing.Point(2, 27)
        Me.SameAllStagesCheckBox.Name = "SameAllStagesCheckBox"
        Me.SameAllStagesCheckBox.Size = New System.Drawing.Size(831, 28)
        Me.SameAllStagesCheckBox.TabIndex = 17
        Me.SameAllStagesCheckBox.Text = "Same For All Stages"
        Me.SameAllStagesCheckBox.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 2116)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1097, 77)
        Me.ButtonPanel.TabIndex = 262
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(318, Short), Integer), CType(CType(319, Short), Integer), CType(CType(320, Short), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.OkButton.Location = New System.Drawing.Point(30, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SpacerPanel.Location = New System.Drawing.Point(811, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(66, 77)
        Me.SpacerPanel.TabIndex = 259
        Me.SpacerPanel.Text = "SpacerPanel"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(318, Short), Integer), CType(CType(319, Short), Integer), CType(CType(320, Short), Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelButton.Location = New System.Drawing.Point(325, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'FRM_AreaLoad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(318, Short), Integer), CType(CType(319, Short), Integer), CType(CType(320, Short), Integer))
        Me.ClientSize = New System.Drawing.Size(1097, 1094)
        Me.Controls.Add(Me.StagesGroupBox)
        Me.Controls.Add(Me.StageGroupBox)
        Me.Controls.Add(Me.NameGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_AreaLoad"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Area Load"
        Me.NameGroupBox.ResumeLayout(False)
        Me.NameGroupBox.PerformLayout()
        Me.StageGroupBox.ResumeLayout(False)
        Me.StagesGroupBox.ResumeLayout(False)
        Me.StagesGroupBox.PerformLayout()
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.StagesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ValueGroupBox.ResumeLayout(False)
        Me.ValueGroupBox.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StageGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LoadTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents StagesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StagesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ValueGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ActiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SameAllStagesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ActiveColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SpacerPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents FullAreaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EditPointsButton As Elegant.Ui.Button
End Class
