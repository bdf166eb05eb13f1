<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SelectMultipleStrings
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
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FillerPanel = New System.Windows.Forms.Panel()
        Me.ItemList = New System.Windows.Forms.CheckedListBox()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.FillerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 806)
        Me.ButtonPanel.Name = "PNL_UpDwn"
        Me.ButtonPanel.Size = New System.Drawing.Size(807, 75)
        Me.ButtonPanel.TabIndex = 298
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = Nothing
        Me.CancelButton.Location = New System.Drawing.Point(808, 0)
        Me.CancelButton.Name = "BTNCancel"
        Me.CancelButton.Size = New System.Drawing.Size(333, 75)
        Me.CancelButton.TabIndex = 304
        Me.CancelButton.Text = "Отменить"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = Nothing
        Me.OkButton.Location = New System.Drawing.Point(809, 0)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(312, 75)
        Me.OkButton.TabIndex = 306
        Me.OkButton.Text = "Добавить"
        '
        'FillerPanel
        '
        Me.FillerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.FillerPanel.Location = New System.Drawing.Point(810, 0)
        Me.FillerPanel.Name = "Panel_UpDwn"
        Me.FillerPanel.Size = New System.Drawing.Size(67, 75)
        Me.FillerPanel.TabIndex = 301
        '
        'ItemList
        '
        Me.ItemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemList.FormattingEnabled = True
        Me.ItemList.Location = New System.Drawing.Point(0, 0)
        Me.ItemList.Name = "LB_AllItems"
        Me.ItemList.Size = New System.Drawing.Size(807, 806)
        Me.ItemList.TabIndex = 296
        '
        'FRM_SelectMultipleStrings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(807, 812)
        Me.Controls.Add(Me.ItemList)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SelectMultipleStrings"
        Me.ShowInTaskbar = False
        Me.Text = "Выбрать несколько значений"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FillerPanel As System.Windows.Forms.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents ItemList As System.Windows.Forms.CheckedListBox
End Class
