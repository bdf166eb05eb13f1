<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MODIFY_GraphSeries
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MODIFY_GraphSeries))
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.SizeGroup = New System.Windows.Forms.GroupBox
        Me.ShowLineCheck = New System.Windows.Forms.CheckBox
        Me.ShowMarkCheck = New System.Windows.Forms.CheckBox
        Me.MarkGroup = New System.Windows.Forms.GroupBox
        Me.MarkBackColorButton = New System.Windows.Forms.Button
        Me.NoBackColorCheck = New System.Windows.Forms.CheckBox
        Me.MarkForeColorButton = New System.Windows.Forms.Button
        Me.MarkShapeGroup = New System.Windows.Forms.GroupBox
        Me.MarkNoneRadio = New System.Windows.Forms.RadioButton
        Me.MarkCrossRadio = New System.Windows.Forms.RadioButton
        Me.MarkDiamondRadio = New System.Windows.Forms.RadioButton
        Me.MarkTriangleRadio = New System.Windows.Forms.RadioButton
        Me.MarkSquareRadio = New System.Windows.Forms.RadioButton
        Me.MarkCircleRadio = New System.Windows.Forms.RadioButton
        Me.MarkLabel = New System.Windows.Forms.Label
        Me.MarkSizeCombo = New System.Windows.Forms.ComboBox
        Me.LineGroup = New System.Windows.Forms.GroupBox
        Me.LineCustomRadio = New System.Windows.Forms.RadioButton
        Me.LineNoneRadio = New System.Windows.Forms.RadioButton
        Me.LineColorButton = New System.Windows.Forms.Button
        Me.LineVisibleCheck = New System.Windows.Forms.CheckBox
        Me.ListLabel = New System.Windows.Forms.Label
        Me.LineTypeCombo = New System.Windows.Forms.ComboBox
        Me.LineTypeLabel = New System.Windows.Forms.Label
        Me.LineList = New System.Windows.Forms.ListBox
        Me.IconList = New System.Windows.Forms.ImageList(Me.components)
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.InputErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.OptionsGroup.SuspendLayout()
        Me.SizeGroup.SuspendLayout()
        Me.MarkGroup.SuspendLayout()
        Me.MarkShapeGroup.SuspendLayout()
        Me.LineGroup.SuspendLayout()
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.SizeGroup)
        Me.OptionsGroup.Controls.Add(Me.MarkGroup)
        Me.OptionsGroup.Controls.Add(Me.LineGroup)
        Me.OptionsGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 0)
        Me.OptionsGroup.Name = "GroupBox9"
        Me.OptionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(880), BinaryResources.GetInt(794))
        Me.OptionsGroup.TabIndex = 0
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "乱码字符"
        '
        'SizeGroup
        '
        Me.SizeGroup.Controls.Add(Me.ShowLineCheck)
        Me.SizeGroup.Controls.Add(Me.ShowMarkCheck)
        Me.SizeGroup.Location = New System.Drawing.Point(8, BinaryResources.GetInt(1374))
        Me.SizeGroup.Name = "GroupBox1"
        Me.SizeGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1374), BinaryResources.GetInt(390))
        Me.SizeGroup.TabIndex = 2
        Me.SizeGroup.TabStop = False
        Me.SizeGroup.Text = "乱码字符"
        '
        'ShowLineCheck
        '
        Me.ShowLineCheck.Location = New System.Drawing.Point(8, BinaryResources.GetInt(77))
        Me.ShowLineCheck.Name = "chk_show_legend"
        Me.ShowLineCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(403), BinaryResources.GetInt(27))
        Me.ShowLineCheck.TabIndex = 1
        Me.ShowLineCheck.Text = "乱码字符"
        '
        'ShowMarkCheck
        '
        Me.ShowMarkCheck.Location = New System.Drawing.Point(8, BinaryResources.GetInt(27))
        Me.ShowMarkCheck.Name = "chk_plot_number_values"
        Me.ShowMarkCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(403), BinaryResources.GetInt(27))
        Me.ShowMarkCheck.TabIndex = 0
        Me.ShowMarkCheck.Text = "乱码字符"
        '
        'MarkGroup
        '
        Me.MarkGroup.Controls.Add(Me.MarkBackColorButton)
        Me.MarkGroup.Controls.Add(Me.NoBackColorCheck)
        Me.MarkGroup.Controls.Add(Me.MarkForeColorButton)
        Me.MarkGroup.Controls.Add(Me.MarkShapeGroup)
        Me.MarkGroup.Controls.Add(Me.MarkLabel)
        Me.MarkGroup.Controls.Add(Me.MarkSizeCombo)
        Me.MarkGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(41), BinaryResources.GetInt(27))
        Me.MarkGroup.Name = "GroupBox6"
        Me.MarkGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(41), BinaryResources.GetInt(450))
        Me.MarkGroup.TabIndex = 1
        Me.MarkGroup.TabStop = False
        Me.MarkGroup.Text = "乱码字符"
        '
        'MarkBackColorButton
        '
        Me.MarkBackColorButton.Location = New System.Drawing.Point(8, BinaryResources.GetInt(843))
        Me.MarkBackColorButton.Name = "BTN_MarkBackColor"
        Me.MarkBackColorButton.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(70))
        Me.MarkBackColorButton.TabIndex = 8
        Me.MarkBackColorButton.Text = "乱码字符"
        '
        'NoBackColorCheck
        '
        Me.NoBackColorCheck.Location = New System.Drawing.Point(8, BinaryResources.GetInt(882))
        Me.NoBackColorCheck.Name = "CHK_NoBackColor"
        Me.NoBackColorCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(77))
        Me.NoBackColorCheck.TabIndex = 7
        Me.NoBackColorCheck.Text = "乱码"
        '
        'MarkForeColorButton
        '
        Me.MarkForeColorButton.Location = New System.Drawing.Point(8, BinaryResources.GetInt(291))
        Me.MarkForeColorButton.Name = "BTN_MarkForeColor"
        Me.MarkForeColorButton.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(70))
        Me.MarkForeColorButton.TabIndex = 6
        Me.MarkForeColorButton.Text = "乱码字符"
        '
        'MarkShapeGroup
        '
        Me.MarkShapeGroup.Controls.Add(Me.MarkNoneRadio)
        Me.MarkShapeGroup.Controls.Add(Me.MarkCrossRadio)
        Me.MarkShapeGroup.Controls.Add(Me.MarkDiamondRadio)
        Me.MarkShapeGroup.Controls.Add(Me.MarkTriangleRadio)
        Me.MarkShapeGroup.Controls.Add(Me.MarkSquareRadio)
        Me.MarkShapeGroup.Controls.Add(Me.MarkCircleRadio)
        Me.MarkShapeGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(843), BinaryResources.GetInt(27))
        Me.MarkShapeGroup.Name = "GroupBox8"
        Me.MarkShapeGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(843), BinaryResources.GetInt(358))
        Me.MarkShapeGroup.TabIndex = 5
        Me.MarkShapeGroup.TabStop = False
        Me.MarkShapeGroup.Text = "乱码字符"
        '
        'MarkNoneRadio
        '
        Me.MarkNoneRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(843))
        Me.MarkNoneRadio.Name = "RBN_BLACK"
        Me.MarkNoneRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(291), BinaryResources.GetInt(27))
        Me.MarkNoneRadio.TabIndex = 5
        Me.MarkNoneRadio.Text = "乱码字符"
        '
        'MarkCrossRadio
        '
        Me.MarkCrossRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(174))
        Me.MarkCrossRadio.Name = "RBN_DKYELLOW"
        Me.MarkCrossRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(331), BinaryResources.GetInt(27))
        Me.MarkCrossRadio.TabIndex = 4
        Me.MarkCrossRadio.Text = "乱码字符"
        '
        'MarkDiamondRadio
        '
        Me.MarkDiamondRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(364))
        Me.MarkDiamondRadio.Name = "RBN_GREEN"
        Me.MarkDiamondRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(390), BinaryResources.GetInt(27))
        Me.MarkDiamondRadio.TabIndex = 3
        Me.MarkDiamondRadio.Text = "乱码字符"
        '
        'MarkTriangleRadio
        '
        Me.MarkTriangleRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(291))
        Me.MarkTriangleRadio.Name = "RBN_PURPLE"
        Me.MarkTriangleRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(27))
        Me.MarkTriangleRadio.TabIndex = 2
        Me.MarkTriangleRadio.Text = "乱码字符"
        '
        'MarkSquareRadio
        '
        Me.MarkSquareRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(77))
        Me.MarkSquareRadio.Name = "RBN_BROWN"
        Me.MarkSquareRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(331), BinaryResources.GetInt(27))
        Me.MarkSquareRadio.TabIndex = 1
        Me.MarkSquareRadio.Text = "乱码字符"
        '
        'MarkCircleRadio
        '
        Me.MarkCircleRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(27))
        Me.MarkCircleRadio.Name = "RBN_ORANGE"
        Me.MarkCircleRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(291), BinaryResources.GetInt(27))
        Me.MarkCircleRadio.TabIndex = 0
        Me.MarkCircleRadio.Text = "乱码字符"
        '
        'MarkLabel
        '
        Me.MarkLabel.Location = New System.Drawing.Point(8, BinaryResources.GetInt(27))
        Me.MarkLabel.Name = "Label5"
        Me.MarkLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(331), BinaryResources.GetInt(27))
        Me.MarkLabel.TabIndex = 4
        Me.MarkLabel.Text = "乱码字符"
        '
        'MarkSizeCombo
        '
        Me.MarkSizeCombo.Items.AddRange(New Object() {"实线", "乱码", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符"})
        Me.MarkSizeCombo.Location = New System.Drawing.Point(8, BinaryResources.GetInt(77))
        Me.MarkSizeCombo.Name = "CBX_MarkSize"
        Me.MarkSizeCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(67))
        Me.MarkSizeCombo.TabIndex = 3
        Me.MarkSizeCombo.Text = "实线"
        '
        'LineGroup
        '
        Me.LineGroup.Controls.Add(Me.LineCustomRadio)
        Me.LineGroup.Controls.Add(Me.LineNoneRadio)
        Me.LineGroup.Controls.Add(Me.LineColorButton)
        Me.LineGroup.Controls.Add(Me.LineVisibleCheck)
        Me.LineGroup.Controls.Add(Me.ListLabel)
        Me.LineGroup.Controls.Add(Me.LineTypeCombo)
        Me.LineGroup.Controls.Add(Me.LineTypeLabel)
        Me.LineGroup.Controls.Add(Me.LineList)
        Me.LineGroup.Location = New System.Drawing.Point(8, BinaryResources.GetInt(27))
        Me.LineGroup.Name = "GroupBox15"
        Me.LineGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1374), BinaryResources.GetInt(450))
        Me.LineGroup.TabIndex = 0
        Me.LineGroup.TabStop = False
        Me.LineGroup.Text = "线条设置"
        '
        'LineCustomRadio
        '
        Me.LineCustomRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(32))
        Me.LineCustomRadio.Name = "RBT_Color"
        Me.LineCustomRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(291), BinaryResources.GetInt(27))
        Me.LineCustomRadio.TabIndex = 7
        Me.LineCustomRadio.Text = "自定义线条色"
        '
        'LineNoneRadio
        '
        Me.LineNoneRadio.Checked = True
        Me.LineNoneRadio.Location = New System.Drawing.Point(8, BinaryResources.GetInt(34))
        Me.LineNoneRadio.Name = "RBT_NoColor"
        Me.LineNoneRadio.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(27))
        Me.LineNoneRadio.TabIndex = 6
        Me.LineNoneRadio.TabStop = True
        Me.LineNoneRadio.Text = "无色（填充满时使用）"
        '
        'LineColorButton
        '
        Me.LineColorButton.Location = New System.Drawing.Point(8, BinaryResources.GetInt(364))
        Me.LineColorButton.Name = "BTN_LineColor"
        Me.LineColorButton.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(70))
        Me.LineColorButton.TabIndex = 5
        Me.LineColorButton.Text = "乱码字符"
        '
        'LineVisibleCheck
        '
        Me.LineVisibleCheck.Location = New System.Drawing.Point(8, BinaryResources.GetInt(390))
        Me.LineVisibleCheck.Name = "CHK_Marker"
        Me.LineVisibleCheck.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(70))
        Me.LineVisibleCheck.TabIndex = 4
        Me.LineVisibleCheck.Text = "乱码字符"
        '
        'ListLabel
        '
        Me.ListLabel.Location = New System.Drawing.Point(BinaryResources.GetInt(843), BinaryResources.GetInt(27))
        Me.ListLabel.Name = "Label2"
        Me.ListLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(27))
        Me.ListLabel.TabIndex = 3
        Me.ListLabel.Text = "标记尺寸:"
        '
        'LineTypeCombo
        '
        Me.LineTypeCombo.Items.AddRange(New Object() {"实线", "乱码", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符", "乱码字符"})
        Me.LineTypeCombo.Location = New System.Drawing.Point(8, BinaryResources.GetInt(77))
        Me.LineTypeCombo.Name = "LineT"
        Me.LineTypeCombo.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(67))
        Me.LineTypeCombo.TabIndex = 2
        Me.LineTypeCombo.Text = "实线"
        '
        'LineTypeLabel
        '
        Me.LineTypeLabel.Location = New System.Drawing.Point(8, BinaryResources.GetInt(27))
        Me.LineTypeLabel.Name = "Label1"
        Me.LineTypeLabel.Size = New System.Drawing.Size(BinaryResources.GetInt(390), BinaryResources.GetInt(27))
        Me.LineTypeLabel.TabIndex = 0
        Me.LineTypeLabel.Text = "数据线的样式:"
        '
        'LineList
        '
        Me.LineList.Items.AddRange(New Object() {"乱码", "虚线", "虚点线", "圆点虚线", "乱码"})
        Me.LineList.Location = New System.Drawing.Point(BinaryResources.GetInt(843), BinaryResources.GetInt(77))
        Me.LineList.Name = "LIST_Dash"
        Me.LineList.Size = New System.Drawing.Size(BinaryResources.GetInt(364), BinaryResources.GetInt(312))
        Me.LineList.TabIndex = 0
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, "")
        Me.IconList.Images.SetKeyName(1, "")
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(1081), BinaryResources.GetInt(1084))
        Me.CancelButton.Name = "BTNcancel"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(174), BinaryResources.GetInt(70))
        Me.CancelButton.TabIndex = BinaryResources.GetInt(22)
        Me.CancelButton.Text = "乱码字符"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(386), BinaryResources.GetInt(1084))
        Me.OkButton.Name = "BTNok"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(390), BinaryResources.GetInt(70))
        Me.OkButton.TabIndex = 10
        Me.OkButton.Text = "乱码字符"
        '
        'InputErrorProvider
        '
        Me.InputErrorProvider.ContainerControl = Me
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'MODIFY_GraphSeries
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, BinaryResources.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(2224), BinaryResources.GetInt(889))
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.OptionsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MODIFY_GraphSeries"
        Me.ShowInTaskbar = False
        Me.Text = "修改数据序列"
        Me.OptionsGroup.ResumeLayout(False)
        Me.SizeGroup.ResumeLayout(False)
        Me.MarkGroup.ResumeLayout(False)
        Me.MarkShapeGroup.ResumeLayout(False)
        Me.LineGroup.ResumeLayout(False)
        CType(Me.InputErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents LineGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LineTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ListLabel As System.Windows.Forms.Label
    Friend WithEvents LineList As System.Windows.Forms.ListBox
    Friend WithEvents LineTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LineColorButton As System.Windows.Forms.Button
    Friend WithEvents LineNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LineCustomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MarkLabel As System.Windows.Forms.Label
    Friend WithEvents MarkShapeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MarkCircleRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkSquareRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkTriangleRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkDiamondRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkCrossRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MarkNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LineVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MarkSizeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MarkForeColorButton As System.Windows.Forms.Button
    Friend WithEvents NoBackColorCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MarkBackColorButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SizeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ShowLineCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ShowMarkCheck As System.Windows.Forms.CheckBox
    Friend WithEvents InputErrorProvider As System.Windows.Forms.ErrorProvider
End Class
