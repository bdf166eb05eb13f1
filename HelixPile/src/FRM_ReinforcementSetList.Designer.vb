<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ReinforcementSetList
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
        Me.SetNewButton = New Elegant.Ui.Button()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReinforcementGrid = New System.Windows.Forms.DataGridView()
        Me.RebarColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SpacingFlagColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SpaceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CountColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OffsetColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.FillPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.ReinforcementGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetNewButton
        '
        Me.SetNewButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SetNewButton.Id = "WindowsForm1.ButtonForm1"
        Me.SetNewButton.Location = New System.Drawing.Point(3, 2278)
        Me.SetNewButton.Name = "SetNewButton"
        Me.SetNewButton.Size = New System.Drawing.Size(2279, 258)
        Me.SetNewButton.TabIndex = 68
        Me.SetNewButton.Text = "Button1"
        Me.SetNewButton.WordWrap = True
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.SetNewButton)
        Me.GridGroupBox.Controls.Add(Me.ReinforcementGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.GridGroupBox.Name = "GridGroupBox"
        Me.GridGroupBox.Size = New System.Drawing.Size(1931, 867)
        Me.GridGroupBox.TabIndex = 19
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "GroupBox1"
        '
        'ReinforcementGrid
        '
        Me.ReinforcementGrid.AllowUserToAddRows = False
        Me.ReinforcementGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReinforcementGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RebarColumn, Me.ValueColumn, Me.SpacingFlagColumn, Me.SpaceColumn, Me.CountColumn, Me.OffsetColumn})
        Me.ReinforcementGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReinforcementGrid.Location = New System.Drawing.Point(3, 27)
        Me.ReinforcementGrid.Name = "ReinforcementGrid"
        Me.ReinforcementGrid.Size = New System.Drawing.Size(2279, 1093)
        Me.ReinforcementGrid.TabIndex = 0
        '
        'RebarColumn
        '
        Me.RebarColumn.HeaderText = "Ø"
        Me.RebarColumn.Name = "RebarColumn"
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "p"
        Me.ValueColumn.Name = "ValueColumn"
        '
        'SpacingFlagColumn
        '
        Me.SpacingFlagColumn.FalseValue = "No"
        Me.SpacingFlagColumn.HeaderText = "UseSpacing"
        Me.SpacingFlagColumn.IndeterminateValue = "Null"
        Me.SpacingFlagColumn.Name = "SpacingFlagColumn"
        Me.SpacingFlagColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SpacingFlagColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SpacingFlagColumn.TrueValue = "Yes"
        '
        'SpaceColumn
        '
        Me.SpaceColumn.HeaderText = "Spacing"
        Me.SpaceColumn.Name = "SpaceColumn"
        '
        'CountColumn
        '
        Me.CountColumn.HeaderText = "n"
        Me.CountColumn.Name = "CountColumn"
        '
        'OffsetColumn
        '
        Me.OffsetColumn.HeaderText = "Offset X"
        Me.OffsetColumn.Name = "OffsetColumn"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.FillPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 867)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1931, 77)
        Me.ButtonPanel.TabIndex = 18
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2069, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "Εντάξει &"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'FillPanel
        '
        Me.FillPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.FillPanel.Location = New System.Drawing.Point(2070, 0)
        Me.FillPanel.Name = "FillPanel"
        Me.FillPanel.Size = New System.Drawing.Size(66, 77)
        Me.FillPanel.TabIndex = 259
        Me.FillPanel.Text = "FillPanel"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(2071, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Ακύρωση"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'FRM_ReinforcementSetList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1931, 812)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_ReinforcementSetList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Σύνολο οπλίσεων"
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.ReinforcementGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SetNewButton As Elegant.Ui.Button
    Friend WithEvents GridGroupBox As Windows.Forms.GroupBox
    Friend WithEvents ReinforcementGrid As Windows.Forms.DataGridView
    Friend WithEvents ButtonPanel As Windows.Forms.Panel
    Friend WithEvents OkButton As Windows.Forms.Button
    Friend WithEvents FillPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Windows.Forms.Button
    Friend WithEvents RebarColumn As Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ValueColumn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpacingFlagColumn As Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SpaceColumn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CountColumn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OffsetColumn As Windows.Forms.DataGridViewTextBoxColumn
End Class
