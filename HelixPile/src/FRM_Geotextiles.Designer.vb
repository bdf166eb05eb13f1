<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_Geotextiles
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
        Me.components = New System.ComponentModel.Container()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GeoTextilePage = New System.Windows.Forms.TabPage()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.WeightUnitLabel = New System.Windows.Forms.Label()
        Me.JTextBox = New System.Windows.Forms.TextBox()
        Me.JLabel = New Elegant.Ui.Label()
        Me.LengthUnitLabel = New System.Windows.Forms.Label()
        Me.WidthUnitLabel = New System.Windows.Forms.Label()
        Me.AreaUnitLabel = New System.Windows.Forms.Label()
        Me.TtsTextBox = New System.Windows.Forms.TextBox()
        Me.LtsTextBox = New System.Windows.Forms.TextBox()
        Me.LtsLabel = New Elegant.Ui.Label()
        Me.TtsLabel = New Elegant.Ui.Label()
        Me.LowerUnitLabel = New System.Windows.Forms.Label()
        Me.CreepTextBox = New System.Windows.Forms.TextBox()
        Me.CreepLabel = New Elegant.Ui.Label()
        Me.StrainTextBox = New System.Windows.Forms.TextBox()
        Me.StrainLabel = New Elegant.Ui.Label()
        Me.PolymerTextBox = New System.Windows.Forms.TextBox()
        Me.PolymerLabel = New Elegant.Ui.Label()
        Me.UnitSystemLabel = New System.Windows.Forms.Label()
        Me.UweightTextBox = New System.Windows.Forms.TextBox()
        Me.UweightLabel = New Elegant.Ui.Label()
        Me.UnitLabelLeft = New System.Windows.Forms.Label()
        Me.UnitLabelTop = New System.Windows.Forms.Label()
        Me.LwTextBox = New System.Windows.Forms.TextBox()
        Me.LlTextBox = New System.Windows.Forms.TextBox()
        Me.LlLabel = New Elegant.Ui.Label()
        Me.LwLabel = New Elegant.Ui.Label()
        Me.NameGroup = New System.Windows.Forms.GroupBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox()
        Me.ImportButton = New Elegant.Ui.Button()
        Me.NewButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.TiebackList = New System.Windows.Forms.ListBox()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GeoTextilePage.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.NameGroup.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.MainTabs)
        Me.MainPanel.Controls.Add(Me.ButtonsGroup)
        Me.MainPanel.Location = New System.Drawing.Point(0, 1)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(1078, 809)
        Me.MainPanel.TabIndex = 304
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeoTextilePage)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Right
        Me.MainTabs.Location = New System.Drawing.Point(377, 0)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(1079, 809)
        Me.MainTabs.TabIndex = 3
        '
        'GeoTextilePage
        '
        Me.GeoTextilePage.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GeoTextilePage.Controls.Add(Me.DetailsGroup)
        Me.GeoTextilePage.Controls.Add(Me.NameGroup)
        Me.GeoTextilePage.Location = New System.Drawing.Point(15, 68)
        Me.GeoTextilePage.Name = "GeoTextilePage"
        Me.GeoTextilePage.Padding = New System.Windows.Forms.Padding(3)
        Me.GeoTextilePage.Size = New System.Drawing.Size(1080, 1081)
        Me.GeoTextilePage.TabIndex = 0
        Me.GeoTextilePage.Text = "Geotextiles"
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.WeightUnitLabel)
        Me.DetailsGroup.Controls.Add(Me.JTextBox)
        Me.DetailsGroup.Controls.Add(Me.JLabel)
        Me.DetailsGroup.Controls.Add(Me.LengthUnitLabel)
        Me.DetailsGroup.Controls.Add(Me.WidthUnitLabel)
        Me.DetailsGroup.Controls.Add(Me.AreaUnitLabel)
        Me.DetailsGroup.Controls.Add(Me.TtsTextBox)
        Me.DetailsGroup.Controls.Add(Me.LtsTextBox)
        Me.DetailsGroup.Controls.Add(Me.LtsLabel)
        Me.DetailsGroup.Controls.Add(Me.TtsLabel)
        Me.DetailsGroup.Controls.Add(Me.LowerUnitLabel)
        Me.DetailsGroup.Controls.Add(Me.CreepTextBox)
        Me.DetailsGroup.Controls.Add(Me.CreepLabel)
        Me.DetailsGroup.Controls.Add(Me.StrainTextBox)
        Me.DetailsGroup.Controls.Add(Me.StrainLabel)
        Me.DetailsGroup.Controls.Add(Me.PolymerTextBox)
        Me.DetailsGroup.Controls.Add(Me.PolymerLabel)
        Me.DetailsGroup.Controls.Add(Me.UnitSystemLabel)
        Me.DetailsGroup.Controls.Add(Me.UweightTextBox)
        Me.DetailsGroup.Controls.Add(Me.UweightLabel)
        Me.DetailsGroup.Controls.Add(Me.UnitLabelLeft)
        Me.DetailsGroup.Controls.Add(Me.UnitLabelTop)
        Me.DetailsGroup.Controls.Add(Me.LwTextBox)
        Me.DetailsGroup.Controls.Add(Me.LlTextBox)
        Me.DetailsGroup.Controls.Add(Me.LlLabel)
        Me.DetailsGroup.Controls.Add(Me.LwLabel)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.DetailsGroup.Location = New System.Drawing.Point(3, 174)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(429, 426)
        Me.DetailsGroup.TabIndex = 294
        Me.DetailsGroup.TabStop = False
        Me.DetailsGroup.Text = "Properties"
        '
        'WeightUnitLabel
        '
        Me.WeightUnitLabel.Location = New System.Drawing.Point(382, 443)
        Me.WeightUnitLabel.Name = "WeightUnitLabel"
        Me.WeightUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.WeightUnitLabel.TabIndex = 1082
        Me.WeightUnitLabel.Text = "m"
        '
        'JTextBox
        '
        Me.JTextBox.Location = New System.Drawing.Point(1083, 1084)
        Me.JTextBox.Name = "JTextBox"
        Me.JTextBox.Size = New System.Drawing.Size(294, 42)
        Me.JTextBox.TabIndex = 403
        '
        'JLabel
        '
        Me.JLabel.Location = New System.Drawing.Point(334, 443)
        Me.JLabel.Name = "JLabel"
        Me.JLabel.Size = New System.Drawing.Size(288, 27)
        Me.JLabel.TabIndex = 871
        Me.JLabel.Text = "Stiffness factor"
        Me.JLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'LengthUnitLabel
        '
        Me.LengthUnitLabel.Location = New System.Drawing.Point(382, 1085)
        Me.LengthUnitLabel.Name = "LengthUnitLabel"
        Me.LengthUnitLabel.Size = New System.Drawing.Size(306, 27)
        Me.LengthUnitLabel.TabIndex = 310
        Me.LengthUnitLabel.Text = "kN/m"
        '
        'WidthUnitLabel
        '
        Me.WidthUnitLabel.Location = New System.Drawing.Point(382, 430)
        Me.WidthUnitLabel.Name = "WidthUnitLabel"
        Me.WidthUnitLabel.Size = New System.Drawing.Size(306, 27)
        Me.WidthUnitLabel.TabIndex = 874
        Me.WidthUnitLabel.Text = "kN/m"
        '
        'AreaUnitLabel
        '
        Me.AreaUnitLabel.Location = New System.Drawing.Point(382, 431)
        Me.AreaUnitLabel.Name = "AreaUnitLabel"
        Me.AreaUnitLabel.Size = New System.Drawing.Size(306, 27)
        Me.AreaUnitLabel.TabIndex = 45
        Me.AreaUnitLabel.Text = "kN/m"
        '
        'TtsTextBox
        '
        Me.TtsTextBox.Location = New System.Drawing.Point(1083, 891)
        Me.TtsTextBox.Name = "TtsTextBox"
        Me.TtsTextBox.Size = New System.Drawing.Size(294, 42)
        Me.TtsTextBox.TabIndex = 33
        '
        'LtsTextBox
        '
        Me.LtsTextBox.Location = New System.Drawing.Point(1083, 382)
        Me.LtsTextBox.Name = "LtsTextBox"
        Me.LtsTextBox.Size = New System.Drawing.Size(294, 42)
        Me.LtsTextBox.TabIndex = 461
        '
        'LtsLabel
        '
        Me.LtsLabel.Location = New System.Drawing.Point(174, 326)
        Me.LtsLabel.Name = "LtsLabel"
        Me.LtsLabel.Size = New System.Drawing.Size(1086, 72)
        Me.LtsLabel.TabIndex = 374
        Me.LtsLabel.Text = "Long Term Long Term Tensile Strength"
        Me.LtsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TtsLabel
        '
        Me.TtsLabel.Location = New System.Drawing.Point(262, 846)
        Me.TtsLabel.Name = "TtsLabel"
        Me.TtsLabel.Size = New System.Drawing.Size(1086, 72)
        Me.TtsLabel.TabIndex = 843
        Me.TtsLabel.Text = "Tensile Yield Strength"
        Me.TtsLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'LowerUnitLabel
        '
        Me.LowerUnitLabel.Location = New System.Drawing.Point(382, 882)
        Me.LowerUnitLabel.Name = "LowerUnitLabel"
        Me.LowerUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.LowerUnitLabel.TabIndex = 1087
        Me.LowerUnitLabel.Text = "m"
        '
        'CreepTextBox
        '
        Me.CreepTextBox.Location = New System.Drawing.Point(1083, 343)
        Me.CreepTextBox.Name = "CreepTextBox"
        Me.CreepTextBox.Size = New System.Drawing.Size(294, 42)
        Me.CreepTextBox.TabIndex = 1088
        '
        'CreepLabel
        '
        Me.CreepLabel.Location = New System.Drawing.Point(75, 302)
        Me.CreepLabel.Name = "CreepLabel"
        Me.CreepLabel.Size = New System.Drawing.Size(461, 72)
        Me.CreepLabel.TabIndex = 1089
        Me.CreepLabel.Text = "Creep"
        Me.CreepLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'StrainTextBox
        '
        Me.StrainTextBox.Location = New System.Drawing.Point(1083, 377)
        Me.StrainTextBox.Name = "StrainTextBox"
        Me.StrainTextBox.Size = New System.Drawing.Size(294, 42)
        Me.StrainTextBox.TabIndex = 786
        '
        'StrainLabel
        '
        Me.StrainLabel.Location = New System.Drawing.Point(80, 424)
        Me.StrainLabel.Name = "StrainLabel"
        Me.StrainLabel.Size = New System.Drawing.Size(786, 27)
        Me.StrainLabel.TabIndex = 448
        Me.StrainLabel.Text = "Strain to reach the Yield Tensile Strength (%)"
        Me.StrainLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'PolymerTextBox
        '
        Me.PolymerTextBox.Location = New System.Drawing.Point(1083, 843)
        Me.PolymerTextBox.Name = "PolymerTextBox"
        Me.PolymerTextBox.Size = New System.Drawing.Size(399, 42)
        Me.PolymerTextBox.TabIndex = 362
        '
        'PolymerLabel
        '
        Me.PolymerLabel.Location = New System.Drawing.Point(332, 461)
        Me.PolymerLabel.Name = "PolymerLabel"
        Me.PolymerLabel.Size = New System.Drawing.Size(294, 27)
        Me.PolymerLabel.TabIndex = 830
        Me.PolymerLabel.Text = "Polymer"
        Me.PolymerLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnitSystemLabel
        '
        Me.UnitSystemLabel.Location = New System.Drawing.Point(382, 295)
        Me.UnitSystemLabel.Name = "UnitSystemLabel"
        Me.UnitSystemLabel.Size = New System.Drawing.Size(306, 27)
        Me.UnitSystemLabel.TabIndex = 305
        Me.UnitSystemLabel.Text = "kN/m"
        '
        'UweightTextBox
        '
        Me.UweightTextBox.Location = New System.Drawing.Point(1083, 292)
        Me.UweightTextBox.Name = "UweightTextBox"
        Me.UweightTextBox.Size = New System.Drawing.Size(294, 42)
        Me.UweightTextBox.TabIndex = 359
        '
        'UweightLabel
        '
        Me.UweightLabel.Location = New System.Drawing.Point(175, 334)
        Me.UweightLabel.Name = "UweightLabel"
        Me.UweightLabel.Size = New System.Drawing.Size(1083, 72)
        Me.UweightLabel.TabIndex = 389
        Me.UweightLabel.Text = "Long Term Tensile Strength"
        Me.UweightLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'UnitLabelLeft
        '
        Me.UnitLabelLeft.Location = New System.Drawing.Point(382, 260)
        Me.UnitLabelLeft.Name = "UnitLabelLeft"
        Me.UnitLabelLeft.Size = New System.Drawing.Size(67, 27)
        Me.UnitLabelLeft.TabIndex = 364
        Me.UnitLabelLeft.Text = "mm"
        '
        'UnitLabelTop
        '
        Me.UnitLabelTop.Location = New System.Drawing.Point(382, 68)
        Me.UnitLabelTop.Name = "UnitLabelTop"
        Me.UnitLabelTop.Size = New System.Drawing.Size(70, 27)
        Me.UnitLabelTop.TabIndex = 405
        Me.UnitLabelTop.Text = "mm"
        '
        'LwTextBox
        '
        Me.LwTextBox.Location = New System.Drawing.Point(1083, 172)
        Me.LwTextBox.Name = "LwTextBox"
        Me.LwTextBox.Size = New System.Drawing.Size(294, 42)
        Me.LwTextBox.TabIndex = 1086
        '
        'LlTextBox
        '
        Me.LlTextBox.Location = New System.Drawing.Point(1083, 66)
        Me.LlTextBox.Name = "LlTextBox"
        Me.LlTextBox.Size = New System.Drawing.Size(294, 42)
        Me.LlTextBox.TabIndex = 396
        '
        'LlLabel
        '
        Me.LlLabel.Location = New System.Drawing.Point(892, 259)
        Me.LlLabel.Name = "LlLabel"
        Me.LlLabel.Size = New System.Drawing.Size(67, 27)
        Me.LlLabel.TabIndex = 376
        Me.LlLabel.Text = "Length"
        Me.LlLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'LwLabel
        '
        Me.LwLabel.Location = New System.Drawing.Point(892, 69)
        Me.LwLabel.Name = "LwLabel"
        Me.LwLabel.Size = New System.Drawing.Size(67, 27)
        Me.LwLabel.TabIndex = 379
        Me.LwLabel.Text = "Width"
        Me.LwLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'NameGroup
        '
        Me.NameGroup.Controls.Add(Me.NameTextBox)
        Me.NameGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.NameGroup.Location = New System.Drawing.Point(3, 3)
        Me.NameGroup.Name = "NameGroup"
        Me.NameGroup.Size = New System.Drawing.Size(429, 260)
        Me.NameGroup.TabIndex = 298
        Me.NameGroup.TabStop = False
        Me.NameGroup.Text = "Properties"
        '
        'NameTextBox
        '
        Me.NameTextBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.NameTextBox.Location = New System.Drawing.Point(3, 27)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(1090, 42)
        Me.NameTextBox.TabIndex = 1
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.ImportButton)
        Me.ButtonsGroup.Controls.Add(Me.NewButton)
        Me.ButtonsGroup.Controls.Add(Me.DeleteButton)
        Me.ButtonsGroup.Controls.Add(Me.TiebackList)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonsGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.ButtonsGroup.Location = New System.Drawing.Point(0, 0)
        Me.ButtonsGroup.Name = "ButtonsGroup"
        Me.ButtonsGroup.Size = New System.Drawing.Size(377, 809)
        Me.ButtonsGroup.TabIndex = 3
        Me.ButtonsGroup.TabStop = False
        Me.ButtonsGroup.Text = "Geotextiles"
        '
        'ImportButton
        '
        Me.ImportButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ImportButton.Font = New System.Drawing.Font("Arial Narrow", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportButton.Id = "btn_static_force_const"
        Me.ImportButton.Location = New System.Drawing.Point(3, 327)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(375, 258)
        Me.ImportButton.TabIndex = 304
        Me.ImportButton.Text = "Import from Database"
        Me.ImportButton.WordWrap = True
        '
        'NewButton
        '
        Me.NewButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewButton.Id = "btn_go_next"
        Me.NewButton.Location = New System.Drawing.Point(3, 1091)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(375, 77)
        Me.NewButton.TabIndex = 263
        Me.NewButton.Text = "New"
        Me.NewButton.WordWrap = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Id = "btn_go_next"
        Me.DeleteButton.Location = New System.Drawing.Point(3, 1092)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(375, 77)
        Me.DeleteButton.TabIndex = 306
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.WordWrap = True
        '
        'TiebackList
        '
        Me.TiebackList.FormattingEnabled = True
        Me.TiebackList.Location = New System.Drawing.Point(3, 27)
        Me.TiebackList.Name = "TiebackList"
        Me.TiebackList.Size = New System.Drawing.Size(375, 873)
        Me.TiebackList.TabIndex = 0
        '
        'CancelButton
        '
        Me.CancelButton.Id = "btn_cancel"
        Me.CancelButton.Location = New System.Drawing.Point(804, 372)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 75)
        Me.CancelButton.TabIndex = 306
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Id = "btn_ok"
        Me.OkButton.Location = New System.Drawing.Point(1093, 372)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(334, 75)
        Me.OkButton.TabIndex = 263
        Me.OkButton.Text = "OK"
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'FRM_Geotextiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1094, 1095)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Geotextiles"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Geotextiles"
        Me.MainPanel.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.GeoTextilePage.ResumeLayout(False)
        Me.DetailsGroup.ResumeLayout(False)
        Me.DetailsGroup.PerformLayout()
        Me.NameGroup.ResumeLayout(False)
        Me.NameGroup.PerformLayout()
        Me.ButtonsGroup.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainPanel As Panel
    Friend WithEvents MainTabs As TabControl
    Friend WithEvents GeoTextilePage As TabPage
    Friend WithEvents DetailsGroup As GroupBox
    Friend WithEvents NameGroup As GroupBox
    Friend WithEvents NameTextBox As TextBox
    Friend WithEvents ButtonsGroup As GroupBox
    Friend WithEvents ImportButton As Elegant.Ui.Button
    Friend WithEvents NewButton As Elegant.Ui.Button
    Friend WithEvents DeleteButton As Elegant.Ui.Button
    Friend WithEvents TiebackList As ListBox
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents UnitLabelLeft As Label
    Friend WithEvents UnitLabelTop As Label
    Friend WithEvents LwTextBox As TextBox
    Friend WithEvents LlTextBox As TextBox
    Friend WithEvents LlLabel As Elegant.Ui.Label
    Friend WithEvents LwLabel As Elegant.Ui.Label
    Friend WithEvents UnitSystemLabel As Label
    Friend WithEvents UweightTextBox As TextBox
    Friend WithEvents UweightLabel As Elegant.Ui.Label
    Friend WithEvents PolymerTextBox As TextBox
    Friend WithEvents PolymerLabel As Elegant.Ui.Label
    Friend WithEvents CreepTextBox As TextBox
    Friend WithEvents CreepLabel As Elegant.Ui.Label
    Friend WithEvents StrainTextBox As TextBox
    Friend WithEvents StrainLabel As Elegant.Ui.Label
    Friend WithEvents TtsTextBox As TextBox
    Friend WithEvents LtsTextBox As TextBox
    Friend WithEvents LtsLabel As Elegant.Ui.Label
    Friend WithEvents TtsLabel As Elegant.Ui.Label
    Friend WithEvents LowerUnitLabel As Label
    Friend WithEvents AreaUnitLabel As Label
    Friend WithEvents LengthUnitLabel As Label
    Friend WithEvents WidthUnitLabel As Label
    Friend WithEvents ValidationErrors As ErrorProvider
    Friend WithEvents WeightUnitLabel As Label
    Friend WithEvents JTextBox As TextBox
    Friend WithEvents JLabel As Elegant.Ui.Label
End Class
