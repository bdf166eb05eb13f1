<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PierEditForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HostPanel = New System.Windows.Forms.GroupBox()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.PierGrid = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EditColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.HostPanel.SuspendLayout()
        Me.GridGroup.SuspendLayout()
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HostPanel
        '
        Me.HostPanel.Controls.Add(Me.GridGroup)
        Me.HostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HostPanel.Location = New System.Drawing.Point(0, 0)
        Me.HostPanel.Name = "HostPanel"
        Me.HostPanel.Size = New System.Drawing.Size(1076, 1520)
        Me.HostPanel.TabIndex = 24
        Me.HostPanel.TabStop = False
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.PierGrid)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.Location = New System.Drawing.Point(3, 16)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(866, 311)
        Me.GridGroup.TabIndex = 4
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "Опоры"
        '
        'PierGrid
        '
        Me.PierGrid.AllowUserToAddRows = False
        Me.PierGrid.AllowUserToDeleteRows = False
        Me.PierGrid.AllowUserToResizeColumns = False
        Me.PierGrid.AllowUserToResizeRows = False
        Me.PierGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PierGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PierGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.EditColumn})
        Me.PierGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PierGrid.Location = New System.Drawing.Point(3, 16)
        Me.PierGrid.Name = "PierGrid"
        Me.PierGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PierGrid.Size = New System.Drawing.Size(2629, 882)
        Me.PierGrid.TabIndex = 2
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Column1"
        Me.NameColumn.Name = "NameColumn"
        '
        'EditColumn
        '
        Me.EditColumn.HeaderText = "Column2"
        Me.EditColumn.Name = "EditColumn"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.PreviousButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1520)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1076, 390)
        Me.ButtonPanel.TabIndex = 23
        Me.ButtonPanel.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(1092, 67)
        Me.OkButton.Name = "Далее"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Далее"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'PreviousButton
        '
        Me.PreviousButton.Location = New System.Drawing.Point(315, 67)
        Me.PreviousButton.Name = "PreviousButton"
        Me.PreviousButton.Size = New System.Drawing.Size(1087, 69)
        Me.PreviousButton.TabIndex = 2
        Me.PreviousButton.Text = "Назад"
        Me.PreviousButton.UseVisualStyleBackColor = True
        Me.PreviousButton.Visible = False
        '
        'Form_pier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1076, 388)
        Me.Controls.Add(Me.HostPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "Form_pier"
        Me.Text = "Опоры"
        Me.HostPanel.ResumeLayout(False)
        Me.GridGroup.ResumeLayout(False)
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HostPanel As GroupBox
    Friend WithEvents GridGroup As GroupBox
    Friend WithEvents PierGrid As DataGridView
    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents OkButton As Button
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents EditColumn As DataGridViewButtonColumn
    Friend WithEvents PreviousButton As Button
End Class
