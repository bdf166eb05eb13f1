<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AbutmentListForm
    Inherits System.Windows.Forms.Form

    'Form thay thế phương thức Dispose để dọn dẹp danh sách thành phần.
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

    'Yêu cầu bởi Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Lưu ý: Thủ tục sau đây được yêu cầu bởi Windows Form Designer
    'Có thể sửa đổi bằng cách sử dụng Windows Form Designer.  
    'Đừng chỉnh sửa nó bằng cách sử dụng trình biên tập mã.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TopPanel = New System.Windows.Forms.GroupBox()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.AbutmentGrid = New System.Windows.Forms.DataGridView()
        Me.TextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.PreviousStepButton = New System.Windows.Forms.Button()
        Me.TopPanel.SuspendLayout()
        Me.GridGroupBox.SuspendLayout()
        CType(Me.AbutmentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.GridGroupBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = ""
        Me.TopPanel.Size = New System.Drawing.Size(883, 1526)
        Me.TopPanel.TabIndex = 26
        Me.TopPanel.TabStop = False
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.AbutmentGrid)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroupBox.Location = New System.Drawing.Point(2, 27)
        Me.GridGroupBox.Name = ""
        Me.GridGroupBox.Size = New System.Drawing.Size(877, 381)
        Me.GridGroupBox.TabIndex = 15
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = ""
        '
        'AbutmentGrid
        '
        Me.AbutmentGrid.AllowUserToAddRows = False
        Me.AbutmentGrid.AllowUserToDeleteRows = False
        Me.AbutmentGrid.AllowUserToResizeColumns = False
        Me.AbutmentGrid.AllowUserToResizeRows = False
        Me.AbutmentGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.AbutmentGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AbutmentGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TextColumn, Me.ButtonColumn})
        Me.AbutmentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AbutmentGrid.Location = New System.Drawing.Point(2, 27)
        Me.AbutmentGrid.Name = ""
        Me.AbutmentGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.AbutmentGrid.Size = New System.Drawing.Size(838, 445)
        Me.AbutmentGrid.TabIndex = 2
        '
        'TextColumn
        '
        Me.TextColumn.HeaderText = ""
        Me.TextColumn.Name = ""
        '
        'ButtonColumn
        '
        Me.ButtonColumn.HeaderText = ""
        Me.ButtonColumn.Name = ""
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.PreviousStepButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1526)
        Me.ButtonPanel.Name = ""
        Me.ButtonPanel.Size = New System.Drawing.Size(883, 390)
        Me.ButtonPanel.TabIndex = 25
        Me.ButtonPanel.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(1092, 67)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = ""
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'PreviousStepButton
        '
        Me.PreviousStepButton.Location = New System.Drawing.Point(315, 67)
        Me.PreviousStepButton.Name = ""
        Me.PreviousStepButton.Size = New System.Drawing.Size(1087, 69)
        Me.PreviousStepButton.TabIndex = 2
        Me.PreviousStepButton.Text = ""
        Me.PreviousStepButton.UseVisualStyleBackColor = True
        Me.PreviousStepButton.Visible = False
        '
        'AbutmentListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(883, 467)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = ""
        Me.Text = ""
        Me.TopPanel.ResumeLayout(False)
        Me.GridGroupBox.ResumeLayout(False)
        CType(Me.AbutmentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.GroupBox
    Friend WithEvents GridGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AbutmentGrid As System.Windows.Forms.DataGridView
    Friend WithEvents TextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ButtonPanel As System.Windows.Forms.GroupBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents PreviousStepButton As System.Windows.Forms.Button
End Class
