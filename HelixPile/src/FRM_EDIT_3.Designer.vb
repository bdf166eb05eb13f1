<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EDIT_3
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents PointButton As Button
    Friend WithEvents TitleLabel As Label
    Friend WithEvents LineLoadButton As Button
    Friend WithEvents SurfaceButton As Button

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.PointButton = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.LineLoadButton = New System.Windows.Forms.Button()
        Me.SurfaceButton = New System.Windows.Forms.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.SuspendLayout()
        '
        'PointButton
        '
        Me.PointButton.Location = New System.Drawing.Point(19, 37)
        Me.PointButton.Name = "BTN_Point"
        Me.PointButton.Size = New System.Drawing.Size(305, 77)
        Me.PointButton.TabIndex = 1
        Me.PointButton.Text = "Сосредоточенная сила"
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(19, 19)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(386, 77)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "№ SSSSSSSSSSSSSS"
        '
        'LineLoadButton
        '
        Me.LineLoadButton.Location = New System.Drawing.Point(403, 37)
        Me.LineLoadButton.Name = "BTN_LineLoad"
        Me.LineLoadButton.Size = New System.Drawing.Size(843, 77)
        Me.LineLoadButton.TabIndex = 3
        Me.LineLoadButton.Text = "Линейная нагрузка"
        '
        'SurfaceButton
        '
        Me.SurfaceButton.Location = New System.Drawing.Point(62, 37)
        Me.SurfaceButton.Name = "BTN_Sur"
        Me.SurfaceButton.Size = New System.Drawing.Size(364, 77)
        Me.SurfaceButton.TabIndex = 2
        Me.SurfaceButton.Text = "Нагрузка в плане"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'FRM_EDIT_3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(1545, 333)
        Me.Controls.Add(Me.SurfaceButton)
        Me.Controls.Add(Me.LineLoadButton)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.PointButton)
        Me.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FRM_EDIT_3"
        Me.Text = "Новая нагрузка"
        Me.ResumeLayout(False)

    End Sub
End Class
