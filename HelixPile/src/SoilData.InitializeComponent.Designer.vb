Partial Class SoilData

    Friend WithEvents BTN_EST_EsandNSPT As System.Windows.Forms.Button
    Friend WithEvents BTN_EST_Eqc As System.Windows.Forms.Button
    Friend WithEvents BTN_EST_exp As System.Windows.Forms.Button
    Friend WithEvents BTN_EST_AlphaV As System.Windows.Forms.Button
    Friend WithEvents BTN_EST_AlphaH As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BTN_FRestimate As System.Windows.Forms.Button
    Friend WithEvents BTN_FRcv_Estimate As System.Windows.Forms.Button
    Friend WithEvents FR2528NsptlamdaXSigmav05ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KaEstButton As System.Windows.Forms.Button
    Friend WithEvents N60CalcButton As System.Windows.Forms.Button
    Friend WithEvents N60CalcMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BondFascicule62MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BondFascicule62MenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BondFascicule62MenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BondFascicule62MenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button9N As System.Windows.Forms.Button
    Friend WithEvents BTN_EST_EU As System.Windows.Forms.Button
    Friend WithEvents SandLooseV04ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SandMediumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SandDenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SandVeryDenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents mrh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mri As System.Windows.Forms.Button
    Friend WithEvents mtq As System.Windows.Forms.Button
    Friend WithEvents moe As System.Windows.Forms.CheckBox
    Friend WithEvents PlNspt2MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlNspt3MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EstPlFromSptButton As System.Windows.Forms.Button
    Friend WithEvents IsDrainedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SuTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TXTEload As System.Windows.Forms.TextBox
    Friend WithEvents TXTEu As System.Windows.Forms.TextBox
    Friend WithEvents TXTm As System.Windows.Forms.TextBox
    Friend WithEvents MExponentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrefTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KurTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KwuText As System.Windows.Forms.TextBox
    Friend WithEvents NOcrText As System.Windows.Forms.TextBox
    Friend WithEvents SvEffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents mub As System.Windows.Forms.Button
    Friend WithEvents mud As System.Windows.Forms.Button
    Friend WithEvents muc As System.Windows.Forms.Button
    Friend WithEvents muf As System.Windows.Forms.Button
    Friend WithEvents CNTM_FRestimate As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CoefficientPanel As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip138 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip139 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip139r As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip142 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip22 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditSection As System.Windows.Forms.GroupBox
    Friend WithEvents ExtraContextMenu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtraContextMenu2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtraContextMenu3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtraContextMenu4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtraContextMenu5 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExtraContextMenu6 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FFname As System.Windows.Forms.TextBox
    Friend WithEvents KaCvControl As System.Windows.Forms.Button
    Friend WithEvents KaKpPanel As System.Windows.Forms.Panel
    Friend WithEvents KoOption As System.Windows.Forms.RadioButton
    Friend WithEvents KpCvControl As System.Windows.Forms.Button
    Friend WithEvents MolarityLabel As System.Windows.Forms.Label
    Friend WithEvents N60Menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OcrOption As System.Windows.Forms.RadioButton
    Friend WithEvents OcrSection As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterMenu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterMenu2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterMenu3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterMenu4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterMenu5 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterMenu6 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ParameterSection1 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection2 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection3 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection4 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection5 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection6 As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterSection7 As System.Windows.Forms.GroupBox
    Friend WithEvents PermeabilityGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PileLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PlEstimateMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PlGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PressureControl As System.Windows.Forms.Button
    Friend WithEvents SptGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StiffnessSection As System.Windows.Forms.GroupBox
    Friend WithEvents StrainOption As System.Windows.Forms.RadioButton
    Friend WithEvents StressUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TBP_SandN As System.Windows.Forms.TabPage
    Friend WithEvents ValueUnitLabel As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PercentGravelCaption = New System.Windows.Forms.Label()
        Me.PercentSandCaption = New System.Windows.Forms.Label()
        Me.PercentGravelTextBox = New System.Windows.Forms.TextBox()
        Me.PercentGravelUnit = New System.Windows.Forms.Label()
        Me.ExactRockTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ExactRockTypeCaption = New System.Windows.Forms.Label()
        Me.RecTextBox = New System.Windows.Forms.TextBox()
        Me.RecCaption = New System.Windows.Forms.Label()
        Me.McCaption = New System.Windows.Forms.Label()
        Me.McTextBox = New System.Windows.Forms.TextBox()
        Me.McUnit = New System.Windows.Forms.Label()
        Me.SoilTypeCaption = New System.Windows.Forms.Label()
        Me.SoilClassComboBox = New System.Windows.Forms.ComboBox()
        Me.SoilTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.PassButton = New Elegant.Ui.Button()
        Me.AstmClassComboBox = New System.Windows.Forms.ComboBox()
        Me.ClassificationGroup = New System.Windows.Forms.GroupBox()
        Me.AstmCombo = New System.Windows.Forms.ComboBox()
        Me.AstmCaption = New System.Windows.Forms.Label()
        Me.UscsCombo = New System.Windows.Forms.ComboBox()
        Me.UscsCaption = New System.Windows.Forms.Label()
        Me.SoilTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.ClassificationTab = New System.Windows.Forms.TabPage()
        Me.FhwaDescribeCaption = New System.Windows.Forms.Label()
        Me.FhwaDescribeCombo = New System.Windows.Forms.ComboBox()
        Me.FhwaCodeCaption = New System.Windows.Forms.Label()
        Me.PlasticityCombo = New System.Windows.Forms.ComboBox()
        Me.PlasticityCaption = New System.Windows.Forms.Label()
        Me.FhwaCodeCombo = New System.Windows.Forms.ComboBox()
        Me.SecondaryCaption = New System.Windows.Forms.Label()
        Me.SecondaryCombo = New System.Windows.Forms.ComboBox()
        Me.NMinCaption = New System.Windows.Forms.Label()
        Me.NMaxTextBox = New System.Windows.Forms.TextBox()
        Me.NMaxCaption = New System.Windows.Forms.Label()
        Me.NMinTextBox = New System.Windows.Forms.TextBox()
        Me.CloneButton = New Elegant.Ui.Button()
        Me.RockQtCaption = New System.Windows.Forms.Label()
        Me.RockQtTextBox = New System.Windows.Forms.TextBox()
        Me.RockQtUnit = New System.Windows.Forms.Label()
        Me.RockQtNote = New System.Windows.Forms.Label()
        Me.HeaderLabel2 = New Label()
        Me.AngleTextBox = New TextBox()
        Me.FrcvLabel = New Label()
        Me.DensityLabel = New Label()
        Me.MoistureLabel = New Label()
        Me.MoistureBox = New TextBox()
        Me.ETextBox = New TextBox()
        Me.ErTextBox = New TextBox()
        Me.ElectricalLabel = New Label()
        Me.RateLabel = New Label()
        Me.ScaleLabel = New Label()
        Me.ModelCombo = New ListBox()
        Me.SampleLabel = New Label()
        Me.NsptTextBox = New TextBox()
        Me.SptLabel = New Label()
        Me.PorosityLabel = New Label()
        Me.WidthLabel = New Label()
        Me.QcBox = New TextBox()
        Me.QsBox = New TextBox()
        Me.QnkBox = New TextBox()
        Me.QcLabel = New Label()
        Me.DepthLabel = New Label()
        Me.ConfirmButton = New Button()
        Me.KyBox = New TextBox()
        Me.KxBox = New TextBox()
        Me.AtmValueBox = New TextBox()
        Me.PrefLabel = New Label()
        Me.VurBox = New TextBox()
        Me.SampleGroup = New GroupBox()
        Me.InfoLabelOne2 = New Label()
        Me.InfoLabelTwo2 = New Label()
        Me.InfoLabelThree = New Label()
        Me.InfoLabelFour = New Label()
        Me.E50Box = New TextBox()
        Me.KReeseTextBox = New TextBox()
        Me.StatusLabelOne = New Label()
        Me.StatusLabelTwo = New Label()
        Me.StatusLabelThree = New Label()
        Me.StatusLabelFour = New Label()
        Me.FooterLabel2 = New Label()
        Me.MediumDenseSandAndGravel040MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DenseSandAndGravel035MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NcClay10MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OcClayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrimarySoilMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.SandAndGravel0MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Clays1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecondarySoilMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.FirstExtraMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecondExtraMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MinShLabel = New System.Windows.Forms.Label()
        Me.MinShTextBox = New System.Windows.Forms.TextBox()
        Me.MinKLabel = New System.Windows.Forms.Label()
        Me.MinKTextBox = New System.Windows.Forms.TextBox()
        Me.EurLabel = New System.Windows.Forms.Label()
        Me.EurTextBox = New System.Windows.Forms.TextBox()
        Me.EuLabel = New System.Windows.Forms.Label()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.NsptTrackBar = New System.Windows.Forms.TrackBar()
        Me.NsptTitleLabel = New System.Windows.Forms.Label()
        Me.DepthTrackBar = New System.Windows.Forms.TrackBar()
        Me.GtTitleLabel = New System.Windows.Forms.Label()
        Me.SuTitleLabel = New System.Windows.Forms.Label()
        Me.SuTrackBar = New System.Windows.Forms.TrackBar()
        Me.FrTitleLabel = New System.Windows.Forms.Label()
        Me.FrTrackBar = New System.Windows.Forms.TrackBar()
        Me.CTitleLabel = New System.Windows.Forms.Label()
        Me.NsptValueLabel = New System.Windows.Forms.Label()
        Me.GtValueLabel = New System.Windows.Forms.Label()
        Me.SuValueLabel = New System.Windows.Forms.Label()
        Me.FrValueLabel = New System.Windows.Forms.Label()
        Me.CValueLabel = New System.Windows.Forms.Label()
        Me.ParameterLabel01 = New System.Windows.Forms.Label()
        Me.ParameterLabel02 = New System.Windows.Forms.Label()
        Me.ParameterLabel03 = New System.Windows.Forms.Label()
        Me.ParameterLabel04 = New System.Windows.Forms.Label()
        Me.ParameterLabel05 = New System.Windows.Forms.Label()
        Me.ParameterLabel06 = New System.Windows.Forms.Label()
        Me.ParameterLabel07 = New System.Windows.Forms.Label()
        Me.ParameterLabel08 = New System.Windows.Forms.Label()
        Me.ParameterLabel09 = New System.Windows.Forms.Label()
        Me.ParameterLabel10 = New System.Windows.Forms.Label()
        Me.ParameterLabel11 = New System.Windows.Forms.Label()
        Me.ParameterLabel12 = New System.Windows.Forms.Label()
        Me.CTrackBar = New System.Windows.Forms.TrackBar()
        Me.ParameterLabel13 = New System.Windows.Forms.Label()
        Me.ParameterLabel14 = New System.Windows.Forms.Label()
        Me.ParameterLabel15 = New System.Windows.Forms.Label()
        Me.ParameterLabel16 = New System.Windows.Forms.Label()
        Me.ParameterLabel17 = New System.Windows.Forms.Label()
        Me.ParameterLabel18 = New System.Windows.Forms.Label()
        Me.ParameterLabel19 = New System.Windows.Forms.Label()
        Me.ParameterLabel20 = New System.Windows.Forms.Label()
        Me.ParameterLabel21 = New System.Windows.Forms.Label()
        Me.ParameterLabel22 = New System.Windows.Forms.Label()
        Me.ParameterLabel23 = New System.Windows.Forms.Label()
        Me.ParameterLabel24 = New System.Windows.Forms.Label()
        Me.ParameterLabel25 = New System.Windows.Forms.Label()
        Me.OptionsTabPage = New System.Windows.Forms.TabPage()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.OptionCheckBox1 = New System.Windows.Forms.CheckBox()
        Me.OptionCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.OptionCheckBox3 = New System.Windows.Forms.CheckBox()
        Me.OptionCheckBox4 = New System.Windows.Forms.CheckBox()
        Me.OptionCheckBox5 = New System.Windows.Forms.CheckBox()
        Me.BondTabPage = New System.Windows.Forms.TabPage()
        Me.CaptionLabel01 = New System.Windows.Forms.Label()
        Me.CaptionLabel02 = New System.Windows.Forms.Label()
        Me.BondTextBox = New System.Windows.Forms.TextBox()
        Me.CaptionLabel03 = New System.Windows.Forms.Label()
        Me.CaptionLabel04 = New System.Windows.Forms.Label()
        Me.CaptionLabel05 = New System.Windows.Forms.Label()
        Me.CaptionLabel06 = New System.Windows.Forms.Label()
        Me.CaptionLabel07 = New System.Windows.Forms.Label()
        Me.ParatieCheckBox = New System.Windows.Forms.CheckBox()
        Me.CaptionLabel08 = New System.Windows.Forms.Label()
        Me.CaptionLabel09 = New System.Windows.Forms.Label()
        Me.CaptionLabel10 = New System.Windows.Forms.Label()
        Me.FRpeakText = New System.Windows.Forms.TextBox()
        Me.CaptionLabel11 = New System.Windows.Forms.Label()
        Me.N60TextBox = New System.Windows.Forms.TextBox()
        Me.CaptionLabel12 = New System.Windows.Forms.Label()
        Me.KaInputText = New System.Windows.Forms.TextBox()
        Me.CaptionLabel13 = New System.Windows.Forms.Label()
        Me.CaptionLabel14 = New System.Windows.Forms.Label()
        Me.CaptionLabel15 = New System.Windows.Forms.Label()
        Me.SvTotTextBox = New System.Windows.Forms.TextBox()
        Me.CaptionLabel16 = New System.Windows.Forms.Label()
        Me.CaptionLabel17 = New System.Windows.Forms.Label()
        Me.CaptionLabel18 = New System.Windows.Forms.Label()
        Me.CaptionLabel19 = New System.Windows.Forms.Label()
        Me.PiTextBox = New System.Windows.Forms.TextBox()
        Me.D50TextBox = New System.Windows.Forms.TextBox()
        Me.CaptionLabel20 = New System.Windows.Forms.Label()
        Me.CaptionLabel21 = New System.Windows.Forms.Label()
        Me.CaptionLabel22 = New System.Windows.Forms.Label()
        Me.CaptionLabel23 = New System.Windows.Forms.Label()
        Me.CaptionLabel24 = New System.Windows.Forms.Label()
        Me.DrTextBox = New System.Windows.Forms.TextBox()
        Me.FrcvContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.FrcvOneMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrcvTwoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrcvThreeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrcvFourMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrPeakContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.FrPeakBoltonMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrPeakRalnelorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuEstContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.SuEstCone15MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuEstConeVarMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuEstOcrPiMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CntmContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.FrCvClay1MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrPeakClayContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.FrPeakEstClayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.DrEstN60MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrEstOcQcMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrEstNcQcMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaptionLabel25 = New System.Windows.Forms.Label()
        Me.OcrTextBox = New System.Windows.Forms.TextBox()
        Me.CaptionLabel26 = New System.Windows.Forms.Label()
        Me.WaterDepthText = New System.Windows.Forms.Label()
        Me.KoNcMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.KpMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.KaCvMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.NHammerTextBox = New System.Windows.Forms.TextBox()
        Me.LoadMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.CurrencyMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.AtmMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.ClaySoftV04MenuItem1 = New ToolStripMenuItem()
        Me.ClaySoftV04MenuItem2 = New ToolStripMenuItem()
        Me.ClaySoftV04MenuItem3 = New ToolStripMenuItem()
        Me.ClaySoftV04MenuItem4 = New ToolStripMenuItem()
        Me.ClaySoftV04MenuItem5 = New ToolStripMenuItem()
        Me.ClaySoftContextMenu = New ContextMenuStrip()
        Me.GravelCmsecMenuItem1 = New ToolStripMenuItem()
        Me.GravelCmsecMenuItem2 = New ToolStripMenuItem()
        Me.GravelCmsecMenuItem3 = New ToolStripMenuItem()
        Me.GravelCmsecMenuItem4 = New ToolStripMenuItem()
        Me.GravelCmsecMenuItem5 = New ToolStripMenuItem()
        Me.GravelCmsecMenuItem6 = New ToolStripMenuItem()
        Me.PrimaryContextMenu = New ContextMenuStrip()
        Me.ExtraMenuItem1 = New ToolStripMenuItem()
        Me.ExtraMenuItem2 = New ToolStripMenuItem()
        Me.SecondaryContextMenu = New ContextMenuStrip()
        Me.StandardMenuItem1 = New ToolStripMenuItem()
        Me.StandardMenuItem2 = New ToolStripMenuItem()
        Me.StandardMenuItem3 = New ToolStripMenuItem()
        Me.StandardMenuItem4 = New ToolStripMenuItem()
        Me.StandardMenuItem5 = New ToolStripMenuItem()
        Me.StandardMenuItem6 = New ToolStripMenuItem()
        Me.StandardMenuItem7 = New ToolStripMenuItem()
        Me.StandardMenuItem8 = New ToolStripMenuItem()
        Me.StandardMenuItem9 = New ToolStripMenuItem()
        Me.StandardMenuItem10 = New ToolStripMenuItem()
        Me.StandardMenuItem11 = New ToolStripMenuItem()
        Me.StandardMenuItem12 = New ToolStripMenuItem()
        Me.EstimateMenu = New ContextMenuStrip()
        Me.ZeroSetMenuItem = New ToolStripMenuItem()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.MainTabs = New TabControl()
        Me.TabPageOne = New TabPage()
        Me.TabPageTwo = New TabPage()
        Me.TabPageThree = New TabPage()
        Me.TabPageFour = New TabPage()
        Me.NewSoilButton = New Elegant.Ui.Button()
        Me.CopyButton = New Elegant.Ui.Button()
        Me.PasteButton = New Elegant.Ui.Button()
        Me.DeleteSoilButton = New Elegant.Ui.Button()
        Me.ButtonThree = New Elegant.Ui.Button()
        Me.ButtonEight = New Elegant.Ui.Button()
        Me.SuEstimateButton = New Elegant.Ui.Button()
        Me.CEstimateButton = New Elegant.Ui.Button()
        Me.FRpeakEstimateButton = New Elegant.Ui.Button()
        Me.ElegantButton12 = New Elegant.Ui.Button()
        Me.ElegantButton13 = New Elegant.Ui.Button()
        Me.ElegantButton14 = New Elegant.Ui.Button()
        Me.ElegantButton15 = New Elegant.Ui.Button()
        Me.DrEstimateButton = New Elegant.Ui.Button()
        Me.ElegantButton17 = New Elegant.Ui.Button()
        Me.ElegantButton18 = New Elegant.Ui.Button()
        Me.ElegantButton19 = New Elegant.Ui.Button()
        Me.ElegantButton20 = New Elegant.Ui.Button()
        Me.ElegantButton21 = New Elegant.Ui.Button()
        Me.ElegantButton22 = New Elegant.Ui.Button()
        Me.ElegantButton23 = New Elegant.Ui.Button()
        Me.ElegantButton24 = New Elegant.Ui.Button()
        Me.ElegantButton25 = New Elegant.Ui.Button()
        Me.LoadButton = New Elegant.Ui.Button()
        Me.ElegantButton27 = New Elegant.Ui.Button()
        Me.AtmButton = New Elegant.Ui.Button()
        Me.KurButton = New Elegant.Ui.Button()
        Me.EurButton = New Elegant.Ui.Button()
        Me.ElegantButton31 = New Elegant.Ui.Button()
        Me.InputPanel = New System.Windows.Forms.Panel()
        Me.OutputPanel = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ConditionGroup = New System.Windows.Forms.GroupBox()
        Me.CalibrationGroup = New System.Windows.Forms.GroupBox()
        Me.ButtonSectionA = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.EstimateSection = New System.Windows.Forms.GroupBox()
        Me.DrainageGroup = New System.Windows.Forms.GroupBox()
        Me.CoreGroup = New System.Windows.Forms.GroupBox()
        Me.KoNcGroup = New System.Windows.Forms.GroupBox()
        Me.KpGroup = New System.Windows.Forms.GroupBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.EurSection = New System.Windows.Forms.GroupBox()
        Me.AtmSection = New System.Windows.Forms.GroupBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.BoundaryGroup = New System.Windows.Forms.GroupBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.DrainedRadio = New Elegant.Ui.RadioButton()
        Me.UndrainedRadio = New Elegant.Ui.RadioButton()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.BustamenteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElegantButton32 = New Elegant.Ui.Button()
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.MenuItem84 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem85 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlNsptMenuItem = New ToolStripMenuItem()
        Me.HeaderLabel = New Label()
        Me.DescribeTextBox = New TextBox()
        Me.DescribeGroup = New GroupBox()
        Me.KsnailsTextBox = New TextBox()
        Me.DescribeCaptionLabel = New Label()
        Me.KsnailsCaptionLabel = New Label()
        Me.FrameCaptionLabel = New Label()
        Me.ClayGroup = New GroupBox()
        Me.ClayEuRadio = New RadioButton()
        Me.ClayUsRadio = New RadioButton()
        Me.ClayCaptionLabel = New Label()
        Me.NailsGroup = New GroupBox()
        Me.NineButton = New Elegant.Ui.Button()
        Me.BondNailsTextBox = New TextBox()
        Me.BondNailsLabel = New Label()
        Me.BondUnitLabel = New Label()
        Me.BondValueLabel = New Label()
        Me.FrancesoilMenuItem = New ToolStripMenuItem()
        Me.DataTabPage = New TabPage()
        Me.D10Group = New GroupBox()
        Me.D10Label = New Label()
        Me.D10TextBox = New TextBox()
        Me.D10UnitLabel = New Label()
        Me.D10NoteLabel = New Label()
        Me.D30Label = New Label()
        Me.D30TextBox = New TextBox()
        Me.D30UnitLabel = New Label()
        Me.D30NoteLabel = New Label()
        Me.SecondButton = New Elegant.Ui.Button()
        Me.D60Label = New Label()
        Me.D60TextBox = New TextBox()
        Me.D60UnitLabel = New Label()
        Me.D60NoteLabel = New Label()
        Me.CuLabel = New Label()
        Me.CuUnitLabel = New Label()
        Me.CcLabel = New Label()
        Me.CcUnitLabel = New Label()
        Me.SolidsLabel = New Label()
        Me.SolidsUnitLabel = New Label()
        Me.CuTextBox = New TextBox()
        Me.CuNoteLabel = New Label()
        Me.ThirdButton = New Elegant.Ui.Button()
        Me.CccTextBox = New TextBox()
        Me.CccNoteLabel = New Label()
        Me.VoidLabel = New Label()
        Me.VoidUnitLabel = New Label()
        Me.VoidNoteLabel = New Label()
        Me.GsolidsLabel = New Label()
        Me.GsolidsUnitLabel = New Label()
        Me.GsolidsNoteLabel = New Label()
        Me.PlLimitLabel = New Label()
        Me.PlLimitUnitLabel = New Label()
        Me.VoidTextBox = New TextBox()
        Me.VoidCaptionLabel = New Label()
        Me.GsolidsTextBox = New TextBox()
        Me.GsolidsCaptionLabel = New Label()
        Me.LimitGroup = New GroupBox()
        Me.LimitLabel = New Label()
        Me.PlLimitTextBox = New TextBox()
        Me.PlLimitCaptionLabel = New Label()
        Me.LimitUnitLabel = New Label()
        Me.LowerLimitBox = New TextBox()
        Me.LowerLimitLabel = New Label()
        Me.KaCvGroup = New GroupBox()
        Me.FirstTab = New TabPage()
        Me.ShowTestDataToggle = New Elegant.Ui.ToggleButton()
        Me.LeftPanel = New Panel()
        Me.RightPanel = New Panel()
        Me.ResetRankineButton = New Elegant.Ui.Button()
        Me.MainMenuItem = New ToolStripMenuItem()
        Me.ResultsGroup = New GroupBox()
        Me.InputGroup = New GroupBox()
        Me.ContentPanel = New Panel()
        Me.DeleteAllButton = New Elegant.Ui.Button()
        Me.OptionsGroup = New GroupBox()
        Me.LimitsGroup = New GroupBox()
        Me.ErfTextBox = New TextBox()
        Me.ErfLabel = New Label()
        Me.RfTextBox = New TextBox()
        Me.RfLabel = New Label()
        Me.SecondTab = New TabPage()
        Me.ModelGroup = New GroupBox()
        Me.MaterialGroup = New GroupBox()
        Me.PyModelRadioOne = New Elegant.Ui.RadioButton()
        Me.PyModelRadioTwo = New Elegant.Ui.RadioButton()
        Me.RadioGroupOne = New GroupBox()
        Me.RadioThree = New Elegant.Ui.RadioButton()
        Me.RadioFour = New Elegant.Ui.RadioButton()
        Me.RadioGroupTwo = New GroupBox()
        Me.RadioFive = New Elegant.Ui.RadioButton()
        Me.RadioGroupThree = New GroupBox()
        Me.RadioSix = New Elegant.Ui.RadioButton()
        Me.RadioSeven = New Elegant.Ui.RadioButton()
        Me.RadioGroupFour = New GroupBox()
        Me.FooterLabel = New Label()
        Me.UnitLabel = New Label()
        Me.RockUseCheckBox = New CheckBox()
        Me.RockUseLabel = New Label()
        Me.RockQuTextBox = New TextBox()
        Me.TopPanel = New Panel()
        Me.MiddlePanel = New Panel()
        Me.BottomPanel = New Panel()
        Me.KrmTextBox = New TextBox()
        Me.KrmLabel = New Label()
        Me.RqdTextBox = New TextBox()
        Me.RqdLabel = New Label()
        Me.EstE50Button = New Elegant.Ui.Button()
        Me.EstKreeseButton = New Elegant.Ui.Button()
        Me.MainContextMenu = New ContextMenuStrip()
        Me.KlateralMenuItemOne = New ToolStripMenuItem()
        Me.KlateralMenuItemTwo = New ToolStripMenuItem()
        Me.KlateralMenuItemThree = New ToolStripMenuItem()
        Me.KlateralMenuItemFour = New ToolStripMenuItem()
        Me.KlateralMenuItemFive = New ToolStripMenuItem()
        Me.KlateralMenuItemSix = New ToolStripMenuItem()
        Me.SecondContextMenu = New ContextMenuStrip()
        Me.SoftClays002MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoftClaysSecondMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoftClaysThirdMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoftClaysFourthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoftClaysFifthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentPanel2 = New System.Windows.Forms.Panel()
        Me.JointsOpenCheckBox = New System.Windows.Forms.CheckBox()
        Me.JointsGroupBox = New System.Windows.Forms.GroupBox()
        Me.QBearingUltTextBox = New System.Windows.Forms.TextBox()
        Me.QBearingUltLabel = New System.Windows.Forms.Label()
        Me.QBearingUnitLabel = New System.Windows.Forms.Label()
        Me.QBearingValueLabel = New System.Windows.Forms.Label()
        Me.BearingGroupBox = New System.Windows.Forms.GroupBox()
        Me.BearingPanel = New System.Windows.Forms.Panel()
        Me.FclaySuSveTextBox = New System.Windows.Forms.TextBox()
        Me.FclaySuSveLabel = New System.Windows.Forms.Label()
        Me.SuStartTextBox = New System.Windows.Forms.TextBox()
        Me.SuStartLabel = New System.Windows.Forms.Label()
        Me.SuStartUnitLabel = New System.Windows.Forms.Label()
        Me.SuStartNoteLabel = New System.Windows.Forms.Label()
        Me.WellGradedLabel = New System.Windows.Forms.Label()
        Me.WellGradedUnitLabel = New System.Windows.Forms.Label()
        Me.UseSuSveCheckBox = New System.Windows.Forms.CheckBox()
        Me.EstNocrButton = New Elegant.Ui.Button()
        Me.SinfrMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WellGradedGroupBox = New System.Windows.Forms.GroupBox()
        Me.WellGradedPercentLabel = New System.Windows.Forms.Label()
        Me.WellGradedPercentTextBox = New System.Windows.Forms.TextBox()
        Me.PercentFinesLabel = New System.Windows.Forms.Label()
        Me.PercentFinesUnitLabel = New System.Windows.Forms.Label()
        Me.PercentFinesTextBox = New System.Windows.Forms.TextBox()
        Me.RatioEsideLabel = New System.Windows.Forms.Label()
        Me.RatioPanel = New System.Windows.Forms.Panel()
        Me.RatioEsideRockLabel = New System.Windows.Forms.Label()
        Me.RatioEsideRockTextBox = New System.Windows.Forms.TextBox()
        Me.StrainPanel = New System.Windows.Forms.Panel()
        Me.StrainSofteningGroupBox = New System.Windows.Forms.GroupBox()
        Me.EpeakLabel = New System.Windows.Forms.Label()
        Me.EpeakUnitLabel = New System.Windows.Forms.Label()
        Me.EpeakTextBox = New System.Windows.Forms.TextBox()
        Me.EresidualLabel = New System.Windows.Forms.Label()
        Me.EresidualUnitLabel = New System.Windows.Forms.Label()
        Me.ResidualLabel = New System.Windows.Forms.Label()
        Me.ResidualUnitLabel = New System.Windows.Forms.Label()
        Me.EresidualTextBox = New System.Windows.Forms.TextBox()
        Me.UseStrainSofteningCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResidualStrengthLabel = New System.Windows.Forms.Label()
        Me.ResidualStrengthUnitLabel = New System.Windows.Forms.Label()
        Me.ResidualStrengthTextBox = New System.Windows.Forms.TextBox()
        Me.RockTypeLabel = New System.Windows.Forms.Label()
        Me.RockTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.RockQualityLabel = New System.Windows.Forms.Label()
        Me.RockQualityComboBox = New System.Windows.Forms.ComboBox()
        Me.JointTvLabel = New System.Windows.Forms.Label()
        Me.JointTvTextBox = New System.Windows.Forms.TextBox()
        Me.JointSvLabel = New System.Windows.Forms.Label()
        Me.JointSvUnitLabel = New System.Windows.Forms.Label()
        Me.JointSvTextBox = New System.Windows.Forms.TextBox()
        Me.KpPText = New System.Windows.Forms.TextBox()
        Me.LabelCaption01 = New System.Windows.Forms.Label()
        Me.KaPText = New System.Windows.Forms.TextBox()
        Me.LabelCaption02 = New System.Windows.Forms.Label()
        Me.KpCvText = New System.Windows.Forms.TextBox()
        Me.LabelCaption03 = New System.Windows.Forms.Label()
        Me.KaCvText = New System.Windows.Forms.TextBox()
        Me.LabelCaption04 = New System.Windows.Forms.Label()
        Me.LabelCaption05 = New System.Windows.Forms.Label()
        Me.InputBox05 = New System.Windows.Forms.TextBox()
        Me.ButteeCheckBox = New System.Windows.Forms.CheckBox()
        Me.AutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.SoilGroupBox = New System.Windows.Forms.GroupBox()
        Me.LabelCaption06 = New System.Windows.Forms.Label()
        Me.LabelCaption07 = New System.Windows.Forms.Label()
        Me.CrTextBox = New System.Windows.Forms.TextBox()
        Me.CcTextBox = New System.Windows.Forms.TextBox()
        Me.LabelCaption08 = New System.Windows.Forms.Label()
        Me.LabelCaption09 = New System.Windows.Forms.Label()
        Me.LabelCaption10 = New System.Windows.Forms.Label()
        Me.LabelCaption11 = New System.Windows.Forms.Label()
        Me.ChTextBox = New System.Windows.Forms.TextBox()
        Me.CvTextBox = New System.Windows.Forms.TextBox()
        Me.LabelCaption12 = New System.Windows.Forms.Label()
        Me.EoedTextBox = New System.Windows.Forms.TextBox()
        Me.LabelCaption13 = New System.Windows.Forms.Label()
        Me.LabelCaption14 = New System.Windows.Forms.Label()
        Me.EurResultBox = New System.Windows.Forms.TextBox()
        Me.LabelCaption15 = New System.Windows.Forms.Label()
        Me.LabelCaption16 = New System.Windows.Forms.Label()
        Me.BaseValueBox = New System.Windows.Forms.TextBox()
        Me.LabelCaption17 = New System.Windows.Forms.Label()
        Me.LabelCaption18 = New System.Windows.Forms.Label()
        Me.LabelCaption19 = New System.Windows.Forms.Label()
        Me.InputBox13 = New System.Windows.Forms.TextBox()
        Me.LabelCaption20 = New System.Windows.Forms.Label()
        Me.InputBox14 = New System.Windows.Forms.TextBox()
        Me.LabelCaption21 = New System.Windows.Forms.Label()
        Me.LabelCaption22 = New System.Windows.Forms.Label()
        Me.InputBox15 = New System.Windows.Forms.TextBox()
        Me.LabelCaption23 = New System.Windows.Forms.Label()
        Me.InputBox16 = New System.Windows.Forms.TextBox()
        Me.LabelCaption24 = New System.Windows.Forms.Label()
        Me.KoNcText = New System.Windows.Forms.TextBox()
        Me.LabelCaption25 = New System.Windows.Forms.Label()
        Me.LabelCaption26 = New System.Windows.Forms.Label()
        Me.LabelCaption27 = New System.Windows.Forms.Label()
        Me.LabelCaption28 = New System.Windows.Forms.Label()
        Me.InputBox18 = New System.Windows.Forms.TextBox()
        Me.LabelCaption29 = New System.Windows.Forms.Label()
        Me.EstimateNsptButton = New System.Windows.Forms.Button()
        Me.EstimateQcButton = New System.Windows.Forms.Button()
        Me.SoilContextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.LooseSand05MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediumSand045MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DenseSand040MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LooseSandAndGravel045MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SectionHeaderLabel = New System.Windows.Forms.Label()
        Me.KoJackyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KpEstGraphMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KpEstRankineMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KpEstCaquotMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.KaEstRankineMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KaEstGraphMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.ContextMenu13 = New System.Windows.Forms.ContextMenuStrip()
        Me.MenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlTextBox = New System.Windows.Forms.TextBox()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.ContextMenu14 = New System.Windows.Forms.ContextMenuStrip()
        Me.FromGraphsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Fhwa2003MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EFromNsptMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EFromQcMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.E25NsptMpaMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem44 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Eur3XEloadMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AtmMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EFromDrMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenu18 = New System.Windows.Forms.ContextMenuStrip()
        Me.EuSuWithPiocrMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenu19 = New System.Windows.Forms.ContextMenuStrip()
        Me.FrFrcvMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrFrcvSecondMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrFrcvThirdMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenu20 = New System.Windows.Forms.ContextMenuStrip()
        Me.MenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem55 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClaySoftMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.ClaySoftV04MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BottomFooterPanel = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip()
        Me.LayerListBox = New System.Windows.Forms.ListBox()
        Me.ToolTipHints = New System.Windows.Forms.ToolTip()
        Me.InputErrors = New System.Windows.Forms.ErrorProvider()
        Me.HelpInfo = New System.Windows.Forms.HelpProvider()
        Me.InfoLabelOne = New System.Windows.Forms.Label()
        Me.InfoLabelTwo = New System.Windows.Forms.Label()
        Me.DefaultValueText = New System.Windows.Forms.TextBox()
        Me.CTextBox = New System.Windows.Forms.TextBox()
        Me.GdTextBox = New System.Windows.Forms.TextBox()
        Me.CLabel = New System.Windows.Forms.Label()
        Me.GtTextBox = New System.Windows.Forms.TextBox()
        Me.FieldLabelOne = New System.Windows.Forms.Label()
        Me.FieldLabelTwo = New System.Windows.Forms.Label()
        Me.FieldLabelThree = New System.Windows.Forms.Label()
        Me.FieldLabelFour = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.FieldLabelFive = New System.Windows.Forms.Label()
        Me.ColorButton = New System.Windows.Forms.Button()
        Me.UseVariationCheck = New System.Windows.Forms.CheckBox()
        Me.VaryLabel = New System.Windows.Forms.Label()
        Me.BTN_EST_EsandNSPT = New System.Windows.Forms.Button()
        Me.BTN_EST_Eqc = New System.Windows.Forms.Button()
        Me.BTN_EST_exp = New System.Windows.Forms.Button()
        Me.BTN_EST_AlphaV = New System.Windows.Forms.Button()
        Me.BTN_EST_AlphaH = New System.Windows.Forms.Button()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BTN_FRestimate = New System.Windows.Forms.Button()
        Me.BTN_FRcv_Estimate = New System.Windows.Forms.Button()
        Me.FR2528NsptlamdaXSigmav05ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KaEstButton = New System.Windows.Forms.Button()
        Me.N60CalcButton = New System.Windows.Forms.Button()
        Me.N60CalcMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BondFascicule62MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BondFascicule62MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BondFascicule62MenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BondFascicule62MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button9N = New System.Windows.Forms.Button()
        Me.BTN_EST_EU = New System.Windows.Forms.Button()
        Me.SandLooseV04ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SandMediumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SandDenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SandVeryDenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.mrh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mri = New System.Windows.Forms.Button()
        Me.mtq = New System.Windows.Forms.Button()
        Me.moe = New System.Windows.Forms.CheckBox()
        Me.PlNspt2MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlNspt3MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EstPlFromSptButton = New System.Windows.Forms.Button()
        Me.IsDrainedCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuTextBox = New System.Windows.Forms.TextBox()
        Me.FrTextBox = New System.Windows.Forms.TextBox()
        Me.TXTEload = New System.Windows.Forms.TextBox()
        Me.TXTEu = New System.Windows.Forms.TextBox()
        Me.TXTm = New System.Windows.Forms.TextBox()
        Me.MExponentTextBox = New System.Windows.Forms.TextBox()
        Me.PrefTextBox = New System.Windows.Forms.TextBox()
        Me.FTextBox = New System.Windows.Forms.TextBox()
        Me.KurTextBox = New System.Windows.Forms.TextBox()
        Me.KwuText = New System.Windows.Forms.TextBox()
        Me.NOcrText = New System.Windows.Forms.TextBox()
        Me.SvEffTextBox = New System.Windows.Forms.TextBox()
        Me.mub = New System.Windows.Forms.Button()
        Me.mud = New System.Windows.Forms.Button()
        Me.muc = New System.Windows.Forms.Button()
        Me.muf = New System.Windows.Forms.Button()
        Me.CNTM_FRestimate = New System.Windows.Forms.ContextMenuStrip()
        Me.CoefficientPanel = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip138 = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextMenuStrip139 = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextMenuStrip139r = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextMenuStrip142 = New System.Windows.Forms.ContextMenuStrip()
        Me.ContextMenuStrip22 = New System.Windows.Forms.ContextMenuStrip()
        Me.EditSection = New System.Windows.Forms.GroupBox()
        Me.ExtraContextMenu1 = New System.Windows.Forms.ContextMenuStrip()
        Me.ExtraContextMenu2 = New System.Windows.Forms.ContextMenuStrip()
        Me.ExtraContextMenu3 = New System.Windows.Forms.ContextMenuStrip()
        Me.ExtraContextMenu4 = New System.Windows.Forms.ContextMenuStrip()
        Me.ExtraContextMenu5 = New System.Windows.Forms.ContextMenuStrip()
        Me.ExtraContextMenu6 = New System.Windows.Forms.ContextMenuStrip()
        Me.FFname = New System.Windows.Forms.TextBox()
        Me.KaCvControl = New System.Windows.Forms.Button()
        Me.KaKpPanel = New System.Windows.Forms.Panel()
        Me.KoOption = New System.Windows.Forms.RadioButton()
        Me.KpCvControl = New System.Windows.Forms.Button()
        Me.MolarityLabel = New System.Windows.Forms.Label()
        Me.N60Menu = New System.Windows.Forms.ContextMenuStrip()
        Me.OcrOption = New System.Windows.Forms.RadioButton()
        Me.OcrSection = New System.Windows.Forms.GroupBox()
        Me.ParameterMenu1 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterMenu2 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterMenu3 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterMenu4 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterMenu5 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterMenu6 = New System.Windows.Forms.ContextMenuStrip()
        Me.ParameterSection1 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection2 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection3 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection4 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection5 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection6 = New System.Windows.Forms.GroupBox()
        Me.ParameterSection7 = New System.Windows.Forms.GroupBox()
        Me.PermeabilityGroup = New System.Windows.Forms.GroupBox()
        Me.PileLengthTextBox = New System.Windows.Forms.TextBox()
        Me.PlEstimateMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.PlGroup = New System.Windows.Forms.GroupBox()
        Me.PressureControl = New System.Windows.Forms.Button()
        Me.SptGroup = New System.Windows.Forms.GroupBox()
        Me.StiffnessSection = New System.Windows.Forms.GroupBox()
        Me.StrainOption = New System.Windows.Forms.RadioButton()
        Me.StressUnitLabel = New System.Windows.Forms.Label()
        Me.TBP_SandN = New System.Windows.Forms.TabPage()
        Me.ValueUnitLabel = New System.Windows.Forms.Label()
        Me.DescriptionPanel.SuspendLayout()
        Me.ClassificationGroup.SuspendLayout()
        Me.SoilTabs.SuspendLayout()
        Me.ClassificationTab.SuspendLayout()
        Me.SampleGroup.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.FirstTabPage.SuspendLayout()
        Me.OptionsTabPage.SuspendLayout()
        Me.BondTabPage.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.TabPageFour.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.ConditionGroup.SuspendLayout()
        Me.CalibrationGroup.SuspendLayout()
        Me.ButtonSectionA.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.EstimateSection.SuspendLayout()
        Me.DrainageGroup.SuspendLayout()
        Me.CoreGroup.SuspendLayout()
        Me.KoNcGroup.SuspendLayout()
        Me.KpGroup.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.EurSection.SuspendLayout()
        Me.AtmSection.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.BoundaryGroup.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.DescribeGroup.SuspendLayout()
        Me.ClayGroup.SuspendLayout()
        Me.NailsGroup.SuspendLayout()
        Me.DataTabPage.SuspendLayout()
        Me.D10Group.SuspendLayout()
        Me.LimitGroup.SuspendLayout()
        Me.FirstTab.SuspendLayout()
        Me.RightPanel.SuspendLayout()
        Me.ResultsGroup.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.LimitsGroup.SuspendLayout()
        Me.SecondTab.SuspendLayout()
        Me.ModelGroup.SuspendLayout()
        Me.MaterialGroup.SuspendLayout()
        Me.RadioGroupOne.SuspendLayout()
        Me.RadioGroupTwo.SuspendLayout()
        Me.RadioGroupThree.SuspendLayout()
        Me.RadioGroupFour.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.ContentPanel2.SuspendLayout()
        Me.JointsGroupBox.SuspendLayout()
        Me.BearingGroupBox.SuspendLayout()
        Me.BearingPanel.SuspendLayout()
        Me.WellGradedGroupBox.SuspendLayout()
        Me.RatioPanel.SuspendLayout()
        Me.StrainSofteningGroupBox.SuspendLayout()
        Me.SoilGroupBox.SuspendLayout()
        Me.BottomFooterPanel.SuspendLayout()
        Me.EditSection.SuspendLayout()
        Me.KaKpPanel.SuspendLayout()
        Me.OcrSection.SuspendLayout()
        Me.ParameterSection1.SuspendLayout()
        Me.ParameterSection2.SuspendLayout()
        Me.ParameterSection3.SuspendLayout()
        Me.ParameterSection4.SuspendLayout()
        Me.ParameterSection5.SuspendLayout()
        Me.ParameterSection6.SuspendLayout()
        Me.ParameterSection7.SuspendLayout()
        Me.PermeabilityGroup.SuspendLayout()
        Me.PlGroup.SuspendLayout()
        Me.SptGroup.SuspendLayout()
        Me.StiffnessSection.SuspendLayout()
        Me.TBP_SandN.SuspendLayout()
        CType(Me.NsptTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DepthTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SuTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FrTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PercentGravelCaption
        '
        Me.PercentGravelCaption.Location = New System.Drawing.Point(8, 8)
        Me.PercentGravelCaption.Name = "PercentGravelCaption"
        Me.PercentGravelCaption.Size = New System.Drawing.Size(140, 24)
        Me.PercentGravelCaption.Text = "Percent Gravel Caption"
        '
        'PercentSandCaption
        '
        Me.PercentSandCaption.Location = New System.Drawing.Point(154, 8)
        Me.PercentSandCaption.Name = "PercentSandCaption"
        Me.PercentSandCaption.Size = New System.Drawing.Size(140, 24)
        Me.PercentSandCaption.Text = "Percent Sand Caption"
        '
        'PercentGravelTextBox
        '
        Me.PercentGravelTextBox.Location = New System.Drawing.Point(300, 8)
        Me.PercentGravelTextBox.Name = "PercentGravelTextBox"
        Me.PercentGravelTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PercentGravelUnit
        '
        Me.PercentGravelUnit.Location = New System.Drawing.Point(446, 8)
        Me.PercentGravelUnit.Name = "PercentGravelUnit"
        Me.PercentGravelUnit.Size = New System.Drawing.Size(140, 24)
        Me.PercentGravelUnit.Text = "Percent Gravel Unit"
        '
        'ExactRockTypeComboBox
        '
        Me.ExactRockTypeComboBox.Location = New System.Drawing.Point(592, 8)
        Me.ExactRockTypeComboBox.Name = "ExactRockTypeComboBox"
        Me.ExactRockTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ExactRockTypeCaption
        '
        Me.ExactRockTypeCaption.Location = New System.Drawing.Point(8, 36)
        Me.ExactRockTypeCaption.Name = "ExactRockTypeCaption"
        Me.ExactRockTypeCaption.Size = New System.Drawing.Size(140, 24)
        Me.ExactRockTypeCaption.Text = "Exact Rock Type Caption"
        '
        'RecTextBox
        '
        Me.RecTextBox.Location = New System.Drawing.Point(154, 36)
        Me.RecTextBox.Name = "RecTextBox"
        Me.RecTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RecCaption
        '
        Me.RecCaption.Location = New System.Drawing.Point(300, 36)
        Me.RecCaption.Name = "RecCaption"
        Me.RecCaption.Size = New System.Drawing.Size(140, 24)
        Me.RecCaption.Text = "Rec Caption"
        '
        'McCaption
        '
        Me.McCaption.Location = New System.Drawing.Point(446, 36)
        Me.McCaption.Name = "McCaption"
        Me.McCaption.Size = New System.Drawing.Size(140, 24)
        Me.McCaption.Text = "Mc Caption"
        '
        'McTextBox
        '
        Me.McTextBox.Location = New System.Drawing.Point(592, 36)
        Me.McTextBox.Name = "McTextBox"
        Me.McTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'McUnit
        '
        Me.McUnit.Location = New System.Drawing.Point(8, 64)
        Me.McUnit.Name = "McUnit"
        Me.McUnit.Size = New System.Drawing.Size(140, 24)
        Me.McUnit.Text = "Mc Unit"
        '
        'SoilTypeCaption
        '
        Me.SoilTypeCaption.Location = New System.Drawing.Point(154, 64)
        Me.SoilTypeCaption.Name = "SoilTypeCaption"
        Me.SoilTypeCaption.Size = New System.Drawing.Size(140, 24)
        Me.SoilTypeCaption.Text = "Soil Type Caption"
        '
        'SoilClassComboBox
        '
        Me.SoilClassComboBox.Location = New System.Drawing.Point(300, 64)
        Me.SoilClassComboBox.Name = "SoilClassComboBox"
        Me.SoilClassComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilTypeComboBox
        '
        Me.SoilTypeComboBox.Location = New System.Drawing.Point(446, 64)
        Me.SoilTypeComboBox.Name = "SoilTypeComboBox"
        Me.SoilTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.Controls.Add(Me.PassButton)
        Me.DescriptionPanel.Controls.Add(Me.AstmClassComboBox)
        Me.DescriptionPanel.Location = New System.Drawing.Point(8, 96)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(300, 60)
        '
        'PassButton
        '
        Me.PassButton.Location = New System.Drawing.Point(8, 8)
        Me.PassButton.Name = "PassButton"
        Me.PassButton.Size = New System.Drawing.Size(140, 24)
        Me.PassButton.Text = "Pass"
        '
        'AstmClassComboBox
        '
        Me.AstmClassComboBox.Location = New System.Drawing.Point(154, 8)
        Me.AstmClassComboBox.Name = "AstmClassComboBox"
        Me.AstmClassComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'ClassificationGroup
        '
        Me.ClassificationGroup.Controls.Add(Me.AstmCombo)
        Me.ClassificationGroup.Controls.Add(Me.AstmCaption)
        Me.ClassificationGroup.Controls.Add(Me.UscsCombo)
        Me.ClassificationGroup.Controls.Add(Me.UscsCaption)
        Me.ClassificationGroup.Location = New System.Drawing.Point(8, 164)
        Me.ClassificationGroup.Name = "ClassificationGroup"
        Me.ClassificationGroup.Size = New System.Drawing.Size(592, 60)
        Me.ClassificationGroup.Text = "Classification"
        '
        'AstmCombo
        '
        Me.AstmCombo.Location = New System.Drawing.Point(8, 20)
        Me.AstmCombo.Name = "AstmCombo"
        Me.AstmCombo.Size = New System.Drawing.Size(140, 24)
        '
        'AstmCaption
        '
        Me.AstmCaption.Location = New System.Drawing.Point(154, 20)
        Me.AstmCaption.Name = "AstmCaption"
        Me.AstmCaption.Size = New System.Drawing.Size(140, 24)
        Me.AstmCaption.Text = "Astm Caption"
        '
        'UscsCombo
        '
        Me.UscsCombo.Location = New System.Drawing.Point(300, 20)
        Me.UscsCombo.Name = "UscsCombo"
        Me.UscsCombo.Size = New System.Drawing.Size(140, 24)
        '
        'UscsCaption
        '
        Me.UscsCaption.Location = New System.Drawing.Point(446, 20)
        Me.UscsCaption.Name = "UscsCaption"
        Me.UscsCaption.Size = New System.Drawing.Size(140, 24)
        Me.UscsCaption.Text = "Uscs Caption"
        '
        'SoilTabs
        '
        Me.SoilTabs.Controls.Add(Me.GeneralTab)
        Me.SoilTabs.Controls.Add(Me.ClassificationTab)
        Me.SoilTabs.Location = New System.Drawing.Point(8, 232)
        Me.SoilTabs.Name = "SoilTabs"
        Me.SoilTabs.Size = New System.Drawing.Size(1098, 3482)
        '
        'GeneralTab
        '
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Size = New System.Drawing.Size(120, 60)
        Me.GeneralTab.AutoScroll = True
        Me.GeneralTab.Text = "General"
        '
        'ClassificationTab
        '
        Me.ClassificationTab.Controls.Add(Me.FhwaDescribeCaption)
        Me.ClassificationTab.Controls.Add(Me.FhwaDescribeCombo)
        Me.ClassificationTab.Controls.Add(Me.FhwaCodeCaption)
        Me.ClassificationTab.Controls.Add(Me.PlasticityCombo)
        Me.ClassificationTab.Controls.Add(Me.PlasticityCaption)
        Me.ClassificationTab.Controls.Add(Me.FhwaCodeCombo)
        Me.ClassificationTab.Controls.Add(Me.SecondaryCaption)
        Me.ClassificationTab.Controls.Add(Me.SecondaryCombo)
        Me.ClassificationTab.Controls.Add(Me.NMinCaption)
        Me.ClassificationTab.Controls.Add(Me.NMaxTextBox)
        Me.ClassificationTab.Controls.Add(Me.NMaxCaption)
        Me.ClassificationTab.Controls.Add(Me.NMinTextBox)
        Me.ClassificationTab.Controls.Add(Me.CloneButton)
        Me.ClassificationTab.Controls.Add(Me.RockQtCaption)
        Me.ClassificationTab.Controls.Add(Me.RockQtTextBox)
        Me.ClassificationTab.Controls.Add(Me.RockQtUnit)
        Me.ClassificationTab.Controls.Add(Me.RockQtNote)
        Me.ClassificationTab.Controls.Add(Me.HeaderLabel2)
        Me.ClassificationTab.Controls.Add(Me.AngleTextBox)
        Me.ClassificationTab.Controls.Add(Me.FrcvLabel)
        Me.ClassificationTab.Controls.Add(Me.DensityLabel)
        Me.ClassificationTab.Controls.Add(Me.MoistureLabel)
        Me.ClassificationTab.Controls.Add(Me.MoistureBox)
        Me.ClassificationTab.Controls.Add(Me.ETextBox)
        Me.ClassificationTab.Controls.Add(Me.ErTextBox)
        Me.ClassificationTab.Controls.Add(Me.ElectricalLabel)
        Me.ClassificationTab.Controls.Add(Me.RateLabel)
        Me.ClassificationTab.Controls.Add(Me.ScaleLabel)
        Me.ClassificationTab.Controls.Add(Me.ModelCombo)
        Me.ClassificationTab.Controls.Add(Me.SampleLabel)
        Me.ClassificationTab.Controls.Add(Me.NsptTextBox)
        Me.ClassificationTab.Controls.Add(Me.SptLabel)
        Me.ClassificationTab.Controls.Add(Me.PorosityLabel)
        Me.ClassificationTab.Controls.Add(Me.WidthLabel)
        Me.ClassificationTab.Controls.Add(Me.QcBox)
        Me.ClassificationTab.Controls.Add(Me.QsBox)
        Me.ClassificationTab.Controls.Add(Me.QnkBox)
        Me.ClassificationTab.Controls.Add(Me.QcLabel)
        Me.ClassificationTab.Controls.Add(Me.DepthLabel)
        Me.ClassificationTab.Controls.Add(Me.ConfirmButton)
        Me.ClassificationTab.Controls.Add(Me.KyBox)
        Me.ClassificationTab.Controls.Add(Me.KxBox)
        Me.ClassificationTab.Controls.Add(Me.AtmValueBox)
        Me.ClassificationTab.Controls.Add(Me.PrefLabel)
        Me.ClassificationTab.Controls.Add(Me.VurBox)
        Me.ClassificationTab.Controls.Add(Me.SampleGroup)
        Me.ClassificationTab.Controls.Add(Me.MainTabControl)
        Me.ClassificationTab.Location = New System.Drawing.Point(4, 22)
        Me.ClassificationTab.Name = "ClassificationTab"
        Me.ClassificationTab.Size = New System.Drawing.Size(1090, 3452)
        Me.ClassificationTab.AutoScroll = True
        Me.ClassificationTab.Text = "Classification"
        '
        'FhwaDescribeCaption
        '
        Me.FhwaDescribeCaption.Location = New System.Drawing.Point(8, 8)
        Me.FhwaDescribeCaption.Name = "FhwaDescribeCaption"
        Me.FhwaDescribeCaption.Size = New System.Drawing.Size(140, 24)
        Me.FhwaDescribeCaption.Text = "Fhwa Describe Caption"
        '
        'FhwaDescribeCombo
        '
        Me.FhwaDescribeCombo.Location = New System.Drawing.Point(154, 8)
        Me.FhwaDescribeCombo.Name = "FhwaDescribeCombo"
        Me.FhwaDescribeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'FhwaCodeCaption
        '
        Me.FhwaCodeCaption.Location = New System.Drawing.Point(300, 8)
        Me.FhwaCodeCaption.Name = "FhwaCodeCaption"
        Me.FhwaCodeCaption.Size = New System.Drawing.Size(140, 24)
        Me.FhwaCodeCaption.Text = "Fhwa Code Caption"
        '
        'PlasticityCombo
        '
        Me.PlasticityCombo.Location = New System.Drawing.Point(446, 8)
        Me.PlasticityCombo.Name = "PlasticityCombo"
        Me.PlasticityCombo.Size = New System.Drawing.Size(140, 24)
        '
        'PlasticityCaption
        '
        Me.PlasticityCaption.Location = New System.Drawing.Point(592, 8)
        Me.PlasticityCaption.Name = "PlasticityCaption"
        Me.PlasticityCaption.Size = New System.Drawing.Size(140, 24)
        Me.PlasticityCaption.Text = "Plasticity Caption"
        '
        'FhwaCodeCombo
        '
        Me.FhwaCodeCombo.Location = New System.Drawing.Point(8, 36)
        Me.FhwaCodeCombo.Name = "FhwaCodeCombo"
        Me.FhwaCodeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'SecondaryCaption
        '
        Me.SecondaryCaption.Location = New System.Drawing.Point(154, 36)
        Me.SecondaryCaption.Name = "SecondaryCaption"
        Me.SecondaryCaption.Size = New System.Drawing.Size(140, 24)
        Me.SecondaryCaption.Text = "Secondary Caption"
        '
        'SecondaryCombo
        '
        Me.SecondaryCombo.Location = New System.Drawing.Point(300, 36)
        Me.SecondaryCombo.Name = "SecondaryCombo"
        Me.SecondaryCombo.Size = New System.Drawing.Size(140, 24)
        '
        'NMinCaption
        '
        Me.NMinCaption.Location = New System.Drawing.Point(446, 36)
        Me.NMinCaption.Name = "NMinCaption"
        Me.NMinCaption.Size = New System.Drawing.Size(140, 24)
        Me.NMinCaption.Text = "NMin Caption"
        '
        'NMaxTextBox
        '
        Me.NMaxTextBox.Location = New System.Drawing.Point(592, 36)
        Me.NMaxTextBox.Name = "NMaxTextBox"
        Me.NMaxTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'NMaxCaption
        '
        Me.NMaxCaption.Location = New System.Drawing.Point(8, 64)
        Me.NMaxCaption.Name = "NMaxCaption"
        Me.NMaxCaption.Size = New System.Drawing.Size(140, 24)
        Me.NMaxCaption.Text = "NMax Caption"
        '
        'NMinTextBox
        '
        Me.NMinTextBox.Location = New System.Drawing.Point(154, 64)
        Me.NMinTextBox.Name = "NMinTextBox"
        Me.NMinTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CloneButton
        '
        Me.CloneButton.Location = New System.Drawing.Point(300, 64)
        Me.CloneButton.Name = "CloneButton"
        Me.CloneButton.Size = New System.Drawing.Size(140, 24)
        Me.CloneButton.Text = "Clone"
        '
        'RockQtCaption
        '
        Me.RockQtCaption.Location = New System.Drawing.Point(446, 64)
        Me.RockQtCaption.Name = "RockQtCaption"
        Me.RockQtCaption.Size = New System.Drawing.Size(140, 24)
        Me.RockQtCaption.Text = "Rock Qt Caption"
        '
        'RockQtTextBox
        '
        Me.RockQtTextBox.Location = New System.Drawing.Point(592, 64)
        Me.RockQtTextBox.Name = "RockQtTextBox"
        Me.RockQtTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RockQtUnit
        '
        Me.RockQtUnit.Location = New System.Drawing.Point(8, 92)
        Me.RockQtUnit.Name = "RockQtUnit"
        Me.RockQtUnit.Size = New System.Drawing.Size(140, 24)
        Me.RockQtUnit.Text = "Rock Qt Unit"
        '
        'RockQtNote
        '
        Me.RockQtNote.Location = New System.Drawing.Point(154, 92)
        Me.RockQtNote.Name = "RockQtNote"
        Me.RockQtNote.Size = New System.Drawing.Size(140, 24)
        '
        'HeaderLabel2
        '
        Me.HeaderLabel2.Location = New System.Drawing.Point(300, 92)
        Me.HeaderLabel2.Name = "HeaderLabel2"
        Me.HeaderLabel2.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel2.Text = "Header 2"
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(446, 92)
        Me.AngleTextBox.Name = "AngleTextBox"
        Me.AngleTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FrcvLabel
        '
        Me.FrcvLabel.Location = New System.Drawing.Point(592, 92)
        Me.FrcvLabel.Name = "FrcvLabel"
        Me.FrcvLabel.Size = New System.Drawing.Size(140, 24)
        '
        'DensityLabel
        '
        Me.DensityLabel.Location = New System.Drawing.Point(8, 120)
        Me.DensityLabel.Name = "DensityLabel"
        Me.DensityLabel.Size = New System.Drawing.Size(140, 24)
        Me.DensityLabel.Text = "Density"
        '
        'MoistureLabel
        '
        Me.MoistureLabel.Location = New System.Drawing.Point(154, 120)
        Me.MoistureLabel.Name = "MoistureLabel"
        Me.MoistureLabel.Size = New System.Drawing.Size(140, 24)
        '
        'MoistureBox
        '
        Me.MoistureBox.Location = New System.Drawing.Point(300, 120)
        Me.MoistureBox.Name = "MoistureBox"
        Me.MoistureBox.Size = New System.Drawing.Size(140, 24)
        '
        'ETextBox
        '
        Me.ETextBox.Location = New System.Drawing.Point(446, 120)
        Me.ETextBox.Name = "ETextBox"
        Me.ETextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ErTextBox
        '
        Me.ErTextBox.Location = New System.Drawing.Point(592, 120)
        Me.ErTextBox.Name = "ErTextBox"
        Me.ErTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ElectricalLabel
        '
        Me.ElectricalLabel.Location = New System.Drawing.Point(8, 148)
        Me.ElectricalLabel.Name = "ElectricalLabel"
        Me.ElectricalLabel.Size = New System.Drawing.Size(140, 24)
        Me.ElectricalLabel.Text = "Electrical"
        '
        'RateLabel
        '
        Me.RateLabel.Location = New System.Drawing.Point(154, 148)
        Me.RateLabel.Name = "RateLabel"
        Me.RateLabel.Size = New System.Drawing.Size(140, 24)
        Me.RateLabel.Text = "Rate"
        '
        'ScaleLabel
        '
        Me.ScaleLabel.Location = New System.Drawing.Point(300, 148)
        Me.ScaleLabel.Name = "ScaleLabel"
        Me.ScaleLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ModelCombo
        '
        Me.ModelCombo.Location = New System.Drawing.Point(446, 148)
        Me.ModelCombo.Name = "ModelCombo"
        Me.ModelCombo.Size = New System.Drawing.Size(160, 100)
        '
        'SampleLabel
        '
        Me.SampleLabel.Location = New System.Drawing.Point(612, 148)
        Me.SampleLabel.Name = "SampleLabel"
        Me.SampleLabel.Size = New System.Drawing.Size(140, 24)
        Me.SampleLabel.Text = "Sample"
        '
        'NsptTextBox
        '
        Me.NsptTextBox.Location = New System.Drawing.Point(8, 252)
        Me.NsptTextBox.Name = "NsptTextBox"
        Me.NsptTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SptLabel
        '
        Me.SptLabel.Location = New System.Drawing.Point(154, 252)
        Me.SptLabel.Name = "SptLabel"
        Me.SptLabel.Size = New System.Drawing.Size(140, 24)
        Me.SptLabel.Text = "Spt"
        '
        'PorosityLabel
        '
        Me.PorosityLabel.Location = New System.Drawing.Point(300, 252)
        Me.PorosityLabel.Name = "PorosityLabel"
        Me.PorosityLabel.Size = New System.Drawing.Size(140, 24)
        Me.PorosityLabel.Text = "Porosity"
        '
        'WidthLabel
        '
        Me.WidthLabel.Location = New System.Drawing.Point(446, 252)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(140, 24)
        Me.WidthLabel.Text = "Width"
        '
        'QcBox
        '
        Me.QcBox.Location = New System.Drawing.Point(592, 252)
        Me.QcBox.Name = "QcBox"
        Me.QcBox.Size = New System.Drawing.Size(140, 24)
        '
        'QsBox
        '
        Me.QsBox.Location = New System.Drawing.Point(8, 280)
        Me.QsBox.Name = "QsBox"
        Me.QsBox.Size = New System.Drawing.Size(140, 24)
        '
        'QnkBox
        '
        Me.QnkBox.Location = New System.Drawing.Point(154, 280)
        Me.QnkBox.Name = "QnkBox"
        Me.QnkBox.Size = New System.Drawing.Size(140, 24)
        '
        'QcLabel
        '
        Me.QcLabel.Location = New System.Drawing.Point(300, 280)
        Me.QcLabel.Name = "QcLabel"
        Me.QcLabel.Size = New System.Drawing.Size(140, 24)
        Me.QcLabel.Text = "Qc"
        '
        'DepthLabel
        '
        Me.DepthLabel.Location = New System.Drawing.Point(446, 280)
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(140, 24)
        Me.DepthLabel.Text = "Depth"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(592, 280)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(140, 24)
        Me.ConfirmButton.Text = "Confirm"
        '
        'KyBox
        '
        Me.KyBox.Location = New System.Drawing.Point(8, 308)
        Me.KyBox.Name = "KyBox"
        Me.KyBox.Size = New System.Drawing.Size(140, 24)
        '
        'KxBox
        '
        Me.KxBox.Location = New System.Drawing.Point(154, 308)
        Me.KxBox.Name = "KxBox"
        Me.KxBox.Size = New System.Drawing.Size(140, 24)
        '
        'AtmValueBox
        '
        Me.AtmValueBox.Location = New System.Drawing.Point(300, 308)
        Me.AtmValueBox.Name = "AtmValueBox"
        Me.AtmValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrefLabel
        '
        Me.PrefLabel.Location = New System.Drawing.Point(446, 308)
        Me.PrefLabel.Name = "PrefLabel"
        Me.PrefLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrefLabel.Text = "Pref"
        '
        'VurBox
        '
        Me.VurBox.Location = New System.Drawing.Point(592, 308)
        Me.VurBox.Name = "VurBox"
        Me.VurBox.Size = New System.Drawing.Size(140, 24)
        '
        'SampleGroup
        '
        Me.SampleGroup.Controls.Add(Me.InfoLabelOne2)
        Me.SampleGroup.Controls.Add(Me.InfoLabelTwo2)
        Me.SampleGroup.Controls.Add(Me.InfoLabelThree)
        Me.SampleGroup.Controls.Add(Me.InfoLabelFour)
        Me.SampleGroup.Controls.Add(Me.E50Box)
        Me.SampleGroup.Controls.Add(Me.KReeseTextBox)
        Me.SampleGroup.Controls.Add(Me.StatusLabelOne)
        Me.SampleGroup.Controls.Add(Me.StatusLabelTwo)
        Me.SampleGroup.Controls.Add(Me.StatusLabelThree)
        Me.SampleGroup.Controls.Add(Me.StatusLabelFour)
        Me.SampleGroup.Controls.Add(Me.FooterLabel2)
        Me.SampleGroup.Controls.Add(Me.MinShLabel)
        Me.SampleGroup.Controls.Add(Me.MinShTextBox)
        Me.SampleGroup.Controls.Add(Me.MinKLabel)
        Me.SampleGroup.Controls.Add(Me.MinKTextBox)
        Me.SampleGroup.Controls.Add(Me.EurLabel)
        Me.SampleGroup.Controls.Add(Me.EurTextBox)
        Me.SampleGroup.Controls.Add(Me.EuLabel)
        Me.SampleGroup.Location = New System.Drawing.Point(8, 340)
        Me.SampleGroup.Name = "SampleGroup"
        Me.SampleGroup.Size = New System.Drawing.Size(738, 136)
        Me.SampleGroup.Text = "Sample"
        '
        'InfoLabelOne2
        '
        Me.InfoLabelOne2.Location = New System.Drawing.Point(8, 20)
        Me.InfoLabelOne2.Name = "InfoLabelOne2"
        Me.InfoLabelOne2.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelOne2.Text = "Info Label One2"
        '
        'InfoLabelTwo2
        '
        Me.InfoLabelTwo2.Location = New System.Drawing.Point(154, 20)
        Me.InfoLabelTwo2.Name = "InfoLabelTwo2"
        Me.InfoLabelTwo2.Size = New System.Drawing.Size(140, 24)
        '
        'InfoLabelThree
        '
        Me.InfoLabelThree.Location = New System.Drawing.Point(300, 20)
        Me.InfoLabelThree.Name = "InfoLabelThree"
        Me.InfoLabelThree.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelThree.Text = "Info Label Three"
        '
        'InfoLabelFour
        '
        Me.InfoLabelFour.Location = New System.Drawing.Point(446, 20)
        Me.InfoLabelFour.Name = "InfoLabelFour"
        Me.InfoLabelFour.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelFour.Text = "Info Label Four"
        '
        'E50Box
        '
        Me.E50Box.Location = New System.Drawing.Point(592, 20)
        Me.E50Box.Name = "E50Box"
        Me.E50Box.Size = New System.Drawing.Size(140, 24)
        '
        'KReeseTextBox
        '
        Me.KReeseTextBox.Location = New System.Drawing.Point(8, 48)
        Me.KReeseTextBox.Name = "KReeseTextBox"
        Me.KReeseTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabelOne
        '
        Me.StatusLabelOne.Location = New System.Drawing.Point(154, 48)
        Me.StatusLabelOne.Name = "StatusLabelOne"
        Me.StatusLabelOne.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabelTwo
        '
        Me.StatusLabelTwo.Location = New System.Drawing.Point(300, 48)
        Me.StatusLabelTwo.Name = "StatusLabelTwo"
        Me.StatusLabelTwo.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabelThree
        '
        Me.StatusLabelThree.Location = New System.Drawing.Point(446, 48)
        Me.StatusLabelThree.Name = "StatusLabelThree"
        Me.StatusLabelThree.Size = New System.Drawing.Size(140, 24)
        '
        'StatusLabelFour
        '
        Me.StatusLabelFour.Location = New System.Drawing.Point(592, 48)
        Me.StatusLabelFour.Name = "StatusLabelFour"
        Me.StatusLabelFour.Size = New System.Drawing.Size(140, 24)
        '
        'FooterLabel2
        '
        Me.FooterLabel2.Location = New System.Drawing.Point(8, 76)
        Me.FooterLabel2.Name = "FooterLabel2"
        Me.FooterLabel2.Size = New System.Drawing.Size(140, 24)
        '
        'MediumDenseSandAndGravel040MenuItem
        '
        Me.MediumDenseSandAndGravel040MenuItem.Name = "MediumDenseSandAndGravel040MenuItem"
        Me.MediumDenseSandAndGravel040MenuItem.Text = "Medium Dense Sand And Gravel040"
        '
        'DenseSandAndGravel035MenuItem
        '
        Me.DenseSandAndGravel035MenuItem.Name = "DenseSandAndGravel035MenuItem"
        Me.DenseSandAndGravel035MenuItem.Text = "Dense Sand And Gravel035"
        '
        'NcClay10MenuItem
        '
        Me.NcClay10MenuItem.Name = "NcClay10MenuItem"
        Me.NcClay10MenuItem.Text = "Nc Clay10"
        '
        'OcClayMenuItem
        '
        Me.OcClayMenuItem.Name = "OcClayMenuItem"
        Me.OcClayMenuItem.Text = "Oc Clay"
        '
        'PrimarySoilMenu
        '
        Me.PrimarySoilMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MediumDenseSandAndGravel040MenuItem, Me.DenseSandAndGravel035MenuItem, Me.NcClay10MenuItem, Me.OcClayMenuItem, Me.SandAndGravel0MenuItem, Me.Clays1MenuItem})
        Me.PrimarySoilMenu.Name = "PrimarySoilMenu"
        '
        'SandAndGravel0MenuItem
        '
        Me.SandAndGravel0MenuItem.Name = "SandAndGravel0MenuItem"
        Me.SandAndGravel0MenuItem.Text = "Sand And Gravel0"
        '
        'Clays1MenuItem
        '
        Me.Clays1MenuItem.Name = "Clays1MenuItem"
        Me.Clays1MenuItem.Text = "Clays1"
        '
        'SecondarySoilMenu
        '
        Me.SecondarySoilMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FirstExtraMenuItem, Me.SecondExtraMenuItem})
        Me.SecondarySoilMenu.Name = "SecondarySoilMenu"
        '
        'FirstExtraMenuItem
        '
        Me.FirstExtraMenuItem.Name = "FirstExtraMenuItem"
        Me.FirstExtraMenuItem.Text = "First Extra"
        '
        'SecondExtraMenuItem
        '
        Me.SecondExtraMenuItem.Name = "SecondExtraMenuItem"
        Me.SecondExtraMenuItem.Text = "Second Extra"
        '
        'MinShLabel
        '
        Me.MinShLabel.Location = New System.Drawing.Point(154, 76)
        Me.MinShLabel.Name = "MinShLabel"
        Me.MinShLabel.Size = New System.Drawing.Size(140, 24)
        '
        'MinShTextBox
        '
        Me.MinShTextBox.Location = New System.Drawing.Point(300, 76)
        Me.MinShTextBox.Name = "MinShTextBox"
        Me.MinShTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'MinKLabel
        '
        Me.MinKLabel.Location = New System.Drawing.Point(446, 76)
        Me.MinKLabel.Name = "MinKLabel"
        Me.MinKLabel.Size = New System.Drawing.Size(140, 24)
        Me.MinKLabel.Text = "Min K"
        '
        'MinKTextBox
        '
        Me.MinKTextBox.Location = New System.Drawing.Point(592, 76)
        Me.MinKTextBox.Name = "MinKTextBox"
        Me.MinKTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EurLabel
        '
        Me.EurLabel.Location = New System.Drawing.Point(8, 104)
        Me.EurLabel.Name = "EurLabel"
        Me.EurLabel.Size = New System.Drawing.Size(140, 24)
        Me.EurLabel.Text = "Eur"
        '
        'EurTextBox
        '
        Me.EurTextBox.Location = New System.Drawing.Point(154, 104)
        Me.EurTextBox.Name = "EurTextBox"
        Me.EurTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EuLabel
        '
        Me.EuLabel.Location = New System.Drawing.Point(300, 104)
        Me.EuLabel.Name = "EuLabel"
        Me.EuLabel.Size = New System.Drawing.Size(140, 24)
        Me.EuLabel.Text = "Eu"
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.FirstTabPage)
        Me.MainTabControl.Controls.Add(Me.OptionsTabPage)
        Me.MainTabControl.Controls.Add(Me.BondTabPage)
        Me.MainTabControl.Location = New System.Drawing.Point(8, 484)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.Size = New System.Drawing.Size(1074, 2960)
        '
        'FirstTabPage
        '
        Me.FirstTabPage.Controls.Add(Me.NsptTrackBar)
        Me.FirstTabPage.Controls.Add(Me.NsptTitleLabel)
        Me.FirstTabPage.Controls.Add(Me.DepthTrackBar)
        Me.FirstTabPage.Controls.Add(Me.GtTitleLabel)
        Me.FirstTabPage.Controls.Add(Me.SuTitleLabel)
        Me.FirstTabPage.Controls.Add(Me.SuTrackBar)
        Me.FirstTabPage.Controls.Add(Me.FrTitleLabel)
        Me.FirstTabPage.Controls.Add(Me.FrTrackBar)
        Me.FirstTabPage.Controls.Add(Me.CTitleLabel)
        Me.FirstTabPage.Controls.Add(Me.NsptValueLabel)
        Me.FirstTabPage.Controls.Add(Me.GtValueLabel)
        Me.FirstTabPage.Controls.Add(Me.SuValueLabel)
        Me.FirstTabPage.Controls.Add(Me.FrValueLabel)
        Me.FirstTabPage.Controls.Add(Me.CValueLabel)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel01)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel02)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel03)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel04)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel05)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel06)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel07)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel08)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel09)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel10)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel11)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel12)
        Me.FirstTabPage.Controls.Add(Me.CTrackBar)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel13)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel14)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel15)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel16)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel17)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel18)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel19)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel20)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel21)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel22)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel23)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel24)
        Me.FirstTabPage.Controls.Add(Me.ParameterLabel25)
        Me.FirstTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FirstTabPage.Name = "FirstTabPage"
        Me.FirstTabPage.Size = New System.Drawing.Size(778, 299)
        Me.FirstTabPage.AutoScroll = True
        Me.FirstTabPage.Text = "First"
        '
        'NsptTrackBar
        '
        Me.NsptTrackBar.Location = New System.Drawing.Point(8, 8)
        Me.NsptTrackBar.Name = "NsptTrackBar"
        Me.NsptTrackBar.Size = New System.Drawing.Size(160, 45)
        '
        'NsptTitleLabel
        '
        Me.NsptTitleLabel.Location = New System.Drawing.Point(174, 8)
        Me.NsptTitleLabel.Name = "NsptTitleLabel"
        Me.NsptTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.NsptTitleLabel.Text = "Nspt Title"
        '
        'DepthTrackBar
        '
        Me.DepthTrackBar.Location = New System.Drawing.Point(320, 8)
        Me.DepthTrackBar.Name = "DepthTrackBar"
        Me.DepthTrackBar.Size = New System.Drawing.Size(160, 45)
        '
        'GtTitleLabel
        '
        Me.GtTitleLabel.Location = New System.Drawing.Point(486, 8)
        Me.GtTitleLabel.Name = "GtTitleLabel"
        Me.GtTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.GtTitleLabel.Text = "Gt Title"
        '
        'SuTitleLabel
        '
        Me.SuTitleLabel.Location = New System.Drawing.Point(632, 8)
        Me.SuTitleLabel.Name = "SuTitleLabel"
        Me.SuTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.SuTitleLabel.Text = "Su Title"
        '
        'SuTrackBar
        '
        Me.SuTrackBar.Location = New System.Drawing.Point(8, 57)
        Me.SuTrackBar.Name = "SuTrackBar"
        Me.SuTrackBar.Size = New System.Drawing.Size(160, 45)
        '
        'FrTitleLabel
        '
        Me.FrTitleLabel.Location = New System.Drawing.Point(174, 57)
        Me.FrTitleLabel.Name = "FrTitleLabel"
        Me.FrTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.FrTitleLabel.Text = "Fr Title"
        '
        'FrTrackBar
        '
        Me.FrTrackBar.Location = New System.Drawing.Point(320, 57)
        Me.FrTrackBar.Name = "FrTrackBar"
        Me.FrTrackBar.Size = New System.Drawing.Size(160, 45)
        '
        'CTitleLabel
        '
        Me.CTitleLabel.Location = New System.Drawing.Point(486, 57)
        Me.CTitleLabel.Name = "CTitleLabel"
        Me.CTitleLabel.Size = New System.Drawing.Size(140, 24)
        Me.CTitleLabel.Text = "CTitle"
        '
        'NsptValueLabel
        '
        Me.NsptValueLabel.Location = New System.Drawing.Point(632, 57)
        Me.NsptValueLabel.Name = "NsptValueLabel"
        Me.NsptValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.NsptValueLabel.Text = "Nspt Value"
        '
        'GtValueLabel
        '
        Me.GtValueLabel.Location = New System.Drawing.Point(8, 106)
        Me.GtValueLabel.Name = "GtValueLabel"
        Me.GtValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.GtValueLabel.Text = "Gt Value"
        '
        'SuValueLabel
        '
        Me.SuValueLabel.Location = New System.Drawing.Point(154, 106)
        Me.SuValueLabel.Name = "SuValueLabel"
        Me.SuValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.SuValueLabel.Text = "Su Value"
        '
        'FrValueLabel
        '
        Me.FrValueLabel.Location = New System.Drawing.Point(300, 106)
        Me.FrValueLabel.Name = "FrValueLabel"
        Me.FrValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.FrValueLabel.Text = "Fr Value"
        '
        'CValueLabel
        '
        Me.CValueLabel.Location = New System.Drawing.Point(446, 106)
        Me.CValueLabel.Name = "CValueLabel"
        Me.CValueLabel.Size = New System.Drawing.Size(140, 24)
        Me.CValueLabel.Text = "CValue"
        '
        'ParameterLabel01
        '
        Me.ParameterLabel01.Location = New System.Drawing.Point(592, 106)
        Me.ParameterLabel01.Name = "ParameterLabel01"
        Me.ParameterLabel01.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel01.Text = "Parameter 01"
        '
        'ParameterLabel02
        '
        Me.ParameterLabel02.Location = New System.Drawing.Point(8, 134)
        Me.ParameterLabel02.Name = "ParameterLabel02"
        Me.ParameterLabel02.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel02.Text = "Parameter 02"
        '
        'ParameterLabel03
        '
        Me.ParameterLabel03.Location = New System.Drawing.Point(154, 134)
        Me.ParameterLabel03.Name = "ParameterLabel03"
        Me.ParameterLabel03.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel03.Text = "Parameter 03"
        '
        'ParameterLabel04
        '
        Me.ParameterLabel04.Location = New System.Drawing.Point(300, 134)
        Me.ParameterLabel04.Name = "ParameterLabel04"
        Me.ParameterLabel04.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel04.Text = "Parameter 04"
        '
        'ParameterLabel05
        '
        Me.ParameterLabel05.Location = New System.Drawing.Point(446, 134)
        Me.ParameterLabel05.Name = "ParameterLabel05"
        Me.ParameterLabel05.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel05.Text = "Parameter 05"
        '
        'ParameterLabel06
        '
        Me.ParameterLabel06.Location = New System.Drawing.Point(592, 134)
        Me.ParameterLabel06.Name = "ParameterLabel06"
        Me.ParameterLabel06.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel06.Text = "Parameter 06"
        '
        'ParameterLabel07
        '
        Me.ParameterLabel07.Location = New System.Drawing.Point(8, 162)
        Me.ParameterLabel07.Name = "ParameterLabel07"
        Me.ParameterLabel07.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel07.Text = "Parameter 07"
        '
        'ParameterLabel08
        '
        Me.ParameterLabel08.Location = New System.Drawing.Point(154, 162)
        Me.ParameterLabel08.Name = "ParameterLabel08"
        Me.ParameterLabel08.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel09
        '
        Me.ParameterLabel09.Location = New System.Drawing.Point(300, 162)
        Me.ParameterLabel09.Name = "ParameterLabel09"
        Me.ParameterLabel09.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel10
        '
        Me.ParameterLabel10.Location = New System.Drawing.Point(446, 162)
        Me.ParameterLabel10.Name = "ParameterLabel10"
        Me.ParameterLabel10.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel11
        '
        Me.ParameterLabel11.Location = New System.Drawing.Point(592, 162)
        Me.ParameterLabel11.Name = "ParameterLabel11"
        Me.ParameterLabel11.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel11.Text = "Parameter 11"
        '
        'ParameterLabel12
        '
        Me.ParameterLabel12.Location = New System.Drawing.Point(8, 190)
        Me.ParameterLabel12.Name = "ParameterLabel12"
        Me.ParameterLabel12.Size = New System.Drawing.Size(140, 24)
        '
        'CTrackBar
        '
        Me.CTrackBar.Location = New System.Drawing.Point(154, 190)
        Me.CTrackBar.Name = "CTrackBar"
        Me.CTrackBar.Size = New System.Drawing.Size(160, 45)
        '
        'ParameterLabel13
        '
        Me.ParameterLabel13.Location = New System.Drawing.Point(320, 190)
        Me.ParameterLabel13.Name = "ParameterLabel13"
        Me.ParameterLabel13.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel13.Text = "Parameter 13"
        '
        'ParameterLabel14
        '
        Me.ParameterLabel14.Location = New System.Drawing.Point(466, 190)
        Me.ParameterLabel14.Name = "ParameterLabel14"
        Me.ParameterLabel14.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel15
        '
        Me.ParameterLabel15.Location = New System.Drawing.Point(612, 190)
        Me.ParameterLabel15.Name = "ParameterLabel15"
        Me.ParameterLabel15.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel16
        '
        Me.ParameterLabel16.Location = New System.Drawing.Point(8, 239)
        Me.ParameterLabel16.Name = "ParameterLabel16"
        Me.ParameterLabel16.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel17
        '
        Me.ParameterLabel17.Location = New System.Drawing.Point(154, 239)
        Me.ParameterLabel17.Name = "ParameterLabel17"
        Me.ParameterLabel17.Size = New System.Drawing.Size(140, 24)
        Me.ParameterLabel17.Text = "Parameter 17"
        '
        'ParameterLabel18
        '
        Me.ParameterLabel18.Location = New System.Drawing.Point(300, 239)
        Me.ParameterLabel18.Name = "ParameterLabel18"
        Me.ParameterLabel18.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel19
        '
        Me.ParameterLabel19.Location = New System.Drawing.Point(446, 239)
        Me.ParameterLabel19.Name = "ParameterLabel19"
        Me.ParameterLabel19.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel20
        '
        Me.ParameterLabel20.Location = New System.Drawing.Point(592, 239)
        Me.ParameterLabel20.Name = "ParameterLabel20"
        Me.ParameterLabel20.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel21
        '
        Me.ParameterLabel21.Location = New System.Drawing.Point(8, 267)
        Me.ParameterLabel21.Name = "ParameterLabel21"
        Me.ParameterLabel21.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel22
        '
        Me.ParameterLabel22.Location = New System.Drawing.Point(154, 267)
        Me.ParameterLabel22.Name = "ParameterLabel22"
        Me.ParameterLabel22.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel23
        '
        Me.ParameterLabel23.Location = New System.Drawing.Point(300, 267)
        Me.ParameterLabel23.Name = "ParameterLabel23"
        Me.ParameterLabel23.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel24
        '
        Me.ParameterLabel24.Location = New System.Drawing.Point(446, 267)
        Me.ParameterLabel24.Name = "ParameterLabel24"
        Me.ParameterLabel24.Size = New System.Drawing.Size(140, 24)
        '
        'ParameterLabel25
        '
        Me.ParameterLabel25.Location = New System.Drawing.Point(592, 267)
        Me.ParameterLabel25.Name = "ParameterLabel25"
        Me.ParameterLabel25.Size = New System.Drawing.Size(140, 24)
        '
        'OptionsTabPage
        '
        Me.OptionsTabPage.Controls.Add(Me.ValueTextBox)
        Me.OptionsTabPage.Controls.Add(Me.OptionCheckBox1)
        Me.OptionsTabPage.Controls.Add(Me.OptionCheckBox2)
        Me.OptionsTabPage.Controls.Add(Me.OptionCheckBox3)
        Me.OptionsTabPage.Controls.Add(Me.OptionCheckBox4)
        Me.OptionsTabPage.Controls.Add(Me.OptionCheckBox5)
        Me.OptionsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.OptionsTabPage.Name = "OptionsTabPage"
        Me.OptionsTabPage.Size = New System.Drawing.Size(738, 68)
        Me.OptionsTabPage.AutoScroll = True
        Me.OptionsTabPage.Text = "Options"
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(8, 8)
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.ValueTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'OptionCheckBox1
        '
        Me.OptionCheckBox1.Location = New System.Drawing.Point(154, 8)
        Me.OptionCheckBox1.Name = "OptionCheckBox1"
        Me.OptionCheckBox1.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox1.Text = "Option 1"
        '
        'OptionCheckBox2
        '
        Me.OptionCheckBox2.Location = New System.Drawing.Point(300, 8)
        Me.OptionCheckBox2.Name = "OptionCheckBox2"
        Me.OptionCheckBox2.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox2.Text = "Option 2"
        '
        'OptionCheckBox3
        '
        Me.OptionCheckBox3.Location = New System.Drawing.Point(446, 8)
        Me.OptionCheckBox3.Name = "OptionCheckBox3"
        Me.OptionCheckBox3.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox3.Text = "Option 3"
        '
        'OptionCheckBox4
        '
        Me.OptionCheckBox4.Location = New System.Drawing.Point(592, 8)
        Me.OptionCheckBox4.Name = "OptionCheckBox4"
        Me.OptionCheckBox4.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox4.Text = "Option 4"
        '
        'OptionCheckBox5
        '
        Me.OptionCheckBox5.Location = New System.Drawing.Point(8, 36)
        Me.OptionCheckBox5.Name = "OptionCheckBox5"
        Me.OptionCheckBox5.Size = New System.Drawing.Size(140, 24)
        Me.OptionCheckBox5.Text = "Option 5"
        '
        'BondTabPage
        '
        Me.BondTabPage.Controls.Add(Me.CaptionLabel01)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel02)
        Me.BondTabPage.Controls.Add(Me.BondTextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel03)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel04)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel05)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel06)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel07)
        Me.BondTabPage.Controls.Add(Me.ParatieCheckBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel08)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel09)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel10)
        Me.BondTabPage.Controls.Add(Me.FRpeakText)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel11)
        Me.BondTabPage.Controls.Add(Me.N60TextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel12)
        Me.BondTabPage.Controls.Add(Me.KaInputText)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel13)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel14)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel15)
        Me.BondTabPage.Controls.Add(Me.SvTotTextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel16)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel17)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel18)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel19)
        Me.BondTabPage.Controls.Add(Me.PiTextBox)
        Me.BondTabPage.Controls.Add(Me.D50TextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel20)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel21)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel22)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel23)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel24)
        Me.BondTabPage.Controls.Add(Me.DrTextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel25)
        Me.BondTabPage.Controls.Add(Me.OcrTextBox)
        Me.BondTabPage.Controls.Add(Me.CaptionLabel26)
        Me.BondTabPage.Controls.Add(Me.WaterDepthText)
        Me.BondTabPage.Controls.Add(Me.NHammerTextBox)
        Me.BondTabPage.Controls.Add(Me.CancelButton)
        Me.BondTabPage.Controls.Add(Me.OkButton)
        Me.BondTabPage.Controls.Add(Me.MainTabs)
        Me.BondTabPage.Location = New System.Drawing.Point(4, 22)
        Me.BondTabPage.Name = "BondTabPage"
        Me.BondTabPage.Size = New System.Drawing.Size(1066, 2930)
        Me.BondTabPage.AutoScroll = True
        Me.BondTabPage.Text = "Bond"
        '
        'CaptionLabel01
        '
        Me.CaptionLabel01.Location = New System.Drawing.Point(8, 8)
        Me.CaptionLabel01.Name = "CaptionLabel01"
        Me.CaptionLabel01.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel01.Text = "Caption 01"
        '
        'CaptionLabel02
        '
        Me.CaptionLabel02.Location = New System.Drawing.Point(154, 8)
        Me.CaptionLabel02.Name = "CaptionLabel02"
        Me.CaptionLabel02.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel02.Text = "Caption 02"
        '
        'BondTextBox
        '
        Me.BondTextBox.Location = New System.Drawing.Point(300, 8)
        Me.BondTextBox.Name = "BondTextBox"
        Me.BondTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel03
        '
        Me.CaptionLabel03.Location = New System.Drawing.Point(446, 8)
        Me.CaptionLabel03.Name = "CaptionLabel03"
        Me.CaptionLabel03.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel03.Text = "Caption 03"
        '
        'CaptionLabel04
        '
        Me.CaptionLabel04.Location = New System.Drawing.Point(592, 8)
        Me.CaptionLabel04.Name = "CaptionLabel04"
        Me.CaptionLabel04.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel04.Text = "Caption 04"
        '
        'CaptionLabel05
        '
        Me.CaptionLabel05.Location = New System.Drawing.Point(8, 36)
        Me.CaptionLabel05.Name = "CaptionLabel05"
        Me.CaptionLabel05.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel05.Text = "Caption 05"
        '
        'CaptionLabel06
        '
        Me.CaptionLabel06.Location = New System.Drawing.Point(154, 36)
        Me.CaptionLabel06.Name = "CaptionLabel06"
        Me.CaptionLabel06.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel06.Text = "Caption 06"
        '
        'CaptionLabel07
        '
        Me.CaptionLabel07.Location = New System.Drawing.Point(300, 36)
        Me.CaptionLabel07.Name = "CaptionLabel07"
        Me.CaptionLabel07.Size = New System.Drawing.Size(140, 24)
        '
        'ParatieCheckBox
        '
        Me.ParatieCheckBox.Location = New System.Drawing.Point(446, 36)
        Me.ParatieCheckBox.Name = "ParatieCheckBox"
        Me.ParatieCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ParatieCheckBox.Text = "Paratie"
        '
        'CaptionLabel08
        '
        Me.CaptionLabel08.Location = New System.Drawing.Point(592, 36)
        Me.CaptionLabel08.Name = "CaptionLabel08"
        Me.CaptionLabel08.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel08.Text = "Caption 08"
        '
        'CaptionLabel09
        '
        Me.CaptionLabel09.Location = New System.Drawing.Point(8, 64)
        Me.CaptionLabel09.Name = "CaptionLabel09"
        Me.CaptionLabel09.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel09.Text = "Caption 09"
        '
        'CaptionLabel10
        '
        Me.CaptionLabel10.Location = New System.Drawing.Point(154, 64)
        Me.CaptionLabel10.Name = "CaptionLabel10"
        Me.CaptionLabel10.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel10.Text = "Caption 10"
        '
        'FRpeakText
        '
        Me.FRpeakText.Location = New System.Drawing.Point(300, 64)
        Me.FRpeakText.Name = "FRpeakText"
        Me.FRpeakText.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel11
        '
        Me.CaptionLabel11.Location = New System.Drawing.Point(446, 64)
        Me.CaptionLabel11.Name = "CaptionLabel11"
        Me.CaptionLabel11.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel11.Text = "Caption 11"
        '
        'N60TextBox
        '
        Me.N60TextBox.Location = New System.Drawing.Point(592, 64)
        Me.N60TextBox.Name = "N60TextBox"
        Me.N60TextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel12
        '
        Me.CaptionLabel12.Location = New System.Drawing.Point(8, 92)
        Me.CaptionLabel12.Name = "CaptionLabel12"
        Me.CaptionLabel12.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel12.Text = "Caption 12"
        '
        'KaInputText
        '
        Me.KaInputText.Location = New System.Drawing.Point(154, 92)
        Me.KaInputText.Name = "KaInputText"
        Me.KaInputText.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel13
        '
        Me.CaptionLabel13.Location = New System.Drawing.Point(300, 92)
        Me.CaptionLabel13.Name = "CaptionLabel13"
        Me.CaptionLabel13.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel14
        '
        Me.CaptionLabel14.Location = New System.Drawing.Point(446, 92)
        Me.CaptionLabel14.Name = "CaptionLabel14"
        Me.CaptionLabel14.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel14.Text = "Caption 14"
        '
        'CaptionLabel15
        '
        Me.CaptionLabel15.Location = New System.Drawing.Point(592, 92)
        Me.CaptionLabel15.Name = "CaptionLabel15"
        Me.CaptionLabel15.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel15.Text = "Caption 15"
        '
        'SvTotTextBox
        '
        Me.SvTotTextBox.Location = New System.Drawing.Point(8, 120)
        Me.SvTotTextBox.Name = "SvTotTextBox"
        Me.SvTotTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel16
        '
        Me.CaptionLabel16.Location = New System.Drawing.Point(154, 120)
        Me.CaptionLabel16.Name = "CaptionLabel16"
        Me.CaptionLabel16.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel17
        '
        Me.CaptionLabel17.Location = New System.Drawing.Point(300, 120)
        Me.CaptionLabel17.Name = "CaptionLabel17"
        Me.CaptionLabel17.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel17.Text = "Caption 17"
        '
        'CaptionLabel18
        '
        Me.CaptionLabel18.Location = New System.Drawing.Point(446, 120)
        Me.CaptionLabel18.Name = "CaptionLabel18"
        Me.CaptionLabel18.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel18.Text = "Caption 18"
        '
        'CaptionLabel19
        '
        Me.CaptionLabel19.Location = New System.Drawing.Point(592, 120)
        Me.CaptionLabel19.Name = "CaptionLabel19"
        Me.CaptionLabel19.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel19.Text = "Caption 19"
        '
        'PiTextBox
        '
        Me.PiTextBox.Location = New System.Drawing.Point(8, 148)
        Me.PiTextBox.Name = "PiTextBox"
        Me.PiTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'D50TextBox
        '
        Me.D50TextBox.Location = New System.Drawing.Point(154, 148)
        Me.D50TextBox.Name = "D50TextBox"
        Me.D50TextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel20
        '
        Me.CaptionLabel20.Location = New System.Drawing.Point(300, 148)
        Me.CaptionLabel20.Name = "CaptionLabel20"
        Me.CaptionLabel20.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel20.Text = "Caption 20"
        '
        'CaptionLabel21
        '
        Me.CaptionLabel21.Location = New System.Drawing.Point(446, 148)
        Me.CaptionLabel21.Name = "CaptionLabel21"
        Me.CaptionLabel21.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel21.Text = "Caption 21"
        '
        'CaptionLabel22
        '
        Me.CaptionLabel22.Location = New System.Drawing.Point(592, 148)
        Me.CaptionLabel22.Name = "CaptionLabel22"
        Me.CaptionLabel22.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel22.Text = "Caption 22"
        '
        'CaptionLabel23
        '
        Me.CaptionLabel23.Location = New System.Drawing.Point(8, 176)
        Me.CaptionLabel23.Name = "CaptionLabel23"
        Me.CaptionLabel23.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel23.Text = "Caption 23"
        '
        'CaptionLabel24
        '
        Me.CaptionLabel24.Location = New System.Drawing.Point(154, 176)
        Me.CaptionLabel24.Name = "CaptionLabel24"
        Me.CaptionLabel24.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel24.Text = "Caption 24"
        '
        'DrTextBox
        '
        Me.DrTextBox.Location = New System.Drawing.Point(300, 176)
        Me.DrTextBox.Name = "DrTextBox"
        Me.DrTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FrcvContextMenu
        '
        Me.FrcvContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrcvOneMenuItem, Me.FrcvTwoMenuItem, Me.FrcvThreeMenuItem, Me.FrcvFourMenuItem})
        Me.FrcvContextMenu.Name = "FrcvContextMenu"
        '
        'FrcvOneMenuItem
        '
        Me.FrcvOneMenuItem.Name = "FrcvOneMenuItem"
        Me.FrcvOneMenuItem.Text = "Frcv One"
        '
        'FrcvTwoMenuItem
        '
        Me.FrcvTwoMenuItem.Name = "FrcvTwoMenuItem"
        Me.FrcvTwoMenuItem.Text = "Frcv Two"
        '
        'FrcvThreeMenuItem
        '
        Me.FrcvThreeMenuItem.Name = "FrcvThreeMenuItem"
        Me.FrcvThreeMenuItem.Text = "Frcv Three"
        '
        'FrcvFourMenuItem
        '
        Me.FrcvFourMenuItem.Name = "FrcvFourMenuItem"
        Me.FrcvFourMenuItem.Text = "Frcv Four"
        '
        'FrPeakContextMenu
        '
        Me.FrPeakContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrPeakBoltonMenuItem, Me.FrPeakRalnelorMenuItem})
        Me.FrPeakContextMenu.Name = "FrPeakContextMenu"
        '
        'FrPeakBoltonMenuItem
        '
        Me.FrPeakBoltonMenuItem.Name = "FrPeakBoltonMenuItem"
        Me.FrPeakBoltonMenuItem.Text = "Fr Peak Bolton"
        '
        'FrPeakRalnelorMenuItem
        '
        Me.FrPeakRalnelorMenuItem.Name = "FrPeakRalnelorMenuItem"
        Me.FrPeakRalnelorMenuItem.Text = "Fr Peak Ralnelor"
        '
        'SuEstContextMenu
        '
        Me.SuEstContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SuEstCone15MenuItem, Me.SuEstConeVarMenuItem, Me.SuEstOcrPiMenuItem})
        Me.SuEstContextMenu.Name = "SuEstContextMenu"
        '
        'SuEstCone15MenuItem
        '
        Me.SuEstCone15MenuItem.Name = "SuEstCone15MenuItem"
        Me.SuEstCone15MenuItem.Text = "Su Est Cone15"
        '
        'SuEstConeVarMenuItem
        '
        Me.SuEstConeVarMenuItem.Name = "SuEstConeVarMenuItem"
        Me.SuEstConeVarMenuItem.Text = "Su Est Cone Var"
        '
        'SuEstOcrPiMenuItem
        '
        Me.SuEstOcrPiMenuItem.Name = "SuEstOcrPiMenuItem"
        Me.SuEstOcrPiMenuItem.Text = "Su Est Ocr Pi"
        '
        'CntmContextMenu
        '
        Me.CntmContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrCvClay1MenuItem})
        Me.CntmContextMenu.Name = "CntmContextMenu"
        '
        'FrCvClay1MenuItem
        '
        Me.FrCvClay1MenuItem.Name = "FrCvClay1MenuItem"
        Me.FrCvClay1MenuItem.Text = "Fr Cv Clay1"
        '
        'FrPeakClayContextMenu
        '
        Me.FrPeakClayContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrPeakEstClayMenuItem})
        Me.FrPeakClayContextMenu.Name = "FrPeakClayContextMenu"
        '
        'FrPeakEstClayMenuItem
        '
        Me.FrPeakEstClayMenuItem.Name = "FrPeakEstClayMenuItem"
        Me.FrPeakEstClayMenuItem.Text = "Fr Peak Est Clay"
        '
        'DrContextMenu
        '
        Me.DrContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DrEstN60MenuItem, Me.DrEstOcQcMenuItem, Me.DrEstNcQcMenuItem})
        Me.DrContextMenu.Name = "DrContextMenu"
        '
        'DrEstN60MenuItem
        '
        Me.DrEstN60MenuItem.Name = "DrEstN60MenuItem"
        Me.DrEstN60MenuItem.Text = "Dr Est N60"
        '
        'DrEstOcQcMenuItem
        '
        Me.DrEstOcQcMenuItem.Name = "DrEstOcQcMenuItem"
        Me.DrEstOcQcMenuItem.Text = "Dr Est Oc Qc"
        '
        'DrEstNcQcMenuItem
        '
        Me.DrEstNcQcMenuItem.Name = "DrEstNcQcMenuItem"
        Me.DrEstNcQcMenuItem.Text = "Dr Est Nc Qc"
        '
        'CaptionLabel25
        '
        Me.CaptionLabel25.Location = New System.Drawing.Point(446, 176)
        Me.CaptionLabel25.Name = "CaptionLabel25"
        Me.CaptionLabel25.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel25.Text = "Caption 25"
        '
        'OcrTextBox
        '
        Me.OcrTextBox.Location = New System.Drawing.Point(592, 176)
        Me.OcrTextBox.Name = "OcrTextBox"
        Me.OcrTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CaptionLabel26
        '
        Me.CaptionLabel26.Location = New System.Drawing.Point(8, 204)
        Me.CaptionLabel26.Name = "CaptionLabel26"
        Me.CaptionLabel26.Size = New System.Drawing.Size(140, 24)
        Me.CaptionLabel26.Text = "Caption 26"
        '
        'WaterDepthText
        '
        Me.WaterDepthText.Location = New System.Drawing.Point(154, 204)
        Me.WaterDepthText.Name = "WaterDepthText"
        Me.WaterDepthText.Size = New System.Drawing.Size(140, 24)
        '
        'KoNcMenu
        '
        Me.KoNcMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KoJackyMenuItem})
        Me.KoNcMenu.Name = "KoNcMenu"
        '
        'KpMenu
        '
        Me.KpMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KpEstGraphMenuItem, Me.KpEstRankineMenuItem, Me.KpEstCaquotMenuItem})
        Me.KpMenu.Name = "KpMenu"
        '
        'KaCvMenu
        '
        Me.KaCvMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KaEstRankineMenuItem, Me.KaEstGraphMenuItem})
        Me.KaCvMenu.Name = "KaCvMenu"
        '
        'NHammerTextBox
        '
        Me.NHammerTextBox.Location = New System.Drawing.Point(300, 204)
        Me.NHammerTextBox.Name = "NHammerTextBox"
        Me.NHammerTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LoadMenu
        '
        Me.LoadMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EFromNsptMenuItem, Me.EFromQcMenuItem, Me.E25NsptMpaMenuItem})
        Me.LoadMenu.Name = "LoadMenu"
        '
        'CurrencyMenu
        '
        Me.CurrencyMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem43, Me.MenuItem44, Me.Eur3XEloadMenuItem})
        Me.CurrencyMenu.Name = "CurrencyMenu"
        '
        'AtmMenu
        '
        Me.AtmMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AtmMenuItem, Me.EFromDrMenuItem})
        Me.AtmMenu.Name = "AtmMenu"
        '
        'ClaySoftV04MenuItem1
        '
        Me.ClaySoftV04MenuItem1.Name = "ClaySoftV04MenuItem1"
        Me.ClaySoftV04MenuItem1.Text = "Clay Soft V04 1"
        '
        'ClaySoftV04MenuItem2
        '
        Me.ClaySoftV04MenuItem2.Name = "ClaySoftV04MenuItem2"
        Me.ClaySoftV04MenuItem2.Text = "Clay Soft V04 2"
        '
        'ClaySoftV04MenuItem3
        '
        Me.ClaySoftV04MenuItem3.Name = "ClaySoftV04MenuItem3"
        Me.ClaySoftV04MenuItem3.Text = "Clay Soft V04 3"
        '
        'ClaySoftV04MenuItem4
        '
        Me.ClaySoftV04MenuItem4.Name = "ClaySoftV04MenuItem4"
        Me.ClaySoftV04MenuItem4.Text = "Clay Soft V04 4"
        '
        'ClaySoftV04MenuItem5
        '
        Me.ClaySoftV04MenuItem5.Name = "ClaySoftV04MenuItem5"
        Me.ClaySoftV04MenuItem5.Text = "Clay Soft V04 5"
        '
        'ClaySoftContextMenu
        '
        Me.ClaySoftContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GravelCmsecMenuItem1, Me.GravelCmsecMenuItem2, Me.GravelCmsecMenuItem3, Me.GravelCmsecMenuItem4, Me.GravelCmsecMenuItem5, Me.GravelCmsecMenuItem6})
        Me.ClaySoftContextMenu.Name = "ClaySoftContextMenu"
        '
        'GravelCmsecMenuItem1
        '
        Me.GravelCmsecMenuItem1.Name = "GravelCmsecMenuItem1"
        Me.GravelCmsecMenuItem1.Text = "Gravel Cmsec 1"
        '
        'GravelCmsecMenuItem2
        '
        Me.GravelCmsecMenuItem2.Name = "GravelCmsecMenuItem2"
        Me.GravelCmsecMenuItem2.Text = "Gravel Cmsec 2"
        '
        'GravelCmsecMenuItem3
        '
        Me.GravelCmsecMenuItem3.Name = "GravelCmsecMenuItem3"
        Me.GravelCmsecMenuItem3.Text = "Gravel Cmsec 3"
        '
        'GravelCmsecMenuItem4
        '
        Me.GravelCmsecMenuItem4.Name = "GravelCmsecMenuItem4"
        Me.GravelCmsecMenuItem4.Text = "Gravel Cmsec 4"
        '
        'GravelCmsecMenuItem5
        '
        Me.GravelCmsecMenuItem5.Name = "GravelCmsecMenuItem5"
        Me.GravelCmsecMenuItem5.Text = "Gravel Cmsec 5"
        '
        'GravelCmsecMenuItem6
        '
        Me.GravelCmsecMenuItem6.Name = "GravelCmsecMenuItem6"
        Me.GravelCmsecMenuItem6.Text = "Gravel Cmsec 6"
        '
        'PrimaryContextMenu
        '
        Me.PrimaryContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtraMenuItem1, Me.ExtraMenuItem2})
        Me.PrimaryContextMenu.Name = "PrimaryContextMenu"
        '
        'ExtraMenuItem1
        '
        Me.ExtraMenuItem1.Name = "ExtraMenuItem1"
        Me.ExtraMenuItem1.Text = "Extra 1"
        '
        'ExtraMenuItem2
        '
        Me.ExtraMenuItem2.Name = "ExtraMenuItem2"
        Me.ExtraMenuItem2.Text = "Extra 2"
        '
        'SecondaryContextMenu
        '
        Me.SecondaryContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardMenuItem1, Me.StandardMenuItem2, Me.StandardMenuItem3, Me.StandardMenuItem4, Me.StandardMenuItem5, Me.StandardMenuItem6, Me.StandardMenuItem7, Me.StandardMenuItem8, Me.StandardMenuItem9, Me.StandardMenuItem10, Me.StandardMenuItem11, Me.StandardMenuItem12})
        Me.SecondaryContextMenu.Name = "SecondaryContextMenu"
        '
        'StandardMenuItem1
        '
        Me.StandardMenuItem1.Name = "StandardMenuItem1"
        Me.StandardMenuItem1.Text = "Standard 1"
        '
        'StandardMenuItem2
        '
        Me.StandardMenuItem2.Name = "StandardMenuItem2"
        Me.StandardMenuItem2.Text = "Standard 2"
        '
        'StandardMenuItem3
        '
        Me.StandardMenuItem3.Name = "StandardMenuItem3"
        Me.StandardMenuItem3.Text = "Standard 3"
        '
        'StandardMenuItem4
        '
        Me.StandardMenuItem4.Name = "StandardMenuItem4"
        Me.StandardMenuItem4.Text = "Standard 4"
        '
        'StandardMenuItem5
        '
        Me.StandardMenuItem5.Name = "StandardMenuItem5"
        Me.StandardMenuItem5.Text = "Standard 5"
        '
        'StandardMenuItem6
        '
        Me.StandardMenuItem6.Name = "StandardMenuItem6"
        Me.StandardMenuItem6.Text = "Standard 6"
        '
        'StandardMenuItem7
        '
        Me.StandardMenuItem7.Name = "StandardMenuItem7"
        Me.StandardMenuItem7.Text = "Standard 7"
        '
        'StandardMenuItem8
        '
        Me.StandardMenuItem8.Name = "StandardMenuItem8"
        Me.StandardMenuItem8.Text = "Standard 8"
        '
        'StandardMenuItem9
        '
        Me.StandardMenuItem9.Name = "StandardMenuItem9"
        Me.StandardMenuItem9.Text = "Standard 9"
        '
        'StandardMenuItem10
        '
        Me.StandardMenuItem10.Name = "StandardMenuItem10"
        Me.StandardMenuItem10.Text = "Standard 10"
        '
        'StandardMenuItem11
        '
        Me.StandardMenuItem11.Name = "StandardMenuItem11"
        Me.StandardMenuItem11.Text = "Standard 11"
        '
        'StandardMenuItem12
        '
        Me.StandardMenuItem12.Name = "StandardMenuItem12"
        Me.StandardMenuItem12.Text = "Standard 12"
        '
        'EstimateMenu
        '
        Me.EstimateMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZeroSetMenuItem, Me.BustamenteMenuItem})
        Me.EstimateMenu.Name = "EstimateMenu"
        '
        'ZeroSetMenuItem
        '
        Me.ZeroSetMenuItem.Name = "ZeroSetMenuItem"
        Me.ZeroSetMenuItem.Text = "Zero Set"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(446, 204)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(592, 204)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        Me.OkButton.Text = "Ok"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.TabPageOne)
        Me.MainTabs.Controls.Add(Me.TabPageTwo)
        Me.MainTabs.Controls.Add(Me.TabPageThree)
        Me.MainTabs.Controls.Add(Me.TabPageFour)
        Me.MainTabs.Controls.Add(Me.DataTabPage)
        Me.MainTabs.Controls.Add(Me.FirstTab)
        Me.MainTabs.Controls.Add(Me.SecondTab)
        Me.MainTabs.Controls.Add(Me.TBP_SandN)
        Me.MainTabs.Location = New System.Drawing.Point(8, 236)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.Size = New System.Drawing.Size(1050, 2686)
        '
        'TabPageOne
        '
        Me.TabPageOne.Location = New System.Drawing.Point(4, 22)
        Me.TabPageOne.Name = "TabPageOne"
        Me.TabPageOne.Size = New System.Drawing.Size(120, 60)
        Me.TabPageOne.AutoScroll = True
        Me.TabPageOne.Text = "Tab Page One"
        '
        'TabPageTwo
        '
        Me.TabPageTwo.Location = New System.Drawing.Point(4, 22)
        Me.TabPageTwo.Name = "TabPageTwo"
        Me.TabPageTwo.Size = New System.Drawing.Size(120, 60)
        Me.TabPageTwo.AutoScroll = True
        Me.TabPageTwo.Text = "Tab Page Two"
        '
        'TabPageThree
        '
        Me.TabPageThree.Location = New System.Drawing.Point(4, 22)
        Me.TabPageThree.Name = "TabPageThree"
        Me.TabPageThree.Size = New System.Drawing.Size(120, 60)
        Me.TabPageThree.AutoScroll = True
        Me.TabPageThree.Text = "Tab Page Three"
        '
        'TabPageFour
        '
        Me.TabPageFour.Controls.Add(Me.NewSoilButton)
        Me.TabPageFour.Controls.Add(Me.CopyButton)
        Me.TabPageFour.Controls.Add(Me.PasteButton)
        Me.TabPageFour.Controls.Add(Me.DeleteSoilButton)
        Me.TabPageFour.Controls.Add(Me.ButtonThree)
        Me.TabPageFour.Controls.Add(Me.ButtonEight)
        Me.TabPageFour.Controls.Add(Me.SuEstimateButton)
        Me.TabPageFour.Controls.Add(Me.CEstimateButton)
        Me.TabPageFour.Controls.Add(Me.FRpeakEstimateButton)
        Me.TabPageFour.Controls.Add(Me.ElegantButton12)
        Me.TabPageFour.Controls.Add(Me.ElegantButton13)
        Me.TabPageFour.Controls.Add(Me.ElegantButton14)
        Me.TabPageFour.Controls.Add(Me.ElegantButton15)
        Me.TabPageFour.Controls.Add(Me.DrEstimateButton)
        Me.TabPageFour.Controls.Add(Me.ElegantButton17)
        Me.TabPageFour.Controls.Add(Me.ElegantButton18)
        Me.TabPageFour.Controls.Add(Me.ElegantButton19)
        Me.TabPageFour.Controls.Add(Me.ElegantButton20)
        Me.TabPageFour.Controls.Add(Me.ElegantButton21)
        Me.TabPageFour.Controls.Add(Me.ElegantButton22)
        Me.TabPageFour.Controls.Add(Me.ElegantButton23)
        Me.TabPageFour.Controls.Add(Me.ElegantButton24)
        Me.TabPageFour.Controls.Add(Me.ElegantButton25)
        Me.TabPageFour.Controls.Add(Me.LoadButton)
        Me.TabPageFour.Controls.Add(Me.ElegantButton27)
        Me.TabPageFour.Controls.Add(Me.AtmButton)
        Me.TabPageFour.Controls.Add(Me.KurButton)
        Me.TabPageFour.Controls.Add(Me.EurButton)
        Me.TabPageFour.Controls.Add(Me.ElegantButton31)
        Me.TabPageFour.Controls.Add(Me.InputPanel)
        Me.TabPageFour.Controls.Add(Me.OutputPanel)
        Me.TabPageFour.Controls.Add(Me.Panel3)
        Me.TabPageFour.Controls.Add(Me.Panel4)
        Me.TabPageFour.Controls.Add(Me.Panel5)
        Me.TabPageFour.Controls.Add(Me.DetailPanel)
        Me.TabPageFour.Controls.Add(Me.FooterPanel)
        Me.TabPageFour.Controls.Add(Me.GroupBox2)
        Me.TabPageFour.Controls.Add(Me.DescribeGroup)
        Me.TabPageFour.Controls.Add(Me.ClayGroup)
        Me.TabPageFour.Controls.Add(Me.NailsGroup)
        Me.TabPageFour.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFour.Name = "TabPageFour"
        Me.TabPageFour.Size = New System.Drawing.Size(1042, 1452)
        Me.TabPageFour.AutoScroll = True
        Me.TabPageFour.Text = "Tab Page Four"
        '
        'NewSoilButton
        '
        Me.NewSoilButton.Location = New System.Drawing.Point(8, 8)
        Me.NewSoilButton.Name = "NewSoilButton"
        Me.NewSoilButton.Size = New System.Drawing.Size(140, 24)
        Me.NewSoilButton.Text = "New EarthPressure.SoilLayer2"
        '
        'CopyButton
        '
        Me.CopyButton.Location = New System.Drawing.Point(154, 8)
        Me.CopyButton.Name = "CopyButton"
        Me.CopyButton.Size = New System.Drawing.Size(140, 24)
        Me.CopyButton.Text = "Copy"
        '
        'PasteButton
        '
        Me.PasteButton.Location = New System.Drawing.Point(300, 8)
        Me.PasteButton.Name = "PasteButton"
        Me.PasteButton.Size = New System.Drawing.Size(140, 24)
        Me.PasteButton.Text = "Paste"
        '
        'DeleteSoilButton
        '
        Me.DeleteSoilButton.Location = New System.Drawing.Point(446, 8)
        Me.DeleteSoilButton.Name = "DeleteSoilButton"
        Me.DeleteSoilButton.Size = New System.Drawing.Size(140, 24)
        Me.DeleteSoilButton.Text = "Delete Soil"
        '
        'ButtonThree
        '
        Me.ButtonThree.Location = New System.Drawing.Point(592, 8)
        Me.ButtonThree.Name = "ButtonThree"
        Me.ButtonThree.Size = New System.Drawing.Size(140, 24)
        Me.ButtonThree.Text = "Button Three"
        '
        'ButtonEight
        '
        Me.ButtonEight.Location = New System.Drawing.Point(8, 36)
        Me.ButtonEight.Name = "ButtonEight"
        Me.ButtonEight.Size = New System.Drawing.Size(140, 24)
        Me.ButtonEight.Text = "Button Eight"
        '
        'SuEstimateButton
        '
        Me.SuEstimateButton.Location = New System.Drawing.Point(154, 36)
        Me.SuEstimateButton.Name = "SuEstimateButton"
        Me.SuEstimateButton.Size = New System.Drawing.Size(140, 24)
        Me.SuEstimateButton.Text = "Su Estimate"
        '
        'CEstimateButton
        '
        Me.CEstimateButton.Location = New System.Drawing.Point(300, 36)
        Me.CEstimateButton.Name = "CEstimateButton"
        Me.CEstimateButton.Size = New System.Drawing.Size(140, 24)
        Me.CEstimateButton.Text = "CEstimate"
        '
        'FRpeakEstimateButton
        '
        Me.FRpeakEstimateButton.Location = New System.Drawing.Point(446, 36)
        Me.FRpeakEstimateButton.Name = "FRpeakEstimateButton"
        Me.FRpeakEstimateButton.Size = New System.Drawing.Size(140, 24)
        Me.FRpeakEstimateButton.Text = "FRpeak Estimate"
        '
        'ElegantButton12
        '
        Me.ElegantButton12.Location = New System.Drawing.Point(592, 36)
        Me.ElegantButton12.Name = "ElegantButton12"
        Me.ElegantButton12.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton12.Text = "Elegant 12"
        '
        'ElegantButton13
        '
        Me.ElegantButton13.Location = New System.Drawing.Point(8, 64)
        Me.ElegantButton13.Name = "ElegantButton13"
        Me.ElegantButton13.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton13.Text = "Elegant 13"
        '
        'ElegantButton14
        '
        Me.ElegantButton14.Location = New System.Drawing.Point(154, 64)
        Me.ElegantButton14.Name = "ElegantButton14"
        Me.ElegantButton14.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton14.Text = "Elegant 14"
        '
        'ElegantButton15
        '
        Me.ElegantButton15.Location = New System.Drawing.Point(300, 64)
        Me.ElegantButton15.Name = "ElegantButton15"
        Me.ElegantButton15.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton15.Text = "Elegant 15"
        '
        'DrEstimateButton
        '
        Me.DrEstimateButton.Location = New System.Drawing.Point(446, 64)
        Me.DrEstimateButton.Name = "DrEstimateButton"
        Me.DrEstimateButton.Size = New System.Drawing.Size(140, 24)
        Me.DrEstimateButton.Text = "Dr Estimate"
        '
        'ElegantButton17
        '
        Me.ElegantButton17.Location = New System.Drawing.Point(592, 64)
        Me.ElegantButton17.Name = "ElegantButton17"
        Me.ElegantButton17.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton17.Text = "Elegant 17"
        '
        'ElegantButton18
        '
        Me.ElegantButton18.Location = New System.Drawing.Point(8, 92)
        Me.ElegantButton18.Name = "ElegantButton18"
        Me.ElegantButton18.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton18.Text = "Elegant 18"
        '
        'ElegantButton19
        '
        Me.ElegantButton19.Location = New System.Drawing.Point(154, 92)
        Me.ElegantButton19.Name = "ElegantButton19"
        Me.ElegantButton19.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton19.Text = "Elegant 19"
        '
        'ElegantButton20
        '
        Me.ElegantButton20.Location = New System.Drawing.Point(300, 92)
        Me.ElegantButton20.Name = "ElegantButton20"
        Me.ElegantButton20.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton20.Text = "Elegant 20"
        '
        'ElegantButton21
        '
        Me.ElegantButton21.Location = New System.Drawing.Point(446, 92)
        Me.ElegantButton21.Name = "ElegantButton21"
        Me.ElegantButton21.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton21.Text = "Elegant 21"
        '
        'ElegantButton22
        '
        Me.ElegantButton22.Location = New System.Drawing.Point(592, 92)
        Me.ElegantButton22.Name = "ElegantButton22"
        Me.ElegantButton22.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton22.Text = "Elegant 22"
        '
        'ElegantButton23
        '
        Me.ElegantButton23.Location = New System.Drawing.Point(8, 120)
        Me.ElegantButton23.Name = "ElegantButton23"
        Me.ElegantButton23.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton23.Text = "Elegant 23"
        '
        'ElegantButton24
        '
        Me.ElegantButton24.Location = New System.Drawing.Point(154, 120)
        Me.ElegantButton24.Name = "ElegantButton24"
        Me.ElegantButton24.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton24.Text = "Elegant 24"
        '
        'ElegantButton25
        '
        Me.ElegantButton25.Location = New System.Drawing.Point(300, 120)
        Me.ElegantButton25.Name = "ElegantButton25"
        Me.ElegantButton25.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton25.Text = "Elegant 25"
        '
        'LoadButton
        '
        Me.LoadButton.Location = New System.Drawing.Point(446, 120)
        Me.LoadButton.Name = "LoadButton"
        Me.LoadButton.Size = New System.Drawing.Size(140, 24)
        Me.LoadButton.Text = "Load"
        '
        'ElegantButton27
        '
        Me.ElegantButton27.Location = New System.Drawing.Point(592, 120)
        Me.ElegantButton27.Name = "ElegantButton27"
        Me.ElegantButton27.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton27.Text = "Elegant 27"
        '
        'AtmButton
        '
        Me.AtmButton.Location = New System.Drawing.Point(8, 148)
        Me.AtmButton.Name = "AtmButton"
        Me.AtmButton.Size = New System.Drawing.Size(140, 24)
        Me.AtmButton.Text = "Atm"
        '
        'KurButton
        '
        Me.KurButton.Location = New System.Drawing.Point(154, 148)
        Me.KurButton.Name = "KurButton"
        Me.KurButton.Size = New System.Drawing.Size(140, 24)
        Me.KurButton.Text = "Kur"
        '
        'EurButton
        '
        Me.EurButton.Location = New System.Drawing.Point(300, 148)
        Me.EurButton.Name = "EurButton"
        Me.EurButton.Size = New System.Drawing.Size(140, 24)
        Me.EurButton.Text = "Eur"
        '
        'ElegantButton31
        '
        Me.ElegantButton31.Location = New System.Drawing.Point(446, 148)
        Me.ElegantButton31.Name = "ElegantButton31"
        Me.ElegantButton31.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton31.Text = "Elegant 31"
        '
        'InputPanel
        '
        Me.InputPanel.Location = New System.Drawing.Point(8, 180)
        Me.InputPanel.Name = "InputPanel"
        Me.InputPanel.Size = New System.Drawing.Size(120, 60)
        '
        'OutputPanel
        '
        Me.OutputPanel.Location = New System.Drawing.Point(8, 248)
        Me.OutputPanel.Name = "OutputPanel"
        Me.OutputPanel.Size = New System.Drawing.Size(120, 60)
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(8, 316)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(120, 60)
        '
        'Panel4
        '
        Me.Panel4.Location = New System.Drawing.Point(8, 384)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(120, 60)
        '
        'Panel5
        '
        Me.Panel5.Location = New System.Drawing.Point(8, 452)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(120, 60)
        '
        'DetailPanel
        '
        Me.DetailPanel.Location = New System.Drawing.Point(8, 520)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(120, 60)
        '
        'FooterPanel
        '
        Me.FooterPanel.Location = New System.Drawing.Point(8, 588)
        Me.FooterPanel.Name = "FooterPanel"
        Me.FooterPanel.Size = New System.Drawing.Size(120, 60)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 656)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1026, 584)
        Me.GroupBox2.Text = "2"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ConditionGroup)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1010, 556)
        Me.GroupBox3.Text = "3"
        '
        'ConditionGroup
        '
        Me.ConditionGroup.Controls.Add(Me.CalibrationGroup)
        Me.ConditionGroup.Location = New System.Drawing.Point(8, 20)
        Me.ConditionGroup.Name = "ConditionGroup"
        Me.ConditionGroup.Size = New System.Drawing.Size(994, 528)
        Me.ConditionGroup.Text = "Condition"
        '
        'CalibrationGroup
        '
        Me.CalibrationGroup.Controls.Add(Me.ButtonSectionA)
        Me.CalibrationGroup.Location = New System.Drawing.Point(8, 20)
        Me.CalibrationGroup.Name = "CalibrationGroup"
        Me.CalibrationGroup.Size = New System.Drawing.Size(978, 500)
        Me.CalibrationGroup.Text = "Calibration"
        '
        'ButtonSectionA
        '
        Me.ButtonSectionA.Controls.Add(Me.GroupBox7)
        Me.ButtonSectionA.Location = New System.Drawing.Point(8, 20)
        Me.ButtonSectionA.Name = "ButtonSectionA"
        Me.ButtonSectionA.Size = New System.Drawing.Size(962, 472)
        Me.ButtonSectionA.Text = "Button Section A"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.EstimateSection)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(946, 444)
        Me.GroupBox7.Text = "7"
        '
        'EstimateSection
        '
        Me.EstimateSection.Controls.Add(Me.DrainageGroup)
        Me.EstimateSection.Location = New System.Drawing.Point(8, 20)
        Me.EstimateSection.Name = "EstimateSection"
        Me.EstimateSection.Size = New System.Drawing.Size(930, 416)
        Me.EstimateSection.Text = "Estimate Section"
        '
        'DrainageGroup
        '
        Me.DrainageGroup.Controls.Add(Me.CoreGroup)
        Me.DrainageGroup.Location = New System.Drawing.Point(8, 20)
        Me.DrainageGroup.Name = "DrainageGroup"
        Me.DrainageGroup.Size = New System.Drawing.Size(914, 388)
        Me.DrainageGroup.Text = "Drainage"
        '
        'CoreGroup
        '
        Me.CoreGroup.Controls.Add(Me.KoNcGroup)
        Me.CoreGroup.Location = New System.Drawing.Point(8, 20)
        Me.CoreGroup.Name = "CoreGroup"
        Me.CoreGroup.Size = New System.Drawing.Size(898, 360)
        Me.CoreGroup.Text = "Core"
        '
        'KoNcGroup
        '
        Me.KoNcGroup.Controls.Add(Me.KpGroup)
        Me.KoNcGroup.Location = New System.Drawing.Point(8, 20)
        Me.KoNcGroup.Name = "KoNcGroup"
        Me.KoNcGroup.Size = New System.Drawing.Size(882, 332)
        Me.KoNcGroup.Text = "Ko Nc"
        '
        'KpGroup
        '
        Me.KpGroup.Controls.Add(Me.GroupBox13)
        Me.KpGroup.Location = New System.Drawing.Point(8, 20)
        Me.KpGroup.Name = "KpGroup"
        Me.KpGroup.Size = New System.Drawing.Size(866, 304)
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.EurSection)
        Me.GroupBox13.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(850, 276)
        Me.GroupBox13.Text = "13"
        '
        'EurSection
        '
        Me.EurSection.Controls.Add(Me.AtmSection)
        Me.EurSection.Location = New System.Drawing.Point(8, 20)
        Me.EurSection.Name = "EurSection"
        Me.EurSection.Size = New System.Drawing.Size(834, 248)
        Me.EurSection.Text = "Eur Section"
        '
        'AtmSection
        '
        Me.AtmSection.Controls.Add(Me.GroupBox16)
        Me.AtmSection.Location = New System.Drawing.Point(8, 20)
        Me.AtmSection.Name = "AtmSection"
        Me.AtmSection.Size = New System.Drawing.Size(818, 220)
        Me.AtmSection.Text = "Atm Section"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.BoundaryGroup)
        Me.GroupBox16.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(802, 192)
        Me.GroupBox16.Text = "16"
        '
        'BoundaryGroup
        '
        Me.BoundaryGroup.Controls.Add(Me.GroupBox18)
        Me.BoundaryGroup.Location = New System.Drawing.Point(8, 20)
        Me.BoundaryGroup.Name = "BoundaryGroup"
        Me.BoundaryGroup.Size = New System.Drawing.Size(786, 164)
        Me.BoundaryGroup.Text = "Boundary"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.GroupBox19)
        Me.GroupBox18.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(770, 136)
        Me.GroupBox18.Text = "18"
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.GroupBox20)
        Me.GroupBox19.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(754, 108)
        Me.GroupBox19.Text = "19"
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Label103)
        Me.GroupBox20.Controls.Add(Me.Label104)
        Me.GroupBox20.Controls.Add(Me.DrainedRadio)
        Me.GroupBox20.Controls.Add(Me.UndrainedRadio)
        Me.GroupBox20.Controls.Add(Me.Label105)
        Me.GroupBox20.Controls.Add(Me.ElegantButton32)
        Me.GroupBox20.Controls.Add(Me.HeaderLabel)
        Me.GroupBox20.Controls.Add(Me.DescribeTextBox)
        Me.GroupBox20.Location = New System.Drawing.Point(8, 20)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(738, 80)
        Me.GroupBox20.Text = "20"
        '
        'Label103
        '
        Me.Label103.Location = New System.Drawing.Point(8, 20)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(140, 24)
        Me.Label103.Text = "103"
        '
        'Label104
        '
        Me.Label104.Location = New System.Drawing.Point(154, 20)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(140, 24)
        Me.Label104.Text = "104"
        '
        'DrainedRadio
        '
        Me.DrainedRadio.Location = New System.Drawing.Point(300, 20)
        Me.DrainedRadio.Name = "DrainedRadio"
        Me.DrainedRadio.Size = New System.Drawing.Size(140, 24)
        Me.DrainedRadio.Text = "Drained"
        '
        'UndrainedRadio
        '
        Me.UndrainedRadio.Location = New System.Drawing.Point(446, 20)
        Me.UndrainedRadio.Name = "UndrainedRadio"
        Me.UndrainedRadio.Size = New System.Drawing.Size(140, 24)
        Me.UndrainedRadio.Text = "Undrained"
        '
        'Label105
        '
        Me.Label105.Location = New System.Drawing.Point(592, 20)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(140, 24)
        Me.Label105.Text = "105"
        '
        'BustamenteMenuItem
        '
        Me.BustamenteMenuItem.Name = "BustamenteMenuItem"
        Me.BustamenteMenuItem.Text = "Bustamente"
        '
        'ElegantButton32
        '
        Me.ElegantButton32.Location = New System.Drawing.Point(8, 48)
        Me.ElegantButton32.Name = "ElegantButton32"
        Me.ElegantButton32.Size = New System.Drawing.Size(140, 24)
        Me.ElegantButton32.Text = "Elegant 32"
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem84, Me.MenuItem85, Me.FrancesoilMenuItem, Me.MainMenuItem})
        Me.ContextMenu.Name = "ContextMenu"
        '
        'MenuItem84
        '
        Me.MenuItem84.Name = "MenuItem84"
        Me.MenuItem84.Text = "84"
        '
        'MenuItem85
        '
        Me.MenuItem85.Name = "MenuItem85"
        Me.MenuItem85.Text = "85"
        '
        'PlNsptMenuItem
        '
        Me.PlNsptMenuItem.Name = "PlNsptMenuItem"
        Me.PlNsptMenuItem.Text = "Pl Nspt"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(154, 48)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(140, 24)
        Me.HeaderLabel.Text = "Header"
        '
        'DescribeTextBox
        '
        Me.DescribeTextBox.Location = New System.Drawing.Point(300, 48)
        Me.DescribeTextBox.Name = "DescribeTextBox"
        Me.DescribeTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DescribeGroup
        '
        Me.DescribeGroup.Controls.Add(Me.KsnailsTextBox)
        Me.DescribeGroup.Controls.Add(Me.DescribeCaptionLabel)
        Me.DescribeGroup.Controls.Add(Me.KsnailsCaptionLabel)
        Me.DescribeGroup.Controls.Add(Me.FrameCaptionLabel)
        Me.DescribeGroup.Location = New System.Drawing.Point(8, 1248)
        Me.DescribeGroup.Name = "DescribeGroup"
        Me.DescribeGroup.Size = New System.Drawing.Size(592, 60)
        Me.DescribeGroup.Text = "Describe"
        '
        'KsnailsTextBox
        '
        Me.KsnailsTextBox.Location = New System.Drawing.Point(8, 20)
        Me.KsnailsTextBox.Name = "KsnailsTextBox"
        Me.KsnailsTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'DescribeCaptionLabel
        '
        Me.DescribeCaptionLabel.Location = New System.Drawing.Point(154, 20)
        Me.DescribeCaptionLabel.Name = "DescribeCaptionLabel"
        Me.DescribeCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.DescribeCaptionLabel.Text = "Describe Caption"
        '
        'KsnailsCaptionLabel
        '
        Me.KsnailsCaptionLabel.Location = New System.Drawing.Point(300, 20)
        Me.KsnailsCaptionLabel.Name = "KsnailsCaptionLabel"
        Me.KsnailsCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.KsnailsCaptionLabel.Text = "Ksnails Caption"
        '
        'FrameCaptionLabel
        '
        Me.FrameCaptionLabel.Location = New System.Drawing.Point(446, 20)
        Me.FrameCaptionLabel.Name = "FrameCaptionLabel"
        Me.FrameCaptionLabel.Size = New System.Drawing.Size(140, 24)
        '
        'ClayGroup
        '
        Me.ClayGroup.Controls.Add(Me.ClayEuRadio)
        Me.ClayGroup.Controls.Add(Me.ClayUsRadio)
        Me.ClayGroup.Controls.Add(Me.ClayCaptionLabel)
        Me.ClayGroup.Location = New System.Drawing.Point(8, 1316)
        Me.ClayGroup.Name = "ClayGroup"
        Me.ClayGroup.Size = New System.Drawing.Size(446, 60)
        Me.ClayGroup.Text = "Clay"
        '
        'ClayEuRadio
        '
        Me.ClayEuRadio.Location = New System.Drawing.Point(8, 20)
        Me.ClayEuRadio.Name = "ClayEuRadio"
        Me.ClayEuRadio.Size = New System.Drawing.Size(140, 24)
        Me.ClayEuRadio.Text = "Clay Eu"
        '
        'ClayUsRadio
        '
        Me.ClayUsRadio.Location = New System.Drawing.Point(154, 20)
        Me.ClayUsRadio.Name = "ClayUsRadio"
        Me.ClayUsRadio.Size = New System.Drawing.Size(140, 24)
        Me.ClayUsRadio.Text = "Clay Us"
        '
        'ClayCaptionLabel
        '
        Me.ClayCaptionLabel.Location = New System.Drawing.Point(300, 20)
        Me.ClayCaptionLabel.Name = "ClayCaptionLabel"
        Me.ClayCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.ClayCaptionLabel.Text = "Clay Caption"
        '
        'NailsGroup
        '
        Me.NailsGroup.Controls.Add(Me.NineButton)
        Me.NailsGroup.Controls.Add(Me.BondNailsTextBox)
        Me.NailsGroup.Controls.Add(Me.BondNailsLabel)
        Me.NailsGroup.Controls.Add(Me.BondUnitLabel)
        Me.NailsGroup.Controls.Add(Me.BondValueLabel)
        Me.NailsGroup.Location = New System.Drawing.Point(8, 1384)
        Me.NailsGroup.Name = "NailsGroup"
        Me.NailsGroup.Size = New System.Drawing.Size(738, 60)
        Me.NailsGroup.Text = "Nails"
        '
        'NineButton
        '
        Me.NineButton.Location = New System.Drawing.Point(8, 20)
        Me.NineButton.Name = "NineButton"
        Me.NineButton.Size = New System.Drawing.Size(140, 24)
        Me.NineButton.Text = "Nine"
        '
        'BondNailsTextBox
        '
        Me.BondNailsTextBox.Location = New System.Drawing.Point(154, 20)
        Me.BondNailsTextBox.Name = "BondNailsTextBox"
        Me.BondNailsTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'BondNailsLabel
        '
        Me.BondNailsLabel.Location = New System.Drawing.Point(300, 20)
        Me.BondNailsLabel.Name = "BondNailsLabel"
        Me.BondNailsLabel.Size = New System.Drawing.Size(140, 24)
        Me.BondNailsLabel.Text = "Bond Nails"
        '
        'BondUnitLabel
        '
        Me.BondUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.BondUnitLabel.Name = "BondUnitLabel"
        Me.BondUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.BondUnitLabel.Text = "Bond Unit"
        '
        'BondValueLabel
        '
        Me.BondValueLabel.Location = New System.Drawing.Point(592, 20)
        Me.BondValueLabel.Name = "BondValueLabel"
        Me.BondValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'FrancesoilMenuItem
        '
        Me.FrancesoilMenuItem.Name = "FrancesoilMenuItem"
        Me.FrancesoilMenuItem.Text = "Francesoil"
        '
        'DataTabPage
        '
        Me.DataTabPage.Controls.Add(Me.D10Group)
        Me.DataTabPage.Controls.Add(Me.LimitGroup)
        Me.DataTabPage.Controls.Add(Me.KaCvGroup)
        Me.DataTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DataTabPage.Name = "DataTabPage"
        Me.DataTabPage.Size = New System.Drawing.Size(754, 420)
        Me.DataTabPage.AutoScroll = True
        Me.DataTabPage.Text = "Data"
        '
        'D10Group
        '
        Me.D10Group.Controls.Add(Me.D10Label)
        Me.D10Group.Controls.Add(Me.D10TextBox)
        Me.D10Group.Controls.Add(Me.D10UnitLabel)
        Me.D10Group.Controls.Add(Me.D10NoteLabel)
        Me.D10Group.Controls.Add(Me.D30Label)
        Me.D10Group.Controls.Add(Me.D30TextBox)
        Me.D10Group.Controls.Add(Me.D30UnitLabel)
        Me.D10Group.Controls.Add(Me.D30NoteLabel)
        Me.D10Group.Controls.Add(Me.SecondButton)
        Me.D10Group.Controls.Add(Me.D60Label)
        Me.D10Group.Controls.Add(Me.D60TextBox)
        Me.D10Group.Controls.Add(Me.D60UnitLabel)
        Me.D10Group.Controls.Add(Me.D60NoteLabel)
        Me.D10Group.Controls.Add(Me.CuLabel)
        Me.D10Group.Controls.Add(Me.CuUnitLabel)
        Me.D10Group.Controls.Add(Me.CcLabel)
        Me.D10Group.Controls.Add(Me.CcUnitLabel)
        Me.D10Group.Controls.Add(Me.SolidsLabel)
        Me.D10Group.Controls.Add(Me.SolidsUnitLabel)
        Me.D10Group.Controls.Add(Me.CuTextBox)
        Me.D10Group.Controls.Add(Me.CuNoteLabel)
        Me.D10Group.Controls.Add(Me.ThirdButton)
        Me.D10Group.Controls.Add(Me.CccTextBox)
        Me.D10Group.Controls.Add(Me.CccNoteLabel)
        Me.D10Group.Controls.Add(Me.VoidLabel)
        Me.D10Group.Controls.Add(Me.VoidUnitLabel)
        Me.D10Group.Controls.Add(Me.VoidNoteLabel)
        Me.D10Group.Controls.Add(Me.GsolidsLabel)
        Me.D10Group.Controls.Add(Me.GsolidsUnitLabel)
        Me.D10Group.Controls.Add(Me.GsolidsNoteLabel)
        Me.D10Group.Controls.Add(Me.PlLimitLabel)
        Me.D10Group.Controls.Add(Me.PlLimitUnitLabel)
        Me.D10Group.Controls.Add(Me.VoidTextBox)
        Me.D10Group.Controls.Add(Me.VoidCaptionLabel)
        Me.D10Group.Controls.Add(Me.GsolidsTextBox)
        Me.D10Group.Controls.Add(Me.GsolidsCaptionLabel)
        Me.D10Group.Location = New System.Drawing.Point(8, 8)
        Me.D10Group.Name = "D10Group"
        Me.D10Group.Size = New System.Drawing.Size(738, 248)
        Me.D10Group.Text = "D10"
        '
        'D10Label
        '
        Me.D10Label.Location = New System.Drawing.Point(8, 20)
        Me.D10Label.Name = "D10Label"
        Me.D10Label.Size = New System.Drawing.Size(140, 24)
        Me.D10Label.Text = "D10"
        '
        'D10TextBox
        '
        Me.D10TextBox.Location = New System.Drawing.Point(154, 20)
        Me.D10TextBox.Name = "D10TextBox"
        Me.D10TextBox.Size = New System.Drawing.Size(140, 24)
        '
        'D10UnitLabel
        '
        Me.D10UnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.D10UnitLabel.Name = "D10UnitLabel"
        Me.D10UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.D10UnitLabel.Text = "D10 Unit"
        '
        'D10NoteLabel
        '
        Me.D10NoteLabel.Location = New System.Drawing.Point(446, 20)
        Me.D10NoteLabel.Name = "D10NoteLabel"
        Me.D10NoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.D10NoteLabel.Text = "D10 Note"
        '
        'D30Label
        '
        Me.D30Label.Location = New System.Drawing.Point(592, 20)
        Me.D30Label.Name = "D30Label"
        Me.D30Label.Size = New System.Drawing.Size(140, 24)
        Me.D30Label.Text = "D30"
        '
        'D30TextBox
        '
        Me.D30TextBox.Location = New System.Drawing.Point(8, 48)
        Me.D30TextBox.Name = "D30TextBox"
        Me.D30TextBox.Size = New System.Drawing.Size(140, 24)
        '
        'D30UnitLabel
        '
        Me.D30UnitLabel.Location = New System.Drawing.Point(154, 48)
        Me.D30UnitLabel.Name = "D30UnitLabel"
        Me.D30UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.D30UnitLabel.Text = "D30 Unit"
        '
        'D30NoteLabel
        '
        Me.D30NoteLabel.Location = New System.Drawing.Point(300, 48)
        Me.D30NoteLabel.Name = "D30NoteLabel"
        Me.D30NoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.D30NoteLabel.Text = "D30 Note"
        '
        'SecondButton
        '
        Me.SecondButton.Location = New System.Drawing.Point(446, 48)
        Me.SecondButton.Name = "SecondButton"
        Me.SecondButton.Size = New System.Drawing.Size(140, 24)
        Me.SecondButton.Text = "Second"
        '
        'D60Label
        '
        Me.D60Label.Location = New System.Drawing.Point(592, 48)
        Me.D60Label.Name = "D60Label"
        Me.D60Label.Size = New System.Drawing.Size(140, 24)
        Me.D60Label.Text = "D60"
        '
        'D60TextBox
        '
        Me.D60TextBox.Location = New System.Drawing.Point(8, 76)
        Me.D60TextBox.Name = "D60TextBox"
        Me.D60TextBox.Size = New System.Drawing.Size(140, 24)
        '
        'D60UnitLabel
        '
        Me.D60UnitLabel.Location = New System.Drawing.Point(154, 76)
        Me.D60UnitLabel.Name = "D60UnitLabel"
        Me.D60UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.D60UnitLabel.Text = "D60 Unit"
        '
        'D60NoteLabel
        '
        Me.D60NoteLabel.Location = New System.Drawing.Point(300, 76)
        Me.D60NoteLabel.Name = "D60NoteLabel"
        Me.D60NoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.D60NoteLabel.Text = "D60 Note"
        '
        'CuLabel
        '
        Me.CuLabel.Location = New System.Drawing.Point(446, 76)
        Me.CuLabel.Name = "CuLabel"
        Me.CuLabel.Size = New System.Drawing.Size(140, 24)
        Me.CuLabel.Text = "Cu"
        '
        'CuUnitLabel
        '
        Me.CuUnitLabel.Location = New System.Drawing.Point(592, 76)
        Me.CuUnitLabel.Name = "CuUnitLabel"
        Me.CuUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CuUnitLabel.Text = "Cu Unit"
        '
        'CcLabel
        '
        Me.CcLabel.Location = New System.Drawing.Point(8, 104)
        Me.CcLabel.Name = "CcLabel"
        Me.CcLabel.Size = New System.Drawing.Size(140, 24)
        Me.CcLabel.Text = "Cc"
        '
        'CcUnitLabel
        '
        Me.CcUnitLabel.Location = New System.Drawing.Point(154, 104)
        Me.CcUnitLabel.Name = "CcUnitLabel"
        Me.CcUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.CcUnitLabel.Text = "Cc Unit"
        '
        'SolidsLabel
        '
        Me.SolidsLabel.Location = New System.Drawing.Point(300, 104)
        Me.SolidsLabel.Name = "SolidsLabel"
        Me.SolidsLabel.Size = New System.Drawing.Size(140, 24)
        Me.SolidsLabel.Text = "Solids"
        '
        'SolidsUnitLabel
        '
        Me.SolidsUnitLabel.Location = New System.Drawing.Point(446, 104)
        Me.SolidsUnitLabel.Name = "SolidsUnitLabel"
        Me.SolidsUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.SolidsUnitLabel.Text = "Solids Unit"
        '
        'CuTextBox
        '
        Me.CuTextBox.Location = New System.Drawing.Point(592, 104)
        Me.CuTextBox.Name = "CuTextBox"
        Me.CuTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CuNoteLabel
        '
        Me.CuNoteLabel.Location = New System.Drawing.Point(8, 132)
        Me.CuNoteLabel.Name = "CuNoteLabel"
        Me.CuNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.CuNoteLabel.Text = "Cu Note"
        '
        'ThirdButton
        '
        Me.ThirdButton.Location = New System.Drawing.Point(154, 132)
        Me.ThirdButton.Name = "ThirdButton"
        Me.ThirdButton.Size = New System.Drawing.Size(140, 24)
        Me.ThirdButton.Text = "Third"
        '
        'CccTextBox
        '
        Me.CccTextBox.Location = New System.Drawing.Point(300, 132)
        Me.CccTextBox.Name = "CccTextBox"
        Me.CccTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CccNoteLabel
        '
        Me.CccNoteLabel.Location = New System.Drawing.Point(446, 132)
        Me.CccNoteLabel.Name = "CccNoteLabel"
        Me.CccNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.CccNoteLabel.Text = "Ccc Note"
        '
        'VoidLabel
        '
        Me.VoidLabel.Location = New System.Drawing.Point(592, 132)
        Me.VoidLabel.Name = "VoidLabel"
        Me.VoidLabel.Size = New System.Drawing.Size(140, 24)
        Me.VoidLabel.Text = "Void"
        '
        'VoidUnitLabel
        '
        Me.VoidUnitLabel.Location = New System.Drawing.Point(8, 160)
        Me.VoidUnitLabel.Name = "VoidUnitLabel"
        Me.VoidUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.VoidUnitLabel.Text = "Void Unit"
        '
        'VoidNoteLabel
        '
        Me.VoidNoteLabel.Location = New System.Drawing.Point(154, 160)
        Me.VoidNoteLabel.Name = "VoidNoteLabel"
        Me.VoidNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.VoidNoteLabel.Text = "Void Note"
        '
        'GsolidsLabel
        '
        Me.GsolidsLabel.Location = New System.Drawing.Point(300, 160)
        Me.GsolidsLabel.Name = "GsolidsLabel"
        Me.GsolidsLabel.Size = New System.Drawing.Size(140, 24)
        Me.GsolidsLabel.Text = "Gsolids"
        '
        'GsolidsUnitLabel
        '
        Me.GsolidsUnitLabel.Location = New System.Drawing.Point(446, 160)
        Me.GsolidsUnitLabel.Name = "GsolidsUnitLabel"
        Me.GsolidsUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.GsolidsUnitLabel.Text = "Gsolids Unit"
        '
        'GsolidsNoteLabel
        '
        Me.GsolidsNoteLabel.Location = New System.Drawing.Point(592, 160)
        Me.GsolidsNoteLabel.Name = "GsolidsNoteLabel"
        Me.GsolidsNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.GsolidsNoteLabel.Text = "Gsolids Note"
        '
        'PlLimitLabel
        '
        Me.PlLimitLabel.Location = New System.Drawing.Point(8, 188)
        Me.PlLimitLabel.Name = "PlLimitLabel"
        Me.PlLimitLabel.Size = New System.Drawing.Size(140, 24)
        Me.PlLimitLabel.Text = "Pl Limit"
        '
        'PlLimitUnitLabel
        '
        Me.PlLimitUnitLabel.Location = New System.Drawing.Point(154, 188)
        Me.PlLimitUnitLabel.Name = "PlLimitUnitLabel"
        Me.PlLimitUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.PlLimitUnitLabel.Text = "Pl Limit Unit"
        '
        'VoidTextBox
        '
        Me.VoidTextBox.Location = New System.Drawing.Point(300, 188)
        Me.VoidTextBox.Name = "VoidTextBox"
        Me.VoidTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'VoidCaptionLabel
        '
        Me.VoidCaptionLabel.Location = New System.Drawing.Point(446, 188)
        Me.VoidCaptionLabel.Name = "VoidCaptionLabel"
        Me.VoidCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.VoidCaptionLabel.Text = "Void Caption"
        '
        'GsolidsTextBox
        '
        Me.GsolidsTextBox.Location = New System.Drawing.Point(592, 188)
        Me.GsolidsTextBox.Name = "GsolidsTextBox"
        Me.GsolidsTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'GsolidsCaptionLabel
        '
        Me.GsolidsCaptionLabel.Location = New System.Drawing.Point(8, 216)
        Me.GsolidsCaptionLabel.Name = "GsolidsCaptionLabel"
        Me.GsolidsCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.GsolidsCaptionLabel.Text = "Gsolids Caption"
        '
        'LimitGroup
        '
        Me.LimitGroup.Controls.Add(Me.LimitLabel)
        Me.LimitGroup.Controls.Add(Me.PlLimitTextBox)
        Me.LimitGroup.Controls.Add(Me.PlLimitCaptionLabel)
        Me.LimitGroup.Controls.Add(Me.LimitUnitLabel)
        Me.LimitGroup.Controls.Add(Me.LowerLimitBox)
        Me.LimitGroup.Controls.Add(Me.LowerLimitLabel)
        Me.LimitGroup.Location = New System.Drawing.Point(8, 264)
        Me.LimitGroup.Name = "LimitGroup"
        Me.LimitGroup.Size = New System.Drawing.Size(738, 80)
        Me.LimitGroup.Text = "Limit"
        '
        'LimitLabel
        '
        Me.LimitLabel.Location = New System.Drawing.Point(8, 20)
        Me.LimitLabel.Name = "LimitLabel"
        Me.LimitLabel.Size = New System.Drawing.Size(140, 24)
        Me.LimitLabel.Text = "Limit"
        '
        'PlLimitTextBox
        '
        Me.PlLimitTextBox.Location = New System.Drawing.Point(154, 20)
        Me.PlLimitTextBox.Name = "PlLimitTextBox"
        Me.PlLimitTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PlLimitCaptionLabel
        '
        Me.PlLimitCaptionLabel.Location = New System.Drawing.Point(300, 20)
        Me.PlLimitCaptionLabel.Name = "PlLimitCaptionLabel"
        Me.PlLimitCaptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.PlLimitCaptionLabel.Text = "Pl Limit Caption"
        '
        'LimitUnitLabel
        '
        Me.LimitUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.LimitUnitLabel.Name = "LimitUnitLabel"
        Me.LimitUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.LimitUnitLabel.Text = "Limit Unit"
        '
        'LowerLimitBox
        '
        Me.LowerLimitBox.Location = New System.Drawing.Point(592, 20)
        Me.LowerLimitBox.Name = "LowerLimitBox"
        Me.LowerLimitBox.Size = New System.Drawing.Size(140, 24)
        '
        'LowerLimitLabel
        '
        Me.LowerLimitLabel.Location = New System.Drawing.Point(8, 48)
        Me.LowerLimitLabel.Name = "LowerLimitLabel"
        Me.LowerLimitLabel.Size = New System.Drawing.Size(140, 24)
        Me.LowerLimitLabel.Text = "Lower Limit"
        '
        'KaCvGroup
        '
        Me.KaCvGroup.Location = New System.Drawing.Point(8, 352)
        Me.KaCvGroup.Name = "KaCvGroup"
        Me.KaCvGroup.Size = New System.Drawing.Size(120, 60)
        Me.KaCvGroup.Text = "Ka Cv"
        '
        'FirstTab
        '
        Me.FirstTab.Controls.Add(Me.ShowTestDataToggle)
        Me.FirstTab.Controls.Add(Me.LeftPanel)
        Me.FirstTab.Controls.Add(Me.RightPanel)
        Me.FirstTab.Controls.Add(Me.ResultsGroup)
        Me.FirstTab.Controls.Add(Me.OptionsGroup)
        Me.FirstTab.Location = New System.Drawing.Point(4, 22)
        Me.FirstTab.Name = "FirstTab"
        Me.FirstTab.Size = New System.Drawing.Size(624, 396)
        Me.FirstTab.AutoScroll = True
        Me.FirstTab.Text = "First"
        '
        'ShowTestDataToggle
        '
        Me.ShowTestDataToggle.Location = New System.Drawing.Point(8, 8)
        Me.ShowTestDataToggle.Name = "ShowTestDataToggle"
        Me.ShowTestDataToggle.Size = New System.Drawing.Size(140, 24)
        Me.ShowTestDataToggle.Text = "Show Test Data Toggle"
        '
        'LeftPanel
        '
        Me.LeftPanel.Location = New System.Drawing.Point(8, 40)
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Size = New System.Drawing.Size(120, 60)
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.ResetRankineButton)
        Me.RightPanel.Location = New System.Drawing.Point(8, 108)
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Size = New System.Drawing.Size(154, 60)
        '
        'ResetRankineButton
        '
        Me.ResetRankineButton.Location = New System.Drawing.Point(8, 8)
        Me.ResetRankineButton.Name = "ResetRankineButton"
        Me.ResetRankineButton.Size = New System.Drawing.Size(140, 24)
        Me.ResetRankineButton.Text = "Reset Rankine"
        '
        'MainMenuItem
        '
        Me.MainMenuItem.Name = "MainMenuItem"
        Me.MainMenuItem.Text = "Main"
        '
        'ResultsGroup
        '
        Me.ResultsGroup.Controls.Add(Me.InputGroup)
        Me.ResultsGroup.Location = New System.Drawing.Point(8, 176)
        Me.ResultsGroup.Name = "ResultsGroup"
        Me.ResultsGroup.Size = New System.Drawing.Size(186, 116)
        Me.ResultsGroup.Text = "Results"
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.ContentPanel)
        Me.InputGroup.Location = New System.Drawing.Point(8, 20)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(170, 88)
        Me.InputGroup.Text = "Input"
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.DeleteAllButton)
        Me.ContentPanel.Location = New System.Drawing.Point(8, 20)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(154, 60)
        '
        'DeleteAllButton
        '
        Me.DeleteAllButton.Location = New System.Drawing.Point(8, 8)
        Me.DeleteAllButton.Name = "DeleteAllButton"
        Me.DeleteAllButton.Size = New System.Drawing.Size(140, 24)
        Me.DeleteAllButton.Text = "Delete All"
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.LimitsGroup)
        Me.OptionsGroup.Location = New System.Drawing.Point(8, 300)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(608, 88)
        Me.OptionsGroup.Text = "Options"
        '
        'LimitsGroup
        '
        Me.LimitsGroup.Controls.Add(Me.ErfTextBox)
        Me.LimitsGroup.Controls.Add(Me.ErfLabel)
        Me.LimitsGroup.Controls.Add(Me.RfTextBox)
        Me.LimitsGroup.Controls.Add(Me.RfLabel)
        Me.LimitsGroup.Location = New System.Drawing.Point(8, 20)
        Me.LimitsGroup.Name = "LimitsGroup"
        Me.LimitsGroup.Size = New System.Drawing.Size(592, 60)
        Me.LimitsGroup.Text = "Limits"
        '
        'ErfTextBox
        '
        Me.ErfTextBox.Location = New System.Drawing.Point(8, 20)
        Me.ErfTextBox.Name = "ErfTextBox"
        Me.ErfTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'ErfLabel
        '
        Me.ErfLabel.Location = New System.Drawing.Point(154, 20)
        Me.ErfLabel.Name = "ErfLabel"
        Me.ErfLabel.Size = New System.Drawing.Size(140, 24)
        Me.ErfLabel.Text = "Erf"
        '
        'RfTextBox
        '
        Me.RfTextBox.Location = New System.Drawing.Point(300, 20)
        Me.RfTextBox.Name = "RfTextBox"
        Me.RfTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RfLabel
        '
        Me.RfLabel.Location = New System.Drawing.Point(446, 20)
        Me.RfLabel.Name = "RfLabel"
        Me.RfLabel.Size = New System.Drawing.Size(140, 24)
        Me.RfLabel.Text = "Rf"
        '
        'SecondTab
        '
        Me.SecondTab.Controls.Add(Me.ModelGroup)
        Me.SecondTab.Controls.Add(Me.RadioGroupOne)
        Me.SecondTab.Controls.Add(Me.RadioGroupTwo)
        Me.SecondTab.Controls.Add(Me.RadioGroupThree)
        Me.SecondTab.Controls.Add(Me.RadioGroupFour)
        Me.SecondTab.Controls.Add(Me.TopPanel)
        Me.SecondTab.Controls.Add(Me.MiddlePanel)
        Me.SecondTab.Controls.Add(Me.BottomPanel)
        Me.SecondTab.Controls.Add(Me.ContentPanel2)
        Me.SecondTab.Controls.Add(Me.JointsGroupBox)
        Me.SecondTab.Controls.Add(Me.BearingGroupBox)
        Me.SecondTab.Controls.Add(Me.WellGradedGroupBox)
        Me.SecondTab.Controls.Add(Me.RatioPanel)
        Me.SecondTab.Controls.Add(Me.StrainPanel)
        Me.SecondTab.Controls.Add(Me.StrainSofteningGroupBox)
        Me.SecondTab.Controls.Add(Me.SoilGroupBox)
        Me.SecondTab.Controls.Add(Me.BottomFooterPanel)
        Me.SecondTab.Controls.Add(Me.CoefficientPanel)
        Me.SecondTab.Controls.Add(Me.EditSection)
        Me.SecondTab.Controls.Add(Me.KaKpPanel)
        Me.SecondTab.Controls.Add(Me.OcrSection)
        Me.SecondTab.Controls.Add(Me.PlGroup)
        Me.SecondTab.Controls.Add(Me.SptGroup)
        Me.SecondTab.Location = New System.Drawing.Point(4, 22)
        Me.SecondTab.Name = "SecondTab"
        Me.SecondTab.Size = New System.Drawing.Size(774, 2656)
        Me.SecondTab.AutoScroll = True
        Me.SecondTab.Text = "Second"
        '
        'ModelGroup
        '
        Me.ModelGroup.Controls.Add(Me.MaterialGroup)
        Me.ModelGroup.Location = New System.Drawing.Point(8, 8)
        Me.ModelGroup.Name = "ModelGroup"
        Me.ModelGroup.Size = New System.Drawing.Size(316, 88)
        Me.ModelGroup.Text = "Model"
        '
        'MaterialGroup
        '
        Me.MaterialGroup.Controls.Add(Me.PyModelRadioOne)
        Me.MaterialGroup.Controls.Add(Me.PyModelRadioTwo)
        Me.MaterialGroup.Location = New System.Drawing.Point(8, 20)
        Me.MaterialGroup.Name = "MaterialGroup"
        Me.MaterialGroup.Size = New System.Drawing.Size(300, 60)
        Me.MaterialGroup.Text = "Material"
        '
        'PyModelRadioOne
        '
        Me.PyModelRadioOne.Location = New System.Drawing.Point(8, 20)
        Me.PyModelRadioOne.Name = "PyModelRadioOne"
        Me.PyModelRadioOne.Size = New System.Drawing.Size(140, 24)
        Me.PyModelRadioOne.Text = "Py Model Radio One"
        '
        'PyModelRadioTwo
        '
        Me.PyModelRadioTwo.Location = New System.Drawing.Point(154, 20)
        Me.PyModelRadioTwo.Name = "PyModelRadioTwo"
        Me.PyModelRadioTwo.Size = New System.Drawing.Size(140, 24)
        Me.PyModelRadioTwo.Text = "Py Model Radio Two"
        '
        'RadioGroupOne
        '
        Me.RadioGroupOne.Controls.Add(Me.RadioThree)
        Me.RadioGroupOne.Controls.Add(Me.RadioFour)
        Me.RadioGroupOne.Location = New System.Drawing.Point(8, 104)
        Me.RadioGroupOne.Name = "RadioGroupOne"
        Me.RadioGroupOne.Size = New System.Drawing.Size(300, 60)
        Me.RadioGroupOne.Text = "Radio Group One"
        '
        'RadioThree
        '
        Me.RadioThree.Location = New System.Drawing.Point(8, 20)
        Me.RadioThree.Name = "RadioThree"
        Me.RadioThree.Size = New System.Drawing.Size(140, 24)
        Me.RadioThree.Text = "Radio Three"
        '
        'RadioFour
        '
        Me.RadioFour.Location = New System.Drawing.Point(154, 20)
        Me.RadioFour.Name = "RadioFour"
        Me.RadioFour.Size = New System.Drawing.Size(140, 24)
        Me.RadioFour.Text = "Radio Four"
        '
        'RadioGroupTwo
        '
        Me.RadioGroupTwo.Controls.Add(Me.RadioFive)
        Me.RadioGroupTwo.Location = New System.Drawing.Point(8, 172)
        Me.RadioGroupTwo.Name = "RadioGroupTwo"
        Me.RadioGroupTwo.Size = New System.Drawing.Size(154, 60)
        Me.RadioGroupTwo.Text = "Radio Group Two"
        '
        'RadioFive
        '
        Me.RadioFive.Location = New System.Drawing.Point(8, 20)
        Me.RadioFive.Name = "RadioFive"
        Me.RadioFive.Size = New System.Drawing.Size(140, 24)
        Me.RadioFive.Text = "Radio Five"
        '
        'RadioGroupThree
        '
        Me.RadioGroupThree.Controls.Add(Me.RadioSix)
        Me.RadioGroupThree.Controls.Add(Me.RadioSeven)
        Me.RadioGroupThree.Location = New System.Drawing.Point(8, 240)
        Me.RadioGroupThree.Name = "RadioGroupThree"
        Me.RadioGroupThree.Size = New System.Drawing.Size(300, 60)
        Me.RadioGroupThree.Text = "Radio Group Three"
        '
        'RadioSix
        '
        Me.RadioSix.Location = New System.Drawing.Point(8, 20)
        Me.RadioSix.Name = "RadioSix"
        Me.RadioSix.Size = New System.Drawing.Size(140, 24)
        Me.RadioSix.Text = "Radio Six"
        '
        'RadioSeven
        '
        Me.RadioSeven.Location = New System.Drawing.Point(154, 20)
        Me.RadioSeven.Name = "RadioSeven"
        Me.RadioSeven.Size = New System.Drawing.Size(140, 24)
        Me.RadioSeven.Text = "Radio Seven"
        '
        'RadioGroupFour
        '
        Me.RadioGroupFour.Controls.Add(Me.FooterLabel)
        Me.RadioGroupFour.Controls.Add(Me.UnitLabel)
        Me.RadioGroupFour.Controls.Add(Me.RockUseCheckBox)
        Me.RadioGroupFour.Controls.Add(Me.RockUseLabel)
        Me.RadioGroupFour.Controls.Add(Me.RockQuTextBox)
        Me.RadioGroupFour.Location = New System.Drawing.Point(8, 308)
        Me.RadioGroupFour.Name = "RadioGroupFour"
        Me.RadioGroupFour.Size = New System.Drawing.Size(738, 60)
        Me.RadioGroupFour.Text = "Radio Group Four"
        '
        'FooterLabel
        '
        Me.FooterLabel.Location = New System.Drawing.Point(8, 20)
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(140, 24)
        Me.FooterLabel.Text = "Footer"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.UnitLabel.Text = "Unit"
        '
        'RockUseCheckBox
        '
        Me.RockUseCheckBox.Location = New System.Drawing.Point(300, 20)
        Me.RockUseCheckBox.Name = "RockUseCheckBox"
        Me.RockUseCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.RockUseCheckBox.Text = "Rock Use"
        '
        'RockUseLabel
        '
        Me.RockUseLabel.Location = New System.Drawing.Point(446, 20)
        Me.RockUseLabel.Name = "RockUseLabel"
        Me.RockUseLabel.Size = New System.Drawing.Size(140, 24)
        '
        'RockQuTextBox
        '
        Me.RockQuTextBox.Location = New System.Drawing.Point(592, 20)
        Me.RockQuTextBox.Name = "RockQuTextBox"
        Me.RockQuTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TopPanel
        '
        Me.TopPanel.Location = New System.Drawing.Point(8, 376)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(120, 60)
        '
        'MiddlePanel
        '
        Me.MiddlePanel.Location = New System.Drawing.Point(8, 444)
        Me.MiddlePanel.Name = "MiddlePanel"
        Me.MiddlePanel.Size = New System.Drawing.Size(120, 60)
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.KrmTextBox)
        Me.BottomPanel.Controls.Add(Me.KrmLabel)
        Me.BottomPanel.Controls.Add(Me.RqdTextBox)
        Me.BottomPanel.Controls.Add(Me.RqdLabel)
        Me.BottomPanel.Controls.Add(Me.EstE50Button)
        Me.BottomPanel.Controls.Add(Me.EstKreeseButton)
        Me.BottomPanel.Location = New System.Drawing.Point(8, 512)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(738, 68)
        '
        'KrmTextBox
        '
        Me.KrmTextBox.Location = New System.Drawing.Point(8, 8)
        Me.KrmTextBox.Name = "KrmTextBox"
        Me.KrmTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'KrmLabel
        '
        Me.KrmLabel.Location = New System.Drawing.Point(154, 8)
        Me.KrmLabel.Name = "KrmLabel"
        Me.KrmLabel.Size = New System.Drawing.Size(140, 24)
        Me.KrmLabel.Text = "Krm"
        '
        'RqdTextBox
        '
        Me.RqdTextBox.Location = New System.Drawing.Point(300, 8)
        Me.RqdTextBox.Name = "RqdTextBox"
        Me.RqdTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RqdLabel
        '
        Me.RqdLabel.Location = New System.Drawing.Point(446, 8)
        Me.RqdLabel.Name = "RqdLabel"
        Me.RqdLabel.Size = New System.Drawing.Size(140, 24)
        Me.RqdLabel.Text = "Rqd"
        '
        'EstE50Button
        '
        Me.EstE50Button.Location = New System.Drawing.Point(592, 8)
        Me.EstE50Button.Name = "EstE50Button"
        Me.EstE50Button.Size = New System.Drawing.Size(140, 24)
        Me.EstE50Button.Text = "Est E50"
        '
        'EstKreeseButton
        '
        Me.EstKreeseButton.Location = New System.Drawing.Point(8, 36)
        Me.EstKreeseButton.Name = "EstKreeseButton"
        Me.EstKreeseButton.Size = New System.Drawing.Size(140, 24)
        Me.EstKreeseButton.Text = "Est Kreese"
        '
        'MainContextMenu
        '
        Me.MainContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KlateralMenuItemOne, Me.KlateralMenuItemTwo, Me.KlateralMenuItemThree, Me.KlateralMenuItemFour, Me.KlateralMenuItemFive, Me.KlateralMenuItemSix})
        Me.MainContextMenu.Name = "MainContextMenu"
        '
        'KlateralMenuItemOne
        '
        Me.KlateralMenuItemOne.Name = "KlateralMenuItemOne"
        Me.KlateralMenuItemOne.Text = "Klateral Menu Item One"
        '
        'KlateralMenuItemTwo
        '
        Me.KlateralMenuItemTwo.Name = "KlateralMenuItemTwo"
        Me.KlateralMenuItemTwo.Text = "Klateral Menu Item Two"
        '
        'KlateralMenuItemThree
        '
        Me.KlateralMenuItemThree.Name = "KlateralMenuItemThree"
        Me.KlateralMenuItemThree.Text = "Klateral Menu Item Three"
        '
        'KlateralMenuItemFour
        '
        Me.KlateralMenuItemFour.Name = "KlateralMenuItemFour"
        Me.KlateralMenuItemFour.Text = "Klateral Menu Item Four"
        '
        'KlateralMenuItemFive
        '
        Me.KlateralMenuItemFive.Name = "KlateralMenuItemFive"
        Me.KlateralMenuItemFive.Text = "Klateral Menu Item Five"
        '
        'KlateralMenuItemSix
        '
        Me.KlateralMenuItemSix.Name = "KlateralMenuItemSix"
        Me.KlateralMenuItemSix.Text = "Klateral Menu Item Six"
        '
        'SecondContextMenu
        '
        Me.SecondContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SoftClays002MenuItem, Me.SoftClaysSecondMenuItem, Me.SoftClaysThirdMenuItem, Me.SoftClaysFourthMenuItem, Me.SoftClaysFifthMenuItem, Me.SinfrMenuItem})
        Me.SecondContextMenu.Name = "SecondContextMenu"
        '
        'SoftClays002MenuItem
        '
        Me.SoftClays002MenuItem.Name = "SoftClays002MenuItem"
        Me.SoftClays002MenuItem.Text = "Soft Clays002"
        '
        'SoftClaysSecondMenuItem
        '
        Me.SoftClaysSecondMenuItem.Name = "SoftClaysSecondMenuItem"
        Me.SoftClaysSecondMenuItem.Text = "Soft Clays Second"
        '
        'SoftClaysThirdMenuItem
        '
        Me.SoftClaysThirdMenuItem.Name = "SoftClaysThirdMenuItem"
        Me.SoftClaysThirdMenuItem.Text = "Soft Clays Third"
        '
        'SoftClaysFourthMenuItem
        '
        Me.SoftClaysFourthMenuItem.Name = "SoftClaysFourthMenuItem"
        Me.SoftClaysFourthMenuItem.Text = "Soft Clays Fourth"
        '
        'SoftClaysFifthMenuItem
        '
        Me.SoftClaysFifthMenuItem.Name = "SoftClaysFifthMenuItem"
        Me.SoftClaysFifthMenuItem.Text = "Soft Clays Fifth"
        '
        'ContentPanel2
        '
        Me.ContentPanel2.Controls.Add(Me.JointsOpenCheckBox)
        Me.ContentPanel2.Location = New System.Drawing.Point(8, 588)
        Me.ContentPanel2.Name = "ContentPanel2"
        Me.ContentPanel2.Size = New System.Drawing.Size(154, 60)
        '
        'JointsOpenCheckBox
        '
        Me.JointsOpenCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.JointsOpenCheckBox.Name = "JointsOpenCheckBox"
        Me.JointsOpenCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.JointsOpenCheckBox.Text = "Joints Open"
        '
        'JointsGroupBox
        '
        Me.JointsGroupBox.Controls.Add(Me.QBearingUltTextBox)
        Me.JointsGroupBox.Controls.Add(Me.QBearingUltLabel)
        Me.JointsGroupBox.Controls.Add(Me.QBearingUnitLabel)
        Me.JointsGroupBox.Controls.Add(Me.QBearingValueLabel)
        Me.JointsGroupBox.Location = New System.Drawing.Point(8, 656)
        Me.JointsGroupBox.Name = "JointsGroupBox"
        Me.JointsGroupBox.Size = New System.Drawing.Size(592, 60)
        Me.JointsGroupBox.Text = "Joints"
        '
        'QBearingUltTextBox
        '
        Me.QBearingUltTextBox.Location = New System.Drawing.Point(8, 20)
        Me.QBearingUltTextBox.Name = "QBearingUltTextBox"
        Me.QBearingUltTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'QBearingUltLabel
        '
        Me.QBearingUltLabel.Location = New System.Drawing.Point(154, 20)
        Me.QBearingUltLabel.Name = "QBearingUltLabel"
        Me.QBearingUltLabel.Size = New System.Drawing.Size(140, 24)
        Me.QBearingUltLabel.Text = "QBearing Ult"
        '
        'QBearingUnitLabel
        '
        Me.QBearingUnitLabel.Location = New System.Drawing.Point(300, 20)
        Me.QBearingUnitLabel.Name = "QBearingUnitLabel"
        Me.QBearingUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.QBearingUnitLabel.Text = "QBearing Unit"
        '
        'QBearingValueLabel
        '
        Me.QBearingValueLabel.Location = New System.Drawing.Point(446, 20)
        Me.QBearingValueLabel.Name = "QBearingValueLabel"
        Me.QBearingValueLabel.Size = New System.Drawing.Size(140, 24)
        '
        'BearingGroupBox
        '
        Me.BearingGroupBox.Controls.Add(Me.BearingPanel)
        Me.BearingGroupBox.Location = New System.Drawing.Point(8, 724)
        Me.BearingGroupBox.Name = "BearingGroupBox"
        Me.BearingGroupBox.Size = New System.Drawing.Size(754, 96)
        Me.BearingGroupBox.Text = "Bearing"
        '
        'BearingPanel
        '
        Me.BearingPanel.Controls.Add(Me.FclaySuSveTextBox)
        Me.BearingPanel.Controls.Add(Me.FclaySuSveLabel)
        Me.BearingPanel.Controls.Add(Me.SuStartTextBox)
        Me.BearingPanel.Controls.Add(Me.SuStartLabel)
        Me.BearingPanel.Controls.Add(Me.SuStartUnitLabel)
        Me.BearingPanel.Controls.Add(Me.SuStartNoteLabel)
        Me.BearingPanel.Controls.Add(Me.WellGradedLabel)
        Me.BearingPanel.Controls.Add(Me.WellGradedUnitLabel)
        Me.BearingPanel.Controls.Add(Me.UseSuSveCheckBox)
        Me.BearingPanel.Controls.Add(Me.EstNocrButton)
        Me.BearingPanel.Location = New System.Drawing.Point(8, 20)
        Me.BearingPanel.Name = "BearingPanel"
        Me.BearingPanel.Size = New System.Drawing.Size(738, 68)
        '
        'FclaySuSveTextBox
        '
        Me.FclaySuSveTextBox.Location = New System.Drawing.Point(8, 8)
        Me.FclaySuSveTextBox.Name = "FclaySuSveTextBox"
        Me.FclaySuSveTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FclaySuSveLabel
        '
        Me.FclaySuSveLabel.Location = New System.Drawing.Point(154, 8)
        Me.FclaySuSveLabel.Name = "FclaySuSveLabel"
        Me.FclaySuSveLabel.Size = New System.Drawing.Size(140, 24)
        Me.FclaySuSveLabel.Text = "Fclay Su Sve"
        '
        'SuStartTextBox
        '
        Me.SuStartTextBox.Location = New System.Drawing.Point(300, 8)
        Me.SuStartTextBox.Name = "SuStartTextBox"
        Me.SuStartTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'SuStartLabel
        '
        Me.SuStartLabel.Location = New System.Drawing.Point(446, 8)
        Me.SuStartLabel.Name = "SuStartLabel"
        Me.SuStartLabel.Size = New System.Drawing.Size(140, 24)
        Me.SuStartLabel.Text = "Su Start"
        '
        'SuStartUnitLabel
        '
        Me.SuStartUnitLabel.Location = New System.Drawing.Point(592, 8)
        Me.SuStartUnitLabel.Name = "SuStartUnitLabel"
        Me.SuStartUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.SuStartUnitLabel.Text = "Su Start Unit"
        '
        'SuStartNoteLabel
        '
        Me.SuStartNoteLabel.Location = New System.Drawing.Point(8, 36)
        Me.SuStartNoteLabel.Name = "SuStartNoteLabel"
        Me.SuStartNoteLabel.Size = New System.Drawing.Size(140, 24)
        Me.SuStartNoteLabel.Text = "Su Start Note"
        '
        'WellGradedLabel
        '
        Me.WellGradedLabel.Location = New System.Drawing.Point(154, 36)
        Me.WellGradedLabel.Name = "WellGradedLabel"
        Me.WellGradedLabel.Size = New System.Drawing.Size(140, 24)
        Me.WellGradedLabel.Text = "Well Graded"
        '
        'WellGradedUnitLabel
        '
        Me.WellGradedUnitLabel.Location = New System.Drawing.Point(300, 36)
        Me.WellGradedUnitLabel.Name = "WellGradedUnitLabel"
        Me.WellGradedUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.WellGradedUnitLabel.Text = "Well Graded Unit"
        '
        'UseSuSveCheckBox
        '
        Me.UseSuSveCheckBox.Location = New System.Drawing.Point(446, 36)
        Me.UseSuSveCheckBox.Name = "UseSuSveCheckBox"
        Me.UseSuSveCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseSuSveCheckBox.Text = "Use Su Sve"
        '
        'EstNocrButton
        '
        Me.EstNocrButton.Location = New System.Drawing.Point(592, 36)
        Me.EstNocrButton.Name = "EstNocrButton"
        Me.EstNocrButton.Size = New System.Drawing.Size(140, 24)
        Me.EstNocrButton.Text = "Est Nocr"
        '
        'SinfrMenuItem
        '
        Me.SinfrMenuItem.Name = "SinfrMenuItem"
        Me.SinfrMenuItem.Text = "Sinfr"
        '
        'WellGradedGroupBox
        '
        Me.WellGradedGroupBox.Controls.Add(Me.WellGradedPercentLabel)
        Me.WellGradedGroupBox.Controls.Add(Me.WellGradedPercentTextBox)
        Me.WellGradedGroupBox.Controls.Add(Me.PercentFinesLabel)
        Me.WellGradedGroupBox.Controls.Add(Me.PercentFinesUnitLabel)
        Me.WellGradedGroupBox.Controls.Add(Me.PercentFinesTextBox)
        Me.WellGradedGroupBox.Controls.Add(Me.RatioEsideLabel)
        Me.WellGradedGroupBox.Location = New System.Drawing.Point(8, 828)
        Me.WellGradedGroupBox.Name = "WellGradedGroupBox"
        Me.WellGradedGroupBox.Size = New System.Drawing.Size(738, 80)
        Me.WellGradedGroupBox.Text = "Well Graded"
        '
        'WellGradedPercentLabel
        '
        Me.WellGradedPercentLabel.Location = New System.Drawing.Point(8, 20)
        Me.WellGradedPercentLabel.Name = "WellGradedPercentLabel"
        Me.WellGradedPercentLabel.Size = New System.Drawing.Size(140, 24)
        Me.WellGradedPercentLabel.Text = "Well Graded Percent"
        '
        'WellGradedPercentTextBox
        '
        Me.WellGradedPercentTextBox.Location = New System.Drawing.Point(154, 20)
        Me.WellGradedPercentTextBox.Name = "WellGradedPercentTextBox"
        Me.WellGradedPercentTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PercentFinesLabel
        '
        Me.PercentFinesLabel.Location = New System.Drawing.Point(300, 20)
        Me.PercentFinesLabel.Name = "PercentFinesLabel"
        Me.PercentFinesLabel.Size = New System.Drawing.Size(140, 24)
        Me.PercentFinesLabel.Text = "Percent Fines"
        '
        'PercentFinesUnitLabel
        '
        Me.PercentFinesUnitLabel.Location = New System.Drawing.Point(446, 20)
        Me.PercentFinesUnitLabel.Name = "PercentFinesUnitLabel"
        Me.PercentFinesUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.PercentFinesUnitLabel.Text = "Percent Fines Unit"
        '
        'PercentFinesTextBox
        '
        Me.PercentFinesTextBox.Location = New System.Drawing.Point(592, 20)
        Me.PercentFinesTextBox.Name = "PercentFinesTextBox"
        Me.PercentFinesTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RatioEsideLabel
        '
        Me.RatioEsideLabel.Location = New System.Drawing.Point(8, 48)
        Me.RatioEsideLabel.Name = "RatioEsideLabel"
        Me.RatioEsideLabel.Size = New System.Drawing.Size(140, 24)
        Me.RatioEsideLabel.Text = "Ratio Eside"
        '
        'RatioPanel
        '
        Me.RatioPanel.Controls.Add(Me.RatioEsideRockLabel)
        Me.RatioPanel.Controls.Add(Me.RatioEsideRockTextBox)
        Me.RatioPanel.Location = New System.Drawing.Point(8, 916)
        Me.RatioPanel.Name = "RatioPanel"
        Me.RatioPanel.Size = New System.Drawing.Size(300, 60)
        '
        'RatioEsideRockLabel
        '
        Me.RatioEsideRockLabel.Location = New System.Drawing.Point(8, 8)
        Me.RatioEsideRockLabel.Name = "RatioEsideRockLabel"
        Me.RatioEsideRockLabel.Size = New System.Drawing.Size(140, 24)
        Me.RatioEsideRockLabel.Text = "Ratio Eside Rock"
        '
        'RatioEsideRockTextBox
        '
        Me.RatioEsideRockTextBox.Location = New System.Drawing.Point(154, 8)
        Me.RatioEsideRockTextBox.Name = "RatioEsideRockTextBox"
        Me.RatioEsideRockTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'StrainPanel
        '
        Me.StrainPanel.Location = New System.Drawing.Point(8, 984)
        Me.StrainPanel.Name = "StrainPanel"
        Me.StrainPanel.Size = New System.Drawing.Size(120, 60)
        '
        'StrainSofteningGroupBox
        '
        Me.StrainSofteningGroupBox.Controls.Add(Me.EpeakLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.EpeakUnitLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.EpeakTextBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.EresidualLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.EresidualUnitLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ResidualLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ResidualUnitLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.EresidualTextBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.UseStrainSofteningCheckBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ResidualStrengthLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ResidualStrengthUnitLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ResidualStrengthTextBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.RockTypeLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.RockTypeComboBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.RockQualityLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.RockQualityComboBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.JointTvLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.JointTvTextBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.JointSvLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.JointSvUnitLabel)
        Me.StrainSofteningGroupBox.Controls.Add(Me.JointSvTextBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.KpPText)
        Me.StrainSofteningGroupBox.Controls.Add(Me.LabelCaption01)
        Me.StrainSofteningGroupBox.Controls.Add(Me.KaPText)
        Me.StrainSofteningGroupBox.Controls.Add(Me.LabelCaption02)
        Me.StrainSofteningGroupBox.Controls.Add(Me.KpCvText)
        Me.StrainSofteningGroupBox.Controls.Add(Me.LabelCaption03)
        Me.StrainSofteningGroupBox.Controls.Add(Me.KaCvText)
        Me.StrainSofteningGroupBox.Controls.Add(Me.LabelCaption04)
        Me.StrainSofteningGroupBox.Controls.Add(Me.LabelCaption05)
        Me.StrainSofteningGroupBox.Controls.Add(Me.InputBox05)
        Me.StrainSofteningGroupBox.Controls.Add(Me.ButteeCheckBox)
        Me.StrainSofteningGroupBox.Controls.Add(Me.AutoCheckBox)
        Me.StrainSofteningGroupBox.Location = New System.Drawing.Point(8, 1052)
        Me.StrainSofteningGroupBox.Name = "StrainSofteningGroupBox"
        Me.StrainSofteningGroupBox.Size = New System.Drawing.Size(738, 220)
        Me.StrainSofteningGroupBox.Text = "Strain Softening"
        '
        'EpeakLabel
        '
        Me.EpeakLabel.Location = New System.Drawing.Point(8, 20)
        Me.EpeakLabel.Name = "EpeakLabel"
        Me.EpeakLabel.Size = New System.Drawing.Size(140, 24)
        Me.EpeakLabel.Text = "Epeak"
        '
        'EpeakUnitLabel
        '
        Me.EpeakUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.EpeakUnitLabel.Name = "EpeakUnitLabel"
        Me.EpeakUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.EpeakUnitLabel.Text = "Epeak Unit"
        '
        'EpeakTextBox
        '
        Me.EpeakTextBox.Location = New System.Drawing.Point(300, 20)
        Me.EpeakTextBox.Name = "EpeakTextBox"
        Me.EpeakTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'EresidualLabel
        '
        Me.EresidualLabel.Location = New System.Drawing.Point(446, 20)
        Me.EresidualLabel.Name = "EresidualLabel"
        Me.EresidualLabel.Size = New System.Drawing.Size(140, 24)
        Me.EresidualLabel.Text = "Eresidual"
        '
        'EresidualUnitLabel
        '
        Me.EresidualUnitLabel.Location = New System.Drawing.Point(592, 20)
        Me.EresidualUnitLabel.Name = "EresidualUnitLabel"
        Me.EresidualUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.EresidualUnitLabel.Text = "Eresidual Unit"
        '
        'ResidualLabel
        '
        Me.ResidualLabel.Location = New System.Drawing.Point(8, 48)
        Me.ResidualLabel.Name = "ResidualLabel"
        Me.ResidualLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResidualLabel.Text = "Residual"
        '
        'ResidualUnitLabel
        '
        Me.ResidualUnitLabel.Location = New System.Drawing.Point(154, 48)
        Me.ResidualUnitLabel.Name = "ResidualUnitLabel"
        Me.ResidualUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResidualUnitLabel.Text = "Residual Unit"
        '
        'EresidualTextBox
        '
        Me.EresidualTextBox.Location = New System.Drawing.Point(300, 48)
        Me.EresidualTextBox.Name = "EresidualTextBox"
        Me.EresidualTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'UseStrainSofteningCheckBox
        '
        Me.UseStrainSofteningCheckBox.Location = New System.Drawing.Point(446, 48)
        Me.UseStrainSofteningCheckBox.Name = "UseStrainSofteningCheckBox"
        Me.UseStrainSofteningCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseStrainSofteningCheckBox.Text = "Use Strain Softening"
        '
        'ResidualStrengthLabel
        '
        Me.ResidualStrengthLabel.Location = New System.Drawing.Point(592, 48)
        Me.ResidualStrengthLabel.Name = "ResidualStrengthLabel"
        Me.ResidualStrengthLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResidualStrengthLabel.Text = "Residual Strength"
        '
        'ResidualStrengthUnitLabel
        '
        Me.ResidualStrengthUnitLabel.Location = New System.Drawing.Point(8, 76)
        Me.ResidualStrengthUnitLabel.Name = "ResidualStrengthUnitLabel"
        Me.ResidualStrengthUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.ResidualStrengthUnitLabel.Text = "Residual Strength Unit"
        '
        'ResidualStrengthTextBox
        '
        Me.ResidualStrengthTextBox.Location = New System.Drawing.Point(154, 76)
        Me.ResidualStrengthTextBox.Name = "ResidualStrengthTextBox"
        Me.ResidualStrengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'RockTypeLabel
        '
        Me.RockTypeLabel.Location = New System.Drawing.Point(300, 76)
        Me.RockTypeLabel.Name = "RockTypeLabel"
        Me.RockTypeLabel.Size = New System.Drawing.Size(140, 24)
        Me.RockTypeLabel.Text = "Rock Type"
        '
        'RockTypeComboBox
        '
        Me.RockTypeComboBox.Location = New System.Drawing.Point(446, 76)
        Me.RockTypeComboBox.Name = "RockTypeComboBox"
        Me.RockTypeComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'RockQualityLabel
        '
        Me.RockQualityLabel.Location = New System.Drawing.Point(592, 76)
        Me.RockQualityLabel.Name = "RockQualityLabel"
        Me.RockQualityLabel.Size = New System.Drawing.Size(140, 24)
        Me.RockQualityLabel.Text = "Rock Quality"
        '
        'RockQualityComboBox
        '
        Me.RockQualityComboBox.Location = New System.Drawing.Point(8, 104)
        Me.RockQualityComboBox.Name = "RockQualityComboBox"
        Me.RockQualityComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'JointTvLabel
        '
        Me.JointTvLabel.Location = New System.Drawing.Point(154, 104)
        Me.JointTvLabel.Name = "JointTvLabel"
        Me.JointTvLabel.Size = New System.Drawing.Size(140, 24)
        '
        'JointTvTextBox
        '
        Me.JointTvTextBox.Location = New System.Drawing.Point(300, 104)
        Me.JointTvTextBox.Name = "JointTvTextBox"
        Me.JointTvTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'JointSvLabel
        '
        Me.JointSvLabel.Location = New System.Drawing.Point(446, 104)
        Me.JointSvLabel.Name = "JointSvLabel"
        Me.JointSvLabel.Size = New System.Drawing.Size(140, 24)
        Me.JointSvLabel.Text = "Joint Sv"
        '
        'JointSvUnitLabel
        '
        Me.JointSvUnitLabel.Location = New System.Drawing.Point(592, 104)
        Me.JointSvUnitLabel.Name = "JointSvUnitLabel"
        Me.JointSvUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'JointSvTextBox
        '
        Me.JointSvTextBox.Location = New System.Drawing.Point(8, 132)
        Me.JointSvTextBox.Name = "JointSvTextBox"
        Me.JointSvTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'KpPText
        '
        Me.KpPText.Location = New System.Drawing.Point(154, 132)
        Me.KpPText.Name = "KpPText"
        Me.KpPText.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption01
        '
        Me.LabelCaption01.Location = New System.Drawing.Point(300, 132)
        Me.LabelCaption01.Name = "LabelCaption01"
        Me.LabelCaption01.Size = New System.Drawing.Size(140, 24)
        '
        'KaPText
        '
        Me.KaPText.Location = New System.Drawing.Point(446, 132)
        Me.KaPText.Name = "KaPText"
        Me.KaPText.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption02
        '
        Me.LabelCaption02.Location = New System.Drawing.Point(592, 132)
        Me.LabelCaption02.Name = "LabelCaption02"
        Me.LabelCaption02.Size = New System.Drawing.Size(140, 24)
        '
        'KpCvText
        '
        Me.KpCvText.Location = New System.Drawing.Point(8, 160)
        Me.KpCvText.Name = "KpCvText"
        Me.KpCvText.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption03
        '
        Me.LabelCaption03.Location = New System.Drawing.Point(154, 160)
        Me.LabelCaption03.Name = "LabelCaption03"
        Me.LabelCaption03.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption03.Text = "Label Caption03"
        '
        'KaCvText
        '
        Me.KaCvText.Location = New System.Drawing.Point(300, 160)
        Me.KaCvText.Name = "KaCvText"
        Me.KaCvText.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption04
        '
        Me.LabelCaption04.Location = New System.Drawing.Point(446, 160)
        Me.LabelCaption04.Name = "LabelCaption04"
        Me.LabelCaption04.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption04.Text = "Label Caption04"
        '
        'LabelCaption05
        '
        Me.LabelCaption05.Location = New System.Drawing.Point(592, 160)
        Me.LabelCaption05.Name = "LabelCaption05"
        Me.LabelCaption05.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption05.Text = "Label Caption05"
        '
        'InputBox05
        '
        Me.InputBox05.Location = New System.Drawing.Point(8, 188)
        Me.InputBox05.Name = "InputBox05"
        Me.InputBox05.Size = New System.Drawing.Size(140, 24)
        '
        'ButteeCheckBox
        '
        Me.ButteeCheckBox.Location = New System.Drawing.Point(154, 188)
        Me.ButteeCheckBox.Name = "ButteeCheckBox"
        Me.ButteeCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.ButteeCheckBox.Text = "Buttee"
        '
        'AutoCheckBox
        '
        Me.AutoCheckBox.Location = New System.Drawing.Point(300, 188)
        Me.AutoCheckBox.Name = "AutoCheckBox"
        Me.AutoCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AutoCheckBox.Text = "Auto"
        '
        'SoilGroupBox
        '
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption06)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption07)
        Me.SoilGroupBox.Controls.Add(Me.CrTextBox)
        Me.SoilGroupBox.Controls.Add(Me.CcTextBox)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption08)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption09)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption10)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption11)
        Me.SoilGroupBox.Controls.Add(Me.ChTextBox)
        Me.SoilGroupBox.Controls.Add(Me.CvTextBox)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption12)
        Me.SoilGroupBox.Controls.Add(Me.EoedTextBox)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption13)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption14)
        Me.SoilGroupBox.Controls.Add(Me.EurResultBox)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption15)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption16)
        Me.SoilGroupBox.Controls.Add(Me.BaseValueBox)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption17)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption18)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption19)
        Me.SoilGroupBox.Controls.Add(Me.InputBox13)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption20)
        Me.SoilGroupBox.Controls.Add(Me.InputBox14)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption21)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption22)
        Me.SoilGroupBox.Controls.Add(Me.InputBox15)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption23)
        Me.SoilGroupBox.Controls.Add(Me.InputBox16)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption24)
        Me.SoilGroupBox.Controls.Add(Me.KoNcText)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption25)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption26)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption27)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption28)
        Me.SoilGroupBox.Controls.Add(Me.InputBox18)
        Me.SoilGroupBox.Controls.Add(Me.LabelCaption29)
        Me.SoilGroupBox.Controls.Add(Me.EstimateNsptButton)
        Me.SoilGroupBox.Controls.Add(Me.EstimateQcButton)
        Me.SoilGroupBox.Controls.Add(Me.SectionHeaderLabel)
        Me.SoilGroupBox.Controls.Add(Me.Label97)
        Me.SoilGroupBox.Controls.Add(Me.Label98)
        Me.SoilGroupBox.Controls.Add(Me.Label99)
        Me.SoilGroupBox.Controls.Add(Me.PlTextBox)
        Me.SoilGroupBox.Controls.Add(Me.FourthLabel)
        Me.SoilGroupBox.Controls.Add(Me.FifthLabel)
        Me.SoilGroupBox.Controls.Add(Me.Label102)
        Me.SoilGroupBox.Location = New System.Drawing.Point(8, 1280)
        Me.SoilGroupBox.Name = "SoilGroupBox"
        Me.SoilGroupBox.Size = New System.Drawing.Size(738, 304)
        Me.SoilGroupBox.Text = "Soil"
        '
        'LabelCaption06
        '
        Me.LabelCaption06.Location = New System.Drawing.Point(8, 20)
        Me.LabelCaption06.Name = "LabelCaption06"
        Me.LabelCaption06.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption06.Text = "Label Caption06"
        '
        'LabelCaption07
        '
        Me.LabelCaption07.Location = New System.Drawing.Point(154, 20)
        Me.LabelCaption07.Name = "LabelCaption07"
        Me.LabelCaption07.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption07.Text = "Label Caption07"
        '
        'CrTextBox
        '
        Me.CrTextBox.Location = New System.Drawing.Point(300, 20)
        Me.CrTextBox.Name = "CrTextBox"
        Me.CrTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CcTextBox
        '
        Me.CcTextBox.Location = New System.Drawing.Point(446, 20)
        Me.CcTextBox.Name = "CcTextBox"
        Me.CcTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption08
        '
        Me.LabelCaption08.Location = New System.Drawing.Point(592, 20)
        Me.LabelCaption08.Name = "LabelCaption08"
        Me.LabelCaption08.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption08.Text = "Label Caption08"
        '
        'LabelCaption09
        '
        Me.LabelCaption09.Location = New System.Drawing.Point(8, 48)
        Me.LabelCaption09.Name = "LabelCaption09"
        Me.LabelCaption09.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption09.Text = "Label Caption09"
        '
        'LabelCaption10
        '
        Me.LabelCaption10.Location = New System.Drawing.Point(154, 48)
        Me.LabelCaption10.Name = "LabelCaption10"
        Me.LabelCaption10.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption10.Text = "Label Caption10"
        '
        'LabelCaption11
        '
        Me.LabelCaption11.Location = New System.Drawing.Point(300, 48)
        Me.LabelCaption11.Name = "LabelCaption11"
        Me.LabelCaption11.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption11.Text = "Label Caption11"
        '
        'ChTextBox
        '
        Me.ChTextBox.Location = New System.Drawing.Point(446, 48)
        Me.ChTextBox.Name = "ChTextBox"
        Me.ChTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CvTextBox
        '
        Me.CvTextBox.Location = New System.Drawing.Point(592, 48)
        Me.CvTextBox.Name = "CvTextBox"
        Me.CvTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption12
        '
        Me.LabelCaption12.Location = New System.Drawing.Point(8, 76)
        Me.LabelCaption12.Name = "LabelCaption12"
        Me.LabelCaption12.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption12.Text = "Label Caption12"
        '
        'EoedTextBox
        '
        Me.EoedTextBox.Location = New System.Drawing.Point(154, 76)
        Me.EoedTextBox.Name = "EoedTextBox"
        Me.EoedTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption13
        '
        Me.LabelCaption13.Location = New System.Drawing.Point(300, 76)
        Me.LabelCaption13.Name = "LabelCaption13"
        Me.LabelCaption13.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption13.Text = "Label Caption13"
        '
        'LabelCaption14
        '
        Me.LabelCaption14.Location = New System.Drawing.Point(446, 76)
        Me.LabelCaption14.Name = "LabelCaption14"
        Me.LabelCaption14.Size = New System.Drawing.Size(140, 24)
        '
        'EurResultBox
        '
        Me.EurResultBox.Location = New System.Drawing.Point(592, 76)
        Me.EurResultBox.Name = "EurResultBox"
        Me.EurResultBox.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption15
        '
        Me.LabelCaption15.Location = New System.Drawing.Point(8, 104)
        Me.LabelCaption15.Name = "LabelCaption15"
        Me.LabelCaption15.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption15.Text = "Label Caption15"
        '
        'LabelCaption16
        '
        Me.LabelCaption16.Location = New System.Drawing.Point(154, 104)
        Me.LabelCaption16.Name = "LabelCaption16"
        Me.LabelCaption16.Size = New System.Drawing.Size(140, 24)
        '
        'BaseValueBox
        '
        Me.BaseValueBox.Location = New System.Drawing.Point(300, 104)
        Me.BaseValueBox.Name = "BaseValueBox"
        Me.BaseValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption17
        '
        Me.LabelCaption17.Location = New System.Drawing.Point(446, 104)
        Me.LabelCaption17.Name = "LabelCaption17"
        Me.LabelCaption17.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption17.Text = "Label Caption17"
        '
        'LabelCaption18
        '
        Me.LabelCaption18.Location = New System.Drawing.Point(592, 104)
        Me.LabelCaption18.Name = "LabelCaption18"
        Me.LabelCaption18.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption19
        '
        Me.LabelCaption19.Location = New System.Drawing.Point(8, 132)
        Me.LabelCaption19.Name = "LabelCaption19"
        Me.LabelCaption19.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption19.Text = "Label Caption19"
        '
        'InputBox13
        '
        Me.InputBox13.Location = New System.Drawing.Point(154, 132)
        Me.InputBox13.Name = "InputBox13"
        Me.InputBox13.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption20
        '
        Me.LabelCaption20.Location = New System.Drawing.Point(300, 132)
        Me.LabelCaption20.Name = "LabelCaption20"
        Me.LabelCaption20.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption20.Text = "Label Caption20"
        '
        'InputBox14
        '
        Me.InputBox14.Location = New System.Drawing.Point(446, 132)
        Me.InputBox14.Name = "InputBox14"
        Me.InputBox14.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption21
        '
        Me.LabelCaption21.Location = New System.Drawing.Point(592, 132)
        Me.LabelCaption21.Name = "LabelCaption21"
        Me.LabelCaption21.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption21.Text = "Label Caption21"
        '
        'LabelCaption22
        '
        Me.LabelCaption22.Location = New System.Drawing.Point(8, 160)
        Me.LabelCaption22.Name = "LabelCaption22"
        Me.LabelCaption22.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption22.Text = "Label Caption22"
        '
        'InputBox15
        '
        Me.InputBox15.Location = New System.Drawing.Point(154, 160)
        Me.InputBox15.Name = "InputBox15"
        Me.InputBox15.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption23
        '
        Me.LabelCaption23.Location = New System.Drawing.Point(300, 160)
        Me.LabelCaption23.Name = "LabelCaption23"
        Me.LabelCaption23.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption23.Text = "Label Caption23"
        '
        'InputBox16
        '
        Me.InputBox16.Location = New System.Drawing.Point(446, 160)
        Me.InputBox16.Name = "InputBox16"
        Me.InputBox16.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption24
        '
        Me.LabelCaption24.Location = New System.Drawing.Point(592, 160)
        Me.LabelCaption24.Name = "LabelCaption24"
        Me.LabelCaption24.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption24.Text = "Label Caption24"
        '
        'KoNcText
        '
        Me.KoNcText.Location = New System.Drawing.Point(8, 188)
        Me.KoNcText.Name = "KoNcText"
        Me.KoNcText.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption25
        '
        Me.LabelCaption25.Location = New System.Drawing.Point(154, 188)
        Me.LabelCaption25.Name = "LabelCaption25"
        Me.LabelCaption25.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption25.Text = "Label Caption25"
        '
        'LabelCaption26
        '
        Me.LabelCaption26.Location = New System.Drawing.Point(300, 188)
        Me.LabelCaption26.Name = "LabelCaption26"
        Me.LabelCaption26.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption26.Text = "Label Caption26"
        '
        'LabelCaption27
        '
        Me.LabelCaption27.Location = New System.Drawing.Point(446, 188)
        Me.LabelCaption27.Name = "LabelCaption27"
        Me.LabelCaption27.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption27.Text = "Label Caption27"
        '
        'LabelCaption28
        '
        Me.LabelCaption28.Location = New System.Drawing.Point(592, 188)
        Me.LabelCaption28.Name = "LabelCaption28"
        Me.LabelCaption28.Size = New System.Drawing.Size(140, 24)
        '
        'InputBox18
        '
        Me.InputBox18.Location = New System.Drawing.Point(8, 216)
        Me.InputBox18.Name = "InputBox18"
        Me.InputBox18.Size = New System.Drawing.Size(140, 24)
        '
        'LabelCaption29
        '
        Me.LabelCaption29.Location = New System.Drawing.Point(154, 216)
        Me.LabelCaption29.Name = "LabelCaption29"
        Me.LabelCaption29.Size = New System.Drawing.Size(140, 24)
        Me.LabelCaption29.Text = "Label Caption29"
        '
        'EstimateNsptButton
        '
        Me.EstimateNsptButton.Location = New System.Drawing.Point(300, 216)
        Me.EstimateNsptButton.Name = "EstimateNsptButton"
        Me.EstimateNsptButton.Size = New System.Drawing.Size(140, 24)
        Me.EstimateNsptButton.Text = "Estimate Nspt"
        '
        'EstimateQcButton
        '
        Me.EstimateQcButton.Location = New System.Drawing.Point(446, 216)
        Me.EstimateQcButton.Name = "EstimateQcButton"
        Me.EstimateQcButton.Size = New System.Drawing.Size(140, 24)
        Me.EstimateQcButton.Text = "Estimate Qc"
        '
        'SoilContextMenu
        '
        Me.SoilContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LooseSand05MenuItem, Me.MediumSand045MenuItem, Me.DenseSand040MenuItem, Me.LooseSandAndGravel045MenuItem})
        Me.SoilContextMenu.Name = "SoilContextMenu"
        '
        'LooseSand05MenuItem
        '
        Me.LooseSand05MenuItem.Name = "LooseSand05MenuItem"
        Me.LooseSand05MenuItem.Text = "Loose Sand05"
        '
        'MediumSand045MenuItem
        '
        Me.MediumSand045MenuItem.Name = "MediumSand045MenuItem"
        Me.MediumSand045MenuItem.Text = "Medium Sand045"
        '
        'DenseSand040MenuItem
        '
        Me.DenseSand040MenuItem.Name = "DenseSand040MenuItem"
        Me.DenseSand040MenuItem.Text = "Dense Sand040"
        '
        'LooseSandAndGravel045MenuItem
        '
        Me.LooseSandAndGravel045MenuItem.Name = "LooseSandAndGravel045MenuItem"
        Me.LooseSandAndGravel045MenuItem.Text = "Loose Sand And Gravel045"
        '
        'SectionHeaderLabel
        '
        Me.SectionHeaderLabel.Location = New System.Drawing.Point(592, 216)
        Me.SectionHeaderLabel.Name = "SectionHeaderLabel"
        Me.SectionHeaderLabel.Size = New System.Drawing.Size(140, 24)
        Me.SectionHeaderLabel.Text = "Section Header"
        '
        'KoJackyMenuItem
        '
        Me.KoJackyMenuItem.Name = "KoJackyMenuItem"
        Me.KoJackyMenuItem.Text = "Ko Jacky"
        '
        'KpEstGraphMenuItem
        '
        Me.KpEstGraphMenuItem.Name = "KpEstGraphMenuItem"
        Me.KpEstGraphMenuItem.Text = "Kp Est Graph"
        '
        'KpEstRankineMenuItem
        '
        Me.KpEstRankineMenuItem.Name = "KpEstRankineMenuItem"
        Me.KpEstRankineMenuItem.Text = "Kp Est Rankine"
        '
        'KpEstCaquotMenuItem
        '
        Me.KpEstCaquotMenuItem.Name = "KpEstCaquotMenuItem"
        Me.KpEstCaquotMenuItem.Text = "Kp Est Caquot"
        '
        'Label97
        '
        Me.Label97.Location = New System.Drawing.Point(8, 244)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(140, 24)
        Me.Label97.Text = "97"
        '
        'KaEstRankineMenuItem
        '
        Me.KaEstRankineMenuItem.Name = "KaEstRankineMenuItem"
        Me.KaEstRankineMenuItem.Text = "Ka Est Rankine"
        '
        'KaEstGraphMenuItem
        '
        Me.KaEstGraphMenuItem.Name = "KaEstGraphMenuItem"
        Me.KaEstGraphMenuItem.Text = "Ka Est Graph"
        '
        'Label98
        '
        Me.Label98.Location = New System.Drawing.Point(154, 244)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(140, 24)
        Me.Label98.Text = "98"
        '
        'Label99
        '
        Me.Label99.Location = New System.Drawing.Point(300, 244)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(140, 24)
        Me.Label99.Text = "99"
        '
        'ContextMenu13
        '
        Me.ContextMenu13.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem33})
        Me.ContextMenu13.Name = "ContextMenu13"
        '
        'MenuItem33
        '
        Me.MenuItem33.Name = "MenuItem33"
        Me.MenuItem33.Text = "33"
        '
        'PlTextBox
        '
        Me.PlTextBox.Location = New System.Drawing.Point(446, 244)
        Me.PlTextBox.Name = "PlTextBox"
        Me.PlTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FourthLabel
        '
        Me.FourthLabel.Location = New System.Drawing.Point(592, 244)
        Me.FourthLabel.Name = "FourthLabel"
        Me.FourthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FourthLabel.Text = "Fourth"
        '
        'FifthLabel
        '
        Me.FifthLabel.Location = New System.Drawing.Point(8, 272)
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Size = New System.Drawing.Size(140, 24)
        Me.FifthLabel.Text = "Fifth"
        '
        'Label102
        '
        Me.Label102.Location = New System.Drawing.Point(154, 272)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(140, 24)
        Me.Label102.Text = "102"
        '
        'ContextMenu14
        '
        Me.ContextMenu14.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FromGraphsMenuItem, Me.Fhwa2003MenuItem, Me.MenuItem36, Me.MenuItem37, Me.MenuItem38, Me.MenuItem39})
        Me.ContextMenu14.Name = "ContextMenu14"
        '
        'FromGraphsMenuItem
        '
        Me.FromGraphsMenuItem.Name = "FromGraphsMenuItem"
        Me.FromGraphsMenuItem.Text = "From Graphs"
        '
        'Fhwa2003MenuItem
        '
        Me.Fhwa2003MenuItem.Name = "Fhwa2003MenuItem"
        Me.Fhwa2003MenuItem.Text = "Fhwa2003"
        '
        'MenuItem36
        '
        Me.MenuItem36.Name = "MenuItem36"
        Me.MenuItem36.Text = "36"
        '
        'MenuItem37
        '
        Me.MenuItem37.Name = "MenuItem37"
        Me.MenuItem37.Text = "37"
        '
        'MenuItem38
        '
        Me.MenuItem38.Name = "MenuItem38"
        Me.MenuItem38.Text = "38"
        '
        'MenuItem39
        '
        Me.MenuItem39.Name = "MenuItem39"
        Me.MenuItem39.Text = "39"
        '
        'EFromNsptMenuItem
        '
        Me.EFromNsptMenuItem.Name = "EFromNsptMenuItem"
        Me.EFromNsptMenuItem.Text = "EFrom Nspt"
        '
        'EFromQcMenuItem
        '
        Me.EFromQcMenuItem.Name = "EFromQcMenuItem"
        Me.EFromQcMenuItem.Text = "EFrom Qc"
        '
        'E25NsptMpaMenuItem
        '
        Me.E25NsptMpaMenuItem.Name = "E25NsptMpaMenuItem"
        Me.E25NsptMpaMenuItem.Text = "E25 Nspt Mpa"
        '
        'MenuItem43
        '
        Me.MenuItem43.Name = "MenuItem43"
        Me.MenuItem43.Text = "43"
        '
        'MenuItem44
        '
        Me.MenuItem44.Name = "MenuItem44"
        Me.MenuItem44.Text = "44"
        '
        'Eur3XEloadMenuItem
        '
        Me.Eur3XEloadMenuItem.Name = "Eur3XEloadMenuItem"
        Me.Eur3XEloadMenuItem.Text = "Eur3 XEload"
        '
        'AtmMenuItem
        '
        Me.AtmMenuItem.Name = "AtmMenuItem"
        Me.AtmMenuItem.Text = "Atm"
        '
        'EFromDrMenuItem
        '
        Me.EFromDrMenuItem.Name = "EFromDrMenuItem"
        Me.EFromDrMenuItem.Text = "EFrom Dr"
        '
        'ContextMenu18
        '
        Me.ContextMenu18.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EuSuWithPiocrMenuItem})
        Me.ContextMenu18.Name = "ContextMenu18"
        '
        'EuSuWithPiocrMenuItem
        '
        Me.EuSuWithPiocrMenuItem.Name = "EuSuWithPiocrMenuItem"
        Me.EuSuWithPiocrMenuItem.Text = "Eu Su With Piocr"
        '
        'ContextMenu19
        '
        Me.ContextMenu19.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrFrcvMenuItem, Me.FrFrcvSecondMenuItem, Me.FrFrcvThirdMenuItem})
        Me.ContextMenu19.Name = "ContextMenu19"
        '
        'FrFrcvMenuItem
        '
        Me.FrFrcvMenuItem.Name = "FrFrcvMenuItem"
        Me.FrFrcvMenuItem.Text = "Fr Frcv"
        '
        'FrFrcvSecondMenuItem
        '
        Me.FrFrcvSecondMenuItem.Name = "FrFrcvSecondMenuItem"
        Me.FrFrcvSecondMenuItem.Text = "Fr Frcv Second"
        '
        'FrFrcvThirdMenuItem
        '
        Me.FrFrcvThirdMenuItem.Name = "FrFrcvThirdMenuItem"
        Me.FrFrcvThirdMenuItem.Text = "Fr Frcv Third"
        '
        'ContextMenu20
        '
        Me.ContextMenu20.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem52, Me.MenuItem53, Me.MenuItem54, Me.MenuItem55})
        Me.ContextMenu20.Name = "ContextMenu20"
        '
        'MenuItem52
        '
        Me.MenuItem52.Name = "MenuItem52"
        Me.MenuItem52.Text = "52"
        '
        'MenuItem53
        '
        Me.MenuItem53.Name = "MenuItem53"
        Me.MenuItem53.Text = "53"
        '
        'MenuItem54
        '
        Me.MenuItem54.Name = "MenuItem54"
        Me.MenuItem54.Text = "54"
        '
        'MenuItem55
        '
        Me.MenuItem55.Name = "MenuItem55"
        Me.MenuItem55.Text = "55"
        '
        'ClaySoftMenu
        '
        Me.ClaySoftMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClaySoftV04MenuItem})
        Me.ClaySoftMenu.Name = "ClaySoftMenu"
        '
        'ClaySoftV04MenuItem
        '
        Me.ClaySoftV04MenuItem.Name = "ClaySoftV04MenuItem"
        Me.ClaySoftV04MenuItem.Text = "Clay Soft V04"
        '
        'BottomFooterPanel
        '
        Me.BottomFooterPanel.Controls.Add(Me.LayerListBox)
        Me.BottomFooterPanel.Controls.Add(Me.InfoLabelOne)
        Me.BottomFooterPanel.Controls.Add(Me.InfoLabelTwo)
        Me.BottomFooterPanel.Controls.Add(Me.DefaultValueText)
        Me.BottomFooterPanel.Controls.Add(Me.CTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.GdTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.CLabel)
        Me.BottomFooterPanel.Controls.Add(Me.GtTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.FieldLabelOne)
        Me.BottomFooterPanel.Controls.Add(Me.FieldLabelTwo)
        Me.BottomFooterPanel.Controls.Add(Me.FieldLabelThree)
        Me.BottomFooterPanel.Controls.Add(Me.FieldLabelFour)
        Me.BottomFooterPanel.Controls.Add(Me.NameTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.FieldLabelFive)
        Me.BottomFooterPanel.Controls.Add(Me.ColorButton)
        Me.BottomFooterPanel.Controls.Add(Me.UseVariationCheck)
        Me.BottomFooterPanel.Controls.Add(Me.VaryLabel)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_EsandNSPT)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_Eqc)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_exp)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_AlphaV)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_AlphaH)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_FRestimate)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_FRcv_Estimate)
        Me.BottomFooterPanel.Controls.Add(Me.KaEstButton)
        Me.BottomFooterPanel.Controls.Add(Me.N60CalcButton)
        Me.BottomFooterPanel.Controls.Add(Me.Button9)
        Me.BottomFooterPanel.Controls.Add(Me.Button9N)
        Me.BottomFooterPanel.Controls.Add(Me.BTN_EST_EU)
        Me.BottomFooterPanel.Controls.Add(Me.Button8)
        Me.BottomFooterPanel.Controls.Add(Me.Button2)
        Me.BottomFooterPanel.Controls.Add(Me.Button1)
        Me.BottomFooterPanel.Controls.Add(Me.mri)
        Me.BottomFooterPanel.Controls.Add(Me.mtq)
        Me.BottomFooterPanel.Controls.Add(Me.moe)
        Me.BottomFooterPanel.Controls.Add(Me.EstPlFromSptButton)
        Me.BottomFooterPanel.Controls.Add(Me.IsDrainedCheckBox)
        Me.BottomFooterPanel.Controls.Add(Me.SuTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.FrTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.TXTEload)
        Me.BottomFooterPanel.Controls.Add(Me.TXTEu)
        Me.BottomFooterPanel.Controls.Add(Me.TXTm)
        Me.BottomFooterPanel.Controls.Add(Me.MExponentTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.PrefTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.FTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.KurTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.KwuText)
        Me.BottomFooterPanel.Controls.Add(Me.NOcrText)
        Me.BottomFooterPanel.Controls.Add(Me.SvEffTextBox)
        Me.BottomFooterPanel.Controls.Add(Me.mub)
        Me.BottomFooterPanel.Controls.Add(Me.mud)
        Me.BottomFooterPanel.Controls.Add(Me.muc)
        Me.BottomFooterPanel.Controls.Add(Me.muf)
        Me.BottomFooterPanel.Location = New System.Drawing.Point(8, 1592)
        Me.BottomFooterPanel.Name = "BottomFooterPanel"
        Me.BottomFooterPanel.Size = New System.Drawing.Size(758, 396)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.mrh})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'LayerListBox
        '
        Me.LayerListBox.Location = New System.Drawing.Point(8, 8)
        Me.LayerListBox.Name = "LayerListBox"
        Me.LayerListBox.Size = New System.Drawing.Size(160, 100)
        '
        'ToolTipHints
        '
        '
        'InputErrors
        '
        '
        'HelpInfo
        '
        '
        'InfoLabelOne
        '
        Me.InfoLabelOne.Location = New System.Drawing.Point(174, 8)
        Me.InfoLabelOne.Name = "InfoLabelOne"
        Me.InfoLabelOne.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelOne.Text = "Info Label One"
        '
        'InfoLabelTwo
        '
        Me.InfoLabelTwo.Location = New System.Drawing.Point(320, 8)
        Me.InfoLabelTwo.Name = "InfoLabelTwo"
        Me.InfoLabelTwo.Size = New System.Drawing.Size(140, 24)
        Me.InfoLabelTwo.Text = "Info Label Two"
        '
        'DefaultValueText
        '
        Me.DefaultValueText.Location = New System.Drawing.Point(466, 8)
        Me.DefaultValueText.Name = "DefaultValueText"
        Me.DefaultValueText.Size = New System.Drawing.Size(140, 24)
        '
        'CTextBox
        '
        Me.CTextBox.Location = New System.Drawing.Point(612, 8)
        Me.CTextBox.Name = "CTextBox"
        Me.CTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'GdTextBox
        '
        Me.GdTextBox.Location = New System.Drawing.Point(8, 112)
        Me.GdTextBox.Name = "GdTextBox"
        Me.GdTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'CLabel
        '
        Me.CLabel.Location = New System.Drawing.Point(154, 112)
        Me.CLabel.Name = "CLabel"
        Me.CLabel.Size = New System.Drawing.Size(140, 24)
        Me.CLabel.Text = "C"
        '
        'GtTextBox
        '
        Me.GtTextBox.Location = New System.Drawing.Point(300, 112)
        Me.GtTextBox.Name = "GtTextBox"
        Me.GtTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabelOne
        '
        Me.FieldLabelOne.Location = New System.Drawing.Point(446, 112)
        Me.FieldLabelOne.Name = "FieldLabelOne"
        Me.FieldLabelOne.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabelOne.Text = "Field Label One"
        '
        'FieldLabelTwo
        '
        Me.FieldLabelTwo.Location = New System.Drawing.Point(592, 112)
        Me.FieldLabelTwo.Name = "FieldLabelTwo"
        Me.FieldLabelTwo.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabelTwo.Text = "Field Label Two"
        '
        'FieldLabelThree
        '
        Me.FieldLabelThree.Location = New System.Drawing.Point(8, 140)
        Me.FieldLabelThree.Name = "FieldLabelThree"
        Me.FieldLabelThree.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabelThree.Text = "Field Label Three"
        '
        'FieldLabelFour
        '
        Me.FieldLabelFour.Location = New System.Drawing.Point(154, 140)
        Me.FieldLabelFour.Name = "FieldLabelFour"
        Me.FieldLabelFour.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabelFour.Text = "Field Label Four"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(300, 140)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FieldLabelFive
        '
        Me.FieldLabelFive.Location = New System.Drawing.Point(446, 140)
        Me.FieldLabelFive.Name = "FieldLabelFive"
        Me.FieldLabelFive.Size = New System.Drawing.Size(140, 24)
        Me.FieldLabelFive.Text = "Field Label Five"
        '
        'ColorButton
        '
        Me.ColorButton.Location = New System.Drawing.Point(592, 140)
        Me.ColorButton.Name = "ColorButton"
        Me.ColorButton.Size = New System.Drawing.Size(140, 24)
        Me.ColorButton.Text = "Color"
        '
        'UseVariationCheck
        '
        Me.UseVariationCheck.Location = New System.Drawing.Point(8, 168)
        Me.UseVariationCheck.Name = "UseVariationCheck"
        Me.UseVariationCheck.Size = New System.Drawing.Size(140, 24)
        Me.UseVariationCheck.Text = "Use Variation"
        '
        'VaryLabel
        '
        Me.VaryLabel.Location = New System.Drawing.Point(154, 168)
        Me.VaryLabel.Name = "VaryLabel"
        Me.VaryLabel.Size = New System.Drawing.Size(140, 24)
        Me.VaryLabel.Text = "Vary"
        '
        'BTN_EST_EsandNSPT
        '
        Me.BTN_EST_EsandNSPT.Location = New System.Drawing.Point(300, 168)
        Me.BTN_EST_EsandNSPT.Name = "BTN_EST_EsandNSPT"
        Me.BTN_EST_EsandNSPT.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_EsandNSPT.Text = "EST Esand NSPT"
        '
        'BTN_EST_Eqc
        '
        Me.BTN_EST_Eqc.Location = New System.Drawing.Point(446, 168)
        Me.BTN_EST_Eqc.Name = "BTN_EST_Eqc"
        Me.BTN_EST_Eqc.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_Eqc.Text = "EST Eqc"
        '
        'BTN_EST_exp
        '
        Me.BTN_EST_exp.Location = New System.Drawing.Point(592, 168)
        Me.BTN_EST_exp.Name = "BTN_EST_exp"
        Me.BTN_EST_exp.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_exp.Text = "EST exp"
        '
        'BTN_EST_AlphaV
        '
        Me.BTN_EST_AlphaV.Location = New System.Drawing.Point(8, 196)
        Me.BTN_EST_AlphaV.Name = "BTN_EST_AlphaV"
        Me.BTN_EST_AlphaV.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_AlphaV.Text = "EST Alpha V"
        '
        'BTN_EST_AlphaH
        '
        Me.BTN_EST_AlphaH.Location = New System.Drawing.Point(154, 196)
        Me.BTN_EST_AlphaH.Name = "BTN_EST_AlphaH"
        Me.BTN_EST_AlphaH.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_AlphaH.Text = "EST Alpha H"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "1"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "2"
        '
        'BTN_FRestimate
        '
        Me.BTN_FRestimate.Location = New System.Drawing.Point(300, 196)
        Me.BTN_FRestimate.Name = "BTN_FRestimate"
        Me.BTN_FRestimate.Size = New System.Drawing.Size(140, 24)
        Me.BTN_FRestimate.Text = "FRestimate"
        '
        'BTN_FRcv_Estimate
        '
        Me.BTN_FRcv_Estimate.Location = New System.Drawing.Point(446, 196)
        Me.BTN_FRcv_Estimate.Name = "BTN_FRcv_Estimate"
        Me.BTN_FRcv_Estimate.Size = New System.Drawing.Size(140, 24)
        Me.BTN_FRcv_Estimate.Text = "FRcv Estimate"
        '
        'FR2528NsptlamdaXSigmav05ToolStripMenuItem
        '
        Me.FR2528NsptlamdaXSigmav05ToolStripMenuItem.Name = "FR2528NsptlamdaXSigmav05ToolStripMenuItem"
        Me.FR2528NsptlamdaXSigmav05ToolStripMenuItem.Text = "FR2528 Nsptlamda XSigmav05"
        '
        'KaEstButton
        '
        Me.KaEstButton.Location = New System.Drawing.Point(592, 196)
        Me.KaEstButton.Name = "KaEstButton"
        Me.KaEstButton.Size = New System.Drawing.Size(140, 24)
        Me.KaEstButton.Text = "Ka Est"
        '
        'N60CalcButton
        '
        Me.N60CalcButton.Location = New System.Drawing.Point(8, 224)
        Me.N60CalcButton.Name = "N60CalcButton"
        Me.N60CalcButton.Size = New System.Drawing.Size(140, 24)
        Me.N60CalcButton.Text = "N60 Calc"
        '
        'N60CalcMenuItem
        '
        Me.N60CalcMenuItem.Name = "N60CalcMenuItem"
        Me.N60CalcMenuItem.Text = "N60 Calc"
        '
        'BondFascicule62MenuItem1
        '
        Me.BondFascicule62MenuItem1.Name = "BondFascicule62MenuItem1"
        Me.BondFascicule62MenuItem1.Text = "Bond Fascicule62 1"
        '
        'BondFascicule62MenuItem2
        '
        Me.BondFascicule62MenuItem2.Name = "BondFascicule62MenuItem2"
        Me.BondFascicule62MenuItem2.Text = "Bond Fascicule62 2"
        '
        'BondFascicule62MenuItem3
        '
        Me.BondFascicule62MenuItem3.Name = "BondFascicule62MenuItem3"
        Me.BondFascicule62MenuItem3.Text = "Bond Fascicule62 3"
        '
        'BondFascicule62MenuItem4
        '
        Me.BondFascicule62MenuItem4.Name = "BondFascicule62MenuItem4"
        Me.BondFascicule62MenuItem4.Text = "Bond Fascicule62 4"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(154, 224)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(140, 24)
        Me.Button9.Text = "9"
        '
        'Button9N
        '
        Me.Button9N.Location = New System.Drawing.Point(300, 224)
        Me.Button9N.Name = "Button9N"
        Me.Button9N.Size = New System.Drawing.Size(140, 24)
        Me.Button9N.Text = "Button9 N"
        '
        'BTN_EST_EU
        '
        Me.BTN_EST_EU.Location = New System.Drawing.Point(446, 224)
        Me.BTN_EST_EU.Name = "BTN_EST_EU"
        Me.BTN_EST_EU.Size = New System.Drawing.Size(140, 24)
        Me.BTN_EST_EU.Text = "EST EU"
        '
        'SandLooseV04ToolStripMenuItem
        '
        Me.SandLooseV04ToolStripMenuItem.Name = "SandLooseV04ToolStripMenuItem"
        Me.SandLooseV04ToolStripMenuItem.Text = "Sand Loose V04"
        '
        'SandMediumToolStripMenuItem
        '
        Me.SandMediumToolStripMenuItem.Name = "SandMediumToolStripMenuItem"
        Me.SandMediumToolStripMenuItem.Text = "Sand Medium"
        '
        'SandDenseToolStripMenuItem
        '
        Me.SandDenseToolStripMenuItem.Name = "SandDenseToolStripMenuItem"
        Me.SandDenseToolStripMenuItem.Text = "Sand Dense"
        '
        'SandVeryDenseToolStripMenuItem
        '
        Me.SandVeryDenseToolStripMenuItem.Name = "SandVeryDenseToolStripMenuItem"
        Me.SandVeryDenseToolStripMenuItem.Text = "Sand Very Dense"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(592, 224)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(140, 24)
        Me.Button8.Text = "8"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 252)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 24)
        Me.Button2.Text = "2"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(154, 252)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 24)
        Me.Button1.Text = "1"
        '
        'mrh
        '
        Me.mrh.Name = "mrh"
        Me.mrh.Text = "mrh"
        '
        'mri
        '
        Me.mri.Location = New System.Drawing.Point(300, 252)
        Me.mri.Name = "mri"
        Me.mri.Size = New System.Drawing.Size(140, 24)
        Me.mri.Text = "mri"
        '
        'mtq
        '
        Me.mtq.Location = New System.Drawing.Point(446, 252)
        Me.mtq.Name = "mtq"
        Me.mtq.Size = New System.Drawing.Size(140, 24)
        Me.mtq.Text = "mtq"
        '
        'moe
        '
        Me.moe.Location = New System.Drawing.Point(592, 252)
        Me.moe.Name = "moe"
        Me.moe.Size = New System.Drawing.Size(140, 24)
        Me.moe.Text = "moe"
        '
        'PlNspt2MenuItem
        '
        Me.PlNspt2MenuItem.Name = "PlNspt2MenuItem"
        Me.PlNspt2MenuItem.Text = "Pl Nspt2"
        '
        'PlNspt3MenuItem
        '
        Me.PlNspt3MenuItem.Name = "PlNspt3MenuItem"
        Me.PlNspt3MenuItem.Text = "Pl Nspt3"
        '
        'EstPlFromSptButton
        '
        Me.EstPlFromSptButton.Location = New System.Drawing.Point(8, 280)
        Me.EstPlFromSptButton.Name = "EstPlFromSptButton"
        Me.EstPlFromSptButton.Size = New System.Drawing.Size(140, 24)
        Me.EstPlFromSptButton.Text = "Est Pl From Spt"
        '
        'IsDrainedCheckBox
        '
        Me.IsDrainedCheckBox.Location = New System.Drawing.Point(154, 280)
        Me.IsDrainedCheckBox.Name = "IsDrainedCheckBox"
        Me.IsDrainedCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.IsDrainedCheckBox.Text = "Is Drained"
        '
        'SuTextBox
        '
        Me.SuTextBox.Location = New System.Drawing.Point(300, 280)
        Me.SuTextBox.Name = "SuTextBox"
        Me.SuTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FrTextBox
        '
        Me.FrTextBox.Location = New System.Drawing.Point(446, 280)
        Me.FrTextBox.Name = "FrTextBox"
        Me.FrTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'TXTEload
        '
        Me.TXTEload.Location = New System.Drawing.Point(592, 280)
        Me.TXTEload.Name = "TXTEload"
        Me.TXTEload.Size = New System.Drawing.Size(140, 24)
        '
        'TXTEu
        '
        Me.TXTEu.Location = New System.Drawing.Point(8, 308)
        Me.TXTEu.Name = "TXTEu"
        Me.TXTEu.Size = New System.Drawing.Size(140, 24)
        '
        'TXTm
        '
        Me.TXTm.Location = New System.Drawing.Point(154, 308)
        Me.TXTm.Name = "TXTm"
        Me.TXTm.Size = New System.Drawing.Size(140, 24)
        '
        'MExponentTextBox
        '
        Me.MExponentTextBox.Location = New System.Drawing.Point(300, 308)
        Me.MExponentTextBox.Name = "MExponentTextBox"
        Me.MExponentTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrefTextBox
        '
        Me.PrefTextBox.Location = New System.Drawing.Point(446, 308)
        Me.PrefTextBox.Name = "PrefTextBox"
        Me.PrefTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'FTextBox
        '
        Me.FTextBox.Location = New System.Drawing.Point(592, 308)
        Me.FTextBox.Name = "FTextBox"
        Me.FTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'KurTextBox
        '
        Me.KurTextBox.Location = New System.Drawing.Point(8, 336)
        Me.KurTextBox.Name = "KurTextBox"
        Me.KurTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'KwuText
        '
        Me.KwuText.Location = New System.Drawing.Point(154, 336)
        Me.KwuText.Name = "KwuText"
        Me.KwuText.Size = New System.Drawing.Size(140, 24)
        '
        'NOcrText
        '
        Me.NOcrText.Location = New System.Drawing.Point(300, 336)
        Me.NOcrText.Name = "NOcrText"
        Me.NOcrText.Size = New System.Drawing.Size(140, 24)
        '
        'SvEffTextBox
        '
        Me.SvEffTextBox.Location = New System.Drawing.Point(446, 336)
        Me.SvEffTextBox.Name = "SvEffTextBox"
        Me.SvEffTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'mub
        '
        Me.mub.Location = New System.Drawing.Point(592, 336)
        Me.mub.Name = "mub"
        Me.mub.Size = New System.Drawing.Size(140, 24)
        Me.mub.Text = "mub"
        '
        'mud
        '
        Me.mud.Location = New System.Drawing.Point(8, 364)
        Me.mud.Name = "mud"
        Me.mud.Size = New System.Drawing.Size(140, 24)
        Me.mud.Text = "mud"
        '
        'muc
        '
        Me.muc.Location = New System.Drawing.Point(154, 364)
        Me.muc.Name = "muc"
        Me.muc.Size = New System.Drawing.Size(140, 24)
        Me.muc.Text = "muc"
        '
        'muf
        '
        Me.muf.Location = New System.Drawing.Point(300, 364)
        Me.muf.Name = "muf"
        Me.muf.Size = New System.Drawing.Size(140, 24)
        Me.muf.Text = "muf"
        '
        'CNTM_FRestimate
        '
        Me.CNTM_FRestimate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FR2528NsptlamdaXSigmav05ToolStripMenuItem})
        Me.CNTM_FRestimate.Name = "CNTM_FRestimate"
        '
        'CoefficientPanel
        '
        Me.CoefficientPanel.Location = New System.Drawing.Point(8, 1996)
        Me.CoefficientPanel.Name = "CoefficientPanel"
        Me.CoefficientPanel.Size = New System.Drawing.Size(120, 60)
        '
        'ContextMenuStrip138
        '
        Me.ContextMenuStrip138.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BondFascicule62MenuItem1, Me.BondFascicule62MenuItem2, Me.BondFascicule62MenuItem3, Me.BondFascicule62MenuItem4})
        Me.ContextMenuStrip138.Name = "ContextMenuStrip138"
        '
        'ContextMenuStrip139
        '
        Me.ContextMenuStrip139.Name = "ContextMenuStrip139"
        '
        'ContextMenuStrip139r
        '
        Me.ContextMenuStrip139r.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SandLooseV04ToolStripMenuItem, Me.SandMediumToolStripMenuItem, Me.SandDenseToolStripMenuItem, Me.SandVeryDenseToolStripMenuItem})
        Me.ContextMenuStrip139r.Name = "ContextMenuStrip139r"
        '
        'ContextMenuStrip142
        '
        Me.ContextMenuStrip142.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClaySoftV04MenuItem1, Me.ClaySoftV04MenuItem2, Me.ClaySoftV04MenuItem3, Me.ClaySoftV04MenuItem4, Me.ClaySoftV04MenuItem5})
        Me.ContextMenuStrip142.Name = "ContextMenuStrip142"
        '
        'ContextMenuStrip22
        '
        Me.ContextMenuStrip22.Name = "ContextMenuStrip22"
        '
        'EditSection
        '
        Me.EditSection.Controls.Add(Me.FFname)
        Me.EditSection.Controls.Add(Me.KaCvControl)
        Me.EditSection.Location = New System.Drawing.Point(8, 2064)
        Me.EditSection.Name = "EditSection"
        Me.EditSection.Size = New System.Drawing.Size(300, 60)
        Me.EditSection.Text = "Edit Section"
        '
        'ExtraContextMenu1
        '
        Me.ExtraContextMenu1.Name = "ExtraContextMenu1"
        '
        'ExtraContextMenu2
        '
        Me.ExtraContextMenu2.Name = "ExtraContextMenu2"
        '
        'ExtraContextMenu3
        '
        Me.ExtraContextMenu3.Name = "ExtraContextMenu3"
        '
        'ExtraContextMenu4
        '
        Me.ExtraContextMenu4.Name = "ExtraContextMenu4"
        '
        'ExtraContextMenu5
        '
        Me.ExtraContextMenu5.Name = "ExtraContextMenu5"
        '
        'ExtraContextMenu6
        '
        Me.ExtraContextMenu6.Name = "ExtraContextMenu6"
        '
        'FFname
        '
        Me.FFname.Location = New System.Drawing.Point(8, 20)
        Me.FFname.Name = "FFname"
        Me.FFname.Size = New System.Drawing.Size(140, 24)
        '
        'KaCvControl
        '
        Me.KaCvControl.Location = New System.Drawing.Point(154, 20)
        Me.KaCvControl.Name = "KaCvControl"
        Me.KaCvControl.Size = New System.Drawing.Size(140, 24)
        Me.KaCvControl.Text = "Ka Cv Control"
        '
        'KaKpPanel
        '
        Me.KaKpPanel.Controls.Add(Me.KoOption)
        Me.KaKpPanel.Controls.Add(Me.KpCvControl)
        Me.KaKpPanel.Controls.Add(Me.MolarityLabel)
        Me.KaKpPanel.Controls.Add(Me.OcrOption)
        Me.KaKpPanel.Location = New System.Drawing.Point(8, 2132)
        Me.KaKpPanel.Name = "KaKpPanel"
        Me.KaKpPanel.Size = New System.Drawing.Size(592, 60)
        '
        'KoOption
        '
        Me.KoOption.Location = New System.Drawing.Point(8, 8)
        Me.KoOption.Name = "KoOption"
        Me.KoOption.Size = New System.Drawing.Size(140, 24)
        Me.KoOption.Text = "Ko Option"
        '
        'KpCvControl
        '
        Me.KpCvControl.Location = New System.Drawing.Point(154, 8)
        Me.KpCvControl.Name = "KpCvControl"
        Me.KpCvControl.Size = New System.Drawing.Size(140, 24)
        Me.KpCvControl.Text = "Kp Cv Control"
        '
        'MolarityLabel
        '
        Me.MolarityLabel.Location = New System.Drawing.Point(300, 8)
        Me.MolarityLabel.Name = "MolarityLabel"
        Me.MolarityLabel.Size = New System.Drawing.Size(140, 24)
        '
        'N60Menu
        '
        Me.N60Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.N60CalcMenuItem})
        Me.N60Menu.Name = "N60Menu"
        '
        'OcrOption
        '
        Me.OcrOption.Location = New System.Drawing.Point(446, 8)
        Me.OcrOption.Name = "OcrOption"
        Me.OcrOption.Size = New System.Drawing.Size(140, 24)
        Me.OcrOption.Text = "Ocr Option"
        '
        'OcrSection
        '
        Me.OcrSection.Controls.Add(Me.ParameterSection1)
        Me.OcrSection.Location = New System.Drawing.Point(8, 2200)
        Me.OcrSection.Name = "OcrSection"
        Me.OcrSection.Size = New System.Drawing.Size(282, 284)
        Me.OcrSection.Text = "Ocr Section"
        '
        'ParameterMenu1
        '
        Me.ParameterMenu1.Name = "ParameterMenu1"
        '
        'ParameterMenu2
        '
        Me.ParameterMenu2.Name = "ParameterMenu2"
        '
        'ParameterMenu3
        '
        Me.ParameterMenu3.Name = "ParameterMenu3"
        '
        'ParameterMenu4
        '
        Me.ParameterMenu4.Name = "ParameterMenu4"
        '
        'ParameterMenu5
        '
        Me.ParameterMenu5.Name = "ParameterMenu5"
        '
        'ParameterMenu6
        '
        Me.ParameterMenu6.Name = "ParameterMenu6"
        '
        'ParameterSection1
        '
        Me.ParameterSection1.Controls.Add(Me.ParameterSection2)
        Me.ParameterSection1.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection1.Name = "ParameterSection1"
        Me.ParameterSection1.Size = New System.Drawing.Size(266, 256)
        Me.ParameterSection1.Text = "Parameter Section1"
        '
        'ParameterSection2
        '
        Me.ParameterSection2.Controls.Add(Me.ParameterSection3)
        Me.ParameterSection2.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection2.Name = "ParameterSection2"
        Me.ParameterSection2.Size = New System.Drawing.Size(250, 228)
        Me.ParameterSection2.Text = "Parameter Section2"
        '
        'ParameterSection3
        '
        Me.ParameterSection3.Controls.Add(Me.ParameterSection4)
        Me.ParameterSection3.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection3.Name = "ParameterSection3"
        Me.ParameterSection3.Size = New System.Drawing.Size(234, 200)
        Me.ParameterSection3.Text = "Parameter Section3"
        '
        'ParameterSection4
        '
        Me.ParameterSection4.Controls.Add(Me.ParameterSection5)
        Me.ParameterSection4.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection4.Name = "ParameterSection4"
        Me.ParameterSection4.Size = New System.Drawing.Size(218, 172)
        Me.ParameterSection4.Text = "Parameter Section4"
        '
        'ParameterSection5
        '
        Me.ParameterSection5.Controls.Add(Me.ParameterSection6)
        Me.ParameterSection5.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection5.Name = "ParameterSection5"
        Me.ParameterSection5.Size = New System.Drawing.Size(202, 144)
        Me.ParameterSection5.Text = "Parameter Section5"
        '
        'ParameterSection6
        '
        Me.ParameterSection6.Controls.Add(Me.ParameterSection7)
        Me.ParameterSection6.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection6.Name = "ParameterSection6"
        Me.ParameterSection6.Size = New System.Drawing.Size(186, 116)
        Me.ParameterSection6.Text = "Parameter Section6"
        '
        'ParameterSection7
        '
        Me.ParameterSection7.Controls.Add(Me.PermeabilityGroup)
        Me.ParameterSection7.Location = New System.Drawing.Point(8, 20)
        Me.ParameterSection7.Name = "ParameterSection7"
        Me.ParameterSection7.Size = New System.Drawing.Size(170, 88)
        Me.ParameterSection7.Text = "Parameter Section7"
        '
        'PermeabilityGroup
        '
        Me.PermeabilityGroup.Controls.Add(Me.PileLengthTextBox)
        Me.PermeabilityGroup.Location = New System.Drawing.Point(8, 20)
        Me.PermeabilityGroup.Name = "PermeabilityGroup"
        Me.PermeabilityGroup.Size = New System.Drawing.Size(154, 60)
        Me.PermeabilityGroup.Text = "Permeability"
        '
        'PileLengthTextBox
        '
        Me.PileLengthTextBox.Location = New System.Drawing.Point(8, 20)
        Me.PileLengthTextBox.Name = "PileLengthTextBox"
        Me.PileLengthTextBox.Size = New System.Drawing.Size(140, 24)
        '
        'PlEstimateMenu
        '
        Me.PlEstimateMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlNsptMenuItem, Me.PlNspt2MenuItem, Me.PlNspt3MenuItem})
        Me.PlEstimateMenu.Name = "PlEstimateMenu"
        '
        'PlGroup
        '
        Me.PlGroup.Controls.Add(Me.PressureControl)
        Me.PlGroup.Location = New System.Drawing.Point(8, 2492)
        Me.PlGroup.Name = "PlGroup"
        Me.PlGroup.Size = New System.Drawing.Size(154, 60)
        Me.PlGroup.Text = "Pl"
        '
        'PressureControl
        '
        Me.PressureControl.Location = New System.Drawing.Point(8, 20)
        Me.PressureControl.Name = "PressureControl"
        Me.PressureControl.Size = New System.Drawing.Size(140, 24)
        Me.PressureControl.Text = "Pressure Control"
        '
        'SptGroup
        '
        Me.SptGroup.Controls.Add(Me.StiffnessSection)
        Me.SptGroup.Location = New System.Drawing.Point(8, 2560)
        Me.SptGroup.Name = "SptGroup"
        Me.SptGroup.Size = New System.Drawing.Size(316, 88)
        Me.SptGroup.Text = "Spt"
        '
        'StiffnessSection
        '
        Me.StiffnessSection.Controls.Add(Me.StrainOption)
        Me.StiffnessSection.Controls.Add(Me.StressUnitLabel)
        Me.StiffnessSection.Location = New System.Drawing.Point(8, 20)
        Me.StiffnessSection.Name = "StiffnessSection"
        Me.StiffnessSection.Size = New System.Drawing.Size(300, 60)
        Me.StiffnessSection.Text = "Stiffness Section"
        '
        'StrainOption
        '
        Me.StrainOption.Location = New System.Drawing.Point(8, 20)
        Me.StrainOption.Name = "StrainOption"
        Me.StrainOption.Size = New System.Drawing.Size(140, 24)
        Me.StrainOption.Text = "Strain Option"
        '
        'StressUnitLabel
        '
        Me.StressUnitLabel.Location = New System.Drawing.Point(154, 20)
        Me.StressUnitLabel.Name = "StressUnitLabel"
        Me.StressUnitLabel.Size = New System.Drawing.Size(140, 24)
        '
        'TBP_SandN
        '
        Me.TBP_SandN.Controls.Add(Me.ValueUnitLabel)
        Me.TBP_SandN.Location = New System.Drawing.Point(4, 22)
        Me.TBP_SandN.Name = "TBP_SandN"
        Me.TBP_SandN.Size = New System.Drawing.Size(154, 60)
        Me.TBP_SandN.AutoScroll = True
        Me.TBP_SandN.Text = "TBP Sand N"
        '
        'ValueUnitLabel
        '
        Me.ValueUnitLabel.Location = New System.Drawing.Point(8, 8)
        Me.ValueUnitLabel.Name = "ValueUnitLabel"
        Me.ValueUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilTypeComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6"})
        Me.FrTrackBar.Maximum = 100000
        CType(Me.NsptTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DepthTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SuTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FrTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'SoilData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.PercentGravelCaption)
        Me.Controls.Add(Me.PercentSandCaption)
        Me.Controls.Add(Me.PercentGravelTextBox)
        Me.Controls.Add(Me.PercentGravelUnit)
        Me.Controls.Add(Me.ExactRockTypeComboBox)
        Me.Controls.Add(Me.ExactRockTypeCaption)
        Me.Controls.Add(Me.RecTextBox)
        Me.Controls.Add(Me.RecCaption)
        Me.Controls.Add(Me.McCaption)
        Me.Controls.Add(Me.McTextBox)
        Me.Controls.Add(Me.McUnit)
        Me.Controls.Add(Me.SoilTypeCaption)
        Me.Controls.Add(Me.SoilClassComboBox)
        Me.Controls.Add(Me.SoilTypeComboBox)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.ClassificationGroup)
        Me.Controls.Add(Me.SoilTabs)
        Me.Name = "SoilData"
        Me.TBP_SandN.ResumeLayout(False)
        Me.StiffnessSection.ResumeLayout(False)
        Me.SptGroup.ResumeLayout(False)
        Me.PlGroup.ResumeLayout(False)
        Me.PermeabilityGroup.ResumeLayout(False)
        Me.ParameterSection7.ResumeLayout(False)
        Me.ParameterSection6.ResumeLayout(False)
        Me.ParameterSection5.ResumeLayout(False)
        Me.ParameterSection4.ResumeLayout(False)
        Me.ParameterSection3.ResumeLayout(False)
        Me.ParameterSection2.ResumeLayout(False)
        Me.ParameterSection1.ResumeLayout(False)
        Me.OcrSection.ResumeLayout(False)
        Me.KaKpPanel.ResumeLayout(False)
        Me.EditSection.ResumeLayout(False)
        Me.BottomFooterPanel.ResumeLayout(False)
        Me.SoilGroupBox.ResumeLayout(False)
        Me.StrainSofteningGroupBox.ResumeLayout(False)
        Me.RatioPanel.ResumeLayout(False)
        Me.WellGradedGroupBox.ResumeLayout(False)
        Me.BearingPanel.ResumeLayout(False)
        Me.BearingGroupBox.ResumeLayout(False)
        Me.JointsGroupBox.ResumeLayout(False)
        Me.ContentPanel2.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.RadioGroupFour.ResumeLayout(False)
        Me.RadioGroupThree.ResumeLayout(False)
        Me.RadioGroupTwo.ResumeLayout(False)
        Me.RadioGroupOne.ResumeLayout(False)
        Me.MaterialGroup.ResumeLayout(False)
        Me.ModelGroup.ResumeLayout(False)
        Me.SecondTab.ResumeLayout(False)
        Me.LimitsGroup.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.ResultsGroup.ResumeLayout(False)
        Me.RightPanel.ResumeLayout(False)
        Me.FirstTab.ResumeLayout(False)
        Me.LimitGroup.ResumeLayout(False)
        Me.D10Group.ResumeLayout(False)
        Me.DataTabPage.ResumeLayout(False)
        Me.NailsGroup.ResumeLayout(False)
        Me.ClayGroup.ResumeLayout(False)
        Me.DescribeGroup.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.BoundaryGroup.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.AtmSection.ResumeLayout(False)
        Me.EurSection.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.KpGroup.ResumeLayout(False)
        Me.KoNcGroup.ResumeLayout(False)
        Me.CoreGroup.ResumeLayout(False)
        Me.DrainageGroup.ResumeLayout(False)
        Me.EstimateSection.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.ButtonSectionA.ResumeLayout(False)
        Me.CalibrationGroup.ResumeLayout(False)
        Me.ConditionGroup.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPageFour.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.BondTabPage.ResumeLayout(False)
        Me.OptionsTabPage.ResumeLayout(False)
        Me.FirstTabPage.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.SampleGroup.ResumeLayout(False)
        Me.ClassificationTab.ResumeLayout(False)
        Me.SoilTabs.ResumeLayout(False)
        Me.ClassificationGroup.ResumeLayout(False)
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
