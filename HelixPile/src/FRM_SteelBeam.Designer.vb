<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SteelBeam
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_SteelBeam))
        Me.ToolbarPanel = New Elegant.Ui.Panel()
        Me.SaveAsButton = New Elegant.Ui.Button()
        Me.LoadTemplateButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.RecalculateButton = New System.Windows.Forms.Button()
        Me.SectionGroupBox = New System.Windows.Forms.GroupBox()
        Me.SelectFyButton = New System.Windows.Forms.Button()
        Me.OrientationGroupBox = New System.Windows.Forms.GroupBox()
        Me.OrientationLabel = New System.Windows.Forms.Label()
        Me.RotationLabel = New System.Windows.Forms.Label()
        Me.RotationTextBox = New System.Windows.Forms.TextBox()
        Me.RotateCustomRadioButton = New System.Windows.Forms.RadioButton()
        Me.VerticalRadioButton = New System.Windows.Forms.RadioButton()
        Me.FlatRadioButton = New System.Windows.Forms.RadioButton()
        Me.HssSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.ApplySectionButton = New Elegant.Ui.Button()
        Me.ManualEditCheckBox = New System.Windows.Forms.CheckBox()
        Me.BeamRadioButton = New System.Windows.Forms.RadioButton()
        Me.PipeSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionTitleLabel = New System.Windows.Forms.Label()
        Me.HeightUnitLabel = New System.Windows.Forms.Label()
        Me.BeamSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionPictureBox = New System.Windows.Forms.PictureBox()
        Me.PipeRadioButton = New System.Windows.Forms.RadioButton()
        Me.HollowSectionRadioButton = New System.Windows.Forms.RadioButton()
        Me.YieldStressTextBox = New System.Windows.Forms.TextBox()
        Me.StressUnitLabel = New System.Windows.Forms.Label()
        Me.PropertiesGroupBox = New System.Windows.Forms.GroupBox()
        Me.ManualSectionCheckBox = New System.Windows.Forms.CheckBox()
        Me.ManualEditLabel = New System.Windows.Forms.Label()
        Me.DesignationLabel = New System.Windows.Forms.Label()
        Me.OuterDiameterTextBox = New System.Windows.Forms.TextBox()
        Me.WallThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.WallUnitLabel = New System.Windows.Forms.Label()
        Me.DiameterUnitLabel = New System.Windows.Forms.Label()
        Me.SectionStatusLabel = New System.Windows.Forms.Label()
        Me.ThicknessUnitLabel = New System.Windows.Forms.Label()
        Me.AreaUnitLabel = New System.Windows.Forms.Label()
        Me.WidthUnitLabel = New System.Windows.Forms.Label()
        Me.TorsionRadiusTextBox = New System.Windows.Forms.TextBox()
        Me.TorsionalFactorTextBox = New System.Windows.Forms.TextBox()
        Me.FlangeThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.FlangeUnitLabel = New System.Windows.Forms.Label()
        Me.ModulusUnitLabel = New System.Windows.Forms.Label()
        Me.ZUnitLabel = New System.Windows.Forms.Label()
        Me.LengthUnitLabel = New System.Windows.Forms.Label()
        Me.ElasticModulusLabel = New System.Windows.Forms.Label()
        Me.ModulusTextBox = New System.Windows.Forms.TextBox()
        Me.ThicknessLabel = New System.Windows.Forms.Label()
        Me.NotesLabel = New System.Windows.Forms.Label()
        Me.RadiusXTextBox = New System.Windows.Forms.TextBox()
        Me.RadiusXLabel = New System.Windows.Forms.Label()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.DesignationTextLabel = New System.Windows.Forms.Label()
        Me.InertiaYUnitLabel = New System.Windows.Forms.Label()
        Me.ModulusYUnitLabel = New System.Windows.Forms.Label()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.ZyyTextBox = New System.Windows.Forms.TextBox()
        Me.RyTextBox = New System.Windows.Forms.TextBox()
        Me.AreaTextBox = New System.Windows.Forms.TextBox()
        Me.SymbolLabel = New System.Windows.Forms.Label()
        Me.PlasticModulusUnitLabel = New System.Windows.Forms.Label()
        Me.ShearAreaUnitLabel = New System.Windows.Forms.Label()
        Me.SecondaryHeaderLabel = New System.Windows.Forms.Label()
        Me.FlangeSizeUnitLabel = New System.Windows.Forms.Label()
        Me.ZxxTextBox = New System.Windows.Forms.TextBox()
        Me.ShearLabel = New System.Windows.Forms.Label()
        Me.TorsionLabel = New System.Windows.Forms.Label()
        Me.SyyTextBox = New System.Windows.Forms.TextBox()
        Me.CodeLabel = New System.Windows.Forms.Label()
        Me.WeightTextBox = New System.Windows.Forms.TextBox()
        Me.IxxTextBox = New System.Windows.Forms.TextBox()
        Me.ZzUnitLabel = New System.Windows.Forms.Label()
        Me.WarpingUnitLabel = New System.Windows.Forms.Label()
        Me.RotationUnitLabel = New System.Windows.Forms.Label()
        Me.SpanLabel = New System.Windows.Forms.Label()
        Me.SxxTextBox = New System.Windows.Forms.TextBox()
        Me.DesignStandardLabel = New System.Windows.Forms.Label()
        Me.FactorLabel = New System.Windows.Forms.Label()
        Me.IyyTextBox = New System.Windows.Forms.TextBox()
        Me.SectionNameLabel = New System.Windows.Forms.Label()
        Me.WarpingTextBox = New System.Windows.Forms.TextBox()
        Me.JTextBox = New System.Windows.Forms.TextBox()
        Me.TorsionUnitLabel = New System.Windows.Forms.Label()
        Me.GeneralLabel = New System.Windows.Forms.Label()
        Me.ExtraUnitLabel = New System.Windows.Forms.Label()
        Me.ValidationErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DoubleBeamRadioButton = New System.Windows.Forms.RadioButton()
        Me.DoubleBeamSectionComboBox = New System.Windows.Forms.ComboBox()
        Me.ToolbarPanel.SuspendLayout()
        Me.SectionGroupBox.SuspendLayout()
        Me.OrientationGroupBox.SuspendLayout()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PropertiesGroupBox.SuspendLayout()
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Controls.Add(Me.SaveAsButton)
        Me.ToolbarPanel.Controls.Add(Me.LoadTemplateButton)
        Me.ToolbarPanel.Controls.Add(Me.CancelButton)
        Me.ToolbarPanel.Controls.Add(Me.OkButton)
        Me.ToolbarPanel.Controls.Add(Me.RecalculateButton)
        Me.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolbarPanel.Location = New System.Drawing.Point(0, 1592)
        Me.ToolbarPanel.Name = "tplUpper"
        Me.ToolbarPanel.Size = New System.Drawing.Size(1600, 43)
        Me.ToolbarPanel.TabIndex = 172
        Me.ToolbarPanel.Text = ""
        '
        'SaveAsButton
        '
        Me.SaveAsButton.Id = ""
        Me.SaveAsButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SaveAsButton.Location = New System.Drawing.Point(424, 3)
        Me.SaveAsButton.Name = ""
        Me.SaveAsButton.Size = New System.Drawing.Size(1099, 73)
        Me.SaveAsButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("", CType(resources.GetObject("tplSaveAs.SmallImages"), System.Drawing.Image))})
        Me.SaveAsButton.TabIndex = 396
        Me.SaveAsButton.Text = ""
        '
        'LoadTemplateButton
        '
        Me.LoadTemplateButton.Id = ""
        Me.LoadTemplateButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LoadTemplateButton.Location = New System.Drawing.Point(17, 3)
        Me.LoadTemplateButton.Name = ""
        Me.LoadTemplateButton.Size = New System.Drawing.Size(1099, 73)
        Me.LoadTemplateButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("", CType(resources.GetObject("tplLoad.SmallImages"), System.Drawing.Image))})
        Me.LoadTemplateButton.TabIndex = 376
        Me.LoadTemplateButton.Text = ""
        '
        'CancelButton
        '
        Me.CancelButton.Id = ""
        Me.CancelButton.Location = New System.Drawing.Point(2613, 16)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = ""
        '
        'OkButton
        '
        Me.OkButton.Id = ""
        Me.OkButton.Location = New System.Drawing.Point(2614, 16)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = ""
        '
        'RecalculateButton
        '
        Me.RecalculateButton.Location = New System.Drawing.Point(2615, 17)
        Me.RecalculateButton.Name = "BTN_Recalculate"
        Me.RecalculateButton.Size = New System.Drawing.Size(331, 68)
        Me.RecalculateButton.TabIndex = 37
        Me.RecalculateButton.Text = ""
        Me.RecalculateButton.Visible = False
        '
        'SectionGroupBox
        '
        Me.SectionGroupBox.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.SectionGroupBox.Controls.Add(Me.DoubleBeamSectionComboBox)
        Me.SectionGroupBox.Controls.Add(Me.DoubleBeamRadioButton)
        Me.SectionGroupBox.Controls.Add(Me.SelectFyButton)
        Me.SectionGroupBox.Controls.Add(Me.OrientationGroupBox)
        Me.SectionGroupBox.Controls.Add(Me.HssSectionComboBox)
        Me.SectionGroupBox.Controls.Add(Me.ApplySectionButton)
        Me.SectionGroupBox.Controls.Add(Me.ManualEditCheckBox)
        Me.SectionGroupBox.Controls.Add(Me.BeamRadioButton)
        Me.SectionGroupBox.Controls.Add(Me.PipeSectionComboBox)
        Me.SectionGroupBox.Controls.Add(Me.SectionTitleLabel)
        Me.SectionGroupBox.Controls.Add(Me.HeightUnitLabel)
        Me.SectionGroupBox.Controls.Add(Me.BeamSectionComboBox)
        Me.SectionGroupBox.Controls.Add(Me.SectionPictureBox)
        Me.SectionGroupBox.Controls.Add(Me.PipeRadioButton)
        Me.SectionGroupBox.Controls.Add(Me.HollowSectionRadioButton)
        Me.SectionGroupBox.Controls.Add(Me.YieldStressTextBox)
        Me.SectionGroupBox.Controls.Add(Me.StressUnitLabel)
        Me.SectionGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionGroupBox.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.SectionGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.SectionGroupBox.Name = "GroupBox_AreaMom"
        Me.SectionGroupBox.Size = New System.Drawing.Size(1600, 431)
        Me.SectionGroupBox.TabIndex = 260
        Me.SectionGroupBox.TabStop = False
        Me.SectionGroupBox.Text = "Section Type"
        '
        'SelectFyButton
        '
        Me.SelectFyButton.Location = New System.Drawing.Point(2616, 405)
        Me.SelectFyButton.Name = "BTN_SelectFy"
        Me.SelectFyButton.Size = New System.Drawing.Size(363, 72)
        Me.SelectFyButton.TabIndex = 262
        Me.SelectFyButton.Text = ""
        Me.SelectFyButton.UseVisualStyleBackColor = True
        '
        'OrientationGroupBox
        '
        Me.OrientationGroupBox.Controls.Add(Me.OrientationLabel)
        Me.OrientationGroupBox.Controls.Add(Me.RotationLabel)
        Me.OrientationGroupBox.Controls.Add(Me.RotationTextBox)
        Me.OrientationGroupBox.Controls.Add(Me.RotateCustomRadioButton)
        Me.OrientationGroupBox.Controls.Add(Me.VerticalRadioButton)
        Me.OrientationGroupBox.Controls.Add(Me.FlatRadioButton)
        Me.OrientationGroupBox.Location = New System.Drawing.Point(898, 27)
        Me.OrientationGroupBox.Name = "GroupBox1"
        Me.OrientationGroupBox.Size = New System.Drawing.Size(287, 288)
        Me.OrientationGroupBox.TabIndex = 174
        Me.OrientationGroupBox.TabStop = False
        Me.OrientationGroupBox.Text = "Section Desgination"
        '
        'OrientationLabel
        '
        Me.OrientationLabel.Location = New System.Drawing.Point(364, 1088)
        Me.OrientationLabel.Name = "Label_sign"
        Me.OrientationLabel.Size = New System.Drawing.Size(77, 70)
        Me.OrientationLabel.TabIndex = 256
        Me.OrientationLabel.Text = "1"
        Me.OrientationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OrientationLabel.Visible = False
        '
        'RotationLabel
        '
        Me.RotationLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.RotationLabel.Location = New System.Drawing.Point(70, 374)
        Me.RotationLabel.Name = "Label23"
        Me.RotationLabel.Size = New System.Drawing.Size(27, 70)
        Me.RotationLabel.TabIndex = 82
        Me.RotationLabel.Text = "°"
        Me.RotationLabel.Visible = False
        '
        'RotationTextBox
        '
        Me.RotationTextBox.Enabled = False
        Me.RotationTextBox.Location = New System.Drawing.Point(37, 843)
        Me.RotationTextBox.Name = "TXT_rotate"
        Me.RotationTextBox.Size = New System.Drawing.Size(37, 42)
        Me.RotationTextBox.TabIndex = 81
        Me.RotationTextBox.Text = "0"
        Me.RotationTextBox.Visible = False
        '
        'RotateCustomRadioButton
        '
        Me.RotateCustomRadioButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.RotateCustomRadioButton.Enabled = False
        Me.RotateCustomRadioButton.Image = CType(resources.GetObject("RB_RotateCustom.Image"), System.Drawing.Image)
        Me.RotateCustomRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RotateCustomRadioButton.Location = New System.Drawing.Point(3, 332)
        Me.RotateCustomRadioButton.Name = "RB_RotateCustom"
        Me.RotateCustomRadioButton.Size = New System.Drawing.Size(415, 70)
        Me.RotateCustomRadioButton.TabIndex = 80
        Me.RotateCustomRadioButton.Text = " 0"
        Me.RotateCustomRadioButton.Visible = False
        '
        'VerticalRadioButton
        '
        Me.VerticalRadioButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.VerticalRadioButton.Image = CType(resources.GetObject("RB_IsVertical.Image"), System.Drawing.Image)
        Me.VerticalRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.VerticalRadioButton.Location = New System.Drawing.Point(3, 256)
        Me.VerticalRadioButton.Name = "RB_IsVertical"
        Me.VerticalRadioButton.Size = New System.Drawing.Size(415, 76)
        Me.VerticalRadioButton.TabIndex = 1
        Me.VerticalRadioButton.Text = " 90°"
        '
        'FlatRadioButton
        '
        Me.FlatRadioButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlatRadioButton.Image = CType(resources.GetObject("RB_IsFlat.Image"), System.Drawing.Image)
        Me.FlatRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FlatRadioButton.Location = New System.Drawing.Point(3, 27)
        Me.FlatRadioButton.Name = "RB_IsFlat"
        Me.FlatRadioButton.Size = New System.Drawing.Size(415, 68)
        Me.FlatRadioButton.TabIndex = 0
        Me.FlatRadioButton.Text = " 0°"
        '
        'HssSectionComboBox
        '
        Me.HssSectionComboBox.FormattingEnabled = True
        Me.HssSectionComboBox.Location = New System.Drawing.Point(1519, 874)
        Me.HssSectionComboBox.Name = "CBX_HSS"
        Me.HssSectionComboBox.Size = New System.Drawing.Size(434, 67)
        Me.HssSectionComboBox.TabIndex = 261
        Me.HssSectionComboBox.Text = ""
        Me.HssSectionComboBox.Visible = False
        '
        'ApplySectionButton
        '
        Me.ApplySectionButton.Id = ""
        Me.ApplySectionButton.Location = New System.Drawing.Point(1080, 27)
        Me.ApplySectionButton.Name = ""
        Me.ApplySectionButton.Size = New System.Drawing.Size(379, 306)
        Me.ApplySectionButton.TabIndex = 260
        Me.ApplySectionButton.Text = ""
        Me.ApplySectionButton.WordWrap = True
        '
        'ManualEditCheckBox
        '
        Me.ManualEditCheckBox.AutoSize = True
        Me.ManualEditCheckBox.Location = New System.Drawing.Point(1572, 403)
        Me.ManualEditCheckBox.Name = "CHK_ManualEdit"
        Me.ManualEditCheckBox.Size = New System.Drawing.Size(30, 28)
        Me.ManualEditCheckBox.TabIndex = 258
        Me.ManualEditCheckBox.Text = ""
        Me.ManualEditCheckBox.UseVisualStyleBackColor = True
        '
        'BeamRadioButton
        '
        Me.BeamRadioButton.Image = CType(resources.GetObject("RB_IsBeam.Image"), System.Drawing.Image)
        Me.BeamRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BeamRadioButton.Location = New System.Drawing.Point(22, 23)
        Me.BeamRadioButton.Name = "RB_IsBeam"
        Me.BeamRadioButton.Size = New System.Drawing.Size(1068, 80)
        Me.BeamRadioButton.TabIndex = 3
        Me.BeamRadioButton.Text = " H-Beam Steel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " [AISC / AUST]"
        Me.BeamRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PipeSectionComboBox
        '
        Me.PipeSectionComboBox.FormattingEnabled = True
        Me.PipeSectionComboBox.Location = New System.Drawing.Point(1518, 54)
        Me.PipeSectionComboBox.Name = "CBX_Pipe"
        Me.PipeSectionComboBox.Size = New System.Drawing.Size(875, 67)
        Me.PipeSectionComboBox.TabIndex = 18
        Me.PipeSectionComboBox.Text = ""
        Me.PipeSectionComboBox.Visible = False
        '
        'SectionTitleLabel
        '
        Me.SectionTitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SectionTitleLabel.Location = New System.Drawing.Point(294, 285)
        Me.SectionTitleLabel.Name = "Label_CBX_Pipe"
        Me.SectionTitleLabel.Size = New System.Drawing.Size(1085, 24)
        Me.SectionTitleLabel.TabIndex = 172
        Me.SectionTitleLabel.Text = "d / t"
        Me.SectionTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.SectionTitleLabel.Visible = False
        '
        'HeightUnitLabel
        '
        Me.HeightUnitLabel.Location = New System.Drawing.Point(878, 897)
        Me.HeightUnitLabel.Name = "HeightUnitLabel"
        Me.HeightUnitLabel.Size = New System.Drawing.Size(67, 27)
        Me.HeightUnitLabel.TabIndex = 16
        Me.HeightUnitLabel.Text = ""
        Me.HeightUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BeamSectionComboBox
        '
        Me.BeamSectionComboBox.FormattingEnabled = True
        Me.BeamSectionComboBox.Location = New System.Drawing.Point(1518, 14)
        Me.BeamSectionComboBox.Name = "CBX_SteelSection"
        Me.BeamSectionComboBox.Size = New System.Drawing.Size(875, 67)
        Me.BeamSectionComboBox.TabIndex = 17
        Me.BeamSectionComboBox.Text = ""
        Me.BeamSectionComboBox.Visible = False
        '
        'SectionPictureBox
        '
        Me.SectionPictureBox.Image = CType(resources.GetObject("PictureBox_steelPile.Image"), System.Drawing.Image)
        Me.SectionPictureBox.Location = New System.Drawing.Point(2617, 24)
        Me.SectionPictureBox.Name = "PictureBox_steelPile"
        Me.SectionPictureBox.Size = New System.Drawing.Size(458, 305)
        Me.SectionPictureBox.TabIndex = 39
        Me.SectionPictureBox.TabStop = False
        '
        'PipeRadioButton
        '
        Me.PipeRadioButton.Image = CType(resources.GetObject("RB_IsPipe.Image"), System.Drawing.Image)
        Me.PipeRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PipeRadioButton.Location = New System.Drawing.Point(22, 259)
        Me.PipeRadioButton.Name = "RB_IsPipe"
        Me.PipeRadioButton.Size = New System.Drawing.Size(358, 81)
        Me.PipeRadioButton.TabIndex = 15
        Me.PipeRadioButton.Text = " Pipe Steel"
        Me.PipeRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HollowSectionRadioButton
        '
        Me.HollowSectionRadioButton.BackColor = System.Drawing.Color.Transparent
        Me.HollowSectionRadioButton.Image = CType(resources.GetObject("RB_HollowSection.Image"), System.Drawing.Image)
        Me.HollowSectionRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HollowSectionRadioButton.Location = New System.Drawing.Point(22, 843)
        Me.HollowSectionRadioButton.Name = "RB_HollowSection"
        Me.HollowSectionRadioButton.Size = New System.Drawing.Size(358, 43)
        Me.HollowSectionRadioButton.TabIndex = 173
        Me.HollowSectionRadioButton.Text = "Hollow Section"
        Me.HollowSectionRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HollowSectionRadioButton.UseVisualStyleBackColor = False
        '
        'YieldStressTextBox
        '
        Me.YieldStressTextBox.Location = New System.Drawing.Point(436, 897)
        Me.YieldStressTextBox.Name = "TXT_Sxx"
        Me.YieldStressTextBox.Size = New System.Drawing.Size(298, 42)
        Me.YieldStressTextBox.TabIndex = 17
        '
        'StressUnitLabel
        '
        Me.StressUnitLabel.Location = New System.Drawing.Point(449, 897)
        Me.StressUnitLabel.Name = "Label200"
        Me.StressUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.StressUnitLabel.TabIndex = 18
        Me.StressUnitLabel.Text = "Zo"
        '
        'PropertiesGroupBox
        '
        Me.PropertiesGroupBox.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.PropertiesGroupBox.Controls.Add(Me.ManualSectionCheckBox)
        Me.PropertiesGroupBox.Controls.Add(Me.ManualEditLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.DesignationLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.OuterDiameterTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.WallThicknessTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.WallUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.DiameterUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SectionStatusLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ThicknessUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.AreaUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WidthUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.TorsionRadiusTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.TorsionalFactorTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.FlangeThicknessTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.FlangeUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ModulusUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ZUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.LengthUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ElasticModulusLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ModulusTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.ThicknessLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.NotesLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.RadiusXTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.RadiusXLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WidthTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.DesignationTextLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.InertiaYUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ModulusYUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WidthLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ZyyTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.RyTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.AreaTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.SymbolLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.PlasticModulusUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ShearAreaUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SecondaryHeaderLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.FlangeSizeUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ZxxTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.ShearLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.TorsionLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SyyTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.CodeLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WeightTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.IxxTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.ZzUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WarpingUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.RotationUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SpanLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.SxxTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.DesignStandardLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.FactorLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.IyyTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.SectionNameLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.WarpingTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.JTextBox)
        Me.PropertiesGroupBox.Controls.Add(Me.TorsionUnitLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.GeneralLabel)
        Me.PropertiesGroupBox.Controls.Add(Me.ExtraUnitLabel)
        Me.PropertiesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesGroupBox.Enabled = False
        Me.PropertiesGroupBox.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.PropertiesGroupBox.Location = New System.Drawing.Point(0, 431)
        Me.PropertiesGroupBox.Name = "GroupBox_Asprops"
        Me.PropertiesGroupBox.Size = New System.Drawing.Size(1600, 377)
        Me.PropertiesGroupBox.TabIndex = 173
        Me.PropertiesGroupBox.TabStop = False
        Me.PropertiesGroupBox.Text = "Calculated Steel Beam Structrue"
        '
        'ManualSectionCheckBox
        '
        Me.ManualSectionCheckBox.AutoSize = True
        Me.ManualSectionCheckBox.Location = New System.Drawing.Point(2618, 28)
        Me.ManualSectionCheckBox.Name = "Label22"
        Me.ManualSectionCheckBox.Size = New System.Drawing.Size(379, 28)
        Me.ManualSectionCheckBox.TabIndex = 448
        Me.ManualSectionCheckBox.Text = ""
        Me.ManualSectionCheckBox.UseVisualStyleBackColor = True
        '
        'ManualEditLabel
        '
        Me.ManualEditLabel.Location = New System.Drawing.Point(1376, 28)
        Me.ManualEditLabel.Name = "Label21"
        Me.ManualEditLabel.Size = New System.Drawing.Size(28, 27)
        Me.ManualEditLabel.TabIndex = 20
        Me.ManualEditLabel.Text = "a ="
        Me.ManualEditLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DesignationLabel
        '
        Me.DesignationLabel.Location = New System.Drawing.Point(26, 66)
        Me.DesignationLabel.Name = "DesignationLabel"
        Me.DesignationLabel.Size = New System.Drawing.Size(70, 27)
        Me.DesignationLabel.TabIndex = 1
        Me.DesignationLabel.Text = ""
        Me.DesignationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OuterDiameterTextBox
        '
        Me.OuterDiameterTextBox.Location = New System.Drawing.Point(257, 66)
        Me.OuterDiameterTextBox.Name = "Txt_tW"
        Me.OuterDiameterTextBox.Size = New System.Drawing.Size(174, 42)
        Me.OuterDiameterTextBox.TabIndex = 3
        '
        'WallThicknessTextBox
        '
        Me.WallThicknessTextBox.Location = New System.Drawing.Point(443, 258)
        Me.WallThicknessTextBox.Name = "Txt_tP"
        Me.WallThicknessTextBox.Size = New System.Drawing.Size(174, 42)
        Me.WallThicknessTextBox.TabIndex = 79
        '
        'WallUnitLabel
        '
        Me.WallUnitLabel.Location = New System.Drawing.Point(2101, 292)
        Me.WallUnitLabel.Name = "Label30"
        Me.WallUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.WallUnitLabel.TabIndex = 363
        Me.WallUnitLabel.Text = "m ="
        Me.WallUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DiameterUnitLabel
        '
        Me.DiameterUnitLabel.Location = New System.Drawing.Point(1097, 172)
        Me.DiameterUnitLabel.Name = "Label35"
        Me.DiameterUnitLabel.Size = New System.Drawing.Size(37, 28)
        Me.DiameterUnitLabel.TabIndex = 80
        Me.DiameterUnitLabel.Text = "Zx ="
        '
        'SectionStatusLabel
        '
        Me.SectionStatusLabel.Location = New System.Drawing.Point(315, 258)
        Me.SectionStatusLabel.Name = "Label_Tw"
        Me.SectionStatusLabel.Size = New System.Drawing.Size(70, 27)
        Me.SectionStatusLabel.TabIndex = 78
        Me.SectionStatusLabel.Text = "t_web"
        Me.SectionStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ThicknessUnitLabel
        '
        Me.ThicknessUnitLabel.Location = New System.Drawing.Point(2101, 37)
        Me.ThicknessUnitLabel.Name = "Label52"
        Me.ThicknessUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.ThicknessUnitLabel.TabIndex = 81
        Me.ThicknessUnitLabel.Text = "k ="
        Me.ThicknessUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AreaUnitLabel
        '
        Me.AreaUnitLabel.Location = New System.Drawing.Point(359, 66)
        Me.AreaUnitLabel.Name = "Label53"
        Me.AreaUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.AreaUnitLabel.TabIndex = 15
        Me.AreaUnitLabel.Text = "Ao ="
        '
        'WidthUnitLabel
        '
        Me.WidthUnitLabel.Location = New System.Drawing.Point(456, 172)
        Me.WidthUnitLabel.Name = "Label54"
        Me.WidthUnitLabel.Size = New System.Drawing.Size(262, 28)
        Me.WidthUnitLabel.TabIndex = 77
        Me.WidthUnitLabel.Text = ""
        '
        'TorsionRadiusTextBox
        '
        Me.TorsionRadiusTextBox.Location = New System.Drawing.Point(2619, 292)
        Me.TorsionRadiusTextBox.Name = "Txt_k"
        Me.TorsionRadiusTextBox.Size = New System.Drawing.Size(174, 42)
        Me.TorsionRadiusTextBox.TabIndex = 362
        '
        'TorsionalFactorTextBox
        '
        Me.TorsionalFactorTextBox.Location = New System.Drawing.Point(799, 37)
        Me.TorsionalFactorTextBox.Name = "TXT_Fy"
        Me.TorsionalFactorTextBox.Size = New System.Drawing.Size(174, 42)
        Me.TorsionalFactorTextBox.TabIndex = 82
        '
        'FlangeThicknessTextBox
        '
        Me.FlangeThicknessTextBox.Location = New System.Drawing.Point(311, 258)
        Me.FlangeThicknessTextBox.Name = "Txt_tf"
        Me.FlangeThicknessTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FlangeThicknessTextBox.TabIndex = 43
        '
        'FlangeUnitLabel
        '
        Me.FlangeUnitLabel.Location = New System.Drawing.Point(1363, 292)
        Me.FlangeUnitLabel.Name = "Label29"
        Me.FlangeUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.FlangeUnitLabel.TabIndex = 830
        Me.FlangeUnitLabel.Text = "E ="
        Me.FlangeUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ModulusUnitLabel
        '
        Me.ModulusUnitLabel.Location = New System.Drawing.Point(2085, 257)
        Me.ModulusUnitLabel.Name = "Label80"
        Me.ModulusUnitLabel.Size = New System.Drawing.Size(81, 28)
        Me.ModulusUnitLabel.TabIndex = 256
        Me.ModulusUnitLabel.Text = ""
        '
        'ZUnitLabel
        '
        Me.ZUnitLabel.Location = New System.Drawing.Point(893, 258)
        Me.ZUnitLabel.Name = "Label81"
        Me.ZUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.ZUnitLabel.TabIndex = 76
        Me.ZUnitLabel.Text = "ry"
        Me.ZUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LengthUnitLabel
        '
        Me.LengthUnitLabel.Location = New System.Drawing.Point(401, 321)
        Me.LengthUnitLabel.Name = "Label82"
        Me.LengthUnitLabel.Size = New System.Drawing.Size(82, 27)
        Me.LengthUnitLabel.TabIndex = 305
        Me.LengthUnitLabel.Text = ""
        '
        'ElasticModulusLabel
        '
        Me.ElasticModulusLabel.Location = New System.Drawing.Point(1363, 66)
        Me.ElasticModulusLabel.Name = "Label_weight"
        Me.ElasticModulusLabel.Size = New System.Drawing.Size(70, 27)
        Me.ElasticModulusLabel.TabIndex = 292
        Me.ElasticModulusLabel.Text = "W ="
        Me.ElasticModulusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ModulusTextBox
        '
        Me.ModulusTextBox.Enabled = False
        Me.ModulusTextBox.Location = New System.Drawing.Point(799, 28)
        Me.ModulusTextBox.Name = "TXT_W"
        Me.ModulusTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ModulusTextBox.TabIndex = 21
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.Location = New System.Drawing.Point(359, 258)
        Me.ThicknessLabel.Name = "Label36"
        Me.ThicknessLabel.Size = New System.Drawing.Size(37, 27)
        Me.ThicknessLabel.TabIndex = 75
        Me.ThicknessLabel.Text = "A ="
        '
        'NotesLabel
        '
        Me.NotesLabel.Location = New System.Drawing.Point(1092, 362)
        Me.NotesLabel.Name = "Lbl_rx"
        Me.NotesLabel.Size = New System.Drawing.Size(81, 66)
        Me.NotesLabel.TabIndex = 359
        Me.NotesLabel.Text = "rx ="
        Me.NotesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RadiusXTextBox
        '
        Me.RadiusXTextBox.Location = New System.Drawing.Point(2619, 66)
        Me.RadiusXTextBox.Name = "TXT_E"
        Me.RadiusXTextBox.Size = New System.Drawing.Size(174, 42)
        Me.RadiusXTextBox.TabIndex = 332
        '
        'RadiusXLabel
        '
        Me.RadiusXLabel.Location = New System.Drawing.Point(2085, 66)
        Me.RadiusXLabel.Name = "LBL_J"
        Me.RadiusXLabel.Size = New System.Drawing.Size(256, 28)
        Me.RadiusXLabel.TabIndex = 22
        Me.RadiusXLabel.Text = "J ="
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(257, 258)
        Me.WidthTextBox.Name = "TXT_A"
        Me.WidthTextBox.Size = New System.Drawing.Size(174, 42)
        Me.WidthTextBox.TabIndex = 74
        '
        'DesignationTextLabel
        '
        Me.DesignationTextLabel.Location = New System.Drawing.Point(2085, 830)
        Me.DesignationTextLabel.Name = "DesignationTextLabel"
        Me.DesignationTextLabel.Size = New System.Drawing.Size(262, 28)
        Me.DesignationTextLabel.TabIndex = 389
        Me.DesignationTextLabel.Text = ""
        '
        'InertiaYUnitLabel
        '
        Me.InertiaYUnitLabel.Location = New System.Drawing.Point(401, 66)
        Me.InertiaYUnitLabel.Name = "InertiaYUnitLabel"
        Me.InertiaYUnitLabel.Size = New System.Drawing.Size(262, 27)
        Me.InertiaYUnitLabel.TabIndex = 312
        Me.InertiaYUnitLabel.Text = ""
        '
        'ModulusYUnitLabel
        '
        Me.ModulusYUnitLabel.Location = New System.Drawing.Point(893, 66)
        Me.ModulusYUnitLabel.Name = "ModulusYUnitLabel"
        Me.ModulusYUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.ModulusYUnitLabel.TabIndex = 23
        Me.ModulusYUnitLabel.Text = ""
        Me.ModulusYUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(26, 258)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(70, 27)
        Me.WidthLabel.TabIndex = 73
        Me.WidthLabel.Text = ""
        Me.WidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZyyTextBox
        '
        Me.ZyyTextBox.Location = New System.Drawing.Point(799, 362)
        Me.ZyyTextBox.Name = "ZyyTextBox"
        Me.ZyyTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ZyyTextBox.TabIndex = 350
        '
        'RyTextBox
        '
        Me.RyTextBox.Location = New System.Drawing.Point(2619, 258)
        Me.RyTextBox.Name = "TXT_rT"
        Me.RyTextBox.Size = New System.Drawing.Size(174, 42)
        Me.RyTextBox.TabIndex = 295
        '
        'AreaTextBox
        '
        Me.AreaTextBox.Location = New System.Drawing.Point(311, 66)
        Me.AreaTextBox.Name = "AreaTextBox"
        Me.AreaTextBox.Size = New System.Drawing.Size(174, 42)
        Me.AreaTextBox.TabIndex = 24
        '
        'SymbolLabel
        '
        Me.SymbolLabel.Location = New System.Drawing.Point(1099, 362)
        Me.SymbolLabel.Name = "SymbolLabel"
        Me.SymbolLabel.Size = New System.Drawing.Size(82, 42)
        Me.SymbolLabel.TabIndex = 72
        Me.SymbolLabel.Text = ""
        Me.SymbolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlasticModulusUnitLabel
        '
        Me.PlasticModulusUnitLabel.Location = New System.Drawing.Point(1097, 362)
        Me.PlasticModulusUnitLabel.Name = "PlasticModulusUnitLabel"
        Me.PlasticModulusUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.PlasticModulusUnitLabel.TabIndex = 410
        Me.PlasticModulusUnitLabel.Text = ""
        '
        'ShearAreaUnitLabel
        '
        Me.ShearAreaUnitLabel.Location = New System.Drawing.Point(401, 172)
        Me.ShearAreaUnitLabel.Name = "ShearAreaUnitLabel"
        Me.ShearAreaUnitLabel.Size = New System.Drawing.Size(262, 28)
        Me.ShearAreaUnitLabel.TabIndex = 333
        Me.ShearAreaUnitLabel.Text = ""
        '
        'SecondaryHeaderLabel
        '
        Me.SecondaryHeaderLabel.Location = New System.Drawing.Point(456, 66)
        Me.SecondaryHeaderLabel.Name = "SecondaryHeaderLabel"
        Me.SecondaryHeaderLabel.Size = New System.Drawing.Size(262, 27)
        Me.SecondaryHeaderLabel.TabIndex = 25
        Me.SecondaryHeaderLabel.Text = ""
        '
        'FlangeSizeUnitLabel
        '
        Me.FlangeSizeUnitLabel.Location = New System.Drawing.Point(456, 362)
        Me.FlangeSizeUnitLabel.Name = "FlangeSizeUnitLabel"
        Me.FlangeSizeUnitLabel.Size = New System.Drawing.Size(256, 28)
        Me.FlangeSizeUnitLabel.TabIndex = 71
        Me.FlangeSizeUnitLabel.Text = ""
        '
        'ZxxTextBox
        '
        Me.ZxxTextBox.Location = New System.Drawing.Point(443, 362)
        Me.ZxxTextBox.Name = "TXT_Zxx"
        Me.ZxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ZxxTextBox.TabIndex = 344
        '
        'ShearLabel
        '
        Me.ShearLabel.Location = New System.Drawing.Point(1363, 258)
        Me.ShearLabel.Name = "ShearLabel"
        Me.ShearLabel.Size = New System.Drawing.Size(70, 27)
        Me.ShearLabel.TabIndex = 331
        Me.ShearLabel.Text = ""
        Me.ShearLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TorsionLabel
        '
        Me.TorsionLabel.Location = New System.Drawing.Point(26, 292)
        Me.TorsionLabel.Name = "LBL_Af"
        Me.TorsionLabel.Size = New System.Drawing.Size(70, 27)
        Me.TorsionLabel.TabIndex = 26
        Me.TorsionLabel.Text = "t_flan"
        Me.TorsionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SyyTextBox
        '
        Me.SyyTextBox.Location = New System.Drawing.Point(1100, 448)
        Me.SyyTextBox.Name = "Txt_Sxx"
        Me.SyyTextBox.Size = New System.Drawing.Size(174, 42)
        Me.SyyTextBox.TabIndex = 70
        '
        'CodeLabel
        '
        Me.CodeLabel.Location = New System.Drawing.Point(1532, 362)
        Me.CodeLabel.Name = "Txt_Syy"
        Me.CodeLabel.Size = New System.Drawing.Size(79, 42)
        Me.CodeLabel.TabIndex = 458
        Me.CodeLabel.Text = ""
        Me.CodeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WeightTextBox
        '
        Me.WeightTextBox.Location = New System.Drawing.Point(799, 292)
        Me.WeightTextBox.Name = "WeightTextBox"
        Me.WeightTextBox.Size = New System.Drawing.Size(174, 42)
        Me.WeightTextBox.TabIndex = 285
        '
        'IxxTextBox
        '
        Me.IxxTextBox.Location = New System.Drawing.Point(257, 292)
        Me.IxxTextBox.Name = "TXT_Ixx"
        Me.IxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.IxxTextBox.TabIndex = 27
        '
        'ZzUnitLabel
        '
        Me.ZzUnitLabel.Location = New System.Drawing.Point(359, 448)
        Me.ZzUnitLabel.Name = "Label85"
        Me.ZzUnitLabel.Size = New System.Drawing.Size(77, 27)
        Me.ZzUnitLabel.TabIndex = 69
        Me.ZzUnitLabel.Text = ""
        '
        'WarpingUnitLabel
        '
        Me.WarpingUnitLabel.Location = New System.Drawing.Point(1363, 362)
        Me.WarpingUnitLabel.Name = "Label92"
        Me.WarpingUnitLabel.Size = New System.Drawing.Size(70, 27)
        Me.WarpingUnitLabel.TabIndex = 297
        Me.WarpingUnitLabel.Text = "Sy ="
        Me.WarpingUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RotationUnitLabel
        '
        Me.RotationUnitLabel.Location = New System.Drawing.Point(2085, 292)
        Me.RotationUnitLabel.Name = "Label93"
        Me.RotationUnitLabel.Size = New System.Drawing.Size(37, 27)
        Me.RotationUnitLabel.TabIndex = 379
        Me.RotationUnitLabel.Text = "e ="
        '
        'SpanLabel
        '
        Me.SpanLabel.Location = New System.Drawing.Point(359, 292)
        Me.SpanLabel.Name = "SpanLabel"
        Me.SpanLabel.Size = New System.Drawing.Size(37, 27)
        Me.SpanLabel.TabIndex = 28
        Me.SpanLabel.Text = ""
        '
        'SxxTextBox
        '
        Me.SxxTextBox.Location = New System.Drawing.Point(257, 448)
        Me.SxxTextBox.Name = "TXT_Iyy"
        Me.SxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.SxxTextBox.TabIndex = 68
        '
        'DesignStandardLabel
        '
        Me.DesignStandardLabel.Location = New System.Drawing.Point(401, 830)
        Me.DesignStandardLabel.Name = "DesignStandardLabel"
        Me.DesignStandardLabel.Size = New System.Drawing.Size(257, 28)
        Me.DesignStandardLabel.TabIndex = 364
        Me.DesignStandardLabel.Text = ""
        '
        'FactorLabel
        '
        Me.FactorLabel.Location = New System.Drawing.Point(315, 292)
        Me.FactorLabel.Name = "FactorLabel"
        Me.FactorLabel.Size = New System.Drawing.Size(70, 27)
        Me.FactorLabel.TabIndex = 376
        Me.FactorLabel.Text = ""
        Me.FactorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IyyTextBox
        '
        Me.IyyTextBox.Location = New System.Drawing.Point(311, 292)
        Me.IyyTextBox.Name = "IyyTextBox"
        Me.IyyTextBox.Size = New System.Drawing.Size(174, 42)
        Me.IyyTextBox.TabIndex = 14
        '
        'SectionNameLabel
        '
        Me.SectionNameLabel.Location = New System.Drawing.Point(17, 786)
        Me.SectionNameLabel.Name = "SectionNameLabel"
        Me.SectionNameLabel.Size = New System.Drawing.Size(78, 14)
        Me.SectionNameLabel.TabIndex = 67
        Me.SectionNameLabel.Text = ""
        Me.SectionNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WarpingTextBox
        '
        Me.WarpingTextBox.Location = New System.Drawing.Point(2619, 362)
        Me.WarpingTextBox.Name = "TXT_Cw"
        Me.WarpingTextBox.Size = New System.Drawing.Size(174, 42)
        Me.WarpingTextBox.TabIndex = 405
        '
        'JTextBox
        '
        Me.JTextBox.Location = New System.Drawing.Point(443, 292)
        Me.JTextBox.Name = "JTextBox"
        Me.JTextBox.Size = New System.Drawing.Size(174, 42)
        Me.JTextBox.TabIndex = 396
        '
        'TorsionUnitLabel
        '
        Me.TorsionUnitLabel.Location = New System.Drawing.Point(456, 292)
        Me.TorsionUnitLabel.Name = "TorsionUnitLabel"
        Me.TorsionUnitLabel.Size = New System.Drawing.Size(262, 27)
        Me.TorsionUnitLabel.TabIndex = 66
        Me.TorsionUnitLabel.Text = ""
        '
        'GeneralLabel
        '
        Me.GeneralLabel.Location = New System.Drawing.Point(586, 292)
        Me.GeneralLabel.Name = "GeneralLabel"
        Me.GeneralLabel.Size = New System.Drawing.Size(70, 27)
        Me.GeneralLabel.TabIndex = 42
        Me.GeneralLabel.Text = ""
        Me.GeneralLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExtraUnitLabel
        '
        Me.ExtraUnitLabel.Location = New System.Drawing.Point(1097, 292)
        Me.ExtraUnitLabel.Name = "LBL_deg"
        Me.ExtraUnitLabel.Size = New System.Drawing.Size(77, 27)
        Me.ExtraUnitLabel.TabIndex = 1086
        Me.ExtraUnitLabel.Text = "Zy ="
        '
        'ValidationErrorProvider
        '
        Me.ValidationErrorProvider.ContainerControl = Me
        '
        'DoubleBeamRadioButton
        '
        Me.DoubleBeamRadioButton.Image = CType(resources.GetObject("RB_DoubleBeam.Image"), System.Drawing.Image)
        Me.DoubleBeamRadioButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DoubleBeamRadioButton.Location = New System.Drawing.Point(22, 900)
        Me.DoubleBeamRadioButton.Name = "RB_DoubleBeam"
        Me.DoubleBeamRadioButton.Size = New System.Drawing.Size(1068, 80)
        Me.DoubleBeamRadioButton.TabIndex = 54
        Me.DoubleBeamRadioButton.Text = " Double H-Beam Steel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " [AISC / AUST]"
        Me.DoubleBeamRadioButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DoubleBeamSectionComboBox
        '
        Me.DoubleBeamSectionComboBox.FormattingEnabled = True
        Me.DoubleBeamSectionComboBox.Location = New System.Drawing.Point(1520, 1517)
        Me.DoubleBeamSectionComboBox.Name = "CBX_SteelSectionDouble"
        Me.DoubleBeamSectionComboBox.Size = New System.Drawing.Size(875, 67)
        Me.DoubleBeamSectionComboBox.TabIndex = 263
        Me.DoubleBeamSectionComboBox.Text = ""
        Me.DoubleBeamSectionComboBox.Visible = False
        '
        'FRM_SteelBeam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1600, 1376)
        Me.Controls.Add(Me.PropertiesGroupBox)
        Me.Controls.Add(Me.SectionGroupBox)
        Me.Controls.Add(Me.ToolbarPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SteelBeam"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Section"
        Me.ToolbarPanel.ResumeLayout(False)
        Me.SectionGroupBox.ResumeLayout(False)
        Me.SectionGroupBox.PerformLayout()
        Me.OrientationGroupBox.ResumeLayout(False)
        Me.OrientationGroupBox.PerformLayout()
        CType(Me.SectionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PropertiesGroupBox.ResumeLayout(False)
        Me.PropertiesGroupBox.PerformLayout()
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarPanel As Elegant.Ui.Panel
    Friend WithEvents SaveAsButton As Elegant.Ui.Button
    Friend WithEvents LoadTemplateButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents RecalculateButton As System.Windows.Forms.Button
    Friend WithEvents SectionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HssSectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ApplySectionButton As Elegant.Ui.Button
    Friend WithEvents ManualEditCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BeamRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PipeSectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SectionTitleLabel As System.Windows.Forms.Label
    Friend WithEvents BeamSectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SectionPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PipeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HollowSectionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PropertiesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ManualEditLabel As System.Windows.Forms.Label
    Friend WithEvents DesignationLabel As System.Windows.Forms.Label
    Friend WithEvents OuterDiameterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WallThicknessTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WallUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DiameterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SectionStatusLabel As System.Windows.Forms.Label
    Friend WithEvents HeightUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ThicknessUnitLabel As System.Windows.Forms.Label
    Friend WithEvents AreaUnitLabel As System.Windows.Forms.Label
    Friend WithEvents WidthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TorsionRadiusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TorsionalFactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YieldStressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FlangeThicknessTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FlangeUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ModulusUnitLabel As System.Windows.Forms.Label
    Friend WithEvents StressUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ZUnitLabel As System.Windows.Forms.Label
    Friend WithEvents LengthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ElasticModulusLabel As System.Windows.Forms.Label
    Friend WithEvents ModulusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ThicknessLabel As System.Windows.Forms.Label
    Friend WithEvents NotesLabel As System.Windows.Forms.Label
    Friend WithEvents RadiusXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RadiusXLabel As System.Windows.Forms.Label
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DesignationTextLabel As System.Windows.Forms.Label
    Friend WithEvents InertiaYUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ModulusYUnitLabel As System.Windows.Forms.Label
    Friend WithEvents WidthLabel As System.Windows.Forms.Label
    Friend WithEvents ZyyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AreaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SymbolLabel As System.Windows.Forms.Label
    Friend WithEvents PlasticModulusUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ShearAreaUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SecondaryHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FlangeSizeUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ZxxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShearLabel As System.Windows.Forms.Label
    Friend WithEvents TorsionLabel As System.Windows.Forms.Label
    Friend WithEvents SyyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CodeLabel As System.Windows.Forms.Label
    Friend WithEvents WeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IxxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZzUnitLabel As System.Windows.Forms.Label
    Friend WithEvents WarpingUnitLabel As System.Windows.Forms.Label
    Friend WithEvents RotationUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SpanLabel As System.Windows.Forms.Label
    Friend WithEvents SxxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DesignStandardLabel As System.Windows.Forms.Label
    Friend WithEvents FactorLabel As System.Windows.Forms.Label
    Friend WithEvents IyyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SectionNameLabel As System.Windows.Forms.Label
    Friend WithEvents WarpingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents JTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TorsionUnitLabel As System.Windows.Forms.Label
    Friend WithEvents GeneralLabel As System.Windows.Forms.Label
    Friend WithEvents ExtraUnitLabel As System.Windows.Forms.Label
    Friend WithEvents OrientationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OrientationLabel As System.Windows.Forms.Label
    Friend WithEvents RotationLabel As System.Windows.Forms.Label
    Friend WithEvents RotationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RotateCustomRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents VerticalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FlatRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ValidationErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SelectFyButton As System.Windows.Forms.Button
    Friend WithEvents ManualSectionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DoubleBeamSectionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DoubleBeamRadioButton As System.Windows.Forms.RadioButton
End Class
