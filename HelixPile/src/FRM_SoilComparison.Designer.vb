<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SoilComparison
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
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.ComparisonGrid = New System.Windows.Forms.DataGridView()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ApplySelectedButton = New Elegant.Ui.Button()
        Me.ParameterGroupBox = New System.Windows.Forms.GroupBox()
        Me.FirstValueTextBox = New System.Windows.Forms.TextBox()
        Me.FirstTitleLabel = New System.Windows.Forms.Label()
        Me.SecondValueTextBox = New System.Windows.Forms.TextBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.SecondTitleLabel = New System.Windows.Forms.Label()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.SelectAllButton = New Elegant.Ui.Button()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.ComparisonGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.ParameterGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.ComparisonGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.GridGroupBox.Name = "GridGroupBox"
        Me.GridGroupBox.Size = New System.Drawing.Size(837, 838)
        Me.GridGroupBox.TabIndex = 0
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "Soils Combined"
        '
        'ComparisonGrid
        '
        Me.ComparisonGrid.AllowUserToAddRows = False
        Me.ComparisonGrid.AllowUserToDeleteRows = False
        Me.ComparisonGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ComparisonGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComparisonGrid.Location = New System.Drawing.Point(3, 16)
        Me.ComparisonGrid.Name = "ComparisonGrid"
        Me.ComparisonGrid.Size = New System.Drawing.Size(839, 840)
        Me.ComparisonGrid.TabIndex = 0
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.SelectAllButton)
        Me.ButtonPanel.Controls.Add(Me.ApplySelectedButton)
        Me.ButtonPanel.Controls.Add(Me.ParameterGroupBox)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 838)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(837, 78)
        Me.ButtonPanel.TabIndex = 285
        '
        'ApplySelectedButton
        '
        Me.ApplySelectedButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.ApplySelectedButton.Id = "9c6aa63a-7f12-4314-8665-c8af024d125d"
        Me.ApplySelectedButton.Location = New System.Drawing.Point(841, 0)
        Me.ApplySelectedButton.Name = "ApplySelectedButton"
        Me.ApplySelectedButton.Size = New System.Drawing.Size(379, 78)
        Me.ApplySelectedButton.TabIndex = 292
        Me.ApplySelectedButton.Text = "Apply Selected"
        '
        'ParameterGroupBox
        '
        Me.ParameterGroupBox.Controls.Add(Me.FirstValueTextBox)
        Me.ParameterGroupBox.Controls.Add(Me.FirstTitleLabel)
        Me.ParameterGroupBox.Controls.Add(Me.SecondValueTextBox)
        Me.ParameterGroupBox.Controls.Add(Me.UnitsLabel)
        Me.ParameterGroupBox.Controls.Add(Me.SecondTitleLabel)
        Me.ParameterGroupBox.Location = New System.Drawing.Point(68, 261)
        Me.ParameterGroupBox.Name = "ParameterGroupBox"
        Me.ParameterGroupBox.Size = New System.Drawing.Size(842, 37)
        Me.ParameterGroupBox.TabIndex = 379
        Me.ParameterGroupBox.TabStop = False
        Me.ParameterGroupBox.Text = "DataGrid"
        Me.ParameterGroupBox.Visible = False
        '
        'FirstValueTextBox
        '
        Me.FirstValueTextBox.Enabled = False
        Me.FirstValueTextBox.Location = New System.Drawing.Point(456, 25)
        Me.FirstValueTextBox.Name = "FirstValueTextBox"
        Me.FirstValueTextBox.Size = New System.Drawing.Size(37, 42)
        Me.FirstValueTextBox.TabIndex = 75
        '
        'FirstTitleLabel
        '
        Me.FirstTitleLabel.Font = New System.Drawing.Font("Bahnschrift SemiCondensed", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.FirstTitleLabel.Location = New System.Drawing.Point(5, 25)
        Me.FirstTitleLabel.Name = "FirstTitleLabel"
        Me.FirstTitleLabel.Size = New System.Drawing.Size(306, 16)
        Me.FirstTitleLabel.TabIndex = 71
        Me.FirstTitleLabel.Text = "Remove First Point by : "
        Me.FirstTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SecondValueTextBox
        '
        Me.SecondValueTextBox.Enabled = False
        Me.SecondValueTextBox.Location = New System.Drawing.Point(296, 25)
        Me.SecondValueTextBox.Name = "SecondValueTextBox"
        Me.SecondValueTextBox.Size = New System.Drawing.Size(37, 42)
        Me.SecondValueTextBox.TabIndex = 72
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(843, 22)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(82, 70)
        Me.UnitsLabel.TabIndex = 73
        Me.UnitsLabel.Text = "eff = (base) (1-ku)^-"
        Me.UnitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondTitleLabel
        '
        Me.SecondTitleLabel.Font = New System.Drawing.Font("Bahnschrift SemiCondensed", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.SecondTitleLabel.Location = New System.Drawing.Point(322, 25)
        Me.SecondTitleLabel.Name = "SecondTitleLabel"
        Me.SecondTitleLabel.Size = New System.Drawing.Size(301, 16)
        Me.SecondTitleLabel.TabIndex = 74
        Me.SecondTitleLabel.Text = "Start with : "
        Me.SecondTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(844, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(79, 78)
        Me.SpacerPanel.TabIndex = 312
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "71295d7e-64a9-4200-a40d-9881436ec748"
        Me.CancelButton.Location = New System.Drawing.Point(845, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 78)
        Me.CancelButton.TabIndex = 332
        Me.CancelButton.Text = "Cancel"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SelectAllButton.Id = "470c1bf6-ccfb-4db6-9eb1-9dafb5e96257"
        Me.SelectAllButton.Location = New System.Drawing.Point(0, 0)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(846, 78)
        Me.SelectAllButton.TabIndex = 376
        Me.SelectAllButton.Text = "Select All"
        '
        'FRM_SoilComparison
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(79, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(837, 812)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MinimizeBox = False
        Me.Name = "FRM_SoilComparison"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Select 2 Set of Parameters for Comparasion"
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.ComparisonGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ParameterGroupBox.ResumeLayout(False)
        Me.ParameterGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridGroupBox As GroupBox
    Friend WithEvents ComparisonGrid As DataGridView
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents ApplySelectedButton As Elegant.Ui.Button
    Friend WithEvents ParameterGroupBox As GroupBox
    Friend WithEvents FirstValueTextBox As TextBox
    Friend WithEvents FirstTitleLabel As Label
    Friend WithEvents SecondValueTextBox As TextBox
    Friend WithEvents UnitsLabel As Label
    Friend WithEvents SecondTitleLabel As Label
    Friend WithEvents SpacerPanel As Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents SelectAllButton As Elegant.Ui.Button
End Class
