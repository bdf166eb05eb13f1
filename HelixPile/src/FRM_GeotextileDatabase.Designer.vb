<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_GeotextileDatabase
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
        Me.CommentBox = New System.Windows.Forms.TextBox()
        Me.RightNoteLabel = New System.Windows.Forms.Label()
        Me.ManufacturerBox = New System.Windows.Forms.TextBox()
        Me.LowerLeftLabel = New System.Windows.Forms.Label()
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WeightColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PolymerColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StrainColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreepColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LtsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TtsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SampleIdBox = New System.Windows.Forms.TextBox()
        Me.ListGroup = New System.Windows.Forms.GroupBox()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.FileList = New System.Windows.Forms.ListBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.DateBox = New System.Windows.Forms.TextBox()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.RightTopLabel = New System.Windows.Forms.Label()
        Me.LeftMiddleLabel = New System.Windows.Forms.Label()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridGroup.SuspendLayout()
        Me.ListGroup.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Skinner
        '
        Me.Skinner.Form = Me
        '
        'CommentBox
        '
        Me.CommentBox.Location = New System.Drawing.Point(1067, 257)
        Me.CommentBox.Name = "CommentBox"
        Me.CommentBox.Size = New System.Drawing.Size(1068, 42)
        Me.CommentBox.TabIndex = 288
        '
        'RightNoteLabel
        '
        Me.RightNoteLabel.Location = New System.Drawing.Point(1069, 39)
        Me.RightNoteLabel.Name = "RightNoteLabel"
        Me.RightNoteLabel.Size = New System.Drawing.Size(331, 27)
        Me.RightNoteLabel.TabIndex = 342
        Me.RightNoteLabel.Text = "Name"
        Me.RightNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ManufacturerBox
        '
        Me.ManufacturerBox.Location = New System.Drawing.Point(448, 37)
        Me.ManufacturerBox.Name = "ManufacturerBox"
        Me.ManufacturerBox.Size = New System.Drawing.Size(875, 42)
        Me.ManufacturerBox.TabIndex = 290
        '
        'LowerLeftLabel
        '
        Me.LowerLeftLabel.Location = New System.Drawing.Point(18, 258)
        Me.LowerLeftLabel.Name = "LowerLeftLabel"
        Me.LowerLeftLabel.Size = New System.Drawing.Size(364, 27)
        Me.LowerLeftLabel.TabIndex = 294
        Me.LowerLeftLabel.Text = "Strenghting fiber Longitudinal Tensile Strength   (Tspan)  (giti)"
        Me.LowerLeftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ResultsGrid
        '
        Me.ResultsGrid.AllowUserToAddRows = False
        Me.ResultsGrid.AllowUserToDeleteRows = False
        Me.ResultsGrid.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.LengthColumn, Me.WidthColumn, Me.WeightColumn, Me.PolymerColumn, Me.StrainColumn, Me.CreepColumn, Me.LtsColumn, Me.TtsColumn})
        Me.ResultsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultsGrid.Location = New System.Drawing.Point(2, 27)
        Me.ResultsGrid.Name = "ResultsGrid"
        Me.ResultsGrid.Size = New System.Drawing.Size(1070, 1071)
        Me.ResultsGrid.TabIndex = 259
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "No"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = 38
        '
        'LengthColumn
        '
        Me.LengthColumn.HeaderText = "Name"
        Me.LengthColumn.Name = "LengthColumn"
        Me.LengthColumn.ReadOnly = True
        Me.LengthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LengthColumn.Width = 295
        '
        'WidthColumn
        '
        Me.WidthColumn.HeaderText = "Length (m)"
        Me.WidthColumn.Name = "WidthColumn"
        Me.WidthColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.WidthColumn.Width = 295
        '
        'WeightColumn
        '
        Me.WeightColumn.HeaderText = "Width ( m)"
        Me.WeightColumn.Name = "WeightColumn"
        Me.WeightColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.WeightColumn.Width = 295
        '
        'PolymerColumn
        '
        Me.PolymerColumn.HeaderText = "Unit weight (Kn/m2)"
        Me.PolymerColumn.Name = "PolymerColumn"
        Me.PolymerColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PolymerColumn.Width = 295
        '
        'StrainColumn
        '
        Me.StrainColumn.HeaderText = "Polymer"
        Me.StrainColumn.Name = "StrainColumn"
        Me.StrainColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StrainColumn.Width = 295
        '
        'CreepColumn
        '
        Me.CreepColumn.HeaderText = "Ultimate Strain  (% )"
        Me.CreepColumn.Name = "CreepColumn"
        Me.CreepColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CreepColumn.Width = 290
        '
        'LtsColumn
        '
        Me.LtsColumn.HeaderText = "Creep  (%)"
        Me.LtsColumn.Name = "LtsColumn"
        Me.LtsColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LtsColumn.Width = 295
        '
        'TtsColumn
        '
        Me.TtsColumn.HeaderText = "Long-Term Design Strength Reduction factor RFCR"
        Me.TtsColumn.Name = "TtsColumn"
        Me.TtsColumn.Width = 295
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.ResultsGrid)
        Me.GridGroup.Controls.Add(Me.OkButton)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.GridGroup.Location = New System.Drawing.Point(894, 288)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(1072, 881)
        Me.GridGroup.TabIndex = 54
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "New value"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OkButton.Id = "btnOff"
        Me.OkButton.Location = New System.Drawing.Point(2, 353)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(1070, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "OK"
        Me.OkButton.WordWrap = True
        '
        'SampleIdBox
        '
        Me.SampleIdBox.Location = New System.Drawing.Point(448, 27)
        Me.SampleIdBox.Name = "SampleIdBox"
        Me.SampleIdBox.Size = New System.Drawing.Size(875, 42)
        Me.SampleIdBox.TabIndex = 390
        '
        'ListGroup
        '
        Me.ListGroup.Controls.Add(Me.ListPanel)
        Me.ListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.ListGroup.Location = New System.Drawing.Point(1, 288)
        Me.ListGroup.Name = "ListGroup"
        Me.ListGroup.Size = New System.Drawing.Size(894, 881)
        Me.ListGroup.TabIndex = 174
        Me.ListGroup.TabStop = False
        Me.ListGroup.Text = "Existing"
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.FileList)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(2, 27)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.Size = New System.Drawing.Size(284, 1073)
        Me.ListPanel.TabIndex = 67
        '
        'FileList
        '
        Me.FileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileList.FormattingEnabled = True
        Me.FileList.Location = New System.Drawing.Point(1, 1)
        Me.FileList.Name = "FileList"
        Me.FileList.Size = New System.Drawing.Size(284, 1074)
        Me.FileList.TabIndex = 28
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Id = "btnOff"
        Me.CancelButton.Location = New System.Drawing.Point(1075, 21)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Cancel"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Id = "tbbBottom"
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 1076)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1077, 172)
        Me.ButtonPanel.TabIndex = 261
        Me.ButtonPanel.Text = "ButtonPanel"
        '
        'DateBox
        '
        Me.DateBox.Location = New System.Drawing.Point(1067, 26)
        Me.DateBox.Name = "DateBox"
        Me.DateBox.Size = New System.Drawing.Size(1068, 42)
        Me.DateBox.TabIndex = 296
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.CommentBox)
        Me.InputGroup.Controls.Add(Me.RightNoteLabel)
        Me.InputGroup.Controls.Add(Me.ManufacturerBox)
        Me.InputGroup.Controls.Add(Me.LowerLeftLabel)
        Me.InputGroup.Controls.Add(Me.DateBox)
        Me.InputGroup.Controls.Add(Me.RightTopLabel)
        Me.InputGroup.Controls.Add(Me.SampleIdBox)
        Me.InputGroup.Controls.Add(Me.LeftMiddleLabel)
        Me.InputGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(1, 1)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(1077, 288)
        Me.InputGroup.TabIndex = 262
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Geotextile"
        '
        'RightTopLabel
        '
        Me.RightTopLabel.Location = New System.Drawing.Point(1069, 28)
        Me.RightTopLabel.Name = "RightTopLabel"
        Me.RightTopLabel.Size = New System.Drawing.Size(331, 27)
        Me.RightTopLabel.TabIndex = 298
        Me.RightTopLabel.Text = "Btanchig fill pull-out resistance (Tbatan) (Preload)"
        Me.RightTopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LeftMiddleLabel
        '
        Me.LeftMiddleLabel.Location = New System.Drawing.Point(21, 66)
        Me.LeftMiddleLabel.Name = "LeftMiddleLabel"
        Me.LeftMiddleLabel.Size = New System.Drawing.Size(364, 27)
        Me.LeftMiddleLabel.TabIndex = 293
        Me.LeftMiddleLabel.Text = "Strenghting fiber Pull-Out Resistance  (Tint) (Specified )"
        Me.LeftMiddleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FRM_GeotextileDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1077, 865)
        Me.Controls.Add(Me.GridGroup)
        Me.Controls.Add(Me.ListGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.InputGroup)
        Me.Name = "FRM_GeotextileDatabase"
        Me.ShowIcon = False
        Me.Text = "Geotextile Database"
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridGroup.ResumeLayout(False)
        Me.ListGroup.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Skinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GridGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ResultsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents ListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents FileList As System.Windows.Forms.ListBox
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CommentBox As System.Windows.Forms.TextBox
    Friend WithEvents RightNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ManufacturerBox As System.Windows.Forms.TextBox
    Friend WithEvents LowerLeftLabel As System.Windows.Forms.Label
    Friend WithEvents DateBox As System.Windows.Forms.TextBox
    Friend WithEvents RightTopLabel As System.Windows.Forms.Label
    Friend WithEvents SampleIdBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftMiddleLabel As System.Windows.Forms.Label
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WidthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WeightColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PolymerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StrainColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreepColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LtsColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TtsColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
