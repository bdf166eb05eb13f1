<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Bench
    Inherits System.Windows.Forms.Form

    Friend WithEvents OffsetCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents OffsetUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ZbCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents HeightUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TopCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents FormSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents SlopeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SlopeRightRadio As Elegant.Ui.RadioButton
    Friend WithEvents SlopeLeftRadio As Elegant.Ui.RadioButton
    Friend WithEvents ParamGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitCaptionLabel As Elegant.Ui.Label
    Friend WithEvents ModeRadioAll As Elegant.Ui.RadioButton
    Friend WithEvents AngleTextBox As Elegant.Ui.TextBox
    Friend WithEvents AngleRadio As Elegant.Ui.RadioButton
    Friend WithEvents RadiusTextBox As Elegant.Ui.TextBox
    Friend WithEvents HeightTextBox As Elegant.Ui.TextBox
    Friend WithEvents PieceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BenchRadio As Elegant.Ui.RadioButton
    Friend WithEvents SlopeBenchRadio As Elegant.Ui.RadioButton
    Friend WithEvents SlopeNoBenchRadio As Elegant.Ui.RadioButton
    Friend WithEvents OffsetGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OffsetTextBox As Elegant.Ui.TextBox
    Friend WithEvents ZbTextBox As Elegant.Ui.TextBox
    Friend WithEvents ZTextBox As Elegant.Ui.TextBox
    Friend WithEvents ProcessGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StagesRangeRadio As Elegant.Ui.RadioButton
    Friend WithEvents SingleStageRadio As Elegant.Ui.RadioButton
    Friend WithEvents AllStagesRadio As Elegant.Ui.RadioButton
    Friend WithEvents StageCountTextBox As Elegant.Ui.TextBox
    Friend WithEvents StageStartTextBox As Elegant.Ui.TextBox
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button

	Private components As System.ComponentModel.IContainer 'Required by the Windows Form Designer
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
	Friend WithEvents IconImages As System.Windows.Forms.ImageList

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Bench))
		Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
		Me.OffsetCaptionLabel = New System.Windows.Forms.Label
		Me.OffsetUnitLabel = New System.Windows.Forms.Label
		Me.ZbCaptionLabel = New System.Windows.Forms.Label
		Me.HeightUnitLabel = New System.Windows.Forms.Label
		Me.TopCaptionLabel = New System.Windows.Forms.Label
		Me.PreviewPicture = New System.Windows.Forms.PictureBox
		Me.FormSkinner = New Elegant.Ui.FormFrameSkinner
		Me.SlopeGroup = New System.Windows.Forms.GroupBox
		Me.SlopeRightRadio = New Elegant.Ui.RadioButton
		Me.SlopeLeftRadio = New Elegant.Ui.RadioButton
		Me.ParamGroup = New System.Windows.Forms.GroupBox
		Me.AngleRadio = New Elegant.Ui.RadioButton
		Me.AngleTextBox = New Elegant.Ui.TextBox
		Me.ModeRadioAll = New Elegant.Ui.RadioButton
		Me.UnitCaptionLabel = New Elegant.Ui.Label
		Me.HeightTextBox = New Elegant.Ui.TextBox
		Me.RadiusTextBox = New Elegant.Ui.TextBox
		Me.PieceGroup = New System.Windows.Forms.GroupBox
		Me.SlopeNoBenchRadio = New Elegant.Ui.RadioButton
		Me.SlopeBenchRadio = New Elegant.Ui.RadioButton
		Me.BenchRadio = New Elegant.Ui.RadioButton
		Me.OffsetGroup = New System.Windows.Forms.GroupBox
		Me.ZTextBox = New Elegant.Ui.TextBox
		Me.ZbTextBox = New Elegant.Ui.TextBox
		Me.OffsetTextBox = New Elegant.Ui.TextBox
		Me.ProcessGroup = New System.Windows.Forms.GroupBox
		Me.AllStagesRadio = New Elegant.Ui.RadioButton
		Me.SingleStageRadio = New Elegant.Ui.RadioButton
		Me.StagesRangeRadio = New Elegant.Ui.RadioButton
		Me.StageStartTextBox = New Elegant.Ui.TextBox
		Me.StageCountTextBox = New Elegant.Ui.TextBox
		Me.OkButton = New Elegant.Ui.Button
		Me.CancelButton = New Elegant.Ui.Button
		CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SlopeGroup.SuspendLayout()
		Me.ParamGroup.SuspendLayout()
		Me.PieceGroup.SuspendLayout()
		Me.OffsetGroup.SuspendLayout()
		Me.ProcessGroup.SuspendLayout()
		Me.SuspendLayout()
		'
		'ValidationErrors
		'
		Me.ValidationErrors.ContainerControl = Me
		'
		'IconImages
		'
		Me.IconImages.ImageStream = CType(resources.GetObject("IconImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.IconImages.TransparentColor = System.Drawing.Color.Transparent
		Me.IconImages.Images.SetKeyName(0, "")
		Me.IconImages.Images.SetKeyName(1, "")
		Me.IconImages.Images.SetKeyName(2, "")
		Me.IconImages.Images.SetKeyName(3, "")
		Me.IconImages.Images.SetKeyName(4, "")
		Me.IconImages.Images.SetKeyName(5, "")
		'
		'OffsetCaptionLabel
		'
		Me.OffsetCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(42))
		Me.OffsetCaptionLabel.Name = "OffsetCaptionLabel"
		Me.OffsetCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(448), NumericConstants.GetInt(27))
		Me.OffsetCaptionLabel.TabIndex = 0
		Me.OffsetCaptionLabel.Text = "ΣΤΑΘΕΡΟΠΟΙΗΣΗ ΚΑΤΗΓΟΡΩΝ ΕΠΙΦΑΝΕΙΑΣ : "
		Me.OffsetCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'OffsetUnitLabel
		'
		Me.OffsetUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(29), NumericConstants.GetInt(42))
		Me.OffsetUnitLabel.Name = "OffsetUnitLabel"
		Me.OffsetUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
		Me.OffsetUnitLabel.TabIndex = NumericConstants.GetInt(17)
		Me.OffsetUnitLabel.Text = "ΚΑΤΗΓΟΡΩΝ ΕΠΙΦΑΝΕΙΑΣ"
		Me.OffsetUnitLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'ZbCaptionLabel
		'
		Me.ZbCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(14), NumericConstants.GetInt(173))
		Me.ZbCaptionLabel.Name = "ZbCaptionLabel"
		Me.ZbCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
		Me.ZbCaptionLabel.TabIndex = 4
		Me.ZbCaptionLabel.Text = "ΦΟΡΕΑΣ  ΚΑΤΗΓΟΡΩΝ ΕΠΙΦΑΝΕΙΑΣ ="
		Me.ZbCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'HeightUnitLabel
		'
		Me.HeightUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(432), NumericConstants.GetInt(259))
		Me.HeightUnitLabel.Name = "HeightUnitLabel"
		Me.HeightUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(23), NumericConstants.GetInt(27))
		Me.HeightUnitLabel.TabIndex = 5
		Me.HeightUnitLabel.Text = "cm"
		Me.HeightUnitLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'TopCaptionLabel
		'
		Me.TopCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(371), NumericConstants.GetInt(42))
		Me.TopCaptionLabel.Name = "TopCaptionLabel"
		Me.TopCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
		Me.TopCaptionLabel.TabIndex = 3
		Me.TopCaptionLabel.Text = "Ύψος εκσκαφής (Η) :"
		'
		'PreviewPicture
		'
		Me.PreviewPicture.Image = CType(resources.GetObject("PreviewPicture.Image"), System.Drawing.Image)
		Me.PreviewPicture.Location = New System.Drawing.Point(NumericConstants.GetInt(413), NumericConstants.GetInt(23))
		Me.PreviewPicture.Name = "PreviewPicture"
		Me.PreviewPicture.Size = New System.Drawing.Size(NumericConstants.GetInt(375), NumericConstants.GetInt(390))
		Me.PreviewPicture.TabIndex = 3
		Me.PreviewPicture.TabStop = False
		'
		'FormSkinner
		'
		Me.FormSkinner.AllowGlass = False
		Me.FormSkinner.Form = Me
		'
		'SlopeGroup
		'
		Me.SlopeGroup.Controls.Add(Me.SlopeLeftRadio)
		Me.SlopeGroup.Controls.Add(Me.SlopeRightRadio)
		Me.SlopeGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
		Me.SlopeGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(18), 3)
		Me.SlopeGroup.Name = "SlopeGroup"
		Me.SlopeGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(259))
		Me.SlopeGroup.TabIndex = NumericConstants.GetInt(81)
		Me.SlopeGroup.TabStop = False
		Me.SlopeGroup.Text = "ΔΙΑΠΛΑΤΥΣΗ ΚΑΤΑΤΟΜΗΣ "
		'
		'SlopeRightRadio
		'
		Me.SlopeRightRadio.Id = "itm_RB_None"
		Me.SlopeRightRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
		Me.SlopeRightRadio.Name = "SlopeRightRadio"
		Me.SlopeRightRadio.RadioGroupName = "GroupBench"
		Me.SlopeRightRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(352), NumericConstants.GetInt(69))
		Me.SlopeRightRadio.TabIndex = 0
		Me.SlopeRightRadio.Text = "ΧΩΡΙΣ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ΔΙΑΠΛΑΤΥΣΗ"
		'
		'SlopeLeftRadio
		'
		Me.SlopeLeftRadio.Id = "itm_RB_Bench"
		Me.SlopeLeftRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(300), NumericConstants.GetInt(27))
		Me.SlopeLeftRadio.Name = "SlopeLeftRadio"
		Me.SlopeLeftRadio.RadioGroupName = "GroupBench"
		Me.SlopeLeftRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(352), NumericConstants.GetInt(69))
		Me.SlopeLeftRadio.TabIndex = 1
		Me.SlopeLeftRadio.Text = "ΜΕ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ΔΙΑΠΛΑΤΥΣΗ"
		'
		'ParamGroup
		'
		Me.ParamGroup.Controls.Add(Me.RadiusTextBox)
		Me.ParamGroup.Controls.Add(Me.HeightTextBox)
		Me.ParamGroup.Controls.Add(Me.HeightUnitLabel)
		Me.ParamGroup.Controls.Add(Me.UnitCaptionLabel)
		Me.ParamGroup.Controls.Add(Me.ModeRadioAll)
		Me.ParamGroup.Controls.Add(Me.AngleTextBox)
		Me.ParamGroup.Controls.Add(Me.AngleRadio)
		Me.ParamGroup.Controls.Add(Me.TopCaptionLabel)
		Me.ParamGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
		Me.ParamGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(263))
		Me.ParamGroup.Name = "ParamGroup"
		Me.ParamGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(292))
		Me.ParamGroup.TabIndex = NumericConstants.GetInt(82)
		Me.ParamGroup.TabStop = False
		Me.ParamGroup.Text = "ΕΚΣΚΑΦΗ ΟΔΟΥ"
		'
		'AngleRadio
		'
		Me.AngleRadio.Checked = True
		Me.AngleRadio.Id = "itm_RB_Digging_A"
		Me.AngleRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(42))
		Me.AngleRadio.Name = "AngleRadio"
		Me.AngleRadio.RadioGroupName = "GroupDigging"
		Me.AngleRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(334), NumericConstants.GetInt(27))
		Me.AngleRadio.TabIndex = 0
		Me.AngleRadio.Text = "ΚΛΙΣΗ ΕΚΣΚΑΦΗΣ Α (μοίρες) ="
		'
		'AngleTextBox
		'
		Me.AngleTextBox.Id = "itm_TXT_A"
		Me.AngleTextBox.LabelText = ""
		Me.AngleTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(312), NumericConstants.GetInt(27))
		Me.AngleTextBox.Name = "AngleTextBox"
		Me.AngleTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(261), NumericConstants.GetInt(67))
		Me.AngleTextBox.TabIndex = 1
		Me.AngleTextBox.Text = "TextBox1"
		Me.AngleTextBox.TextEditorWidth = NumericConstants.GetInt(39)
		'
		'ModeRadioAll
		'
		Me.ModeRadioAll.Id = "itm_RB_Install_Anchor"
		Me.ModeRadioAll.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(258))
		Me.ModeRadioAll.Name = "ModeRadioAll"
		Me.ModeRadioAll.RadioGroupName = "GroupDigging"
		Me.ModeRadioAll.Size = New System.Drawing.Size(NumericConstants.GetInt(1098), NumericConstants.GetInt(27))
		Me.ModeRadioAll.TabIndex = 4
		Me.ModeRadioAll.Text = "ΠΑΡΑΛΛΗΛΗ ΠΡΟΣ ΤΟΝ ΤΟΙΧΟ ΜΕ ΠΑΡΑΛΛΟΓΡΑΜΜΟ ΚΛΙΣΗ (ΕΦΑΡΜΟΓΗ ΑΓΚΥΡΩΝ)"
		'
		'UnitCaptionLabel
		'
		Me.UnitCaptionLabel.Id = "itm_Lable_YK2"
		Me.UnitCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(443), NumericConstants.GetInt(259))
		Me.UnitCaptionLabel.Name = "UnitCaptionLabel"
		Me.UnitCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
		Me.UnitCaptionLabel.TabIndex = 5
		Me.UnitCaptionLabel.Text = "Υk2 ="
		'
		'HeightTextBox
		'
		Me.HeightTextBox.Id = "itm_TXT_Vk"
		Me.HeightTextBox.LabelText = ""
		Me.HeightTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1531), NumericConstants.GetInt(37))
		Me.HeightTextBox.Name = "HeightTextBox"
		Me.HeightTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(67))
		Me.HeightTextBox.TabIndex = NumericConstants.GetInt(17)
		Me.HeightTextBox.Text = "TextBox1"
		Me.HeightTextBox.TextEditorWidth = NumericConstants.GetInt(72)
		'
		'RadiusTextBox
		'
		Me.RadiusTextBox.Id = "itm_TXT_Hk"
		Me.RadiusTextBox.LabelText = ""
		Me.RadiusTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1373), NumericConstants.GetInt(37))
		Me.RadiusTextBox.Name = "RadiusTextBox"
		Me.RadiusTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(67))
		Me.RadiusTextBox.TabIndex = NumericConstants.GetInt(18)
		Me.RadiusTextBox.Text = "TextBox1"
		Me.RadiusTextBox.TextEditorWidth = NumericConstants.GetInt(72)
		'
		'PieceGroup
		'
		Me.PieceGroup.Controls.Add(Me.BenchRadio)
		Me.PieceGroup.Controls.Add(Me.PreviewPicture)
		Me.PieceGroup.Controls.Add(Me.SlopeBenchRadio)
		Me.PieceGroup.Controls.Add(Me.SlopeNoBenchRadio)
		Me.PieceGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
		Me.PieceGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(1102))
		Me.PieceGroup.Name = "PieceGroup"
		Me.PieceGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(285))
		Me.PieceGroup.TabIndex = NumericConstants.GetInt(256)
		Me.PieceGroup.TabStop = False
		Me.PieceGroup.Text = "ΤΥΠΟΣ ΕΚΣΚΑΦΗΣ ΜΕ ΔΙΑΠΛΑΤΥΣΗ"
		'
		'SlopeNoBenchRadio
		'
		Me.SlopeNoBenchRadio.Id = "itm_RB_Slope_NoBench"
		Me.SlopeNoBenchRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
		Me.SlopeNoBenchRadio.Name = "SlopeNoBenchRadio"
		Me.SlopeNoBenchRadio.RadioGroupName = "GroupDiggingBench"
		Me.SlopeNoBenchRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1526), NumericConstants.GetInt(27))
		Me.SlopeNoBenchRadio.TabIndex = 0
		Me.SlopeNoBenchRadio.Text = "ΚΕΚΛΙΜΕΝΗ ΕΚΣΚΑΦΗ ΜΕ ΕΠΙΦΑΝΕΙΑ ΘΡΑΥΣΗΣ ΟΜΟΣΧΗΜΗ ΜΕ ΤΗ ΔΙΑΠΛΑΤΥΣΗ"
		'
		'SlopeBenchRadio
		'
		Me.SlopeBenchRadio.Id = "itm_RB_SlopeBench_Hidden"
		Me.SlopeBenchRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(79))
		Me.SlopeBenchRadio.Name = "SlopeBenchRadio"
		Me.SlopeBenchRadio.RadioGroupName = "GroupDiggingBench"
		Me.SlopeBenchRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1526), NumericConstants.GetInt(27))
		Me.SlopeBenchRadio.TabIndex = 1
		Me.SlopeBenchRadio.Text = "ΒΑΘΜΙΔΩΤΗ ΚΕΚΛΙΜΕΝΗ ΕΚΣΚΑΦΗ ΜΕ ΕΠΙΦΑΝΕΙΑ ΘΡΑΥΣΗΣ ΚΕΚΛΙΜΕΝΗ"
		'
		'BenchRadio
		'
		Me.BenchRadio.Id = "itm_RB_Bench_normal"
		Me.BenchRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(306))
		Me.BenchRadio.Name = "BenchRadio"
		Me.BenchRadio.RadioGroupName = "GroupDiggingBench"
		Me.BenchRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1526), NumericConstants.GetInt(27))
		Me.BenchRadio.TabIndex = 2
		Me.BenchRadio.Text = "ΚΕΚΛΙΜΕΝΗ ΕΚΣΚΑΦΗ ΜΕ ΕΠΙΦΑΝΕΙΑ ΘΡΑΥΣΗΣ ΠΑΡΑΛΛΗΛΗ ΜΕ ΤΗ ΔΙΑΠΛΑΤΥΣΗ"
		'
		'OffsetGroup
		'
		Me.OffsetGroup.Controls.Add(Me.OffsetTextBox)
		Me.OffsetGroup.Controls.Add(Me.OffsetCaptionLabel)
		Me.OffsetGroup.Controls.Add(Me.OffsetUnitLabel)
		Me.OffsetGroup.Controls.Add(Me.ZbTextBox)
		Me.OffsetGroup.Controls.Add(Me.ZTextBox)
		Me.OffsetGroup.Controls.Add(Me.ZbCaptionLabel)
		Me.OffsetGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
		Me.OffsetGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(464))
		Me.OffsetGroup.Name = "OffsetGroup"
		Me.OffsetGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(295))
		Me.OffsetGroup.TabIndex = NumericConstants.GetInt(257)
		Me.OffsetGroup.TabStop = False
		Me.OffsetGroup.Text = "ΘΕΣΗ ΔΙΑΠΛΑΤΥΣΗΣ"
		'
		'ZTextBox
		'
		Me.ZTextBox.Id = "itm_TXT_Z"
		Me.ZTextBox.LabelText = ""
		Me.ZTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(33), NumericConstants.GetInt(27))
		Me.ZTextBox.Name = "ZTextBox"
		Me.ZTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
		Me.ZTextBox.TabIndex = 0
		Me.ZTextBox.Text = "TextBox1"
		Me.ZTextBox.TextEditorWidth = NumericConstants.GetInt(172)
		'
		'ZbTextBox
		'
		Me.ZbTextBox.Id = "itm_TXT_Zb"
		Me.ZbTextBox.LabelText = ""
		Me.ZbTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(33), NumericConstants.GetInt(172))
		Me.ZbTextBox.Name = "ZbTextBox"
		Me.ZbTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
		Me.ZbTextBox.TabIndex = 1
		Me.ZbTextBox.Text = "TextBox1"
		Me.ZbTextBox.TextEditorWidth = NumericConstants.GetInt(172)
		'
		'OffsetTextBox
		'
		Me.OffsetTextBox.Id = "itm_TXT_Offset"
		Me.OffsetTextBox.LabelText = ""
		Me.OffsetTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(847), NumericConstants.GetInt(27))
		Me.OffsetTextBox.Name = "OffsetTextBox"
		Me.OffsetTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
		Me.OffsetTextBox.TabIndex = 2
		Me.OffsetTextBox.Text = "TextBox1"
		Me.OffsetTextBox.TextEditorWidth = NumericConstants.GetInt(172)
		'
		'ProcessGroup
		'
		Me.ProcessGroup.Controls.Add(Me.StageCountTextBox)
		Me.ProcessGroup.Controls.Add(Me.StageStartTextBox)
		Me.ProcessGroup.Controls.Add(Me.StagesRangeRadio)
		Me.ProcessGroup.Controls.Add(Me.SingleStageRadio)
		Me.ProcessGroup.Controls.Add(Me.AllStagesRadio)
		Me.ProcessGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
		Me.ProcessGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(1541))
		Me.ProcessGroup.Name = "ProcessGroup"
		Me.ProcessGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2159), NumericConstants.GetInt(291))
		Me.ProcessGroup.TabIndex = NumericConstants.GetInt(37)
		Me.ProcessGroup.TabStop = False
		Me.ProcessGroup.Text = "ΠΑΡΑΣΚΕΥΗ"
		'
		'AllStagesRadio
		'
		Me.AllStagesRadio.Id = "itm_RB_All"
		Me.AllStagesRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(27))
		Me.AllStagesRadio.Name = "AllStagesRadio"
		Me.AllStagesRadio.RadioGroupName = "GroupPrepare"
		Me.AllStagesRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(289), NumericConstants.GetInt(27))
		Me.AllStagesRadio.TabIndex = 0
		Me.AllStagesRadio.Text = "ΩΣ   ΤΕΛΟΣ"
		'
		'SingleStageRadio
		'
		Me.SingleStageRadio.Checked = True
		Me.SingleStageRadio.Id = "itm_RB_OneStage"
		Me.SingleStageRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(358), NumericConstants.GetInt(27))
		Me.SingleStageRadio.Name = "SingleStageRadio"
		Me.SingleStageRadio.RadioGroupName = "GroupPrepare"
		Me.SingleStageRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(375), NumericConstants.GetInt(27))
		Me.SingleStageRadio.TabIndex = 1
		Me.SingleStageRadio.Text = "ΜΟΝΟ ΤΗΝ ΤΡΕΧΟΥΣΑ ΦΑΣΗ"
		'
		'StagesRangeRadio
		'
		Me.StagesRangeRadio.Id = "itm_RB_Stages"
		Me.StagesRangeRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(18), NumericConstants.GetInt(256))
		Me.StagesRangeRadio.Name = "StagesRangeRadio"
		Me.StagesRangeRadio.RadioGroupName = "GroupPrepare"
		Me.StagesRangeRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(352), NumericConstants.GetInt(27))
		Me.StagesRangeRadio.TabIndex = 2
		Me.StagesRangeRadio.Text = "ΑΠΟ   ΦΑΣΗ :"
		'
		'StageStartTextBox
		'
		Me.StageStartTextBox.Id = "itm_TXT_stage1"
		Me.StageStartTextBox.LabelText = ""
		Me.StageStartTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(350), NumericConstants.GetInt(79))
		Me.StageStartTextBox.Name = "StageStartTextBox"
		Me.StageStartTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
		Me.StageStartTextBox.TabIndex = 3
		Me.StageStartTextBox.Text = "TextBox1"
		Me.StageStartTextBox.TextEditorWidth = NumericConstants.GetInt(172)
		'
		'StageCountTextBox
		'
		Me.StageCountTextBox.Id = "itm_TXT_stage2"
		Me.StageCountTextBox.LabelText = ""
		Me.StageCountTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(447), NumericConstants.GetInt(79))
		Me.StageCountTextBox.Name = "StageCountTextBox"
		Me.StageCountTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
		Me.StageCountTextBox.TabIndex = 4
		Me.StageCountTextBox.TextEditorWidth = NumericConstants.GetInt(172)
		'
		'OkButton
		'
		Me.OkButton.Id = "itm_Cmd_Ok"
		Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1527), NumericConstants.GetInt(1073))
		Me.OkButton.Name = "OkButton"
		Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
		Me.OkButton.TabIndex = NumericConstants.GetInt(39)
		Me.OkButton.Text = "ΕΦΑΡΜΟΓΗ"
		'
		'CancelButton
		'
		Me.CancelButton.Id = "itm_cmd_Cancel"
		Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1549), NumericConstants.GetInt(1073))
		Me.CancelButton.Name = "CancelButton"
		Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
		Me.CancelButton.TabIndex = NumericConstants.GetInt(172)
		Me.CancelButton.Text = "ΑΚΥΡΟ"
		'
		'FRM_Bench
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, NumericConstants.GetInt(24))
		Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
		Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(1575), NumericConstants.GetInt(797))
		Me.Controls.Add(Me.CancelButton)
		Me.Controls.Add(Me.OkButton)
		Me.Controls.Add(Me.ProcessGroup)
		Me.Controls.Add(Me.OffsetGroup)
		Me.Controls.Add(Me.PieceGroup)
		Me.Controls.Add(Me.ParamGroup)
		Me.Controls.Add(Me.SlopeGroup)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FRM_Bench"
		Me.ShowInTaskbar = False
		Me.Text = ChrW(17057) & ChrW(17355) & ChrW(59799) & ChrW(18018) & ChrW(61665) & ChrW(57915) & ChrW(61123) & ChrW(61301) & ChrW(17047) & ChrW(18035) & ChrW(62250) & ChrW(60142) & ChrW(63500) & ChrW(62403) & ChrW(58931) & ChrW(7038) & ChrW(61587) & ChrW(58667) & ChrW(61118) & ChrW(17121) & ChrW(59649) & ChrW(61344) & ChrW(61327) & ChrW(60464) & ChrW(58507) & ChrW(60639) & ChrW(61438) & ChrW(57289) & ChrW(58819) & ChrW(59981) & ChrW(58883) & ChrW(60750) & ChrW(58340) & ChrW(58972) & ChrW(58681)
		Me.TopMost = True
		CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SlopeGroup.ResumeLayout(False)
		Me.ParamGroup.ResumeLayout(False)
		Me.ParamGroup.PerformLayout()
		Me.PieceGroup.ResumeLayout(False)
		Me.OffsetGroup.ResumeLayout(False)
		Me.ProcessGroup.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
