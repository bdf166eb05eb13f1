<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_cutsectionProperties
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
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.EnableGroup = New System.Windows.Forms.GroupBox()
        Me.PlaneGroup = New System.Windows.Forms.GroupBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.RadioPlaneType3 = New System.Windows.Forms.RadioButton()
        Me.RadioPlaneType1 = New System.Windows.Forms.RadioButton()
        Me.RadioPlaneType0 = New System.Windows.Forms.RadioButton()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.EnableCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.EnableGroup.SuspendLayout()
        Me.PlaneGroup.SuspendLayout()
        Me.ButtonGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(450), BinaryResources.GetInt(25))
        Me.OkButton.Name = "BTN_ok"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(359), BinaryResources.GetInt(25))
        Me.CancelButton.Name = "BTN_cancel"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'EnableGroup
        '
        Me.EnableGroup.Controls.Add(Me.PlaneGroup)
        Me.EnableGroup.Controls.Add(Me.EnableCheckBox)
        Me.EnableGroup.Dock = CType(BinaryResources.GetInt(16), System.Windows.Forms.DockStyle)
        Me.EnableGroup.Location = New System.Drawing.Point(0, 0)
        Me.EnableGroup.Name = "GroupBox1"
        Me.EnableGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1199), BinaryResources.GetInt(300))
        Me.EnableGroup.TabIndex = BinaryResources.GetInt(3)
        Me.EnableGroup.TabStop = False
        '
        'PlaneGroup
        '
        Me.PlaneGroup.Controls.Add(Me.TitleLabel)
        Me.PlaneGroup.Controls.Add(Me.RadioPlaneType3)
        Me.PlaneGroup.Controls.Add(Me.RadioPlaneType1)
        Me.PlaneGroup.Controls.Add(Me.RadioPlaneType0)
        Me.PlaneGroup.Controls.Add(Me.UnitLabel)
        Me.PlaneGroup.Controls.Add(Me.ValueTextBox)
        Me.PlaneGroup.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.PlaneGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(2), BinaryResources.GetInt(81))
        Me.PlaneGroup.Name = "GroupBox3"
        Me.PlaneGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(847), BinaryResources.GetInt(1083))
        Me.PlaneGroup.TabIndex = BinaryResources.GetInt(18)
        Me.PlaneGroup.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(302), BinaryResources.GetInt(362))
        Me.TitleLabel.Name = "LBL_l1"
        Me.TitleLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(26), BinaryResources.GetInt(24))
        Me.TitleLabel.TabIndex = BinaryResources.GetInt(17)
        Me.TitleLabel.Text = "?"
        '
        'RadioPlaneType3
        '
        Me.RadioPlaneType3.AutoSize = True
        Me.RadioPlaneType3.Location = New System.Drawing.Point(BinaryResources.GetInt(21), BinaryResources.GetInt(298))
        Me.RadioPlaneType3.Name = "RadioButton3"
        Me.RadioPlaneType3.Size = New System.Drawing.Size(BinaryResources.GetInt(299), BinaryResources.GetInt(28))
        Me.RadioPlaneType3.TabIndex = BinaryResources.GetInt(15)
        Me.RadioPlaneType3.TabStop = True
        Me.RadioPlaneType3.Text = "Vertical Plane (along y-axis)"
        Me.RadioPlaneType3.UseVisualStyleBackColor = True
        '
        'RadioPlaneType1
        '
        Me.RadioPlaneType1.AutoSize = True
        Me.RadioPlaneType1.Location = New System.Drawing.Point(BinaryResources.GetInt(21), BinaryResources.GetInt(79))
        Me.RadioPlaneType1.Name = "RadioButton2"
        Me.RadioPlaneType1.Size = New System.Drawing.Size(BinaryResources.GetInt(299), BinaryResources.GetInt(28))
        Me.RadioPlaneType1.TabIndex = BinaryResources.GetInt(2)
        Me.RadioPlaneType1.TabStop = True
        Me.RadioPlaneType1.Text = "Vertical Plane (along x-axis)"
        Me.RadioPlaneType1.UseVisualStyleBackColor = True
        '
        'RadioPlaneType0
        '
        Me.RadioPlaneType0.AutoSize = True
        Me.RadioPlaneType0.Location = New System.Drawing.Point(BinaryResources.GetInt(21), BinaryResources.GetInt(22))
        Me.RadioPlaneType0.Name = "RadioButton1"
        Me.RadioPlaneType0.Size = New System.Drawing.Size(BinaryResources.GetInt(299), BinaryResources.GetInt(28))
        Me.RadioPlaneType0.TabIndex = BinaryResources.GetInt(3)
        Me.RadioPlaneType0.TabStop = True
        Me.RadioPlaneType0.Text = "Horizontal Plane"
        Me.RadioPlaneType0.UseVisualStyleBackColor = True
        '
        'UnitLabel
        '
        Me.UnitLabel.AutoSize = True
        Me.UnitLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(42), BinaryResources.GetInt(362))
        Me.UnitLabel.Name = "LBL_vct"
        Me.UnitLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(69), BinaryResources.GetInt(24))
        Me.UnitLabel.TabIndex = 1
        Me.UnitLabel.Text = "Value:"
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(BinaryResources.GetInt(262), BinaryResources.GetInt(359))
        Me.ValueTextBox.Name = "txt_vct"
        Me.ValueTextBox.Size = New System.Drawing.Size(BinaryResources.GetInt(45), BinaryResources.GetInt(42))
        Me.ValueTextBox.TabIndex = 0
        '
        'EnableCheckBox
        '
        Me.EnableCheckBox.AutoSize = True
        Me.EnableCheckBox.Location = New System.Drawing.Point(BinaryResources.GetInt(23), BinaryResources.GetInt(14))
        Me.EnableCheckBox.Name = "CHK_enable"
        Me.EnableCheckBox.Size = New System.Drawing.Size(BinaryResources.GetInt(446), BinaryResources.GetInt(28))
        Me.EnableCheckBox.TabIndex = BinaryResources.GetInt(16)
        Me.EnableCheckBox.Text = "Enable Section (triangulate && visualize)"
        Me.EnableCheckBox.UseVisualStyleBackColor = True
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Dock = CType(BinaryResources.GetInt(3), System.Windows.Forms.DockStyle)
        Me.ButtonGroup.Location = New System.Drawing.Point(0, BinaryResources.GetInt(300))
        Me.ButtonGroup.Name = "GroupBox2"
        Me.ButtonGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1199), BinaryResources.GetInt(258))
        Me.ButtonGroup.TabIndex = BinaryResources.GetInt(2)
        Me.ButtonGroup.TabStop = False
        '
        'FRM_cutsectionProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(1199), BinaryResources.GetInt(811))
        Me.Controls.Add(Me.EnableGroup)
        Me.Controls.Add(Me.ButtonGroup)
        Me.FormBorderStyle = CType(BinaryResources.GetInt(2), System.Windows.Forms.FormBorderStyle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_cutsectionProperties"
        Me.ShowIcon = False
        Me.Text = "Section Properties"
        Me.EnableGroup.ResumeLayout(False)
        Me.EnableGroup.PerformLayout()
        Me.PlaneGroup.ResumeLayout(False)
        Me.PlaneGroup.PerformLayout()
        Me.ButtonGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OkButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents EnableGroup As GroupBox
    Friend WithEvents PlaneGroup As GroupBox
    Friend WithEvents TitleLabel As Label
    Friend WithEvents RadioPlaneType3 As RadioButton
    Friend WithEvents RadioPlaneType1 As RadioButton
    Friend WithEvents RadioPlaneType0 As RadioButton
    Friend WithEvents UnitLabel As Label
    Friend WithEvents ValueTextBox As TextBox
    Friend WithEvents EnableCheckBox As CheckBox
    Friend WithEvents ButtonGroup As GroupBox
End Class
