Partial Class FRM_UserLoadComb

    Friend WithEvents TXT_Flood_and_Tsunami_FSMINCoastal As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Flood_and_Tsunami_FSMaxCoastal As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Flood_and_Tsunami_FSMaxInLand As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Flood_and_Tsunami_FSMinInLand As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ElegantPanel = New Elegant.Ui.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.GeneralLabel1 = New System.Windows.Forms.Label()
        Me.GeneralTextBox1 = New System.Windows.Forms.TextBox()
        Me.GeneralLabel2 = New System.Windows.Forms.Label()
        Me.GeneralTextBox2 = New System.Windows.Forms.TextBox()
        Me.GeneralLabel3 = New System.Windows.Forms.Label()
        Me.GeneralTextBox3 = New System.Windows.Forms.TextBox()
        Me.GeneralLabel4 = New System.Windows.Forms.Label()
        Me.GeneralTextBox4 = New System.Windows.Forms.TextBox()
        Me.GeneralLabel5 = New System.Windows.Forms.Label()
        Me.GeneralTextBox5 = New System.Windows.Forms.TextBox()
        Me.SecondTab = New System.Windows.Forms.TabPage()
        Me.SecondLabel1 = New System.Windows.Forms.Label()
        Me.SecondTextBox1 = New System.Windows.Forms.TextBox()
        Me.SecondLabel2 = New System.Windows.Forms.Label()
        Me.SecondTextBox2 = New System.Windows.Forms.TextBox()
        Me.SecondLabel3 = New System.Windows.Forms.Label()
        Me.SecondTextBox3 = New System.Windows.Forms.TextBox()
        Me.SecondLabel4 = New System.Windows.Forms.Label()
        Me.SecondTextBox4 = New System.Windows.Forms.TextBox()
        Me.SecondLabel5 = New System.Windows.Forms.Label()
        Me.SecondTextBox5 = New System.Windows.Forms.TextBox()
        Me.SecondLabel6 = New System.Windows.Forms.Label()
        Me.SecondTextBox6 = New System.Windows.Forms.TextBox()
        Me.SecondLabel7 = New System.Windows.Forms.Label()
        Me.SecondTextBox7 = New System.Windows.Forms.TextBox()
        Me.SecondLabel8 = New System.Windows.Forms.Label()
        Me.SecondTextBox8 = New System.Windows.Forms.TextBox()
        Me.SecondLabel9 = New System.Windows.Forms.Label()
        Me.SecondTextBox9 = New System.Windows.Forms.TextBox()
        Me.SecondPanel = New System.Windows.Forms.Panel()
        Me.UseWallFsCheckBox = New System.Windows.Forms.CheckBox()
        Me.WallLabel1 = New System.Windows.Forms.Label()
        Me.WallTextBox1 = New System.Windows.Forms.TextBox()
        Me.WallLabel2 = New System.Windows.Forms.Label()
        Me.WallTextBox2 = New System.Windows.Forms.TextBox()
        Me.WallCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseGlobalMultLemCheckBox = New System.Windows.Forms.CheckBox()
        Me.GlobalCheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GlobalCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.GlobalLabel = New System.Windows.Forms.Label()
        Me.GlobalComboBox = New System.Windows.Forms.ComboBox()
        Me.CustomPanel = New System.Windows.Forms.Panel()
        Me.CustomLabel1 = New System.Windows.Forms.Label()
        Me.CustomTextBox1 = New System.Windows.Forms.TextBox()
        Me.UseCustomFsDriveActiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.RestPanel = New System.Windows.Forms.Panel()
        Me.RestLabel1 = New System.Windows.Forms.Label()
        Me.RestTextBox1 = New System.Windows.Forms.TextBox()
        Me.DriveAtRestCheckBox = New System.Windows.Forms.CheckBox()
        Me.RestCheckBox = New System.Windows.Forms.CheckBox()
        Me.RestLabel2 = New System.Windows.Forms.Label()
        Me.RestTextBox2 = New System.Windows.Forms.TextBox()
        Me.RestLabel3 = New System.Windows.Forms.Label()
        Me.RestTextBox3 = New System.Windows.Forms.TextBox()
        Me.RestLabel4 = New System.Windows.Forms.Label()
        Me.RestTextBox4 = New System.Windows.Forms.TextBox()
        Me.RestLabel5 = New System.Windows.Forms.Label()
        Me.RestLabel6 = New System.Windows.Forms.Label()
        Me.RestTextBox5 = New System.Windows.Forms.TextBox()
        Me.RestLabel7 = New System.Windows.Forms.Label()
        Me.RestTextBox6 = New System.Windows.Forms.TextBox()
        Me.RestLabel8 = New System.Windows.Forms.Label()
        Me.RestTextBox7 = New System.Windows.Forms.TextBox()
        Me.ExtraTab1 = New System.Windows.Forms.TabPage()
        Me.ExtraTab2 = New System.Windows.Forms.TabPage()
        Me.ExtraTab3 = New System.Windows.Forms.TabPage()
        Me.ExtraTab4 = New System.Windows.Forms.TabPage()
        Me.ExtraTab5 = New System.Windows.Forms.TabPage()
        Me.ExtraTab6 = New System.Windows.Forms.TabPage()
        Me.PanelGroup1 = New System.Windows.Forms.Panel()
        Me.UseFsStrSoinNailFacing = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOption1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBoxOption2 = New System.Windows.Forms.CheckBox()
        Me.UseSlopeFactorForTiebackShear = New System.Windows.Forms.CheckBox()
        Me.PanelGroup2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.HasFsSlopeRequirements = New System.Windows.Forms.CheckBox()
        Me.PanelGroup3 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.HasFsRecommendations = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.PanelGroup4 = New System.Windows.Forms.Panel()
        Me.PanelGroup5 = New System.Windows.Forms.Panel()
        Me.FsToe = New System.Windows.Forms.CheckBox()
        Me.PanelGroup6 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.PanelGroup7 = New System.Windows.Forms.Panel()
        Me.FsToeLength = New System.Windows.Forms.CheckBox()
        Me.PanelGroup8 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.PanelGroup9 = New System.Windows.Forms.Panel()
        Me.FsToeRotation = New System.Windows.Forms.CheckBox()
        Me.PanelGroup10 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.PanelGroup11 = New System.Windows.Forms.Panel()
        Me.FsToePassive = New System.Windows.Forms.CheckBox()
        Me.PanelGroup12 = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.PanelGroup13 = New System.Windows.Forms.Panel()
        Me.FsToeCantilever = New System.Windows.Forms.CheckBox()
        Me.PanelGroup14 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.PanelGroup15 = New System.Windows.Forms.Panel()
        Me.FsToeCantileverL = New System.Windows.Forms.CheckBox()
        Me.PanelGroup16 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.PanelGroup17 = New System.Windows.Forms.Panel()
        Me.FsToeCircular = New System.Windows.Forms.CheckBox()
        Me.PanelGroup18 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.PanelGroup19 = New System.Windows.Forms.Panel()
        Me.FsBasal = New System.Windows.Forms.CheckBox()
        Me.BasalPrandtlPanel = New System.Windows.Forms.Panel()
        Me.BasalPrandtlLabel = New System.Windows.Forms.Label()
        Me.BasalPrandtlValueBox = New System.Windows.Forms.TextBox()
        Me.BasalPrandtlDetailPanel = New System.Windows.Forms.Panel()
        Me.BasalPrandtlCheckBox = New System.Windows.Forms.CheckBox()
        Me.PrandtlCNPanel = New System.Windows.Forms.Panel()
        Me.PrandtlCNLabel = New System.Windows.Forms.Label()
        Me.PrandtlCNValueBox = New System.Windows.Forms.TextBox()
        Me.PrandtlCNDetailPanel = New System.Windows.Forms.Panel()
        Me.PrandtlCNCheckBox = New System.Windows.Forms.CheckBox()
        Me.CircularPanel = New System.Windows.Forms.Panel()
        Me.CircularLabel = New System.Windows.Forms.Label()
        Me.CircularValueBox = New System.Windows.Forms.TextBox()
        Me.CircularDetailPanel = New System.Windows.Forms.Panel()
        Me.CircularCheckBox = New System.Windows.Forms.CheckBox()
        Me.CircularOptionPanel = New System.Windows.Forms.Panel()
        Me.CircularOptionLabel = New System.Windows.Forms.Label()
        Me.CircularOptionValueBox = New System.Windows.Forms.TextBox()
        Me.CircularOptionsPanel = New System.Windows.Forms.Panel()
        Me.CircularOptionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GravityPanel = New System.Windows.Forms.Panel()
        Me.GravityLabel = New System.Windows.Forms.Label()
        Me.GravityValueBox = New System.Windows.Forms.TextBox()
        Me.GravityCheckBox = New System.Windows.Forms.CheckBox()
        Me.GravityUnitLabel = New System.Windows.Forms.Label()
        Me.GravityUnitValueBox = New System.Windows.Forms.TextBox()
        Me.GravityFactorLabel = New System.Windows.Forms.Label()
        Me.GravityFactorValueBox = New System.Windows.Forms.TextBox()
        Me.GravityRatioLabel = New System.Windows.Forms.Label()
        Me.GravityRatioValueBox = New System.Windows.Forms.TextBox()
        Me.GravityWallPanel = New System.Windows.Forms.Panel()
        Me.UseCustomGravityWallFactorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GravityWallLabel = New System.Windows.Forms.Label()
        Me.GravityWallValueBox = New System.Windows.Forms.TextBox()
        Me.GravityWallUnitLabel = New System.Windows.Forms.Label()
        Me.GravityWallUnitValueBox = New System.Windows.Forms.TextBox()
        Me.NailLabel = New System.Windows.Forms.Label()
        Me.NailValueBox = New System.Windows.Forms.TextBox()
        Me.NailFactorLabel = New System.Windows.Forms.Label()
        Me.NailFactorValueBox = New System.Windows.Forms.TextBox()
        Me.UseFSSTRNailsCheckBox = New System.Windows.Forms.CheckBox()
        Me.NailPanel = New System.Windows.Forms.Panel()
        Me.NailDetailLabel = New System.Windows.Forms.Label()
        Me.NailDetailValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfPanel = New System.Windows.Forms.Panel()
        Me.UseSoilReinfFSCheckBox = New System.Windows.Forms.CheckBox()
        Me.SoilReinfLabel = New System.Windows.Forms.Label()
        Me.SoilReinfValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfFactorLabel = New System.Windows.Forms.Label()
        Me.SoilReinfFactorValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfUnitLabel = New System.Windows.Forms.Label()
        Me.SoilReinfUnitValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfRatioLabel = New System.Windows.Forms.Label()
        Me.SoilReinfRatioValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfLoadLabel = New System.Windows.Forms.Label()
        Me.SoilReinfLoadValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfCapacityLabel = New System.Windows.Forms.Label()
        Me.SoilReinfCapacityValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfGeoPanel = New System.Windows.Forms.Panel()
        Me.UseSoilReinfFSGeoCheckBox = New System.Windows.Forms.CheckBox()
        Me.SoilReinfGeoLabel = New System.Windows.Forms.Label()
        Me.SoilReinfGeoValueBox = New System.Windows.Forms.TextBox()
        Me.SoilReinfGeoFactorLabel = New System.Windows.Forms.Label()
        Me.SoilReinfGeoFactorValueBox = New System.Windows.Forms.TextBox()
        Me.AASHTOOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseExtendedAASHTODefinitionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExtendedAashtoGrid = New System.Windows.Forms.DataGridView()
        Me.LoadCombFirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadCombSecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadCombThirdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExtendedBs6349Grid = New System.Windows.Forms.DataGridView()
        Me.LoadCombSecondGridFirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadCombSecondGridSecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasExtendedBs6349Check = New System.Windows.Forms.CheckBox()
        Me.LoadCombGrid = New System.Windows.Forms.DataGridView()
        Me.ColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFour = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelOne = New System.Windows.Forms.Label()
        Me.TextBoxOne = New System.Windows.Forms.TextBox()
        Me.TextBoxTwo = New System.Windows.Forms.TextBox()
        Me.PanelOne = New System.Windows.Forms.Panel()
        Me.TextBoxThree = New System.Windows.Forms.TextBox()
        Me.LabelTwo = New System.Windows.Forms.Label()
        Me.TextBoxFour = New System.Windows.Forms.TextBox()
        Me.LabelThree = New System.Windows.Forms.Label()
        Me.TextBoxFive = New System.Windows.Forms.TextBox()
        Me.CheckBoxOne = New System.Windows.Forms.CheckBox()
        Me.TabPageOne = New System.Windows.Forms.TabPage()
        Me.PanelTwo = New System.Windows.Forms.Panel()
        Me.LabelFour = New System.Windows.Forms.Label()
        Me.TextBoxSix = New System.Windows.Forms.TextBox()
        Me.HasAdditionalPhiCheck = New System.Windows.Forms.CheckBox()
        Me.LabelFive = New System.Windows.Forms.Label()
        Me.TextBoxSeven = New System.Windows.Forms.TextBox()
        Me.GroupBoxOne = New System.Windows.Forms.GroupBox()
        Me.GroupBoxTwo = New System.Windows.Forms.GroupBox()
        Me.PanelThree = New System.Windows.Forms.Panel()
        Me.PileRList = New System.Windows.Forms.ListBox()
        Me.PileRDeleteButton = New Elegant.Ui.Button()
        Me.PileRAddButton = New Elegant.Ui.Button()
        Me.GroupBoxThree = New System.Windows.Forms.GroupBox()
        Me.LabelSix = New System.Windows.Forms.Label()
        Me.PileTypeCombo = New System.Windows.Forms.ComboBox()
        Me.PanelFour = New System.Windows.Forms.Panel()
        Me.PileRGrid = New System.Windows.Forms.DataGridView()
        Me.PileRColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileRColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileRColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileRColumnFour = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileRColumnFive = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddNewPileRButton = New Elegant.Ui.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.PanelFive = New System.Windows.Forms.Panel()
        Me.GroupBoxFour = New System.Windows.Forms.GroupBox()
        Me.GroupBoxFive = New System.Windows.Forms.GroupBox()
        Me.PanelSix = New System.Windows.Forms.Panel()
        Me.AashtoPileList = New System.Windows.Forms.ListBox()
        Me.PileAashtoDeleteButton = New Elegant.Ui.Button()
        Me.PileAashtoAddButton = New Elegant.Ui.Button()
        Me.AashtoDetailsGroup = New System.Windows.Forms.GroupBox()
        Me.AashtoSetGrid = New System.Windows.Forms.DataGridView()
        Me.SaveButton = New Elegant.Ui.Button()
        Me.PanelSeven = New System.Windows.Forms.Panel()
        Me.AashtoTypeCombo = New System.Windows.Forms.ComboBox()
        Me.LabelSeven = New System.Windows.Forms.Label()
        Me.PileAashtoColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileAashtoColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileAashtoColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileAashtoColumnFour = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PileAashtoColumnFive = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AashtoSetPileDefaultButton = New Elegant.Ui.Button()
        Me.HasAccidentalEc7Check = New System.Windows.Forms.CheckBox()
        Me.AccidentalEc7Panel = New System.Windows.Forms.Panel()
        Me.TextBoxEight = New System.Windows.Forms.TextBox()
        Me.TextBoxNine = New System.Windows.Forms.TextBox()
        Me.FloodFactorsPanel = New System.Windows.Forms.Panel()
        Me.FloodFactorsCheck = New System.Windows.Forms.CheckBox()
        Me.FloodTextBox1 = New System.Windows.Forms.TextBox()
        Me.FloodLabel1 = New System.Windows.Forms.Label()
        Me.FloodTextBox2 = New System.Windows.Forms.TextBox()
        Me.FloodLabel2 = New System.Windows.Forms.Label()
        Me.FloodLabel3 = New System.Windows.Forms.Label()
        Me.FloodTextBox3 = New System.Windows.Forms.TextBox()
        Me.FloodLabel4 = New System.Windows.Forms.Label()
        Me.FloodTextBox4 = New System.Windows.Forms.TextBox()
        Me.As1170Tab = New System.Windows.Forms.TabPage()
        Me.As1170Panel = New System.Windows.Forms.Panel()
        Me.HasAs1170Check = New System.Windows.Forms.CheckBox()
        Me.As1170Group = New System.Windows.Forms.GroupBox()
        Me.As1170HeaderLabel = New System.Windows.Forms.Label()
        Me.FloorsDistributedMinBox = New System.Windows.Forms.TextBox()
        Me.FloorsDistributedLabel = New System.Windows.Forms.Label()
        Me.FloorsDistributedMaxBox = New System.Windows.Forms.TextBox()
        Me.FloorsStorageOtherMinBox = New System.Windows.Forms.TextBox()
        Me.FloorsStorageOtherLabel = New System.Windows.Forms.Label()
        Me.FloorsStorageOtherMaxBox = New System.Windows.Forms.TextBox()
        Me.RoofsUsedFloorActMinBox = New System.Windows.Forms.TextBox()
        Me.RoofsUsedFloorActLabel = New System.Windows.Forms.Label()
        Me.RoofsUsedFloorActMaxBox = New System.Windows.Forms.TextBox()
        Me.RoofsOtherMinBox = New System.Windows.Forms.TextBox()
        Me.RoofsOtherLabel = New System.Windows.Forms.Label()
        Me.RoofsOtherMaxBox = New System.Windows.Forms.TextBox()
        Me.FloorsConcentratedMinBox = New System.Windows.Forms.TextBox()
        Me.FloorsConcentratedLabel = New System.Windows.Forms.Label()
        Me.FloorsConcentratedMaxBox = New System.Windows.Forms.TextBox()
        Me.FloorsDomesticMinBox = New System.Windows.Forms.TextBox()
        Me.FloorsDomesticLabel = New System.Windows.Forms.Label()
        Me.FloorsDomesticMaxBox = New System.Windows.Forms.TextBox()
        Me.BalustradesMinBox = New System.Windows.Forms.TextBox()
        Me.BalustradesLabel = New System.Windows.Forms.Label()
        Me.BalustradesMaxBox = New System.Windows.Forms.TextBox()
        Me.RoofsConcentratedOtherMinBox = New System.Windows.Forms.TextBox()
        Me.RoofsConcentratedOtherLabel = New System.Windows.Forms.Label()
        Me.RoofsConcentratedOtherMaxBox = New System.Windows.Forms.TextBox()
        Me.RoofsConcentratedUsedFloorActMinBox = New System.Windows.Forms.TextBox()
        Me.RoofsConcentratedUsedFloorActLabel = New System.Windows.Forms.Label()
        Me.RoofsConcentratedUsedFloorActMaxBox = New System.Windows.Forms.TextBox()
        Me.MachineTareMinBox = New System.Windows.Forms.TextBox()
        Me.MachineTareLabel = New System.Windows.Forms.Label()
        Me.MachineTareMaxBox = New System.Windows.Forms.TextBox()
        Me.FactorIMinBox = New System.Windows.Forms.TextBox()
        Me.FactorILabel = New System.Windows.Forms.Label()
        Me.FactorIMaxBox = New System.Windows.Forms.TextBox()
        Me.FactorHMinBox = New System.Windows.Forms.TextBox()
        Me.FactorHLabel = New System.Windows.Forms.Label()
        Me.FactorHMaxBox = New System.Windows.Forms.TextBox()
        Me.FactorJMinBox = New System.Windows.Forms.TextBox()
        Me.FactorJLabel = New System.Windows.Forms.Label()
        Me.FactorJMaxBox = New System.Windows.Forms.TextBox()
        Me.FactorKMinBox = New System.Windows.Forms.TextBox()
        Me.FactorKLabel = New System.Windows.Forms.Label()
        Me.FactorKMaxBox = New System.Windows.Forms.TextBox()
        Me.FactorLMinBox = New System.Windows.Forms.TextBox()
        Me.FactorLLabel = New System.Windows.Forms.Label()
        Me.FactorLMaxBox = New System.Windows.Forms.TextBox()
        Me.TextBox73 = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.TextBox74 = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.TextBox75 = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.TextBox76 = New System.Windows.Forms.TextBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.TXT_Flood_and_Tsunami_FSMINCoastal = New System.Windows.Forms.TextBox()
        Me.TXT_Flood_and_Tsunami_FSMaxCoastal = New System.Windows.Forms.TextBox()
        Me.TXT_Flood_and_Tsunami_FSMaxInLand = New System.Windows.Forms.TextBox()
        Me.TXT_Flood_and_Tsunami_FSMinInLand = New System.Windows.Forms.TextBox()
        Me.MainPanel.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GeneralTab.SuspendLayout()
        Me.SecondTab.SuspendLayout()
        Me.SecondPanel.SuspendLayout()
        Me.CustomPanel.SuspendLayout()
        Me.RestPanel.SuspendLayout()
        Me.ExtraTab6.SuspendLayout()
        Me.PanelGroup1.SuspendLayout()
        Me.PanelGroup2.SuspendLayout()
        Me.PanelGroup3.SuspendLayout()
        Me.PanelGroup5.SuspendLayout()
        Me.PanelGroup6.SuspendLayout()
        Me.PanelGroup7.SuspendLayout()
        Me.PanelGroup8.SuspendLayout()
        Me.PanelGroup9.SuspendLayout()
        Me.PanelGroup10.SuspendLayout()
        Me.PanelGroup11.SuspendLayout()
        Me.PanelGroup12.SuspendLayout()
        Me.PanelGroup13.SuspendLayout()
        Me.PanelGroup14.SuspendLayout()
        Me.PanelGroup15.SuspendLayout()
        Me.PanelGroup16.SuspendLayout()
        Me.PanelGroup17.SuspendLayout()
        Me.PanelGroup18.SuspendLayout()
        Me.PanelGroup19.SuspendLayout()
        Me.BasalPrandtlPanel.SuspendLayout()
        Me.BasalPrandtlDetailPanel.SuspendLayout()
        Me.PrandtlCNPanel.SuspendLayout()
        Me.PrandtlCNDetailPanel.SuspendLayout()
        Me.CircularPanel.SuspendLayout()
        Me.CircularDetailPanel.SuspendLayout()
        Me.CircularOptionPanel.SuspendLayout()
        Me.CircularOptionsPanel.SuspendLayout()
        Me.GravityPanel.SuspendLayout()
        Me.GravityWallPanel.SuspendLayout()
        Me.NailPanel.SuspendLayout()
        Me.SoilReinfPanel.SuspendLayout()
        Me.SoilReinfGeoPanel.SuspendLayout()
        Me.PanelOne.SuspendLayout()
        Me.TabPageOne.SuspendLayout()
        Me.PanelTwo.SuspendLayout()
        Me.GroupBoxOne.SuspendLayout()
        Me.GroupBoxTwo.SuspendLayout()
        Me.PanelThree.SuspendLayout()
        Me.GroupBoxThree.SuspendLayout()
        Me.PanelFour.SuspendLayout()
        Me.GroupBoxFour.SuspendLayout()
        Me.GroupBoxFive.SuspendLayout()
        Me.PanelSix.SuspendLayout()
        Me.AashtoDetailsGroup.SuspendLayout()
        Me.PanelSeven.SuspendLayout()
        Me.AccidentalEc7Panel.SuspendLayout()
        Me.FloodFactorsPanel.SuspendLayout()
        Me.As1170Tab.SuspendLayout()
        Me.As1170Panel.SuspendLayout()
        Me.As1170Group.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.Panel46.SuspendLayout()
        CType(Me.ExtendedAashtoGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExtendedBs6349Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LoadCombGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PileRGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AashtoSetGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ElegantPanel
        '
        Me.ElegantPanel.Location = New System.Drawing.Point(8, 8)
        Me.ElegantPanel.Name = "ElegantPanel"
        Me.ElegantPanel.Size = New System.Drawing.Size(120, 60)
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.OkButton)
        Me.MainPanel.Controls.Add(Me.CancelButton)
        Me.MainPanel.Location = New System.Drawing.Point(8, 76)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(300, 60)
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(8, 8)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(140, 24)
        Me.OkButton.Text = "Ok"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(154, 8)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(140, 24)
        Me.CancelButton.Text = "Cancel"
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Location = New System.Drawing.Point(8, 144)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(120, 60)
        Me.OptionsGroup.Text = "Options"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GeneralTab)
        Me.MainTabs.Controls.Add(Me.SecondTab)
        Me.MainTabs.Controls.Add(Me.ExtraTab1)
        Me.MainTabs.Controls.Add(Me.ExtraTab2)
        Me.MainTabs.Controls.Add(Me.ExtraTab3)
        Me.MainTabs.Controls.Add(Me.ExtraTab4)
        Me.MainTabs.Controls.Add(Me.ExtraTab5)
        Me.MainTabs.Controls.Add(Me.ExtraTab6)
        Me.MainTabs.Controls.Add(Me.TabPageOne)
        Me.MainTabs.Controls.Add(Me.As1170Tab)
        Me.MainTabs.Controls.Add(Me.TabPage10)
        Me.MainTabs.Location = New System.Drawing.Point(8, 212)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.Size = New System.Drawing.Size(762, 2914)
        '
        'GeneralTab
        '
        Me.GeneralTab.Controls.Add(Me.GeneralLabel1)
        Me.GeneralTab.Controls.Add(Me.GeneralTextBox1)
        Me.GeneralTab.Controls.Add(Me.GeneralLabel2)
        Me.GeneralTab.Controls.Add(Me.GeneralTextBox2)
        Me.GeneralTab.Controls.Add(Me.GeneralLabel3)
        Me.GeneralTab.Controls.Add(Me.GeneralTextBox3)
        Me.GeneralTab.Controls.Add(Me.GeneralLabel4)
        Me.GeneralTab.Controls.Add(Me.GeneralTextBox4)
        Me.GeneralTab.Controls.Add(Me.GeneralLabel5)
        Me.GeneralTab.Controls.Add(Me.GeneralTextBox5)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = "GeneralTab"
        Me.GeneralTab.Size = New System.Drawing.Size(738, 68)
        Me.GeneralTab.AutoScroll = True
        Me.GeneralTab.Text = "General"
        '
        'GeneralLabel1
        '
        Me.GeneralLabel1.Location = New System.Drawing.Point(8, 8)
        Me.GeneralLabel1.Name = "GeneralLabel1"
        Me.GeneralLabel1.Size = New System.Drawing.Size(140, 24)
        Me.GeneralLabel1.Text = "General 1"
        '
        'GeneralTextBox1
        '
        Me.GeneralTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.GeneralTextBox1.Name = "GeneralTextBox1"
        Me.GeneralTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'GeneralLabel2
        '
        Me.GeneralLabel2.Location = New System.Drawing.Point(300, 8)
        Me.GeneralLabel2.Name = "GeneralLabel2"
        Me.GeneralLabel2.Size = New System.Drawing.Size(140, 24)
        Me.GeneralLabel2.Text = "General 2"
        '
        'GeneralTextBox2
        '
        Me.GeneralTextBox2.Location = New System.Drawing.Point(446, 8)
        Me.GeneralTextBox2.Name = "GeneralTextBox2"
        Me.GeneralTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'GeneralLabel3
        '
        Me.GeneralLabel3.Location = New System.Drawing.Point(592, 8)
        Me.GeneralLabel3.Name = "GeneralLabel3"
        Me.GeneralLabel3.Size = New System.Drawing.Size(140, 24)
        Me.GeneralLabel3.Text = "General 3"
        '
        'GeneralTextBox3
        '
        Me.GeneralTextBox3.Location = New System.Drawing.Point(8, 36)
        Me.GeneralTextBox3.Name = "GeneralTextBox3"
        Me.GeneralTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'GeneralLabel4
        '
        Me.GeneralLabel4.Location = New System.Drawing.Point(154, 36)
        Me.GeneralLabel4.Name = "GeneralLabel4"
        Me.GeneralLabel4.Size = New System.Drawing.Size(140, 24)
        Me.GeneralLabel4.Text = "General 4"
        '
        'GeneralTextBox4
        '
        Me.GeneralTextBox4.Location = New System.Drawing.Point(300, 36)
        Me.GeneralTextBox4.Name = "GeneralTextBox4"
        Me.GeneralTextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'GeneralLabel5
        '
        Me.GeneralLabel5.Location = New System.Drawing.Point(446, 36)
        Me.GeneralLabel5.Name = "GeneralLabel5"
        Me.GeneralLabel5.Size = New System.Drawing.Size(140, 24)
        Me.GeneralLabel5.Text = "General 5"
        '
        'GeneralTextBox5
        '
        Me.GeneralTextBox5.Location = New System.Drawing.Point(592, 36)
        Me.GeneralTextBox5.Name = "GeneralTextBox5"
        Me.GeneralTextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'SecondTab
        '
        Me.SecondTab.Controls.Add(Me.SecondLabel1)
        Me.SecondTab.Controls.Add(Me.SecondTextBox1)
        Me.SecondTab.Controls.Add(Me.SecondLabel2)
        Me.SecondTab.Controls.Add(Me.SecondTextBox2)
        Me.SecondTab.Controls.Add(Me.SecondLabel3)
        Me.SecondTab.Controls.Add(Me.SecondTextBox3)
        Me.SecondTab.Controls.Add(Me.SecondLabel4)
        Me.SecondTab.Controls.Add(Me.SecondTextBox4)
        Me.SecondTab.Controls.Add(Me.SecondLabel5)
        Me.SecondTab.Controls.Add(Me.SecondTextBox5)
        Me.SecondTab.Controls.Add(Me.SecondLabel6)
        Me.SecondTab.Controls.Add(Me.SecondTextBox6)
        Me.SecondTab.Controls.Add(Me.SecondLabel7)
        Me.SecondTab.Controls.Add(Me.SecondTextBox7)
        Me.SecondTab.Controls.Add(Me.SecondLabel8)
        Me.SecondTab.Controls.Add(Me.SecondTextBox8)
        Me.SecondTab.Controls.Add(Me.SecondLabel9)
        Me.SecondTab.Controls.Add(Me.SecondTextBox9)
        Me.SecondTab.Controls.Add(Me.SecondPanel)
        Me.SecondTab.Controls.Add(Me.CustomPanel)
        Me.SecondTab.Controls.Add(Me.RestPanel)
        Me.SecondTab.Location = New System.Drawing.Point(4, 22)
        Me.SecondTab.Name = "SecondTab"
        Me.SecondTab.Size = New System.Drawing.Size(754, 428)
        Me.SecondTab.AutoScroll = True
        Me.SecondTab.Text = "Second"
        '
        'SecondLabel1
        '
        Me.SecondLabel1.Location = New System.Drawing.Point(8, 8)
        Me.SecondLabel1.Name = "SecondLabel1"
        Me.SecondLabel1.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel1.Text = "Second 1"
        '
        'SecondTextBox1
        '
        Me.SecondTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.SecondTextBox1.Name = "SecondTextBox1"
        Me.SecondTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel2
        '
        Me.SecondLabel2.Location = New System.Drawing.Point(300, 8)
        Me.SecondLabel2.Name = "SecondLabel2"
        Me.SecondLabel2.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel2.Text = "Second 2"
        '
        'SecondTextBox2
        '
        Me.SecondTextBox2.Location = New System.Drawing.Point(446, 8)
        Me.SecondTextBox2.Name = "SecondTextBox2"
        Me.SecondTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel3
        '
        Me.SecondLabel3.Location = New System.Drawing.Point(592, 8)
        Me.SecondLabel3.Name = "SecondLabel3"
        Me.SecondLabel3.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel3.Text = "Second 3"
        '
        'SecondTextBox3
        '
        Me.SecondTextBox3.Location = New System.Drawing.Point(8, 36)
        Me.SecondTextBox3.Name = "SecondTextBox3"
        Me.SecondTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel4
        '
        Me.SecondLabel4.Location = New System.Drawing.Point(154, 36)
        Me.SecondLabel4.Name = "SecondLabel4"
        Me.SecondLabel4.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel4.Text = "Second 4"
        '
        'SecondTextBox4
        '
        Me.SecondTextBox4.Location = New System.Drawing.Point(300, 36)
        Me.SecondTextBox4.Name = "SecondTextBox4"
        Me.SecondTextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel5
        '
        Me.SecondLabel5.Location = New System.Drawing.Point(446, 36)
        Me.SecondLabel5.Name = "SecondLabel5"
        Me.SecondLabel5.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel5.Text = "Second 5"
        '
        'SecondTextBox5
        '
        Me.SecondTextBox5.Location = New System.Drawing.Point(592, 36)
        Me.SecondTextBox5.Name = "SecondTextBox5"
        Me.SecondTextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel6
        '
        Me.SecondLabel6.Location = New System.Drawing.Point(8, 64)
        Me.SecondLabel6.Name = "SecondLabel6"
        Me.SecondLabel6.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel6.Text = "Second 6"
        '
        'SecondTextBox6
        '
        Me.SecondTextBox6.Location = New System.Drawing.Point(154, 64)
        Me.SecondTextBox6.Name = "SecondTextBox6"
        Me.SecondTextBox6.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel7
        '
        Me.SecondLabel7.Location = New System.Drawing.Point(300, 64)
        Me.SecondLabel7.Name = "SecondLabel7"
        Me.SecondLabel7.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel7.Text = "Second 7"
        '
        'SecondTextBox7
        '
        Me.SecondTextBox7.Location = New System.Drawing.Point(446, 64)
        Me.SecondTextBox7.Name = "SecondTextBox7"
        Me.SecondTextBox7.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel8
        '
        Me.SecondLabel8.Location = New System.Drawing.Point(592, 64)
        Me.SecondLabel8.Name = "SecondLabel8"
        Me.SecondLabel8.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel8.Text = "Second 8"
        '
        'SecondTextBox8
        '
        Me.SecondTextBox8.Location = New System.Drawing.Point(8, 92)
        Me.SecondTextBox8.Name = "SecondTextBox8"
        Me.SecondTextBox8.Size = New System.Drawing.Size(140, 24)
        '
        'SecondLabel9
        '
        Me.SecondLabel9.Location = New System.Drawing.Point(154, 92)
        Me.SecondLabel9.Name = "SecondLabel9"
        Me.SecondLabel9.Size = New System.Drawing.Size(140, 24)
        Me.SecondLabel9.Text = "Second 9"
        '
        'SecondTextBox9
        '
        Me.SecondTextBox9.Location = New System.Drawing.Point(300, 92)
        Me.SecondTextBox9.Name = "SecondTextBox9"
        Me.SecondTextBox9.Size = New System.Drawing.Size(140, 24)
        '
        'SecondPanel
        '
        Me.SecondPanel.Controls.Add(Me.UseWallFsCheckBox)
        Me.SecondPanel.Controls.Add(Me.WallLabel1)
        Me.SecondPanel.Controls.Add(Me.WallTextBox1)
        Me.SecondPanel.Controls.Add(Me.WallLabel2)
        Me.SecondPanel.Controls.Add(Me.WallTextBox2)
        Me.SecondPanel.Controls.Add(Me.WallCheckBox)
        Me.SecondPanel.Controls.Add(Me.UseGlobalMultLemCheckBox)
        Me.SecondPanel.Controls.Add(Me.GlobalCheckBox1)
        Me.SecondPanel.Controls.Add(Me.GlobalCheckBox2)
        Me.SecondPanel.Controls.Add(Me.GlobalLabel)
        Me.SecondPanel.Controls.Add(Me.GlobalComboBox)
        Me.SecondPanel.Location = New System.Drawing.Point(8, 124)
        Me.SecondPanel.Name = "SecondPanel"
        Me.SecondPanel.Size = New System.Drawing.Size(738, 96)
        '
        'UseWallFsCheckBox
        '
        Me.UseWallFsCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.UseWallFsCheckBox.Name = "UseWallFsCheckBox"
        Me.UseWallFsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseWallFsCheckBox.Text = "Use Wall Fs"
        '
        'WallLabel1
        '
        Me.WallLabel1.Location = New System.Drawing.Point(154, 8)
        Me.WallLabel1.Name = "WallLabel1"
        Me.WallLabel1.Size = New System.Drawing.Size(140, 24)
        Me.WallLabel1.Text = "Wall 1"
        '
        'WallTextBox1
        '
        Me.WallTextBox1.Location = New System.Drawing.Point(300, 8)
        Me.WallTextBox1.Name = "WallTextBox1"
        Me.WallTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'WallLabel2
        '
        Me.WallLabel2.Location = New System.Drawing.Point(446, 8)
        Me.WallLabel2.Name = "WallLabel2"
        Me.WallLabel2.Size = New System.Drawing.Size(140, 24)
        Me.WallLabel2.Text = "Wall 2"
        '
        'WallTextBox2
        '
        Me.WallTextBox2.Location = New System.Drawing.Point(592, 8)
        Me.WallTextBox2.Name = "WallTextBox2"
        Me.WallTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'WallCheckBox
        '
        Me.WallCheckBox.Location = New System.Drawing.Point(8, 36)
        Me.WallCheckBox.Name = "WallCheckBox"
        Me.WallCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.WallCheckBox.Text = "Wall"
        '
        'UseGlobalMultLemCheckBox
        '
        Me.UseGlobalMultLemCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.UseGlobalMultLemCheckBox.Name = "UseGlobalMultLemCheckBox"
        Me.UseGlobalMultLemCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseGlobalMultLemCheckBox.Text = "Use Global Mult Lem"
        '
        'GlobalCheckBox1
        '
        Me.GlobalCheckBox1.Location = New System.Drawing.Point(300, 36)
        Me.GlobalCheckBox1.Name = "GlobalCheckBox1"
        Me.GlobalCheckBox1.Size = New System.Drawing.Size(140, 24)
        Me.GlobalCheckBox1.Text = "Global 1"
        '
        'GlobalCheckBox2
        '
        Me.GlobalCheckBox2.Location = New System.Drawing.Point(446, 36)
        Me.GlobalCheckBox2.Name = "GlobalCheckBox2"
        Me.GlobalCheckBox2.Size = New System.Drawing.Size(140, 24)
        Me.GlobalCheckBox2.Text = "Global 2"
        '
        'GlobalLabel
        '
        Me.GlobalLabel.Location = New System.Drawing.Point(592, 36)
        Me.GlobalLabel.Name = "GlobalLabel"
        Me.GlobalLabel.Size = New System.Drawing.Size(140, 24)
        Me.GlobalLabel.Text = "Global"
        '
        'GlobalComboBox
        '
        Me.GlobalComboBox.Location = New System.Drawing.Point(8, 64)
        Me.GlobalComboBox.Name = "GlobalComboBox"
        Me.GlobalComboBox.Size = New System.Drawing.Size(140, 24)
        '
        'CustomPanel
        '
        Me.CustomPanel.Controls.Add(Me.CustomLabel1)
        Me.CustomPanel.Controls.Add(Me.CustomTextBox1)
        Me.CustomPanel.Controls.Add(Me.UseCustomFsDriveActiveCheckBox)
        Me.CustomPanel.Location = New System.Drawing.Point(8, 228)
        Me.CustomPanel.Name = "CustomPanel"
        Me.CustomPanel.Size = New System.Drawing.Size(446, 60)
        '
        'CustomLabel1
        '
        Me.CustomLabel1.Location = New System.Drawing.Point(8, 8)
        Me.CustomLabel1.Name = "CustomLabel1"
        Me.CustomLabel1.Size = New System.Drawing.Size(140, 24)
        Me.CustomLabel1.Text = "Custom 1"
        '
        'CustomTextBox1
        '
        Me.CustomTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.CustomTextBox1.Name = "CustomTextBox1"
        Me.CustomTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'UseCustomFsDriveActiveCheckBox
        '
        Me.UseCustomFsDriveActiveCheckBox.Location = New System.Drawing.Point(300, 8)
        Me.UseCustomFsDriveActiveCheckBox.Name = "UseCustomFsDriveActiveCheckBox"
        Me.UseCustomFsDriveActiveCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseCustomFsDriveActiveCheckBox.Text = "Use Custom Fs Drive Active"
        '
        'RestPanel
        '
        Me.RestPanel.Controls.Add(Me.RestLabel1)
        Me.RestPanel.Controls.Add(Me.RestTextBox1)
        Me.RestPanel.Controls.Add(Me.DriveAtRestCheckBox)
        Me.RestPanel.Controls.Add(Me.RestCheckBox)
        Me.RestPanel.Controls.Add(Me.RestLabel2)
        Me.RestPanel.Controls.Add(Me.RestTextBox2)
        Me.RestPanel.Controls.Add(Me.RestLabel3)
        Me.RestPanel.Controls.Add(Me.RestTextBox3)
        Me.RestPanel.Controls.Add(Me.RestLabel4)
        Me.RestPanel.Controls.Add(Me.RestTextBox4)
        Me.RestPanel.Controls.Add(Me.RestLabel5)
        Me.RestPanel.Controls.Add(Me.RestLabel6)
        Me.RestPanel.Controls.Add(Me.RestTextBox5)
        Me.RestPanel.Controls.Add(Me.RestLabel7)
        Me.RestPanel.Controls.Add(Me.RestTextBox6)
        Me.RestPanel.Controls.Add(Me.RestLabel8)
        Me.RestPanel.Controls.Add(Me.RestTextBox7)
        Me.RestPanel.Location = New System.Drawing.Point(8, 296)
        Me.RestPanel.Name = "RestPanel"
        Me.RestPanel.Size = New System.Drawing.Size(738, 124)
        '
        'RestLabel1
        '
        Me.RestLabel1.Location = New System.Drawing.Point(8, 8)
        Me.RestLabel1.Name = "RestLabel1"
        Me.RestLabel1.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel1.Text = "Rest 1"
        '
        'RestTextBox1
        '
        Me.RestTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.RestTextBox1.Name = "RestTextBox1"
        Me.RestTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'DriveAtRestCheckBox
        '
        Me.DriveAtRestCheckBox.Location = New System.Drawing.Point(300, 8)
        Me.DriveAtRestCheckBox.Name = "DriveAtRestCheckBox"
        Me.DriveAtRestCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.DriveAtRestCheckBox.Text = "Drive At Rest"
        '
        'RestCheckBox
        '
        Me.RestCheckBox.Location = New System.Drawing.Point(446, 8)
        Me.RestCheckBox.Name = "RestCheckBox"
        Me.RestCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.RestCheckBox.Text = "Rest"
        '
        'RestLabel2
        '
        Me.RestLabel2.Location = New System.Drawing.Point(592, 8)
        Me.RestLabel2.Name = "RestLabel2"
        Me.RestLabel2.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel2.Text = "Rest 2"
        '
        'RestTextBox2
        '
        Me.RestTextBox2.Location = New System.Drawing.Point(8, 36)
        Me.RestTextBox2.Name = "RestTextBox2"
        Me.RestTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'RestLabel3
        '
        Me.RestLabel3.Location = New System.Drawing.Point(154, 36)
        Me.RestLabel3.Name = "RestLabel3"
        Me.RestLabel3.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel3.Text = "Rest 3"
        '
        'RestTextBox3
        '
        Me.RestTextBox3.Location = New System.Drawing.Point(300, 36)
        Me.RestTextBox3.Name = "RestTextBox3"
        Me.RestTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'RestLabel4
        '
        Me.RestLabel4.Location = New System.Drawing.Point(446, 36)
        Me.RestLabel4.Name = "RestLabel4"
        Me.RestLabel4.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel4.Text = "Rest 4"
        '
        'RestTextBox4
        '
        Me.RestTextBox4.Location = New System.Drawing.Point(592, 36)
        Me.RestTextBox4.Name = "RestTextBox4"
        Me.RestTextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'RestLabel5
        '
        Me.RestLabel5.Location = New System.Drawing.Point(8, 64)
        Me.RestLabel5.Name = "RestLabel5"
        Me.RestLabel5.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel5.Text = "Rest 5"
        '
        'RestLabel6
        '
        Me.RestLabel6.Location = New System.Drawing.Point(154, 64)
        Me.RestLabel6.Name = "RestLabel6"
        Me.RestLabel6.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel6.Text = "Rest 6"
        '
        'RestTextBox5
        '
        Me.RestTextBox5.Location = New System.Drawing.Point(300, 64)
        Me.RestTextBox5.Name = "RestTextBox5"
        Me.RestTextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'RestLabel7
        '
        Me.RestLabel7.Location = New System.Drawing.Point(446, 64)
        Me.RestLabel7.Name = "RestLabel7"
        Me.RestLabel7.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel7.Text = "Rest 7"
        '
        'RestTextBox6
        '
        Me.RestTextBox6.Location = New System.Drawing.Point(592, 64)
        Me.RestTextBox6.Name = "RestTextBox6"
        Me.RestTextBox6.Size = New System.Drawing.Size(140, 24)
        '
        'RestLabel8
        '
        Me.RestLabel8.Location = New System.Drawing.Point(8, 92)
        Me.RestLabel8.Name = "RestLabel8"
        Me.RestLabel8.Size = New System.Drawing.Size(140, 24)
        Me.RestLabel8.Text = "Rest 8"
        '
        'RestTextBox7
        '
        Me.RestTextBox7.Location = New System.Drawing.Point(154, 92)
        Me.RestTextBox7.Name = "RestTextBox7"
        Me.RestTextBox7.Size = New System.Drawing.Size(140, 24)
        '
        'ExtraTab1
        '
        Me.ExtraTab1.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab1.Name = "ExtraTab1"
        Me.ExtraTab1.Size = New System.Drawing.Size(120, 60)
        Me.ExtraTab1.AutoScroll = True
        Me.ExtraTab1.Text = "Extra 1"
        '
        'ExtraTab2
        '
        Me.ExtraTab2.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab2.Name = "ExtraTab2"
        Me.ExtraTab2.Size = New System.Drawing.Size(120, 60)
        Me.ExtraTab2.AutoScroll = True
        Me.ExtraTab2.Text = "Extra 2"
        '
        'ExtraTab3
        '
        Me.ExtraTab3.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab3.Name = "ExtraTab3"
        Me.ExtraTab3.Size = New System.Drawing.Size(120, 60)
        Me.ExtraTab3.AutoScroll = True
        Me.ExtraTab3.Text = "Extra 3"
        '
        'ExtraTab4
        '
        Me.ExtraTab4.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab4.Name = "ExtraTab4"
        Me.ExtraTab4.Size = New System.Drawing.Size(120, 60)
        Me.ExtraTab4.AutoScroll = True
        Me.ExtraTab4.Text = "Extra 4"
        '
        'ExtraTab5
        '
        Me.ExtraTab5.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab5.Name = "ExtraTab5"
        Me.ExtraTab5.Size = New System.Drawing.Size(120, 60)
        Me.ExtraTab5.AutoScroll = True
        Me.ExtraTab5.Text = "Extra 5"
        '
        'ExtraTab6
        '
        Me.ExtraTab6.Controls.Add(Me.PanelGroup1)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup2)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup3)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup4)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup5)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup6)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup7)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup8)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup9)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup10)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup11)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup12)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup13)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup14)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup15)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup16)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup17)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup18)
        Me.ExtraTab6.Controls.Add(Me.PanelGroup19)
        Me.ExtraTab6.Controls.Add(Me.BasalPrandtlPanel)
        Me.ExtraTab6.Controls.Add(Me.BasalPrandtlDetailPanel)
        Me.ExtraTab6.Controls.Add(Me.PrandtlCNPanel)
        Me.ExtraTab6.Controls.Add(Me.PrandtlCNDetailPanel)
        Me.ExtraTab6.Controls.Add(Me.CircularPanel)
        Me.ExtraTab6.Controls.Add(Me.CircularDetailPanel)
        Me.ExtraTab6.Controls.Add(Me.CircularOptionPanel)
        Me.ExtraTab6.Controls.Add(Me.CircularOptionsPanel)
        Me.ExtraTab6.Controls.Add(Me.GravityPanel)
        Me.ExtraTab6.Controls.Add(Me.GravityWallPanel)
        Me.ExtraTab6.Controls.Add(Me.NailPanel)
        Me.ExtraTab6.Controls.Add(Me.SoilReinfPanel)
        Me.ExtraTab6.Controls.Add(Me.SoilReinfGeoPanel)
        Me.ExtraTab6.Controls.Add(Me.PanelOne)
        Me.ExtraTab6.Location = New System.Drawing.Point(4, 22)
        Me.ExtraTab6.Name = "ExtraTab6"
        Me.ExtraTab6.Size = New System.Drawing.Size(754, 2884)
        Me.ExtraTab6.AutoScroll = True
        Me.ExtraTab6.Text = "Extra 6"
        '
        'PanelGroup1
        '
        Me.PanelGroup1.Controls.Add(Me.UseFsStrSoinNailFacing)
        Me.PanelGroup1.Controls.Add(Me.CheckBoxOption1)
        Me.PanelGroup1.Controls.Add(Me.Label1)
        Me.PanelGroup1.Controls.Add(Me.TextBox1)
        Me.PanelGroup1.Controls.Add(Me.Label2)
        Me.PanelGroup1.Controls.Add(Me.TextBox2)
        Me.PanelGroup1.Controls.Add(Me.Label3)
        Me.PanelGroup1.Controls.Add(Me.TextBox3)
        Me.PanelGroup1.Controls.Add(Me.CheckBoxOption2)
        Me.PanelGroup1.Controls.Add(Me.UseSlopeFactorForTiebackShear)
        Me.PanelGroup1.Location = New System.Drawing.Point(8, 8)
        Me.PanelGroup1.Name = "PanelGroup1"
        Me.PanelGroup1.Size = New System.Drawing.Size(738, 68)
        '
        'UseFsStrSoinNailFacing
        '
        Me.UseFsStrSoinNailFacing.Location = New System.Drawing.Point(8, 8)
        Me.UseFsStrSoinNailFacing.Name = "UseFsStrSoinNailFacing"
        Me.UseFsStrSoinNailFacing.Size = New System.Drawing.Size(140, 24)
        Me.UseFsStrSoinNailFacing.Text = "Use Fs Str Soin Nail Facing"
        '
        'CheckBoxOption1
        '
        Me.CheckBoxOption1.Location = New System.Drawing.Point(154, 8)
        Me.CheckBoxOption1.Name = "CheckBoxOption1"
        Me.CheckBoxOption1.Size = New System.Drawing.Size(140, 24)
        Me.CheckBoxOption1.Text = "Check Box Option1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(300, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 24)
        Me.Label1.Text = "1"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(446, 8)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(592, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(140, 24)
        Me.Label2.Text = "2"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(8, 36)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(154, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 24)
        Me.Label3.Text = "3"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(300, 36)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'CheckBoxOption2
        '
        Me.CheckBoxOption2.Location = New System.Drawing.Point(446, 36)
        Me.CheckBoxOption2.Name = "CheckBoxOption2"
        Me.CheckBoxOption2.Size = New System.Drawing.Size(140, 24)
        Me.CheckBoxOption2.Text = "Check Box Option2"
        '
        'UseSlopeFactorForTiebackShear
        '
        Me.UseSlopeFactorForTiebackShear.Location = New System.Drawing.Point(592, 36)
        Me.UseSlopeFactorForTiebackShear.Name = "UseSlopeFactorForTiebackShear"
        Me.UseSlopeFactorForTiebackShear.Size = New System.Drawing.Size(140, 24)
        Me.UseSlopeFactorForTiebackShear.Text = "Use Slope Factor For Tieback Shear"
        '
        'PanelGroup2
        '
        Me.PanelGroup2.Controls.Add(Me.Label4)
        Me.PanelGroup2.Controls.Add(Me.TextBox4)
        Me.PanelGroup2.Controls.Add(Me.HasFsSlopeRequirements)
        Me.PanelGroup2.Location = New System.Drawing.Point(8, 84)
        Me.PanelGroup2.Name = "PanelGroup2"
        Me.PanelGroup2.Size = New System.Drawing.Size(446, 60)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 24)
        Me.Label4.Text = "4"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(154, 8)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'HasFsSlopeRequirements
        '
        Me.HasFsSlopeRequirements.Location = New System.Drawing.Point(300, 8)
        Me.HasFsSlopeRequirements.Name = "HasFsSlopeRequirements"
        Me.HasFsSlopeRequirements.Size = New System.Drawing.Size(140, 24)
        Me.HasFsSlopeRequirements.Text = "Has Fs Slope Requirements"
        '
        'PanelGroup3
        '
        Me.PanelGroup3.Controls.Add(Me.Label5)
        Me.PanelGroup3.Controls.Add(Me.TextBox5)
        Me.PanelGroup3.Controls.Add(Me.Label6)
        Me.PanelGroup3.Controls.Add(Me.TextBox6)
        Me.PanelGroup3.Controls.Add(Me.Label7)
        Me.PanelGroup3.Controls.Add(Me.TextBox7)
        Me.PanelGroup3.Controls.Add(Me.Label8)
        Me.PanelGroup3.Controls.Add(Me.TextBox8)
        Me.PanelGroup3.Controls.Add(Me.Label9)
        Me.PanelGroup3.Controls.Add(Me.TextBox9)
        Me.PanelGroup3.Controls.Add(Me.Label10)
        Me.PanelGroup3.Controls.Add(Me.TextBox10)
        Me.PanelGroup3.Controls.Add(Me.HasFsRecommendations)
        Me.PanelGroup3.Controls.Add(Me.Label11)
        Me.PanelGroup3.Controls.Add(Me.Label12)
        Me.PanelGroup3.Controls.Add(Me.TextBox11)
        Me.PanelGroup3.Location = New System.Drawing.Point(8, 152)
        Me.PanelGroup3.Name = "PanelGroup3"
        Me.PanelGroup3.Size = New System.Drawing.Size(738, 124)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 24)
        Me.Label5.Text = "5"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(154, 8)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(140, 24)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(300, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(140, 24)
        Me.Label6.Text = "6"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(446, 8)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(140, 24)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(592, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(140, 24)
        Me.Label7.Text = "7"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(8, 36)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(140, 24)
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(154, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(140, 24)
        Me.Label8.Text = "8"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(300, 36)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(140, 24)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(446, 36)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 24)
        Me.Label9.Text = "9"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(592, 36)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(140, 24)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 24)
        Me.Label10.Text = "10"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(154, 64)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(140, 24)
        '
        'HasFsRecommendations
        '
        Me.HasFsRecommendations.Location = New System.Drawing.Point(300, 64)
        Me.HasFsRecommendations.Name = "HasFsRecommendations"
        Me.HasFsRecommendations.Size = New System.Drawing.Size(140, 24)
        Me.HasFsRecommendations.Text = "Has Fs Recommendations"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(446, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 24)
        Me.Label11.Text = "11"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(592, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(140, 24)
        Me.Label12.Text = "12"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(8, 92)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup4
        '
        Me.PanelGroup4.Location = New System.Drawing.Point(8, 284)
        Me.PanelGroup4.Name = "PanelGroup4"
        Me.PanelGroup4.Size = New System.Drawing.Size(120, 60)
        '
        'PanelGroup5
        '
        Me.PanelGroup5.Controls.Add(Me.FsToe)
        Me.PanelGroup5.Location = New System.Drawing.Point(8, 352)
        Me.PanelGroup5.Name = "PanelGroup5"
        Me.PanelGroup5.Size = New System.Drawing.Size(154, 60)
        '
        'FsToe
        '
        Me.FsToe.Location = New System.Drawing.Point(8, 8)
        Me.FsToe.Name = "FsToe"
        Me.FsToe.Size = New System.Drawing.Size(140, 24)
        Me.FsToe.Text = "Fs Toe"
        '
        'PanelGroup6
        '
        Me.PanelGroup6.Controls.Add(Me.Label13)
        Me.PanelGroup6.Controls.Add(Me.TextBox12)
        Me.PanelGroup6.Location = New System.Drawing.Point(8, 420)
        Me.PanelGroup6.Name = "PanelGroup6"
        Me.PanelGroup6.Size = New System.Drawing.Size(300, 60)
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 24)
        Me.Label13.Text = "13"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(154, 8)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup7
        '
        Me.PanelGroup7.Controls.Add(Me.FsToeLength)
        Me.PanelGroup7.Location = New System.Drawing.Point(8, 488)
        Me.PanelGroup7.Name = "PanelGroup7"
        Me.PanelGroup7.Size = New System.Drawing.Size(154, 60)
        '
        'FsToeLength
        '
        Me.FsToeLength.Location = New System.Drawing.Point(8, 8)
        Me.FsToeLength.Name = "FsToeLength"
        Me.FsToeLength.Size = New System.Drawing.Size(140, 24)
        Me.FsToeLength.Text = "Fs Toe Length"
        '
        'PanelGroup8
        '
        Me.PanelGroup8.Controls.Add(Me.Label14)
        Me.PanelGroup8.Controls.Add(Me.TextBox13)
        Me.PanelGroup8.Location = New System.Drawing.Point(8, 556)
        Me.PanelGroup8.Name = "PanelGroup8"
        Me.PanelGroup8.Size = New System.Drawing.Size(300, 60)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(140, 24)
        Me.Label14.Text = "14"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(154, 8)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup9
        '
        Me.PanelGroup9.Controls.Add(Me.FsToeRotation)
        Me.PanelGroup9.Location = New System.Drawing.Point(8, 624)
        Me.PanelGroup9.Name = "PanelGroup9"
        Me.PanelGroup9.Size = New System.Drawing.Size(154, 60)
        '
        'FsToeRotation
        '
        Me.FsToeRotation.Location = New System.Drawing.Point(8, 8)
        Me.FsToeRotation.Name = "FsToeRotation"
        Me.FsToeRotation.Size = New System.Drawing.Size(140, 24)
        Me.FsToeRotation.Text = "Fs Toe Rotation"
        '
        'PanelGroup10
        '
        Me.PanelGroup10.Controls.Add(Me.Label15)
        Me.PanelGroup10.Controls.Add(Me.TextBox14)
        Me.PanelGroup10.Location = New System.Drawing.Point(8, 692)
        Me.PanelGroup10.Name = "PanelGroup10"
        Me.PanelGroup10.Size = New System.Drawing.Size(300, 60)
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(140, 24)
        Me.Label15.Text = "15"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(154, 8)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup11
        '
        Me.PanelGroup11.Controls.Add(Me.FsToePassive)
        Me.PanelGroup11.Location = New System.Drawing.Point(8, 760)
        Me.PanelGroup11.Name = "PanelGroup11"
        Me.PanelGroup11.Size = New System.Drawing.Size(154, 60)
        '
        'FsToePassive
        '
        Me.FsToePassive.Location = New System.Drawing.Point(8, 8)
        Me.FsToePassive.Name = "FsToePassive"
        Me.FsToePassive.Size = New System.Drawing.Size(140, 24)
        Me.FsToePassive.Text = "Fs Toe Passive"
        '
        'PanelGroup12
        '
        Me.PanelGroup12.Controls.Add(Me.Label16)
        Me.PanelGroup12.Controls.Add(Me.TextBox15)
        Me.PanelGroup12.Location = New System.Drawing.Point(8, 828)
        Me.PanelGroup12.Name = "PanelGroup12"
        Me.PanelGroup12.Size = New System.Drawing.Size(300, 60)
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(140, 24)
        Me.Label16.Text = "16"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(154, 8)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup13
        '
        Me.PanelGroup13.Controls.Add(Me.FsToeCantilever)
        Me.PanelGroup13.Location = New System.Drawing.Point(8, 896)
        Me.PanelGroup13.Name = "PanelGroup13"
        Me.PanelGroup13.Size = New System.Drawing.Size(154, 60)
        '
        'FsToeCantilever
        '
        Me.FsToeCantilever.Location = New System.Drawing.Point(8, 8)
        Me.FsToeCantilever.Name = "FsToeCantilever"
        Me.FsToeCantilever.Size = New System.Drawing.Size(140, 24)
        Me.FsToeCantilever.Text = "Fs Toe Cantilever"
        '
        'PanelGroup14
        '
        Me.PanelGroup14.Controls.Add(Me.Label17)
        Me.PanelGroup14.Controls.Add(Me.TextBox16)
        Me.PanelGroup14.Location = New System.Drawing.Point(8, 964)
        Me.PanelGroup14.Name = "PanelGroup14"
        Me.PanelGroup14.Size = New System.Drawing.Size(300, 60)
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(140, 24)
        Me.Label17.Text = "17"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(154, 8)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup15
        '
        Me.PanelGroup15.Controls.Add(Me.FsToeCantileverL)
        Me.PanelGroup15.Location = New System.Drawing.Point(8, 1032)
        Me.PanelGroup15.Name = "PanelGroup15"
        Me.PanelGroup15.Size = New System.Drawing.Size(154, 60)
        '
        'FsToeCantileverL
        '
        Me.FsToeCantileverL.Location = New System.Drawing.Point(8, 8)
        Me.FsToeCantileverL.Name = "FsToeCantileverL"
        Me.FsToeCantileverL.Size = New System.Drawing.Size(140, 24)
        Me.FsToeCantileverL.Text = "Fs Toe Cantilever L"
        '
        'PanelGroup16
        '
        Me.PanelGroup16.Controls.Add(Me.Label18)
        Me.PanelGroup16.Controls.Add(Me.TextBox17)
        Me.PanelGroup16.Location = New System.Drawing.Point(8, 1100)
        Me.PanelGroup16.Name = "PanelGroup16"
        Me.PanelGroup16.Size = New System.Drawing.Size(300, 60)
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(140, 24)
        Me.Label18.Text = "18"
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(154, 8)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup17
        '
        Me.PanelGroup17.Controls.Add(Me.FsToeCircular)
        Me.PanelGroup17.Location = New System.Drawing.Point(8, 1168)
        Me.PanelGroup17.Name = "PanelGroup17"
        Me.PanelGroup17.Size = New System.Drawing.Size(154, 60)
        '
        'FsToeCircular
        '
        Me.FsToeCircular.Location = New System.Drawing.Point(8, 8)
        Me.FsToeCircular.Name = "FsToeCircular"
        Me.FsToeCircular.Size = New System.Drawing.Size(140, 24)
        Me.FsToeCircular.Text = "Fs Toe Circular"
        '
        'PanelGroup18
        '
        Me.PanelGroup18.Controls.Add(Me.Label19)
        Me.PanelGroup18.Controls.Add(Me.TextBox18)
        Me.PanelGroup18.Location = New System.Drawing.Point(8, 1236)
        Me.PanelGroup18.Name = "PanelGroup18"
        Me.PanelGroup18.Size = New System.Drawing.Size(300, 60)
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(140, 24)
        Me.Label19.Text = "19"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(154, 8)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(140, 24)
        '
        'PanelGroup19
        '
        Me.PanelGroup19.Controls.Add(Me.FsBasal)
        Me.PanelGroup19.Location = New System.Drawing.Point(8, 1304)
        Me.PanelGroup19.Name = "PanelGroup19"
        Me.PanelGroup19.Size = New System.Drawing.Size(154, 60)
        '
        'FsBasal
        '
        Me.FsBasal.Location = New System.Drawing.Point(8, 8)
        Me.FsBasal.Name = "FsBasal"
        Me.FsBasal.Size = New System.Drawing.Size(140, 24)
        Me.FsBasal.Text = "Fs Basal"
        '
        'BasalPrandtlPanel
        '
        Me.BasalPrandtlPanel.Controls.Add(Me.BasalPrandtlLabel)
        Me.BasalPrandtlPanel.Controls.Add(Me.BasalPrandtlValueBox)
        Me.BasalPrandtlPanel.Location = New System.Drawing.Point(8, 1372)
        Me.BasalPrandtlPanel.Name = "BasalPrandtlPanel"
        Me.BasalPrandtlPanel.Size = New System.Drawing.Size(300, 60)
        '
        'BasalPrandtlLabel
        '
        Me.BasalPrandtlLabel.Location = New System.Drawing.Point(8, 8)
        Me.BasalPrandtlLabel.Name = "BasalPrandtlLabel"
        Me.BasalPrandtlLabel.Size = New System.Drawing.Size(140, 24)
        Me.BasalPrandtlLabel.Text = "Basal Prandtl"
        '
        'BasalPrandtlValueBox
        '
        Me.BasalPrandtlValueBox.Location = New System.Drawing.Point(154, 8)
        Me.BasalPrandtlValueBox.Name = "BasalPrandtlValueBox"
        Me.BasalPrandtlValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'BasalPrandtlDetailPanel
        '
        Me.BasalPrandtlDetailPanel.Controls.Add(Me.BasalPrandtlCheckBox)
        Me.BasalPrandtlDetailPanel.Location = New System.Drawing.Point(8, 1440)
        Me.BasalPrandtlDetailPanel.Name = "BasalPrandtlDetailPanel"
        Me.BasalPrandtlDetailPanel.Size = New System.Drawing.Size(154, 60)
        '
        'BasalPrandtlCheckBox
        '
        Me.BasalPrandtlCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.BasalPrandtlCheckBox.Name = "BasalPrandtlCheckBox"
        Me.BasalPrandtlCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.BasalPrandtlCheckBox.Text = "Basal Prandtl"
        '
        'PrandtlCNPanel
        '
        Me.PrandtlCNPanel.Controls.Add(Me.PrandtlCNLabel)
        Me.PrandtlCNPanel.Controls.Add(Me.PrandtlCNValueBox)
        Me.PrandtlCNPanel.Location = New System.Drawing.Point(8, 1508)
        Me.PrandtlCNPanel.Name = "PrandtlCNPanel"
        Me.PrandtlCNPanel.Size = New System.Drawing.Size(300, 60)
        '
        'PrandtlCNLabel
        '
        Me.PrandtlCNLabel.Location = New System.Drawing.Point(8, 8)
        Me.PrandtlCNLabel.Name = "PrandtlCNLabel"
        Me.PrandtlCNLabel.Size = New System.Drawing.Size(140, 24)
        Me.PrandtlCNLabel.Text = "Prandtl CN"
        '
        'PrandtlCNValueBox
        '
        Me.PrandtlCNValueBox.Location = New System.Drawing.Point(154, 8)
        Me.PrandtlCNValueBox.Name = "PrandtlCNValueBox"
        Me.PrandtlCNValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'PrandtlCNDetailPanel
        '
        Me.PrandtlCNDetailPanel.Controls.Add(Me.PrandtlCNCheckBox)
        Me.PrandtlCNDetailPanel.Location = New System.Drawing.Point(8, 1576)
        Me.PrandtlCNDetailPanel.Name = "PrandtlCNDetailPanel"
        Me.PrandtlCNDetailPanel.Size = New System.Drawing.Size(154, 60)
        '
        'PrandtlCNCheckBox
        '
        Me.PrandtlCNCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.PrandtlCNCheckBox.Name = "PrandtlCNCheckBox"
        Me.PrandtlCNCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.PrandtlCNCheckBox.Text = "Prandtl CN"
        '
        'CircularPanel
        '
        Me.CircularPanel.Controls.Add(Me.CircularLabel)
        Me.CircularPanel.Controls.Add(Me.CircularValueBox)
        Me.CircularPanel.Location = New System.Drawing.Point(8, 1644)
        Me.CircularPanel.Name = "CircularPanel"
        Me.CircularPanel.Size = New System.Drawing.Size(300, 60)
        '
        'CircularLabel
        '
        Me.CircularLabel.Location = New System.Drawing.Point(8, 8)
        Me.CircularLabel.Name = "CircularLabel"
        Me.CircularLabel.Size = New System.Drawing.Size(140, 24)
        Me.CircularLabel.Text = "Circular"
        '
        'CircularValueBox
        '
        Me.CircularValueBox.Location = New System.Drawing.Point(154, 8)
        Me.CircularValueBox.Name = "CircularValueBox"
        Me.CircularValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'CircularDetailPanel
        '
        Me.CircularDetailPanel.Controls.Add(Me.CircularCheckBox)
        Me.CircularDetailPanel.Location = New System.Drawing.Point(8, 1712)
        Me.CircularDetailPanel.Name = "CircularDetailPanel"
        Me.CircularDetailPanel.Size = New System.Drawing.Size(154, 60)
        '
        'CircularCheckBox
        '
        Me.CircularCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.CircularCheckBox.Name = "CircularCheckBox"
        Me.CircularCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.CircularCheckBox.Text = "Circular"
        '
        'CircularOptionPanel
        '
        Me.CircularOptionPanel.Controls.Add(Me.CircularOptionLabel)
        Me.CircularOptionPanel.Controls.Add(Me.CircularOptionValueBox)
        Me.CircularOptionPanel.Location = New System.Drawing.Point(8, 1780)
        Me.CircularOptionPanel.Name = "CircularOptionPanel"
        Me.CircularOptionPanel.Size = New System.Drawing.Size(300, 60)
        '
        'CircularOptionLabel
        '
        Me.CircularOptionLabel.Location = New System.Drawing.Point(8, 8)
        Me.CircularOptionLabel.Name = "CircularOptionLabel"
        Me.CircularOptionLabel.Size = New System.Drawing.Size(140, 24)
        Me.CircularOptionLabel.Text = "Circular Option"
        '
        'CircularOptionValueBox
        '
        Me.CircularOptionValueBox.Location = New System.Drawing.Point(154, 8)
        Me.CircularOptionValueBox.Name = "CircularOptionValueBox"
        Me.CircularOptionValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'CircularOptionsPanel
        '
        Me.CircularOptionsPanel.Controls.Add(Me.CircularOptionsCheckBox)
        Me.CircularOptionsPanel.Location = New System.Drawing.Point(8, 1848)
        Me.CircularOptionsPanel.Name = "CircularOptionsPanel"
        Me.CircularOptionsPanel.Size = New System.Drawing.Size(154, 60)
        '
        'CircularOptionsCheckBox
        '
        Me.CircularOptionsCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.CircularOptionsCheckBox.Name = "CircularOptionsCheckBox"
        Me.CircularOptionsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.CircularOptionsCheckBox.Text = "Circular Options"
        '
        'GravityPanel
        '
        Me.GravityPanel.Controls.Add(Me.GravityLabel)
        Me.GravityPanel.Controls.Add(Me.GravityValueBox)
        Me.GravityPanel.Controls.Add(Me.GravityCheckBox)
        Me.GravityPanel.Controls.Add(Me.GravityUnitLabel)
        Me.GravityPanel.Controls.Add(Me.GravityUnitValueBox)
        Me.GravityPanel.Controls.Add(Me.GravityFactorLabel)
        Me.GravityPanel.Controls.Add(Me.GravityFactorValueBox)
        Me.GravityPanel.Controls.Add(Me.GravityRatioLabel)
        Me.GravityPanel.Controls.Add(Me.GravityRatioValueBox)
        Me.GravityPanel.Location = New System.Drawing.Point(8, 1916)
        Me.GravityPanel.Name = "GravityPanel"
        Me.GravityPanel.Size = New System.Drawing.Size(738, 68)
        '
        'GravityLabel
        '
        Me.GravityLabel.Location = New System.Drawing.Point(8, 8)
        Me.GravityLabel.Name = "GravityLabel"
        Me.GravityLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityLabel.Text = "Gravity"
        '
        'GravityValueBox
        '
        Me.GravityValueBox.Location = New System.Drawing.Point(154, 8)
        Me.GravityValueBox.Name = "GravityValueBox"
        Me.GravityValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'GravityCheckBox
        '
        Me.GravityCheckBox.Location = New System.Drawing.Point(300, 8)
        Me.GravityCheckBox.Name = "GravityCheckBox"
        Me.GravityCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.GravityCheckBox.Text = "Gravity"
        '
        'GravityUnitLabel
        '
        Me.GravityUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.GravityUnitLabel.Name = "GravityUnitLabel"
        Me.GravityUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityUnitLabel.Text = "Gravity Unit"
        '
        'GravityUnitValueBox
        '
        Me.GravityUnitValueBox.Location = New System.Drawing.Point(592, 8)
        Me.GravityUnitValueBox.Name = "GravityUnitValueBox"
        Me.GravityUnitValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'GravityFactorLabel
        '
        Me.GravityFactorLabel.Location = New System.Drawing.Point(8, 36)
        Me.GravityFactorLabel.Name = "GravityFactorLabel"
        Me.GravityFactorLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityFactorLabel.Text = "Gravity Factor"
        '
        'GravityFactorValueBox
        '
        Me.GravityFactorValueBox.Location = New System.Drawing.Point(154, 36)
        Me.GravityFactorValueBox.Name = "GravityFactorValueBox"
        Me.GravityFactorValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'GravityRatioLabel
        '
        Me.GravityRatioLabel.Location = New System.Drawing.Point(300, 36)
        Me.GravityRatioLabel.Name = "GravityRatioLabel"
        Me.GravityRatioLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityRatioLabel.Text = "Gravity Ratio"
        '
        'GravityRatioValueBox
        '
        Me.GravityRatioValueBox.Location = New System.Drawing.Point(446, 36)
        Me.GravityRatioValueBox.Name = "GravityRatioValueBox"
        Me.GravityRatioValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'GravityWallPanel
        '
        Me.GravityWallPanel.Controls.Add(Me.UseCustomGravityWallFactorsCheckBox)
        Me.GravityWallPanel.Controls.Add(Me.GravityWallLabel)
        Me.GravityWallPanel.Controls.Add(Me.GravityWallValueBox)
        Me.GravityWallPanel.Controls.Add(Me.GravityWallUnitLabel)
        Me.GravityWallPanel.Controls.Add(Me.GravityWallUnitValueBox)
        Me.GravityWallPanel.Controls.Add(Me.NailLabel)
        Me.GravityWallPanel.Controls.Add(Me.NailValueBox)
        Me.GravityWallPanel.Controls.Add(Me.NailFactorLabel)
        Me.GravityWallPanel.Controls.Add(Me.NailFactorValueBox)
        Me.GravityWallPanel.Controls.Add(Me.UseFSSTRNailsCheckBox)
        Me.GravityWallPanel.Location = New System.Drawing.Point(8, 1992)
        Me.GravityWallPanel.Name = "GravityWallPanel"
        Me.GravityWallPanel.Size = New System.Drawing.Size(738, 68)
        '
        'UseCustomGravityWallFactorsCheckBox
        '
        Me.UseCustomGravityWallFactorsCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.UseCustomGravityWallFactorsCheckBox.Name = "UseCustomGravityWallFactorsCheckBox"
        Me.UseCustomGravityWallFactorsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseCustomGravityWallFactorsCheckBox.Text = "Use Custom Gravity Wall Factors"
        '
        'GravityWallLabel
        '
        Me.GravityWallLabel.Location = New System.Drawing.Point(154, 8)
        Me.GravityWallLabel.Name = "GravityWallLabel"
        Me.GravityWallLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityWallLabel.Text = "Gravity Wall"
        '
        'GravityWallValueBox
        '
        Me.GravityWallValueBox.Location = New System.Drawing.Point(300, 8)
        Me.GravityWallValueBox.Name = "GravityWallValueBox"
        Me.GravityWallValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'GravityWallUnitLabel
        '
        Me.GravityWallUnitLabel.Location = New System.Drawing.Point(446, 8)
        Me.GravityWallUnitLabel.Name = "GravityWallUnitLabel"
        Me.GravityWallUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.GravityWallUnitLabel.Text = "Gravity Wall Unit"
        '
        'GravityWallUnitValueBox
        '
        Me.GravityWallUnitValueBox.Location = New System.Drawing.Point(592, 8)
        Me.GravityWallUnitValueBox.Name = "GravityWallUnitValueBox"
        Me.GravityWallUnitValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'NailLabel
        '
        Me.NailLabel.Location = New System.Drawing.Point(8, 36)
        Me.NailLabel.Name = "NailLabel"
        Me.NailLabel.Size = New System.Drawing.Size(140, 24)
        Me.NailLabel.Text = "Nail"
        '
        'NailValueBox
        '
        Me.NailValueBox.Location = New System.Drawing.Point(154, 36)
        Me.NailValueBox.Name = "NailValueBox"
        Me.NailValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'NailFactorLabel
        '
        Me.NailFactorLabel.Location = New System.Drawing.Point(300, 36)
        Me.NailFactorLabel.Name = "NailFactorLabel"
        Me.NailFactorLabel.Size = New System.Drawing.Size(140, 24)
        Me.NailFactorLabel.Text = "Nail Factor"
        '
        'NailFactorValueBox
        '
        Me.NailFactorValueBox.Location = New System.Drawing.Point(446, 36)
        Me.NailFactorValueBox.Name = "NailFactorValueBox"
        Me.NailFactorValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'UseFSSTRNailsCheckBox
        '
        Me.UseFSSTRNailsCheckBox.Location = New System.Drawing.Point(592, 36)
        Me.UseFSSTRNailsCheckBox.Name = "UseFSSTRNailsCheckBox"
        Me.UseFSSTRNailsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseFSSTRNailsCheckBox.Text = "Use FSSTRNails"
        '
        'NailPanel
        '
        Me.NailPanel.Controls.Add(Me.NailDetailLabel)
        Me.NailPanel.Controls.Add(Me.NailDetailValueBox)
        Me.NailPanel.Location = New System.Drawing.Point(8, 2068)
        Me.NailPanel.Name = "NailPanel"
        Me.NailPanel.Size = New System.Drawing.Size(300, 60)
        '
        'NailDetailLabel
        '
        Me.NailDetailLabel.Location = New System.Drawing.Point(8, 8)
        Me.NailDetailLabel.Name = "NailDetailLabel"
        Me.NailDetailLabel.Size = New System.Drawing.Size(140, 24)
        Me.NailDetailLabel.Text = "Nail Detail"
        '
        'NailDetailValueBox
        '
        Me.NailDetailValueBox.Location = New System.Drawing.Point(154, 8)
        Me.NailDetailValueBox.Name = "NailDetailValueBox"
        Me.NailDetailValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfPanel
        '
        Me.SoilReinfPanel.Controls.Add(Me.UseSoilReinfFSCheckBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfValueBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfFactorLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfFactorValueBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfUnitLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfUnitValueBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfRatioLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfRatioValueBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfLoadLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfLoadValueBox)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfCapacityLabel)
        Me.SoilReinfPanel.Controls.Add(Me.SoilReinfCapacityValueBox)
        Me.SoilReinfPanel.Location = New System.Drawing.Point(8, 2136)
        Me.SoilReinfPanel.Name = "SoilReinfPanel"
        Me.SoilReinfPanel.Size = New System.Drawing.Size(738, 96)
        '
        'UseSoilReinfFSCheckBox
        '
        Me.UseSoilReinfFSCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.UseSoilReinfFSCheckBox.Name = "UseSoilReinfFSCheckBox"
        Me.UseSoilReinfFSCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseSoilReinfFSCheckBox.Text = "Use Soil Reinf FS"
        '
        'SoilReinfLabel
        '
        Me.SoilReinfLabel.Location = New System.Drawing.Point(154, 8)
        Me.SoilReinfLabel.Name = "SoilReinfLabel"
        Me.SoilReinfLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfLabel.Text = "Soil Reinf"
        '
        'SoilReinfValueBox
        '
        Me.SoilReinfValueBox.Location = New System.Drawing.Point(300, 8)
        Me.SoilReinfValueBox.Name = "SoilReinfValueBox"
        Me.SoilReinfValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfFactorLabel
        '
        Me.SoilReinfFactorLabel.Location = New System.Drawing.Point(446, 8)
        Me.SoilReinfFactorLabel.Name = "SoilReinfFactorLabel"
        Me.SoilReinfFactorLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfFactorLabel.Text = "Soil Reinf Factor"
        '
        'SoilReinfFactorValueBox
        '
        Me.SoilReinfFactorValueBox.Location = New System.Drawing.Point(592, 8)
        Me.SoilReinfFactorValueBox.Name = "SoilReinfFactorValueBox"
        Me.SoilReinfFactorValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfUnitLabel
        '
        Me.SoilReinfUnitLabel.Location = New System.Drawing.Point(8, 36)
        Me.SoilReinfUnitLabel.Name = "SoilReinfUnitLabel"
        Me.SoilReinfUnitLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfUnitLabel.Text = "Soil Reinf Unit"
        '
        'SoilReinfUnitValueBox
        '
        Me.SoilReinfUnitValueBox.Location = New System.Drawing.Point(154, 36)
        Me.SoilReinfUnitValueBox.Name = "SoilReinfUnitValueBox"
        Me.SoilReinfUnitValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfRatioLabel
        '
        Me.SoilReinfRatioLabel.Location = New System.Drawing.Point(300, 36)
        Me.SoilReinfRatioLabel.Name = "SoilReinfRatioLabel"
        Me.SoilReinfRatioLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfRatioLabel.Text = "Soil Reinf Ratio"
        '
        'SoilReinfRatioValueBox
        '
        Me.SoilReinfRatioValueBox.Location = New System.Drawing.Point(446, 36)
        Me.SoilReinfRatioValueBox.Name = "SoilReinfRatioValueBox"
        Me.SoilReinfRatioValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfLoadLabel
        '
        Me.SoilReinfLoadLabel.Location = New System.Drawing.Point(592, 36)
        Me.SoilReinfLoadLabel.Name = "SoilReinfLoadLabel"
        Me.SoilReinfLoadLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfLoadLabel.Text = "Soil Reinf Load"
        '
        'SoilReinfLoadValueBox
        '
        Me.SoilReinfLoadValueBox.Location = New System.Drawing.Point(8, 64)
        Me.SoilReinfLoadValueBox.Name = "SoilReinfLoadValueBox"
        Me.SoilReinfLoadValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfCapacityLabel
        '
        Me.SoilReinfCapacityLabel.Location = New System.Drawing.Point(154, 64)
        Me.SoilReinfCapacityLabel.Name = "SoilReinfCapacityLabel"
        Me.SoilReinfCapacityLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfCapacityLabel.Text = "Soil Reinf Capacity"
        '
        'SoilReinfCapacityValueBox
        '
        Me.SoilReinfCapacityValueBox.Location = New System.Drawing.Point(300, 64)
        Me.SoilReinfCapacityValueBox.Name = "SoilReinfCapacityValueBox"
        Me.SoilReinfCapacityValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfGeoPanel
        '
        Me.SoilReinfGeoPanel.Controls.Add(Me.UseSoilReinfFSGeoCheckBox)
        Me.SoilReinfGeoPanel.Controls.Add(Me.SoilReinfGeoLabel)
        Me.SoilReinfGeoPanel.Controls.Add(Me.SoilReinfGeoValueBox)
        Me.SoilReinfGeoPanel.Controls.Add(Me.SoilReinfGeoFactorLabel)
        Me.SoilReinfGeoPanel.Controls.Add(Me.SoilReinfGeoFactorValueBox)
        Me.SoilReinfGeoPanel.Controls.Add(Me.AASHTOOptionCheckBox)
        Me.SoilReinfGeoPanel.Controls.Add(Me.UseExtendedAASHTODefinitionsCheckBox)
        Me.SoilReinfGeoPanel.Controls.Add(Me.ExtendedAashtoGrid)
        Me.SoilReinfGeoPanel.Controls.Add(Me.ExtendedBs6349Grid)
        Me.SoilReinfGeoPanel.Controls.Add(Me.HasExtendedBs6349Check)
        Me.SoilReinfGeoPanel.Controls.Add(Me.LoadCombGrid)
        Me.SoilReinfGeoPanel.Controls.Add(Me.LabelOne)
        Me.SoilReinfGeoPanel.Controls.Add(Me.TextBoxOne)
        Me.SoilReinfGeoPanel.Controls.Add(Me.TextBoxTwo)
        Me.SoilReinfGeoPanel.Location = New System.Drawing.Point(8, 2240)
        Me.SoilReinfGeoPanel.Name = "SoilReinfGeoPanel"
        Me.SoilReinfGeoPanel.Size = New System.Drawing.Size(738, 560)
        '
        'UseSoilReinfFSGeoCheckBox
        '
        Me.UseSoilReinfFSGeoCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.UseSoilReinfFSGeoCheckBox.Name = "UseSoilReinfFSGeoCheckBox"
        Me.UseSoilReinfFSGeoCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseSoilReinfFSGeoCheckBox.Text = "Use Soil Reinf FSGeo"
        '
        'SoilReinfGeoLabel
        '
        Me.SoilReinfGeoLabel.Location = New System.Drawing.Point(154, 8)
        Me.SoilReinfGeoLabel.Name = "SoilReinfGeoLabel"
        Me.SoilReinfGeoLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfGeoLabel.Text = "Soil Reinf Geo"
        '
        'SoilReinfGeoValueBox
        '
        Me.SoilReinfGeoValueBox.Location = New System.Drawing.Point(300, 8)
        Me.SoilReinfGeoValueBox.Name = "SoilReinfGeoValueBox"
        Me.SoilReinfGeoValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'SoilReinfGeoFactorLabel
        '
        Me.SoilReinfGeoFactorLabel.Location = New System.Drawing.Point(446, 8)
        Me.SoilReinfGeoFactorLabel.Name = "SoilReinfGeoFactorLabel"
        Me.SoilReinfGeoFactorLabel.Size = New System.Drawing.Size(140, 24)
        Me.SoilReinfGeoFactorLabel.Text = "Soil Reinf Geo Factor"
        '
        'SoilReinfGeoFactorValueBox
        '
        Me.SoilReinfGeoFactorValueBox.Location = New System.Drawing.Point(592, 8)
        Me.SoilReinfGeoFactorValueBox.Name = "SoilReinfGeoFactorValueBox"
        Me.SoilReinfGeoFactorValueBox.Size = New System.Drawing.Size(140, 24)
        '
        'AASHTOOptionCheckBox
        '
        Me.AASHTOOptionCheckBox.Location = New System.Drawing.Point(8, 36)
        Me.AASHTOOptionCheckBox.Name = "AASHTOOptionCheckBox"
        Me.AASHTOOptionCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.AASHTOOptionCheckBox.Text = "AASHTOOption"
        '
        'UseExtendedAASHTODefinitionsCheckBox
        '
        Me.UseExtendedAASHTODefinitionsCheckBox.Location = New System.Drawing.Point(154, 36)
        Me.UseExtendedAASHTODefinitionsCheckBox.Name = "UseExtendedAASHTODefinitionsCheckBox"
        Me.UseExtendedAASHTODefinitionsCheckBox.Size = New System.Drawing.Size(140, 24)
        Me.UseExtendedAASHTODefinitionsCheckBox.Text = "Use Extended AASHTODefinitions"
        '
        'ExtendedAashtoGrid
        '
        Me.ExtendedAashtoGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LoadCombFirstColumn, Me.LoadCombSecondColumn, Me.LoadCombThirdColumn})
        Me.ExtendedAashtoGrid.Location = New System.Drawing.Point(300, 36)
        Me.ExtendedAashtoGrid.Name = "ExtendedAashtoGrid"
        Me.ExtendedAashtoGrid.Size = New System.Drawing.Size(420, 160)
        '
        'LoadCombFirstColumn
        '
        Me.LoadCombFirstColumn.Name = "LoadCombFirstColumn"
        Me.LoadCombFirstColumn.HeaderText = "Load Comb First Column"
        '
        'LoadCombSecondColumn
        '
        Me.LoadCombSecondColumn.Name = "LoadCombSecondColumn"
        Me.LoadCombSecondColumn.HeaderText = "Load Comb Second Column"
        '
        'LoadCombThirdColumn
        '
        Me.LoadCombThirdColumn.Name = "LoadCombThirdColumn"
        Me.LoadCombThirdColumn.HeaderText = "Load Comb Third Column"
        '
        'ExtendedBs6349Grid
        '
        Me.ExtendedBs6349Grid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LoadCombSecondGridFirstColumn, Me.LoadCombSecondGridSecondColumn, Me.ColumnOne})
        Me.ExtendedBs6349Grid.Location = New System.Drawing.Point(8, 200)
        Me.ExtendedBs6349Grid.Name = "ExtendedBs6349Grid"
        Me.ExtendedBs6349Grid.Size = New System.Drawing.Size(420, 160)
        '
        'LoadCombSecondGridFirstColumn
        '
        Me.LoadCombSecondGridFirstColumn.Name = "LoadCombSecondGridFirstColumn"
        Me.LoadCombSecondGridFirstColumn.HeaderText = "Load Comb Second Grid First Column"
        '
        'LoadCombSecondGridSecondColumn
        '
        Me.LoadCombSecondGridSecondColumn.Name = "LoadCombSecondGridSecondColumn"
        Me.LoadCombSecondGridSecondColumn.HeaderText = "Load Comb Second Grid Second Column"
        '
        'ColumnOne
        '
        Me.ColumnOne.Name = "ColumnOne"
        Me.ColumnOne.HeaderText = "Column One"
        '
        'HasExtendedBs6349Check
        '
        Me.HasExtendedBs6349Check.Location = New System.Drawing.Point(434, 200)
        Me.HasExtendedBs6349Check.Name = "HasExtendedBs6349Check"
        Me.HasExtendedBs6349Check.Size = New System.Drawing.Size(140, 24)
        Me.HasExtendedBs6349Check.Text = "Has Extended Bs6349"
        '
        'LoadCombGrid
        '
        Me.LoadCombGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnTwo, Me.ColumnThree, Me.ColumnFour})
        Me.LoadCombGrid.Location = New System.Drawing.Point(8, 364)
        Me.LoadCombGrid.Name = "LoadCombGrid"
        Me.LoadCombGrid.Size = New System.Drawing.Size(420, 160)
        '
        'ColumnTwo
        '
        Me.ColumnTwo.Name = "ColumnTwo"
        Me.ColumnTwo.HeaderText = "Column Two"
        '
        'ColumnThree
        '
        Me.ColumnThree.Name = "ColumnThree"
        Me.ColumnThree.HeaderText = "Column Three"
        '
        'ColumnFour
        '
        Me.ColumnFour.Name = "ColumnFour"
        Me.ColumnFour.HeaderText = "Column Four"
        '
        'LabelOne
        '
        Me.LabelOne.Location = New System.Drawing.Point(434, 364)
        Me.LabelOne.Name = "LabelOne"
        Me.LabelOne.Size = New System.Drawing.Size(140, 24)
        Me.LabelOne.Text = "Label One"
        '
        'TextBoxOne
        '
        Me.TextBoxOne.Location = New System.Drawing.Point(580, 364)
        Me.TextBoxOne.Name = "TextBoxOne"
        Me.TextBoxOne.Size = New System.Drawing.Size(140, 24)
        '
        'TextBoxTwo
        '
        Me.TextBoxTwo.Location = New System.Drawing.Point(8, 528)
        Me.TextBoxTwo.Name = "TextBoxTwo"
        Me.TextBoxTwo.Size = New System.Drawing.Size(140, 24)
        '
        'PanelOne
        '
        Me.PanelOne.Controls.Add(Me.TextBoxThree)
        Me.PanelOne.Controls.Add(Me.LabelTwo)
        Me.PanelOne.Controls.Add(Me.TextBoxFour)
        Me.PanelOne.Controls.Add(Me.LabelThree)
        Me.PanelOne.Controls.Add(Me.TextBoxFive)
        Me.PanelOne.Controls.Add(Me.CheckBoxOne)
        Me.PanelOne.Location = New System.Drawing.Point(8, 2808)
        Me.PanelOne.Name = "PanelOne"
        Me.PanelOne.Size = New System.Drawing.Size(738, 68)
        '
        'TextBoxThree
        '
        Me.TextBoxThree.Location = New System.Drawing.Point(8, 8)
        Me.TextBoxThree.Name = "TextBoxThree"
        Me.TextBoxThree.Size = New System.Drawing.Size(140, 24)
        '
        'LabelTwo
        '
        Me.LabelTwo.Location = New System.Drawing.Point(154, 8)
        Me.LabelTwo.Name = "LabelTwo"
        Me.LabelTwo.Size = New System.Drawing.Size(140, 24)
        Me.LabelTwo.Text = "Label Two"
        '
        'TextBoxFour
        '
        Me.TextBoxFour.Location = New System.Drawing.Point(300, 8)
        Me.TextBoxFour.Name = "TextBoxFour"
        Me.TextBoxFour.Size = New System.Drawing.Size(140, 24)
        '
        'LabelThree
        '
        Me.LabelThree.Location = New System.Drawing.Point(446, 8)
        Me.LabelThree.Name = "LabelThree"
        Me.LabelThree.Size = New System.Drawing.Size(140, 24)
        Me.LabelThree.Text = "Label Three"
        '
        'TextBoxFive
        '
        Me.TextBoxFive.Location = New System.Drawing.Point(592, 8)
        Me.TextBoxFive.Name = "TextBoxFive"
        Me.TextBoxFive.Size = New System.Drawing.Size(140, 24)
        '
        'CheckBoxOne
        '
        Me.CheckBoxOne.Location = New System.Drawing.Point(8, 36)
        Me.CheckBoxOne.Name = "CheckBoxOne"
        Me.CheckBoxOne.Size = New System.Drawing.Size(140, 24)
        Me.CheckBoxOne.Text = "Check Box One"
        '
        'TabPageOne
        '
        Me.TabPageOne.Controls.Add(Me.PanelTwo)
        Me.TabPageOne.Controls.Add(Me.GroupBoxOne)
        Me.TabPageOne.Controls.Add(Me.GroupBoxThree)
        Me.TabPageOne.Controls.Add(Me.PanelFour)
        Me.TabPageOne.Controls.Add(Me.PanelFive)
        Me.TabPageOne.Controls.Add(Me.GroupBoxFour)
        Me.TabPageOne.Controls.Add(Me.AashtoDetailsGroup)
        Me.TabPageOne.Controls.Add(Me.PanelSeven)
        Me.TabPageOne.Controls.Add(Me.AccidentalEc7Panel)
        Me.TabPageOne.Controls.Add(Me.FloodFactorsPanel)
        Me.TabPageOne.Location = New System.Drawing.Point(4, 22)
        Me.TabPageOne.Name = "TabPageOne"
        Me.TabPageOne.Size = New System.Drawing.Size(754, 1164)
        Me.TabPageOne.AutoScroll = True
        Me.TabPageOne.Text = "Tab Page One"
        '
        'PanelTwo
        '
        Me.PanelTwo.Controls.Add(Me.LabelFour)
        Me.PanelTwo.Controls.Add(Me.TextBoxSix)
        Me.PanelTwo.Controls.Add(Me.HasAdditionalPhiCheck)
        Me.PanelTwo.Controls.Add(Me.LabelFive)
        Me.PanelTwo.Controls.Add(Me.TextBoxSeven)
        Me.PanelTwo.Location = New System.Drawing.Point(8, 8)
        Me.PanelTwo.Name = "PanelTwo"
        Me.PanelTwo.Size = New System.Drawing.Size(738, 60)
        '
        'LabelFour
        '
        Me.LabelFour.Location = New System.Drawing.Point(8, 8)
        Me.LabelFour.Name = "LabelFour"
        Me.LabelFour.Size = New System.Drawing.Size(140, 24)
        Me.LabelFour.Text = "Label Four"
        '
        'TextBoxSix
        '
        Me.TextBoxSix.Location = New System.Drawing.Point(154, 8)
        Me.TextBoxSix.Name = "TextBoxSix"
        Me.TextBoxSix.Size = New System.Drawing.Size(140, 24)
        '
        'HasAdditionalPhiCheck
        '
        Me.HasAdditionalPhiCheck.Location = New System.Drawing.Point(300, 8)
        Me.HasAdditionalPhiCheck.Name = "HasAdditionalPhiCheck"
        Me.HasAdditionalPhiCheck.Size = New System.Drawing.Size(140, 24)
        Me.HasAdditionalPhiCheck.Text = "Has Additional Phi"
        '
        'LabelFive
        '
        Me.LabelFive.Location = New System.Drawing.Point(446, 8)
        Me.LabelFive.Name = "LabelFive"
        Me.LabelFive.Size = New System.Drawing.Size(140, 24)
        Me.LabelFive.Text = "Label Five"
        '
        'TextBoxSeven
        '
        Me.TextBoxSeven.Location = New System.Drawing.Point(592, 8)
        Me.TextBoxSeven.Name = "TextBoxSeven"
        Me.TextBoxSeven.Size = New System.Drawing.Size(140, 24)
        '
        'GroupBoxOne
        '
        Me.GroupBoxOne.Controls.Add(Me.GroupBoxTwo)
        Me.GroupBoxOne.Location = New System.Drawing.Point(8, 76)
        Me.GroupBoxOne.Name = "GroupBoxOne"
        Me.GroupBoxOne.Size = New System.Drawing.Size(498, 172)
        Me.GroupBoxOne.Text = "Group Box One"
        '
        'GroupBoxTwo
        '
        Me.GroupBoxTwo.Controls.Add(Me.PanelThree)
        Me.GroupBoxTwo.Location = New System.Drawing.Point(8, 20)
        Me.GroupBoxTwo.Name = "GroupBoxTwo"
        Me.GroupBoxTwo.Size = New System.Drawing.Size(482, 144)
        Me.GroupBoxTwo.Text = "Group Box Two"
        '
        'PanelThree
        '
        Me.PanelThree.Controls.Add(Me.PileRList)
        Me.PanelThree.Controls.Add(Me.PileRDeleteButton)
        Me.PanelThree.Controls.Add(Me.PileRAddButton)
        Me.PanelThree.Location = New System.Drawing.Point(8, 20)
        Me.PanelThree.Name = "PanelThree"
        Me.PanelThree.Size = New System.Drawing.Size(466, 116)
        '
        'PileRList
        '
        Me.PileRList.Location = New System.Drawing.Point(8, 8)
        Me.PileRList.Name = "PileRList"
        Me.PileRList.Size = New System.Drawing.Size(160, 100)
        '
        'PileRDeleteButton
        '
        Me.PileRDeleteButton.Location = New System.Drawing.Point(174, 8)
        Me.PileRDeleteButton.Name = "PileRDeleteButton"
        Me.PileRDeleteButton.Size = New System.Drawing.Size(140, 24)
        Me.PileRDeleteButton.Text = "Pile RDelete"
        '
        'PileRAddButton
        '
        Me.PileRAddButton.Location = New System.Drawing.Point(320, 8)
        Me.PileRAddButton.Name = "PileRAddButton"
        Me.PileRAddButton.Size = New System.Drawing.Size(140, 24)
        Me.PileRAddButton.Text = "Pile RAdd"
        '
        'GroupBoxThree
        '
        Me.GroupBoxThree.Controls.Add(Me.LabelSix)
        Me.GroupBoxThree.Controls.Add(Me.PileTypeCombo)
        Me.GroupBoxThree.Location = New System.Drawing.Point(8, 256)
        Me.GroupBoxThree.Name = "GroupBoxThree"
        Me.GroupBoxThree.Size = New System.Drawing.Size(300, 60)
        Me.GroupBoxThree.Text = "Group Box Three"
        '
        'LabelSix
        '
        Me.LabelSix.Location = New System.Drawing.Point(8, 20)
        Me.LabelSix.Name = "LabelSix"
        Me.LabelSix.Size = New System.Drawing.Size(140, 24)
        Me.LabelSix.Text = "Label Six"
        '
        'PileTypeCombo
        '
        Me.PileTypeCombo.Location = New System.Drawing.Point(154, 20)
        Me.PileTypeCombo.Name = "PileTypeCombo"
        Me.PileTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'PanelFour
        '
        Me.PanelFour.Controls.Add(Me.PileRGrid)
        Me.PanelFour.Controls.Add(Me.AddNewPileRButton)
        Me.PanelFour.Location = New System.Drawing.Point(8, 324)
        Me.PanelFour.Name = "PanelFour"
        Me.PanelFour.Size = New System.Drawing.Size(580, 176)
        '
        'PileRGrid
        '
        Me.PileRGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PileRColumnOne, Me.PileRColumnTwo, Me.PileRColumnThree, Me.PileRColumnFour, Me.PileRColumnFive})
        Me.PileRGrid.Location = New System.Drawing.Point(8, 8)
        Me.PileRGrid.Name = "PileRGrid"
        Me.PileRGrid.Size = New System.Drawing.Size(420, 160)
        '
        'PileRColumnOne
        '
        Me.PileRColumnOne.Name = "PileRColumnOne"
        Me.PileRColumnOne.HeaderText = "Pile RColumn One"
        '
        'PileRColumnTwo
        '
        Me.PileRColumnTwo.Name = "PileRColumnTwo"
        Me.PileRColumnTwo.HeaderText = "Pile RColumn Two"
        '
        'PileRColumnThree
        '
        Me.PileRColumnThree.Name = "PileRColumnThree"
        Me.PileRColumnThree.HeaderText = "Pile RColumn Three"
        '
        'PileRColumnFour
        '
        Me.PileRColumnFour.Name = "PileRColumnFour"
        Me.PileRColumnFour.HeaderText = "Pile RColumn Four"
        '
        'PileRColumnFive
        '
        Me.PileRColumnFive.Name = "PileRColumnFive"
        Me.PileRColumnFive.HeaderText = "Pile RColumn Five"
        '
        'AddNewPileRButton
        '
        Me.AddNewPileRButton.Location = New System.Drawing.Point(434, 8)
        Me.AddNewPileRButton.Name = "AddNewPileRButton"
        Me.AddNewPileRButton.Size = New System.Drawing.Size(140, 24)
        Me.AddNewPileRButton.Text = "Add New Pile R"
        '
        'ErrorProvider
        '
        '
        'PanelFive
        '
        Me.PanelFive.Location = New System.Drawing.Point(8, 508)
        Me.PanelFive.Name = "PanelFive"
        Me.PanelFive.Size = New System.Drawing.Size(120, 60)
        '
        'GroupBoxFour
        '
        Me.GroupBoxFour.Controls.Add(Me.GroupBoxFive)
        Me.GroupBoxFour.Location = New System.Drawing.Point(8, 576)
        Me.GroupBoxFour.Name = "GroupBoxFour"
        Me.GroupBoxFour.Size = New System.Drawing.Size(498, 172)
        Me.GroupBoxFour.Text = "Group Box Four"
        '
        'GroupBoxFive
        '
        Me.GroupBoxFive.Controls.Add(Me.PanelSix)
        Me.GroupBoxFive.Location = New System.Drawing.Point(8, 20)
        Me.GroupBoxFive.Name = "GroupBoxFive"
        Me.GroupBoxFive.Size = New System.Drawing.Size(482, 144)
        Me.GroupBoxFive.Text = "Group Box Five"
        '
        'PanelSix
        '
        Me.PanelSix.Controls.Add(Me.AashtoPileList)
        Me.PanelSix.Controls.Add(Me.PileAashtoDeleteButton)
        Me.PanelSix.Controls.Add(Me.PileAashtoAddButton)
        Me.PanelSix.Location = New System.Drawing.Point(8, 20)
        Me.PanelSix.Name = "PanelSix"
        Me.PanelSix.Size = New System.Drawing.Size(466, 116)
        '
        'AashtoPileList
        '
        Me.AashtoPileList.Location = New System.Drawing.Point(8, 8)
        Me.AashtoPileList.Name = "AashtoPileList"
        Me.AashtoPileList.Size = New System.Drawing.Size(160, 100)
        '
        'PileAashtoDeleteButton
        '
        Me.PileAashtoDeleteButton.Location = New System.Drawing.Point(174, 8)
        Me.PileAashtoDeleteButton.Name = "PileAashtoDeleteButton"
        Me.PileAashtoDeleteButton.Size = New System.Drawing.Size(140, 24)
        Me.PileAashtoDeleteButton.Text = "Pile Aashto Delete"
        '
        'PileAashtoAddButton
        '
        Me.PileAashtoAddButton.Location = New System.Drawing.Point(320, 8)
        Me.PileAashtoAddButton.Name = "PileAashtoAddButton"
        Me.PileAashtoAddButton.Size = New System.Drawing.Size(140, 24)
        Me.PileAashtoAddButton.Text = "Pile Aashto Add"
        '
        'AashtoDetailsGroup
        '
        Me.AashtoDetailsGroup.Controls.Add(Me.AashtoSetGrid)
        Me.AashtoDetailsGroup.Controls.Add(Me.SaveButton)
        Me.AashtoDetailsGroup.Location = New System.Drawing.Point(8, 756)
        Me.AashtoDetailsGroup.Name = "AashtoDetailsGroup"
        Me.AashtoDetailsGroup.Size = New System.Drawing.Size(580, 188)
        Me.AashtoDetailsGroup.Text = "Aashto Details"
        '
        'AashtoSetGrid
        '
        Me.AashtoSetGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PileAashtoColumnOne, Me.PileAashtoColumnTwo, Me.PileAashtoColumnThree, Me.PileAashtoColumnFour, Me.PileAashtoColumnFive})
        Me.AashtoSetGrid.Location = New System.Drawing.Point(8, 20)
        Me.AashtoSetGrid.Name = "AashtoSetGrid"
        Me.AashtoSetGrid.Size = New System.Drawing.Size(420, 160)
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(434, 20)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(140, 24)
        Me.SaveButton.Text = "Save"
        '
        'PanelSeven
        '
        Me.PanelSeven.Controls.Add(Me.AashtoTypeCombo)
        Me.PanelSeven.Controls.Add(Me.LabelSeven)
        Me.PanelSeven.Controls.Add(Me.AashtoSetPileDefaultButton)
        Me.PanelSeven.Controls.Add(Me.HasAccidentalEc7Check)
        Me.PanelSeven.Location = New System.Drawing.Point(8, 952)
        Me.PanelSeven.Name = "PanelSeven"
        Me.PanelSeven.Size = New System.Drawing.Size(592, 60)
        '
        'AashtoTypeCombo
        '
        Me.AashtoTypeCombo.Location = New System.Drawing.Point(8, 8)
        Me.AashtoTypeCombo.Name = "AashtoTypeCombo"
        Me.AashtoTypeCombo.Size = New System.Drawing.Size(140, 24)
        '
        'LabelSeven
        '
        Me.LabelSeven.Location = New System.Drawing.Point(154, 8)
        Me.LabelSeven.Name = "LabelSeven"
        Me.LabelSeven.Size = New System.Drawing.Size(140, 24)
        Me.LabelSeven.Text = "Label Seven"
        '
        'PileAashtoColumnOne
        '
        Me.PileAashtoColumnOne.Name = "PileAashtoColumnOne"
        Me.PileAashtoColumnOne.HeaderText = "Pile Aashto Column One"
        '
        'PileAashtoColumnTwo
        '
        Me.PileAashtoColumnTwo.Name = "PileAashtoColumnTwo"
        Me.PileAashtoColumnTwo.HeaderText = "Pile Aashto Column Two"
        '
        'PileAashtoColumnThree
        '
        Me.PileAashtoColumnThree.Name = "PileAashtoColumnThree"
        Me.PileAashtoColumnThree.HeaderText = "Pile Aashto Column Three"
        '
        'PileAashtoColumnFour
        '
        Me.PileAashtoColumnFour.Name = "PileAashtoColumnFour"
        Me.PileAashtoColumnFour.HeaderText = "Pile Aashto Column Four"
        '
        'PileAashtoColumnFive
        '
        Me.PileAashtoColumnFive.Name = "PileAashtoColumnFive"
        Me.PileAashtoColumnFive.HeaderText = "Pile Aashto Column Five"
        '
        'AashtoSetPileDefaultButton
        '
        Me.AashtoSetPileDefaultButton.Location = New System.Drawing.Point(300, 8)
        Me.AashtoSetPileDefaultButton.Name = "AashtoSetPileDefaultButton"
        Me.AashtoSetPileDefaultButton.Size = New System.Drawing.Size(140, 24)
        Me.AashtoSetPileDefaultButton.Text = "Aashto Set Pile Default"
        '
        'HasAccidentalEc7Check
        '
        Me.HasAccidentalEc7Check.Location = New System.Drawing.Point(446, 8)
        Me.HasAccidentalEc7Check.Name = "HasAccidentalEc7Check"
        Me.HasAccidentalEc7Check.Size = New System.Drawing.Size(140, 24)
        Me.HasAccidentalEc7Check.Text = "Has Accidental Ec7"
        '
        'AccidentalEc7Panel
        '
        Me.AccidentalEc7Panel.Controls.Add(Me.TextBoxEight)
        Me.AccidentalEc7Panel.Controls.Add(Me.TextBoxNine)
        Me.AccidentalEc7Panel.Location = New System.Drawing.Point(8, 1020)
        Me.AccidentalEc7Panel.Name = "AccidentalEc7Panel"
        Me.AccidentalEc7Panel.Size = New System.Drawing.Size(300, 60)
        '
        'TextBoxEight
        '
        Me.TextBoxEight.Location = New System.Drawing.Point(8, 8)
        Me.TextBoxEight.Name = "TextBoxEight"
        Me.TextBoxEight.Size = New System.Drawing.Size(140, 24)
        '
        'TextBoxNine
        '
        Me.TextBoxNine.Location = New System.Drawing.Point(154, 8)
        Me.TextBoxNine.Name = "TextBoxNine"
        Me.TextBoxNine.Size = New System.Drawing.Size(140, 24)
        '
        'FloodFactorsPanel
        '
        Me.FloodFactorsPanel.Controls.Add(Me.FloodFactorsCheck)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodTextBox1)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodLabel1)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodTextBox2)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodLabel2)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodLabel3)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodTextBox3)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodLabel4)
        Me.FloodFactorsPanel.Controls.Add(Me.FloodTextBox4)
        Me.FloodFactorsPanel.Location = New System.Drawing.Point(8, 1088)
        Me.FloodFactorsPanel.Name = "FloodFactorsPanel"
        Me.FloodFactorsPanel.Size = New System.Drawing.Size(738, 68)
        '
        'FloodFactorsCheck
        '
        Me.FloodFactorsCheck.Location = New System.Drawing.Point(8, 8)
        Me.FloodFactorsCheck.Name = "FloodFactorsCheck"
        Me.FloodFactorsCheck.Size = New System.Drawing.Size(140, 24)
        Me.FloodFactorsCheck.Text = "Flood Factors"
        '
        'FloodTextBox1
        '
        Me.FloodTextBox1.Location = New System.Drawing.Point(154, 8)
        Me.FloodTextBox1.Name = "FloodTextBox1"
        Me.FloodTextBox1.Size = New System.Drawing.Size(140, 24)
        '
        'FloodLabel1
        '
        Me.FloodLabel1.Location = New System.Drawing.Point(300, 8)
        Me.FloodLabel1.Name = "FloodLabel1"
        Me.FloodLabel1.Size = New System.Drawing.Size(140, 24)
        Me.FloodLabel1.Text = "Flood 1"
        '
        'FloodTextBox2
        '
        Me.FloodTextBox2.Location = New System.Drawing.Point(446, 8)
        Me.FloodTextBox2.Name = "FloodTextBox2"
        Me.FloodTextBox2.Size = New System.Drawing.Size(140, 24)
        '
        'FloodLabel2
        '
        Me.FloodLabel2.Location = New System.Drawing.Point(592, 8)
        Me.FloodLabel2.Name = "FloodLabel2"
        Me.FloodLabel2.Size = New System.Drawing.Size(140, 24)
        Me.FloodLabel2.Text = "Flood 2"
        '
        'FloodLabel3
        '
        Me.FloodLabel3.Location = New System.Drawing.Point(8, 36)
        Me.FloodLabel3.Name = "FloodLabel3"
        Me.FloodLabel3.Size = New System.Drawing.Size(140, 24)
        Me.FloodLabel3.Text = "Flood 3"
        '
        'FloodTextBox3
        '
        Me.FloodTextBox3.Location = New System.Drawing.Point(154, 36)
        Me.FloodTextBox3.Name = "FloodTextBox3"
        Me.FloodTextBox3.Size = New System.Drawing.Size(140, 24)
        '
        'FloodLabel4
        '
        Me.FloodLabel4.Location = New System.Drawing.Point(300, 36)
        Me.FloodLabel4.Name = "FloodLabel4"
        Me.FloodLabel4.Size = New System.Drawing.Size(140, 24)
        Me.FloodLabel4.Text = "Flood 4"
        '
        'FloodTextBox4
        '
        Me.FloodTextBox4.Location = New System.Drawing.Point(446, 36)
        Me.FloodTextBox4.Name = "FloodTextBox4"
        Me.FloodTextBox4.Size = New System.Drawing.Size(140, 24)
        '
        'As1170Tab
        '
        Me.As1170Tab.Controls.Add(Me.As1170Panel)
        Me.As1170Tab.Controls.Add(Me.As1170Group)
        Me.As1170Tab.Location = New System.Drawing.Point(4, 22)
        Me.As1170Tab.Name = "As1170Tab"
        Me.As1170Tab.Size = New System.Drawing.Size(754, 416)
        Me.As1170Tab.AutoScroll = True
        Me.As1170Tab.Text = "As1170"
        '
        'As1170Panel
        '
        Me.As1170Panel.Controls.Add(Me.HasAs1170Check)
        Me.As1170Panel.Location = New System.Drawing.Point(8, 8)
        Me.As1170Panel.Name = "As1170Panel"
        Me.As1170Panel.Size = New System.Drawing.Size(154, 60)
        '
        'HasAs1170Check
        '
        Me.HasAs1170Check.Location = New System.Drawing.Point(8, 8)
        Me.HasAs1170Check.Name = "HasAs1170Check"
        Me.HasAs1170Check.Size = New System.Drawing.Size(140, 24)
        Me.HasAs1170Check.Text = "Has As1170"
        '
        'As1170Group
        '
        Me.As1170Group.Controls.Add(Me.As1170HeaderLabel)
        Me.As1170Group.Controls.Add(Me.FloorsDistributedMinBox)
        Me.As1170Group.Controls.Add(Me.FloorsDistributedLabel)
        Me.As1170Group.Controls.Add(Me.FloorsDistributedMaxBox)
        Me.As1170Group.Controls.Add(Me.FloorsStorageOtherMinBox)
        Me.As1170Group.Controls.Add(Me.FloorsStorageOtherLabel)
        Me.As1170Group.Controls.Add(Me.FloorsStorageOtherMaxBox)
        Me.As1170Group.Controls.Add(Me.RoofsUsedFloorActMinBox)
        Me.As1170Group.Controls.Add(Me.RoofsUsedFloorActLabel)
        Me.As1170Group.Controls.Add(Me.RoofsUsedFloorActMaxBox)
        Me.As1170Group.Controls.Add(Me.RoofsOtherMinBox)
        Me.As1170Group.Controls.Add(Me.RoofsOtherLabel)
        Me.As1170Group.Controls.Add(Me.RoofsOtherMaxBox)
        Me.As1170Group.Controls.Add(Me.FloorsConcentratedMinBox)
        Me.As1170Group.Controls.Add(Me.FloorsConcentratedLabel)
        Me.As1170Group.Controls.Add(Me.FloorsConcentratedMaxBox)
        Me.As1170Group.Controls.Add(Me.FloorsDomesticMinBox)
        Me.As1170Group.Controls.Add(Me.FloorsDomesticLabel)
        Me.As1170Group.Controls.Add(Me.FloorsDomesticMaxBox)
        Me.As1170Group.Controls.Add(Me.BalustradesMinBox)
        Me.As1170Group.Controls.Add(Me.BalustradesLabel)
        Me.As1170Group.Controls.Add(Me.BalustradesMaxBox)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedOtherMinBox)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedOtherLabel)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedOtherMaxBox)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedUsedFloorActMinBox)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedUsedFloorActLabel)
        Me.As1170Group.Controls.Add(Me.RoofsConcentratedUsedFloorActMaxBox)
        Me.As1170Group.Controls.Add(Me.MachineTareMinBox)
        Me.As1170Group.Controls.Add(Me.MachineTareLabel)
        Me.As1170Group.Controls.Add(Me.MachineTareMaxBox)
        Me.As1170Group.Controls.Add(Me.FactorIMinBox)
        Me.As1170Group.Controls.Add(Me.FactorILabel)
        Me.As1170Group.Controls.Add(Me.FactorIMaxBox)
        Me.As1170Group.Controls.Add(Me.FactorHMinBox)
        Me.As1170Group.Controls.Add(Me.FactorHLabel)
        Me.As1170Group.Controls.Add(Me.FactorHMaxBox)
        Me.As1170Group.Controls.Add(Me.FactorJMinBox)
        Me.As1170Group.Controls.Add(Me.FactorJLabel)
        Me.As1170Group.Controls.Add(Me.FactorJMaxBox)
        Me.As1170Group.Controls.Add(Me.FactorKMinBox)
        Me.As1170Group.Controls.Add(Me.FactorKLabel)
        Me.As1170Group.Controls.Add(Me.FactorKMaxBox)
        Me.As1170Group.Controls.Add(Me.FactorLMinBox)
        Me.As1170Group.Controls.Add(Me.FactorLLabel)
        Me.As1170Group.Controls.Add(Me.FactorLMaxBox)
        Me.As1170Group.Controls.Add(Me.TextBox73)
        Me.As1170Group.Controls.Add(Me.Label74)
        Me.As1170Group.Controls.Add(Me.TextBox74)
        Me.As1170Group.Controls.Add(Me.Label75)
        Me.As1170Group.Controls.Add(Me.Label76)
        Me.As1170Group.Controls.Add(Me.TextBox75)
        Me.As1170Group.Controls.Add(Me.Label77)
        Me.As1170Group.Controls.Add(Me.TextBox76)
        Me.As1170Group.Location = New System.Drawing.Point(8, 76)
        Me.As1170Group.Name = "As1170Group"
        Me.As1170Group.Size = New System.Drawing.Size(738, 332)
        Me.As1170Group.Text = "As1170"
        '
        'As1170HeaderLabel
        '
        Me.As1170HeaderLabel.Location = New System.Drawing.Point(8, 20)
        Me.As1170HeaderLabel.Name = "As1170HeaderLabel"
        Me.As1170HeaderLabel.Size = New System.Drawing.Size(140, 24)
        Me.As1170HeaderLabel.Text = "As1170 Header"
        '
        'FloorsDistributedMinBox
        '
        Me.FloorsDistributedMinBox.Location = New System.Drawing.Point(154, 20)
        Me.FloorsDistributedMinBox.Name = "FloorsDistributedMinBox"
        Me.FloorsDistributedMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsDistributedLabel
        '
        Me.FloorsDistributedLabel.Location = New System.Drawing.Point(300, 20)
        Me.FloorsDistributedLabel.Name = "FloorsDistributedLabel"
        Me.FloorsDistributedLabel.Size = New System.Drawing.Size(140, 24)
        Me.FloorsDistributedLabel.Text = "Floors Distributed"
        '
        'FloorsDistributedMaxBox
        '
        Me.FloorsDistributedMaxBox.Location = New System.Drawing.Point(446, 20)
        Me.FloorsDistributedMaxBox.Name = "FloorsDistributedMaxBox"
        Me.FloorsDistributedMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsStorageOtherMinBox
        '
        Me.FloorsStorageOtherMinBox.Location = New System.Drawing.Point(592, 20)
        Me.FloorsStorageOtherMinBox.Name = "FloorsStorageOtherMinBox"
        Me.FloorsStorageOtherMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsStorageOtherLabel
        '
        Me.FloorsStorageOtherLabel.Location = New System.Drawing.Point(8, 48)
        Me.FloorsStorageOtherLabel.Name = "FloorsStorageOtherLabel"
        Me.FloorsStorageOtherLabel.Size = New System.Drawing.Size(140, 24)
        Me.FloorsStorageOtherLabel.Text = "Floors Storage Other"
        '
        'FloorsStorageOtherMaxBox
        '
        Me.FloorsStorageOtherMaxBox.Location = New System.Drawing.Point(154, 48)
        Me.FloorsStorageOtherMaxBox.Name = "FloorsStorageOtherMaxBox"
        Me.FloorsStorageOtherMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsUsedFloorActMinBox
        '
        Me.RoofsUsedFloorActMinBox.Location = New System.Drawing.Point(300, 48)
        Me.RoofsUsedFloorActMinBox.Name = "RoofsUsedFloorActMinBox"
        Me.RoofsUsedFloorActMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsUsedFloorActLabel
        '
        Me.RoofsUsedFloorActLabel.Location = New System.Drawing.Point(446, 48)
        Me.RoofsUsedFloorActLabel.Name = "RoofsUsedFloorActLabel"
        Me.RoofsUsedFloorActLabel.Size = New System.Drawing.Size(140, 24)
        Me.RoofsUsedFloorActLabel.Text = "Roofs Used Floor Act"
        '
        'RoofsUsedFloorActMaxBox
        '
        Me.RoofsUsedFloorActMaxBox.Location = New System.Drawing.Point(592, 48)
        Me.RoofsUsedFloorActMaxBox.Name = "RoofsUsedFloorActMaxBox"
        Me.RoofsUsedFloorActMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsOtherMinBox
        '
        Me.RoofsOtherMinBox.Location = New System.Drawing.Point(8, 76)
        Me.RoofsOtherMinBox.Name = "RoofsOtherMinBox"
        Me.RoofsOtherMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsOtherLabel
        '
        Me.RoofsOtherLabel.Location = New System.Drawing.Point(154, 76)
        Me.RoofsOtherLabel.Name = "RoofsOtherLabel"
        Me.RoofsOtherLabel.Size = New System.Drawing.Size(140, 24)
        Me.RoofsOtherLabel.Text = "Roofs Other"
        '
        'RoofsOtherMaxBox
        '
        Me.RoofsOtherMaxBox.Location = New System.Drawing.Point(300, 76)
        Me.RoofsOtherMaxBox.Name = "RoofsOtherMaxBox"
        Me.RoofsOtherMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsConcentratedMinBox
        '
        Me.FloorsConcentratedMinBox.Location = New System.Drawing.Point(446, 76)
        Me.FloorsConcentratedMinBox.Name = "FloorsConcentratedMinBox"
        Me.FloorsConcentratedMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsConcentratedLabel
        '
        Me.FloorsConcentratedLabel.Location = New System.Drawing.Point(592, 76)
        Me.FloorsConcentratedLabel.Name = "FloorsConcentratedLabel"
        Me.FloorsConcentratedLabel.Size = New System.Drawing.Size(140, 24)
        Me.FloorsConcentratedLabel.Text = "Floors Concentrated"
        '
        'FloorsConcentratedMaxBox
        '
        Me.FloorsConcentratedMaxBox.Location = New System.Drawing.Point(8, 104)
        Me.FloorsConcentratedMaxBox.Name = "FloorsConcentratedMaxBox"
        Me.FloorsConcentratedMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsDomesticMinBox
        '
        Me.FloorsDomesticMinBox.Location = New System.Drawing.Point(154, 104)
        Me.FloorsDomesticMinBox.Name = "FloorsDomesticMinBox"
        Me.FloorsDomesticMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FloorsDomesticLabel
        '
        Me.FloorsDomesticLabel.Location = New System.Drawing.Point(300, 104)
        Me.FloorsDomesticLabel.Name = "FloorsDomesticLabel"
        Me.FloorsDomesticLabel.Size = New System.Drawing.Size(140, 24)
        Me.FloorsDomesticLabel.Text = "Floors Domestic"
        '
        'FloorsDomesticMaxBox
        '
        Me.FloorsDomesticMaxBox.Location = New System.Drawing.Point(446, 104)
        Me.FloorsDomesticMaxBox.Name = "FloorsDomesticMaxBox"
        Me.FloorsDomesticMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'BalustradesMinBox
        '
        Me.BalustradesMinBox.Location = New System.Drawing.Point(592, 104)
        Me.BalustradesMinBox.Name = "BalustradesMinBox"
        Me.BalustradesMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'BalustradesLabel
        '
        Me.BalustradesLabel.Location = New System.Drawing.Point(8, 132)
        Me.BalustradesLabel.Name = "BalustradesLabel"
        Me.BalustradesLabel.Size = New System.Drawing.Size(140, 24)
        Me.BalustradesLabel.Text = "Balustrades"
        '
        'BalustradesMaxBox
        '
        Me.BalustradesMaxBox.Location = New System.Drawing.Point(154, 132)
        Me.BalustradesMaxBox.Name = "BalustradesMaxBox"
        Me.BalustradesMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsConcentratedOtherMinBox
        '
        Me.RoofsConcentratedOtherMinBox.Location = New System.Drawing.Point(300, 132)
        Me.RoofsConcentratedOtherMinBox.Name = "RoofsConcentratedOtherMinBox"
        Me.RoofsConcentratedOtherMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsConcentratedOtherLabel
        '
        Me.RoofsConcentratedOtherLabel.Location = New System.Drawing.Point(446, 132)
        Me.RoofsConcentratedOtherLabel.Name = "RoofsConcentratedOtherLabel"
        Me.RoofsConcentratedOtherLabel.Size = New System.Drawing.Size(140, 24)
        Me.RoofsConcentratedOtherLabel.Text = "Roofs Concentrated Other"
        '
        'RoofsConcentratedOtherMaxBox
        '
        Me.RoofsConcentratedOtherMaxBox.Location = New System.Drawing.Point(592, 132)
        Me.RoofsConcentratedOtherMaxBox.Name = "RoofsConcentratedOtherMaxBox"
        Me.RoofsConcentratedOtherMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsConcentratedUsedFloorActMinBox
        '
        Me.RoofsConcentratedUsedFloorActMinBox.Location = New System.Drawing.Point(8, 160)
        Me.RoofsConcentratedUsedFloorActMinBox.Name = "RoofsConcentratedUsedFloorActMinBox"
        Me.RoofsConcentratedUsedFloorActMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'RoofsConcentratedUsedFloorActLabel
        '
        Me.RoofsConcentratedUsedFloorActLabel.Location = New System.Drawing.Point(154, 160)
        Me.RoofsConcentratedUsedFloorActLabel.Name = "RoofsConcentratedUsedFloorActLabel"
        Me.RoofsConcentratedUsedFloorActLabel.Size = New System.Drawing.Size(140, 24)
        Me.RoofsConcentratedUsedFloorActLabel.Text = "Roofs Concentrated Used Floor Act"
        '
        'RoofsConcentratedUsedFloorActMaxBox
        '
        Me.RoofsConcentratedUsedFloorActMaxBox.Location = New System.Drawing.Point(300, 160)
        Me.RoofsConcentratedUsedFloorActMaxBox.Name = "RoofsConcentratedUsedFloorActMaxBox"
        Me.RoofsConcentratedUsedFloorActMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'MachineTareMinBox
        '
        Me.MachineTareMinBox.Location = New System.Drawing.Point(446, 160)
        Me.MachineTareMinBox.Name = "MachineTareMinBox"
        Me.MachineTareMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'MachineTareLabel
        '
        Me.MachineTareLabel.Location = New System.Drawing.Point(592, 160)
        Me.MachineTareLabel.Name = "MachineTareLabel"
        Me.MachineTareLabel.Size = New System.Drawing.Size(140, 24)
        Me.MachineTareLabel.Text = "Machine Tare"
        '
        'MachineTareMaxBox
        '
        Me.MachineTareMaxBox.Location = New System.Drawing.Point(8, 188)
        Me.MachineTareMaxBox.Name = "MachineTareMaxBox"
        Me.MachineTareMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorIMinBox
        '
        Me.FactorIMinBox.Location = New System.Drawing.Point(154, 188)
        Me.FactorIMinBox.Name = "FactorIMinBox"
        Me.FactorIMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorILabel
        '
        Me.FactorILabel.Location = New System.Drawing.Point(300, 188)
        Me.FactorILabel.Name = "FactorILabel"
        Me.FactorILabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorILabel.Text = "Factor I"
        '
        'FactorIMaxBox
        '
        Me.FactorIMaxBox.Location = New System.Drawing.Point(446, 188)
        Me.FactorIMaxBox.Name = "FactorIMaxBox"
        Me.FactorIMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorHMinBox
        '
        Me.FactorHMinBox.Location = New System.Drawing.Point(592, 188)
        Me.FactorHMinBox.Name = "FactorHMinBox"
        Me.FactorHMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorHLabel
        '
        Me.FactorHLabel.Location = New System.Drawing.Point(8, 216)
        Me.FactorHLabel.Name = "FactorHLabel"
        Me.FactorHLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorHLabel.Text = "Factor H"
        '
        'FactorHMaxBox
        '
        Me.FactorHMaxBox.Location = New System.Drawing.Point(154, 216)
        Me.FactorHMaxBox.Name = "FactorHMaxBox"
        Me.FactorHMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorJMinBox
        '
        Me.FactorJMinBox.Location = New System.Drawing.Point(300, 216)
        Me.FactorJMinBox.Name = "FactorJMinBox"
        Me.FactorJMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorJLabel
        '
        Me.FactorJLabel.Location = New System.Drawing.Point(446, 216)
        Me.FactorJLabel.Name = "FactorJLabel"
        Me.FactorJLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorJLabel.Text = "Factor J"
        '
        'FactorJMaxBox
        '
        Me.FactorJMaxBox.Location = New System.Drawing.Point(592, 216)
        Me.FactorJMaxBox.Name = "FactorJMaxBox"
        Me.FactorJMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorKMinBox
        '
        Me.FactorKMinBox.Location = New System.Drawing.Point(8, 244)
        Me.FactorKMinBox.Name = "FactorKMinBox"
        Me.FactorKMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorKLabel
        '
        Me.FactorKLabel.Location = New System.Drawing.Point(154, 244)
        Me.FactorKLabel.Name = "FactorKLabel"
        Me.FactorKLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorKLabel.Text = "Factor K"
        '
        'FactorKMaxBox
        '
        Me.FactorKMaxBox.Location = New System.Drawing.Point(300, 244)
        Me.FactorKMaxBox.Name = "FactorKMaxBox"
        Me.FactorKMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorLMinBox
        '
        Me.FactorLMinBox.Location = New System.Drawing.Point(446, 244)
        Me.FactorLMinBox.Name = "FactorLMinBox"
        Me.FactorLMinBox.Size = New System.Drawing.Size(140, 24)
        '
        'FactorLLabel
        '
        Me.FactorLLabel.Location = New System.Drawing.Point(592, 244)
        Me.FactorLLabel.Name = "FactorLLabel"
        Me.FactorLLabel.Size = New System.Drawing.Size(140, 24)
        Me.FactorLLabel.Text = "Factor L"
        '
        'FactorLMaxBox
        '
        Me.FactorLMaxBox.Location = New System.Drawing.Point(8, 272)
        Me.FactorLMaxBox.Name = "FactorLMaxBox"
        Me.FactorLMaxBox.Size = New System.Drawing.Size(140, 24)
        '
        'TextBox73
        '
        Me.TextBox73.Location = New System.Drawing.Point(154, 272)
        Me.TextBox73.Name = "TextBox73"
        Me.TextBox73.Size = New System.Drawing.Size(140, 24)
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(300, 272)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(140, 24)
        Me.Label74.Text = "74"
        '
        'TextBox74
        '
        Me.TextBox74.Location = New System.Drawing.Point(446, 272)
        Me.TextBox74.Name = "TextBox74"
        Me.TextBox74.Size = New System.Drawing.Size(140, 24)
        '
        'Label75
        '
        Me.Label75.Location = New System.Drawing.Point(592, 272)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(140, 24)
        Me.Label75.Text = "75"
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(8, 300)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(140, 24)
        Me.Label76.Text = "76"
        '
        'TextBox75
        '
        Me.TextBox75.Location = New System.Drawing.Point(154, 300)
        Me.TextBox75.Name = "TextBox75"
        Me.TextBox75.Size = New System.Drawing.Size(140, 24)
        '
        'Label77
        '
        Me.Label77.Location = New System.Drawing.Point(300, 300)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(140, 24)
        Me.Label77.Text = "77"
        '
        'TextBox76
        '
        Me.TextBox76.Location = New System.Drawing.Point(446, 300)
        Me.TextBox76.Name = "TextBox76"
        Me.TextBox76.Size = New System.Drawing.Size(140, 24)
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.Panel46)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(754, 140)
        Me.TabPage10.AutoScroll = True
        Me.TabPage10.Text = "10"
        '
        'Panel46
        '
        Me.Panel46.Controls.Add(Me.Label78)
        Me.Panel46.Controls.Add(Me.Label79)
        Me.Panel46.Controls.Add(Me.Label80)
        Me.Panel46.Controls.Add(Me.Label81)
        Me.Panel46.Controls.Add(Me.Label82)
        Me.Panel46.Controls.Add(Me.Label83)
        Me.Panel46.Controls.Add(Me.Label84)
        Me.Panel46.Controls.Add(Me.Label85)
        Me.Panel46.Controls.Add(Me.Label86)
        Me.Panel46.Controls.Add(Me.Label87)
        Me.Panel46.Controls.Add(Me.Label88)
        Me.Panel46.Controls.Add(Me.Label89)
        Me.Panel46.Controls.Add(Me.Label90)
        Me.Panel46.Controls.Add(Me.Label91)
        Me.Panel46.Controls.Add(Me.Label92)
        Me.Panel46.Controls.Add(Me.Label93)
        Me.Panel46.Controls.Add(Me.TXT_Flood_and_Tsunami_FSMINCoastal)
        Me.Panel46.Controls.Add(Me.TXT_Flood_and_Tsunami_FSMaxCoastal)
        Me.Panel46.Controls.Add(Me.TXT_Flood_and_Tsunami_FSMaxInLand)
        Me.Panel46.Controls.Add(Me.TXT_Flood_and_Tsunami_FSMinInLand)
        Me.Panel46.Location = New System.Drawing.Point(8, 8)
        Me.Panel46.Name = "Panel46"
        Me.Panel46.Size = New System.Drawing.Size(738, 124)
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(8, 8)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(140, 24)
        Me.Label78.Text = "78"
        '
        'Label79
        '
        Me.Label79.Location = New System.Drawing.Point(154, 8)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(140, 24)
        Me.Label79.Text = "79"
        '
        'Label80
        '
        Me.Label80.Location = New System.Drawing.Point(300, 8)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(140, 24)
        Me.Label80.Text = "80"
        '
        'Label81
        '
        Me.Label81.Location = New System.Drawing.Point(446, 8)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(140, 24)
        Me.Label81.Text = "81"
        '
        'Label82
        '
        Me.Label82.Location = New System.Drawing.Point(592, 8)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(140, 24)
        Me.Label82.Text = "82"
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(8, 36)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(140, 24)
        Me.Label83.Text = "83"
        '
        'Label84
        '
        Me.Label84.Location = New System.Drawing.Point(154, 36)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(140, 24)
        Me.Label84.Text = "84"
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(300, 36)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(140, 24)
        Me.Label85.Text = "85"
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(446, 36)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(140, 24)
        Me.Label86.Text = "86"
        '
        'Label87
        '
        Me.Label87.Location = New System.Drawing.Point(592, 36)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(140, 24)
        Me.Label87.Text = "87"
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(8, 64)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(140, 24)
        Me.Label88.Text = "88"
        '
        'Label89
        '
        Me.Label89.Location = New System.Drawing.Point(154, 64)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(140, 24)
        Me.Label89.Text = "89"
        '
        'Label90
        '
        Me.Label90.Location = New System.Drawing.Point(300, 64)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(140, 24)
        Me.Label90.Text = "90"
        '
        'Label91
        '
        Me.Label91.Location = New System.Drawing.Point(446, 64)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(140, 24)
        Me.Label91.Text = "91"
        '
        'Label92
        '
        Me.Label92.Location = New System.Drawing.Point(592, 64)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(140, 24)
        Me.Label92.Text = "92"
        '
        'Label93
        '
        Me.Label93.Location = New System.Drawing.Point(8, 92)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(140, 24)
        Me.Label93.Text = "93"
        '
        'TXT_Flood_and_Tsunami_FSMINCoastal
        '
        Me.TXT_Flood_and_Tsunami_FSMINCoastal.Location = New System.Drawing.Point(154, 92)
        Me.TXT_Flood_and_Tsunami_FSMINCoastal.Name = "TXT_Flood_and_Tsunami_FSMINCoastal"
        Me.TXT_Flood_and_Tsunami_FSMINCoastal.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_Flood_and_Tsunami_FSMaxCoastal
        '
        Me.TXT_Flood_and_Tsunami_FSMaxCoastal.Location = New System.Drawing.Point(300, 92)
        Me.TXT_Flood_and_Tsunami_FSMaxCoastal.Name = "TXT_Flood_and_Tsunami_FSMaxCoastal"
        Me.TXT_Flood_and_Tsunami_FSMaxCoastal.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_Flood_and_Tsunami_FSMaxInLand
        '
        Me.TXT_Flood_and_Tsunami_FSMaxInLand.Location = New System.Drawing.Point(446, 92)
        Me.TXT_Flood_and_Tsunami_FSMaxInLand.Name = "TXT_Flood_and_Tsunami_FSMaxInLand"
        Me.TXT_Flood_and_Tsunami_FSMaxInLand.Size = New System.Drawing.Size(140, 24)
        '
        'TXT_Flood_and_Tsunami_FSMinInLand
        '
        Me.TXT_Flood_and_Tsunami_FSMinInLand.Location = New System.Drawing.Point(592, 92)
        Me.TXT_Flood_and_Tsunami_FSMinInLand.Name = "TXT_Flood_and_Tsunami_FSMinInLand"
        Me.TXT_Flood_and_Tsunami_FSMinInLand.Size = New System.Drawing.Size(140, 24)
        CType(Me.ExtendedAashtoGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExtendedBs6349Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoadCombGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PileRGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AashtoSetGrid, System.ComponentModel.ISupportInitialize).EndInit()
        '
        'FRM_UserLoadComb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(794, 700)
        Me.Controls.Add(Me.ElegantPanel)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.MainTabs)
        Me.Name = "FRM_UserLoadComb"
        Me.Panel46.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.As1170Group.ResumeLayout(False)
        Me.As1170Panel.ResumeLayout(False)
        Me.As1170Tab.ResumeLayout(False)
        Me.FloodFactorsPanel.ResumeLayout(False)
        Me.AccidentalEc7Panel.ResumeLayout(False)
        Me.PanelSeven.ResumeLayout(False)
        Me.AashtoDetailsGroup.ResumeLayout(False)
        Me.PanelSix.ResumeLayout(False)
        Me.GroupBoxFive.ResumeLayout(False)
        Me.GroupBoxFour.ResumeLayout(False)
        Me.PanelFour.ResumeLayout(False)
        Me.GroupBoxThree.ResumeLayout(False)
        Me.PanelThree.ResumeLayout(False)
        Me.GroupBoxTwo.ResumeLayout(False)
        Me.GroupBoxOne.ResumeLayout(False)
        Me.PanelTwo.ResumeLayout(False)
        Me.TabPageOne.ResumeLayout(False)
        Me.PanelOne.ResumeLayout(False)
        Me.SoilReinfGeoPanel.ResumeLayout(False)
        Me.SoilReinfPanel.ResumeLayout(False)
        Me.NailPanel.ResumeLayout(False)
        Me.GravityWallPanel.ResumeLayout(False)
        Me.GravityPanel.ResumeLayout(False)
        Me.CircularOptionsPanel.ResumeLayout(False)
        Me.CircularOptionPanel.ResumeLayout(False)
        Me.CircularDetailPanel.ResumeLayout(False)
        Me.CircularPanel.ResumeLayout(False)
        Me.PrandtlCNDetailPanel.ResumeLayout(False)
        Me.PrandtlCNPanel.ResumeLayout(False)
        Me.BasalPrandtlDetailPanel.ResumeLayout(False)
        Me.BasalPrandtlPanel.ResumeLayout(False)
        Me.PanelGroup19.ResumeLayout(False)
        Me.PanelGroup18.ResumeLayout(False)
        Me.PanelGroup17.ResumeLayout(False)
        Me.PanelGroup16.ResumeLayout(False)
        Me.PanelGroup15.ResumeLayout(False)
        Me.PanelGroup14.ResumeLayout(False)
        Me.PanelGroup13.ResumeLayout(False)
        Me.PanelGroup12.ResumeLayout(False)
        Me.PanelGroup11.ResumeLayout(False)
        Me.PanelGroup10.ResumeLayout(False)
        Me.PanelGroup9.ResumeLayout(False)
        Me.PanelGroup8.ResumeLayout(False)
        Me.PanelGroup7.ResumeLayout(False)
        Me.PanelGroup6.ResumeLayout(False)
        Me.PanelGroup5.ResumeLayout(False)
        Me.PanelGroup3.ResumeLayout(False)
        Me.PanelGroup2.ResumeLayout(False)
        Me.PanelGroup1.ResumeLayout(False)
        Me.ExtraTab6.ResumeLayout(False)
        Me.RestPanel.ResumeLayout(False)
        Me.CustomPanel.ResumeLayout(False)
        Me.SecondPanel.ResumeLayout(False)
        Me.SecondTab.ResumeLayout(False)
        Me.GeneralTab.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
