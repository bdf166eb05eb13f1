Partial Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Tiebacks))
        Me.ErrorDisplay = New System.Windows.Forms.ErrorProvider(Me._components)
        Me.NameBox = New System.Windows.Forms.TextBox()
        Me.ConcreteMaterialLabel = New System.Windows.Forms.Label()
        Me.PressureTextBox = New System.Windows.Forms.TextBox()
        Me.SeventhLabel = New System.Windows.Forms.Label()
        Me.PressureCheckBox = New System.Windows.Forms.CheckBox()
        Me.Ca1Label = New System.Windows.Forms.Label()
        Me.Clim2Label = New System.Windows.Forms.Label()
        Me.Ca2TextBox = New System.Windows.Forms.TextBox()
        Me.Clim1Box = New System.Windows.Forms.TextBox()
        Me.Ca1TextBox = New System.Windows.Forms.TextBox()
        Me.Clim1TextBox = New System.Windows.Forms.TextBox()
        Me.UseAdhesionCheckBox = New System.Windows.Forms.CheckBox()
        Me.CdensLabel = New System.Windows.Forms.Label()
        Me.CdensTextBox = New System.Windows.Forms.TextBox()
        Me.CdensCheckBox = New System.Windows.Forms.CheckBox()
        Me.TenthLabel = New System.Windows.Forms.Label()
        Me.DfrdensTextBox = New System.Windows.Forms.TextBox()
        Me.FrDensityCheckBox = New System.Windows.Forms.CheckBox()
        Me.FsGeoBox = New System.Windows.Forms.TextBox()
        Me.UseWireCheck = New System.Windows.Forms.CheckBox()
        Me.FallGeoLabel = New System.Windows.Forms.Label()
        Me.FallTextBox = New System.Windows.Forms.TextBox()
        Me.EleventhLabel = New System.Windows.Forms.Label()
        Me.TwelfthLabel = New System.Windows.Forms.Label()
        Me.FmaxLabel = New System.Windows.Forms.Label()
        Me.FallDisplayTextBox = New System.Windows.Forms.TextBox()
        Me.AfreeLabel = New System.Windows.Forms.Label()
        Me.FallGeoTextBox = New System.Windows.Forms.TextBox()
        Me.UserGeoCapCheckBox = New System.Windows.Forms.CheckBox()
        Me.ThirteenthLabel = New System.Windows.Forms.Label()
        Me.FourteenthLabel = New System.Windows.Forms.Label()
        Me.AfixLabel = New System.Windows.Forms.Label()
        Me.FmaxTextBox = New System.Windows.Forms.TextBox()
        Me.RedLimitMaxBox = New System.Windows.Forms.TextBox()
        Me.FifteenthLabel = New System.Windows.Forms.Label()
        Me.FsGeoLabel = New System.Windows.Forms.Label()
        Me.AllStrTextBox = New System.Windows.Forms.TextBox()
        Me.FreeColorButton = New System.Windows.Forms.Button()
        Me.FixColorButton = New System.Windows.Forms.Button()
        Me.RedDesignLoadBox = New System.Windows.Forms.TextBox()
        Me.RedLMinBox = New System.Windows.Forms.TextBox()
        Me.SixteenthLabel = New System.Windows.Forms.Label()
        Me.RebarMaterialLabel = New System.Windows.Forms.Label()
        Me.RebarMaterialCombo = New System.Windows.Forms.ComboBox()
        Me.FyLabel = New System.Windows.Forms.Label()
        Me.BarNameCombo = New System.Windows.Forms.ComboBox()
        Me.FyComboBox = New System.Windows.Forms.ComboBox()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.AfreeTextBox = New System.Windows.Forms.TextBox()
        Me.PressureLabel = New System.Windows.Forms.Label()
        Me.NstrandsTextBox = New System.Windows.Forms.TextBox()
        Me.NstrandsLabel = New System.Windows.Forms.Label()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.EfreeTextBox = New System.Windows.Forms.TextBox()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.EfreeLabel = New System.Windows.Forms.Label()
        Me.DstrandCombo = New System.Windows.Forms.ComboBox()
        Me.RebarGradeLabel = New System.Windows.Forms.Label()
        Me.ConcreteMaterialCombo = New System.Windows.Forms.ComboBox()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.AfixBox = New System.Windows.Forms.TextBox()
        Me.EfreeUnitLabel = New System.Windows.Forms.Label()
        Me.SixthLabel = New System.Windows.Forms.Label()
        Me.EfixTextBox = New System.Windows.Forms.TextBox()
        Me.DfixUnitLabel = New System.Windows.Forms.Label()
        Me.EighthLabel = New System.Windows.Forms.Label()
        Me.FcTextBox = New System.Windows.Forms.TextBox()
        Me.DfixLabel = New System.Windows.Forms.Label()
        Me.NinthLabel = New System.Windows.Forms.Label()
        Me.DfixTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.TiebackListLabel = New System.Windows.Forms.Label()
        Me.NewButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.TiebackList = New System.Windows.Forms.ListBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.DataTab = New System.Windows.Forms.TabPage()
        Me.MaterialGroup = New System.Windows.Forms.GroupBox()
        Me.ImportCaption = New System.Windows.Forms.Label()
        Me.LoadGroup = New System.Windows.Forms.GroupBox()
        Me.RadioGroup = New System.Windows.Forms.GroupBox()
        Me.PanelTwo = New System.Windows.Forms.Panel()
        Me.PanelThree = New System.Windows.Forms.Panel()
        Me.StrandCountBox = New System.Windows.Forms.TextBox()
        Me.StrandCountLabel = New System.Windows.Forms.Label()
        Me.AdvancedCaption = New System.Windows.Forms.Label()
        Me.PanelFour = New System.Windows.Forms.Panel()
        Me.InternalCaption = New System.Windows.Forms.Label()
        Me.StrandCountCaption = New System.Windows.Forms.Label()
        Me.InternalUnitLabel = New System.Windows.Forms.Label()
        Me.DinternalTextBox = New System.Windows.Forms.TextBox()
        Me.PanelOne = New System.Windows.Forms.Panel()
        Me.ImportUnitLabel = New System.Windows.Forms.Label()
        Me.TypeOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.TypeRadioOne = New System.Windows.Forms.RadioButton()
        Me.TypeRadioTwo = New System.Windows.Forms.RadioButton()
        Me.TypeRadioThree = New System.Windows.Forms.RadioButton()
        Me.GeometryGroup = New System.Windows.Forms.GroupBox()
        Me.DetailsTab = New System.Windows.Forms.TabPage()
        Me.GeoGroup = New System.Windows.Forms.GroupBox()
        Me.SpacingGroup = New System.Windows.Forms.GroupBox()
        Me.AdhesionPanel = New System.Windows.Forms.Panel()
        Me.AnchorGroup = New System.Windows.Forms.GroupBox()
        Me.GeoDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.AdvancedGeoToggle = New Elegant.Ui.ToggleButton()
        Me.DetailGroup = New System.Windows.Forms.GroupBox()
        Me.TiebackTab = New System.Windows.Forms.TabPage()
        Me.OptionGroup = New System.Windows.Forms.GroupBox()
        Me.TypeGroup = New System.Windows.Forms.GroupBox()
        Me.IxxTextBox = New System.Windows.Forms.TextBox()
        Me.IxxCaption = New System.Windows.Forms.Label()
        Me.IxxUnitLabel = New System.Windows.Forms.Label()
        Me.IxxNoteLabel = New System.Windows.Forms.Label()
        Me.IxxCopyTextBox = New System.Windows.Forms.TextBox()
        Me.SxxTextBox = New System.Windows.Forms.TextBox()
        Me.SxxCaption = New System.Windows.Forms.Label()
        Me.SxxUnitLabel = New System.Windows.Forms.Label()
        Me.ZxxCaption = New System.Windows.Forms.Label()
        Me.BarGroup = New System.Windows.Forms.GroupBox()
        Me.ResultGroup = New System.Windows.Forms.GroupBox()
        Me.NoteGroup = New System.Windows.Forms.GroupBox()
        Me.SupportGroup = New System.Windows.Forms.GroupBox()
        Me.ContentPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ImportButton = New Elegant.Ui.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.UnitsGroup = New System.Windows.Forms.GroupBox()
        Me.UnitsPanel = New System.Windows.Forms.Panel()
        Me.OptionPanel = New System.Windows.Forms.Panel()
        CType(Me.ErrorDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTabs.SuspendLayout()
        Me.DataTab.SuspendLayout()
        Me.MaterialGroup.SuspendLayout()
        Me.LoadGroup.SuspendLayout()
        Me.RadioGroup.SuspendLayout()
        Me.PanelTwo.SuspendLayout()
        Me.PanelThree.SuspendLayout()
        Me.PanelFour.SuspendLayout()
        Me.PanelOne.SuspendLayout()
        Me.TypeOptionsGroup.SuspendLayout()
        Me.GeometryGroup.SuspendLayout()
        Me.DetailsTab.SuspendLayout()
        Me.GeoGroup.SuspendLayout()
        Me.SpacingGroup.SuspendLayout()
        Me.AdhesionPanel.SuspendLayout()
        Me.AnchorGroup.SuspendLayout()
        Me.GeoDetailsGroup.SuspendLayout()
        Me.DetailGroup.SuspendLayout()
        Me.TiebackTab.SuspendLayout()
        Me.OptionGroup.SuspendLayout()
        Me.TypeGroup.SuspendLayout()
        Me.BarGroup.SuspendLayout()
        Me.ResultGroup.SuspendLayout()
        Me.NoteGroup.SuspendLayout()
        Me.SupportGroup.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.UnitsGroup.SuspendLayout()
        Me.UnitsPanel.SuspendLayout()
        Me.OptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorDisplay
        '
        Me.ErrorDisplay.ContainerControl = Me
        Me.ErrorDisplay.DataMember = ""
        '
        'NameBox
        '
        Me.NameBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NameBox.Location = New System.Drawing.Point(2, 27)
        Me.NameBox.Name = "NameBox"
        Me.NameBox.Size = New System.Drawing.Size(790, 42)
        Me.NameBox.TabIndex = 1
        '
        'ConcreteMaterialLabel
        '
        Me.ConcreteMaterialLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ConcreteMaterialLabel.Location = New System.Drawing.Point(2, 77)
        Me.ConcreteMaterialLabel.Name = "ConcreteMaterialLabel"
        Me.ConcreteMaterialLabel.Size = New System.Drawing.Size(790, 259)
        Me.ConcreteMaterialLabel.TabIndex = 20
        Me.ConcreteMaterialLabel.Text = "Name of users for the last time save with this templates"
        '
        'PressureTextBox
        '
        Me.PressureTextBox.Enabled = False
        Me.PressureTextBox.Location = New System.Drawing.Point(61, 26)
        Me.PressureTextBox.Name = "PressureTextBox"
        Me.PressureTextBox.Size = New System.Drawing.Size(174, 42)
        Me.PressureTextBox.TabIndex = 2
        Me.PressureTextBox.Text = "0"
        '
        'SeventhLabel
        '
        Me.SeventhLabel.Location = New System.Drawing.Point(870, 28)
        Me.SeventhLabel.Name = "SeventhLabel"
        Me.SeventhLabel.Size = New System.Drawing.Size(70, 27)
        Me.SeventhLabel.TabIndex = 19
        Me.SeventhLabel.Text = "L4 (m)"
        '
        'PressureCheckBox
        '
        Me.PressureCheckBox.Location = New System.Drawing.Point(24, 27)
        Me.PressureCheckBox.Name = "PressureCheckBox"
        Me.PressureCheckBox.Size = New System.Drawing.Size(1096, 27)
        Me.PressureCheckBox.TabIndex = 1
        Me.PressureCheckBox.Text = "Is SubGrade Gamma Effective for calculate pressure 62a above SubGrade?"
        '
        'Ca1Label
        '
        Me.Ca1Label.Location = New System.Drawing.Point(17, 331)
        Me.Ca1Label.Name = "Ca1Label"
        Me.Ca1Label.Size = New System.Drawing.Size(174, 27)
        Me.Ca1Label.TabIndex = 21
        Me.Ca1Label.Text = "Friction Angle 1"
        Me.Ca1Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Clim2Label
        '
        Me.Clim2Label.Location = New System.Drawing.Point(2, 262)
        Me.Clim2Label.Name = "Clim2Label"
        Me.Clim2Label.Size = New System.Drawing.Size(174, 27)
        Me.Clim2Label.TabIndex = 20
        Me.Clim2Label.Text = "Infinite Retained"
        Me.Clim2Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ca2TextBox
        '
        Me.Ca2TextBox.Location = New System.Drawing.Point(287, 333)
        Me.Ca2TextBox.Name = "Ca2TextBox"
        Me.Ca2TextBox.Size = New System.Drawing.Size(174, 42)
        Me.Ca2TextBox.TabIndex = 19
        Me.Ca2TextBox.Text = "0"
        '
        'Clim1Box
        '
        Me.Clim1Box.Location = New System.Drawing.Point(294, 333)
        Me.Clim1Box.Name = "Clim1Box"
        Me.Clim1Box.Size = New System.Drawing.Size(174, 42)
        Me.Clim1Box.TabIndex = 18
        Me.Clim1Box.Text = "60"
        '
        'Ca1TextBox
        '
        Me.Ca1TextBox.Location = New System.Drawing.Point(287, 262)
        Me.Ca1TextBox.Name = "Ca1TextBox"
        Me.Ca1TextBox.Size = New System.Drawing.Size(174, 42)
        Me.Ca1TextBox.TabIndex = 17
        Me.Ca1TextBox.Text = "0"
        '
        'Clim1TextBox
        '
        Me.Clim1TextBox.Location = New System.Drawing.Point(294, 262)
        Me.Clim1TextBox.Name = "Clim1TextBox"
        Me.Clim1TextBox.Size = New System.Drawing.Size(174, 42)
        Me.Clim1TextBox.TabIndex = 16
        Me.Clim1TextBox.Text = "45"
        '
        'UseAdhesionCheckBox
        '
        Me.UseAdhesionCheckBox.Location = New System.Drawing.Point(21, 173)
        Me.UseAdhesionCheckBox.Name = "UseAdhesionCheckBox"
        Me.UseAdhesionCheckBox.Size = New System.Drawing.Size(33, 78)
        Me.UseAdhesionCheckBox.TabIndex = 2
        Me.UseAdhesionCheckBox.Text = "Is disLocationAngle gammaD used for computing active stress gammaD?"
        '
        'CdensLabel
        '
        Me.CdensLabel.Location = New System.Drawing.Point(36, 25)
        Me.CdensLabel.Name = "CdensLabel"
        Me.CdensLabel.Size = New System.Drawing.Size(390, 77)
        Me.CdensLabel.TabIndex = 3
        Me.CdensLabel.Text = "Input: Ground Stress (Sum of kn/m3 * meter )"
        Me.CdensLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CdensTextBox
        '
        Me.CdensTextBox.Location = New System.Drawing.Point(894, 67)
        Me.CdensTextBox.Name = "CdensTextBox"
        Me.CdensTextBox.Size = New System.Drawing.Size(174, 42)
        Me.CdensTextBox.TabIndex = 0
        Me.CdensTextBox.Text = "+0.0 kn/m2"
        Me.HelpToolTip.SetToolTip(Me.CdensTextBox, "Eh = KA * Gammas * Z + Eh_Sustained")
        Me.CdensTextBox.Visible = False
        '
        'CdensCheckBox
        '
        Me.CdensCheckBox.Location = New System.Drawing.Point(21, 67)
        Me.CdensCheckBox.Name = "CdensCheckBox"
        Me.CdensCheckBox.Size = New System.Drawing.Size(34, 27)
        Me.CdensCheckBox.TabIndex = 1
        Me.CdensCheckBox.Text = "Is EHtransfer Controlled?"
        '
        'TenthLabel
        '
        Me.TenthLabel.Location = New System.Drawing.Point(263, 25)
        Me.TenthLabel.Name = "TenthLabel"
        Me.TenthLabel.Size = New System.Drawing.Size(294, 77)
        Me.TenthLabel.TabIndex = 15
        Me.TenthLabel.Tag = "Find the final pressure distribution by plotting the free body diagram"
        Me.TenthLabel.Text = "Controlled by EH transfer (Constant)"
        Me.TenthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DfrdensTextBox
        '
        Me.DfrdensTextBox.Location = New System.Drawing.Point(894, 66)
        Me.DfrdensTextBox.Name = "DfrdensTextBox"
        Me.DfrdensTextBox.Size = New System.Drawing.Size(174, 42)
        Me.DfrdensTextBox.TabIndex = 0
        Me.DfrdensTextBox.Text = "+0.0 kn/m2"
        Me.HelpToolTip.SetToolTip(Me.DfrdensTextBox, "Eh = KA * Gammas * Z + Eh_Sustained")
        Me.DfrdensTextBox.Visible = False
        '
        'FrDensityCheckBox
        '
        Me.FrDensityCheckBox.Location = New System.Drawing.Point(21, 66)
        Me.FrDensityCheckBox.Name = "FrDensityCheckBox"
        Me.FrDensityCheckBox.Size = New System.Drawing.Size(34, 27)
        Me.FrDensityCheckBox.TabIndex = 1
        Me.FrDensityCheckBox.Text = "Is EHtransfer Controlled?"
        '
        'FsGeoBox
        '
        Me.FsGeoBox.Location = New System.Drawing.Point(24, 26)
        Me.FsGeoBox.Name = "FsGeoBox"
        Me.FsGeoBox.Size = New System.Drawing.Size(174, 42)
        Me.FsGeoBox.TabIndex = 1
        Me.FsGeoBox.Text = "0.0 kn/m2"
        Me.HelpToolTip.SetToolTip(Me.FsGeoBox, "Eh = KA * Gammas * Z + Eh_Sustained")
        '
        'UseWireCheck
        '
        Me.UseWireCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UseWireCheck.ForeColor = System.Drawing.Color.Red
        Me.UseWireCheck.Location = New System.Drawing.Point(2, 27)
        Me.UseWireCheck.Name = "UseWireCheck"
        Me.UseWireCheck.Size = New System.Drawing.Size(2277, 306)
        Me.UseWireCheck.TabIndex = 16
        Me.UseWireCheck.Text = "GroundWater Table(1)"
        Me.UseWireCheck.UseVisualStyleBackColor = True
        '
        'FallGeoLabel
        '
        Me.FallGeoLabel.Location = New System.Drawing.Point(313, 27)
        Me.FallGeoLabel.Name = "FallGeoLabel"
        Me.FallGeoLabel.Size = New System.Drawing.Size(293, 14)
        Me.FallGeoLabel.TabIndex = 1
        Me.FallGeoLabel.Text = "GravitationalWaterTable(2 or 3)"
        Me.FallGeoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FallTextBox
        '
        Me.FallTextBox.Location = New System.Drawing.Point(304, 27)
        Me.FallTextBox.Name = "FallTextBox"
        Me.FallTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FallTextBox.TabIndex = 2
        '
        'EleventhLabel
        '
        Me.EleventhLabel.Location = New System.Drawing.Point(1530, 27)
        Me.EleventhLabel.Name = "EleventhLabel"
        Me.EleventhLabel.Size = New System.Drawing.Size(70, 27)
        Me.EleventhLabel.TabIndex = 16
        Me.EleventhLabel.Text = "L3 (m)"
        '
        'TwelfthLabel
        '
        Me.TwelfthLabel.Location = New System.Drawing.Point(874, 14)
        Me.TwelfthLabel.Name = "TwelfthLabel"
        Me.TwelfthLabel.Size = New System.Drawing.Size(70, 27)
        Me.TwelfthLabel.TabIndex = 15
        Me.TwelfthLabel.Text = "L3 (m)"
        '
        'FmaxLabel
        '
        Me.FmaxLabel.Location = New System.Drawing.Point(2, 27)
        Me.FmaxLabel.Name = "FmaxLabel"
        Me.FmaxLabel.Size = New System.Drawing.Size(54, 14)
        Me.FmaxLabel.TabIndex = 0
        Me.FmaxLabel.Text = "Water Density"
        Me.FmaxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FallDisplayTextBox
        '
        Me.FallDisplayTextBox.Location = New System.Drawing.Point(875, 27)
        Me.FallDisplayTextBox.Name = "FallDisplayTextBox"
        Me.FallDisplayTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FallDisplayTextBox.TabIndex = 3
        '
        'AfreeLabel
        '
        Me.AfreeLabel.Location = New System.Drawing.Point(377, 78)
        Me.AfreeLabel.Name = "AfreeLabel"
        Me.AfreeLabel.Size = New System.Drawing.Size(261, 66)
        Me.AfreeLabel.TabIndex = 1
        Me.AfreeLabel.Text = "GravitationalWaterTable(2 or 3)"
        Me.AfreeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FallGeoTextBox
        '
        Me.FallGeoTextBox.Location = New System.Drawing.Point(304, 78)
        Me.FallGeoTextBox.Name = "FallGeoTextBox"
        Me.FallGeoTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FallGeoTextBox.TabIndex = 2
        '
        'UserGeoCapCheckBox
        '
        Me.UserGeoCapCheckBox.Location = New System.Drawing.Point(14, 27)
        Me.UserGeoCapCheckBox.Name = "UserGeoCapCheckBox"
        Me.UserGeoCapCheckBox.Size = New System.Drawing.Size(450, 27)
        Me.UserGeoCapCheckBox.TabIndex = 17
        Me.UserGeoCapCheckBox.Text = "Is UnderGroundWaterTable active?"
        '
        'ThirteenthLabel
        '
        Me.ThirteenthLabel.Location = New System.Drawing.Point(1530, 78)
        Me.ThirteenthLabel.Name = "ThirteenthLabel"
        Me.ThirteenthLabel.Size = New System.Drawing.Size(70, 27)
        Me.ThirteenthLabel.TabIndex = 16
        Me.ThirteenthLabel.Text = "L3 (m)"
        '
        'FourteenthLabel
        '
        Me.FourteenthLabel.Location = New System.Drawing.Point(874, 78)
        Me.FourteenthLabel.Name = "FourteenthLabel"
        Me.FourteenthLabel.Size = New System.Drawing.Size(70, 27)
        Me.FourteenthLabel.TabIndex = 15
        Me.FourteenthLabel.Text = "L3 (m)"
        '
        'AfixLabel
        '
        Me.AfixLabel.Location = New System.Drawing.Point(17, 79)
        Me.AfixLabel.Name = "AfixLabel"
        Me.AfixLabel.Size = New System.Drawing.Size(173, 26)
        Me.AfixLabel.TabIndex = 0
        Me.AfixLabel.Text = "Water Density"
        Me.AfixLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FmaxTextBox
        '
        Me.FmaxTextBox.Location = New System.Drawing.Point(875, 78)
        Me.FmaxTextBox.Name = "FmaxTextBox"
        Me.FmaxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FmaxTextBox.TabIndex = 3
        '
        'RedLimitMaxBox
        '
        Me.RedLimitMaxBox.Location = New System.Drawing.Point(5231, 174)
        Me.RedLimitMaxBox.Name = "RedLimitMaxBox"
        Me.RedLimitMaxBox.Size = New System.Drawing.Size(37, 42)
        Me.RedLimitMaxBox.TabIndex = 3
        Me.RedLimitMaxBox.Text = "0"
        Me.RedLimitMaxBox.Visible = False
        '
        'FifteenthLabel
        '
        Me.FifteenthLabel.Location = New System.Drawing.Point(452, 174)
        Me.FifteenthLabel.Name = "FifteenthLabel"
        Me.FifteenthLabel.Size = New System.Drawing.Size(260, 27)
        Me.FifteenthLabel.TabIndex = 0
        Me.FifteenthLabel.Text = "Controlled by Sigma Fb (kn/m2) "
        Me.FifteenthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.FifteenthLabel.Visible = False
        '
        'FsGeoLabel
        '
        Me.FsGeoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FsGeoLabel.Location = New System.Drawing.Point(19, 27)
        Me.FsGeoLabel.Name = "FsGeoLabel"
        Me.FsGeoLabel.Size = New System.Drawing.Size(299, 42)
        Me.FsGeoLabel.TabIndex = 0
        Me.FsGeoLabel.Text = "Force Added Before Effective Stress Computation"
        Me.FsGeoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AllStrTextBox
        '
        Me.AllStrTextBox.Location = New System.Drawing.Point(875, 27)
        Me.AllStrTextBox.Name = "AllStrTextBox"
        Me.AllStrTextBox.Size = New System.Drawing.Size(174, 42)
        Me.AllStrTextBox.TabIndex = 1
        Me.AllStrTextBox.Text = "+0.0 kn/m2"
        '
        'FreeColorButton
        '
        Me.FreeColorButton.ForeColor = System.Drawing.Color.Red
        Me.FreeColorButton.Location = New System.Drawing.Point(377, 25)
        Me.FreeColorButton.Name = "FreeColorButton"
        Me.FreeColorButton.Size = New System.Drawing.Size(375, 70)
        Me.FreeColorButton.TabIndex = 0
        Me.FreeColorButton.Text = "ScourDepth(ft)"
        '
        'FixColorButton
        '
        Me.FixColorButton.Location = New System.Drawing.Point(17, 25)
        Me.FixColorButton.Name = "FixColorButton"
        Me.FixColorButton.Size = New System.Drawing.Size(1099, 70)
        Me.FixColorButton.TabIndex = 1
        Me.FixColorButton.Text = "Find Effective Force At Depth (Kips/ft)"
        '
        'RedDesignLoadBox
        '
        Me.RedDesignLoadBox.Location = New System.Drawing.Point(5231, 78)
        Me.RedDesignLoadBox.Name = "RedDesignLoadBox"
        Me.RedDesignLoadBox.Size = New System.Drawing.Size(37, 42)
        Me.RedDesignLoadBox.TabIndex = 19
        Me.RedDesignLoadBox.Text = "0"
        Me.RedDesignLoadBox.Visible = False
        '
        'RedLMinBox
        '
        Me.RedLMinBox.Location = New System.Drawing.Point(5231, 25)
        Me.RedLMinBox.Name = "RedLMinBox"
        Me.RedLMinBox.Size = New System.Drawing.Size(37, 42)
        Me.RedLMinBox.TabIndex = 16
        Me.RedLMinBox.Text = "0"
        Me.RedLMinBox.Visible = False
        '
        'SixteenthLabel
        '
        Me.SixteenthLabel.Location = New System.Drawing.Point(2144, 78)
        Me.SixteenthLabel.Name = "SixteenthLabel"
        Me.SixteenthLabel.Size = New System.Drawing.Size(390, 27)
        Me.SixteenthLabel.TabIndex = 18
        Me.SixteenthLabel.Text = "Continue"
        Me.SixteenthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SixteenthLabel.Visible = False
        '
        'RebarMaterialLabel
        '
        Me.RebarMaterialLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RebarMaterialLabel.Location = New System.Drawing.Point(2, 25)
        Me.RebarMaterialLabel.Name = "RebarMaterialLabel"
        Me.RebarMaterialLabel.Size = New System.Drawing.Size(309, 14)
        Me.RebarMaterialLabel.TabIndex = 77
        Me.RebarMaterialLabel.Text = "List Limits Calculation"
        Me.RebarMaterialLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RebarMaterialCombo
        '
        Me.RebarMaterialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RebarMaterialCombo.FormattingEnabled = True
        Me.RebarMaterialCombo.Location = New System.Drawing.Point(586, 25)
        Me.RebarMaterialCombo.Name = "RebarMaterialCombo"
        Me.RebarMaterialCombo.Size = New System.Drawing.Size(309, 67)
        Me.RebarMaterialCombo.TabIndex = 76
        '
        'FyLabel
        '
        Me.FyLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FyLabel.Location = New System.Drawing.Point(17, 20)
        Me.FyLabel.Name = "FyLabel"
        Me.FyLabel.Size = New System.Drawing.Size(313, 14)
        Me.FyLabel.TabIndex = 174
        Me.FyLabel.Text = "Font Setting Legend"
        Me.FyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BarNameCombo
        '
        Me.BarNameCombo.Location = New System.Drawing.Point(893, 19)
        Me.BarNameCombo.Name = "BarNameCombo"
        Me.BarNameCombo.Size = New System.Drawing.Size(291, 67)
        Me.BarNameCombo.TabIndex = 261
        '
        'FyComboBox
        '
        Me.FyComboBox.Enabled = False
        Me.FyComboBox.Items.AddRange(New Object() {"Item 1", "Item 2", "Item 3", "Item 4", "Axial Tension Force Layer (KN/M)"})
        Me.FyComboBox.Location = New System.Drawing.Point(1543, 66)
        Me.FyComboBox.Name = "FyComboBox"
        Me.FyComboBox.Size = New System.Drawing.Size(291, 67)
        Me.FyComboBox.TabIndex = 68
        Me.FyComboBox.Text = "Axial Tension Force Layer (KN/M)"
        '
        'FirstLabel
        '
        Me.FirstLabel.Location = New System.Drawing.Point(382, 21)
        Me.FirstLabel.Name = "FirstLabel"
        Me.FirstLabel.Size = New System.Drawing.Size(77, 27)
        Me.FirstLabel.TabIndex = 67
        Me.FirstLabel.Text = "Chainage"
        '
        'AfreeTextBox
        '
        Me.AfreeTextBox.Location = New System.Drawing.Point(284, 19)
        Me.AfreeTextBox.Name = "AfreeTextBox"
        Me.AfreeTextBox.Size = New System.Drawing.Size(174, 42)
        Me.AfreeTextBox.TabIndex = 42
        '
        'PressureLabel
        '
        Me.PressureLabel.Location = New System.Drawing.Point(21, 21)
        Me.PressureLabel.Name = "PressureLabel"
        Me.PressureLabel.Size = New System.Drawing.Size(1582, 27)
        Me.PressureLabel.TabIndex = 66
        Me.PressureLabel.Text = "Pressure"
        Me.PressureLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NstrandsTextBox
        '
        Me.NstrandsTextBox.Location = New System.Drawing.Point(794, 81)
        Me.NstrandsTextBox.Name = "NstrandsTextBox"
        Me.NstrandsTextBox.Size = New System.Drawing.Size(259, 42)
        Me.NstrandsTextBox.TabIndex = 14
        '
        'NstrandsLabel
        '
        Me.NstrandsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 5.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NstrandsLabel.Location = New System.Drawing.Point(2, 3)
        Me.NstrandsLabel.Name = "NstrandsLabel"
        Me.NstrandsLabel.Size = New System.Drawing.Size(586, 74)
        Me.NstrandsLabel.TabIndex = 27
        Me.NstrandsLabel.Text = "  Total Weight"
        Me.NstrandsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SecondLabel
        '
        Me.SecondLabel.Location = New System.Drawing.Point(382, 18)
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Size = New System.Drawing.Size(70, 27)
        Me.SecondLabel.TabIndex = 26
        Me.SecondLabel.Text = "Total"
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Location = New System.Drawing.Point(429, 258)
        Me.ThirdLabel.Name = "ThirdLabel"
        Me.ThirdLabel.Size = New System.Drawing.Size(77, 27)
        Me.ThirdLabel.TabIndex = 25
        Me.ThirdLabel.Text = "second"
        '
        'EfreeTextBox
        '
        Me.EfreeTextBox.Enabled = False
        Me.EfreeTextBox.Location = New System.Drawing.Point(1543, 172)
        Me.EfreeTextBox.Name = "EfreeTextBox"
        Me.EfreeTextBox.Size = New System.Drawing.Size(174, 42)
        Me.EfreeTextBox.TabIndex = 24
        '
        'FourthLabel
        '
        Me.FourthLabel.Location = New System.Drawing.Point(1067, 66)
        Me.FourthLabel.Name = "FourthLabel"
        Me.FourthLabel.Size = New System.Drawing.Size(257, 27)
        Me.FourthLabel.TabIndex = 21
        Me.FourthLabel.Text = "second"
        '
        'EfreeLabel
        '
        Me.EfreeLabel.Location = New System.Drawing.Point(417, 66)
        Me.EfreeLabel.Name = "EfreeLabel"
        Me.EfreeLabel.Size = New System.Drawing.Size(27, 27)
        Me.EfreeLabel.TabIndex = 19
        Me.EfreeLabel.Text = "top"
        Me.EfreeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DstrandCombo
        '
        Me.DstrandCombo.Items.AddRange(New Object() {"Type 1", "Type 2", "Type 3", "Type 4", "Type 5", "Type 6", "Type 7"})
        Me.DstrandCombo.Location = New System.Drawing.Point(893, 17)
        Me.DstrandCombo.Name = "DstrandCombo"
        Me.DstrandCombo.Size = New System.Drawing.Size(291, 67)
        Me.DstrandCombo.TabIndex = 1
        Me.DstrandCombo.Text = "Type 2"
        '
        'RebarGradeLabel
        '
        Me.RebarGradeLabel.Location = New System.Drawing.Point(81, 14)
        Me.RebarGradeLabel.Name = "RebarGradeLabel"
        Me.RebarGradeLabel.Size = New System.Drawing.Size(297, 27)
        Me.RebarGradeLabel.TabIndex = 43
        Me.RebarGradeLabel.Text = "Controlled by Top Layer"
        Me.RebarGradeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConcreteMaterialCombo
        '
        Me.ConcreteMaterialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConcreteMaterialCombo.FormattingEnabled = True
        Me.ConcreteMaterialCombo.Location = New System.Drawing.Point(586, 28)
        Me.ConcreteMaterialCombo.Name = "ConcreteMaterialCombo"
        Me.ConcreteMaterialCombo.Size = New System.Drawing.Size(309, 67)
        Me.ConcreteMaterialCombo.TabIndex = 75
        '
        'FifthLabel
        '
        Me.FifthLabel.Location = New System.Drawing.Point(364, 333)
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Size = New System.Drawing.Size(77, 27)
        Me.FifthLabel.TabIndex = 25
        Me.FifthLabel.Text = "Chainage"
        Me.FifthLabel.Visible = False
        '
        'AfixBox
        '
        Me.AfixBox.Enabled = False
        Me.AfixBox.Location = New System.Drawing.Point(77, 333)
        Me.AfixBox.Name = "AfixBox"
        Me.AfixBox.Size = New System.Drawing.Size(174, 42)
        Me.AfixBox.TabIndex = 24
        Me.AfixBox.Visible = False
        '
        'EfreeUnitLabel
        '
        Me.EfreeUnitLabel.Location = New System.Drawing.Point(27, 333)
        Me.EfreeUnitLabel.Name = "EfreeUnitLabel"
        Me.EfreeUnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.EfreeUnitLabel.TabIndex = 23
        Me.EfreeUnitLabel.Text = "10"
        Me.EfreeUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.EfreeUnitLabel.Visible = False
        '
        'SixthLabel
        '
        Me.SixthLabel.Location = New System.Drawing.Point(870, 363)
        Me.SixthLabel.Name = "SixthLabel"
        Me.SixthLabel.Size = New System.Drawing.Size(77, 27)
        Me.SixthLabel.TabIndex = 22
        Me.SixthLabel.Text = "second"
        Me.SixthLabel.Visible = False
        '
        'EfixTextBox
        '
        Me.EfixTextBox.Enabled = False
        Me.EfixTextBox.Location = New System.Drawing.Point(302, 295)
        Me.EfixTextBox.Name = "EfixTextBox"
        Me.EfixTextBox.Size = New System.Drawing.Size(174, 42)
        Me.EfixTextBox.TabIndex = 21
        Me.EfixTextBox.Visible = False
        '
        'DfixUnitLabel
        '
        Me.DfixUnitLabel.Location = New System.Drawing.Point(32, 379)
        Me.DfixUnitLabel.Name = "DfixUnitLabel"
        Me.DfixUnitLabel.Size = New System.Drawing.Size(24, 27)
        Me.DfixUnitLabel.TabIndex = 20
        Me.DfixUnitLabel.Text = "m"
        Me.DfixUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DfixUnitLabel.Visible = False
        '
        'EighthLabel
        '
        Me.EighthLabel.Location = New System.Drawing.Point(364, 67)
        Me.EighthLabel.Name = "EighthLabel"
        Me.EighthLabel.Size = New System.Drawing.Size(80, 27)
        Me.EighthLabel.TabIndex = 18
        Me.EighthLabel.Text = "second"
        Me.EighthLabel.Visible = False
        '
        'FcTextBox
        '
        Me.FcTextBox.Enabled = False
        Me.FcTextBox.Location = New System.Drawing.Point(77, 14)
        Me.FcTextBox.Name = "FcTextBox"
        Me.FcTextBox.Size = New System.Drawing.Size(174, 42)
        Me.FcTextBox.TabIndex = 17
        Me.FcTextBox.Visible = False
        '
        'DfixLabel
        '
        Me.DfixLabel.Location = New System.Drawing.Point(15, 42)
        Me.DfixLabel.Name = "DfixLabel"
        Me.DfixLabel.Size = New System.Drawing.Size(70, 27)
        Me.DfixLabel.TabIndex = 16
        Me.DfixLabel.Text = "Effect"
        Me.DfixLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DfixLabel.Visible = False
        '
        'NinthLabel
        '
        Me.NinthLabel.Location = New System.Drawing.Point(1525, 174)
        Me.NinthLabel.Name = "NinthLabel"
        Me.NinthLabel.Size = New System.Drawing.Size(70, 27)
        Me.NinthLabel.TabIndex = 15
        Me.NinthLabel.Text = "Total"
        '
        'DfixTextBox
        '
        Me.DfixTextBox.Location = New System.Drawing.Point(302, 259)
        Me.DfixTextBox.Name = "DfixTextBox"
        Me.DfixTextBox.Size = New System.Drawing.Size(174, 42)
        Me.DfixTextBox.TabIndex = 3
        '
        'NameLabel
        '
        Me.NameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(35, 173)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(257, 27)
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = "Result"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TiebackListLabel
        '
        Me.TiebackListLabel.Location = New System.Drawing.Point(418, 259)
        Me.TiebackListLabel.Name = "TiebackListLabel"
        Me.TiebackListLabel.Size = New System.Drawing.Size(24, 27)
        Me.TiebackListLabel.TabIndex = 54
        Me.TiebackListLabel.Text = "m"
        Me.TiebackListLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NewButton
        '
        Me.NewButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NewButton.Id = "NewButton"
        Me.NewButton.Location = New System.Drawing.Point(2, 1559)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(287, 77)
        Me.NewButton.TabIndex = 66
        Me.NewButton.Text = "Force Input"
        Me.NewButton.WordWrap = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Id = "DeleteButton"
        Me.DeleteButton.Location = New System.Drawing.Point(2, 2078)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(287, 77)
        Me.DeleteButton.TabIndex = 42
        Me.DeleteButton.Text = "LIC+RF Report"
        Me.DeleteButton.WordWrap = True
        '
        'TiebackList
        '
        Me.TiebackList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TiebackList.FormattingEnabled = True
        Me.TiebackList.Location = New System.Drawing.Point(1, 1)
        Me.TiebackList.Name = "TiebackList"
        Me.TiebackList.Size = New System.Drawing.Size(287, 873)
        Me.TiebackList.TabIndex = 28
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.DataTab)
        Me.MainTabs.Controls.Add(Me.DetailsTab)
        Me.MainTabs.Controls.Add(Me.TiebackTab)
        Me.MainTabs.Location = New System.Drawing.Point(1582, 2)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 1
        Me.MainTabs.Size = New System.Drawing.Size(2649, 361)
        Me.MainTabs.TabIndex = 27
        '
        'DataTab
        '
        Me.DataTab.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.DataTab.Controls.Add(Me.MaterialGroup)
        Me.DataTab.Controls.Add(Me.LoadGroup)
        Me.DataTab.Controls.Add(Me.GeometryGroup)
        Me.DataTab.Location = New System.Drawing.Point(15, 68)
        Me.DataTab.Name = "DataTab"
        Me.DataTab.Padding = New System.Windows.Forms.Padding(2)
        Me.DataTab.Size = New System.Drawing.Size(2085, 1376)
        Me.DataTab.TabIndex = 1
        Me.DataTab.Text = "Input Object"
        '
        'MaterialGroup
        '
        Me.MaterialGroup.Controls.Add(Me.ImportCaption)
        Me.MaterialGroup.Controls.Add(Me.DfixUnitLabel)
        Me.MaterialGroup.Controls.Add(Me.RebarGradeLabel)
        Me.MaterialGroup.Controls.Add(Me.ConcreteMaterialCombo)
        Me.MaterialGroup.Controls.Add(Me.EfixTextBox)
        Me.MaterialGroup.Controls.Add(Me.NameLabel)
        Me.MaterialGroup.Controls.Add(Me.FifthLabel)
        Me.MaterialGroup.Controls.Add(Me.SixthLabel)
        Me.MaterialGroup.Controls.Add(Me.DfixTextBox)
        Me.MaterialGroup.Controls.Add(Me.AfixBox)
        Me.MaterialGroup.Controls.Add(Me.EfreeUnitLabel)
        Me.MaterialGroup.Controls.Add(Me.NinthLabel)
        Me.MaterialGroup.Controls.Add(Me.EighthLabel)
        Me.MaterialGroup.Controls.Add(Me.FcTextBox)
        Me.MaterialGroup.Controls.Add(Me.DfixLabel)
        Me.MaterialGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaterialGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.MaterialGroup.Location = New System.Drawing.Point(2, 443)
        Me.MaterialGroup.Name = "MaterialGroup"
        Me.MaterialGroup.Size = New System.Drawing.Size(2277, 1089)
        Me.MaterialGroup.TabIndex = 173
        Me.MaterialGroup.TabStop = False
        Me.MaterialGroup.Text = "Box_Template"
        '
        'ImportCaption
        '
        Me.ImportCaption.Location = New System.Drawing.Point(20, 258)
        Me.ImportCaption.Name = "ImportCaption"
        Me.ImportCaption.Size = New System.Drawing.Size(1087, 42)
        Me.ImportCaption.TabIndex = 77
        Me.ImportCaption.Text = "Box_Users information"
        Me.ImportCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LoadGroup
        '
        Me.LoadGroup.Controls.Add(Me.RadioGroup)
        Me.LoadGroup.Controls.Add(Me.TypeOptionsGroup)
        Me.LoadGroup.Controls.Add(Me.TiebackListLabel)
        Me.LoadGroup.Controls.Add(Me.RebarMaterialLabel)
        Me.LoadGroup.Controls.Add(Me.RebarMaterialCombo)
        Me.LoadGroup.Controls.Add(Me.EfreeLabel)
        Me.LoadGroup.Controls.Add(Me.ThirdLabel)
        Me.LoadGroup.Controls.Add(Me.FourthLabel)
        Me.LoadGroup.Controls.Add(Me.FyComboBox)
        Me.LoadGroup.Controls.Add(Me.EfreeTextBox)
        Me.LoadGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoadGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.LoadGroup.Location = New System.Drawing.Point(2, 173)
        Me.LoadGroup.Name = "LoadGroup"
        Me.LoadGroup.Size = New System.Drawing.Size(2277, 811)
        Me.LoadGroup.TabIndex = 260
        Me.LoadGroup.TabStop = False
        Me.LoadGroup.Text = "Control_Box_inputs"
        '
        'RadioGroup
        '
        Me.RadioGroup.Controls.Add(Me.PanelTwo)
        Me.RadioGroup.Controls.Add(Me.PanelOne)
        Me.RadioGroup.Location = New System.Drawing.Point(35, 298)
        Me.RadioGroup.Name = "RadioGroup"
        Me.RadioGroup.Size = New System.Drawing.Size(803, 378)
        Me.RadioGroup.TabIndex = 296
        Me.RadioGroup.TabStop = False
        Me.RadioGroup.Text = "SpecificForm_inputs"
        '
        'PanelTwo
        '
        Me.PanelTwo.Controls.Add(Me.PanelThree)
        Me.PanelTwo.Controls.Add(Me.PanelFour)
        Me.PanelTwo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTwo.Location = New System.Drawing.Point(2, 27)
        Me.PanelTwo.Name = "PanelTwo"
        Me.PanelTwo.Size = New System.Drawing.Size(1551, 843)
        Me.PanelTwo.TabIndex = 1
        '
        'PanelThree
        '
        Me.PanelThree.Controls.Add(Me.StrandCountBox)
        Me.PanelThree.Controls.Add(Me.StrandCountLabel)
        Me.PanelThree.Controls.Add(Me.FyLabel)
        Me.PanelThree.Controls.Add(Me.BarNameCombo)
        Me.PanelThree.Controls.Add(Me.AdvancedCaption)
        Me.PanelThree.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelThree.Enabled = False
        Me.PanelThree.Location = New System.Drawing.Point(1, 334)
        Me.PanelThree.Name = "PanelThree"
        Me.PanelThree.Size = New System.Drawing.Size(1551, 43)
        Me.PanelThree.TabIndex = 1
        '
        'StrandCountBox
        '
        Me.StrandCountBox.Location = New System.Drawing.Point(794, 18)
        Me.StrandCountBox.Name = "StrandCountBox"
        Me.StrandCountBox.Size = New System.Drawing.Size(259, 42)
        Me.StrandCountBox.TabIndex = 390
        '
        'StrandCountLabel
        '
        Me.StrandCountLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StrandCountLabel.Location = New System.Drawing.Point(1526, 19)
        Me.StrandCountLabel.Name = "StrandCountLabel"
        Me.StrandCountLabel.Size = New System.Drawing.Size(259, 14)
        Me.StrandCountLabel.TabIndex = 298
        Me.StrandCountLabel.Text = "Soil Type Name"
        Me.StrandCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AdvancedCaption
        '
        Me.AdvancedCaption.BackColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.AdvancedCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.AdvancedCaption.Location = New System.Drawing.Point(1, 1)
        Me.AdvancedCaption.Name = "AdvancedCaption"
        Me.AdvancedCaption.Size = New System.Drawing.Size(1551, 16)
        Me.AdvancedCaption.TabIndex = 293
        Me.AdvancedCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelFour
        '
        Me.PanelFour.Controls.Add(Me.NstrandsTextBox)
        Me.PanelFour.Controls.Add(Me.InternalCaption)
        Me.PanelFour.Controls.Add(Me.StrandCountCaption)
        Me.PanelFour.Controls.Add(Me.NstrandsLabel)
        Me.PanelFour.Controls.Add(Me.DstrandCombo)
        Me.PanelFour.Controls.Add(Me.SecondLabel)
        Me.PanelFour.Controls.Add(Me.InternalUnitLabel)
        Me.PanelFour.Controls.Add(Me.DinternalTextBox)
        Me.PanelFour.Enabled = False
        Me.PanelFour.Location = New System.Drawing.Point(1, 1)
        Me.PanelFour.Name = "PanelFour"
        Me.PanelFour.Size = New System.Drawing.Size(1550, 342)
        Me.PanelFour.TabIndex = 0
        '
        'InternalCaption
        '
        Me.InternalCaption.Location = New System.Drawing.Point(382, 257)
        Me.InternalCaption.Name = "InternalCaption"
        Me.InternalCaption.Size = New System.Drawing.Size(70, 27)
        Me.InternalCaption.TabIndex = 304
        Me.InternalCaption.Text = "Total"
        '
        'StrandCountCaption
        '
        Me.StrandCountCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StrandCountCaption.Location = New System.Drawing.Point(432, 257)
        Me.StrandCountCaption.Name = "StrandCountCaption"
        Me.StrandCountCaption.Size = New System.Drawing.Size(39, 14)
        Me.StrandCountCaption.TabIndex = 296
        Me.StrandCountCaption.Text = "Soil Type Name"
        Me.StrandCountCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InternalUnitLabel
        '
        Me.InternalUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 5.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InternalUnitLabel.Location = New System.Drawing.Point(2, 77)
        Me.InternalUnitLabel.Name = "InternalUnitLabel"
        Me.InternalUnitLabel.Size = New System.Drawing.Size(586, 75)
        Me.InternalUnitLabel.TabIndex = 306
        Me.InternalUnitLabel.Text = "Load Applied "
        Me.InternalUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DinternalTextBox
        '
        Me.DinternalTextBox.Location = New System.Drawing.Point(893, 81)
        Me.DinternalTextBox.Name = "DinternalTextBox"
        Me.DinternalTextBox.Size = New System.Drawing.Size(291, 42)
        Me.DinternalTextBox.TabIndex = 263
        '
        'PanelOne
        '
        Me.PanelOne.Controls.Add(Me.ImportUnitLabel)
        Me.PanelOne.Controls.Add(Me.AfreeTextBox)
        Me.PanelOne.Controls.Add(Me.FirstLabel)
        Me.PanelOne.Controls.Add(Me.PressureLabel)
        Me.PanelOne.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelOne.Enabled = False
        Me.PanelOne.Location = New System.Drawing.Point(2, 34)
        Me.PanelOne.Name = "PanelOne"
        Me.PanelOne.Size = New System.Drawing.Size(1551, 79)
        Me.PanelOne.TabIndex = 0
        '
        'ImportUnitLabel
        '
        Me.ImportUnitLabel.BackColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.ImportUnitLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImportUnitLabel.Location = New System.Drawing.Point(1, 1)
        Me.ImportUnitLabel.Name = "ImportUnitLabel"
        Me.ImportUnitLabel.Size = New System.Drawing.Size(1551, 16)
        Me.ImportUnitLabel.TabIndex = 390
        Me.ImportUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TypeOptionsGroup
        '
        Me.TypeOptionsGroup.Controls.Add(Me.TypeRadioOne)
        Me.TypeOptionsGroup.Controls.Add(Me.TypeRadioTwo)
        Me.TypeOptionsGroup.Controls.Add(Me.TypeRadioThree)
        Me.TypeOptionsGroup.Location = New System.Drawing.Point(2, 298)
        Me.TypeOptionsGroup.Name = "TypeOptionsGroup"
        Me.TypeOptionsGroup.Size = New System.Drawing.Size(897, 1100)
        Me.TypeOptionsGroup.TabIndex = 298
        Me.TypeOptionsGroup.TabStop = False
        Me.TypeOptionsGroup.Text = "Placement"
        '
        'TypeRadioOne
        '
        Me.TypeRadioOne.Location = New System.Drawing.Point(17, 38)
        Me.TypeRadioOne.Name = "TypeRadioOne"
        Me.TypeRadioOne.Size = New System.Drawing.Size(1088, 71)
        Me.TypeRadioOne.TabIndex = 3
        Me.TypeRadioOne.TabStop = True
        Me.TypeRadioOne.Tag = "60"
        Me.TypeRadioOne.Text = "Use Empirical Equations in Subgrade"
        Me.TypeRadioOne.UseVisualStyleBackColor = True
        '
        'TypeRadioTwo
        '
        Me.TypeRadioTwo.Location = New System.Drawing.Point(18, 350)
        Me.TypeRadioTwo.Name = "TypeRadioTwo"
        Me.TypeRadioTwo.Size = New System.Drawing.Size(1088, 73)
        Me.TypeRadioTwo.TabIndex = 0
        Me.TypeRadioTwo.TabStop = True
        Me.TypeRadioTwo.Tag = "45"
        Me.TypeRadioTwo.Text = "Use Rankine Coulombs in Above SubSoil Layers"
        Me.TypeRadioTwo.UseVisualStyleBackColor = True
        '
        'TypeRadioThree
        '
        Me.TypeRadioThree.Location = New System.Drawing.Point(17, 27)
        Me.TypeRadioThree.Name = "TypeRadioThree"
        Me.TypeRadioThree.Size = New System.Drawing.Size(1088, 301)
        Me.TypeRadioThree.TabIndex = 1
        Me.TypeRadioThree.TabStop = True
        Me.TypeRadioThree.Tag = "_Option1"
        Me.TypeRadioThree.Text = "Select boundary location of Rankine Coulmbs for Active and Empirical Equations?"
        Me.TypeRadioThree.UseVisualStyleBackColor = True
        '
        'GeometryGroup
        '
        Me.GeometryGroup.Controls.Add(Me.NameBox)
        Me.GeometryGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.GeometryGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.GeometryGroup.Location = New System.Drawing.Point(2, 2)
        Me.GeometryGroup.Name = "GeometryGroup"
        Me.GeometryGroup.Size = New System.Drawing.Size(2277, 258)
        Me.GeometryGroup.TabIndex = 259
        Me.GeometryGroup.TabStop = False
        Me.GeometryGroup.Text = "Box_inputs_result"
        '
        'DetailsTab
        '
        Me.DetailsTab.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.DetailsTab.Controls.Add(Me.GeoGroup)
        Me.DetailsTab.Controls.Add(Me.GeoDetailsGroup)
        Me.DetailsTab.Controls.Add(Me.AdvancedGeoToggle)
        Me.DetailsTab.Controls.Add(Me.DetailGroup)
        Me.DetailsTab.Location = New System.Drawing.Point(15, 68)
        Me.DetailsTab.Name = "DetailsTab"
        Me.DetailsTab.Padding = New System.Windows.Forms.Padding(2)
        Me.DetailsTab.Size = New System.Drawing.Size(2085, 1376)
        Me.DetailsTab.TabIndex = 0
        Me.DetailsTab.Text = "Computing Result"
        '
        'GeoGroup
        '
        Me.GeoGroup.Controls.Add(Me.SpacingGroup)
        Me.GeoGroup.Controls.Add(Me.AnchorGroup)
        Me.GeoGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.GeoGroup.Location = New System.Drawing.Point(2, 428)
        Me.GeoGroup.Name = "GeoGroup"
        Me.GeoGroup.Size = New System.Drawing.Size(2277, 64)
        Me.GeoGroup.TabIndex = 173
        Me.GeoGroup.TabStop = False
        Me.GeoGroup.Text = "Box_Compute_Out_Put"
        Me.GeoGroup.Visible = False
        '
        'SpacingGroup
        '
        Me.SpacingGroup.Controls.Add(Me.AdhesionPanel)
        Me.SpacingGroup.Controls.Add(Me.CdensCheckBox)
        Me.SpacingGroup.Controls.Add(Me.UseAdhesionCheckBox)
        Me.SpacingGroup.Controls.Add(Me.CdensTextBox)
        Me.SpacingGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SpacingGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.SpacingGroup.Location = New System.Drawing.Point(2, 312)
        Me.SpacingGroup.Name = "SpacingGroup"
        Me.SpacingGroup.Size = New System.Drawing.Size(790, 392)
        Me.SpacingGroup.TabIndex = 174
        Me.SpacingGroup.TabStop = False
        Me.SpacingGroup.Text = "Box_Spacing"
        '
        'AdhesionPanel
        '
        Me.AdhesionPanel.Controls.Add(Me.Clim2Label)
        Me.AdhesionPanel.Controls.Add(Me.Ca1Label)
        Me.AdhesionPanel.Controls.Add(Me.Ca1TextBox)
        Me.AdhesionPanel.Controls.Add(Me.CdensLabel)
        Me.AdhesionPanel.Controls.Add(Me.TenthLabel)
        Me.AdhesionPanel.Controls.Add(Me.Clim1TextBox)
        Me.AdhesionPanel.Controls.Add(Me.Ca2TextBox)
        Me.AdhesionPanel.Controls.Add(Me.Clim1Box)
        Me.AdhesionPanel.Location = New System.Drawing.Point(871, 262)
        Me.AdhesionPanel.Name = "AdhesionPanel"
        Me.AdhesionPanel.Size = New System.Drawing.Size(872, 786)
        Me.AdhesionPanel.TabIndex = 22
        Me.AdhesionPanel.Visible = False
        '
        'AnchorGroup
        '
        Me.AnchorGroup.Controls.Add(Me.DfrdensTextBox)
        Me.AnchorGroup.Controls.Add(Me.FrDensityCheckBox)
        Me.AnchorGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.AnchorGroup.Location = New System.Drawing.Point(2, 66)
        Me.AnchorGroup.Name = "AnchorGroup"
        Me.AnchorGroup.Size = New System.Drawing.Size(2108, 259)
        Me.AnchorGroup.TabIndex = 261
        Me.AnchorGroup.TabStop = False
        Me.AnchorGroup.Text = "Box_Anchor"
        '
        'GeoDetailsGroup
        '
        Me.GeoDetailsGroup.Controls.Add(Me.SeventhLabel)
        Me.GeoDetailsGroup.Controls.Add(Me.PressureCheckBox)
        Me.GeoDetailsGroup.Controls.Add(Me.PressureTextBox)
        Me.GeoDetailsGroup.Controls.Add(Me.ConcreteMaterialLabel)
        Me.GeoDetailsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.GeoDetailsGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.GeoDetailsGroup.Location = New System.Drawing.Point(2, 286)
        Me.GeoDetailsGroup.Name = "GeoDetailsGroup"
        Me.GeoDetailsGroup.Size = New System.Drawing.Size(2277, 405)
        Me.GeoDetailsGroup.TabIndex = 260
        Me.GeoDetailsGroup.TabStop = False
        Me.GeoDetailsGroup.Text = "Box_Details"
        Me.GeoDetailsGroup.Visible = False
        '
        'AdvancedGeoToggle
        '
        Me.AdvancedGeoToggle.Dock = System.Windows.Forms.DockStyle.Top
        Me.AdvancedGeoToggle.Id = "AdvancedGeoToggle"
        Me.AdvancedGeoToggle.Location = New System.Drawing.Point(2, 39)
        Me.AdvancedGeoToggle.Name = "AdvancedGeoToggle"
        Me.AdvancedGeoToggle.Size = New System.Drawing.Size(2277, 68)
        Me.AdvancedGeoToggle.TabIndex = 261
        Me.AdvancedGeoToggle.Text = "Advanced"
        '
        'DetailGroup
        '
        Me.DetailGroup.Controls.Add(Me.FsGeoBox)
        Me.DetailGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.DetailGroup.Location = New System.Drawing.Point(2, 2)
        Me.DetailGroup.Name = "DetailGroup"
        Me.DetailGroup.Size = New System.Drawing.Size(2277, 256)
        Me.DetailGroup.TabIndex = 259
        Me.DetailGroup.TabStop = False
        Me.DetailGroup.Text = "Box_plot"
        '
        'TiebackTab
        '
        Me.TiebackTab.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.TiebackTab.Controls.Add(Me.OptionGroup)
        Me.TiebackTab.Controls.Add(Me.TypeGroup)
        Me.TiebackTab.Controls.Add(Me.BarGroup)
        Me.TiebackTab.Controls.Add(Me.ResultGroup)
        Me.TiebackTab.Controls.Add(Me.NoteGroup)
        Me.TiebackTab.Controls.Add(Me.SupportGroup)
        Me.TiebackTab.Location = New System.Drawing.Point(15, 68)
        Me.TiebackTab.Name = "TiebackTab"
        Me.TiebackTab.Size = New System.Drawing.Size(2085, 1376)
        Me.TiebackTab.TabIndex = 3
        Me.TiebackTab.Text = "Tiebacks"
        '
        'OptionGroup
        '
        Me.OptionGroup.Controls.Add(Me.UseWireCheck)
        Me.OptionGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.OptionGroup.Location = New System.Drawing.Point(1, 1542)
        Me.OptionGroup.Name = "OptionGroup"
        Me.OptionGroup.Size = New System.Drawing.Size(2085, 333)
        Me.OptionGroup.TabIndex = 262
        Me.OptionGroup.TabStop = False
        Me.OptionGroup.Text = "Box_Options"
        '
        'TypeGroup
        '
        Me.TypeGroup.Controls.Add(Me.IxxTextBox)
        Me.TypeGroup.Controls.Add(Me.IxxCaption)
        Me.TypeGroup.Controls.Add(Me.IxxUnitLabel)
        Me.TypeGroup.Controls.Add(Me.IxxNoteLabel)
        Me.TypeGroup.Controls.Add(Me.IxxCopyTextBox)
        Me.TypeGroup.Controls.Add(Me.SxxTextBox)
        Me.TypeGroup.Controls.Add(Me.SxxCaption)
        Me.TypeGroup.Controls.Add(Me.SxxUnitLabel)
        Me.TypeGroup.Controls.Add(Me.ZxxCaption)
        Me.TypeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TypeGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.TypeGroup.Location = New System.Drawing.Point(1, 1374)
        Me.TypeGroup.Name = "TypeGroup"
        Me.TypeGroup.Size = New System.Drawing.Size(2085, 33)
        Me.TypeGroup.TabIndex = 262
        Me.TypeGroup.TabStop = False
        Me.TypeGroup.Text = "Box_Type"
        '
        'IxxTextBox
        '
        Me.IxxTextBox.Location = New System.Drawing.Point(875, 69)
        Me.IxxTextBox.Name = "IxxTextBox"
        Me.IxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.IxxTextBox.TabIndex = 18
        '
        'IxxCaption
        '
        Me.IxxCaption.Location = New System.Drawing.Point(1530, 71)
        Me.IxxCaption.Name = "IxxCaption"
        Me.IxxCaption.Size = New System.Drawing.Size(79, 14)
        Me.IxxCaption.TabIndex = 19
        Me.IxxCaption.Text = "L3 (m)"
        '
        'IxxUnitLabel
        '
        Me.IxxUnitLabel.Location = New System.Drawing.Point(295, 69)
        Me.IxxUnitLabel.Name = "IxxUnitLabel"
        Me.IxxUnitLabel.Size = New System.Drawing.Size(310, 14)
        Me.IxxUnitLabel.TabIndex = 17
        Me.IxxUnitLabel.Text = "Resistance sustained force (Kn/M)"
        Me.IxxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IxxNoteLabel
        '
        Me.IxxNoteLabel.Location = New System.Drawing.Point(285, 379)
        Me.IxxNoteLabel.Name = "IxxNoteLabel"
        Me.IxxNoteLabel.Size = New System.Drawing.Size(33, 42)
        Me.IxxNoteLabel.TabIndex = 1
        Me.IxxNoteLabel.Text = "Best"
        Me.IxxNoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IxxCopyTextBox
        '
        Me.IxxCopyTextBox.Location = New System.Drawing.Point(875, 379)
        Me.IxxCopyTextBox.Name = "IxxCopyTextBox"
        Me.IxxCopyTextBox.Size = New System.Drawing.Size(174, 42)
        Me.IxxCopyTextBox.TabIndex = 3
        '
        'SxxTextBox
        '
        Me.SxxTextBox.Location = New System.Drawing.Point(875, 262)
        Me.SxxTextBox.Name = "SxxTextBox"
        Me.SxxTextBox.Size = New System.Drawing.Size(174, 42)
        Me.SxxTextBox.TabIndex = 2
        '
        'SxxCaption
        '
        Me.SxxCaption.Location = New System.Drawing.Point(1530, 263)
        Me.SxxCaption.Name = "SxxCaption"
        Me.SxxCaption.Size = New System.Drawing.Size(79, 14)
        Me.SxxCaption.TabIndex = 15
        Me.SxxCaption.Text = "L3 (m)"
        '
        'SxxUnitLabel
        '
        Me.SxxUnitLabel.Location = New System.Drawing.Point(350, 262)
        Me.SxxUnitLabel.Name = "SxxUnitLabel"
        Me.SxxUnitLabel.Size = New System.Drawing.Size(359, 42)
        Me.SxxUnitLabel.TabIndex = 0
        Me.SxxUnitLabel.Text = "Sxx"
        Me.SxxUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZxxCaption
        '
        Me.ZxxCaption.Location = New System.Drawing.Point(1530, 379)
        Me.ZxxCaption.Name = "ZxxCaption"
        Me.ZxxCaption.Size = New System.Drawing.Size(81, 42)
        Me.ZxxCaption.TabIndex = 16
        Me.ZxxCaption.Text = "L3 (m)"
        '
        'BarGroup
        '
        Me.BarGroup.Controls.Add(Me.FallGeoLabel)
        Me.BarGroup.Controls.Add(Me.FallDisplayTextBox)
        Me.BarGroup.Controls.Add(Me.FallTextBox)
        Me.BarGroup.Controls.Add(Me.TwelfthLabel)
        Me.BarGroup.Controls.Add(Me.FmaxLabel)
        Me.BarGroup.Controls.Add(Me.EleventhLabel)
        Me.BarGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.BarGroup.Location = New System.Drawing.Point(1, 307)
        Me.BarGroup.Name = "BarGroup"
        Me.BarGroup.Size = New System.Drawing.Size(2085, 259)
        Me.BarGroup.TabIndex = 174
        Me.BarGroup.TabStop = False
        Me.BarGroup.Text = "Box_Bar"
        '
        'ResultGroup
        '
        Me.ResultGroup.Controls.Add(Me.AfixLabel)
        Me.ResultGroup.Controls.Add(Me.UserGeoCapCheckBox)
        Me.ResultGroup.Controls.Add(Me.AfreeLabel)
        Me.ResultGroup.Controls.Add(Me.ThirteenthLabel)
        Me.ResultGroup.Controls.Add(Me.FourteenthLabel)
        Me.ResultGroup.Controls.Add(Me.FallGeoTextBox)
        Me.ResultGroup.Controls.Add(Me.FmaxTextBox)
        Me.ResultGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.ResultGroup.Location = New System.Drawing.Point(1, 458)
        Me.ResultGroup.Name = "ResultGroup"
        Me.ResultGroup.Size = New System.Drawing.Size(2085, 296)
        Me.ResultGroup.TabIndex = 261
        Me.ResultGroup.TabStop = False
        Me.ResultGroup.Text = "Box_Result"
        '
        'NoteGroup
        '
        Me.NoteGroup.Controls.Add(Me.FreeColorButton)
        Me.NoteGroup.Controls.Add(Me.FixColorButton)
        Me.NoteGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.NoteGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.NoteGroup.Location = New System.Drawing.Point(1, 256)
        Me.NoteGroup.Name = "NoteGroup"
        Me.NoteGroup.Size = New System.Drawing.Size(2085, 259)
        Me.NoteGroup.TabIndex = 173
        Me.NoteGroup.TabStop = False
        Me.NoteGroup.Text = "Box_Notes"
        '
        'SupportGroup
        '
        Me.SupportGroup.Controls.Add(Me.FsGeoLabel)
        Me.SupportGroup.Controls.Add(Me.AllStrTextBox)
        Me.SupportGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SupportGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SupportGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.SupportGroup.Location = New System.Drawing.Point(1, 1)
        Me.SupportGroup.Name = "SupportGroup"
        Me.SupportGroup.Size = New System.Drawing.Size(2085, 256)
        Me.SupportGroup.TabIndex = 260
        Me.SupportGroup.TabStop = False
        Me.SupportGroup.Text = "Box_Support"
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.CancelButton)
        Me.ContentPanel.Controls.Add(Me.OkButton)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ContentPanel.Id = "ContentPanel"
        Me.ContentPanel.Location = New System.Drawing.Point(1, 357)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(3300, 256)
        Me.ContentPanel.TabIndex = 172
        Me.ContentPanel.Text = "ContentPanel"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(3145, 17)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Id = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(866, 17)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(293, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "OK"
        '
        'ImportButton
        '
        Me.ImportButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ImportButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportButton.Id = "ImportButton"
        Me.ImportButton.Location = New System.Drawing.Point(2, 1377)
        Me.ImportButton.Name = "ImportButton"
        Me.ImportButton.Size = New System.Drawing.Size(287, 258)
        Me.ImportButton.TabIndex = 54
        Me.ImportButton.Text = "Import"
        Me.ImportButton.WordWrap = True
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'UnitsGroup
        '
        Me.UnitsGroup.Controls.Add(Me.UnitsPanel)
        Me.UnitsGroup.Controls.Add(Me.ImportButton)
        Me.UnitsGroup.Controls.Add(Me.NewButton)
        Me.UnitsGroup.Controls.Add(Me.DeleteButton)
        Me.UnitsGroup.ForeColor = System.Drawing.Color.FromArgb(67, 321, 322)
        Me.UnitsGroup.Location = New System.Drawing.Point(2, 2)
        Me.UnitsGroup.Name = "UnitsGroup"
        Me.UnitsGroup.Size = New System.Drawing.Size(424, 370)
        Me.UnitsGroup.TabIndex = 258
        Me.UnitsGroup.TabStop = False
        Me.UnitsGroup.Text = "Table of Contents"
        '
        'UnitsPanel
        '
        Me.UnitsPanel.Controls.Add(Me.TiebackList)
        Me.UnitsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UnitsPanel.Location = New System.Drawing.Point(2, 27)
        Me.UnitsPanel.Name = "UnitsPanel"
        Me.UnitsPanel.Size = New System.Drawing.Size(287, 1535)
        Me.UnitsPanel.TabIndex = 67
        '
        'OptionPanel
        '
        Me.OptionPanel.Controls.Add(Me.UnitsGroup)
        Me.OptionPanel.Controls.Add(Me.MainTabs)
        Me.OptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionPanel.Location = New System.Drawing.Point(1, 1)
        Me.OptionPanel.Name = "OptionPanel"
        Me.OptionPanel.Size = New System.Drawing.Size(3300, 357)
        Me.OptionPanel.TabIndex = 259
        '
        'FRM_Tiebacks
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(3300, 2649)
        Me.Controls.Add(Me.OptionPanel)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.RedLMinBox)
        Me.Controls.Add(Me.RedLimitMaxBox)
        Me.Controls.Add(Me.FifteenthLabel)
        Me.Controls.Add(Me.SixteenthLabel)
        Me.Controls.Add(Me.RedDesignLoadBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Tiebacks"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "FINISHED CONCRETE ELEMENT"
        CType(Me.ErrorDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTabs.ResumeLayout(False)
        Me.DataTab.ResumeLayout(False)
        Me.MaterialGroup.ResumeLayout(False)
        Me.MaterialGroup.PerformLayout()
        Me.LoadGroup.ResumeLayout(False)
        Me.LoadGroup.PerformLayout()
        Me.RadioGroup.ResumeLayout(False)
        Me.PanelTwo.ResumeLayout(False)
        Me.PanelThree.ResumeLayout(False)
        Me.PanelThree.PerformLayout()
        Me.PanelFour.ResumeLayout(False)
        Me.PanelFour.PerformLayout()
        Me.PanelOne.ResumeLayout(False)
        Me.PanelOne.PerformLayout()
        Me.TypeOptionsGroup.ResumeLayout(False)
        Me.GeometryGroup.ResumeLayout(False)
        Me.GeometryGroup.PerformLayout()
        Me.DetailsTab.ResumeLayout(False)
        Me.GeoGroup.ResumeLayout(False)
        Me.SpacingGroup.ResumeLayout(False)
        Me.SpacingGroup.PerformLayout()
        Me.AdhesionPanel.ResumeLayout(False)
        Me.AdhesionPanel.PerformLayout()
        Me.AnchorGroup.ResumeLayout(False)
        Me.AnchorGroup.PerformLayout()
        Me.GeoDetailsGroup.ResumeLayout(False)
        Me.GeoDetailsGroup.PerformLayout()
        Me.DetailGroup.ResumeLayout(False)
        Me.DetailGroup.PerformLayout()
        Me.TiebackTab.ResumeLayout(False)
        Me.OptionGroup.ResumeLayout(False)
        Me.TypeGroup.ResumeLayout(False)
        Me.TypeGroup.PerformLayout()
        Me.BarGroup.ResumeLayout(False)
        Me.BarGroup.PerformLayout()
        Me.ResultGroup.ResumeLayout(False)
        Me.ResultGroup.PerformLayout()
        Me.NoteGroup.ResumeLayout(False)
        Me.SupportGroup.ResumeLayout(False)
        Me.SupportGroup.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.UnitsGroup.ResumeLayout(False)
        Me.UnitsPanel.ResumeLayout(False)
        Me.OptionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
