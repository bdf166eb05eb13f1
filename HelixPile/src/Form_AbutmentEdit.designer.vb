<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_AbutmentEdit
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
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ContentGroup = New System.Windows.Forms.GroupBox()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.OptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExtraButton = New System.Windows.Forms.Button()
        Me.AbutmentGroup = New System.Windows.Forms.GroupBox()
        Me.AbutmentDeckButton = New System.Windows.Forms.Button()
        Me.ButtonPanel.SuspendLayout()
        Me.ContentGroup.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.AbutmentGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 1529)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(2630, 304)
        Me.ButtonPanel.TabIndex = 28
        Me.ButtonPanel.TabStop = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(31, 70)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Отмена"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(444, 70)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "ОК"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'ContentGroup
        '
        Me.ContentGroup.Controls.Add(Me.OptionsGroup)
        Me.ContentGroup.Controls.Add(Me.AbutmentGroup)
        Me.ContentGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroup.Location = New System.Drawing.Point(1, 1)
        Me.ContentGroup.Name = "ContentGroup"
        Me.ContentGroup.Size = New System.Drawing.Size(2630, 1529)
        Me.ContentGroup.TabIndex = 27
        Me.ContentGroup.TabStop = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.InfoLabel)
        Me.OptionsGroup.Controls.Add(Me.OptionCheckBox)
        Me.OptionsGroup.Controls.Add(Me.ExtraButton)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsGroup.Enabled = True
        Me.OptionsGroup.Location = New System.Drawing.Point(2, 461)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(1589, 63)
        Me.OptionsGroup.TabIndex = 27
        Me.OptionsGroup.TabStop = True
        Me.OptionsGroup.Text = "Конструктив грунтовки"
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = False
        Me.InfoLabel.Enabled = True
        Me.InfoLabel.Location = New System.Drawing.Point(310, 39)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(403, 24)
        Me.InfoLabel.TabIndex = 19
        Me.InfoLabel.Text = "Название конструктива"
        Me.InfoLabel.UseWaitCursor = False
        '
        'OptionCheckBox
        '
        Me.OptionCheckBox.AutoSize = False
        Me.OptionCheckBox.Enabled = True
        Me.OptionCheckBox.Location = New System.Drawing.Point(1530, 39)
        Me.OptionCheckBox.Name = "OptionCheckBox"
        Me.OptionCheckBox.Size = New System.Drawing.Size(26, 25)
        Me.OptionCheckBox.TabIndex = 18
        Me.OptionCheckBox.UseVisualStyleBackColor = False
        '
        'ExtraButton
        '
        Me.ExtraButton.Enabled = True
        Me.ExtraButton.Location = New System.Drawing.Point(843, 363)
        Me.ExtraButton.Name = "ExtraButton"
        Me.ExtraButton.Size = New System.Drawing.Size(322, 75)
        Me.ExtraButton.TabIndex = 15
        Me.ExtraButton.Text = "Выбор"
        Me.ExtraButton.UseVisualStyleBackColor = False
        '
        'AbutmentGroup
        '
        Me.AbutmentGroup.Controls.Add(Me.AbutmentDeckButton)
        Me.AbutmentGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.AbutmentGroup.Location = New System.Drawing.Point(2, 27)
        Me.AbutmentGroup.Name = "AbutmentGroup"
        Me.AbutmentGroup.Size = New System.Drawing.Size(1589, 458)
        Me.AbutmentGroup.TabIndex = 25
        Me.AbutmentGroup.TabStop = True
        Me.AbutmentGroup.Text = "На примыкающих плитах"
        '
        'AbutmentDeckButton
        '
        Me.AbutmentDeckButton.Location = New System.Drawing.Point(331, 80)
        Me.AbutmentDeckButton.Name = "AbutmentDeckButton"
        Me.AbutmentDeckButton.Size = New System.Drawing.Size(441, 73)
        Me.AbutmentDeckButton.TabIndex = 15
        Me.AbutmentDeckButton.Text = "Монолитные полки"
        Me.AbutmentDeckButton.UseVisualStyleBackColor = False
        '
        'Form_AbutmentEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(2630, 827)
        Me.Controls.Add(Me.ContentGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "Form_AbutmentEdit"
        Me.ShowIcon = True
        Me.Text = "Устой"
        Me.ButtonPanel.ResumeLayout(True)
        Me.ContentGroup.ResumeLayout(True)
        Me.OptionsGroup.ResumeLayout(True)
        Me.OptionsGroup.PerformLayout()
        Me.AbutmentGroup.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub
    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents ContentGroup As GroupBox
    Friend WithEvents AbutmentGroup As GroupBox
    Friend WithEvents AbutmentDeckButton As Button
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents ExtraButton As Button
    Friend WithEvents InfoLabel As Label
    Friend WithEvents OptionCheckBox As CheckBox
End Class
