<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_RadiusAnalysis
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
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.UpperRightLabel = New Elegant.Ui.Label()
        Me.LowerRightLabel = New Elegant.Ui.Label()
        Me.CantTextBox = New System.Windows.Forms.TextBox()
        Me.CantLabel = New Elegant.Ui.Label()
        Me.SuperelevationTextBox = New System.Windows.Forms.TextBox()
        Me.SuperelevationLabel = New Elegant.Ui.Label()
        Me.TopRightLabel = New Elegant.Ui.Label()
        Me.GaugeComboBox = New System.Windows.Forms.ComboBox()
        Me.GaugeTextBox = New System.Windows.Forms.TextBox()
        Me.GaugeLabel = New Elegant.Ui.Label()
        Me.ShapeComboBox = New System.Windows.Forms.ComboBox()
        Me.RightBottomLabel = New Elegant.Ui.Label()
        Me.RightTopLabel = New Elegant.Ui.Label()
        Me.RadiusTextBox = New System.Windows.Forms.TextBox()
        Me.LeftBottomLabel = New Elegant.Ui.Label()
        Me.LeftMiddleLabel = New Elegant.Ui.Label()
        Me.SpeedTextBox = New System.Windows.Forms.TextBox()
        Me.UserDefinedCheckBox = New Elegant.Ui.CheckBox()
        Me.SecondaryGroup = New System.Windows.Forms.GroupBox()
        Me.SecondaryTextBox = New System.Windows.Forms.TextBox()
        Me.SecondaryLabel = New Elegant.Ui.Label()
        Me.ButtonPanel.SuspendLayout()
        Me.MainGroup.SuspendLayout()
        Me.SecondaryGroup.SuspendLayout()
        Me.SuspendLayout
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.BTNOk)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.BTNCancel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 327)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(1570, 79)
        Me.ButtonPanel.TabIndex = 1088
        '
        'BTNOk
        '
        Me.BTNOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNOk.Id = Nothing
        Me.BTNOk.Location = New System.Drawing.Point(3149, 0)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(379, 79)
        Me.BTNOk.TabIndex = 332
        Me.BTNOk.Text = "Ok"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(406, 0)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(66, 79)
        Me.SpacerPanel.TabIndex = 333
        '
        'BTNCancel
        '
        Me.BTNCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTNCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNCancel.Id = Nothing
        Me.BTNCancel.Location = New System.Drawing.Point(3903, 0)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(379, 79)
        Me.BTNCancel.TabIndex = 312
        Me.BTNCancel.Text = "Cancel"
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.UpperRightLabel)
        Me.MainGroup.Controls.Add(Me.LowerRightLabel)
        Me.MainGroup.Controls.Add(Me.CantTextBox)
        Me.MainGroup.Controls.Add(Me.CantLabel)
        Me.MainGroup.Controls.Add(Me.SuperelevationTextBox)
        Me.MainGroup.Controls.Add(Me.SuperelevationLabel)
        Me.MainGroup.Controls.Add(Me.TopRightLabel)
        Me.MainGroup.Controls.Add(Me.GaugeComboBox)
        Me.MainGroup.Controls.Add(Me.GaugeTextBox)
        Me.MainGroup.Controls.Add(Me.GaugeLabel)
        Me.MainGroup.Controls.Add(Me.ShapeComboBox)
        Me.MainGroup.Controls.Add(Me.RightBottomLabel)
        Me.MainGroup.Controls.Add(Me.RightTopLabel)
        Me.MainGroup.Controls.Add(Me.RadiusTextBox)
        Me.MainGroup.Controls.Add(Me.LeftBottomLabel)
        Me.MainGroup.Controls.Add(Me.LeftMiddleLabel)
        Me.MainGroup.Controls.Add(Me.SpeedTextBox)
        Me.MainGroup.Controls.Add(Me.UserDefinedCheckBox)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "MainGroup"
        Me.MainGroup.Size = New System.Drawing.Size(1570, 445)
        Me.MainGroup.TabIndex = 843
        Me.MainGroup.TabStop = False
        Me.MainGroup.Text = "input data"
        '
        'UpperRightLabel
        '
        Me.UpperRightLabel.Location = New System.Drawing.Point(2269, 829)
        Me.UpperRightLabel.Name = "UpperRightLabel"
        Me.UpperRightLabel.Size = New System.Drawing.Size(256, 28)
        Me.UpperRightLabel.TabIndex = 35
        Me.UpperRightLabel.Text = "kN"
        '
        'LowerRightLabel
        '
        Me.LowerRightLabel.Location = New System.Drawing.Point(2269, 843)
        Me.LowerRightLabel.Name = "LowerRightLabel"
        Me.LowerRightLabel.Size = New System.Drawing.Size(256, 28)
        Me.LowerRightLabel.TabIndex = 289
        Me.LowerRightLabel.Text = "kN"
        '
        'CantTextBox
        '
        Me.CantTextBox.Enabled = False
        Me.CantTextBox.Location = New System.Drawing.Point(805, 468)
        Me.CantTextBox.Name = "CantTextBox"
        Me.CantTextBox.Size = New System.Drawing.Size(892, 42)
        Me.CantTextBox.TabIndex = 908
        Me.CantTextBox.Text = "16000"
        '
        'CantLabel
        '
        Me.CantLabel.Location = New System.Drawing.Point(2147, 829)
        Me.CantLabel.Name = "CantLabel"
        Me.CantLabel.Size = New System.Drawing.Size(1086, 24)
        Me.CantLabel.TabIndex = 897
        Me.CantLabel.Text = "Euro dead loading"
        '
        'SuperelevationTextBox
        '
        Me.SuperelevationTextBox.Enabled = False
        Me.SuperelevationTextBox.Location = New System.Drawing.Point(805, 1089)
        Me.SuperelevationTextBox.Name = "SuperelevationTextBox"
        Me.SuperelevationTextBox.Size = New System.Drawing.Size(892, 42)
        Me.SuperelevationTextBox.TabIndex = 892
        Me.SuperelevationTextBox.Text = "85"
        '
        'SuperelevationLabel
        '
        Me.SuperelevationLabel.Location = New System.Drawing.Point(2147, 843)
        Me.SuperelevationLabel.Name = "SuperelevationLabel"
        Me.SuperelevationLabel.Size = New System.Drawing.Size(897, 24)
        Me.SuperelevationLabel.TabIndex = 1082
        Me.SuperelevationLabel.Text = "Train Moment				"
        '
        'TopRightLabel
        '
        Me.TopRightLabel.Location = New System.Drawing.Point(2269, 292)
        Me.TopRightLabel.Name = "TopRightLabel"
        Me.TopRightLabel.Size = New System.Drawing.Size(256, 28)
        Me.TopRightLabel.TabIndex = 403
        Me.TopRightLabel.Text = "kN"
        '
        'GaugeComboBox
        '
        Me.GaugeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GaugeComboBox.FormattingEnabled = True
        Me.GaugeComboBox.Items.AddRange(New Object() {"440", "550", "554", "885", "1765"})
        Me.GaugeComboBox.Location = New System.Drawing.Point(805, 286)
        Me.GaugeComboBox.Name = "GaugeComboBox"
        Me.GaugeComboBox.Size = New System.Drawing.Size(892, 67)
        Me.GaugeComboBox.TabIndex = 871
        '
        'GaugeTextBox
        '
        Me.GaugeTextBox.Enabled = False
        Me.GaugeTextBox.Location = New System.Drawing.Point(3904, 291)
        Me.GaugeTextBox.Name = "GaugeTextBox"
        Me.GaugeTextBox.Size = New System.Drawing.Size(342, 42)
        Me.GaugeTextBox.TabIndex = 310
        Me.GaugeTextBox.Text = "1000"
        '
        'GaugeLabel
        '
        Me.GaugeLabel.Location = New System.Drawing.Point(2147, 292)
        Me.GaugeLabel.Name = "GaugeLabel"
        Me.GaugeLabel.Size = New System.Drawing.Size(897, 24)
        Me.GaugeLabel.TabIndex = 874
        Me.GaugeLabel.Text = "Csimpont csúcs sebessége				"
        '
        'ShapeComboBox
        '
        Me.ShapeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ShapeComboBox.FormattingEnabled = True
        Me.ShapeComboBox.Items.AddRange(New Object() {"Circular", "Quadrangle"})
        Me.ShapeComboBox.Location = New System.Drawing.Point(284, 75)
        Me.ShapeComboBox.Name = "ShapeComboBox"
        Me.ShapeComboBox.Size = New System.Drawing.Size(431, 67)
        Me.ShapeComboBox.TabIndex = 45
        '
        'RightBottomLabel
        '
        Me.RightBottomLabel.Location = New System.Drawing.Point(1548, 843)
        Me.RightBottomLabel.Name = "RightBottomLabel"
        Me.RightBottomLabel.Size = New System.Drawing.Size(77, 24)
        Me.RightBottomLabel.TabIndex = 843
        Me.RightBottomLabel.Text = "MN"
        '
        'RightTopLabel
        '
        Me.RightTopLabel.Location = New System.Drawing.Point(1548, 292)
        Me.RightTopLabel.Name = "RightTopLabel"
        Me.RightTopLabel.Size = New System.Drawing.Size(306, 24)
        Me.RightTopLabel.TabIndex = 1087
        Me.RightTopLabel.Text = "m/sec"
        '
        'RadiusTextBox
        '
        Me.RadiusTextBox.Enabled = False
        Me.RadiusTextBox.Location = New System.Drawing.Point(284, 1089)
        Me.RadiusTextBox.Name = "RadiusTextBox"
        Me.RadiusTextBox.Size = New System.Drawing.Size(32, 42)
        Me.RadiusTextBox.TabIndex = 1089
        Me.RadiusTextBox.Text = "9.81"
        '
        'LeftBottomLabel
        '
        Me.LeftBottomLabel.Location = New System.Drawing.Point(70, 843)
        Me.LeftBottomLabel.Name = "LeftBottomLabel"
        Me.LeftBottomLabel.Size = New System.Drawing.Size(908, 24)
        Me.LeftBottomLabel.TabIndex = 448
        Me.LeftBottomLabel.Text = "adósság törlesztése"
        '
        'LeftMiddleLabel
        '
        Me.LeftMiddleLabel.Location = New System.Drawing.Point(260, 321)
        Me.LeftMiddleLabel.Name = "LeftMiddleLabel"
        Me.LeftMiddleLabel.Size = New System.Drawing.Size(359, 24)
        Me.LeftMiddleLabel.TabIndex = 362
        Me.LeftMiddleLabel.Text = "m/mm"
        '
        'SpeedTextBox
        '
        Me.SpeedTextBox.Enabled = False
        Me.SpeedTextBox.Location = New System.Drawing.Point(284, 286)
        Me.SpeedTextBox.Name = "SpeedTextBox"
        Me.SpeedTextBox.Size = New System.Drawing.Size(32, 42)
        Me.SpeedTextBox.TabIndex = 830
        Me.SpeedTextBox.Text = "160"
        '
        'UserDefinedCheckBox
        '
        Me.UserDefinedCheckBox.Id = Nothing
        Me.UserDefinedCheckBox.Location = New System.Drawing.Point(70, 73)
        Me.UserDefinedCheckBox.Name = "UserDefinedCheckBox"
        Me.UserDefinedCheckBox.Size = New System.Drawing.Size(403, 70)
        Me.UserDefinedCheckBox.TabIndex = 305
        Me.UserDefinedCheckBox.Text = "440"
        '
        'SecondaryGroup
        '
        Me.SecondaryGroup.Controls.Add(Me.SecondaryTextBox)
        Me.SecondaryGroup.Controls.Add(Me.SecondaryLabel)
        Me.SecondaryGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondaryGroup.Location = New System.Drawing.Point(0, 445)
        Me.SecondaryGroup.Name = "SecondaryGroup"
        Me.SecondaryGroup.Size = New System.Drawing.Size(1570, 405)
        Me.SecondaryGroup.TabIndex = 374
        Me.SecondaryGroup.TabStop = False
        Me.SecondaryGroup.Text = "Tag"
        '
        'SecondaryTextBox
        '
        Me.SecondaryTextBox.Enabled = False
        Me.SecondaryTextBox.Location = New System.Drawing.Point(1517, 257)
        Me.SecondaryTextBox.Name = "SecondaryTextBox"
        Me.SecondaryTextBox.Size = New System.Drawing.Size(62, 42)
        Me.SecondaryTextBox.TabIndex = 374
        '
        'SecondaryLabel
        '
        Me.SecondaryLabel.Location = New System.Drawing.Point(20, 172)
        Me.SecondaryLabel.Name = "SecondaryLabel"
        Me.SecondaryLabel.Size = New System.Drawing.Size(289, 24)
        Me.SecondaryLabel.TabIndex = 374
        Me.SecondaryLabel.Text = "Tag"
        '
        'FRM_RadiusAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1570, 1549)
        Me.Controls.Add(Me.SecondaryGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.MainGroup)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_RadiusAnalysis"
        Me.ShowIcon = False
        Me.ButtonPanel.ResumeLayout(False)
        Me.MainGroup.ResumeLayout(False)
        Me.MainGroup.PerformLayout
        Me.SecondaryGroup.ResumeLayout(False)
        Me.SecondaryGroup.PerformLayout
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonPanel As Panel
    Private WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Panel
    Private WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents UserDefinedCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents RightBottomLabel As Elegant.Ui.Label
    Friend WithEvents RightTopLabel As Elegant.Ui.Label
    Friend WithEvents RadiusTextBox As TextBox
    Friend WithEvents LeftBottomLabel As Elegant.Ui.Label
    Friend WithEvents LeftMiddleLabel As Elegant.Ui.Label
    Friend WithEvents SpeedTextBox As TextBox
    Friend WithEvents SecondaryGroup As GroupBox
    Friend WithEvents SecondaryLabel As Elegant.Ui.Label
    Friend WithEvents SecondaryTextBox As TextBox
    Friend WithEvents ShapeComboBox As ComboBox
    Friend WithEvents GaugeComboBox As ComboBox
    Friend WithEvents GaugeTextBox As TextBox
    Friend WithEvents GaugeLabel As Elegant.Ui.Label
    Friend WithEvents TopRightLabel As Elegant.Ui.Label
    Friend WithEvents UpperRightLabel As Elegant.Ui.Label
    Friend WithEvents LowerRightLabel As Elegant.Ui.Label
    Friend WithEvents CantTextBox As TextBox
    Friend WithEvents CantLabel As Elegant.Ui.Label
    Friend WithEvents SuperelevationTextBox As TextBox
    Friend WithEvents SuperelevationLabel As Elegant.Ui.Label
End Class
