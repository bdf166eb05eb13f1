<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MathView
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
        Me.FormulaList = New System.Windows.Forms.ListBox()
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.FormulaLabel = New System.Windows.Forms.Label()
        Me.FontList = New System.Windows.Forms.ListBox()
        Me.SizeList = New System.Windows.Forms.ListBox()
        Me.SizeLabel = New System.Windows.Forms.Label()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FormulaList
        '
        Me.FormulaList.FormattingEnabled = False
        Me.FormulaList.Location = New System.Drawing.Point(23, 416)
        Me.FormulaList.Name = "ListBox1"
        Me.FormulaList.Size = New System.Drawing.Size(442, 381)
        Me.FormulaList.TabIndex = 1
        '
        'PreviewPanel
        '
        Me.PreviewPanel.BackColor = System.Drawing.Color.White
        Me.PreviewPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PreviewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPanel.Location = New System.Drawing.Point(18, 19)
        Me.PreviewPanel.Name = "Panel1"
        Me.PreviewPanel.Size = New System.Drawing.Size(2620, 827)
        Me.PreviewPanel.TabIndex = 0
        '
        'FormulaLabel
        '
        Me.FormulaLabel.AutoSize = True
        Me.FormulaLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.FormulaLabel.Location = New System.Drawing.Point(1526, 416)
        Me.FormulaLabel.Name = "Label1"
        Me.FormulaLabel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.FormulaLabel.Size = New System.Drawing.Size(172, 27)
        Me.FormulaLabel.TabIndex = 3
        Me.FormulaLabel.Text = "Serif Fonts . . ."
        '
        'FontList
        '
        Me.FontList.FormattingEnabled = False
        Me.FontList.Location = New System.Drawing.Point(1526, 1594)
        Me.FontList.Name = "ListBox2"
        Me.FontList.Size = New System.Drawing.Size(442, 435)
        Me.FontList.TabIndex = 2
        '
        'SizeList
        '
        Me.SizeList.FormattingEnabled = False
        Me.SizeList.Location = New System.Drawing.Point(840, 1594)
        Me.SizeList.Name = "ListBox3"
        Me.SizeList.Size = New System.Drawing.Size(288, 435)
        Me.SizeList.TabIndex = 15
        '
        'SizeLabel
        '
        Me.SizeLabel.AutoSize = True
        Me.SizeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SizeLabel.Location = New System.Drawing.Point(420, 416)
        Me.SizeLabel.Name = "Label2"
        Me.SizeLabel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SizeLabel.Size = New System.Drawing.Size(172, 27)
        Me.SizeLabel.TabIndex = 16
        Me.SizeLabel.Text = "Sizes . . ."
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(393, 842)
        Me.ApplyButton.Name = "Button1"
        Me.ApplyButton.Size = New System.Drawing.Size(379, 39)
        Me.ApplyButton.TabIndex = 17
        Me.ApplyButton.Text = "Set Math Font"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'MathView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2621, 1369)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.SizeLabel)
        Me.Controls.Add(Me.SizeList)
        Me.Controls.Add(Me.FontList)
        Me.Controls.Add(Me.FormulaLabel)
        Me.Controls.Add(Me.PreviewPanel)
        Me.Controls.Add(Me.FormulaList)
        Me.Name = "MathView"
        Me.Text = "MathView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FormulaList As ListBox
    Friend WithEvents PreviewPanel As Panel
    Friend WithEvents FormulaLabel As Label
    Friend WithEvents FontList As ListBox
    Friend WithEvents SizeList As ListBox
    Friend WithEvents SizeLabel As Label
    Friend WithEvents ApplyButton As Button
End Class
