<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_AnchorDataBase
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
        Me.Skinner = New Elegant.Ui.FormFrameSkinner()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ListGroupBox = New System.Windows.Forms.GroupBox()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.FileList = New System.Windows.Forms.ListBox()
        Me.InputGroupBox = New System.Windows.Forms.GroupBox()
        Me.CountryTextBox = New System.Windows.Forms.TextBox()
        Me.CountryLabel = New System.Windows.Forms.Label()
        Me.WebTextBox = New System.Windows.Forms.TextBox()
        Me.WebLabel = New System.Windows.Forms.Label()
        Me.TelephoneTextBox = New System.Windows.Forms.TextBox()
        Me.TelephoneLabel = New System.Windows.Forms.Label()
        Me.ManufacturerTextBox = New System.Windows.Forms.TextBox()
        Me.ManufacturerLabel = New System.Windows.Forms.Label()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOuterDiameter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnInnerDiameter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnNetArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnUltimateTension = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnYieldTension = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnUltimateForce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnYieldForce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonPanel.SuspendLayout()
        Me.ListGroupBox.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.InputGroupBox.SuspendLayout()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Skinner
        '
        Me.Skinner.Form = Me
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Id = ""
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 2278)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(2976, 172)
        Me.ButtonPanel.TabIndex = 258
        Me.ButtonPanel.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(2977, 21)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = ""
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(3, 1543)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(2095, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = ""
        Me.OkButton.WordWrap = True
        '
        'ListGroupBox
        '
        Me.ListGroupBox.Controls.Add(Me.ListPanel)
        Me.ListGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.ListGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ListGroupBox.Name = ""
        Me.ListGroupBox.Size = New System.Drawing.Size(894, 2278)
        Me.ListGroupBox.TabIndex = 259
        Me.ListGroupBox.TabStop = False
        Me.ListGroupBox.Text = ""
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.FileList)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(3, 27)
        Me.ListPanel.Name = ""
        Me.ListPanel.Size = New System.Drawing.Size(284, 459)
        Me.ListPanel.TabIndex = 67
        '
        'FileList
        '
        Me.FileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileList.FormattingEnabled = True
        Me.FileList.Location = New System.Drawing.Point(0, 0)
        Me.FileList.Name = ""
        Me.FileList.Size = New System.Drawing.Size(284, 1074)
        Me.FileList.TabIndex = 28
        '
        'InputGroupBox
        '
        Me.InputGroupBox.Controls.Add(Me.CountryTextBox)
        Me.InputGroupBox.Controls.Add(Me.CountryLabel)
        Me.InputGroupBox.Controls.Add(Me.WebTextBox)
        Me.InputGroupBox.Controls.Add(Me.WebLabel)
        Me.InputGroupBox.Controls.Add(Me.TelephoneTextBox)
        Me.InputGroupBox.Controls.Add(Me.TelephoneLabel)
        Me.InputGroupBox.Controls.Add(Me.ManufacturerTextBox)
        Me.InputGroupBox.Controls.Add(Me.ManufacturerLabel)
        Me.InputGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.InputGroupBox.Location = New System.Drawing.Point(894, 0)
        Me.InputGroupBox.Name = ""
        Me.InputGroupBox.Size = New System.Drawing.Size(2978, 288)
        Me.InputGroupBox.TabIndex = 260
        Me.InputGroupBox.TabStop = False
        Me.InputGroupBox.Text = ""
        '
        'CountryTextBox
        '
        Me.CountryTextBox.Location = New System.Drawing.Point(1067, 257)
        Me.CountryTextBox.Name = ""
        Me.CountryTextBox.Size = New System.Drawing.Size(1068, 42)
        Me.CountryTextBox.TabIndex = 288
        '
        'CountryLabel
        '
        Me.CountryLabel.Location = New System.Drawing.Point(1069, 39)
        Me.CountryLabel.Name = ""
        Me.CountryLabel.Size = New System.Drawing.Size(331, 27)
        Me.CountryLabel.TabIndex = 342
        Me.CountryLabel.Text = ""
        Me.CountryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WebTextBox
        '
        Me.WebTextBox.Location = New System.Drawing.Point(448, 37)
        Me.WebTextBox.Name = ""
        Me.WebTextBox.Size = New System.Drawing.Size(875, 42)
        Me.WebTextBox.TabIndex = 290
        '
        'WebLabel
        '
        Me.WebLabel.Location = New System.Drawing.Point(18, 258)
        Me.WebLabel.Name = ""
        Me.WebLabel.Size = New System.Drawing.Size(364, 27)
        Me.WebLabel.TabIndex = 294
        Me.WebLabel.Text = ""
        Me.WebLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TelephoneTextBox
        '
        Me.TelephoneTextBox.Location = New System.Drawing.Point(1067, 26)
        Me.TelephoneTextBox.Name = ""
        Me.TelephoneTextBox.Size = New System.Drawing.Size(1068, 42)
        Me.TelephoneTextBox.TabIndex = 296
        '
        'TelephoneLabel
        '
        Me.TelephoneLabel.Location = New System.Drawing.Point(1069, 28)
        Me.TelephoneLabel.Name = ""
        Me.TelephoneLabel.Size = New System.Drawing.Size(331, 27)
        Me.TelephoneLabel.TabIndex = 298
        Me.TelephoneLabel.Text = ""
        Me.TelephoneLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ManufacturerTextBox
        '
        Me.ManufacturerTextBox.Location = New System.Drawing.Point(448, 27)
        Me.ManufacturerTextBox.Name = ""
        Me.ManufacturerTextBox.Size = New System.Drawing.Size(875, 42)
        Me.ManufacturerTextBox.TabIndex = 390
        '
        'ManufacturerLabel
        '
        Me.ManufacturerLabel.Location = New System.Drawing.Point(21, 66)
        Me.ManufacturerLabel.Name = ""
        Me.ManufacturerLabel.Size = New System.Drawing.Size(364, 27)
        Me.ManufacturerLabel.TabIndex = 293
        Me.ManufacturerLabel.Text = ""
        Me.ManufacturerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.DataGrid)
        Me.GridGroupBox.Controls.Add(Me.OkButton)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GridGroupBox.Location = New System.Drawing.Point(894, 288)
        Me.GridGroupBox.Name = ""
        Me.GridGroupBox.Size = New System.Drawing.Size(2978, 801)
        Me.GridGroupBox.TabIndex = 173
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = ""
        '
        'DataGrid
        '
        Me.DataGrid.AllowUserToAddRows = False
        Me.DataGrid.AllowUserToDeleteRows = False
        Me.DataGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnOuterDiameter, Me.ColumnInnerDiameter, Me.ColumnNetArea, Me.ColumnUltimateTension, Me.ColumnYieldTension, Me.ColumnUltimateForce, Me.ColumnYieldForce})
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Location = New System.Drawing.Point(3, 27)
        Me.DataGrid.Name = ""
        Me.DataGrid.Size = New System.Drawing.Size(2095, 417)
        Me.DataGrid.TabIndex = 259
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = ""
        Me.ColumnName.Name = ""
        Me.ColumnName.ReadOnly = True
        Me.ColumnName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnName.Width = 38
        '
        'ColumnOuterDiameter
        '
        Me.ColumnOuterDiameter.HeaderText = ""
        Me.ColumnOuterDiameter.Name = ""
        Me.ColumnOuterDiameter.ReadOnly = True
        Me.ColumnOuterDiameter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnOuterDiameter.Width = 295
        '
        'ColumnInnerDiameter
        '
        Me.ColumnInnerDiameter.HeaderText = ""
        Me.ColumnInnerDiameter.Name = ""
        Me.ColumnInnerDiameter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnInnerDiameter.Width = 295
        '
        'ColumnNetArea
        '
        Me.ColumnNetArea.HeaderText = ""
        Me.ColumnNetArea.Name = ""
        Me.ColumnNetArea.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnNetArea.Width = 295
        '
        'ColumnUltimateTension
        '
        Me.ColumnUltimateTension.HeaderText = ""
        Me.ColumnUltimateTension.Name = ""
        Me.ColumnUltimateTension.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnUltimateTension.Width = 295
        '
        'ColumnYieldTension
        '
        Me.ColumnYieldTension.HeaderText = ""
        Me.ColumnYieldTension.Name = ""
        Me.ColumnYieldTension.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnYieldTension.Width = 295
        '
        'ColumnUltimateForce
        '
        Me.ColumnUltimateForce.HeaderText = ""
        Me.ColumnUltimateForce.Name = ""
        Me.ColumnUltimateForce.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnUltimateForce.Width = 290
        '
        'ColumnYieldForce
        '
        Me.ColumnYieldForce.HeaderText = ""
        Me.ColumnYieldForce.Name = ""
        Me.ColumnYieldForce.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnYieldForce.Width = 290
        '
        'FRM_AnchorDataBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2976, 2979)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Controls.Add(Me.InputGroupBox)
        Me.Controls.Add(Me.ListGroupBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ""
        Me.ShowIcon = False
        Me.Text = ""
        Me.ButtonPanel.ResumeLayout(False)
        Me.ListGroupBox.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.InputGroupBox.ResumeLayout(False)
        Me.InputGroupBox.PerformLayout()
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Skinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ListGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents FileList As System.Windows.Forms.ListBox
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents InputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents WebTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebLabel As System.Windows.Forms.Label
    Friend WithEvents TelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TelephoneLabel As System.Windows.Forms.Label
    Friend WithEvents ManufacturerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ManufacturerLabel As System.Windows.Forms.Label
    Friend WithEvents CountryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CountryLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOuterDiameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnInnerDiameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnNetArea As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnUltimateTension As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnYieldTension As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnUltimateForce As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnYieldForce As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
