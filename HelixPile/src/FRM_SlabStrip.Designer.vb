<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SlabStrip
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
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SidePanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.StripsGroup = New System.Windows.Forms.GroupBox()
        Me.AddStripButton = New Elegant.Ui.Button()
        Me.StripsGrid = New System.Windows.Forms.DataGridView()
        Me.PlacementColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TopRebarColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.BottomRebarColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Level1Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Level2Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FooterPanel.SuspendLayout
        Me.StripsGroup.SuspendLayout
        CType(Me.StripsGrid,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.OkButton)
        Me.FooterPanel.Controls.Add(Me.SidePanel)
        Me.FooterPanel.Controls.Add(Me.CancelButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 867)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(1565, 77)
        Me.FooterPanel.TabIndex = 4
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2280, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "Βγάλε στην Κόψη"
        Me.OkButton.UseVisualStyleBackColor = false
        '
        'SidePanel
        '
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SidePanel.Location = New System.Drawing.Point(1364, 0)
        Me.SidePanel.Name = "SidePanel"
        Me.SidePanel.Size = New System.Drawing.Size(66, 77)
        Me.SidePanel.TabIndex = 259
        Me.SidePanel.Text = "SidePanel"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(2281, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Άκυρο"
        Me.CancelButton.UseVisualStyleBackColor = false
        '
        'StripsGroup
        '
        Me.StripsGroup.Controls.Add(Me.AddStripButton)
        Me.StripsGroup.Controls.Add(Me.StripsGrid)
        Me.StripsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StripsGroup.Location = New System.Drawing.Point(0, 0)
        Me.StripsGroup.Name = "StripsGroup"
        Me.StripsGroup.Size = New System.Drawing.Size(1565, 867)
        Me.StripsGroup.TabIndex = 17
        Me.StripsGroup.TabStop = false
        Me.StripsGroup.Text = "Καταχωρημένα Ορίσματα"
        '
        'AddStripButton
        '
        Me.AddStripButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AddStripButton.Id = "Elegant.Ui.Button2"
        Me.AddStripButton.Location = New System.Drawing.Point(3, 2278)
        Me.AddStripButton.Name = "AddStripButton"
        Me.AddStripButton.Size = New System.Drawing.Size(367, 258)
        Me.AddStripButton.TabIndex = 68
        Me.AddStripButton.Text = "Set new"
        Me.AddStripButton.WordWrap = true
        '
        'StripsGrid
        '
        Me.StripsGrid.AllowUserToAddRows = false
        Me.StripsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StripsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PlacementColumn, Me.TopRebarColumn, Me.BottomRebarColumn, Me.Level1Column, Me.Level2Column})
        Me.StripsGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.StripsGrid.Location = New System.Drawing.Point(3, 27)
        Me.StripsGrid.Name = "StripsGrid"
        Me.StripsGrid.Size = New System.Drawing.Size(367, 1093)
        Me.StripsGrid.TabIndex = 0
        '
        'PlacementColumn
        '
        Me.PlacementColumn.HeaderText = "Placement"
        Me.PlacementColumn.Items.AddRange(New Object() {"Middle Strip", "Column Strip"})
        Me.PlacementColumn.Name = "PlacementColumn"
        '
        'TopRebarColumn
        '
        Me.TopRebarColumn.HeaderText = "Top reinf."
        Me.TopRebarColumn.Name = "TopRebarColumn"
        Me.TopRebarColumn.Text = "..."
        '
        'BottomRebarColumn
        '
        Me.BottomRebarColumn.HeaderText = "Bot reinf."
        Me.BottomRebarColumn.Name = "BottomRebarColumn"
        Me.BottomRebarColumn.Text = "..."
        '
        'Level1Column
        '
        Me.Level1Column.HeaderText = "L1"
        Me.Level1Column.Name = "Level1Column"
        Me.Level1Column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Level2Column
        '
        Me.Level2Column.HeaderText = "L2"
        Me.Level2Column.Name = "Level2Column"
        Me.Level2Column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FRM_SlabStrip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        Me.ClientSize = New System.Drawing.Size(1565, 812)
        Me.Controls.Add(Me.StripsGroup)
        Me.Controls.Add(Me.FooterPanel)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FRM_SlabStrip"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.Text = "ΠΕΔΙΟ ΑΛΛΑΓΗΣ ΔΙΑΤΟΜΩΝ"
        Me.FooterPanel.ResumeLayout(false)
        Me.StripsGroup.ResumeLayout(false)
        CType(Me.StripsGrid,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SidePanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents StripsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StripsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents AddStripButton As Elegant.Ui.Button
    Friend WithEvents PlacementColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents TopRebarColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents BottomRebarColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Level1Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Level2Column As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
