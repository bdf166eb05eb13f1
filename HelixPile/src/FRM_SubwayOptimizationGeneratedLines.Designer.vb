<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_SubwayOptimizationGeneratedLines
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
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.LinesGrid = New System.Windows.Forms.DataGridView()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CostColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SmoothedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.LinesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FooterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BTN_OK
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2618, 0)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OkButton.Name = "BTN_OK"
        Me.OkButton.Size = New System.Drawing.Size(376, 263)
        Me.OkButton.TabIndex = 27
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(2817, 0)
        Me.SpacerPanel.Name = "Panel1"
        Me.SpacerPanel.Size = New System.Drawing.Size(79, 263)
        Me.SpacerPanel.TabIndex = 28
        '
        'BTN_Cancel
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(3277, 0)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelButton.Name = "BTN_Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(35, 263)
        Me.CancelButton.TabIndex = 16
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.LinesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.StationColumn, Me.CostColumn, Me.SmoothedColumn, Me.SelectColumn})
        Me.LinesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinesGrid.Location = New System.Drawing.Point(0, 0)
        Me.LinesGrid.Name = "DataGridView1"
        Me.LinesGrid.Size = New System.Drawing.Size(1931, 2648)
        Me.LinesGrid.TabIndex = 73
        '
        'Panel_buttom
        '
        Me.FooterPanel.Controls.Add(Me.OkButton)
        Me.FooterPanel.Controls.Add(Me.SpacerPanel)
        Me.FooterPanel.Controls.Add(Me.CancelButton)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 2648)
        Me.FooterPanel.Name = "Panel_buttom"
        Me.FooterPanel.Size = New System.Drawing.Size(1931, 263)
        Me.FooterPanel.TabIndex = 72
        '
        'DataGridViewTextBoxColumn1
        '
        Me.NameColumn.HeaderText = "Name"
        Me.NameColumn.Name = "DataGridViewTextBoxColumn1"
        Me.NameColumn.Width = 831
        '
        'DataGridViewTextBoxColumn2
        '
        Me.StationColumn.HeaderText = "Station"
        Me.StationColumn.Name = "DataGridViewTextBoxColumn2"
        Me.StationColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.StationColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.CostColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.CostColumn.HeaderText = "Cost Value above"
        Me.CostColumn.Name = "DataGridViewTextBoxColumn3"
        Me.CostColumn.ReadOnly = True
        Me.CostColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CostColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.SmoothedColumn.HeaderText = "Smoothed"
        Me.SmoothedColumn.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.SelectColumn.FalseValue = "no"
        Me.SelectColumn.HeaderText = "Validation"
        Me.SelectColumn.IndeterminateValue = "Nothing"
        Me.SelectColumn.Name = "DataGridViewCheckBoxColumn1"
        Me.SelectColumn.TrueValue = "yes"
        Me.SelectColumn.Width = 290
        '
        'FRM_SubwayOptimizationGeneratedLines
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1931, 812)
        Me.Controls.Add(Me.LinesGrid)
        Me.Controls.Add(Me.FooterPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SubwayOptimizationGeneratedLines"
        Me.ShowIcon = False
        Me.Text = "Complementary line validation"
        CType(Me.LinesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FooterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OkButton As Button
    Friend WithEvents SpacerPanel As Panel
    Friend WithEvents CancelButton As Button
    Friend WithEvents LinesGrid As DataGridView
    Friend WithEvents FooterPanel As Panel
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents StationColumn As DataGridViewTextBoxColumn
    Friend WithEvents CostColumn As DataGridViewTextBoxColumn
    Friend WithEvents SmoothedColumn As DataGridViewTextBoxColumn
    Friend WithEvents SelectColumn As DataGridViewCheckBoxColumn
End Class
