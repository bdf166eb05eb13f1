<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SoilProfilesCheck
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
        Me.SoilGrid = New System.Windows.Forms.DataGridView()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.SelectAllButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.DetailsGroupBox = New System.Windows.Forms.GroupBox()
        Me.RightTextBox = New System.Windows.Forms.TextBox()
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.LeftTextBox = New System.Windows.Forms.TextBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.RightLabel = New System.Windows.Forms.Label()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        CType(Me.SoilGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridGroupBox.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.DetailsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'SoilGrid
        '
        Me.SoilGrid.AllowUserToAddRows = False
        Me.SoilGrid.AllowUserToDeleteRows = False
        Me.SoilGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SoilGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SoilGrid.Location = New System.Drawing.Point(3, 16)
        Me.SoilGrid.Name = ""
        Me.SoilGrid.Size = New System.Drawing.Size(4613, 2636)
        Me.SoilGrid.TabIndex = 0
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.SoilGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.GridGroupBox.Name = ""
        Me.GridGroupBox.Size = New System.Drawing.Size(4614, 4615)
        Me.GridGroupBox.TabIndex = 363
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = ""
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.SelectAllButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.DetailsGroupBox)
        Me.ButtonPanel.Controls.Add(Me.RightPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 4615)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(4614, 78)
        Me.ButtonPanel.TabIndex = 379
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SelectAllButton.Id = ""
        Me.SelectAllButton.Location = New System.Drawing.Point(0, 0)
        Me.SelectAllButton.Name = ""
        Me.SelectAllButton.Size = New System.Drawing.Size(846, 78)
        Me.SelectAllButton.TabIndex = 376
        Me.SelectAllButton.Text = ""
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(4616, 0)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(379, 78)
        Me.OkButton.TabIndex = 292
        Me.OkButton.Text = ""
        '
        'DetailsGroupBox
        '
        Me.DetailsGroupBox.Controls.Add(Me.RightTextBox)
        Me.DetailsGroupBox.Controls.Add(Me.LeftLabel)
        Me.DetailsGroupBox.Controls.Add(Me.LeftTextBox)
        Me.DetailsGroupBox.Controls.Add(Me.UnitsLabel)
        Me.DetailsGroupBox.Controls.Add(Me.RightLabel)
        Me.DetailsGroupBox.Location = New System.Drawing.Point(68, 261)
        Me.DetailsGroupBox.Name = ""
        Me.DetailsGroupBox.Size = New System.Drawing.Size(842, 37)
        Me.DetailsGroupBox.TabIndex = 379
        Me.DetailsGroupBox.TabStop = False
        Me.DetailsGroupBox.Text = ""
        Me.DetailsGroupBox.Visible = False
        '
        'RightTextBox
        '
        Me.RightTextBox.Enabled = False
        Me.RightTextBox.Location = New System.Drawing.Point(456, 25)
        Me.RightTextBox.Name = ""
        Me.RightTextBox.Size = New System.Drawing.Size(37, 42)
        Me.RightTextBox.TabIndex = 75
        '
        'LeftLabel
        '
        Me.LeftLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LeftLabel.Location = New System.Drawing.Point(16, 25)
        Me.LeftLabel.Name = ""
        Me.LeftLabel.Size = New System.Drawing.Size(306, 27)
        Me.LeftLabel.TabIndex = 71
        Me.LeftLabel.Text = ""
        Me.LeftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LeftTextBox
        '
        Me.LeftTextBox.Enabled = False
        Me.LeftTextBox.Location = New System.Drawing.Point(296, 25)
        Me.LeftTextBox.Name = ""
        Me.LeftTextBox.Size = New System.Drawing.Size(37, 42)
        Me.LeftTextBox.TabIndex = 72
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Location = New System.Drawing.Point(843, 22)
        Me.UnitsLabel.Name = ""
        Me.UnitsLabel.Size = New System.Drawing.Size(82, 70)
        Me.UnitsLabel.TabIndex = 73
        Me.UnitsLabel.Text = ""
        Me.UnitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RightLabel
        '
        Me.RightLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RightLabel.Location = New System.Drawing.Point(322, 25)
        Me.RightLabel.Name = ""
        Me.RightLabel.Size = New System.Drawing.Size(301, 27)
        Me.RightLabel.TabIndex = 74
        Me.RightLabel.Text = ""
        Me.RightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RightPanel
        '
        Me.RightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightPanel.Location = New System.Drawing.Point(4617, 0)
        Me.RightPanel.Name = ""
        Me.RightPanel.Size = New System.Drawing.Size(79, 78)
        Me.RightPanel.TabIndex = 312
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(4618, 0)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(379, 78)
        Me.CancelButton.TabIndex = 332
        Me.CancelButton.Text = ""
        '
        'FRM_SoilProfilesCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(4614, 3532)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ""
        Me.ShowIcon = False
        Me.Text = ""
        CType(Me.SoilGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridGroupBox.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.DetailsGroupBox.ResumeLayout(False)
        Me.DetailsGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SoilGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectAllButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents DetailsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftLabel As System.Windows.Forms.Label
    Friend WithEvents LeftTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents RightLabel As System.Windows.Forms.Label
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
End Class
