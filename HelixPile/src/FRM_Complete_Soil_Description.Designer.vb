<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Complete_Soil_Description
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
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.FirstValueBox = New System.Windows.Forms.TextBox()
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.SecondValueBox = New System.Windows.Forms.TextBox()
        Me.TrailingLabel = New System.Windows.Forms.Label()
        Me.MiddleLabel = New System.Windows.Forms.Label()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.SoilGrid = New System.Windows.Forms.DataGridView()
        Me.ButtonPanel.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        CType(Me.SoilGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.DetailsGroup)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1538)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(4598, 78)
        Me.ButtonPanel.TabIndex = 376
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "BTNCancel"
        Me.OkButton.Location = New System.Drawing.Point(3537, 0)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 78)
        Me.OkButton.TabIndex = 292
        Me.OkButton.Text = "Закрыть"
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.FirstValueBox)
        Me.DetailsGroup.Controls.Add(Me.LeftLabel)
        Me.DetailsGroup.Controls.Add(Me.SecondValueBox)
        Me.DetailsGroup.Controls.Add(Me.TrailingLabel)
        Me.DetailsGroup.Controls.Add(Me.MiddleLabel)
        Me.DetailsGroup.Location = New System.Drawing.Point(68, 261)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(842, 37)
        Me.DetailsGroup.TabIndex = 379
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "Величина для обнуления перемещений:"
        Me.DetailsGroup.Visible = False
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Enabled = False
        Me.FirstValueBox.Location = New System.Drawing.Point(456, 25)
        Me.FirstValueBox.Name = "FirstValueBox"
        Me.FirstValueBox.Size = New System.Drawing.Size(37, 42)
        Me.FirstValueBox.TabIndex = 75
        '
        'LeftLabel
        '
        Me.LeftLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(192, Byte))
        Me.LeftLabel.Location = New System.Drawing.Point(16, 25)
        Me.LeftLabel.Name = "LeftLabel"
        Me.LeftLabel.Size = New System.Drawing.Size(306, 27)
        Me.LeftLabel.TabIndex = 71
        Me.LeftLabel.Text = "Жесткость оболочки:"
        Me.LeftLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Enabled = False
        Me.SecondValueBox.Location = New System.Drawing.Point(296, 25)
        Me.SecondValueBox.Name = "SecondValueBox"
        Me.SecondValueBox.Size = New System.Drawing.Size(37, 42)
        Me.SecondValueBox.TabIndex = 72
        '
        'TrailingLabel
        '
        Me.TrailingLabel.Location = New System.Drawing.Point(843, 22)
        Me.TrailingLabel.Name = "TrailingLabel"
        Me.TrailingLabel.Size = New System.Drawing.Size(82, 70)
        Me.TrailingLabel.TabIndex = 73
        Me.TrailingLabel.Text = "т/1м.п."
        Me.TrailingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MiddleLabel
        '
        Me.MiddleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(192, Byte))
        Me.MiddleLabel.Location = New System.Drawing.Point(322, 25)
        Me.MiddleLabel.Name = "MiddleLabel"
        Me.MiddleLabel.Size = New System.Drawing.Size(301, 27)
        Me.MiddleLabel.TabIndex = 74
        Me.MiddleLabel.Text = "Коэф. диафрагмы:"
        Me.MiddleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(4599, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(79, 78)
        Me.SpacerPanel.TabIndex = 312
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "BTNOk"
        Me.CancelButton.Location = New System.Drawing.Point(4600, 0)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 78)
        Me.CancelButton.TabIndex = 332
        Me.CancelButton.Text = "Применить"
        '
        'SoilGrid
        '
        Me.SoilGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SoilGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SoilGrid.Location = New System.Drawing.Point(0, 0)
        Me.SoilGrid.Name = "SoilGrid"
        Me.SoilGrid.Size = New System.Drawing.Size(4598, 1551)
        Me.SoilGrid.TabIndex = 379
        '
        'FRM_Complete_Soil_Description
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(4598, 1551)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.SoilGrid)
        Me.Name = "FRM_Complete_Soil_Description"
        Me.Text = "FRM_Complete_Soil_Description"
        Me.ButtonPanel.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.DetailsGroup.PerformLayout()
        CType(Me.SoilGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents DetailsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstValueBox As System.Windows.Forms.TextBox
    Friend WithEvents LeftLabel As System.Windows.Forms.Label
    Friend WithEvents SecondValueBox As System.Windows.Forms.TextBox
    Friend WithEvents TrailingLabel As System.Windows.Forms.Label
    Friend WithEvents MiddleLabel As System.Windows.Forms.Label
    Friend WithEvents SpacerPanel As System.Windows.Forms.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents SoilGrid As System.Windows.Forms.DataGridView
End Class
