<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PlateDistrurbanceEffectsvb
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_PlateDistrurbanceEffectsvb))
        Me.InfoBox = New System.Windows.Forms.TextBox()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.MColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridGutter = New System.Windows.Forms.Panel()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.IdentityPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoBox
        '
        Me.InfoBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.InfoBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.InfoBox.Enabled = False
        Me.InfoBox.Location = New System.Drawing.Point(BinaryResources.GetInt(820), 0)
        Me.InfoBox.Multiline = True
        Me.InfoBox.Name = "TextBox1"
        Me.InfoBox.Size = New System.Drawing.Size(BinaryResources.GetInt(302), BinaryResources.GetInt(1517))
        Me.InfoBox.TabIndex = 0
        Me.InfoBox.Text = resources.GetString("TextBox1.Text")
        '
        'ResultsGrid
        '
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MColumn, Me.MelColumn, Me.AColumn, Me.BColumn})
        Me.ResultsGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.ResultsGrid.Location = New System.Drawing.Point(0, 0)
        Me.ResultsGrid.Name = "gv_loads"
        Me.ResultsGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(879), BinaryResources.GetInt(324))
        Me.ResultsGrid.TabIndex = 1
        '
        'MColumn
        '
        Me.MColumn.HeaderText = "Station"
        Me.MColumn.Name = "Column1"
        Me.MColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MelColumn
        '
        Me.MelColumn.HeaderText = "Elevation"
        Me.MelColumn.Name = "Column2"
        Me.MelColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'AColumn
        '
        Me.AColumn.HeaderText = "Force Magnitude"
        Me.AColumn.Name = "Column3"
        Me.AColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'BColumn
        '
        Me.BColumn.HeaderText = "Capacity"
        Me.BColumn.Name = "Column4"
        Me.BColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GridGutter
        '
        Me.GridGutter.Dock = System.Windows.Forms.DockStyle.Left
        Me.GridGutter.Location = New System.Drawing.Point(BinaryResources.GetInt(879), 0)
        Me.GridGutter.Name = "Panel1"
        Me.GridGutter.Size = New System.Drawing.Size(BinaryResources.GetInt(21), BinaryResources.GetInt(324))
        Me.GridGutter.TabIndex = 2
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.IdentityPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, BinaryResources.GetInt(324))
        Me.ButtonPanel.Name = "Panel2"
        Me.ButtonPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(5232), BinaryResources.GetInt(77))
        Me.ButtonPanel.TabIndex = 3
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2084), 0)
        Me.OkButton.Name = "btnOk"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(77))
        Me.OkButton.TabIndex = BinaryResources.GetInt(260)
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'IdentityPanel
        '
        Me.IdentityPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.IdentityPanel.Id = "9829"
        Me.IdentityPanel.Location = New System.Drawing.Point(BinaryResources.GetInt(791), 0)
        Me.IdentityPanel.Name = "Ribbon3"
        Me.IdentityPanel.Size = New System.Drawing.Size(BinaryResources.GetInt(66), BinaryResources.GetInt(77))
        Me.IdentityPanel.TabIndex = BinaryResources.GetInt(259)
        Me.IdentityPanel.Text = "Ribbon3"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(348), 0)
        Me.CancelButton.Name = "btnCancel"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(77))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(173)
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'FRM_PlateDistrurbanceEffects
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(5232), BinaryResources.GetInt(1545))
        Me.Controls.Add(Me.InfoBox)
        Me.Controls.Add(Me.GridGutter)
        Me.Controls.Add(Me.ResultsGrid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PlateDistrurbanceEffects"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Plate Distrubance Effects"
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents InfoBox As TextBox
    Friend WithEvents ResultsGrid As DataGridView
    Friend WithEvents GridGutter As Panel
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OkButton As Button
    Friend WithEvents IdentityPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents MColumn As DataGridViewTextBoxColumn
    Friend WithEvents MelColumn As DataGridViewTextBoxColumn
    Friend WithEvents AColumn As DataGridViewTextBoxColumn
    Friend WithEvents BColumn As DataGridViewTextBoxColumn
End Class
