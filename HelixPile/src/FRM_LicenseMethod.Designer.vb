<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_LicenseMethod
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_LicenseMethod))
        Me.LayoutPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.OptionTwo = New System.Windows.Forms.RadioButton()
        Me.OtherOptionsCheck = New System.Windows.Forms.CheckBox()
        Me.OptionOne = New System.Windows.Forms.RadioButton()
        Me.OptionZero = New System.Windows.Forms.RadioButton()
        Me.OptionThree = New System.Windows.Forms.RadioButton()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.Controls.Add(Me.OkButton)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LayoutPanel.Location = New System.Drawing.Point(1, 1071)
        Me.LayoutPanel.Name = ""
        Me.LayoutPanel.Size = New System.Drawing.Size(815, 81)
        Me.LayoutPanel.TabIndex = 0
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OkButton.Font = New System.Drawing.Font("Arial", 29.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.OkButton.Location = New System.Drawing.Point(1, 1)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(815, 81)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'OptionTwo
        '
        Me.OptionTwo.Checked = False
        Me.OptionTwo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.OptionTwo.ForeColor = System.Drawing.Color.White
        Me.OptionTwo.Location = New System.Drawing.Point(25, 54)
        Me.OptionTwo.Name = ""
        Me.OptionTwo.Size = New System.Drawing.Size(2098, 301)
        Me.OptionTwo.TabIndex = 3
        Me.OptionTwo.TabStop = False
        Me.OptionTwo.Text = "Online Authentication"
        Me.OptionTwo.UseVisualStyleBackColor = False
        '
        'OtherOptionsCheck
        '
        Me.OtherOptionsCheck.AutoSize = False
        Me.OtherOptionsCheck.ForeColor = System.Drawing.Color.White
        Me.OtherOptionsCheck.Location = New System.Drawing.Point(172, 360)
        Me.OtherOptionsCheck.Name = ""
        Me.OtherOptionsCheck.Size = New System.Drawing.Size(399, 28)
        Me.OtherOptionsCheck.TabIndex = 2
        Me.OtherOptionsCheck.Text = "Offline Authentication"
        Me.OtherOptionsCheck.UseVisualStyleBackColor = False
        '
        'OptionOne
        '
        Me.OptionOne.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.OptionOne.ForeColor = System.Drawing.Color.White
        Me.OptionOne.Location = New System.Drawing.Point(74, 1096)
        Me.OptionOne.Name = ""
        Me.OptionOne.Size = New System.Drawing.Size(2098, 256)
        Me.OptionOne.TabIndex = 15
        Me.OptionOne.Text = "Offline Authentication"
        Me.OptionOne.UseVisualStyleBackColor = False
        Me.OptionOne.Visible = True
        '
        'OptionZero
        '
        Me.OptionZero.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.OptionZero.ForeColor = System.Drawing.Color.White
        Me.OptionZero.Location = New System.Drawing.Point(74, 381)
        Me.OptionZero.Name = ""
        Me.OptionZero.Size = New System.Drawing.Size(2098, 256)
        Me.OptionZero.TabIndex = 16
        Me.OptionZero.Text = "Online Authentication"
        Me.OptionZero.UseVisualStyleBackColor = False
        Me.OptionZero.Visible = True
        '
        'OptionThree
        '
        Me.OptionThree.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.OptionThree.ForeColor = System.Drawing.Color.White
        Me.OptionThree.Location = New System.Drawing.Point(74, 891)
        Me.OptionThree.Name = ""
        Me.OptionThree.Size = New System.Drawing.Size(2098, 256)
        Me.OptionThree.TabIndex = 17
        Me.OptionThree.Text = "Other Options"
        Me.OptionThree.UseVisualStyleBackColor = False
        Me.OptionThree.Visible = True
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.None
        Me.TitleLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.White
        Me.TitleLabel.Location = New System.Drawing.Point(1, 1)
        Me.TitleLabel.Name = ""
        Me.TitleLabel.Size = New System.Drawing.Size(815, 259)
        Me.TitleLabel.TabIndex = 18
        Me.TitleLabel.Text = resources.GetString("Label1.Text")
        '
        'FRM_LicenseMethod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(815, 2109)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.OptionThree)
        Me.Controls.Add(Me.OptionZero)
        Me.Controls.Add(Me.OptionOne)
        Me.Controls.Add(Me.OtherOptionsCheck)
        Me.Controls.Add(Me.OptionTwo)
        Me.Controls.Add(Me.LayoutPanel)
        Me.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = ""
        Me.Text = ""
        Me.LayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutPanel As Panel
    Friend WithEvents OkButton As Button
    Friend WithEvents OptionTwo As RadioButton
    Friend WithEvents OtherOptionsCheck As CheckBox
    Friend WithEvents OptionOne As RadioButton
    Friend WithEvents OptionZero As RadioButton
    Friend WithEvents OptionThree As RadioButton
    Friend WithEvents TitleLabel As Label
End Class
