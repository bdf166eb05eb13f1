<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValueEditForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.InputGroupBox = New System.Windows.Forms.GroupBox()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.ValueBox = New System.Windows.Forms.TextBox()
        Me.ButtonGroupBox = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.InputGroupBox.SuspendLayout()
        Me.ButtonGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'InputGroupBox
        '
        Me.InputGroupBox.Controls.Add(Me.PromptLabel)
        Me.InputGroupBox.Controls.Add(Me.ValueBox)
        Me.InputGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputGroupBox.Location = New System.Drawing.Point(1, 1)
        Me.InputGroupBox.Name = ""
        Me.InputGroupBox.Size = New System.Drawing.Size(1543, 410)
        Me.InputGroupBox.TabIndex = 16
        Me.InputGroupBox.TabStop = True
        Me.InputGroupBox.Text = ""
        '
        'PromptLabel
        '
        Me.PromptLabel.AutoSize = False
        Me.PromptLabel.Location = New System.Drawing.Point(17, 78)
        Me.PromptLabel.Name = ""
        Me.PromptLabel.Size = New System.Drawing.Size(284, 24)
        Me.PromptLabel.TabIndex = 17
        Me.PromptLabel.Text = ""
        '
        'ValueBox
        '
        Me.ValueBox.Location = New System.Drawing.Point(447, 76)
        Me.ValueBox.Name = ""
        Me.ValueBox.Size = New System.Drawing.Size(45, 42)
        Me.ValueBox.TabIndex = 16
        '
        'ButtonGroupBox
        '
        Me.ButtonGroupBox.Controls.Add(Me.CloseButton)
        Me.ButtonGroupBox.Controls.Add(Me.ConfirmButton)
        Me.ButtonGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroupBox.Location = New System.Drawing.Point(1, 410)
        Me.ButtonGroupBox.Name = ""
        Me.ButtonGroupBox.Size = New System.Drawing.Size(1543, 288)
        Me.ButtonGroupBox.TabIndex = 15
        Me.ButtonGroupBox.TabStop = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(309, 73)
        Me.CloseButton.Name = ""
        Me.CloseButton.Size = New System.Drawing.Size(379, 69)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = ""
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(1524, 73)
        Me.ConfirmButton.Name = ""
        Me.ConfirmButton.Size = New System.Drawing.Size(379, 69)
        Me.ConfirmButton.TabIndex = 3
        Me.ConfirmButton.Text = ""
        Me.ConfirmButton.UseVisualStyleBackColor = False
        '
        'ValueEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1543, 392)
        Me.Controls.Add(Me.InputGroupBox)
        Me.Controls.Add(Me.ButtonGroupBox)
        Me.Name = ""
        Me.Text = ""
        Me.InputGroupBox.ResumeLayout(False)
        Me.InputGroupBox.PerformLayout()
        Me.ButtonGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents ValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ButtonGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
End Class
