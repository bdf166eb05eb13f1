<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DuctileIronPiles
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
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.PilesGrid = New System.Windows.Forms.DataGridView()
        Me.OkButton = New Elegant.Ui.Button()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DiameterColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThicknessColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YieldColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModulusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonPanel.SuspendLayout()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.PilesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 391)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(2253, 78)
        Me.ButtonPanel.TabIndex = 259
        Me.ButtonPanel.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(878, 0)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(333, 78)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = ""
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.PilesGrid)
        Me.GridGroupBox.Controls.Add(Me.OkButton)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(201, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.GridGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.GridGroupBox.Name = ""
        Me.GridGroupBox.Size = New System.Drawing.Size(2253, 391)
        Me.GridGroupBox.TabIndex = 261
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = ""
        '
        'PilesGrid
        '
        Me.PilesGrid.AllowUserToAddRows = False
        Me.PilesGrid.AllowUserToDeleteRows = False
        Me.PilesGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.PilesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PilesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.CodeColumn, Me.DiameterColumn, Me.ThicknessColumn, Me.YieldColumn, Me.ModulusColumn})
        Me.PilesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PilesGrid.Location = New System.Drawing.Point(3, 27)
        Me.PilesGrid.Name = ""
        Me.PilesGrid.Size = New System.Drawing.Size(2254, 1533)
        Me.PilesGrid.TabIndex = 259
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(3, 1534)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(2254, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = ""
        Me.OkButton.WordWrap = True
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = ""
        Me.NameColumn.Name = ""
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = 38
        '
        'CodeColumn
        '
        Me.CodeColumn.HeaderText = ""
        Me.CodeColumn.Name = ""
        Me.CodeColumn.ReadOnly = True
        Me.CodeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DiameterColumn
        '
        Me.DiameterColumn.HeaderText = ""
        Me.DiameterColumn.Name = ""
        Me.DiameterColumn.ReadOnly = True
        Me.DiameterColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DiameterColumn.Width = 295
        '
        'ThicknessColumn
        '
        Me.ThicknessColumn.HeaderText = ""
        Me.ThicknessColumn.Name = ""
        Me.ThicknessColumn.ReadOnly = True
        Me.ThicknessColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ThicknessColumn.Width = 295
        '
        'YieldColumn
        '
        Me.YieldColumn.HeaderText = ""
        Me.YieldColumn.Name = ""
        Me.YieldColumn.ReadOnly = True
        Me.YieldColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.YieldColumn.Width = 290
        '
        'ModulusColumn
        '
        Me.ModulusColumn.HeaderText = ""
        Me.ModulusColumn.Name = ""
        Me.ModulusColumn.ReadOnly = True
        Me.ModulusColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FRM_DuctileIronPiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2253, 803)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ""
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ""
        Me.ButtonPanel.ResumeLayout(False)
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.PilesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PilesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DiameterColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThicknessColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModulusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
