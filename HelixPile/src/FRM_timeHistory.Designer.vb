<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_timeHistory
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
        Me.ButtonsPanel = New System.Windows.Forms.GroupBox()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.LeftPanel = New System.Windows.Forms.GroupBox()
        Me.RecordList = New System.Windows.Forms.ListBox()
        Me.NewRecordButton = New Elegant.Ui.Button()
        Me.DeleteSectionButton = New Elegant.Ui.Button()
        Me.RightPanel = New System.Windows.Forms.GroupBox()
        Me.RemoveRowsButton = New Elegant.Ui.Button()
        Me.AddRowButton = New Elegant.Ui.Button()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.TimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MultiplierColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NamePanel = New System.Windows.Forms.GroupBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonsPanel.SuspendLayout()
        Me.LeftPanel.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NamePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.OkButton)
        Me.ButtonsPanel.Controls.Add(Me.CancelButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 3149)
        Me.ButtonsPanel.Name = "grb_form_bottom"
        Me.ButtonsPanel.Size = New System.Drawing.Size(3323, 173)
        Me.ButtonsPanel.TabIndex = 0
        Me.ButtonsPanel.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Id = "9ae09bc3-8381-42e7-951b-5313d9a675f4"
        Me.OkButton.Location = New System.Drawing.Point(3324, 27)
        Me.OkButton.Name = "btn_Ok"
        Me.OkButton.Size = New System.Drawing.Size(379, 73)
        Me.OkButton.TabIndex = 295
        Me.OkButton.Text = "Ok"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "e0c0be42-f18f-48ba-83a4-b0bd3b5990d1"
        Me.CancelButton.Location = New System.Drawing.Point(1605, 27)
        Me.CancelButton.Name = "btn_Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 73)
        Me.CancelButton.TabIndex = 333
        Me.CancelButton.Text = "Cancel"
        '
        'LeftPanel
        '
        Me.LeftPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.LeftPanel.Controls.Add(Me.RecordList)
        Me.LeftPanel.Controls.Add(Me.NewRecordButton)
        Me.LeftPanel.Controls.Add(Me.DeleteSectionButton)
        Me.LeftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftPanel.Name = "GroupBox2"
        Me.LeftPanel.Size = New System.Drawing.Size(1105, 3149)
        Me.LeftPanel.TabIndex = 295
        Me.LeftPanel.TabStop = False
        Me.LeftPanel.Text = "Select section to edit"
        '
        'RecordList
        '
        Me.RecordList.Dock = System.Windows.Forms.DockStyle.Left
        Me.RecordList.Location = New System.Drawing.Point(2, 27)
        Me.RecordList.Name = "LST_Records"
        Me.RecordList.Size = New System.Drawing.Size(44, 867)
        Me.RecordList.TabIndex = 16
        '
        'NewRecordButton
        '
        Me.NewRecordButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewRecordButton.Id = "c92fc094-f47c-4878-9da4-006e84aea53a"
        Me.NewRecordButton.Location = New System.Drawing.Point(2, 2634)
        Me.NewRecordButton.Name = "New_record"
        Me.NewRecordButton.Size = New System.Drawing.Size(44, 77)
        Me.NewRecordButton.TabIndex = 17
        Me.NewRecordButton.Text = "New"
        Me.NewRecordButton.WordWrap = True
        '
        'DeleteSectionButton
        '
        Me.DeleteSectionButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteSectionButton.Id = "cd018d6e-3c92-4e03-8d24-69e6252e1277"
        Me.DeleteSectionButton.Location = New System.Drawing.Point(2, 1378)
        Me.DeleteSectionButton.Name = "RBTN_Delete_TunnelSection"
        Me.DeleteSectionButton.Size = New System.Drawing.Size(44, 77)
        Me.DeleteSectionButton.TabIndex = 18
        Me.DeleteSectionButton.Text = "Delete"
        Me.DeleteSectionButton.WordWrap = True
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.RemoveRowsButton)
        Me.RightPanel.Controls.Add(Me.AddRowButton)
        Me.RightPanel.Controls.Add(Me.CorrelationPicker)
        Me.RightPanel.Controls.Add(Me.DataGrid)
        Me.RightPanel.Controls.Add(Me.NamePanel)
        Me.RightPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.RightPanel.Enabled = False
        Me.RightPanel.Location = New System.Drawing.Point(1105, 0)
        Me.RightPanel.Name = "GRB_Settings"
        Me.RightPanel.Size = New System.Drawing.Size(3325, 3149)
        Me.RightPanel.TabIndex = 333
        Me.RightPanel.TabStop = False
        '
        'RemoveRowsButton
        '
        Me.RemoveRowsButton.Id = "86781da0-79e9-4b03-b455-c7ba18a541d4"
        Me.RemoveRowsButton.Location = New System.Drawing.Point(79, 1378)
        Me.RemoveRowsButton.Name = "Button2"
        Me.RemoveRowsButton.Size = New System.Drawing.Size(1099, 68)
        Me.RemoveRowsButton.TabIndex = 75
        Me.RemoveRowsButton.Text = "Delete row"
        Me.RemoveRowsButton.WordWrap = True
        '
        'AddRowButton
        '
        Me.AddRowButton.Id = "672bf08e-b260-4d10-b4b5-e3c63bfbd9ad"
        Me.AddRowButton.Location = New System.Drawing.Point(79, 810)
        Me.AddRowButton.Name = "Button1"
        Me.AddRowButton.Size = New System.Drawing.Size(1099, 68)
        Me.AddRowButton.TabIndex = 74
        Me.AddRowButton.Text = "Add row"
        Me.AddRowButton.WordWrap = True
        '
        'CorrelationPicker
        '
        Me.CorrelationPicker.CurveSelectorVisible = False
        Me.CorrelationPicker.Dock = System.Windows.Forms.DockStyle.Top
        Me.CorrelationPicker.Font = New System.Drawing.Font("도움", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationPicker.GraphTitle = ""
        Me.CorrelationPicker.Location = New System.Drawing.Point(456, 331)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(861, 65)
        Me.CorrelationPicker.Name = "correlationValuePicker1"
        Me.CorrelationPicker.Size = New System.Drawing.Size(861, 2138)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 73
        Me.CorrelationPicker.titleReadOnly = True
        Me.CorrelationPicker.XAxisTitle = "Time(s)"
        Me.CorrelationPicker.YAxisTitle = "Multiplier(-)"
        '
        'DataGrid
        '
        Me.DataGrid.AllowUserToAddRows = False
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TimeColumn, Me.MultiplierColumn})
        Me.DataGrid.Location = New System.Drawing.Point(17, 1086)
        Me.DataGrid.Name = "MultiplierTable"
        Me.DataGrid.Size = New System.Drawing.Size(430, 1598)
        Me.DataGrid.TabIndex = 1
        '
        'TimeColumn
        '
        Me.TimeColumn.HeaderText = "Time(s)"
        Me.TimeColumn.Name = "time"
        Me.TimeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.TimeColumn.Width = 290
        '
        'MultiplierColumn
        '
        Me.MultiplierColumn.HeaderText = "Multiplier(-)"
        Me.MultiplierColumn.Name = "multiplier"
        Me.MultiplierColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MultiplierColumn.Width = 290
        '
        'NamePanel
        '
        Me.NamePanel.Controls.Add(Me.NameLabel)
        Me.NamePanel.Controls.Add(Me.NameTextBox)
        Me.NamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NamePanel.Location = New System.Drawing.Point(2, 27)
        Me.NamePanel.Name = "GroupBox1"
        Me.NamePanel.Size = New System.Drawing.Size(2960, 390)
        Me.NamePanel.TabIndex = 331
        Me.NamePanel.TabStop = False
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(14, 71)
        Me.NameLabel.Name = "Label1"
        Me.NameLabel.Size = New System.Drawing.Size(908, 27)
        Me.NameLabel.TabIndex = 285
        Me.NameLabel.Text = "Selected Timehistory:"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(1582, 68)
        Me.NameTextBox.Name = "TXT_Name"
        Me.NameTextBox.Size = New System.Drawing.Size(456, 42)
        Me.NameTextBox.TabIndex = 331
        '
        'FRM_timeHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 26.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3323, 3326)
        Me.Controls.Add(Me.RightPanel)
        Me.Controls.Add(Me.LeftPanel)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_timeHistory"
        Me.ShowIcon = False
        Me.Text = "TimeHistory Settings"
        Me.ButtonsPanel.ResumeLayout(False)
        Me.LeftPanel.ResumeLayout(False)
        Me.RightPanel.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonsPanel As GroupBox
    Friend WithEvents LeftPanel As GroupBox
    Friend WithEvents RecordList As ListBox
    Friend WithEvents NewRecordButton As Elegant.Ui.Button
    Friend WithEvents DeleteSectionButton As Elegant.Ui.Button
    Friend WithEvents RightPanel As GroupBox
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents DataGrid As DataGridView
    Friend WithEvents TimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents MultiplierColumn As DataGridViewTextBoxColumn
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents RemoveRowsButton As Elegant.Ui.Button
    Friend WithEvents AddRowButton As Elegant.Ui.Button
    Friend WithEvents NamePanel As GroupBox
    Friend WithEvents NameLabel As Label
    Friend WithEvents NameTextBox As TextBox
End Class
