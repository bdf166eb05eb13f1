<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_CodeOptions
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
        Me.BtnCancel = New Elegant.Ui.Button()
        Me.BtnOk = New Elegant.Ui.Button()
        Me.ConcCodeGroup = New System.Windows.Forms.GroupBox()
        Me.ConcCodeCombo = New System.Windows.Forms.ComboBox()
        Me.SteelCodeGroup = New System.Windows.Forms.GroupBox()
        Me.SteelCodeCombo = New System.Windows.Forms.ComboBox()
        Me.SupportCodeGroup = New System.Windows.Forms.GroupBox()
        Me.SupportCodeCombo = New System.Windows.Forms.ComboBox()
        Me.ConcCodeGroup.SuspendLayout()
        Me.SteelCodeGroup.SuspendLayout()
        Me.SupportCodeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.Id = "FE21FC29-20F0-4e87-B4C3-46B7ED86F06A"
        Me.BtnCancel.Location = New System.Drawing.Point(873, 870)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(296, 69)
        Me.BtnCancel.TabIndex = 331
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOk
        '
        Me.BtnOk.Id = "485AE29A-D17B-40ec-8250-4530A7427EBF"
        Me.BtnOk.Location = New System.Drawing.Point(846, 870)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(262, 69)
        Me.BtnOk.TabIndex = 333
        Me.BtnOk.Text = "OK"
        '
        'ConcCodeGroup
        '
        Me.ConcCodeGroup.Controls.Add(Me.ConcCodeCombo)
        Me.ConcCodeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConcCodeGroup.Location = New System.Drawing.Point(1, 1)
        Me.ConcCodeGroup.Name = "ConcCodeGroup"
        Me.ConcCodeGroup.Size = New System.Drawing.Size(1558, 379)
        Me.ConcCodeGroup.TabIndex = 285
        Me.ConcCodeGroup.TabStop = True
        Me.ConcCodeGroup.Text = "Concrete Codes * Adopted for Retaining Walls"
        '
        'ConcCodeCombo
        '
        Me.ConcCodeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConcCodeCombo.FormattingEnabled = True
        Me.ConcCodeCombo.Location = New System.Drawing.Point(17, 73)
        Me.ConcCodeCombo.Name = "ConcCodeCombo"
        Me.ConcCodeCombo.Size = New System.Drawing.Size(1552, 67)
        Me.ConcCodeCombo.TabIndex = 1
        '
        'SteelCodeGroup
        '
        Me.SteelCodeGroup.Controls.Add(Me.SteelCodeCombo)
        Me.SteelCodeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SteelCodeGroup.Location = New System.Drawing.Point(1, 379)
        Me.SteelCodeGroup.Name = "SteelCodeGroup"
        Me.SteelCodeGroup.Size = New System.Drawing.Size(1558, 298)
        Me.SteelCodeGroup.TabIndex = 363
        Me.SteelCodeGroup.TabStop = True
        Me.SteelCodeGroup.Text = "Steel Cover Codes * Adopted for Reinforcement Design"
        '
        'SteelCodeCombo
        '
        Me.SteelCodeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SteelCodeCombo.FormattingEnabled = True
        Me.SteelCodeCombo.Location = New System.Drawing.Point(17, 70)
        Me.SteelCodeCombo.Name = "SteelCodeCombo"
        Me.SteelCodeCombo.Size = New System.Drawing.Size(1552, 67)
        Me.SteelCodeCombo.TabIndex = 0
        '
        'SupportCodeGroup
        '
        Me.SupportCodeGroup.Controls.Add(Me.SupportCodeCombo)
        Me.SupportCodeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SupportCodeGroup.Location = New System.Drawing.Point(1, 1582)
        Me.SupportCodeGroup.Name = "SupportCodeGroup"
        Me.SupportCodeGroup.Size = New System.Drawing.Size(1558, 298)
        Me.SupportCodeGroup.TabIndex = 379
        Me.SupportCodeGroup.TabStop = True
        Me.SupportCodeGroup.Text = "Steel Rebar Codes"
        '
        'SupportCodeCombo
        '
        Me.SupportCodeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SupportCodeCombo.FormattingEnabled = True
        Me.SupportCodeCombo.Location = New System.Drawing.Point(17, 70)
        Me.SupportCodeCombo.Name = "SupportCodeCombo"
        Me.SupportCodeCombo.Size = New System.Drawing.Size(1552, 67)
        Me.SupportCodeCombo.TabIndex = 0
        '
        'FRM_CodeOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(62, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1558, 330)
        Me.Controls.Add(Me.SupportCodeGroup)
        Me.Controls.Add(Me.SteelCodeGroup)
        Me.Controls.Add(Me.ConcCodeGroup)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_CodeOptions"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "GEOTOOLS CODE OPTIONS"
        Me.ConcCodeGroup.ResumeLayout(False)
        Me.SteelCodeGroup.ResumeLayout(False)
        Me.SupportCodeGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents ConcCodeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ConcCodeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SteelCodeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SteelCodeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SupportCodeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SupportCodeCombo As System.Windows.Forms.ComboBox
End Class
