<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditSpanForm
    Inherits System.Windows.Forms.Form

    'Overrides dispose to clean up the component list.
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
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.GridPanel = New System.Windows.Forms.GroupBox()
        Me.SpanGroupBox = New System.Windows.Forms.GroupBox()
        Me.SpanGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.ButtonPanel.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        Me.SpanGroupBox.SuspendLayout()
        CType(Me.SpanGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.PreviousButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 397)
        Me.ButtonPanel.Name = ChrW(59923)
        Me.ButtonPanel.Size = New System.Drawing.Size(867, 390)
        Me.ButtonPanel.TabIndex = 20
        Me.ButtonPanel.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(1104, 67)
        Me.OkButton.Name = ChrW(63207)
        Me.OkButton.Size = New System.Drawing.Size(786, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = ChrW(63207)
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.SpanGroupBox)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 0)
        Me.GridPanel.Name = ChrW(58701)
        Me.GridPanel.Size = New System.Drawing.Size(867, 397)
        Me.GridPanel.TabIndex = 22
        Me.GridPanel.TabStop = False
        '
        'SpanGroupBox
        '
        Me.SpanGroupBox.Controls.Add(Me.SpanGrid)
        Me.SpanGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpanGroupBox.Location = New System.Drawing.Point(3, 27)
        Me.SpanGroupBox.Name = ChrW(63619)
        Me.SpanGroupBox.Size = New System.Drawing.Size(868, 343)
        Me.SpanGroupBox.TabIndex = 4
        Me.SpanGroupBox.TabStop = False
        Me.SpanGroupBox.Text = ChrW(60396)
        '
        'SpanGrid
        '
        Me.SpanGrid.AllowUserToAddRows = False
        Me.SpanGrid.AllowUserToDeleteRows = False
        Me.SpanGrid.AllowUserToResizeColumns = False
        Me.SpanGrid.AllowUserToResizeRows = False
        Me.SpanGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SpanGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SpanGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.EditColumn})
        Me.SpanGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpanGrid.Location = New System.Drawing.Point(3, 27)
        Me.SpanGrid.Name = ChrW(60920)
        Me.SpanGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.SpanGrid.Size = New System.Drawing.Size(2117, 322)
        Me.SpanGrid.TabIndex = 2
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = ChrW(59863)
        Me.NameColumn.Name = ChrW(63505)
        '
        'EditColumn
        '
        Me.EditColumn.HeaderText = ChrW(60678)
        Me.EditColumn.Name = ChrW(59786)
        '
        'PreviousButton
        '
        Me.PreviousButton.Location = New System.Drawing.Point(1528, 67)
        Me.PreviousButton.Name = ChrW(61485)
        Me.PreviousButton.Size = New System.Drawing.Size(1087, 69)
        Me.PreviousButton.TabIndex = 1
        Me.PreviousButton.Text = ChrW(61058)
        Me.PreviousButton.UseVisualStyleBackColor = True
        Me.PreviousButton.Visible = False
        '
        'EditSpanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 1085)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = ChrW(59973)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ChrW(59973)
        Me.ButtonPanel.ResumeLayout(False)
        Me.GridPanel.ResumeLayout(False)
        Me.SpanGroupBox.ResumeLayout(False)
        CType(Me.SpanGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents OkButton As Button
    Friend WithEvents GridPanel As GroupBox
    Friend WithEvents SpanGroupBox As GroupBox
    Friend WithEvents SpanGrid As DataGridView
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents EditColumn As DataGridViewButtonColumn
    Friend WithEvents PreviousButton As Button
End Class
