Partial Class MODIFY_GraphSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MODIFY_GraphSettings))
        Me.SettingsTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.TitleGroup = New System.Windows.Forms.GroupBox()
        Me.TitleCaptionLabel = New System.Windows.Forms.Label()
        Me.ScaleBox = New System.Windows.Forms.TextBox()
        Me.ShowTitleCheck = New System.Windows.Forms.CheckBox()
        Me.TitleTextBox = New System.Windows.Forms.TextBox()
        Me.ThirdPenGroup = New System.Windows.Forms.GroupBox()
        Me.ThirdPenColorButton = New System.Windows.Forms.Button()
        Me.ThirdPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.ThirdPenLabel = New System.Windows.Forms.Label()
        Me.ThirdPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.ThirdPenWidthLabel = New System.Windows.Forms.Label()
        Me.FirstDashList = New System.Windows.Forms.ListBox()
        Me.SecondPenGroup = New System.Windows.Forms.GroupBox()
        Me.SecondPenColorButton = New System.Windows.Forms.Button()
        Me.SecondPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.SecondPenLabel = New System.Windows.Forms.Label()
        Me.SecondPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.SecondPenWidthLabel = New System.Windows.Forms.Label()
        Me.SecondDashList = New System.Windows.Forms.ListBox()
        Me.ScaleGroup = New System.Windows.Forms.GroupBox()
        Me.ScaleLabel = New System.Windows.Forms.Label()
        Me.ScaleTypeCombo = New System.Windows.Forms.ComboBox()
        Me.ScaleTypeLabel = New System.Windows.Forms.Label()
        Me.ScaleValueBox = New System.Windows.Forms.TextBox()
        Me.CustomScaleCheck = New System.Windows.Forms.CheckBox()
        Me.FirstPenGroup = New System.Windows.Forms.GroupBox()
        Me.FirstPenColorButton = New System.Windows.Forms.Button()
        Me.FirstPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.FirstPenLabel = New System.Windows.Forms.Label()
        Me.FirstPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.FirstPenWidthLabel = New System.Windows.Forms.Label()
        Me.ThirdDashList = New System.Windows.Forms.ListBox()
        Me.AxisGroup = New System.Windows.Forms.GroupBox()
        Me.AxisWidthLabel = New System.Windows.Forms.Label()
        Me.AxisStyleCombo = New System.Windows.Forms.ComboBox()
        Me.AxisLabel = New System.Windows.Forms.Label()
        Me.FirstWidthBox = New System.Windows.Forms.TextBox()
        Me.AxisVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.RangeGroup = New System.Windows.Forms.GroupBox()
        Me.YMinBox = New System.Windows.Forms.TextBox()
        Me.RangeNoteLabel = New System.Windows.Forms.Label()
        Me.AxisGridCheck = New System.Windows.Forms.CheckBox()
        Me.XMinBox = New System.Windows.Forms.TextBox()
        Me.XMaxBox = New System.Windows.Forms.TextBox()
        Me.RangeLabel = New System.Windows.Forms.Label()
        Me.RangeHeadingLabel = New System.Windows.Forms.Label()
        Me.SeriesTab = New System.Windows.Forms.TabPage()
        Me.SixthPenGroup = New System.Windows.Forms.GroupBox()
        Me.SixthPenColorButton = New System.Windows.Forms.Button()
        Me.SixthPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.SixthPenLabel = New System.Windows.Forms.Label()
        Me.SixthPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.SixthPenCaptionLabel = New System.Windows.Forms.Label()
        Me.SixthDashList = New System.Windows.Forms.ListBox()
        Me.FifthPenGroup = New System.Windows.Forms.GroupBox()
        Me.FifthPenColorButton = New System.Windows.Forms.Button()
        Me.FifthPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.FifthPenLabel = New System.Windows.Forms.Label()
        Me.FifthPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.FifthPenCaptionLabel = New System.Windows.Forms.Label()
        Me.FifthDashList = New System.Windows.Forms.ListBox()
        Me.FourthPenGroup = New System.Windows.Forms.GroupBox()
        Me.FourthPenColorButton = New System.Windows.Forms.Button()
        Me.FourthPenVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.FourthPenLabel = New System.Windows.Forms.Label()
        Me.FourthPenWidthCombo = New System.Windows.Forms.ComboBox()
        Me.FourthPenCaptionLabel = New System.Windows.Forms.Label()
        Me.FourthDashList = New System.Windows.Forms.ListBox()
        Me.SeriesHeaderGroup = New System.Windows.Forms.GroupBox()
        Me.SeriesCaptionLabel = New System.Windows.Forms.Label()
        Me.ScaleStepBox = New System.Windows.Forms.TextBox()
        Me.TitleVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.ValueCaptionBox = New System.Windows.Forms.TextBox()
        Me.ValueGroup = New System.Windows.Forms.GroupBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ValueStyleCombo = New System.Windows.Forms.ComboBox()
        Me.ValueCaptionLabel = New System.Windows.Forms.Label()
        Me.ValueBox = New System.Windows.Forms.TextBox()
        Me.ValueVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.TrendGroup = New System.Windows.Forms.GroupBox()
        Me.TrendLabel = New System.Windows.Forms.Label()
        Me.TrendStyleCombo = New System.Windows.Forms.ComboBox()
        Me.TrendCaptionLabel = New System.Windows.Forms.Label()
        Me.TrendValueBox = New System.Windows.Forms.TextBox()
        Me.TrendVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.BoundsGroup = New System.Windows.Forms.GroupBox()
        Me.CapValueBox = New System.Windows.Forms.TextBox()
        Me.BoundsLabel = New System.Windows.Forms.Label()
        Me.BoundsVisibleCheck = New System.Windows.Forms.CheckBox()
        Me.BoundsYMinBox = New System.Windows.Forms.TextBox()
        Me.BoundsYMaxBox = New System.Windows.Forms.TextBox()
        Me.BoundsCaptionLabel = New System.Windows.Forms.Label()
        Me.BoundsUnitLabel = New System.Windows.Forms.Label()
        Me.AuxiliaryTab = New System.Windows.Forms.TabPage()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.SettingsTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.TitleGroup.SuspendLayout()
        Me.ThirdPenGroup.SuspendLayout()
        Me.SecondPenGroup.SuspendLayout()
        Me.ScaleGroup.SuspendLayout()
        Me.FirstPenGroup.SuspendLayout()
        Me.AxisGroup.SuspendLayout()
        Me.RangeGroup.SuspendLayout()
        Me.SeriesTab.SuspendLayout()
        Me.SixthPenGroup.SuspendLayout()
        Me.FifthPenGroup.SuspendLayout()
        Me.FourthPenGroup.SuspendLayout()
        Me.SeriesHeaderGroup.SuspendLayout()
        Me.ValueGroup.SuspendLayout()
        Me.TrendGroup.SuspendLayout()
        Me.BoundsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SettingsTabs
        '
        Me.SettingsTabs.Controls.Add(Me.GeneralTab)
        Me.SettingsTabs.Controls.Add(Me.SeriesTab)
        Me.SettingsTabs.Controls.Add(Me.AuxiliaryTab)
        Me.SettingsTabs.Location = New System.Drawing.Point(0, 0)
        Me.SettingsTabs.Name = StringResources.Decode("", 60702)
        Me.SettingsTabs.SelectedIndex = 0
        Me.SettingsTabs.Size = New System.Drawing.Size(NumericConstants.GetInt(2098), NumericConstants.GetInt(803))
        Me.SettingsTabs.TabIndex = 0
        '
        'GeneralTab
        '
        Me.GeneralTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.GeneralTab.Controls.Add(Me.TitleGroup)
        Me.GeneralTab.Controls.Add(Me.ThirdPenGroup)
        Me.GeneralTab.Controls.Add(Me.SecondPenGroup)
        Me.GeneralTab.Controls.Add(Me.ScaleGroup)
        Me.GeneralTab.Controls.Add(Me.FirstPenGroup)
        Me.GeneralTab.Controls.Add(Me.AxisGroup)
        Me.GeneralTab.Controls.Add(Me.RangeGroup)
        Me.GeneralTab.Location = New System.Drawing.Point(4, NumericConstants.GetInt(68))
        Me.GeneralTab.Name = StringResources.Decode("", 58162)
        Me.GeneralTab.Size = New System.Drawing.Size(NumericConstants.GetInt(5269), NumericConstants.GetInt(876))
        Me.GeneralTab.TabIndex = 1
        Me.GeneralTab.Text = StringResources.Decode("", 59820)
        '
        'TitleGroup
        '
        Me.TitleGroup.Controls.Add(Me.TitleCaptionLabel)
        Me.TitleGroup.Controls.Add(Me.ScaleBox)
        Me.TitleGroup.Controls.Add(Me.ShowTitleCheck)
        Me.TitleGroup.Controls.Add(Me.TitleTextBox)
        Me.TitleGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.TitleGroup.Location = New System.Drawing.Point(8, 8)
        Me.TitleGroup.Name = StringResources.Decode("", 58882)
        Me.TitleGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(832), NumericConstants.GetInt(37))
        Me.TitleGroup.TabIndex = 8
        Me.TitleGroup.TabStop = False
        Me.TitleGroup.Text = StringResources.Decode("", 62818)
        '
        'TitleCaptionLabel
        '
        Me.TitleCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2630), NumericConstants.GetInt(27))
        Me.TitleCaptionLabel.Name = StringResources.Decode("", 62862)
        Me.TitleCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(27))
        Me.TitleCaptionLabel.TabIndex = 8
        Me.TitleCaptionLabel.Text = StringResources.Decode("", 63000)
        Me.TitleCaptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ScaleBox
        '
        Me.ScaleBox.Location = New System.Drawing.Point(NumericConstants.GetInt(5165), NumericConstants.GetInt(27))
        Me.ScaleBox.Name = StringResources.Decode("", 58869)
        Me.ScaleBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.ScaleBox.TabIndex = 2
        '
        'ShowTitleCheck
        '
        Me.ShowTitleCheck.Checked = True
        Me.ShowTitleCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowTitleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(1374), NumericConstants.GetInt(27))
        Me.ShowTitleCheck.Name = StringResources.Decode("", 60538)
        Me.ShowTitleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(843), NumericConstants.GetInt(27))
        Me.ShowTitleCheck.TabIndex = 1
        Me.ShowTitleCheck.Text = StringResources.Decode("", 59652)
        '
        'TitleTextBox
        '
        Me.TitleTextBox.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.TitleTextBox.Name = StringResources.Decode("", 61878)
        Me.TitleTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1068), NumericConstants.GetInt(42))
        Me.TitleTextBox.TabIndex = 0
        Me.TitleTextBox.Text = StringResources.Decode("", 62818)
        '
        'ThirdPenGroup
        '
        Me.ThirdPenGroup.Controls.Add(Me.ThirdPenColorButton)
        Me.ThirdPenGroup.Controls.Add(Me.ThirdPenVisibleCheck)
        Me.ThirdPenGroup.Controls.Add(Me.ThirdPenLabel)
        Me.ThirdPenGroup.Controls.Add(Me.ThirdPenWidthCombo)
        Me.ThirdPenGroup.Controls.Add(Me.ThirdPenWidthLabel)
        Me.ThirdPenGroup.Controls.Add(Me.FirstDashList)
        Me.ThirdPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ThirdPenGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(3274), NumericConstants.GetInt(435))
        Me.ThirdPenGroup.Name = StringResources.Decode("", 58091)
        Me.ThirdPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.ThirdPenGroup.TabIndex = 7
        Me.ThirdPenGroup.TabStop = False
        Me.ThirdPenGroup.Text = StringResources.Decode("", 63165)
        '
        'ThirdPenColorButton
        '
        Me.ThirdPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.ThirdPenColorButton.Name = StringResources.Decode("", 62583)
        Me.ThirdPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.ThirdPenColorButton.TabIndex = 5
        Me.ThirdPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'ThirdPenVisibleCheck
        '
        Me.ThirdPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.ThirdPenVisibleCheck.Name = StringResources.Decode("", 63487)
        Me.ThirdPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.ThirdPenVisibleCheck.TabIndex = 4
        Me.ThirdPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'ThirdPenLabel
        '
        Me.ThirdPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.ThirdPenLabel.Name = StringResources.Decode("", 62001)
        Me.ThirdPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.ThirdPenLabel.TabIndex = 3
        Me.ThirdPenLabel.Text = StringResources.Decode("", 61203)
        '
        'ThirdPenWidthCombo
        '
        Me.ThirdPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.ThirdPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.ThirdPenWidthCombo.Name = StringResources.Decode("", 62520)
        Me.ThirdPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.ThirdPenWidthCombo.TabIndex = 2
        Me.ThirdPenWidthCombo.Text = StringResources.Decode("", 59068)
        '
        'ThirdPenWidthLabel
        '
        Me.ThirdPenWidthLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.ThirdPenWidthLabel.Name = StringResources.Decode("", 57474)
        Me.ThirdPenWidthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.ThirdPenWidthLabel.TabIndex = 1
        Me.ThirdPenWidthLabel.Text = StringResources.Decode("", 63206)
        '
        'FirstDashList
        '
        Me.FirstDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.FirstDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.FirstDashList.Name = StringResources.Decode("", 61895)
        Me.FirstDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.FirstDashList.TabIndex = 0
        '
        'SecondPenGroup
        '
        Me.SecondPenGroup.Controls.Add(Me.SecondPenColorButton)
        Me.SecondPenGroup.Controls.Add(Me.SecondPenVisibleCheck)
        Me.SecondPenGroup.Controls.Add(Me.SecondPenLabel)
        Me.SecondPenGroup.Controls.Add(Me.SecondPenWidthCombo)
        Me.SecondPenGroup.Controls.Add(Me.SecondPenWidthLabel)
        Me.SecondPenGroup.Controls.Add(Me.SecondDashList)
        Me.SecondPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SecondPenGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(435))
        Me.SecondPenGroup.Name = StringResources.Decode("", 62296)
        Me.SecondPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.SecondPenGroup.TabIndex = 6
        Me.SecondPenGroup.TabStop = False
        Me.SecondPenGroup.Text = StringResources.Decode("", 62495)
        '
        'SecondPenColorButton
        '
        Me.SecondPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.SecondPenColorButton.Name = StringResources.Decode("", 62800)
        Me.SecondPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.SecondPenColorButton.TabIndex = 5
        Me.SecondPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'SecondPenVisibleCheck
        '
        Me.SecondPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.SecondPenVisibleCheck.Name = StringResources.Decode("", 62105)
        Me.SecondPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.SecondPenVisibleCheck.TabIndex = 4
        Me.SecondPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'SecondPenLabel
        '
        Me.SecondPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.SecondPenLabel.Name = StringResources.Decode("", 61080)
        Me.SecondPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.SecondPenLabel.TabIndex = 3
        Me.SecondPenLabel.Text = StringResources.Decode("", 61203)
        '
        'SecondPenWidthCombo
        '
        Me.SecondPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.SecondPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.SecondPenWidthCombo.Name = StringResources.Decode("", 60407)
        Me.SecondPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.SecondPenWidthCombo.TabIndex = 2
        Me.SecondPenWidthCombo.Text = StringResources.Decode("", 59068)
        '
        'SecondPenWidthLabel
        '
        Me.SecondPenWidthLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.SecondPenWidthLabel.Name = StringResources.Decode("", 61612)
        Me.SecondPenWidthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.SecondPenWidthLabel.TabIndex = 1
        Me.SecondPenWidthLabel.Text = StringResources.Decode("", 63206)
        '
        'SecondDashList
        '
        Me.SecondDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.SecondDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.SecondDashList.Name = StringResources.Decode("", 60998)
        Me.SecondDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.SecondDashList.TabIndex = 0
        '
        'ScaleGroup
        '
        Me.ScaleGroup.Controls.Add(Me.ScaleLabel)
        Me.ScaleGroup.Controls.Add(Me.ScaleTypeCombo)
        Me.ScaleGroup.Controls.Add(Me.ScaleTypeLabel)
        Me.ScaleGroup.Controls.Add(Me.ScaleValueBox)
        Me.ScaleGroup.Controls.Add(Me.CustomScaleCheck)
        Me.ScaleGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ScaleGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(3274), NumericConstants.GetInt(174))
        Me.ScaleGroup.Name = StringResources.Decode("", 60991)
        Me.ScaleGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.ScaleGroup.TabIndex = 5
        Me.ScaleGroup.TabStop = False
        Me.ScaleGroup.Text = StringResources.Decode("", 61887)
        '
        'ScaleLabel
        '
        Me.ScaleLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(77), NumericConstants.GetInt(37))
        Me.ScaleLabel.Name = StringResources.Decode("", 59671)
        Me.ScaleLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.ScaleLabel.TabIndex = 6
        Me.ScaleLabel.Text = StringResources.Decode("", 57670)
        Me.ScaleLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ScaleTypeCombo
        '
        Me.ScaleTypeCombo.Items.AddRange(New Object() {StringResources.Decode("", 58821), StringResources.Decode("", 57726), StringResources.Decode("", 59048), StringResources.Decode("", 59686)})
        Me.ScaleTypeCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.ScaleTypeCombo.Name = StringResources.Decode("", 58546)
        Me.ScaleTypeCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.ScaleTypeCombo.TabIndex = 5
        Me.ScaleTypeCombo.Text = StringResources.Decode("", 57726)
        '
        'ScaleTypeLabel
        '
        Me.ScaleTypeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.ScaleTypeLabel.Name = StringResources.Decode("", 62676)
        Me.ScaleTypeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.ScaleTypeLabel.TabIndex = 4
        Me.ScaleTypeLabel.Text = StringResources.Decode("", 63509)
        Me.ScaleTypeLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ScaleValueBox
        '
        Me.ScaleValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.ScaleValueBox.Name = StringResources.Decode("", 60834)
        Me.ScaleValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.ScaleValueBox.TabIndex = 3
        '
        'CustomScaleCheck
        '
        Me.CustomScaleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(174), NumericConstants.GetInt(291))
        Me.CustomScaleCheck.Name = StringResources.Decode("", 58912)
        Me.CustomScaleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.CustomScaleCheck.TabIndex = 0
        Me.CustomScaleCheck.Text = StringResources.Decode("", 60294)
        '
        'FirstPenGroup
        '
        Me.FirstPenGroup.Controls.Add(Me.FirstPenColorButton)
        Me.FirstPenGroup.Controls.Add(Me.FirstPenVisibleCheck)
        Me.FirstPenGroup.Controls.Add(Me.FirstPenLabel)
        Me.FirstPenGroup.Controls.Add(Me.FirstPenWidthCombo)
        Me.FirstPenGroup.Controls.Add(Me.FirstPenWidthLabel)
        Me.FirstPenGroup.Controls.Add(Me.ThirdDashList)
        Me.FirstPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FirstPenGroup.Location = New System.Drawing.Point(8, NumericConstants.GetInt(435))
        Me.FirstPenGroup.Name = StringResources.Decode("", 63465)
        Me.FirstPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.FirstPenGroup.TabIndex = 4
        Me.FirstPenGroup.TabStop = False
        Me.FirstPenGroup.Text = StringResources.Decode("", 61010)
        '
        'FirstPenColorButton
        '
        Me.FirstPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.FirstPenColorButton.Name = StringResources.Decode("", 63528)
        Me.FirstPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.FirstPenColorButton.TabIndex = 5
        Me.FirstPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'FirstPenVisibleCheck
        '
        Me.FirstPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.FirstPenVisibleCheck.Name = StringResources.Decode("", 59446)
        Me.FirstPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.FirstPenVisibleCheck.TabIndex = 4
        Me.FirstPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'FirstPenLabel
        '
        Me.FirstPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.FirstPenLabel.Name = StringResources.Decode("", 59623)
        Me.FirstPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.FirstPenLabel.TabIndex = 3
        Me.FirstPenLabel.Text = StringResources.Decode("", 61203)
        '
        'FirstPenWidthCombo
        '
        Me.FirstPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.FirstPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.FirstPenWidthCombo.Name = StringResources.Decode("", 59311)
        Me.FirstPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.FirstPenWidthCombo.TabIndex = 2
        Me.FirstPenWidthCombo.Text = StringResources.Decode("", 58821)
        '
        'FirstPenWidthLabel
        '
        Me.FirstPenWidthLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.FirstPenWidthLabel.Name = StringResources.Decode("", 60203)
        Me.FirstPenWidthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.FirstPenWidthLabel.TabIndex = 1
        Me.FirstPenWidthLabel.Text = StringResources.Decode("", 63206)
        '
        'ThirdDashList
        '
        Me.ThirdDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.ThirdDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.ThirdDashList.Name = StringResources.Decode("", 62031)
        Me.ThirdDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.ThirdDashList.TabIndex = 0
        '
        'AxisGroup
        '
        Me.AxisGroup.Controls.Add(Me.AxisWidthLabel)
        Me.AxisGroup.Controls.Add(Me.AxisStyleCombo)
        Me.AxisGroup.Controls.Add(Me.AxisLabel)
        Me.AxisGroup.Controls.Add(Me.FirstWidthBox)
        Me.AxisGroup.Controls.Add(Me.AxisVisibleCheck)
        Me.AxisGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.AxisGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(174))
        Me.AxisGroup.Name = StringResources.Decode("", 60079)
        Me.AxisGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.AxisGroup.TabIndex = 1
        Me.AxisGroup.TabStop = False
        Me.AxisGroup.Text = StringResources.Decode("", 61116)
        '
        'AxisWidthLabel
        '
        Me.AxisWidthLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(37))
        Me.AxisWidthLabel.Name = StringResources.Decode("", 60093)
        Me.AxisWidthLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.AxisWidthLabel.TabIndex = 6
        Me.AxisWidthLabel.Text = StringResources.Decode("", 57670)
        Me.AxisWidthLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'AxisStyleCombo
        '
        Me.AxisStyleCombo.Items.AddRange(New Object() {StringResources.Decode("", 58821), StringResources.Decode("", 57726), StringResources.Decode("", 59048), StringResources.Decode("", 59686)})
        Me.AxisStyleCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.AxisStyleCombo.Name = StringResources.Decode("", 59469)
        Me.AxisStyleCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.AxisStyleCombo.TabIndex = 5
        Me.AxisStyleCombo.Text = StringResources.Decode("", 59048)
        '
        'AxisLabel
        '
        Me.AxisLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(27), NumericConstants.GetInt(27))
        Me.AxisLabel.Name = StringResources.Decode("", 58700)
        Me.AxisLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.AxisLabel.TabIndex = 4
        Me.AxisLabel.Text = StringResources.Decode("", 63509)
        Me.AxisLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'FirstWidthBox
        '
        Me.FirstWidthBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.FirstWidthBox.Name = StringResources.Decode("", 63503)
        Me.FirstWidthBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.FirstWidthBox.TabIndex = 3
        '
        'AxisVisibleCheck
        '
        Me.AxisVisibleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(174), NumericConstants.GetInt(291))
        Me.AxisVisibleCheck.Name = StringResources.Decode("", 58767)
        Me.AxisVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.AxisVisibleCheck.TabIndex = 0
        Me.AxisVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'RangeGroup
        '
        Me.RangeGroup.Controls.Add(Me.YMinBox)
        Me.RangeGroup.Controls.Add(Me.RangeNoteLabel)
        Me.RangeGroup.Controls.Add(Me.AxisGridCheck)
        Me.RangeGroup.Controls.Add(Me.XMinBox)
        Me.RangeGroup.Controls.Add(Me.XMaxBox)
        Me.RangeGroup.Controls.Add(Me.RangeLabel)
        Me.RangeGroup.Controls.Add(Me.RangeHeadingLabel)
        Me.RangeGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.RangeGroup.Location = New System.Drawing.Point(8, NumericConstants.GetInt(174))
        Me.RangeGroup.Name = StringResources.Decode("", 57956)
        Me.RangeGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.RangeGroup.TabIndex = 0
        Me.RangeGroup.TabStop = False
        Me.RangeGroup.Text = StringResources.Decode("", 57691)
        '
        'YMinBox
        '
        Me.YMinBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(291))
        Me.YMinBox.Name = StringResources.Decode("", 59429)
        Me.YMinBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.YMinBox.TabIndex = 6
        '
        'RangeNoteLabel
        '
        Me.RangeNoteLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(291))
        Me.RangeNoteLabel.Name = StringResources.Decode("", 60824)
        Me.RangeNoteLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(70))
        Me.RangeNoteLabel.TabIndex = 5
        Me.RangeNoteLabel.Text = StringResources.Decode("", 57754)
        Me.RangeNoteLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'AxisGridCheck
        '
        Me.AxisGridCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(27), NumericConstants.GetInt(305))
        Me.AxisGridCheck.Name = StringResources.Decode("", 63150)
        Me.AxisGridCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(403), NumericConstants.GetInt(27))
        Me.AxisGridCheck.TabIndex = 4
        Me.AxisGridCheck.Text = StringResources.Decode("", 62570)
        '
        'XMinBox
        '
        Me.XMinBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.XMinBox.Name = StringResources.Decode("", 63359)
        Me.XMinBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.XMinBox.TabIndex = 3
        '
        'XMaxBox
        '
        Me.XMaxBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.XMaxBox.Name = StringResources.Decode("", 61748)
        Me.XMaxBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.XMaxBox.TabIndex = 2
        '
        'RangeLabel
        '
        Me.RangeLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(37))
        Me.RangeLabel.Name = StringResources.Decode("", 62858)
        Me.RangeLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.RangeLabel.TabIndex = 1
        Me.RangeLabel.Text = StringResources.Decode("", 63496)
        Me.RangeLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'RangeHeadingLabel
        '
        Me.RangeHeadingLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.RangeHeadingLabel.Name = StringResources.Decode("", 61169)
        Me.RangeHeadingLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.RangeHeadingLabel.TabIndex = 0
        Me.RangeHeadingLabel.Text = StringResources.Decode("", 63507)
        Me.RangeHeadingLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'SeriesTab
        '
        Me.SeriesTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.SeriesTab.Controls.Add(Me.SixthPenGroup)
        Me.SeriesTab.Controls.Add(Me.FifthPenGroup)
        Me.SeriesTab.Controls.Add(Me.FourthPenGroup)
        Me.SeriesTab.Controls.Add(Me.SeriesHeaderGroup)
        Me.SeriesTab.Controls.Add(Me.ValueGroup)
        Me.SeriesTab.Controls.Add(Me.TrendGroup)
        Me.SeriesTab.Controls.Add(Me.BoundsGroup)
        Me.SeriesTab.Location = New System.Drawing.Point(4, NumericConstants.GetInt(68))
        Me.SeriesTab.Name = StringResources.Decode("", 57544)
        Me.SeriesTab.Size = New System.Drawing.Size(NumericConstants.GetInt(5269), NumericConstants.GetInt(876))
        Me.SeriesTab.TabIndex = 2
        Me.SeriesTab.Text = StringResources.Decode("", 59437)
        '
        'SixthPenGroup
        '
        Me.SixthPenGroup.Controls.Add(Me.SixthPenColorButton)
        Me.SixthPenGroup.Controls.Add(Me.SixthPenVisibleCheck)
        Me.SixthPenGroup.Controls.Add(Me.SixthPenLabel)
        Me.SixthPenGroup.Controls.Add(Me.SixthPenWidthCombo)
        Me.SixthPenGroup.Controls.Add(Me.SixthPenCaptionLabel)
        Me.SixthPenGroup.Controls.Add(Me.SixthDashList)
        Me.SixthPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SixthPenGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(3274), NumericConstants.GetInt(435))
        Me.SixthPenGroup.Name = StringResources.Decode("", 59854)
        Me.SixthPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.SixthPenGroup.TabIndex = NumericConstants.GetInt(26)
        Me.SixthPenGroup.TabStop = False
        Me.SixthPenGroup.Text = StringResources.Decode("", 63165)
        '
        'SixthPenColorButton
        '
        Me.SixthPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.SixthPenColorButton.Name = StringResources.Decode("", 62471)
        Me.SixthPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.SixthPenColorButton.TabIndex = 5
        Me.SixthPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'SixthPenVisibleCheck
        '
        Me.SixthPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.SixthPenVisibleCheck.Name = StringResources.Decode("", 62341)
        Me.SixthPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.SixthPenVisibleCheck.TabIndex = 4
        Me.SixthPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'SixthPenLabel
        '
        Me.SixthPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.SixthPenLabel.Name = StringResources.Decode("", 60072)
        Me.SixthPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.SixthPenLabel.TabIndex = 3
        Me.SixthPenLabel.Text = StringResources.Decode("", 61203)
        '
        'SixthPenWidthCombo
        '
        Me.SixthPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.SixthPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.SixthPenWidthCombo.Name = StringResources.Decode("", 62347)
        Me.SixthPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.SixthPenWidthCombo.TabIndex = 2
        Me.SixthPenWidthCombo.Text = StringResources.Decode("", 59068)
        '
        'SixthPenCaptionLabel
        '
        Me.SixthPenCaptionLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.SixthPenCaptionLabel.Name = StringResources.Decode("", 58256)
        Me.SixthPenCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.SixthPenCaptionLabel.TabIndex = 1
        Me.SixthPenCaptionLabel.Text = StringResources.Decode("", 63206)
        '
        'SixthDashList
        '
        Me.SixthDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.SixthDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.SixthDashList.Name = StringResources.Decode("", 59284)
        Me.SixthDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.SixthDashList.TabIndex = 0
        '
        'FifthPenGroup
        '
        Me.FifthPenGroup.Controls.Add(Me.FifthPenColorButton)
        Me.FifthPenGroup.Controls.Add(Me.FifthPenVisibleCheck)
        Me.FifthPenGroup.Controls.Add(Me.FifthPenLabel)
        Me.FifthPenGroup.Controls.Add(Me.FifthPenWidthCombo)
        Me.FifthPenGroup.Controls.Add(Me.FifthPenCaptionLabel)
        Me.FifthPenGroup.Controls.Add(Me.FifthDashList)
        Me.FifthPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FifthPenGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(435))
        Me.FifthPenGroup.Name = StringResources.Decode("", 58143)
        Me.FifthPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.FifthPenGroup.TabIndex = NumericConstants.GetInt(25)
        Me.FifthPenGroup.TabStop = False
        Me.FifthPenGroup.Text = StringResources.Decode("", 62495)
        '
        'FifthPenColorButton
        '
        Me.FifthPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.FifthPenColorButton.Name = StringResources.Decode("", 57817)
        Me.FifthPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.FifthPenColorButton.TabIndex = 5
        Me.FifthPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'FifthPenVisibleCheck
        '
        Me.FifthPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.FifthPenVisibleCheck.Name = StringResources.Decode("", 60380)
        Me.FifthPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.FifthPenVisibleCheck.TabIndex = 4
        Me.FifthPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'FifthPenLabel
        '
        Me.FifthPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.FifthPenLabel.Name = StringResources.Decode("", 57902)
        Me.FifthPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.FifthPenLabel.TabIndex = 3
        Me.FifthPenLabel.Text = StringResources.Decode("", 61203)
        '
        'FifthPenWidthCombo
        '
        Me.FifthPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.FifthPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.FifthPenWidthCombo.Name = StringResources.Decode("", 63074)
        Me.FifthPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.FifthPenWidthCombo.TabIndex = 2
        Me.FifthPenWidthCombo.Text = StringResources.Decode("", 59068)
        '
        'FifthPenCaptionLabel
        '
        Me.FifthPenCaptionLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.FifthPenCaptionLabel.Name = StringResources.Decode("", 60780)
        Me.FifthPenCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.FifthPenCaptionLabel.TabIndex = 1
        Me.FifthPenCaptionLabel.Text = StringResources.Decode("", 63206)
        '
        'FifthDashList
        '
        Me.FifthDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.FifthDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.FifthDashList.Name = StringResources.Decode("", 62631)
        Me.FifthDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.FifthDashList.TabIndex = 0
        '
        'FourthPenGroup
        '
        Me.FourthPenGroup.Controls.Add(Me.FourthPenColorButton)
        Me.FourthPenGroup.Controls.Add(Me.FourthPenVisibleCheck)
        Me.FourthPenGroup.Controls.Add(Me.FourthPenLabel)
        Me.FourthPenGroup.Controls.Add(Me.FourthPenWidthCombo)
        Me.FourthPenGroup.Controls.Add(Me.FourthPenCaptionLabel)
        Me.FourthPenGroup.Controls.Add(Me.FourthDashList)
        Me.FourthPenGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FourthPenGroup.Location = New System.Drawing.Point(8, NumericConstants.GetInt(435))
        Me.FourthPenGroup.Name = StringResources.Decode("", 57386)
        Me.FourthPenGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.FourthPenGroup.TabIndex = NumericConstants.GetInt(24)
        Me.FourthPenGroup.TabStop = False
        Me.FourthPenGroup.Text = StringResources.Decode("", 61010)
        '
        'FourthPenColorButton
        '
        Me.FourthPenColorButton.Location = New System.Drawing.Point(8, NumericConstants.GetInt(364))
        Me.FourthPenColorButton.Name = StringResources.Decode("", 62469)
        Me.FourthPenColorButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.FourthPenColorButton.TabIndex = 5
        Me.FourthPenColorButton.Text = StringResources.Decode("", 60134)
        '
        'FourthPenVisibleCheck
        '
        Me.FourthPenVisibleCheck.Location = New System.Drawing.Point(8, NumericConstants.GetInt(390))
        Me.FourthPenVisibleCheck.Name = StringResources.Decode("", 58322)
        Me.FourthPenVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(70))
        Me.FourthPenVisibleCheck.TabIndex = 4
        Me.FourthPenVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'FourthPenLabel
        '
        Me.FourthPenLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(27))
        Me.FourthPenLabel.Name = StringResources.Decode("", 59287)
        Me.FourthPenLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(27))
        Me.FourthPenLabel.TabIndex = 3
        Me.FourthPenLabel.Text = StringResources.Decode("", 61203)
        '
        'FourthPenWidthCombo
        '
        Me.FourthPenWidthCombo.Items.AddRange(New Object() {StringResources.Decode("", 59068), StringResources.Decode("", 58821), StringResources.Decode("", 61235), StringResources.Decode("", 58189), StringResources.Decode("", 57726), StringResources.Decode("", 62002), StringResources.Decode("", 60986), StringResources.Decode("", 60649), StringResources.Decode("", 58118), StringResources.Decode("", 59048)})
        Me.FourthPenWidthCombo.Location = New System.Drawing.Point(8, NumericConstants.GetInt(77))
        Me.FourthPenWidthCombo.Name = StringResources.Decode("", 58312)
        Me.FourthPenWidthCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(67))
        Me.FourthPenWidthCombo.TabIndex = 2
        Me.FourthPenWidthCombo.Text = StringResources.Decode("", 58821)
        '
        'FourthPenCaptionLabel
        '
        Me.FourthPenCaptionLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.FourthPenCaptionLabel.Name = StringResources.Decode("", 57803)
        Me.FourthPenCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.FourthPenCaptionLabel.TabIndex = 1
        Me.FourthPenCaptionLabel.Text = StringResources.Decode("", 63206)
        '
        'FourthDashList
        '
        Me.FourthDashList.Items.AddRange(New Object() {StringResources.Decode("", 63372), StringResources.Decode("", 57553), StringResources.Decode("", 60877), StringResources.Decode("", 61133), StringResources.Decode("", 62552)})
        Me.FourthDashList.Location = New System.Drawing.Point(NumericConstants.GetInt(331), NumericConstants.GetInt(77))
        Me.FourthDashList.Name = StringResources.Decode("", 58011)
        Me.FourthDashList.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(312))
        Me.FourthDashList.TabIndex = 0
        '
        'SeriesHeaderGroup
        '
        Me.SeriesHeaderGroup.Controls.Add(Me.SeriesCaptionLabel)
        Me.SeriesHeaderGroup.Controls.Add(Me.ScaleStepBox)
        Me.SeriesHeaderGroup.Controls.Add(Me.TitleVisibleCheck)
        Me.SeriesHeaderGroup.Controls.Add(Me.ValueCaptionBox)
        Me.SeriesHeaderGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SeriesHeaderGroup.Location = New System.Drawing.Point(8, 8)
        Me.SeriesHeaderGroup.Name = StringResources.Decode("", 60997)
        Me.SeriesHeaderGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(832), NumericConstants.GetInt(37))
        Me.SeriesHeaderGroup.TabIndex = NumericConstants.GetInt(23)
        Me.SeriesHeaderGroup.TabStop = False
        Me.SeriesHeaderGroup.Text = StringResources.Decode("", 62818)
        '
        'SeriesCaptionLabel
        '
        Me.SeriesCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(2630), NumericConstants.GetInt(27))
        Me.SeriesCaptionLabel.Name = StringResources.Decode("", 58401)
        Me.SeriesCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(27))
        Me.SeriesCaptionLabel.TabIndex = 9
        Me.SeriesCaptionLabel.Text = StringResources.Decode("", 63000)
        Me.SeriesCaptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ScaleStepBox
        '
        Me.ScaleStepBox.Location = New System.Drawing.Point(NumericConstants.GetInt(5165), NumericConstants.GetInt(27))
        Me.ScaleStepBox.Name = StringResources.Decode("", 57875)
        Me.ScaleStepBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.ScaleStepBox.TabIndex = 4
        '
        'TitleVisibleCheck
        '
        Me.TitleVisibleCheck.Checked = True
        Me.TitleVisibleCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TitleVisibleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(1374), NumericConstants.GetInt(27))
        Me.TitleVisibleCheck.Name = StringResources.Decode("", 57410)
        Me.TitleVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(843), NumericConstants.GetInt(27))
        Me.TitleVisibleCheck.TabIndex = 3
        Me.TitleVisibleCheck.Text = StringResources.Decode("", 59652)
        '
        'ValueCaptionBox
        '
        Me.ValueCaptionBox.Location = New System.Drawing.Point(8, NumericConstants.GetInt(27))
        Me.ValueCaptionBox.Name = StringResources.Decode("", 62257)
        Me.ValueCaptionBox.Size = New System.Drawing.Size(NumericConstants.GetInt(1068), NumericConstants.GetInt(42))
        Me.ValueCaptionBox.TabIndex = 0
        Me.ValueCaptionBox.Text = StringResources.Decode("", 62818)
        '
        'ValueGroup
        '
        Me.ValueGroup.Controls.Add(Me.ValueLabel)
        Me.ValueGroup.Controls.Add(Me.ValueStyleCombo)
        Me.ValueGroup.Controls.Add(Me.ValueCaptionLabel)
        Me.ValueGroup.Controls.Add(Me.ValueBox)
        Me.ValueGroup.Controls.Add(Me.ValueVisibleCheck)
        Me.ValueGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ValueGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(3274), NumericConstants.GetInt(174))
        Me.ValueGroup.Name = StringResources.Decode("", 60533)
        Me.ValueGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.ValueGroup.TabIndex = NumericConstants.GetInt(22)
        Me.ValueGroup.TabStop = False
        Me.ValueGroup.Text = StringResources.Decode("", 61887)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(77), NumericConstants.GetInt(37))
        Me.ValueLabel.Name = StringResources.Decode("", 60223)
        Me.ValueLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.ValueLabel.TabIndex = 6
        Me.ValueLabel.Text = StringResources.Decode("", 57670)
        Me.ValueLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ValueStyleCombo
        '
        Me.ValueStyleCombo.Items.AddRange(New Object() {StringResources.Decode("", 58821), StringResources.Decode("", 57726), StringResources.Decode("", 59048), StringResources.Decode("", 59686)})
        Me.ValueStyleCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.ValueStyleCombo.Name = StringResources.Decode("", 61055)
        Me.ValueStyleCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.ValueStyleCombo.TabIndex = 5
        Me.ValueStyleCombo.Text = StringResources.Decode("", 57726)
        '
        'ValueCaptionLabel
        '
        Me.ValueCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.ValueCaptionLabel.Name = StringResources.Decode("", 57863)
        Me.ValueCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.ValueCaptionLabel.TabIndex = 4
        Me.ValueCaptionLabel.Text = StringResources.Decode("", 63509)
        Me.ValueCaptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ValueBox
        '
        Me.ValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.ValueBox.Name = StringResources.Decode("", 63282)
        Me.ValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.ValueBox.TabIndex = 3
        '
        'ValueVisibleCheck
        '
        Me.ValueVisibleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(174), NumericConstants.GetInt(291))
        Me.ValueVisibleCheck.Name = StringResources.Decode("", 60518)
        Me.ValueVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(27))
        Me.ValueVisibleCheck.TabIndex = 0
        Me.ValueVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'TrendGroup
        '
        Me.TrendGroup.Controls.Add(Me.TrendLabel)
        Me.TrendGroup.Controls.Add(Me.TrendStyleCombo)
        Me.TrendGroup.Controls.Add(Me.TrendCaptionLabel)
        Me.TrendGroup.Controls.Add(Me.TrendValueBox)
        Me.TrendGroup.Controls.Add(Me.TrendVisibleCheck)
        Me.TrendGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.TrendGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(450), NumericConstants.GetInt(174))
        Me.TrendGroup.Name = StringResources.Decode("", 62705)
        Me.TrendGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.TrendGroup.TabIndex = NumericConstants.GetInt(21)
        Me.TrendGroup.TabStop = False
        Me.TrendGroup.Text = StringResources.Decode("", 61116)
        '
        'TrendLabel
        '
        Me.TrendLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(37))
        Me.TrendLabel.Name = StringResources.Decode("", 62547)
        Me.TrendLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.TrendLabel.TabIndex = 6
        Me.TrendLabel.Text = StringResources.Decode("", 57670)
        Me.TrendLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TrendStyleCombo
        '
        Me.TrendStyleCombo.Items.AddRange(New Object() {StringResources.Decode("", 58821), StringResources.Decode("", 57726), StringResources.Decode("", 59048), StringResources.Decode("", 59686)})
        Me.TrendStyleCombo.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.TrendStyleCombo.Name = StringResources.Decode("", 61600)
        Me.TrendStyleCombo.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(67))
        Me.TrendStyleCombo.TabIndex = 5
        Me.TrendStyleCombo.Text = StringResources.Decode("", 59048)
        '
        'TrendCaptionLabel
        '
        Me.TrendCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(27), NumericConstants.GetInt(27))
        Me.TrendCaptionLabel.Name = StringResources.Decode("", 58450)
        Me.TrendCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(37), NumericConstants.GetInt(27))
        Me.TrendCaptionLabel.TabIndex = 4
        Me.TrendCaptionLabel.Text = StringResources.Decode("", 63509)
        Me.TrendCaptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'TrendValueBox
        '
        Me.TrendValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.TrendValueBox.Name = StringResources.Decode("", 59467)
        Me.TrendValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.TrendValueBox.TabIndex = 3
        '
        'TrendVisibleCheck
        '
        Me.TrendVisibleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(174), NumericConstants.GetInt(291))
        Me.TrendVisibleCheck.Name = StringResources.Decode("", 62794)
        Me.TrendVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.TrendVisibleCheck.TabIndex = 0
        Me.TrendVisibleCheck.Text = StringResources.Decode("", 60294)
        '
        'BoundsGroup
        '
        Me.BoundsGroup.Controls.Add(Me.CapValueBox)
        Me.BoundsGroup.Controls.Add(Me.BoundsLabel)
        Me.BoundsGroup.Controls.Add(Me.BoundsVisibleCheck)
        Me.BoundsGroup.Controls.Add(Me.BoundsYMinBox)
        Me.BoundsGroup.Controls.Add(Me.BoundsYMaxBox)
        Me.BoundsGroup.Controls.Add(Me.BoundsCaptionLabel)
        Me.BoundsGroup.Controls.Add(Me.BoundsUnitLabel)
        Me.BoundsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.BoundsGroup.Location = New System.Drawing.Point(8, NumericConstants.GetInt(174))
        Me.BoundsGroup.Name = StringResources.Decode("", 60257)
        Me.BoundsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(435), NumericConstants.GetInt(34))
        Me.BoundsGroup.TabIndex = 9
        Me.BoundsGroup.TabStop = False
        Me.BoundsGroup.Text = StringResources.Decode("", 57691)
        '
        'CapValueBox
        '
        Me.CapValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(291))
        Me.CapValueBox.Name = StringResources.Decode("", 62884)
        Me.CapValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.CapValueBox.TabIndex = 6
        '
        'BoundsLabel
        '
        Me.BoundsLabel.Location = New System.Drawing.Point(8, NumericConstants.GetInt(291))
        Me.BoundsLabel.Name = StringResources.Decode("", 61259)
        Me.BoundsLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(70))
        Me.BoundsLabel.TabIndex = 5
        Me.BoundsLabel.Text = StringResources.Decode("", 60091)
        Me.BoundsLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'BoundsVisibleCheck
        '
        Me.BoundsVisibleCheck.Location = New System.Drawing.Point(NumericConstants.GetInt(27), NumericConstants.GetInt(305))
        Me.BoundsVisibleCheck.Name = StringResources.Decode("", 58656)
        Me.BoundsVisibleCheck.Size = New System.Drawing.Size(NumericConstants.GetInt(403), NumericConstants.GetInt(27))
        Me.BoundsVisibleCheck.TabIndex = 4
        Me.BoundsVisibleCheck.Text = StringResources.Decode("", 62570)
        '
        'BoundsYMinBox
        '
        Me.BoundsYMinBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(37))
        Me.BoundsYMinBox.Name = StringResources.Decode("", 62731)
        Me.BoundsYMinBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.BoundsYMinBox.TabIndex = 3
        '
        'BoundsYMaxBox
        '
        Me.BoundsYMaxBox.Location = New System.Drawing.Point(NumericConstants.GetInt(291), NumericConstants.GetInt(27))
        Me.BoundsYMaxBox.Name = StringResources.Decode("", 62018)
        Me.BoundsYMaxBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.BoundsYMaxBox.TabIndex = 2
        '
        'BoundsCaptionLabel
        '
        Me.BoundsCaptionLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(37))
        Me.BoundsCaptionLabel.Name = StringResources.Decode("", 60417)
        Me.BoundsCaptionLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.BoundsCaptionLabel.TabIndex = 1
        Me.BoundsCaptionLabel.Text = StringResources.Decode("", 63496)
        Me.BoundsCaptionLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'BoundsUnitLabel
        '
        Me.BoundsUnitLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(70), NumericConstants.GetInt(27))
        Me.BoundsUnitLabel.Name = StringResources.Decode("", 59145)
        Me.BoundsUnitLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(77), NumericConstants.GetInt(27))
        Me.BoundsUnitLabel.TabIndex = 0
        Me.BoundsUnitLabel.Text = StringResources.Decode("", 63507)
        Me.BoundsUnitLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'AuxiliaryTab
        '
        Me.AuxiliaryTab.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.AuxiliaryTab.Location = New System.Drawing.Point(4, NumericConstants.GetInt(68))
        Me.AuxiliaryTab.Name = StringResources.Decode("", 62241)
        Me.AuxiliaryTab.Size = New System.Drawing.Size(NumericConstants.GetInt(5269), NumericConstants.GetInt(876))
        Me.AuxiliaryTab.TabIndex = 3
        Me.AuxiliaryTab.Text = StringResources.Decode("", 61141)
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2151), NumericConstants.GetInt(1557))
        Me.CancelButton.Name = StringResources.Decode("", 61198)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(70))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(24)
        Me.CancelButton.Text = StringResources.Decode("", 61555)
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(5165), NumericConstants.GetInt(1557))
        Me.OkButton.Name = StringResources.Decode("", 61088)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(390), NumericConstants.GetInt(70))
        Me.OkButton.TabIndex = NumericConstants.GetInt(23)
        Me.OkButton.Text = StringResources.Decode("", 63742)
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'MODIFY_GraphSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, NumericConstants.GetInt(24))
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2145), NumericConstants.GetInt(2630))
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.SettingsTabs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(StringResources.Decode("", 58054)), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringResources.Decode("", 62804)
        Me.Text = StringResources.Decode("", 59448)
        Me.SettingsTabs.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.TitleGroup.ResumeLayout(False)
        Me.TitleGroup.PerformLayout()
        Me.ThirdPenGroup.ResumeLayout(False)
        Me.SecondPenGroup.ResumeLayout(False)
        Me.ScaleGroup.ResumeLayout(False)
        Me.ScaleGroup.PerformLayout()
        Me.FirstPenGroup.ResumeLayout(False)
        Me.AxisGroup.ResumeLayout(False)
        Me.AxisGroup.PerformLayout()
        Me.RangeGroup.ResumeLayout(False)
        Me.RangeGroup.PerformLayout()
        Me.SeriesTab.ResumeLayout(False)
        Me.SixthPenGroup.ResumeLayout(False)
        Me.FifthPenGroup.ResumeLayout(False)
        Me.FourthPenGroup.ResumeLayout(False)
        Me.SeriesHeaderGroup.ResumeLayout(False)
        Me.SeriesHeaderGroup.PerformLayout()
        Me.ValueGroup.ResumeLayout(False)
        Me.ValueGroup.PerformLayout()
        Me.TrendGroup.ResumeLayout(False)
        Me.TrendGroup.PerformLayout()
        Me.BoundsGroup.ResumeLayout(False)
        Me.BoundsGroup.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SettingsTabs As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents SeriesTab As System.Windows.Forms.TabPage
    Friend WithEvents AuxiliaryTab As System.Windows.Forms.TabPage
    Friend WithEvents RangeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RangeHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents RangeLabel As System.Windows.Forms.Label
    Friend WithEvents XMaxBox As System.Windows.Forms.TextBox
    Friend WithEvents XMinBox As System.Windows.Forms.TextBox
    Friend WithEvents RangeNoteLabel As System.Windows.Forms.Label
    Friend WithEvents AxisGroup As System.Windows.Forms.GroupBox
    Friend WithEvents YMinBox As System.Windows.Forms.TextBox
    Friend WithEvents AxisLabel As System.Windows.Forms.Label
    Friend WithEvents AxisWidthLabel As System.Windows.Forms.Label
    Friend WithEvents FirstPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstPenLabel As System.Windows.Forms.Label
    Friend WithEvents FirstPenWidthLabel As System.Windows.Forms.Label
    Friend WithEvents ScaleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ScaleLabel As System.Windows.Forms.Label
    Friend WithEvents ScaleTypeLabel As System.Windows.Forms.Label
    Friend WithEvents SecondPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SecondPenLabel As System.Windows.Forms.Label
    Friend WithEvents SecondPenWidthLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ThirdPenLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdPenWidthLabel As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents TitleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SeriesHeaderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ValueGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents ValueCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents TrendGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TrendLabel As System.Windows.Forms.Label
    Friend WithEvents TrendCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents BoundsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BoundsLabel As System.Windows.Forms.Label
    Friend WithEvents BoundsCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents BoundsUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SixthPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SixthPenLabel As System.Windows.Forms.Label
    Friend WithEvents SixthPenCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents FifthPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FifthPenLabel As System.Windows.Forms.Label
    Friend WithEvents FifthPenCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents FourthPenGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FourthPenLabel As System.Windows.Forms.Label
    Friend WithEvents FourthPenCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ShowTitleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TitleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstDashList As System.Windows.Forms.ListBox
    Friend WithEvents SecondDashList As System.Windows.Forms.ListBox
    Friend WithEvents ThirdDashList As System.Windows.Forms.ListBox
    Friend WithEvents FirstWidthBox As System.Windows.Forms.TextBox
    Friend WithEvents AxisGridCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ScaleBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents CustomScaleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AxisStyleCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AxisVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ThirdPenColorButton As System.Windows.Forms.Button
    Friend WithEvents ThirdPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SecondPenColorButton As System.Windows.Forms.Button
    Friend WithEvents SecondPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FirstPenColorButton As System.Windows.Forms.Button
    Friend WithEvents ValueCaptionBox As System.Windows.Forms.TextBox
    Friend WithEvents CapValueBox As System.Windows.Forms.TextBox
    Friend WithEvents BoundsVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BoundsYMinBox As System.Windows.Forms.TextBox
    Friend WithEvents BoundsYMaxBox As System.Windows.Forms.TextBox
    Friend WithEvents FifthPenColorButton As System.Windows.Forms.Button
    Friend WithEvents FifthPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FifthPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FourthPenColorButton As System.Windows.Forms.Button
    Friend WithEvents FourthPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FourthPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FourthDashList As System.Windows.Forms.ListBox
    Friend WithEvents SixthPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SixthDashList As System.Windows.Forms.ListBox
    Friend WithEvents FifthDashList As System.Windows.Forms.ListBox
    Friend WithEvents ValueStyleCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TrendStyleCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TrendValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TrendVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SixthPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FirstPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SecondPenWidthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FirstPenVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ScaleValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ScaleTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ScaleStepBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleVisibleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SeriesCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SixthPenColorButton As System.Windows.Forms.Button
End Class
