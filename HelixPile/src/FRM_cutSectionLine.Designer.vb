<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_cutSectionLine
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
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.RowOneRightLabel = New System.Windows.Forms.Label()
        Me.RowOneLeftLabel = New System.Windows.Forms.Label()
        Me.RowOneTextBox = New System.Windows.Forms.TextBox()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.RowSixRightLabel = New System.Windows.Forms.Label()
        Me.RowSixLeftLabel = New System.Windows.Forms.Label()
        Me.RowSixTextBox = New System.Windows.Forms.TextBox()
        Me.RowFourRightLabel = New System.Windows.Forms.Label()
        Me.RowFourLeftLabel = New System.Windows.Forms.Label()
        Me.RowFourTextBox = New System.Windows.Forms.TextBox()
        Me.RowThreeRightLabel = New System.Windows.Forms.Label()
        Me.RowThreeLeftLabel = New System.Windows.Forms.Label()
        Me.RowTwoTextBox = New System.Windows.Forms.TextBox()
        Me.RowTwoRightLabel = New System.Windows.Forms.Label()
        Me.RowTwoLeftLabel = New System.Windows.Forms.Label()
        Me.RowThreeTextBox = New System.Windows.Forms.TextBox()
        Me.RowFiveRightLabel = New System.Windows.Forms.Label()
        Me.RowFiveLeftLabel = New System.Windows.Forms.Label()
        Me.RowFiveTextBox = New System.Windows.Forms.TextBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.MainGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(2, 891)
        Me.ButtonPanel.Name = "GB_BtnsCreateCAD"
        Me.ButtonPanel.Size = New System.Drawing.Size(2097, 258)
        Me.ButtonPanel.TabIndex = 16
        Me.ButtonPanel.TabStop = False
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.OkButton.Location = New System.Drawing.Point(450, 25)
        Me.OkButton.Name = "BTN_ok"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "ОК"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CancelButton.Location = New System.Drawing.Point(359, 25)
        Me.CancelButton.Name = "BTN_cancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Отменить"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.NoteLabel)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.RowThreeRightLabel)
        Me.InputGroup.Controls.Add(Me.RowThreeLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowTwoTextBox)
        Me.InputGroup.Controls.Add(Me.RowTwoRightLabel)
        Me.InputGroup.Controls.Add(Me.RowTwoLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowThreeTextBox)
        Me.InputGroup.Controls.Add(Me.RowFiveRightLabel)
        Me.InputGroup.Controls.Add(Me.RowFiveLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowFiveTextBox)
        Me.InputGroup.Controls.Add(Me.RowFourRightLabel)
        Me.InputGroup.Controls.Add(Me.RowFourLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowFourTextBox)
        Me.InputGroup.Controls.Add(Me.RowSixRightLabel)
        Me.InputGroup.Controls.Add(Me.RowSixLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowSixTextBox)
        Me.InputGroup.Controls.Add(Me.RowOneRightLabel)
        Me.InputGroup.Controls.Add(Me.RowOneLeftLabel)
        Me.InputGroup.Controls.Add(Me.RowOneTextBox)
        Me.InputGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InputGroup.Location = New System.Drawing.Point(2, 4535)
        Me.InputGroup.Name = "gb_main"
        Me.InputGroup.Size = New System.Drawing.Size(886, 1552)
        Me.InputGroup.TabIndex = 18
        Me.InputGroup.TabStop = False
        '
        'RowOneRightLabel
        '
        Me.RowOneRightLabel.AutoSize = True
        Me.RowOneRightLabel.Location = New System.Drawing.Point(423, 334)
        Me.RowOneRightLabel.Name = "Label36"
        Me.RowOneRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowOneRightLabel.TabIndex = 3
        Me.RowOneRightLabel.Text = "м."
        '
        'RowOneLeftLabel
        '
        Me.RowOneLeftLabel.AutoSize = True
        Me.RowOneLeftLabel.Location = New System.Drawing.Point(173, 334)
        Me.RowOneLeftLabel.Name = "Label37"
        Me.RowOneLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowOneLeftLabel.TabIndex = 0
        Me.RowOneLeftLabel.Text = "Н"
        '
        'RowOneTextBox
        '
        Me.RowOneTextBox.Location = New System.Drawing.Point(379, 288)
        Me.RowOneTextBox.Name = "TB_SectionStep"
        Me.RowOneTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowOneTextBox.TabIndex = 1
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.InputGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainGroup.Location = New System.Drawing.Point(2, 2)
        Me.MainGroup.Name = "GB1"
        Me.MainGroup.Size = New System.Drawing.Size(2097, 1492)
        Me.MainGroup.TabIndex = 15
        Me.MainGroup.TabStop = False
        '
        'RowSixRightLabel
        '
        Me.RowSixRightLabel.AutoSize = True
        Me.RowSixRightLabel.Location = New System.Drawing.Point(423, 843)
        Me.RowSixRightLabel.Name = "Label32"
        Me.RowSixRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowSixRightLabel.TabIndex = 16
        Me.RowSixRightLabel.Text = "м."
        '
        'RowSixLeftLabel
        '
        Me.RowSixLeftLabel.AutoSize = True
        Me.RowSixLeftLabel.Location = New System.Drawing.Point(173, 843)
        Me.RowSixLeftLabel.Name = "Label33"
        Me.RowSixLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowSixLeftLabel.TabIndex = 15
        Me.RowSixLeftLabel.Text = "L"
        '
        'RowSixTextBox
        '
        Me.RowSixTextBox.Location = New System.Drawing.Point(379, 1089)
        Me.RowSixTextBox.Name = "Tb_LengthSectionLeft"
        Me.RowSixTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowSixTextBox.TabIndex = 2
        '
        'RowFourRightLabel
        '
        Me.RowFourRightLabel.AutoSize = True
        Me.RowFourRightLabel.Location = New System.Drawing.Point(423, 424)
        Me.RowFourRightLabel.Name = "Label12"
        Me.RowFourRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowFourRightLabel.TabIndex = 19
        Me.RowFourRightLabel.Text = "м."
        '
        'RowFourLeftLabel
        '
        Me.RowFourLeftLabel.AutoSize = True
        Me.RowFourLeftLabel.Location = New System.Drawing.Point(173, 424)
        Me.RowFourLeftLabel.Name = "Label13"
        Me.RowFourLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowFourLeftLabel.TabIndex = 18
        Me.RowFourLeftLabel.Text = "R"
        '
        'RowFourTextBox
        '
        Me.RowFourTextBox.Location = New System.Drawing.Point(379, 586)
        Me.RowFourTextBox.Name = "Tb_LengthSectionRight"
        Me.RowFourTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowFourTextBox.TabIndex = 17
        '
        'RowThreeRightLabel
        '
        Me.RowThreeRightLabel.AutoSize = True
        Me.RowThreeRightLabel.Location = New System.Drawing.Point(423, 419)
        Me.RowThreeRightLabel.Name = "Label20"
        Me.RowThreeRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowThreeRightLabel.TabIndex = 28
        Me.RowThreeRightLabel.Text = "м."
        '
        'RowThreeLeftLabel
        '
        Me.RowThreeLeftLabel.AutoSize = True
        Me.RowThreeLeftLabel.Location = New System.Drawing.Point(173, 419)
        Me.RowThreeLeftLabel.Name = "Label30"
        Me.RowThreeLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowThreeLeftLabel.TabIndex = 27
        Me.RowThreeLeftLabel.Text = "h"
        '
        'RowTwoTextBox
        '
        Me.RowTwoTextBox.Location = New System.Drawing.Point(379, 329)
        Me.RowTwoTextBox.Name = "Tb_HeightPrev"
        Me.RowTwoTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowTwoTextBox.TabIndex = 26
        '
        'RowTwoRightLabel
        '
        Me.RowTwoRightLabel.AutoSize = True
        Me.RowTwoRightLabel.Location = New System.Drawing.Point(423, 345)
        Me.RowTwoRightLabel.Name = "Label24"
        Me.RowTwoRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowTwoRightLabel.TabIndex = 25
        Me.RowTwoRightLabel.Text = "м."
        '
        'RowTwoLeftLabel
        '
        Me.RowTwoLeftLabel.AutoSize = True
        Me.RowTwoLeftLabel.Location = New System.Drawing.Point(173, 345)
        Me.RowTwoLeftLabel.Name = "Label25"
        Me.RowTwoLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowTwoLeftLabel.TabIndex = 24
        Me.RowTwoLeftLabel.Text = "H"
        '
        'RowThreeTextBox
        '
        Me.RowThreeTextBox.Location = New System.Drawing.Point(379, 432)
        Me.RowThreeTextBox.Name = "Tb_LengthPrevSection"
        Me.RowThreeTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowThreeTextBox.TabIndex = 23
        '
        'RowFiveRightLabel
        '
        Me.RowFiveRightLabel.AutoSize = True
        Me.RowFiveRightLabel.Location = New System.Drawing.Point(423, 1523)
        Me.RowFiveRightLabel.Name = "Label28"
        Me.RowFiveRightLabel.Size = New System.Drawing.Size(26, 24)
        Me.RowFiveRightLabel.TabIndex = 22
        Me.RowFiveRightLabel.Text = "м."
        '
        'RowFiveLeftLabel
        '
        Me.RowFiveLeftLabel.AutoSize = True
        Me.RowFiveLeftLabel.Location = New System.Drawing.Point(173, 1523)
        Me.RowFiveLeftLabel.Name = "Label29"
        Me.RowFiveLeftLabel.Size = New System.Drawing.Size(14, 24)
        Me.RowFiveLeftLabel.TabIndex = 21
        Me.RowFiveLeftLabel.Text = "R"
        '
        'RowFiveTextBox
        '
        Me.RowFiveTextBox.Location = New System.Drawing.Point(379, 1521)
        Me.RowFiveTextBox.Name = "Tb_RadSectionRight"
        Me.RowFiveTextBox.Size = New System.Drawing.Size(45, 42)
        Me.RowFiveTextBox.TabIndex = 20
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(20, 39)
        Me.TitleLabel.Name = "Label16"
        Me.TitleLabel.Size = New System.Drawing.Size(403, 24)
        Me.TitleLabel.TabIndex = 14
        Me.TitleLabel.Text = "Высота предыдущего участка подводящего кюнета"
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(20, 1105)
        Me.NoteLabel.Name = "Label17"
        Me.NoteLabel.Size = New System.Drawing.Size(403, 24)
        Me.NoteLabel.TabIndex = 66
        Me.NoteLabel.Text = "Длина предыдущего участка подводящего кюнета"
        '
        'FRM_cutSectionLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2097, 1377)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.MainGroup)
        Me.Name = "FRM_cutSectionLine"
        Me.ShowIcon = True
        Me.Text = "Форма нарезки лотка со своим сечением"
        Me.ButtonPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.MainGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents OkButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents RowOneLeftLabel As Label
    Friend WithEvents RowOneTextBox As TextBox
    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents RowOneRightLabel As Label
    Friend WithEvents RowThreeRightLabel As Label
    Friend WithEvents RowThreeLeftLabel As Label
    Friend WithEvents RowTwoTextBox As TextBox
    Friend WithEvents RowTwoRightLabel As Label
    Friend WithEvents RowTwoLeftLabel As Label
    Friend WithEvents RowThreeTextBox As TextBox
    Friend WithEvents RowFiveRightLabel As Label
    Friend WithEvents RowFiveLeftLabel As Label
    Friend WithEvents RowFiveTextBox As TextBox
    Friend WithEvents RowFourRightLabel As Label
    Friend WithEvents RowFourLeftLabel As Label
    Friend WithEvents RowFourTextBox As TextBox
    Friend WithEvents RowSixRightLabel As Label
    Friend WithEvents RowSixLeftLabel As Label
    Friend WithEvents RowSixTextBox As TextBox
    Friend WithEvents NoteLabel As Label
    Friend WithEvents TitleLabel As Label
End Class
