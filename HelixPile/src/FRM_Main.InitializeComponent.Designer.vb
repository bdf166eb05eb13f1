' The main window's layout: every control that FRM_Main's Designer pieces declare, created and placed
' in the plainest working form. The ribbon's tabs hold its groups and the groups their controls in the
' order the pieces declare them; a split button or drop down opens the popup declared after it.
Partial Public Class FRM_Main

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.ContextPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SecondPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.FirstTabPage = New System.Windows.Forms.TabPage()
        Me.TabPanel = New System.Windows.Forms.Panel()
        Me.SecondTabPage = New System.Windows.Forms.TabPage()
        Me.FirstGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondGroupBox = New System.Windows.Forms.GroupBox()
        Me.ContentPanel2 = New System.Windows.Forms.Panel()
        Me.ThirdPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.FourthPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.FirstColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.SecondColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ThirdColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.FifthPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.RecentDocuments = New Elegant.Ui.RecentDocumentsControl()
        Me.MainRibbon = New Elegant.Ui.Ribbon()
        Me.HomeRibbonTab = New Elegant.Ui.RibbonTabPage()
        Me.HomeRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ProjectInfoButton = New Elegant.Ui.Button()
        Me.ProjectRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.MoveModelButton = New Elegant.Ui.Button()
        Me.DesignSectionInfoButton = New Elegant.Ui.Button()
        Me.LanguageRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.LanguagesComboBox = New Elegant.Ui.ComboBox()
        Me.MeasurementUnitsComboBox = New Elegant.Ui.ComboBox()
        Me.UnitsRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.SettingsButton = New Elegant.Ui.Button()
        Me.SecondRibbonTab = New Elegant.Ui.RibbonTabPage()
        Me.SettingsRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.CptSplitButton = New Elegant.Ui.SplitButton()
        Me.CptRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.HelicalButton = New Elegant.Ui.Button()
        Me.HelicalRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.MaterialsSplitButton = New Elegant.Ui.SplitButton()
        Me.ThirdRibbonTab = New Elegant.Ui.RibbonTabPage()
        Me.ThirdRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.BoringBox = New Elegant.Ui.ComboBox()
        Me.BoringsButton = New Elegant.Ui.Button()
        Me.CustomLayersSplitButton = New Elegant.Ui.SplitButton()
        Me.CustomLayersRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.RibbonSeparator = New Elegant.Ui.Separator()
        Me.RibbonPanel = New Elegant.Ui.Panel()
        Me.HeaderLabel = New Elegant.Ui.Label()
        Me.NquTipInput = New Elegant.Ui.NumericUpDown()
        Me.SecondLabel = New Elegant.Ui.Label()
        Me.WallLevelInput = New Elegant.Ui.NumericUpDown()
        Me.WaterOptionsSplitButton = New Elegant.Ui.SplitButton()
        Me.WaterRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ButtonGroupMain = New Elegant.Ui.ButtonGroup()
        Me.EditSectionsButton = New Elegant.Ui.Button()
        Me.ViewSectionButton = New Elegant.Ui.Button()
        Me.AddSectionButton = New Elegant.Ui.Button()
        Me.ToolbarButton = New Elegant.Ui.Button()
        Me.MoveUpButton = New Elegant.Ui.Button()
        Me.MoveDownButton = New Elegant.Ui.Button()
        Me.AddBlankDsButton = New Elegant.Ui.Button()
        Me.CalcSelectedButton = New Elegant.Ui.Button()
        Me.CalcAllButton = New Elegant.Ui.Button()
        Me.MaterialsButton = New Elegant.Ui.Button()
        Me.SteelButton = New Elegant.Ui.Button()
        Me.HelicalTab = New Elegant.Ui.RibbonTabPage()
        Me.FirstRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.EditLoadsButton = New Elegant.Ui.Button()
        Me.SecondRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ScodesEditSplitButton = New Elegant.Ui.SplitButton()
        Me.AnalysisLabel = New Elegant.Ui.Label()
        Me.CodeDropDown = New Elegant.Ui.DropDown()
        Me.ScodesGenEur07Button = New Elegant.Ui.Button()
        Me.ScodesGenEur07ToggleButton = New Elegant.Ui.ToggleButton()
        Me.ScodesGenEur07ButtonTwo = New Elegant.Ui.Button()
        Me.ScodesGenEur07ButtonThree = New Elegant.Ui.Button()
        Me.ScodesGenEur07ButtonFour = New Elegant.Ui.Button()
        Me.ScodesGenEur07ButtonFive = New Elegant.Ui.Button()
        Me.CodeButton = New Elegant.Ui.Button()
        Me.SelectSoilCodeButton = New Elegant.Ui.Button()
        Me.SecondRibbonTab2 = New Elegant.Ui.RibbonTabPage()
        Me.FsGeoGroup = New Elegant.Ui.RibbonGroup()
        Me.FsShaftTextBox = New Elegant.Ui.TextBox()
        Me.RibbonSeparator2 = New Elegant.Ui.Separator()
        Me.FsStrTextBox = New Elegant.Ui.TextBox()
        Me.BearingFsInput = New Elegant.Ui.TextBox()
        Me.FourthRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.SecondaryDropDown = New Elegant.Ui.DropDown()
        Me.DrainedDrainedButton = New Elegant.Ui.Button()
        Me.DrainedUndrainedButton = New Elegant.Ui.Button()
        Me.DrainedSelectUndrainedButton = New Elegant.Ui.Button()
        Me.FifthRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.SteelCodeDropDown = New Elegant.Ui.DropDown()
        Me.StrcEurButton = New Elegant.Ui.Button()
        Me.StrcEurButtonTwo = New Elegant.Ui.Button()
        Me.StrcEurButtonThree = New Elegant.Ui.Button()
        Me.StrcEurButtonFour = New Elegant.Ui.Button()
        Me.StrcEurButtonFive = New Elegant.Ui.Button()
        Me.FirstSeparator2 = New Elegant.Ui.Separator()
        Me.SecondSeparator2 = New Elegant.Ui.Separator()
        Me.StrcEurButtonSix = New Elegant.Ui.Button()
        Me.ThirdRibbonTab2 = New Elegant.Ui.RibbonTabPage()
        Me.SixthRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.WhatIsNewButton = New Elegant.Ui.Button()
        Me.OpenHelpManualButton = New Elegant.Ui.Button()
        Me.SpareButton = New Elegant.Ui.Button()
        Me.OpenTheoryManButton = New Elegant.Ui.Button()
        Me.SeventhRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ExtraActionButton = New Elegant.Ui.Button()
        Me.ExtraActionButtonTwo = New Elegant.Ui.Button()
        Me.SteelCodeOption5 = New Elegant.Ui.Button()
        Me.PanelButton1 = New Elegant.Ui.Button()
        Me.PanelButton2 = New Elegant.Ui.Button()
        Me.PanelButton3 = New Elegant.Ui.Button()
        Me.PanelButton4 = New Elegant.Ui.Button()
        Me.PanelButton5 = New Elegant.Ui.Button()
        Me.PanelButton6 = New Elegant.Ui.Button()
        Me.PanelButton7 = New Elegant.Ui.Button()
        Me.PanelButton8 = New Elegant.Ui.Button()
        Me.PanelSeparator1 = New Elegant.Ui.Separator()
        Me.PanelButton9 = New Elegant.Ui.Button()
        Me.PanelSeparator2 = New Elegant.Ui.Separator()
        Me.PanelSeparator3 = New Elegant.Ui.Separator()
        Me.RibbonTab1 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup1 = New Elegant.Ui.RibbonGroup()
        Me.GridToggle = New Elegant.Ui.ToggleButton()
        Me.AxesOnOffToggle = New Elegant.Ui.ToggleButton()
        Me.SnapToggle = New Elegant.Ui.ToggleButton()
        Me.SnapOptionButton = New Elegant.Ui.Button()
        Me.RibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.ToolBarButton45 = New Elegant.Ui.Button()
        Me.ToolBarButton46 = New Elegant.Ui.Button()
        Me.ToolBarButton47Toggle = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton48 = New Elegant.Ui.Button()
        Me.RibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.ToolBarButton45Toggle = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton46Toggle = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton47ToggleAlt = New Elegant.Ui.ToggleButton()
        Me.ShowAssumptionsToggle = New Elegant.Ui.ToggleButton()
        Me.OptionToggle1 = New Elegant.Ui.ToggleButton()
        Me.BoringSideToggle = New Elegant.Ui.ToggleButton()
        Me.DropDown1 = New Elegant.Ui.DropDown()
        Me.NewButton = New Elegant.Ui.Button()
        Me.CloseProgramButton = New Elegant.Ui.Button()
        Me.DropDown2 = New Elegant.Ui.DropDown()
        Me.RibbonButton7Toggle = New Elegant.Ui.ToggleButton()
        Me.ShowAllFactorsToggle = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup4 = New Elegant.Ui.RibbonGroup()
        Me.DropDown3 = New Elegant.Ui.DropDown()
        Me.DropDown4 = New Elegant.Ui.DropDown()
        Me.RibbonGroup5 = New Elegant.Ui.RibbonGroup()
        Me.AnalysisSettingsButton = New Elegant.Ui.Button()
        Me.SaveButton = New Elegant.Ui.Button()
        Me.OpenButton = New Elegant.Ui.Button()
        Me.DropDown5 = New Elegant.Ui.DropDown()
        Me.SaveAsButton = New Elegant.Ui.Button()
        Me.RibbonTab2 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup6 = New Elegant.Ui.RibbonGroup()
        Me.ResultsWallMToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsShearToggle = New Elegant.Ui.ToggleButton()
        Me.AxialResultsToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsDisplacementToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsSettlementToggle = New Elegant.Ui.ToggleButton()
        Me.OptionToggle2 = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup7 = New Elegant.Ui.RibbonGroup()
        Me.RatCombToggle = New Elegant.Ui.ToggleButton()
        Me.OptionToggle3 = New Elegant.Ui.ToggleButton()
        Me.PrimaryToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsStrButton = New Elegant.Ui.ToggleButton()
        Me.ShowMcapToggle = New Elegant.Ui.ToggleButton()
        Me.ShowVcapToggle = New Elegant.Ui.ToggleButton()
        Me.MainRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ResultsShtWallButton = New Elegant.Ui.ToggleButton()
        Me.SecondaryToggle = New Elegant.Ui.ToggleButton()
        Me.TertiaryToggle = New Elegant.Ui.ToggleButton()
        Me.QuaternaryToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsQButton = New Elegant.Ui.ToggleButton()
        Me.ResultsEqButton = New Elegant.Ui.ToggleButton()
        Me.ExtraToggleOne = New Elegant.Ui.ToggleButton()
        Me.ResultsUwallButton = New Elegant.Ui.ToggleButton()
        Me.ExtraToggleTwo = New Elegant.Ui.ToggleButton()
        Me.SecondRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.ShowCriticalToggle = New Elegant.Ui.ToggleButton()
        Me.ShowCylinderToggle = New Elegant.Ui.ToggleButton()
        Me.ShowPlateMethodToggle = New Elegant.Ui.ToggleButton()
        Me.FirstSeparator3 = New Elegant.Ui.Separator()
        Me.ShowTensionToggle = New Elegant.Ui.ToggleButton()
        Me.ThirdRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.TransparencyScrollBar = New Elegant.Ui.VerticalScrollBar()
        Me.ModelTransparentToggle = New Elegant.Ui.ToggleButton()
        Me.RibbonTabPage = New Elegant.Ui.RibbonTabPage()
        Me.FourthRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.ReportOptionsSplitButton = New Elegant.Ui.SplitButton()
        Me.FifthRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.ExtraButtonOne = New Elegant.Ui.Button()
        Me.ShowSummaryButton = New Elegant.Ui.Button()
        Me.ShowSummaryAltButton = New Elegant.Ui.Button()
        Me.SixthRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.PrintScreenButton = New Elegant.Ui.Button()
        Me.TiebackUserCheck = New Elegant.Ui.CheckBox()
        Me.SeventhRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.UseWallFsCheck = New Elegant.Ui.CheckBox()
        Me.WallFsInput = New Elegant.Ui.TextBox()
        Me.EighthRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.DcpComboBox = New Elegant.Ui.ComboBox()
        Me.CustomLayersToggle = New Elegant.Ui.ToggleButton()
        Me.SecondSeparator3 = New Elegant.Ui.Separator()
        Me.ThirdSeparator = New Elegant.Ui.Separator()
        Me.CustomLineButton = New Elegant.Ui.ToggleButton()
        Me.ResetCustomLayersButton = New Elegant.Ui.Button()
        Me.FourthSeparator = New Elegant.Ui.Separator()
        Me.SptSplitButton = New Elegant.Ui.SplitButton()
        Me.CloneDsSptButton = New Elegant.Ui.Button()
        Me.DefaultActionButton = New Elegant.Ui.Button()
        Me.StageDropDown = New Elegant.Ui.DropDown()
        Me.StageAddButton = New Elegant.Ui.Button()
        Me.StageDeleteButton = New Elegant.Ui.Button()
        Me.StageInsertButton = New Elegant.Ui.Button()
        Me.StageCopyButton = New Elegant.Ui.Button()
        Me.StagePasteButton = New Elegant.Ui.Button()
        Me.StageSeparator = New Elegant.Ui.Separator()
        Me.StagePanel = New Elegant.Ui.Panel()
        Me.PileNameLabel = New Elegant.Ui.Label()
        Me.OptionLabel = New Elegant.Ui.Label()
        Me.OptimizeDepthCheckBox = New Elegant.Ui.CheckBox()
        Me.DepthStepLabel = New Elegant.Ui.Label()
        Me.DeltaDepthInput = New Elegant.Ui.NumericUpDown()
        Me.MaxDepthLabel = New Elegant.Ui.Label()
        Me.MaxDepthInput = New Elegant.Ui.NumericUpDown()
        Me.ResultsSettlement2ToggleButton = New Elegant.Ui.ToggleButton()
        Me.ResultsPanel = New Elegant.Ui.Panel()
        Me.ResultsDetailPanel = New Elegant.Ui.Panel()
        Me.ResultsSeparator = New Elegant.Ui.Separator()
        Me.PyTableButton = New Elegant.Ui.Button()
        Me.LoadTestGroup = New Elegant.Ui.RibbonGroup()
        Me.LoadTestComboBox = New Elegant.Ui.ComboBox()
        Me.LoadTestsButton = New Elegant.Ui.Button()
        Me.LoadTestDataToggle = New Elegant.Ui.ToggleButton()
        Me.LoadTestSeparator = New Elegant.Ui.Separator()
        Me.CapStrAllToggleButton = New Elegant.Ui.ToggleButton()
        Me.CapStrUltToggleButton = New Elegant.Ui.ToggleButton()
        Me.WizardButton = New Elegant.Ui.Button()
        Me.WizardRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.TorqueFactorBox = New Elegant.Ui.ComboBox()
        Me.TorqueProfileSeparator = New Elegant.Ui.Separator()
        Me.ProfileSplitButton = New Elegant.Ui.SplitButton()
        Me.ProfileButton = New Elegant.Ui.Button()
        Me.ProfileSecondButton = New Elegant.Ui.Button()
        Me.ProfileCheck = New Elegant.Ui.CheckBox()
        Me.TorqueResultToggleButton = New Elegant.Ui.ToggleButton()
        Me.StressPointsButton = New Elegant.Ui.Button()
        Me.TorqueCapResultToggleButton = New Elegant.Ui.ToggleButton()
        Me.TorqueTablesButton = New Elegant.Ui.Button()
        Me.ResultsRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.SettingsRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.IncludeShaftFrictionBox = New Elegant.Ui.CheckBox()
        Me.BearingMethodBox = New Elegant.Ui.ComboBox()
        Me.BearingPanel = New Elegant.Ui.Panel()
        Me.ShaftPanel = New Elegant.Ui.Panel()
        Me.ShaftSeparator = New Elegant.Ui.Separator()
        Me.AdhesionModeBox = New Elegant.Ui.ComboBox()
        Me.CreductionsPanel = New Elegant.Ui.Panel()
        Me.CreductionsGroup = New Elegant.Ui.RibbonGroup()
        Me.OutputPanel = New Elegant.Ui.Panel()
        Me.InputPanel = New Elegant.Ui.Panel()
        Me.OutputLabel = New Elegant.Ui.Label()
        Me.InputLabel = New Elegant.Ui.Label()
        Me.DfrcBox = New Elegant.Ui.TextBox()
        Me.DfrcLabel = New Elegant.Ui.Label()
        Me.DfrpBox = New Elegant.Ui.TextBox()
        Me.DfrpHeaderLabel = New Elegant.Ui.Label()
        Me.DfrpUnitLabel = New Elegant.Ui.Label()
        Me.DfrpNoteLabel = New Elegant.Ui.Label()
        Me.DfrpRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.CylinderMethodBox = New Elegant.Ui.ComboBox()
        Me.CylinderMethodLabel = New Elegant.Ui.Label()
        Me.CdensTextBox = New Elegant.Ui.TextBox()
        Me.ShaftDisturbBox = New Elegant.Ui.CheckBox()
        Me.ShaftDisturbCTextBox = New Elegant.Ui.TextBox()
        Me.ShaftDisturbRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ExamineCorrosionCheck = New Elegant.Ui.CheckBox()
        Me.CorrosionPanel = New Elegant.Ui.Panel()
        Me.DesignTimeTextBox = New Elegant.Ui.TextBox()
        Me.CorMethodComboBox = New Elegant.Ui.ComboBox()
        Me.EditPileButton = New Elegant.Ui.Button()
        Me.MainRibbonTab = New Elegant.Ui.RibbonTabPage()
        Me.EditPileRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.PerformSettlementCheck = New Elegant.Ui.CheckBox()
        Me.SettlementPanel = New Elegant.Ui.Panel()
        Me.DefineCapFromPyCheck = New Elegant.Ui.CheckBox()
        Me.SettlementCorrosionCheck = New Elegant.Ui.CheckBox()
        Me.SettlementGroup = New Elegant.Ui.RibbonGroup()
        Me.PyRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.PyCriteriaButton = New Elegant.Ui.Button()
        Me.PyPanel = New Elegant.Ui.Panel()
        Me.RmTextBox = New Elegant.Ui.TextBox()
        Me.RmLabel = New Elegant.Ui.Label()
        Me.YmaxTextBox = New Elegant.Ui.TextBox()
        Me.YmaxLabel = New Elegant.Ui.Label()
        Me.AeffLabel = New Elegant.Ui.Label()
        Me.AeffTextBox = New Elegant.Ui.TextBox()
        Me.AxialLoadLabel = New Elegant.Ui.Label()
        Me.AxialLoadUnitLabel = New Elegant.Ui.Label()
        Me.AxialLoadToggle = New Elegant.Ui.ToggleButton()
        Me.AxialUltResultsToggle = New Elegant.Ui.ToggleButton()
        Me.ShowAllGeoCapsToggle = New Elegant.Ui.ToggleButton()
        Me.BearingFormulaBox = New Elegant.Ui.ComboBox()
        Me.CfTab0ToggleOne = New Elegant.Ui.ToggleButton()
        Me.CfTab0ToggleTwo = New Elegant.Ui.ToggleButton()
        Me.CfTab0ToggleThree = New Elegant.Ui.ToggleButton()
        Me.CfTab0ToggleFour = New Elegant.Ui.ToggleButton()
        Me.CfTabToggleFive = New Elegant.Ui.ToggleButton()
        Me.CfTab0ToggleSix = New Elegant.Ui.ToggleButton()
        Me.KnowledgeBaseButton = New Elegant.Ui.Button()
        Me.AdditionalMultCheckBox = New Elegant.Ui.CheckBox()
        Me.AdditionalMultipliersPanel = New Elegant.Ui.Panel()
        Me.TertiaryPanel = New Elegant.Ui.Panel()
        Me.FooterLabel = New Elegant.Ui.Label()
        Me.HintLabel = New Elegant.Ui.Label()
        Me.MultFrTextBox = New Elegant.Ui.TextBox()
        Me.MultPanel = New Elegant.Ui.Panel()
        Me.MultCTextBox = New Elegant.Ui.TextBox()
        Me.MultFrLabel = New Elegant.Ui.Label()
        Me.MultCLabel = New Elegant.Ui.Label()
        Me.MainRibbonTab2 = New Elegant.Ui.RibbonTabPage()
        Me.MultRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.CalcLateralButton = New Elegant.Ui.Button()
        Me.LateralRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.LateralAssumeButton = New Elegant.Ui.Button()
        Me.AxialLoadDistributeToggle = New Elegant.Ui.ToggleButton()
        Me.AxialRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.FixityComboBox = New Elegant.Ui.ComboBox()
        Me.FixityRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.LateralLoadTypeComboBox = New Elegant.Ui.ComboBox()
        Me.LateralNoCyclesTextBox = New Elegant.Ui.TextBox()
        Me.NoCyclesRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.FilterBox = New Elegant.Ui.ComboBox()
        Me.LatTestsButton = New Elegant.Ui.Button()
        Me.StartSettingsButton = New Elegant.Ui.Button()
        Me.CodeOptionsSplitButton = New Elegant.Ui.SplitButton()
        Me.PileStrMethodBox = New Elegant.Ui.ComboBox()
        Me.DrilledPileSideRockComboBox = New Elegant.Ui.ComboBox()
        Me.PileSectionsButton = New Elegant.Ui.Button()
        Me.SettleUseOptCheckBox = New Elegant.Ui.CheckBox()
        Me.SettleSeparator = New Elegant.Ui.Separator()
        Me.SptFrictionComboBox = New Elegant.Ui.ComboBox()
        Me.EsoilFromSptCheckBox = New Elegant.Ui.CheckBox()
        Me.SoilPanel = New Elegant.Ui.Panel()
        Me.SuFromSptCheckBox = New Elegant.Ui.CheckBox()
        Me.OcrKoFromSptCheckBox = New Elegant.Ui.CheckBox()
        Me.SoilEstRqdComboBox = New Elegant.Ui.ComboBox()
        Me.PySoilSpringsButton = New Elegant.Ui.Button()
        Me.CheckMethodsButton = New Elegant.Ui.Button()
        Me.ShearStrengthToggle = New Elegant.Ui.ToggleButton()
        Me.SuOrCToggle = New Elegant.Ui.ToggleButton()
        Me.CptSeparator = New Elegant.Ui.Separator()
        Me.CptComboBox = New Elegant.Ui.ComboBox()
        Me.CptPanel = New Elegant.Ui.Panel()
        Me.CptU2Toggle = New Elegant.Ui.ToggleButton()
        Me.CptFsToggle = New Elegant.Ui.ToggleButton()
        Me.CptQtToggle = New Elegant.Ui.ToggleButton()
        Me.CptSbtnToggle = New Elegant.Ui.ToggleButton()
        Me.CptSideMethodComboBox = New Elegant.Ui.ComboBox()
        Me.CptRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.CptLowerSeparator = New Elegant.Ui.Separator()
        Me.LowerPanel = New Elegant.Ui.Panel()
        Me.CaptionLabel = New Elegant.Ui.Label()
        Me.PercentBox = New Elegant.Ui.TextBox()
        Me.ModeDropDown = New Elegant.Ui.DropDown()
        Me.StandardButton0 = New Elegant.Ui.Button()
        Me.StandardButton1 = New Elegant.Ui.Button()
        Me.StandardButton2 = New Elegant.Ui.Button()
        Me.StandardButton3 = New Elegant.Ui.Button()
        Me.StandardButton4 = New Elegant.Ui.Button()
        Me.StandardButton5 = New Elegant.Ui.Button()
        Me.RibbonSeparator3 = New Elegant.Ui.Separator()
        Me.TipMethodComboBox = New Elegant.Ui.ComboBox()
        Me.TipAdvancedButton = New Elegant.Ui.Button()
        Me.TrapezoidalLoadsButton = New Elegant.Ui.Button()
        Me.MainRibbonTab3 = New Elegant.Ui.RibbonTabPage()
        Me.PileRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.DeepModeToggle0 = New Elegant.Ui.ToggleButton()
        Me.DeepModeToggle1 = New Elegant.Ui.ToggleButton()
        Me.AnalysisRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.EditPileCapButton = New Elegant.Ui.Button()
        Me.EditRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ProfileComboBox = New Elegant.Ui.ComboBox()
        Me.EditProfileButton = New Elegant.Ui.Button()
        Me.XAxisToggle = New Elegant.Ui.ToggleButton()
        Me.XAxisToggle2 = New Elegant.Ui.ToggleButton()
        Me.ResultRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.DsPlanButton = New Elegant.Ui.Button()
        Me.PlanRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.PlanButton = New Elegant.Ui.Button()
        Me.CapRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.CapDyyToggle1 = New Elegant.Ui.ToggleButton()
        Me.CapDyyToggle2 = New Elegant.Ui.ToggleButton()
        Me.CapDownwardToggle = New Elegant.Ui.ToggleButton()
        Me.CapDyyToggle4 = New Elegant.Ui.ToggleButton()
        Me.CapDyyToggle5 = New Elegant.Ui.ToggleButton()
        Me.CapDyyToggle6 = New Elegant.Ui.ToggleButton()
        Me.PileCapToggle = New Elegant.Ui.ToggleButton()
        Me.CapDyyToggle7 = New Elegant.Ui.ToggleButton()
        Me.DrawRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ViewYInput = New Elegant.Ui.NumericUpDown()
        Me.ViewWidthInput = New Elegant.Ui.NumericUpDown()
        Me.PileCap3DButton = New Elegant.Ui.Button()
        Me.PileCapWizardButton = New Elegant.Ui.Button()
        Me.AddPileToggle = New Elegant.Ui.ToggleButton()
        Me.PileCapDrawToggle = New Elegant.Ui.ToggleButton()
        Me.UsePileAnalysisProfilesCheck = New Elegant.Ui.CheckBox()
        Me.HelicalDisturbanceComboBox = New Elegant.Ui.ComboBox()
        Me.DeformedMeshToggle = New Elegant.Ui.ToggleButton()
        Me.CapReleaseToggle = New Elegant.Ui.ToggleButton()
        Me.PrimaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SecondaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.ResXAxisToggle = New Elegant.Ui.ToggleButton()
        Me.ShowGlobalAxesToggle = New Elegant.Ui.ToggleButton()
        Me.ViewRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.EquipmentCheck = New Elegant.Ui.CheckBox()
        Me.SeismicPanel = New Elegant.Ui.Panel()
        Me.AyNumericUpDown = New Elegant.Ui.NumericUpDown()
        Me.SpacingLabel = New Elegant.Ui.Label()
        Me.UnitsLabel = New Elegant.Ui.Label()
        Me.AzNumericUpDown = New Elegant.Ui.NumericUpDown()
        Me.AxNumericUpDown = New Elegant.Ui.NumericUpDown()
        Me.DampingLabel = New Elegant.Ui.Label()
        Me.DepthLabel = New Elegant.Ui.Label()
        Me.LoadLabel = New Elegant.Ui.Label()
        Me.InfoLabel = New Elegant.Ui.Label()
        Me.CheckUpdatesButton = New Elegant.Ui.Button()
        Me.StrcEurButton2 = New Elegant.Ui.Button()
        Me.AnalysisRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.RiskMethodComboBox = New Elegant.Ui.ComboBox()
        Me.RiskSettingsButton = New Elegant.Ui.Button()
        Me.MenuSplitButton = New Elegant.Ui.SplitButton()
        Me.ExposureNonToggle1 = New Elegant.Ui.ToggleButton()
        Me.ExposureNonToggle2 = New Elegant.Ui.ToggleButton()
        Me.ExposureNonToggle3 = New Elegant.Ui.ToggleButton()
        Me.ExposureNonToggle4 = New Elegant.Ui.ToggleButton()
        Me.ViewDropDown2 = New Elegant.Ui.DropDown()
        Me.CapPileNotVisibleToggle1 = New Elegant.Ui.ToggleButton()
        Me.CapPileNotVisibleToggle2 = New Elegant.Ui.ToggleButton()
        Me.CapPileNotVisibleToggle3 = New Elegant.Ui.ToggleButton()
        Me.CapPileNotVisibleToggle4 = New Elegant.Ui.ToggleButton()
        Me.CapPileNotVisibleToggle5 = New Elegant.Ui.ToggleButton()
        Me.CapPileNotVisibleToggle6 = New Elegant.Ui.ToggleButton()
        Me.FeOriginalMeshToggle = New Elegant.Ui.ToggleButton()
        Me.ShowPileXDirectionToggle = New Elegant.Ui.ToggleButton()
        Me.MainRibbonTab4 = New Elegant.Ui.RibbonTabPage()
        Me.AnalysisSinglePileToggle = New Elegant.Ui.ToggleButton()
        Me.PileRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.ActionButtonA = New Elegant.Ui.Button()
        Me.ActionRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.EditPiersButton = New Elegant.Ui.Button()
        Me.ActionButtonB = New Elegant.Ui.Button()
        Me.BridgeRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ActionButtonC = New Elegant.Ui.Button()
        Me.ActionButtonD = New Elegant.Ui.Button()
        Me.ActionButtonE = New Elegant.Ui.Button()
        Me.ResultsRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.LeftSplitButton = New Elegant.Ui.SplitButton()
        Me.LeftButton = New Elegant.Ui.Button()
        Me.BridgeEditElementsButton = New Elegant.Ui.Button()
        Me.CenterSplitButton = New Elegant.Ui.SplitButton()
        Me.CenterPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SettleDefaultToggle = New Elegant.Ui.ToggleButton()
        Me.SettleDefaultAltToggle = New Elegant.Ui.ToggleButton()
        Me.CenterRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.LimitShaftBox = New Elegant.Ui.ComboBox()
        Me.ScodesGenEur07Button2 = New Elegant.Ui.Button()
        Me.ScodesGenEur07SecondButton = New Elegant.Ui.Button()
        Me.ScodesGenEur07ThirdButton = New Elegant.Ui.Button()
        Me.RightSplitButton = New Elegant.Ui.SplitButton()
        Me.RightPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.AdvancedMethodToggle = New Elegant.Ui.ToggleButton()
        Me.AdvancedMethodAltToggle = New Elegant.Ui.ToggleButton()
        Me.RightRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.DownDragSplitButton = New Elegant.Ui.SplitButton()
        Me.DownDragPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.DdragMethodToggle = New Elegant.Ui.ToggleButton()
        Me.DdragMethodAltToggle = New Elegant.Ui.ToggleButton()
        Me.DdragMethodThirdToggle = New Elegant.Ui.ToggleButton()
        Me.DdragRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ResfemToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemSecondToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemThirdToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemFourthToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemFifthToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemSixthToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemSeventhToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemEighthToggle = New Elegant.Ui.ToggleButton()
        Me.ResfemNinthToggle = New Elegant.Ui.ToggleButton()
        Me.RotationToggle = New Elegant.Ui.ToggleButton()
        Me.FemRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.AnalysisWinklerToggle = New Elegant.Ui.ToggleButton()
        Me.AnalysisFemToggle = New Elegant.Ui.ToggleButton()
        Me.MainRibbonTabPage = New Elegant.Ui.RibbonTabPage()
        Me.TimeHistoriesButton = New Elegant.Ui.Button()
        Me.RibbonSeparator4 = New Elegant.Ui.Separator()
        Me.ConsolidationToggle = New Elegant.Ui.ToggleButton()
        Me.EditConsolidationDatesButton = New Elegant.Ui.Button()
        Me.ConsolidationRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.DynamicSettingsButton = New Elegant.Ui.Button()
        Me.DynamicTimestepComboBox = New Elegant.Ui.ComboBox()
        Me.SixthActionButton = New Elegant.Ui.Button()
        Me.VideoRefreshTimer = New System.Windows.Forms.Timer(Me._components)
        Me.VideoRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.SupportRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ViewComboBox = New Elegant.Ui.ComboBox()
        Me.SecondaryComboBox = New Elegant.Ui.ComboBox()
        Me.TertiaryComboBox = New Elegant.Ui.ComboBox()
        Me.LatAnalysisTypeButton = New Elegant.Ui.SplitButton()
        Me.LatAnalysisTypeMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.LatDefinedToggle = New Elegant.Ui.ToggleButton()
        Me.LatPushoverToggle = New Elegant.Ui.ToggleButton()
        Me.LatDynamicToggle = New Elegant.Ui.ToggleButton()
        Me.LatDefinedClickToggle = New Elegant.Ui.ToggleButton()
        Me.ScodesGenEur07Button3 = New Elegant.Ui.Button()
        Me.ScodesGenEur07SecondButton2 = New Elegant.Ui.Button()
        Me.MeshOptionsButton = New Elegant.Ui.Button()
        Me.ConeUpliftButton = New Elegant.Ui.Button()
        Me.CapPileNotVisibleToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsRotationToggle = New Elegant.Ui.ToggleButton()
        Me.PrimaryRibbonGroup = New Elegant.Ui.RibbonGroup()
        Me.ShowSlabStripsToggle = New Elegant.Ui.ToggleButton()
        Me.StripsMxxToggle = New Elegant.Ui.ToggleButton()
        Me.StripsMxxAltToggle = New Elegant.Ui.ToggleButton()
        Me.StripsMxxThirdToggle = New Elegant.Ui.ToggleButton()
        Me.SecondSplitButton = New Elegant.Ui.SplitButton()
        Me.SecondPopupMenu2 = New Elegant.Ui.PopupMenu(Me._components)
        Me.FirstSeparator4 = New Elegant.Ui.Separator()
        Me.FootViewTopRebarsToggle = New Elegant.Ui.ToggleButton()
        Me.BottomRebarsToggle = New Elegant.Ui.ToggleButton()
        Me.ShowReinforcementNamesToggle = New Elegant.Ui.ToggleButton()
        Me.DrawShowLoadsToggle = New Elegant.Ui.ToggleButton()
        Me.SecondSeparator4 = New Elegant.Ui.Separator()
        Me.OptimizeReinforcementButton = New Elegant.Ui.Button()
        Me.ThirdSeparator2 = New Elegant.Ui.Separator()
        Me.ShowPunchingSurfacesToggle = New Elegant.Ui.ToggleButton()
        Me.SecondRibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.MainDropDown = New Elegant.Ui.DropDown()
        Me.ThirdPopupMenu2 = New Elegant.Ui.PopupMenu(Me._components)
        Me.TexasConeTxdotToggle = New Elegant.Ui.ToggleButton()
        Me.TexasConeTxdotAltToggle = New Elegant.Ui.ToggleButton()
        Me.FourthSeparator2 = New Elegant.Ui.Separator()
        Me.ForceHardShaleToggle = New Elegant.Ui.ToggleButton()
        Me.FifthSeparator = New Elegant.Ui.Separator()
        Me.TexasConeTxdotThirdToggle = New Elegant.Ui.ToggleButton()
        Me.RockQuToggle = New Elegant.Ui.ToggleButton()
        Me.FourthPopupMenu2 = New Elegant.Ui.PopupMenu(Me._components)
        Me.SixthSeparator = New Elegant.Ui.Separator()
        Me.WaveOptionsButton = New Elegant.Ui.Button()
        Me.WaveFloodingToggle = New Elegant.Ui.ToggleButton()
        Me.SeventhSeparator = New Elegant.Ui.Separator()
        Me.FloodAnalysisSettingsButton = New Elegant.Ui.Button()
        Me.FlowFloodingToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsWavePressuresToggle = New Elegant.Ui.ToggleButton()
        Me.ResultsFlowPressuresToggle = New Elegant.Ui.ToggleButton()
        Me.ThirdSplitButton = New Elegant.Ui.SplitButton()
        Me.PrimaryPopupMenu2 = New Elegant.Ui.PopupMenu(Me._components)
        Me.TimberCmiToggle = New Elegant.Ui.ToggleButton()
        Me.FirstRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.LemEqToggle = New Elegant.Ui.ToggleButton()
        Me.FirstDropDown = New Elegant.Ui.DropDown()
        Me.SecondaryPopupMenu2 = New Elegant.Ui.PopupMenu(Me._components)
        Me.FirstSeparator5 = New Elegant.Ui.Separator()
        Me.SurchargeToggle = New Elegant.Ui.ToggleButton()
        Me.ScodesGenButton = New Elegant.Ui.Button()
        Me.ScodesGenAltButton = New Elegant.Ui.Button()
        Me.PunchingTensionOnlyToggle = New Elegant.Ui.ToggleButton()
        Me.TorqueKtMaxCapToggle = New Elegant.Ui.ToggleButton()
        Me.SecondSeparator5 = New Elegant.Ui.Separator()
        Me.DepthOptionCheck = New Elegant.Ui.CheckBox()
        Me.PileResLocalReactToggle = New Elegant.Ui.ToggleButton()
        Me.NoTcpLimitToggle = New Elegant.Ui.ToggleButton()
        Me.ScodesGenThirdButton = New Elegant.Ui.Button()
        Me.ScodesGenFourthButton = New Elegant.Ui.Button()
        Me.AxialCheckToggle = New Elegant.Ui.ToggleButton()
        Me.MomentXXComboBox = New Elegant.Ui.ComboBox()
        Me.MomentYYComboBox = New Elegant.Ui.ComboBox()
        Me.TorqueMethodAdvancedToggle = New Elegant.Ui.ToggleButton()
        Me.ThirdRibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.DcpCombo = New Elegant.Ui.ComboBox()
        Me.DcpSplitButton = New Elegant.Ui.SplitButton()
        Me.FourthRibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.SecondarySplitButton = New Elegant.Ui.SplitButton()
        Me.TertiaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.DcpIgnoreToggle = New Elegant.Ui.ToggleButton()
        Me.DcpIgnoreSecondToggle = New Elegant.Ui.ToggleButton()
        Me.ScodesGenFifthButton = New Elegant.Ui.Button()
        Me.ScodesGenSixthButton = New Elegant.Ui.Button()
        Me.ImportLoadsSplitButton = New Elegant.Ui.SplitButton()
        Me.QuaternaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.ImportLoadsSapButton = New Elegant.Ui.Button()
        Me.ImportSap2000TabButton = New Elegant.Ui.Button()
        Me.AddLoadImporterButton = New Elegant.Ui.Button()
        Me.SoilTypesSplitButton = New Elegant.Ui.SplitButton()
        Me.QuinaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SuProfileListsButton = New Elegant.Ui.Button()
        Me.SecondDropDown = New Elegant.Ui.DropDown()
        Me.ApplicationMenuRightPane = New Elegant.Ui.ApplicationMenuRightPanePopupMenu()
        Me.ImportDingoButton = New Elegant.Ui.Button()
        Me.ImportLoadsEtabsButton = New Elegant.Ui.Button()
        Me.ImportEtabsTabButton = New Elegant.Ui.Button()
        Me.FifthRibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.TertiarySplitButton = New Elegant.Ui.SplitButton()
        Me.SenaryPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.ThirdSeparator3 = New Elegant.Ui.Separator()
        Me.CalibrateButton = New Elegant.Ui.Button()
        Me.DistrurbFactors2SplitButton = New Elegant.Ui.SplitButton()
        Me.FormFrameSkinner = New Elegant.Ui.FormFrameSkinner(Me._components)
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.DesignSectionTabs = New System.Windows.Forms.TabControl()
        Me.DesignSectionList = New System.Windows.Forms.ListView()
        Me.FirstColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SecondColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.ThirdColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.FourthColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SectionTree = New System.Windows.Forms.TreeView()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.SectionIcons = New System.Windows.Forms.ImageList(Me._components)
        Me.SectionPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.FifthColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.ListContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.TreeContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.ToolbarContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.RibbonContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.GridContextMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SectionsContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.EditSectionsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDesignSectionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAsNewSectionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSectionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewSectionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainApplicationMenu = New Elegant.Ui.ApplicationMenu()
        Me.MainRightPaneMenu = New Elegant.Ui.ApplicationMenuRightPanePopupMenu()
        Me.MainApplicationMenu.RightPanePopupMenu = Me.MainRightPaneMenu
        Me.MainRibbon.ApplicationMenu = Me.MainApplicationMenu
        Me.SecondaryContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ActionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PilePopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.BoringPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SoilPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.SaveProjectDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenProjectDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SecondaryRightPaneMenu = New Elegant.Ui.ApplicationMenuRightPanePopupMenu()
        Me.ExtraColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.ToolbarImageList = New System.Windows.Forms.ImageList(Me._components)
        Me.ToolbarPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.MainPopupMenu = New Elegant.Ui.PopupMenu(Me._components)
        Me.FirstSeparator6 = New Elegant.Ui.Separator()
        Me.DisturbanceToggle = New Elegant.Ui.ToggleButton()
        Me.DisturbanceFactorsButton = New Elegant.Ui.Button()
        Me.SecondSeparator6 = New Elegant.Ui.Separator()
        Me.TipBearingFactorsToggle = New Elegant.Ui.ToggleButton()
        Me.TipResponseFactorsButton = New Elegant.Ui.Button()
        Me.ImportDingoExcelButton = New Elegant.Ui.Button()
        Me.ExportDeepFndJsonButton = New Elegant.Ui.Button()
        Me.ImportMultipleDingoButton = New Elegant.Ui.Button()
        Me.ImportMultipleDeepFndButton = New Elegant.Ui.Button()
        Me.FlattenJsonFilesButton = New Elegant.Ui.Button()
        Me.ImportFhwaDbButton = New Elegant.Ui.Button()
        Me.FitBestBoringButton = New Elegant.Ui.Button()
        Me.BatchImportFhwaButton = New Elegant.Ui.Button()
        Me.ThirdSeparator4 = New Elegant.Ui.Separator()
        Me.FourthSeparator3 = New Elegant.Ui.Separator()
        Me.JsonOnlyCptToggle = New Elegant.Ui.ToggleButton()
        Me.FifthSeparator2 = New Elegant.Ui.Separator()
        Me.JsonOnlyCptSptToggle = New Elegant.Ui.ToggleButton()
        Me.AiChatSplitButton = New Elegant.Ui.SplitButton()
        Me.TexasConeFrictionToggle = New Elegant.Ui.ToggleButton()
        Me.SixthSeparator2 = New Elegant.Ui.Separator()
        Me.StandardCanButton = New Elegant.Ui.Button()
        Me.MainRibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.WorkshopsButton = New Elegant.Ui.Button()
        Me.ImportLoadsRobotButton = New Elegant.Ui.Button()
        Me.DingoImportMultButton = New Elegant.Ui.Button()
        Me.PilotDbBrowseButton = New Elegant.Ui.Button()
        Me.PilotImportMultipleButton = New Elegant.Ui.Button()
        Me.PilotFixOldMetricButton = New Elegant.Ui.Button()
        Me.MainDropDown2 = New Elegant.Ui.DropDown()
        Me.SecondPopupMenu3 = New Elegant.Ui.PopupMenu(Me._components)
        Me.EstTipPropToggle = New Elegant.Ui.ToggleButton()
        Me.IgnoreSamplePointsToggle = New Elegant.Ui.ToggleButton()
        Me.ImportSoilsButton = New Elegant.Ui.Button()
        Me.autosaveTimer = New System.Windows.Forms.Timer(Me._components)
        Me.PilePluggingButton = New Elegant.Ui.Button()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.MainRibbon.SuspendLayout()
        Me.HomeRibbonTab.SuspendLayout()
        Me.SecondRibbonTab.SuspendLayout()
        Me.ThirdRibbonTab.SuspendLayout()
        Me.HelicalTab.SuspendLayout()
        Me.SecondRibbonTab2.SuspendLayout()
        Me.ThirdRibbonTab2.SuspendLayout()
        Me.RibbonTab1.SuspendLayout()
        Me.RibbonTab2.SuspendLayout()
        Me.RibbonTabPage.SuspendLayout()
        Me.MainRibbonTab.SuspendLayout()
        Me.MainRibbonTab2.SuspendLayout()
        Me.MainRibbonTab3.SuspendLayout()
        Me.MainRibbonTab4.SuspendLayout()
        Me.MainRibbonTabPage.SuspendLayout()
        Me.HomeRibbonGroup.SuspendLayout()
        Me.ProjectRibbonGroup.SuspendLayout()
        Me.LanguageRibbonGroup.SuspendLayout()
        Me.UnitsRibbonGroup.SuspendLayout()
        Me.SettingsRibbonGroup.SuspendLayout()
        Me.CptRibbonGroup.SuspendLayout()
        Me.HelicalRibbonGroup.SuspendLayout()
        Me.ThirdRibbonGroup.SuspendLayout()
        Me.CustomLayersRibbonGroup.SuspendLayout()
        Me.WaterRibbonGroup.SuspendLayout()
        Me.FirstRibbonGroup.SuspendLayout()
        Me.SecondRibbonGroup.SuspendLayout()
        Me.FsGeoGroup.SuspendLayout()
        Me.FourthRibbonGroup.SuspendLayout()
        Me.FifthRibbonGroup.SuspendLayout()
        Me.SixthRibbonGroup.SuspendLayout()
        Me.SeventhRibbonGroup.SuspendLayout()
        Me.RibbonGroup1.SuspendLayout()
        Me.RibbonGroup2.SuspendLayout()
        Me.RibbonGroup3.SuspendLayout()
        Me.RibbonGroup4.SuspendLayout()
        Me.RibbonGroup5.SuspendLayout()
        Me.RibbonGroup6.SuspendLayout()
        Me.RibbonGroup7.SuspendLayout()
        Me.MainRibbonGroup.SuspendLayout()
        Me.SecondRibbonGroup2.SuspendLayout()
        Me.ThirdRibbonGroup2.SuspendLayout()
        Me.FourthRibbonGroup2.SuspendLayout()
        Me.FifthRibbonGroup2.SuspendLayout()
        Me.SixthRibbonGroup2.SuspendLayout()
        Me.SeventhRibbonGroup2.SuspendLayout()
        Me.EighthRibbonGroup.SuspendLayout()
        Me.LoadTestGroup.SuspendLayout()
        Me.WizardRibbonGroup.SuspendLayout()
        Me.ResultsRibbonGroup.SuspendLayout()
        Me.SettingsRibbonGroup2.SuspendLayout()
        Me.CreductionsGroup.SuspendLayout()
        Me.DfrpRibbonGroup.SuspendLayout()
        Me.ShaftDisturbRibbonGroup.SuspendLayout()
        Me.EditPileRibbonGroup.SuspendLayout()
        Me.SettlementGroup.SuspendLayout()
        Me.PyRibbonGroup.SuspendLayout()
        Me.MultRibbonGroup.SuspendLayout()
        Me.LateralRibbonGroup.SuspendLayout()
        Me.AxialRibbonGroup.SuspendLayout()
        Me.FixityRibbonGroup.SuspendLayout()
        Me.NoCyclesRibbonGroup.SuspendLayout()
        Me.CptRibbonGroup2.SuspendLayout()
        Me.PileRibbonGroup.SuspendLayout()
        Me.AnalysisRibbonGroup.SuspendLayout()
        Me.EditRibbonGroup.SuspendLayout()
        Me.ResultRibbonGroup.SuspendLayout()
        Me.PlanRibbonGroup.SuspendLayout()
        Me.CapRibbonGroup.SuspendLayout()
        Me.DrawRibbonGroup.SuspendLayout()
        Me.ViewRibbonGroup.SuspendLayout()
        Me.AnalysisRibbonGroup2.SuspendLayout()
        Me.PileRibbonGroup2.SuspendLayout()
        Me.ActionRibbonGroup.SuspendLayout()
        Me.BridgeRibbonGroup.SuspendLayout()
        Me.ResultsRibbonGroup2.SuspendLayout()
        Me.CenterRibbonGroup.SuspendLayout()
        Me.RightRibbonGroup.SuspendLayout()
        Me.DdragRibbonGroup.SuspendLayout()
        Me.FemRibbonGroup.SuspendLayout()
        Me.ConsolidationRibbonGroup.SuspendLayout()
        Me.VideoRibbonGroup.SuspendLayout()
        Me.SupportRibbonGroup.SuspendLayout()
        Me.PrimaryRibbonGroup.SuspendLayout()
        Me.SecondRibbonGroup3.SuspendLayout()
        Me.FirstRibbonGroup2.SuspendLayout()
        Me.ThirdRibbonGroup3.SuspendLayout()
        Me.FourthRibbonGroup3.SuspendLayout()
        Me.FifthRibbonGroup3.SuspendLayout()
        Me.MainRibbonGroup2.SuspendLayout()
        CType(Me.ContextPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThirdPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FourthPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FifthPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrimaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CenterPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DownDragPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LatAnalysisTypeMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ThirdPopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FourthPopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrimaryPopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondaryPopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TertiaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QuaternaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QuinaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SenaryPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SectionPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolbarContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PilePopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BoringPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SoilPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolbarPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainPopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPopupMenu3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Name = "SplitContainer"
        Me.SplitContainer.Panel1.Controls.Add(Me.DesignSectionList)
        Me.SplitContainer.Panel1.Controls.Add(Me.SectionTree)
        Me.SplitContainer.Panel2.Controls.Add(Me.DesignSectionTabs)
        Me.SplitContainer.Panel2.Controls.Add(Me.ContentPanel)
        Me.SplitContainer.Size = New System.Drawing.Size(1200, 550)
        Me.SplitContainer.SplitterDistance = 300
        Me.SplitContainer.TabIndex = 1
        '
        'DesignSectionList
        '
        Me.DesignSectionList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FirstColumnHeader, Me.SecondColumnHeader, Me.ThirdColumnHeader, Me.FourthColumnHeader, Me.FifthColumnHeader, Me.ExtraColumnHeader})
        Me.DesignSectionList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesignSectionList.FullRowSelect = True
        Me.DesignSectionList.HideSelection = False
        Me.DesignSectionList.Name = "DesignSectionList"
        Me.DesignSectionList.SmallImageList = Me.SectionIcons
        Me.DesignSectionList.View = System.Windows.Forms.View.Details
        '
        'SectionTree
        '
        Me.SectionTree.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SectionTree.HideSelection = False
        Me.SectionTree.ImageList = Me.SectionIcons
        Me.SectionTree.Name = "SectionTree"
        Me.SectionTree.Size = New System.Drawing.Size(300, 220)
        '
        'DesignSectionTabs
        '
        Me.DesignSectionTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesignSectionTabs.Name = "DesignSectionTabs"
        '
        'ContentPanel
        '
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(900, 0)
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.FirstTabPage)
        Me.MainTabControl.Controls.Add(Me.SecondTabPage)
        Me.MainTabControl.Name = "MainTabControl"
        Me.FirstTabPage.Controls.Add(Me.TabPanel)
        Me.FirstTabPage.Name = "FirstTabPage"
        Me.TabPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabPanel.Name = "TabPanel"
        Me.SecondTabPage.Controls.Add(Me.ContentPanel2)
        Me.SecondTabPage.Controls.Add(Me.SecondGroupBox)
        Me.SecondTabPage.Controls.Add(Me.FirstGroupBox)
        Me.SecondTabPage.Name = "SecondTabPage"
        Me.FirstGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.FirstGroupBox.Name = "FirstGroupBox"
        Me.SecondGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondGroupBox.Name = "SecondGroupBox"
        Me.ContentPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel2.Name = "ContentPanel2"
        '
        'SectionsContextMenuStrip
        '
        Me.SectionsContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditSectionsMenuItem, Me.AddDesignSectionMenuItem, Me.AddAsNewSectionMenuItem, Me.DeleteSectionMenuItem, Me.ViewSectionMenuItem})
        Me.SectionsContextMenuStrip.Name = "SectionsContextMenuStrip"
        Me.EditSectionsMenuItem.Name = "EditSectionsMenuItem"
        Me.EditSectionsMenuItem.Text = "Edit Sections"
        Me.AddDesignSectionMenuItem.Name = "AddDesignSectionMenuItem"
        Me.AddDesignSectionMenuItem.Text = "Add Design Section"
        Me.AddAsNewSectionMenuItem.Name = "AddAsNewSectionMenuItem"
        Me.AddAsNewSectionMenuItem.Text = "Add As New Section"
        Me.DeleteSectionMenuItem.Name = "DeleteSectionMenuItem"
        Me.DeleteSectionMenuItem.Text = "Delete Section"
        Me.ViewSectionMenuItem.Name = "ViewSectionMenuItem"
        Me.ViewSectionMenuItem.Text = "View Section"
        Me.ActionMenuItem.Name = "ActionMenuItem"
        Me.ActionMenuItem.Text = "Action"
        Me.SecondaryContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActionMenuItem})
        Me.SecondaryContextMenuStrip.Name = "SecondaryContextMenuStrip"
        Me.SectionIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.SectionIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolbarImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ToolbarImageList.ImageSize = New System.Drawing.Size(16, 16)
        '
        'FormFrameSkinner
        '
        Me.FormFrameSkinner.Form = Me
        Me.RecentDocuments.Name = "RecentDocuments"
        Me.RecentDocuments.Size = New System.Drawing.Size(300, 200)
        Me.MainRightPaneMenu.Items.Add(Me.RecentDocuments)
        '
        'MainRibbon
        '
        Me.MainRibbon.TabPages.Add(Me.HomeRibbonTab)
        Me.MainRibbon.TabPages.Add(Me.SecondRibbonTab)
        Me.MainRibbon.TabPages.Add(Me.ThirdRibbonTab)
        Me.MainRibbon.TabPages.Add(Me.HelicalTab)
        Me.MainRibbon.TabPages.Add(Me.SecondRibbonTab2)
        Me.MainRibbon.TabPages.Add(Me.ThirdRibbonTab2)
        Me.MainRibbon.TabPages.Add(Me.RibbonTab1)
        Me.MainRibbon.TabPages.Add(Me.RibbonTab2)
        Me.MainRibbon.TabPages.Add(Me.RibbonTabPage)
        Me.MainRibbon.TabPages.Add(Me.MainRibbonTab)
        Me.MainRibbon.TabPages.Add(Me.MainRibbonTab2)
        Me.MainRibbon.TabPages.Add(Me.MainRibbonTab3)
        Me.MainRibbon.TabPages.Add(Me.MainRibbonTab4)
        Me.MainRibbon.TabPages.Add(Me.MainRibbonTabPage)
        Me.MainRibbon.Name = "MainRibbon"
        Me.MainRibbon.Size = New System.Drawing.Size(1200, 150)
        Me.MainRibbon.TabIndex = 0
        '
        'HomeRibbonTab
        '
        Me.HomeRibbonTab.Controls.Add(Me.HomeRibbonGroup)
        Me.HomeRibbonTab.Controls.Add(Me.ProjectRibbonGroup)
        Me.HomeRibbonTab.Controls.Add(Me.LanguageRibbonGroup)
        Me.HomeRibbonTab.Controls.Add(Me.UnitsRibbonGroup)
        Me.HomeRibbonTab.Name = "HomeRibbonTab"
        Me.HomeRibbonTab.Text = "Home"
        '
        'HomeRibbonGroup
        '
        Me.HomeRibbonGroup.Name = "HomeRibbonGroup"
        Me.HomeRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.HomeRibbonGroup.Text = "Home"
        '
        'ProjectRibbonGroup
        '
        Me.ProjectRibbonGroup.Controls.Add(Me.ProjectInfoButton)
        Me.ProjectRibbonGroup.Name = "ProjectRibbonGroup"
        Me.ProjectRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ProjectRibbonGroup.Text = "Project"
        '
        'ProjectInfoButton
        '
        Me.ProjectInfoButton.Name = "ProjectInfoButton"
        Me.ProjectInfoButton.Size = New System.Drawing.Size(120, 24)
        Me.ProjectInfoButton.Text = "Project Info"
        '
        'LanguageRibbonGroup
        '
        Me.LanguageRibbonGroup.Controls.Add(Me.MoveModelButton)
        Me.LanguageRibbonGroup.Controls.Add(Me.DesignSectionInfoButton)
        Me.LanguageRibbonGroup.Name = "LanguageRibbonGroup"
        Me.LanguageRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.LanguageRibbonGroup.Text = "Language"
        '
        'MoveModelButton
        '
        Me.MoveModelButton.Name = "MoveModelButton"
        Me.MoveModelButton.Size = New System.Drawing.Size(120, 24)
        Me.MoveModelButton.Text = "Move Model"
        '
        'DesignSectionInfoButton
        '
        Me.DesignSectionInfoButton.Name = "DesignSectionInfoButton"
        Me.DesignSectionInfoButton.Size = New System.Drawing.Size(120, 24)
        Me.DesignSectionInfoButton.Text = "Design Section Info"
        '
        'UnitsRibbonGroup
        '
        Me.UnitsRibbonGroup.Controls.Add(Me.LanguagesComboBox)
        Me.UnitsRibbonGroup.Controls.Add(Me.MeasurementUnitsComboBox)
        Me.UnitsRibbonGroup.Name = "UnitsRibbonGroup"
        Me.UnitsRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.UnitsRibbonGroup.Text = "Units"
        '
        'LanguagesComboBox
        '
        Me.LanguagesComboBox.Name = "LanguagesComboBox"
        Me.LanguagesComboBox.Size = New System.Drawing.Size(120, 21)
        Me.LanguagesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'MeasurementUnitsComboBox
        '
        Me.MeasurementUnitsComboBox.Name = "MeasurementUnitsComboBox"
        Me.MeasurementUnitsComboBox.Size = New System.Drawing.Size(120, 21)
        Me.MeasurementUnitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MeasurementUnitsComboBox.Items.AddRange(New Object() {"Measurement Units 1", "Measurement Units 2"})
        '
        'SecondRibbonTab
        '
        Me.SecondRibbonTab.Controls.Add(Me.SettingsRibbonGroup)
        Me.SecondRibbonTab.Controls.Add(Me.CptRibbonGroup)
        Me.SecondRibbonTab.Controls.Add(Me.HelicalRibbonGroup)
        Me.SecondRibbonTab.Name = "SecondRibbonTab"
        Me.SecondRibbonTab.Text = "Second Ribbon Tab"
        '
        'SettingsRibbonGroup
        '
        Me.SettingsRibbonGroup.Controls.Add(Me.SettingsButton)
        Me.SettingsRibbonGroup.Name = "SettingsRibbonGroup"
        Me.SettingsRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.SettingsRibbonGroup.Text = "Settings"
        '
        'SettingsButton
        '
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(120, 24)
        Me.SettingsButton.Text = "Settings"
        '
        'CptRibbonGroup
        '
        Me.CptRibbonGroup.Controls.Add(Me.CptSplitButton)
        Me.CptRibbonGroup.Name = "CptRibbonGroup"
        Me.CptRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.CptRibbonGroup.Text = "Cpt"
        '
        'CptSplitButton
        '
        Me.CptSplitButton.Name = "CptSplitButton"
        Me.CptSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.CptSplitButton.Text = "Cpt"
        '
        'HelicalRibbonGroup
        '
        Me.HelicalRibbonGroup.Controls.Add(Me.HelicalButton)
        Me.HelicalRibbonGroup.Name = "HelicalRibbonGroup"
        Me.HelicalRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.HelicalRibbonGroup.Text = "Helical"
        '
        'HelicalButton
        '
        Me.HelicalButton.Name = "HelicalButton"
        Me.HelicalButton.Size = New System.Drawing.Size(120, 24)
        Me.HelicalButton.Text = "Helical"
        '
        'ThirdRibbonTab
        '
        Me.ThirdRibbonTab.Controls.Add(Me.ThirdRibbonGroup)
        Me.ThirdRibbonTab.Controls.Add(Me.CustomLayersRibbonGroup)
        Me.ThirdRibbonTab.Controls.Add(Me.WaterRibbonGroup)
        Me.ThirdRibbonTab.Name = "ThirdRibbonTab"
        Me.ThirdRibbonTab.Text = "Third Ribbon Tab"
        '
        'ThirdRibbonGroup
        '
        Me.ThirdRibbonGroup.Controls.Add(Me.MaterialsSplitButton)
        Me.ThirdRibbonGroup.Name = "ThirdRibbonGroup"
        Me.ThirdRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'MaterialsSplitButton
        '
        Me.MaterialsSplitButton.Name = "MaterialsSplitButton"
        Me.MaterialsSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.MaterialsSplitButton.Text = "Materials"
        '
        'CustomLayersRibbonGroup
        '
        Me.CustomLayersRibbonGroup.Controls.Add(Me.BoringBox)
        Me.CustomLayersRibbonGroup.Controls.Add(Me.BoringsButton)
        Me.CustomLayersRibbonGroup.Controls.Add(Me.CustomLayersSplitButton)
        Me.CustomLayersRibbonGroup.Name = "CustomLayersRibbonGroup"
        Me.CustomLayersRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.CustomLayersRibbonGroup.Text = "Custom Layers"
        '
        'BoringBox
        '
        Me.BoringBox.Name = "BoringBox"
        Me.BoringBox.Size = New System.Drawing.Size(120, 21)
        Me.BoringBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'BoringsButton
        '
        Me.BoringsButton.Name = "BoringsButton"
        Me.BoringsButton.Size = New System.Drawing.Size(120, 24)
        Me.BoringsButton.Text = "Borings"
        '
        'CustomLayersSplitButton
        '
        Me.CustomLayersSplitButton.Name = "CustomLayersSplitButton"
        Me.CustomLayersSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.CustomLayersSplitButton.Text = "Custom Layers"
        '
        'WaterRibbonGroup
        '
        Me.WaterRibbonGroup.Controls.Add(Me.RibbonSeparator)
        Me.WaterRibbonGroup.Controls.Add(Me.RibbonPanel)
        Me.WaterRibbonGroup.Controls.Add(Me.HeaderLabel)
        Me.WaterRibbonGroup.Controls.Add(Me.NquTipInput)
        Me.WaterRibbonGroup.Controls.Add(Me.SecondLabel)
        Me.WaterRibbonGroup.Controls.Add(Me.WallLevelInput)
        Me.WaterRibbonGroup.Controls.Add(Me.WaterOptionsSplitButton)
        Me.WaterRibbonGroup.Controls.Add(Me.ButtonGroupMain)
        Me.WaterRibbonGroup.Controls.Add(Me.EditSectionsButton)
        Me.WaterRibbonGroup.Controls.Add(Me.ViewSectionButton)
        Me.WaterRibbonGroup.Controls.Add(Me.AddSectionButton)
        Me.WaterRibbonGroup.Controls.Add(Me.ToolbarButton)
        Me.WaterRibbonGroup.Controls.Add(Me.MoveUpButton)
        Me.WaterRibbonGroup.Controls.Add(Me.MoveDownButton)
        Me.WaterRibbonGroup.Controls.Add(Me.AddBlankDsButton)
        Me.WaterRibbonGroup.Name = "WaterRibbonGroup"
        Me.WaterRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.WaterRibbonGroup.Text = "Water"
        '
        'RibbonSeparator
        '
        Me.RibbonSeparator.Name = "RibbonSeparator"
        Me.RibbonSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'RibbonPanel
        '
        Me.RibbonPanel.Name = "RibbonPanel"
        Me.RibbonPanel.Size = New System.Drawing.Size(120, 2)
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(120, 20)
        Me.HeaderLabel.Text = "Header"
        '
        'NquTipInput
        '
        Me.NquTipInput.Name = "NquTipInput"
        Me.NquTipInput.Size = New System.Drawing.Size(120, 21)
        Me.NquTipInput.DecimalPlaces = 2
        Me.NquTipInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NquTipInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'SecondLabel
        '
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Size = New System.Drawing.Size(120, 20)
        Me.SecondLabel.Text = "Second"
        '
        'WallLevelInput
        '
        Me.WallLevelInput.Name = "WallLevelInput"
        Me.WallLevelInput.Size = New System.Drawing.Size(120, 21)
        Me.WallLevelInput.DecimalPlaces = 2
        Me.WallLevelInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.WallLevelInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'WaterOptionsSplitButton
        '
        Me.WaterOptionsSplitButton.Name = "WaterOptionsSplitButton"
        Me.WaterOptionsSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.WaterOptionsSplitButton.Text = "Water Options"
        '
        'ButtonGroupMain
        '
        Me.ButtonGroupMain.Name = "ButtonGroupMain"
        '
        'EditSectionsButton
        '
        Me.EditSectionsButton.Name = "EditSectionsButton"
        Me.EditSectionsButton.Size = New System.Drawing.Size(120, 24)
        Me.EditSectionsButton.Text = "Edit Sections"
        '
        'ViewSectionButton
        '
        Me.ViewSectionButton.Name = "ViewSectionButton"
        Me.ViewSectionButton.Size = New System.Drawing.Size(120, 24)
        Me.ViewSectionButton.Text = "View Section"
        '
        'AddSectionButton
        '
        Me.AddSectionButton.Name = "AddSectionButton"
        Me.AddSectionButton.Size = New System.Drawing.Size(120, 24)
        Me.AddSectionButton.Text = "Add Section"
        '
        'ToolbarButton
        '
        Me.ToolbarButton.Name = "ToolbarButton"
        Me.ToolbarButton.Size = New System.Drawing.Size(120, 24)
        Me.ToolbarButton.Text = "Toolbar"
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(120, 24)
        Me.MoveUpButton.Text = "Move Up"
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(120, 24)
        Me.MoveDownButton.Text = "Move Down"
        '
        'AddBlankDsButton
        '
        Me.AddBlankDsButton.Name = "AddBlankDsButton"
        Me.AddBlankDsButton.Size = New System.Drawing.Size(120, 24)
        Me.AddBlankDsButton.Text = "Add Blank Ds"
        '
        'HelicalTab
        '
        Me.HelicalTab.Controls.Add(Me.FirstRibbonGroup)
        Me.HelicalTab.Controls.Add(Me.SecondRibbonGroup)
        Me.HelicalTab.Name = "HelicalTab"
        Me.HelicalTab.Text = "Helical"
        '
        'FirstRibbonGroup
        '
        Me.FirstRibbonGroup.Controls.Add(Me.CalcSelectedButton)
        Me.FirstRibbonGroup.Controls.Add(Me.CalcAllButton)
        Me.FirstRibbonGroup.Controls.Add(Me.MaterialsButton)
        Me.FirstRibbonGroup.Controls.Add(Me.SteelButton)
        Me.FirstRibbonGroup.Name = "FirstRibbonGroup"
        Me.FirstRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'CalcSelectedButton
        '
        Me.CalcSelectedButton.Name = "CalcSelectedButton"
        Me.CalcSelectedButton.Size = New System.Drawing.Size(120, 24)
        Me.CalcSelectedButton.Text = "Calc Selected"
        '
        'CalcAllButton
        '
        Me.CalcAllButton.Name = "CalcAllButton"
        Me.CalcAllButton.Size = New System.Drawing.Size(120, 24)
        Me.CalcAllButton.Text = "Calc All"
        '
        'MaterialsButton
        '
        Me.MaterialsButton.Name = "MaterialsButton"
        Me.MaterialsButton.Size = New System.Drawing.Size(120, 24)
        Me.MaterialsButton.Text = "Materials"
        '
        'SteelButton
        '
        Me.SteelButton.Name = "SteelButton"
        Me.SteelButton.Size = New System.Drawing.Size(120, 24)
        Me.SteelButton.Text = "Steel"
        '
        'SecondRibbonGroup
        '
        Me.SecondRibbonGroup.Controls.Add(Me.EditLoadsButton)
        Me.SecondRibbonGroup.Name = "SecondRibbonGroup"
        Me.SecondRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'EditLoadsButton
        '
        Me.EditLoadsButton.Name = "EditLoadsButton"
        Me.EditLoadsButton.Size = New System.Drawing.Size(120, 24)
        Me.EditLoadsButton.Text = "Edit Loads"
        '
        'SecondRibbonTab2
        '
        Me.SecondRibbonTab2.Controls.Add(Me.FsGeoGroup)
        Me.SecondRibbonTab2.Controls.Add(Me.FourthRibbonGroup)
        Me.SecondRibbonTab2.Controls.Add(Me.FifthRibbonGroup)
        Me.SecondRibbonTab2.Name = "SecondRibbonTab2"
        Me.SecondRibbonTab2.Text = "Second Ribbon Tab 2"
        '
        'FsGeoGroup
        '
        Me.FsGeoGroup.Controls.Add(Me.ScodesEditSplitButton)
        Me.FsGeoGroup.Controls.Add(Me.AnalysisLabel)
        Me.FsGeoGroup.Controls.Add(Me.CodeDropDown)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07Button)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07ToggleButton)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07ButtonTwo)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07ButtonThree)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07ButtonFour)
        Me.FsGeoGroup.Controls.Add(Me.ScodesGenEur07ButtonFive)
        Me.FsGeoGroup.Controls.Add(Me.CodeButton)
        Me.FsGeoGroup.Controls.Add(Me.SelectSoilCodeButton)
        Me.FsGeoGroup.Name = "FsGeoGroup"
        Me.FsGeoGroup.Size = New System.Drawing.Size(130, 110)
        Me.FsGeoGroup.Text = "Fs Geo"
        '
        'ScodesEditSplitButton
        '
        Me.ScodesEditSplitButton.Name = "ScodesEditSplitButton"
        Me.ScodesEditSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.ScodesEditSplitButton.Text = "Scodes Edit"
        '
        'AnalysisLabel
        '
        Me.AnalysisLabel.Name = "AnalysisLabel"
        Me.AnalysisLabel.Size = New System.Drawing.Size(120, 20)
        '
        'CodeDropDown
        '
        Me.CodeDropDown.Name = "CodeDropDown"
        Me.CodeDropDown.Size = New System.Drawing.Size(120, 24)
        Me.CodeDropDown.Text = "Code"
        '
        'ScodesGenEur07Button
        '
        Me.ScodesGenEur07Button.Name = "ScodesGenEur07Button"
        Me.ScodesGenEur07Button.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07Button.Text = "Scodes Gen Eur 07"
        '
        'ScodesGenEur07ToggleButton
        '
        Me.ScodesGenEur07ToggleButton.Name = "ScodesGenEur07ToggleButton"
        Me.ScodesGenEur07ToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ToggleButton.Text = "Scodes Gen Eur 07"
        '
        'ScodesGenEur07ButtonTwo
        '
        Me.ScodesGenEur07ButtonTwo.Name = "ScodesGenEur07ButtonTwo"
        Me.ScodesGenEur07ButtonTwo.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ButtonTwo.Text = "Scodes Gen Eur 07 Button Two"
        '
        'ScodesGenEur07ButtonThree
        '
        Me.ScodesGenEur07ButtonThree.Name = "ScodesGenEur07ButtonThree"
        Me.ScodesGenEur07ButtonThree.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ButtonThree.Text = "Scodes Gen Eur 07 Button Three"
        '
        'ScodesGenEur07ButtonFour
        '
        Me.ScodesGenEur07ButtonFour.Name = "ScodesGenEur07ButtonFour"
        Me.ScodesGenEur07ButtonFour.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ButtonFour.Text = "Scodes Gen Eur 07 Button Four"
        '
        'ScodesGenEur07ButtonFive
        '
        Me.ScodesGenEur07ButtonFive.Name = "ScodesGenEur07ButtonFive"
        Me.ScodesGenEur07ButtonFive.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ButtonFive.Text = "Scodes Gen Eur 07 Button Five"
        '
        'CodeButton
        '
        Me.CodeButton.Name = "CodeButton"
        Me.CodeButton.Size = New System.Drawing.Size(120, 24)
        Me.CodeButton.Text = "Code"
        '
        'SelectSoilCodeButton
        '
        Me.SelectSoilCodeButton.Name = "SelectSoilCodeButton"
        Me.SelectSoilCodeButton.Size = New System.Drawing.Size(120, 24)
        Me.SelectSoilCodeButton.Text = "Select Soil Code"
        '
        'FourthRibbonGroup
        '
        Me.FourthRibbonGroup.Controls.Add(Me.FsShaftTextBox)
        Me.FourthRibbonGroup.Controls.Add(Me.RibbonSeparator2)
        Me.FourthRibbonGroup.Controls.Add(Me.FsStrTextBox)
        Me.FourthRibbonGroup.Controls.Add(Me.BearingFsInput)
        Me.FourthRibbonGroup.Name = "FourthRibbonGroup"
        Me.FourthRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'FsShaftTextBox
        '
        Me.FsShaftTextBox.Name = "FsShaftTextBox"
        Me.FsShaftTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        Me.RibbonSeparator2.Size = New System.Drawing.Size(120, 5)
        '
        'FsStrTextBox
        '
        Me.FsStrTextBox.Name = "FsStrTextBox"
        Me.FsStrTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'BearingFsInput
        '
        Me.BearingFsInput.Name = "BearingFsInput"
        Me.BearingFsInput.Size = New System.Drawing.Size(120, 21)
        '
        'FifthRibbonGroup
        '
        Me.FifthRibbonGroup.Controls.Add(Me.SecondaryDropDown)
        Me.FifthRibbonGroup.Controls.Add(Me.DrainedDrainedButton)
        Me.FifthRibbonGroup.Controls.Add(Me.DrainedUndrainedButton)
        Me.FifthRibbonGroup.Controls.Add(Me.DrainedSelectUndrainedButton)
        Me.FifthRibbonGroup.Name = "FifthRibbonGroup"
        Me.FifthRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'SecondaryDropDown
        '
        Me.SecondaryDropDown.Name = "SecondaryDropDown"
        Me.SecondaryDropDown.Size = New System.Drawing.Size(120, 24)
        '
        'DrainedDrainedButton
        '
        Me.DrainedDrainedButton.Name = "DrainedDrainedButton"
        Me.DrainedDrainedButton.Size = New System.Drawing.Size(120, 24)
        Me.DrainedDrainedButton.Text = "Drained Drained"
        '
        'DrainedUndrainedButton
        '
        Me.DrainedUndrainedButton.Name = "DrainedUndrainedButton"
        Me.DrainedUndrainedButton.Size = New System.Drawing.Size(120, 24)
        Me.DrainedUndrainedButton.Text = "Drained Undrained"
        '
        'DrainedSelectUndrainedButton
        '
        Me.DrainedSelectUndrainedButton.Name = "DrainedSelectUndrainedButton"
        Me.DrainedSelectUndrainedButton.Size = New System.Drawing.Size(120, 24)
        Me.DrainedSelectUndrainedButton.Text = "Drained Select Undrained"
        '
        'ThirdRibbonTab2
        '
        Me.ThirdRibbonTab2.Controls.Add(Me.SixthRibbonGroup)
        Me.ThirdRibbonTab2.Controls.Add(Me.SeventhRibbonGroup)
        Me.ThirdRibbonTab2.Name = "ThirdRibbonTab2"
        Me.ThirdRibbonTab2.Text = "Third Ribbon Tab 2"
        '
        'SixthRibbonGroup
        '
        Me.SixthRibbonGroup.Controls.Add(Me.SteelCodeDropDown)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButton)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButtonTwo)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButtonThree)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButtonFour)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButtonFive)
        Me.SixthRibbonGroup.Controls.Add(Me.FirstSeparator2)
        Me.SixthRibbonGroup.Controls.Add(Me.SecondSeparator2)
        Me.SixthRibbonGroup.Controls.Add(Me.StrcEurButtonSix)
        Me.SixthRibbonGroup.Name = "SixthRibbonGroup"
        Me.SixthRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'SteelCodeDropDown
        '
        Me.SteelCodeDropDown.Name = "SteelCodeDropDown"
        Me.SteelCodeDropDown.Size = New System.Drawing.Size(120, 24)
        '
        'StrcEurButton
        '
        Me.StrcEurButton.Name = "StrcEurButton"
        Me.StrcEurButton.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButton.Text = "Strc Eur"
        '
        'StrcEurButtonTwo
        '
        Me.StrcEurButtonTwo.Name = "StrcEurButtonTwo"
        Me.StrcEurButtonTwo.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButtonTwo.Text = "Strc Eur Button Two"
        '
        'StrcEurButtonThree
        '
        Me.StrcEurButtonThree.Name = "StrcEurButtonThree"
        Me.StrcEurButtonThree.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButtonThree.Text = "Strc Eur Button Three"
        '
        'StrcEurButtonFour
        '
        Me.StrcEurButtonFour.Name = "StrcEurButtonFour"
        Me.StrcEurButtonFour.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButtonFour.Text = "Strc Eur Button Four"
        '
        'StrcEurButtonFive
        '
        Me.StrcEurButtonFive.Name = "StrcEurButtonFive"
        Me.StrcEurButtonFive.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButtonFive.Text = "Strc Eur Button Five"
        '
        'FirstSeparator2
        '
        Me.FirstSeparator2.Name = "FirstSeparator2"
        Me.FirstSeparator2.Size = New System.Drawing.Size(120, 5)
        '
        'SecondSeparator2
        '
        Me.SecondSeparator2.Name = "SecondSeparator2"
        Me.SecondSeparator2.Size = New System.Drawing.Size(120, 5)
        '
        'StrcEurButtonSix
        '
        Me.StrcEurButtonSix.Name = "StrcEurButtonSix"
        Me.StrcEurButtonSix.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButtonSix.Text = "Strc Eur Button Six"
        '
        'SeventhRibbonGroup
        '
        Me.SeventhRibbonGroup.Controls.Add(Me.WhatIsNewButton)
        Me.SeventhRibbonGroup.Controls.Add(Me.OpenHelpManualButton)
        Me.SeventhRibbonGroup.Controls.Add(Me.SpareButton)
        Me.SeventhRibbonGroup.Controls.Add(Me.OpenTheoryManButton)
        Me.SeventhRibbonGroup.Controls.Add(Me.ExtraActionButton)
        Me.SeventhRibbonGroup.Controls.Add(Me.ExtraActionButtonTwo)
        Me.SeventhRibbonGroup.Controls.Add(Me.SteelCodeOption5)
        Me.SeventhRibbonGroup.Name = "SeventhRibbonGroup"
        Me.SeventhRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'WhatIsNewButton
        '
        Me.WhatIsNewButton.Name = "WhatIsNewButton"
        Me.WhatIsNewButton.Size = New System.Drawing.Size(120, 24)
        Me.WhatIsNewButton.Text = "What Is New"
        '
        'OpenHelpManualButton
        '
        Me.OpenHelpManualButton.Name = "OpenHelpManualButton"
        Me.OpenHelpManualButton.Size = New System.Drawing.Size(120, 24)
        Me.OpenHelpManualButton.Text = "Open Help Manual"
        '
        'SpareButton
        '
        Me.SpareButton.Name = "SpareButton"
        Me.SpareButton.Size = New System.Drawing.Size(120, 24)
        Me.SpareButton.Text = "Spare"
        '
        'OpenTheoryManButton
        '
        Me.OpenTheoryManButton.Name = "OpenTheoryManButton"
        Me.OpenTheoryManButton.Size = New System.Drawing.Size(120, 24)
        Me.OpenTheoryManButton.Text = "Open Theory Man"
        '
        'ExtraActionButton
        '
        Me.ExtraActionButton.Name = "ExtraActionButton"
        Me.ExtraActionButton.Size = New System.Drawing.Size(120, 24)
        Me.ExtraActionButton.Text = "Extra Action"
        '
        'ExtraActionButtonTwo
        '
        Me.ExtraActionButtonTwo.Name = "ExtraActionButtonTwo"
        Me.ExtraActionButtonTwo.Size = New System.Drawing.Size(120, 24)
        Me.ExtraActionButtonTwo.Text = "Extra Action Button Two"
        '
        'SteelCodeOption5
        '
        Me.SteelCodeOption5.Name = "SteelCodeOption5"
        Me.SteelCodeOption5.Size = New System.Drawing.Size(120, 24)
        Me.SteelCodeOption5.Text = "Steel Code Option 5"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Controls.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Controls.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Controls.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Controls.Add(Me.RibbonGroup4)
        Me.RibbonTab1.Controls.Add(Me.RibbonGroup5)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Ribbon Tab 1"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Controls.Add(Me.PanelButton1)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton2)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton3)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton4)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton5)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton6)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton7)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton8)
        Me.RibbonGroup1.Controls.Add(Me.PanelSeparator1)
        Me.RibbonGroup1.Controls.Add(Me.PanelButton9)
        Me.RibbonGroup1.Controls.Add(Me.PanelSeparator2)
        Me.RibbonGroup1.Controls.Add(Me.PanelSeparator3)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Size = New System.Drawing.Size(130, 110)
        '
        'PanelButton1
        '
        Me.PanelButton1.Name = "PanelButton1"
        Me.PanelButton1.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton1.Text = "Panel 1"
        '
        'PanelButton2
        '
        Me.PanelButton2.Name = "PanelButton2"
        Me.PanelButton2.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton2.Text = "Panel 2"
        '
        'PanelButton3
        '
        Me.PanelButton3.Name = "PanelButton3"
        Me.PanelButton3.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton3.Text = "Panel 3"
        '
        'PanelButton4
        '
        Me.PanelButton4.Name = "PanelButton4"
        Me.PanelButton4.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton4.Text = "Panel 4"
        '
        'PanelButton5
        '
        Me.PanelButton5.Name = "PanelButton5"
        Me.PanelButton5.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton5.Text = "Panel 5"
        '
        'PanelButton6
        '
        Me.PanelButton6.Name = "PanelButton6"
        Me.PanelButton6.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton6.Text = "Panel 6"
        '
        'PanelButton7
        '
        Me.PanelButton7.Name = "PanelButton7"
        Me.PanelButton7.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton7.Text = "Panel 7"
        '
        'PanelButton8
        '
        Me.PanelButton8.Name = "PanelButton8"
        Me.PanelButton8.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton8.Text = "Panel 8"
        '
        'PanelSeparator1
        '
        Me.PanelSeparator1.Name = "PanelSeparator1"
        Me.PanelSeparator1.Size = New System.Drawing.Size(120, 5)
        '
        'PanelButton9
        '
        Me.PanelButton9.Name = "PanelButton9"
        Me.PanelButton9.Size = New System.Drawing.Size(120, 24)
        Me.PanelButton9.Text = "Panel 9"
        '
        'PanelSeparator2
        '
        Me.PanelSeparator2.Name = "PanelSeparator2"
        Me.PanelSeparator2.Size = New System.Drawing.Size(120, 5)
        '
        'PanelSeparator3
        '
        Me.PanelSeparator3.Name = "PanelSeparator3"
        Me.PanelSeparator3.Size = New System.Drawing.Size(120, 5)
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Controls.Add(Me.GridToggle)
        Me.RibbonGroup2.Controls.Add(Me.AxesOnOffToggle)
        Me.RibbonGroup2.Controls.Add(Me.SnapToggle)
        Me.RibbonGroup2.Controls.Add(Me.SnapOptionButton)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'GridToggle
        '
        Me.GridToggle.Name = "GridToggle"
        Me.GridToggle.Size = New System.Drawing.Size(120, 24)
        Me.GridToggle.Text = "Grid"
        '
        'AxesOnOffToggle
        '
        Me.AxesOnOffToggle.Name = "AxesOnOffToggle"
        Me.AxesOnOffToggle.Size = New System.Drawing.Size(120, 24)
        Me.AxesOnOffToggle.Text = "Axes On Off"
        '
        'SnapToggle
        '
        Me.SnapToggle.Name = "SnapToggle"
        Me.SnapToggle.Size = New System.Drawing.Size(120, 24)
        Me.SnapToggle.Text = "Snap"
        '
        'SnapOptionButton
        '
        Me.SnapOptionButton.Name = "SnapOptionButton"
        Me.SnapOptionButton.Size = New System.Drawing.Size(120, 24)
        Me.SnapOptionButton.Text = "Snap Option"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Controls.Add(Me.ToolBarButton45)
        Me.RibbonGroup3.Controls.Add(Me.ToolBarButton46)
        Me.RibbonGroup3.Controls.Add(Me.ToolBarButton47Toggle)
        Me.RibbonGroup3.Controls.Add(Me.ToolBarButton48)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Size = New System.Drawing.Size(130, 110)
        '
        'ToolBarButton45
        '
        Me.ToolBarButton45.Name = "ToolBarButton45"
        Me.ToolBarButton45.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton45.Text = "Tool Bar 45"
        '
        'ToolBarButton46
        '
        Me.ToolBarButton46.Name = "ToolBarButton46"
        Me.ToolBarButton46.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton46.Text = "Tool Bar 46"
        '
        'ToolBarButton47Toggle
        '
        Me.ToolBarButton47Toggle.Name = "ToolBarButton47Toggle"
        Me.ToolBarButton47Toggle.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton47Toggle.Text = "Tool Bar Button 47"
        '
        'ToolBarButton48
        '
        Me.ToolBarButton48.Name = "ToolBarButton48"
        Me.ToolBarButton48.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton48.Text = "Tool Bar 48"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Controls.Add(Me.ToolBarButton45Toggle)
        Me.RibbonGroup4.Controls.Add(Me.ToolBarButton46Toggle)
        Me.RibbonGroup4.Controls.Add(Me.ToolBarButton47ToggleAlt)
        Me.RibbonGroup4.Controls.Add(Me.ShowAssumptionsToggle)
        Me.RibbonGroup4.Controls.Add(Me.OptionToggle1)
        Me.RibbonGroup4.Controls.Add(Me.BoringSideToggle)
        Me.RibbonGroup4.Controls.Add(Me.DropDown1)
        Me.RibbonGroup4.Controls.Add(Me.NewButton)
        Me.RibbonGroup4.Controls.Add(Me.CloseProgramButton)
        Me.RibbonGroup4.Controls.Add(Me.DropDown2)
        Me.RibbonGroup4.Controls.Add(Me.RibbonButton7Toggle)
        Me.RibbonGroup4.Controls.Add(Me.ShowAllFactorsToggle)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Size = New System.Drawing.Size(130, 110)
        '
        'ToolBarButton45Toggle
        '
        Me.ToolBarButton45Toggle.Name = "ToolBarButton45Toggle"
        Me.ToolBarButton45Toggle.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton45Toggle.Text = "Tool Bar Button 45"
        '
        'ToolBarButton46Toggle
        '
        Me.ToolBarButton46Toggle.Name = "ToolBarButton46Toggle"
        Me.ToolBarButton46Toggle.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton46Toggle.Text = "Tool Bar Button 46"
        '
        'ToolBarButton47ToggleAlt
        '
        Me.ToolBarButton47ToggleAlt.Name = "ToolBarButton47ToggleAlt"
        Me.ToolBarButton47ToggleAlt.Size = New System.Drawing.Size(120, 24)
        Me.ToolBarButton47ToggleAlt.Text = "Tool Bar Button 47 Toggle Alt"
        '
        'ShowAssumptionsToggle
        '
        Me.ShowAssumptionsToggle.Name = "ShowAssumptionsToggle"
        Me.ShowAssumptionsToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowAssumptionsToggle.Text = "Show Assumptions"
        '
        'OptionToggle1
        '
        Me.OptionToggle1.Name = "OptionToggle1"
        Me.OptionToggle1.Size = New System.Drawing.Size(120, 24)
        Me.OptionToggle1.Text = "Option 1"
        '
        'BoringSideToggle
        '
        Me.BoringSideToggle.Name = "BoringSideToggle"
        Me.BoringSideToggle.Size = New System.Drawing.Size(120, 24)
        Me.BoringSideToggle.Text = "Boring Side"
        '
        'DropDown1
        '
        Me.DropDown1.Name = "DropDown1"
        Me.DropDown1.Size = New System.Drawing.Size(120, 24)
        Me.DropDown1.Text = "1"
        '
        'NewButton
        '
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(120, 24)
        Me.NewButton.Text = "New"
        '
        'CloseProgramButton
        '
        Me.CloseProgramButton.Name = "CloseProgramButton"
        Me.CloseProgramButton.Size = New System.Drawing.Size(120, 24)
        Me.CloseProgramButton.Text = "Close Program"
        '
        'DropDown2
        '
        Me.DropDown2.Name = "DropDown2"
        Me.DropDown2.Size = New System.Drawing.Size(120, 24)
        Me.DropDown2.Text = "2"
        '
        'RibbonButton7Toggle
        '
        Me.RibbonButton7Toggle.Name = "RibbonButton7Toggle"
        Me.RibbonButton7Toggle.Size = New System.Drawing.Size(120, 24)
        Me.RibbonButton7Toggle.Text = "Ribbon Button 7"
        '
        'ShowAllFactorsToggle
        '
        Me.ShowAllFactorsToggle.Name = "ShowAllFactorsToggle"
        Me.ShowAllFactorsToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowAllFactorsToggle.Text = "Show All Factors"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Controls.Add(Me.DropDown3)
        Me.RibbonGroup5.Controls.Add(Me.DropDown4)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Size = New System.Drawing.Size(130, 110)
        '
        'DropDown3
        '
        Me.DropDown3.Name = "DropDown3"
        Me.DropDown3.Size = New System.Drawing.Size(120, 24)
        Me.DropDown3.Text = "3"
        '
        'DropDown4
        '
        Me.DropDown4.Name = "DropDown4"
        Me.DropDown4.Size = New System.Drawing.Size(120, 24)
        Me.DropDown4.Text = "4"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Controls.Add(Me.RibbonGroup6)
        Me.RibbonTab2.Controls.Add(Me.RibbonGroup7)
        Me.RibbonTab2.Controls.Add(Me.MainRibbonGroup)
        Me.RibbonTab2.Controls.Add(Me.SecondRibbonGroup2)
        Me.RibbonTab2.Controls.Add(Me.ThirdRibbonGroup2)
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "Ribbon Tab 2"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Controls.Add(Me.AnalysisSettingsButton)
        Me.RibbonGroup6.Controls.Add(Me.SaveButton)
        Me.RibbonGroup6.Controls.Add(Me.OpenButton)
        Me.RibbonGroup6.Controls.Add(Me.DropDown5)
        Me.RibbonGroup6.Controls.Add(Me.SaveAsButton)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Size = New System.Drawing.Size(130, 110)
        '
        'AnalysisSettingsButton
        '
        Me.AnalysisSettingsButton.Name = "AnalysisSettingsButton"
        Me.AnalysisSettingsButton.Size = New System.Drawing.Size(120, 24)
        Me.AnalysisSettingsButton.Text = "Analysis Settings"
        '
        'SaveButton
        '
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(120, 24)
        Me.SaveButton.Text = "Save"
        '
        'OpenButton
        '
        Me.OpenButton.Name = "OpenButton"
        Me.OpenButton.Size = New System.Drawing.Size(120, 24)
        Me.OpenButton.Text = "Open"
        '
        'DropDown5
        '
        Me.DropDown5.Name = "DropDown5"
        Me.DropDown5.Size = New System.Drawing.Size(120, 24)
        Me.DropDown5.Text = "5"
        '
        'SaveAsButton
        '
        Me.SaveAsButton.Name = "SaveAsButton"
        Me.SaveAsButton.Size = New System.Drawing.Size(120, 24)
        Me.SaveAsButton.Text = "Save As"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Controls.Add(Me.ResultsWallMToggle)
        Me.RibbonGroup7.Controls.Add(Me.ResultsShearToggle)
        Me.RibbonGroup7.Controls.Add(Me.AxialResultsToggle)
        Me.RibbonGroup7.Controls.Add(Me.ResultsDisplacementToggle)
        Me.RibbonGroup7.Controls.Add(Me.ResultsSettlementToggle)
        Me.RibbonGroup7.Controls.Add(Me.OptionToggle2)
        Me.RibbonGroup7.Controls.Add(Me.RatCombToggle)
        Me.RibbonGroup7.Controls.Add(Me.OptionToggle3)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Size = New System.Drawing.Size(130, 110)
        '
        'ResultsWallMToggle
        '
        Me.ResultsWallMToggle.Name = "ResultsWallMToggle"
        Me.ResultsWallMToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResultsWallMToggle.Text = "Results Wall M"
        '
        'ResultsShearToggle
        '
        Me.ResultsShearToggle.Name = "ResultsShearToggle"
        Me.ResultsShearToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResultsShearToggle.Text = "Results Shear"
        '
        'AxialResultsToggle
        '
        Me.AxialResultsToggle.Name = "AxialResultsToggle"
        Me.AxialResultsToggle.Size = New System.Drawing.Size(120, 24)
        Me.AxialResultsToggle.Text = "Axial Results"
        '
        'ResultsDisplacementToggle
        '
        Me.ResultsDisplacementToggle.Name = "ResultsDisplacementToggle"
        Me.ResultsDisplacementToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResultsDisplacementToggle.Text = "Results Displacement"
        '
        'ResultsSettlementToggle
        '
        Me.ResultsSettlementToggle.Name = "ResultsSettlementToggle"
        Me.ResultsSettlementToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResultsSettlementToggle.Text = "Results Settlement"
        '
        'OptionToggle2
        '
        Me.OptionToggle2.Name = "OptionToggle2"
        Me.OptionToggle2.Size = New System.Drawing.Size(120, 24)
        Me.OptionToggle2.Text = "Option 2"
        '
        'RatCombToggle
        '
        Me.RatCombToggle.Name = "RatCombToggle"
        Me.RatCombToggle.Size = New System.Drawing.Size(120, 24)
        Me.RatCombToggle.Text = "Rat Comb"
        '
        'OptionToggle3
        '
        Me.OptionToggle3.Name = "OptionToggle3"
        Me.OptionToggle3.Size = New System.Drawing.Size(120, 24)
        Me.OptionToggle3.Text = "Option 3"
        '
        'MainRibbonGroup
        '
        Me.MainRibbonGroup.Controls.Add(Me.PrimaryToggle)
        Me.MainRibbonGroup.Controls.Add(Me.ResultsStrButton)
        Me.MainRibbonGroup.Controls.Add(Me.ShowMcapToggle)
        Me.MainRibbonGroup.Controls.Add(Me.ShowVcapToggle)
        Me.MainRibbonGroup.Name = "MainRibbonGroup"
        Me.MainRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'PrimaryToggle
        '
        Me.PrimaryToggle.Name = "PrimaryToggle"
        Me.PrimaryToggle.Size = New System.Drawing.Size(120, 24)
        Me.PrimaryToggle.Text = "Primary"
        '
        'ResultsStrButton
        '
        Me.ResultsStrButton.Name = "ResultsStrButton"
        Me.ResultsStrButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsStrButton.Text = "Results Str"
        '
        'ShowMcapToggle
        '
        Me.ShowMcapToggle.Name = "ShowMcapToggle"
        Me.ShowMcapToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowMcapToggle.Text = "Show Mcap"
        '
        'ShowVcapToggle
        '
        Me.ShowVcapToggle.Name = "ShowVcapToggle"
        Me.ShowVcapToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowVcapToggle.Text = "Show Vcap"
        '
        'SecondRibbonGroup2
        '
        Me.SecondRibbonGroup2.Controls.Add(Me.ResultsShtWallButton)
        Me.SecondRibbonGroup2.Controls.Add(Me.SecondaryToggle)
        Me.SecondRibbonGroup2.Controls.Add(Me.TertiaryToggle)
        Me.SecondRibbonGroup2.Controls.Add(Me.QuaternaryToggle)
        Me.SecondRibbonGroup2.Controls.Add(Me.ResultsQButton)
        Me.SecondRibbonGroup2.Controls.Add(Me.ResultsEqButton)
        Me.SecondRibbonGroup2.Controls.Add(Me.ExtraToggleOne)
        Me.SecondRibbonGroup2.Controls.Add(Me.ResultsUwallButton)
        Me.SecondRibbonGroup2.Controls.Add(Me.ExtraToggleTwo)
        Me.SecondRibbonGroup2.Name = "SecondRibbonGroup2"
        Me.SecondRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'ResultsShtWallButton
        '
        Me.ResultsShtWallButton.Name = "ResultsShtWallButton"
        Me.ResultsShtWallButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsShtWallButton.Text = "Results Sht Wall"
        '
        'SecondaryToggle
        '
        Me.SecondaryToggle.Name = "SecondaryToggle"
        Me.SecondaryToggle.Size = New System.Drawing.Size(120, 24)
        Me.SecondaryToggle.Text = "Secondary"
        '
        'TertiaryToggle
        '
        Me.TertiaryToggle.Name = "TertiaryToggle"
        Me.TertiaryToggle.Size = New System.Drawing.Size(120, 24)
        Me.TertiaryToggle.Text = "Tertiary"
        '
        'QuaternaryToggle
        '
        Me.QuaternaryToggle.Name = "QuaternaryToggle"
        Me.QuaternaryToggle.Size = New System.Drawing.Size(120, 24)
        Me.QuaternaryToggle.Text = "Quaternary"
        '
        'ResultsQButton
        '
        Me.ResultsQButton.Name = "ResultsQButton"
        Me.ResultsQButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsQButton.Text = "Results Q"
        '
        'ResultsEqButton
        '
        Me.ResultsEqButton.Name = "ResultsEqButton"
        Me.ResultsEqButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsEqButton.Text = "Results Eq"
        '
        'ExtraToggleOne
        '
        Me.ExtraToggleOne.Name = "ExtraToggleOne"
        Me.ExtraToggleOne.Size = New System.Drawing.Size(120, 24)
        Me.ExtraToggleOne.Text = "Extra Toggle One"
        '
        'ResultsUwallButton
        '
        Me.ResultsUwallButton.Name = "ResultsUwallButton"
        Me.ResultsUwallButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsUwallButton.Text = "Results Uwall"
        '
        'ExtraToggleTwo
        '
        Me.ExtraToggleTwo.Name = "ExtraToggleTwo"
        Me.ExtraToggleTwo.Size = New System.Drawing.Size(120, 24)
        Me.ExtraToggleTwo.Text = "Extra Toggle Two"
        '
        'ThirdRibbonGroup2
        '
        Me.ThirdRibbonGroup2.Controls.Add(Me.ShowCriticalToggle)
        Me.ThirdRibbonGroup2.Controls.Add(Me.ShowCylinderToggle)
        Me.ThirdRibbonGroup2.Controls.Add(Me.ShowPlateMethodToggle)
        Me.ThirdRibbonGroup2.Controls.Add(Me.FirstSeparator3)
        Me.ThirdRibbonGroup2.Controls.Add(Me.ShowTensionToggle)
        Me.ThirdRibbonGroup2.Name = "ThirdRibbonGroup2"
        Me.ThirdRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'ShowCriticalToggle
        '
        Me.ShowCriticalToggle.Name = "ShowCriticalToggle"
        Me.ShowCriticalToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowCriticalToggle.Text = "Show Critical"
        '
        'ShowCylinderToggle
        '
        Me.ShowCylinderToggle.Name = "ShowCylinderToggle"
        Me.ShowCylinderToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowCylinderToggle.Text = "Show Cylinder"
        '
        'ShowPlateMethodToggle
        '
        Me.ShowPlateMethodToggle.Name = "ShowPlateMethodToggle"
        Me.ShowPlateMethodToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowPlateMethodToggle.Text = "Show Plate Method"
        '
        'FirstSeparator3
        '
        Me.FirstSeparator3.Name = "FirstSeparator3"
        Me.FirstSeparator3.Size = New System.Drawing.Size(120, 5)
        '
        'ShowTensionToggle
        '
        Me.ShowTensionToggle.Name = "ShowTensionToggle"
        Me.ShowTensionToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowTensionToggle.Text = "Show Tension"
        '
        'RibbonTabPage
        '
        Me.RibbonTabPage.Controls.Add(Me.FourthRibbonGroup2)
        Me.RibbonTabPage.Controls.Add(Me.FifthRibbonGroup2)
        Me.RibbonTabPage.Controls.Add(Me.SixthRibbonGroup2)
        Me.RibbonTabPage.Controls.Add(Me.SeventhRibbonGroup2)
        Me.RibbonTabPage.Controls.Add(Me.EighthRibbonGroup)
        Me.RibbonTabPage.Controls.Add(Me.LoadTestGroup)
        Me.RibbonTabPage.Controls.Add(Me.WizardRibbonGroup)
        Me.RibbonTabPage.Controls.Add(Me.ResultsRibbonGroup)
        Me.RibbonTabPage.Controls.Add(Me.SettingsRibbonGroup2)
        Me.RibbonTabPage.Controls.Add(Me.CreductionsGroup)
        Me.RibbonTabPage.Controls.Add(Me.DfrpRibbonGroup)
        Me.RibbonTabPage.Controls.Add(Me.ShaftDisturbRibbonGroup)
        Me.RibbonTabPage.Name = "RibbonTabPage"
        Me.RibbonTabPage.Text = "Ribbon Tab Page"
        '
        'FourthRibbonGroup2
        '
        Me.FourthRibbonGroup2.Controls.Add(Me.TransparencyScrollBar)
        Me.FourthRibbonGroup2.Controls.Add(Me.ModelTransparentToggle)
        Me.FourthRibbonGroup2.Name = "FourthRibbonGroup2"
        Me.FourthRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'TransparencyScrollBar
        '
        Me.TransparencyScrollBar.Name = "TransparencyScrollBar"
        Me.TransparencyScrollBar.Size = New System.Drawing.Size(17, 90)
        '
        'ModelTransparentToggle
        '
        Me.ModelTransparentToggle.Name = "ModelTransparentToggle"
        Me.ModelTransparentToggle.Size = New System.Drawing.Size(120, 24)
        Me.ModelTransparentToggle.Text = "Model Transparent"
        '
        'FifthRibbonGroup2
        '
        Me.FifthRibbonGroup2.Controls.Add(Me.ReportOptionsSplitButton)
        Me.FifthRibbonGroup2.Name = "FifthRibbonGroup2"
        Me.FifthRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'ReportOptionsSplitButton
        '
        Me.ReportOptionsSplitButton.Name = "ReportOptionsSplitButton"
        Me.ReportOptionsSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.ReportOptionsSplitButton.Text = "Report Options"
        '
        'SixthRibbonGroup2
        '
        Me.SixthRibbonGroup2.Controls.Add(Me.ExtraButtonOne)
        Me.SixthRibbonGroup2.Controls.Add(Me.ShowSummaryButton)
        Me.SixthRibbonGroup2.Controls.Add(Me.ShowSummaryAltButton)
        Me.SixthRibbonGroup2.Name = "SixthRibbonGroup2"
        Me.SixthRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'ExtraButtonOne
        '
        Me.ExtraButtonOne.Name = "ExtraButtonOne"
        Me.ExtraButtonOne.Size = New System.Drawing.Size(120, 24)
        Me.ExtraButtonOne.Text = "Extra Button One"
        '
        'ShowSummaryButton
        '
        Me.ShowSummaryButton.Name = "ShowSummaryButton"
        Me.ShowSummaryButton.Size = New System.Drawing.Size(120, 24)
        Me.ShowSummaryButton.Text = "Show Summary"
        '
        'ShowSummaryAltButton
        '
        Me.ShowSummaryAltButton.Name = "ShowSummaryAltButton"
        Me.ShowSummaryAltButton.Size = New System.Drawing.Size(120, 24)
        Me.ShowSummaryAltButton.Text = "Show Summary Alt"
        '
        'SeventhRibbonGroup2
        '
        Me.SeventhRibbonGroup2.Controls.Add(Me.PrintScreenButton)
        Me.SeventhRibbonGroup2.Controls.Add(Me.TiebackUserCheck)
        Me.SeventhRibbonGroup2.Name = "SeventhRibbonGroup2"
        Me.SeventhRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'PrintScreenButton
        '
        Me.PrintScreenButton.Name = "PrintScreenButton"
        Me.PrintScreenButton.Size = New System.Drawing.Size(120, 24)
        Me.PrintScreenButton.Text = "Print Screen"
        '
        'TiebackUserCheck
        '
        Me.TiebackUserCheck.Name = "TiebackUserCheck"
        Me.TiebackUserCheck.Size = New System.Drawing.Size(120, 20)
        Me.TiebackUserCheck.Text = "Tieback User"
        '
        'EighthRibbonGroup
        '
        Me.EighthRibbonGroup.Controls.Add(Me.UseWallFsCheck)
        Me.EighthRibbonGroup.Controls.Add(Me.WallFsInput)
        Me.EighthRibbonGroup.Controls.Add(Me.DcpComboBox)
        Me.EighthRibbonGroup.Controls.Add(Me.CustomLayersToggle)
        Me.EighthRibbonGroup.Controls.Add(Me.SecondSeparator3)
        Me.EighthRibbonGroup.Controls.Add(Me.ThirdSeparator)
        Me.EighthRibbonGroup.Controls.Add(Me.CustomLineButton)
        Me.EighthRibbonGroup.Controls.Add(Me.ResetCustomLayersButton)
        Me.EighthRibbonGroup.Controls.Add(Me.FourthSeparator)
        Me.EighthRibbonGroup.Controls.Add(Me.SptSplitButton)
        Me.EighthRibbonGroup.Controls.Add(Me.CloneDsSptButton)
        Me.EighthRibbonGroup.Controls.Add(Me.DefaultActionButton)
        Me.EighthRibbonGroup.Controls.Add(Me.StageDropDown)
        Me.EighthRibbonGroup.Controls.Add(Me.StageAddButton)
        Me.EighthRibbonGroup.Controls.Add(Me.StageDeleteButton)
        Me.EighthRibbonGroup.Name = "EighthRibbonGroup"
        Me.EighthRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'UseWallFsCheck
        '
        Me.UseWallFsCheck.Name = "UseWallFsCheck"
        Me.UseWallFsCheck.Size = New System.Drawing.Size(120, 20)
        Me.UseWallFsCheck.Text = "Use Wall Fs"
        '
        'WallFsInput
        '
        Me.WallFsInput.Name = "WallFsInput"
        Me.WallFsInput.Size = New System.Drawing.Size(120, 21)
        '
        'DcpComboBox
        '
        Me.DcpComboBox.Name = "DcpComboBox"
        Me.DcpComboBox.Size = New System.Drawing.Size(120, 21)
        Me.DcpComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'CustomLayersToggle
        '
        Me.CustomLayersToggle.Name = "CustomLayersToggle"
        Me.CustomLayersToggle.Size = New System.Drawing.Size(120, 24)
        Me.CustomLayersToggle.Text = "Custom Layers"
        '
        'SecondSeparator3
        '
        Me.SecondSeparator3.Name = "SecondSeparator3"
        Me.SecondSeparator3.Size = New System.Drawing.Size(120, 5)
        '
        'ThirdSeparator
        '
        Me.ThirdSeparator.Name = "ThirdSeparator"
        Me.ThirdSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'CustomLineButton
        '
        Me.CustomLineButton.Name = "CustomLineButton"
        Me.CustomLineButton.Size = New System.Drawing.Size(120, 24)
        Me.CustomLineButton.Text = "Custom Line"
        '
        'ResetCustomLayersButton
        '
        Me.ResetCustomLayersButton.Name = "ResetCustomLayersButton"
        Me.ResetCustomLayersButton.Size = New System.Drawing.Size(120, 24)
        Me.ResetCustomLayersButton.Text = "Reset Custom Layers"
        '
        'FourthSeparator
        '
        Me.FourthSeparator.Name = "FourthSeparator"
        Me.FourthSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'SptSplitButton
        '
        Me.SptSplitButton.Name = "SptSplitButton"
        Me.SptSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.SptSplitButton.Text = "Spt"
        '
        'CloneDsSptButton
        '
        Me.CloneDsSptButton.Name = "CloneDsSptButton"
        Me.CloneDsSptButton.Size = New System.Drawing.Size(120, 24)
        Me.CloneDsSptButton.Text = "Clone Ds Spt"
        '
        'DefaultActionButton
        '
        Me.DefaultActionButton.Name = "DefaultActionButton"
        Me.DefaultActionButton.Size = New System.Drawing.Size(120, 24)
        Me.DefaultActionButton.Text = "Default Action"
        '
        'StageDropDown
        '
        Me.StageDropDown.Name = "StageDropDown"
        Me.StageDropDown.Size = New System.Drawing.Size(120, 24)
        Me.StageDropDown.Text = "Stage"
        '
        'StageAddButton
        '
        Me.StageAddButton.Name = "StageAddButton"
        Me.StageAddButton.Size = New System.Drawing.Size(120, 24)
        Me.StageAddButton.Text = "Stage Add"
        '
        'StageDeleteButton
        '
        Me.StageDeleteButton.Name = "StageDeleteButton"
        Me.StageDeleteButton.Size = New System.Drawing.Size(120, 24)
        Me.StageDeleteButton.Text = "Stage Delete"
        '
        'LoadTestGroup
        '
        Me.LoadTestGroup.Controls.Add(Me.StageInsertButton)
        Me.LoadTestGroup.Controls.Add(Me.StageCopyButton)
        Me.LoadTestGroup.Controls.Add(Me.StagePasteButton)
        Me.LoadTestGroup.Controls.Add(Me.StageSeparator)
        Me.LoadTestGroup.Controls.Add(Me.StagePanel)
        Me.LoadTestGroup.Controls.Add(Me.PileNameLabel)
        Me.LoadTestGroup.Controls.Add(Me.OptionLabel)
        Me.LoadTestGroup.Controls.Add(Me.OptimizeDepthCheckBox)
        Me.LoadTestGroup.Controls.Add(Me.DepthStepLabel)
        Me.LoadTestGroup.Controls.Add(Me.DeltaDepthInput)
        Me.LoadTestGroup.Controls.Add(Me.MaxDepthLabel)
        Me.LoadTestGroup.Controls.Add(Me.MaxDepthInput)
        Me.LoadTestGroup.Controls.Add(Me.ResultsSettlement2ToggleButton)
        Me.LoadTestGroup.Controls.Add(Me.ResultsPanel)
        Me.LoadTestGroup.Controls.Add(Me.ResultsDetailPanel)
        Me.LoadTestGroup.Controls.Add(Me.ResultsSeparator)
        Me.LoadTestGroup.Controls.Add(Me.PyTableButton)
        Me.LoadTestGroup.Name = "LoadTestGroup"
        Me.LoadTestGroup.Size = New System.Drawing.Size(130, 110)
        Me.LoadTestGroup.Text = "Load Test"
        '
        'StageInsertButton
        '
        Me.StageInsertButton.Name = "StageInsertButton"
        Me.StageInsertButton.Size = New System.Drawing.Size(120, 24)
        Me.StageInsertButton.Text = "Stage Insert"
        '
        'StageCopyButton
        '
        Me.StageCopyButton.Name = "StageCopyButton"
        Me.StageCopyButton.Size = New System.Drawing.Size(120, 24)
        Me.StageCopyButton.Text = "Stage Copy"
        '
        'StagePasteButton
        '
        Me.StagePasteButton.Name = "StagePasteButton"
        Me.StagePasteButton.Size = New System.Drawing.Size(120, 24)
        Me.StagePasteButton.Text = "Stage Paste"
        '
        'StageSeparator
        '
        Me.StageSeparator.Name = "StageSeparator"
        Me.StageSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'StagePanel
        '
        Me.StagePanel.Name = "StagePanel"
        Me.StagePanel.Size = New System.Drawing.Size(120, 2)
        '
        'PileNameLabel
        '
        Me.PileNameLabel.Name = "PileNameLabel"
        Me.PileNameLabel.Size = New System.Drawing.Size(120, 20)
        '
        'OptionLabel
        '
        Me.OptionLabel.Name = "OptionLabel"
        Me.OptionLabel.Size = New System.Drawing.Size(120, 20)
        '
        'OptimizeDepthCheckBox
        '
        Me.OptimizeDepthCheckBox.Name = "OptimizeDepthCheckBox"
        Me.OptimizeDepthCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.OptimizeDepthCheckBox.Text = "Optimize Depth"
        '
        'DepthStepLabel
        '
        Me.DepthStepLabel.Name = "DepthStepLabel"
        Me.DepthStepLabel.Size = New System.Drawing.Size(120, 20)
        Me.DepthStepLabel.Text = "Depth Step"
        '
        'DeltaDepthInput
        '
        Me.DeltaDepthInput.Name = "DeltaDepthInput"
        Me.DeltaDepthInput.Size = New System.Drawing.Size(120, 21)
        Me.DeltaDepthInput.DecimalPlaces = 2
        Me.DeltaDepthInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.DeltaDepthInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'MaxDepthLabel
        '
        Me.MaxDepthLabel.Name = "MaxDepthLabel"
        Me.MaxDepthLabel.Size = New System.Drawing.Size(120, 20)
        Me.MaxDepthLabel.Text = "Max Depth"
        '
        'MaxDepthInput
        '
        Me.MaxDepthInput.Name = "MaxDepthInput"
        Me.MaxDepthInput.Size = New System.Drawing.Size(120, 21)
        Me.MaxDepthInput.DecimalPlaces = 2
        Me.MaxDepthInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxDepthInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'ResultsSettlement2ToggleButton
        '
        Me.ResultsSettlement2ToggleButton.Name = "ResultsSettlement2ToggleButton"
        Me.ResultsSettlement2ToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.ResultsSettlement2ToggleButton.Text = "Results Settlement 2"
        '
        'ResultsPanel
        '
        Me.ResultsPanel.Name = "ResultsPanel"
        Me.ResultsPanel.Size = New System.Drawing.Size(120, 2)
        '
        'ResultsDetailPanel
        '
        Me.ResultsDetailPanel.Name = "ResultsDetailPanel"
        Me.ResultsDetailPanel.Size = New System.Drawing.Size(120, 2)
        '
        'ResultsSeparator
        '
        Me.ResultsSeparator.Name = "ResultsSeparator"
        Me.ResultsSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'PyTableButton
        '
        Me.PyTableButton.Name = "PyTableButton"
        Me.PyTableButton.Size = New System.Drawing.Size(120, 24)
        Me.PyTableButton.Text = "Py Table"
        '
        'WizardRibbonGroup
        '
        Me.WizardRibbonGroup.Controls.Add(Me.LoadTestComboBox)
        Me.WizardRibbonGroup.Controls.Add(Me.LoadTestsButton)
        Me.WizardRibbonGroup.Controls.Add(Me.LoadTestDataToggle)
        Me.WizardRibbonGroup.Controls.Add(Me.LoadTestSeparator)
        Me.WizardRibbonGroup.Controls.Add(Me.CapStrAllToggleButton)
        Me.WizardRibbonGroup.Controls.Add(Me.CapStrUltToggleButton)
        Me.WizardRibbonGroup.Controls.Add(Me.WizardButton)
        Me.WizardRibbonGroup.Name = "WizardRibbonGroup"
        Me.WizardRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.WizardRibbonGroup.Text = "Wizard"
        '
        'LoadTestComboBox
        '
        Me.LoadTestComboBox.Name = "LoadTestComboBox"
        Me.LoadTestComboBox.Size = New System.Drawing.Size(120, 21)
        Me.LoadTestComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'LoadTestsButton
        '
        Me.LoadTestsButton.Name = "LoadTestsButton"
        Me.LoadTestsButton.Size = New System.Drawing.Size(120, 24)
        Me.LoadTestsButton.Text = "Load Tests"
        '
        'LoadTestDataToggle
        '
        Me.LoadTestDataToggle.Name = "LoadTestDataToggle"
        Me.LoadTestDataToggle.Size = New System.Drawing.Size(120, 24)
        Me.LoadTestDataToggle.Text = "Load Test Data"
        '
        'LoadTestSeparator
        '
        Me.LoadTestSeparator.Name = "LoadTestSeparator"
        Me.LoadTestSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'CapStrAllToggleButton
        '
        Me.CapStrAllToggleButton.Name = "CapStrAllToggleButton"
        Me.CapStrAllToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.CapStrAllToggleButton.Text = "Cap Str All"
        '
        'CapStrUltToggleButton
        '
        Me.CapStrUltToggleButton.Name = "CapStrUltToggleButton"
        Me.CapStrUltToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.CapStrUltToggleButton.Text = "Cap Str Ult"
        '
        'WizardButton
        '
        Me.WizardButton.Name = "WizardButton"
        Me.WizardButton.Size = New System.Drawing.Size(120, 24)
        Me.WizardButton.Text = "Wizard"
        '
        'ResultsRibbonGroup
        '
        Me.ResultsRibbonGroup.Controls.Add(Me.TorqueFactorBox)
        Me.ResultsRibbonGroup.Controls.Add(Me.TorqueProfileSeparator)
        Me.ResultsRibbonGroup.Controls.Add(Me.ProfileSplitButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.ProfileButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.ProfileSecondButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.ProfileCheck)
        Me.ResultsRibbonGroup.Controls.Add(Me.TorqueResultToggleButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.StressPointsButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.TorqueCapResultToggleButton)
        Me.ResultsRibbonGroup.Controls.Add(Me.TorqueTablesButton)
        Me.ResultsRibbonGroup.Name = "ResultsRibbonGroup"
        Me.ResultsRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ResultsRibbonGroup.Text = "Results"
        '
        'TorqueFactorBox
        '
        Me.TorqueFactorBox.Name = "TorqueFactorBox"
        Me.TorqueFactorBox.Size = New System.Drawing.Size(120, 21)
        Me.TorqueFactorBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'TorqueProfileSeparator
        '
        Me.TorqueProfileSeparator.Name = "TorqueProfileSeparator"
        Me.TorqueProfileSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'ProfileSplitButton
        '
        Me.ProfileSplitButton.Name = "ProfileSplitButton"
        Me.ProfileSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.ProfileSplitButton.Text = "Profile"
        '
        'ProfileButton
        '
        Me.ProfileButton.Name = "ProfileButton"
        Me.ProfileButton.Size = New System.Drawing.Size(120, 24)
        Me.ProfileButton.Text = "Profile"
        '
        'ProfileSecondButton
        '
        Me.ProfileSecondButton.Name = "ProfileSecondButton"
        Me.ProfileSecondButton.Size = New System.Drawing.Size(120, 24)
        Me.ProfileSecondButton.Text = "Profile Second"
        '
        'ProfileCheck
        '
        Me.ProfileCheck.Name = "ProfileCheck"
        Me.ProfileCheck.Size = New System.Drawing.Size(120, 20)
        Me.ProfileCheck.Text = "Profile"
        '
        'TorqueResultToggleButton
        '
        Me.TorqueResultToggleButton.Name = "TorqueResultToggleButton"
        Me.TorqueResultToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.TorqueResultToggleButton.Text = "Torque Result"
        '
        'StressPointsButton
        '
        Me.StressPointsButton.Name = "StressPointsButton"
        Me.StressPointsButton.Size = New System.Drawing.Size(120, 24)
        Me.StressPointsButton.Text = "Stress Points"
        '
        'TorqueCapResultToggleButton
        '
        Me.TorqueCapResultToggleButton.Name = "TorqueCapResultToggleButton"
        Me.TorqueCapResultToggleButton.Size = New System.Drawing.Size(120, 24)
        Me.TorqueCapResultToggleButton.Text = "Torque Cap Result"
        '
        'TorqueTablesButton
        '
        Me.TorqueTablesButton.Name = "TorqueTablesButton"
        Me.TorqueTablesButton.Size = New System.Drawing.Size(120, 24)
        Me.TorqueTablesButton.Text = "Torque Tables"
        '
        'SettingsRibbonGroup2
        '
        Me.SettingsRibbonGroup2.Name = "SettingsRibbonGroup2"
        Me.SettingsRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        Me.SettingsRibbonGroup2.Text = "Settings 2"
        '
        'CreductionsGroup
        '
        Me.CreductionsGroup.Controls.Add(Me.IncludeShaftFrictionBox)
        Me.CreductionsGroup.Controls.Add(Me.BearingMethodBox)
        Me.CreductionsGroup.Controls.Add(Me.BearingPanel)
        Me.CreductionsGroup.Controls.Add(Me.ShaftPanel)
        Me.CreductionsGroup.Controls.Add(Me.ShaftSeparator)
        Me.CreductionsGroup.Controls.Add(Me.AdhesionModeBox)
        Me.CreductionsGroup.Controls.Add(Me.CreductionsPanel)
        Me.CreductionsGroup.Controls.Add(Me.OutputPanel)
        Me.CreductionsGroup.Controls.Add(Me.InputPanel)
        Me.CreductionsGroup.Controls.Add(Me.OutputLabel)
        Me.CreductionsGroup.Controls.Add(Me.InputLabel)
        Me.CreductionsGroup.Controls.Add(Me.DfrcBox)
        Me.CreductionsGroup.Controls.Add(Me.DfrcLabel)
        Me.CreductionsGroup.Name = "CreductionsGroup"
        Me.CreductionsGroup.Size = New System.Drawing.Size(130, 110)
        Me.CreductionsGroup.Text = "Creductions"
        '
        'IncludeShaftFrictionBox
        '
        Me.IncludeShaftFrictionBox.Name = "IncludeShaftFrictionBox"
        Me.IncludeShaftFrictionBox.Size = New System.Drawing.Size(120, 20)
        Me.IncludeShaftFrictionBox.Text = "Include Shaft Friction"
        '
        'BearingMethodBox
        '
        Me.BearingMethodBox.Name = "BearingMethodBox"
        Me.BearingMethodBox.Size = New System.Drawing.Size(120, 21)
        Me.BearingMethodBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'BearingPanel
        '
        Me.BearingPanel.Name = "BearingPanel"
        Me.BearingPanel.Size = New System.Drawing.Size(120, 2)
        '
        'ShaftPanel
        '
        Me.ShaftPanel.Name = "ShaftPanel"
        Me.ShaftPanel.Size = New System.Drawing.Size(120, 2)
        '
        'ShaftSeparator
        '
        Me.ShaftSeparator.Name = "ShaftSeparator"
        Me.ShaftSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'AdhesionModeBox
        '
        Me.AdhesionModeBox.Name = "AdhesionModeBox"
        Me.AdhesionModeBox.Size = New System.Drawing.Size(120, 21)
        Me.AdhesionModeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'CreductionsPanel
        '
        Me.CreductionsPanel.Name = "CreductionsPanel"
        Me.CreductionsPanel.Size = New System.Drawing.Size(120, 2)
        '
        'OutputPanel
        '
        Me.OutputPanel.Name = "OutputPanel"
        Me.OutputPanel.Size = New System.Drawing.Size(120, 2)
        '
        'InputPanel
        '
        Me.InputPanel.Name = "InputPanel"
        Me.InputPanel.Size = New System.Drawing.Size(120, 2)
        '
        'OutputLabel
        '
        Me.OutputLabel.Name = "OutputLabel"
        Me.OutputLabel.Size = New System.Drawing.Size(120, 20)
        Me.OutputLabel.Text = "Output"
        '
        'InputLabel
        '
        Me.InputLabel.Name = "InputLabel"
        Me.InputLabel.Size = New System.Drawing.Size(120, 20)
        Me.InputLabel.Text = "Input"
        '
        'DfrcBox
        '
        Me.DfrcBox.Name = "DfrcBox"
        Me.DfrcBox.Size = New System.Drawing.Size(120, 21)
        '
        'DfrcLabel
        '
        Me.DfrcLabel.Name = "DfrcLabel"
        Me.DfrcLabel.Size = New System.Drawing.Size(120, 20)
        Me.DfrcLabel.Text = "Dfrc"
        '
        'DfrpRibbonGroup
        '
        Me.DfrpRibbonGroup.Controls.Add(Me.DfrpBox)
        Me.DfrpRibbonGroup.Controls.Add(Me.DfrpHeaderLabel)
        Me.DfrpRibbonGroup.Controls.Add(Me.DfrpUnitLabel)
        Me.DfrpRibbonGroup.Controls.Add(Me.DfrpNoteLabel)
        Me.DfrpRibbonGroup.Name = "DfrpRibbonGroup"
        Me.DfrpRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.DfrpRibbonGroup.Text = "Dfrp"
        '
        'DfrpBox
        '
        Me.DfrpBox.Name = "DfrpBox"
        Me.DfrpBox.Size = New System.Drawing.Size(120, 21)
        '
        'DfrpHeaderLabel
        '
        Me.DfrpHeaderLabel.Name = "DfrpHeaderLabel"
        Me.DfrpHeaderLabel.Size = New System.Drawing.Size(120, 20)
        Me.DfrpHeaderLabel.Text = "Dfrp Header"
        '
        'DfrpUnitLabel
        '
        Me.DfrpUnitLabel.Name = "DfrpUnitLabel"
        Me.DfrpUnitLabel.Size = New System.Drawing.Size(120, 20)
        Me.DfrpUnitLabel.Text = "Dfrp Unit"
        '
        'DfrpNoteLabel
        '
        Me.DfrpNoteLabel.Name = "DfrpNoteLabel"
        Me.DfrpNoteLabel.Size = New System.Drawing.Size(120, 20)
        Me.DfrpNoteLabel.Text = "Dfrp Note"
        '
        'ShaftDisturbRibbonGroup
        '
        Me.ShaftDisturbRibbonGroup.Controls.Add(Me.CylinderMethodBox)
        Me.ShaftDisturbRibbonGroup.Controls.Add(Me.CylinderMethodLabel)
        Me.ShaftDisturbRibbonGroup.Controls.Add(Me.CdensTextBox)
        Me.ShaftDisturbRibbonGroup.Controls.Add(Me.ShaftDisturbBox)
        Me.ShaftDisturbRibbonGroup.Controls.Add(Me.ShaftDisturbCTextBox)
        Me.ShaftDisturbRibbonGroup.Name = "ShaftDisturbRibbonGroup"
        Me.ShaftDisturbRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ShaftDisturbRibbonGroup.Text = "Shaft Disturb"
        '
        'CylinderMethodBox
        '
        Me.CylinderMethodBox.Name = "CylinderMethodBox"
        Me.CylinderMethodBox.Size = New System.Drawing.Size(120, 21)
        Me.CylinderMethodBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CylinderMethodBox.Items.AddRange(New Object() {"Cylinder Method 1", "Cylinder Method 2", "Cylinder Method 3", "Cylinder Method 4", "Cylinder Method 5"})
        '
        'CylinderMethodLabel
        '
        Me.CylinderMethodLabel.Name = "CylinderMethodLabel"
        Me.CylinderMethodLabel.Size = New System.Drawing.Size(120, 20)
        Me.CylinderMethodLabel.Text = "Cylinder Method"
        '
        'CdensTextBox
        '
        Me.CdensTextBox.Name = "CdensTextBox"
        Me.CdensTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'ShaftDisturbBox
        '
        Me.ShaftDisturbBox.Name = "ShaftDisturbBox"
        Me.ShaftDisturbBox.Size = New System.Drawing.Size(120, 20)
        Me.ShaftDisturbBox.Text = "Shaft Disturb"
        '
        'ShaftDisturbCTextBox
        '
        Me.ShaftDisturbCTextBox.Name = "ShaftDisturbCTextBox"
        Me.ShaftDisturbCTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'MainRibbonTab
        '
        Me.MainRibbonTab.Controls.Add(Me.EditPileRibbonGroup)
        Me.MainRibbonTab.Controls.Add(Me.SettlementGroup)
        Me.MainRibbonTab.Controls.Add(Me.PyRibbonGroup)
        Me.MainRibbonTab.Name = "MainRibbonTab"
        Me.MainRibbonTab.Text = "Main Ribbon Tab"
        '
        'EditPileRibbonGroup
        '
        Me.EditPileRibbonGroup.Controls.Add(Me.ExamineCorrosionCheck)
        Me.EditPileRibbonGroup.Controls.Add(Me.CorrosionPanel)
        Me.EditPileRibbonGroup.Controls.Add(Me.DesignTimeTextBox)
        Me.EditPileRibbonGroup.Controls.Add(Me.CorMethodComboBox)
        Me.EditPileRibbonGroup.Controls.Add(Me.EditPileButton)
        Me.EditPileRibbonGroup.Name = "EditPileRibbonGroup"
        Me.EditPileRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.EditPileRibbonGroup.Text = "Edit Pile"
        '
        'ExamineCorrosionCheck
        '
        Me.ExamineCorrosionCheck.Name = "ExamineCorrosionCheck"
        Me.ExamineCorrosionCheck.Size = New System.Drawing.Size(120, 20)
        Me.ExamineCorrosionCheck.Text = "Examine Corrosion"
        '
        'CorrosionPanel
        '
        Me.CorrosionPanel.Name = "CorrosionPanel"
        Me.CorrosionPanel.Size = New System.Drawing.Size(120, 2)
        '
        'DesignTimeTextBox
        '
        Me.DesignTimeTextBox.Name = "DesignTimeTextBox"
        Me.DesignTimeTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'CorMethodComboBox
        '
        Me.CorMethodComboBox.Name = "CorMethodComboBox"
        Me.CorMethodComboBox.Size = New System.Drawing.Size(120, 21)
        Me.CorMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CorMethodComboBox.Items.AddRange(New Object() {"Cor Method 1", "Cor Method 2", "Cor Method 3", "Cor Method 4"})
        '
        'EditPileButton
        '
        Me.EditPileButton.Name = "EditPileButton"
        Me.EditPileButton.Size = New System.Drawing.Size(120, 24)
        Me.EditPileButton.Text = "Edit Pile"
        '
        'SettlementGroup
        '
        Me.SettlementGroup.Controls.Add(Me.PerformSettlementCheck)
        Me.SettlementGroup.Controls.Add(Me.SettlementPanel)
        Me.SettlementGroup.Controls.Add(Me.DefineCapFromPyCheck)
        Me.SettlementGroup.Controls.Add(Me.SettlementCorrosionCheck)
        Me.SettlementGroup.Name = "SettlementGroup"
        Me.SettlementGroup.Size = New System.Drawing.Size(130, 110)
        Me.SettlementGroup.Text = "Settlement"
        '
        'PerformSettlementCheck
        '
        Me.PerformSettlementCheck.Name = "PerformSettlementCheck"
        Me.PerformSettlementCheck.Size = New System.Drawing.Size(120, 20)
        Me.PerformSettlementCheck.Text = "Perform Settlement"
        '
        'SettlementPanel
        '
        Me.SettlementPanel.Name = "SettlementPanel"
        Me.SettlementPanel.Size = New System.Drawing.Size(120, 2)
        '
        'DefineCapFromPyCheck
        '
        Me.DefineCapFromPyCheck.Name = "DefineCapFromPyCheck"
        Me.DefineCapFromPyCheck.Size = New System.Drawing.Size(120, 20)
        Me.DefineCapFromPyCheck.Text = "Define Cap From Py"
        '
        'SettlementCorrosionCheck
        '
        Me.SettlementCorrosionCheck.Name = "SettlementCorrosionCheck"
        Me.SettlementCorrosionCheck.Size = New System.Drawing.Size(120, 20)
        Me.SettlementCorrosionCheck.Text = "Settlement Corrosion"
        '
        'PyRibbonGroup
        '
        Me.PyRibbonGroup.Controls.Add(Me.PyCriteriaButton)
        Me.PyRibbonGroup.Controls.Add(Me.PyPanel)
        Me.PyRibbonGroup.Controls.Add(Me.RmTextBox)
        Me.PyRibbonGroup.Controls.Add(Me.RmLabel)
        Me.PyRibbonGroup.Controls.Add(Me.YmaxTextBox)
        Me.PyRibbonGroup.Controls.Add(Me.YmaxLabel)
        Me.PyRibbonGroup.Controls.Add(Me.AeffLabel)
        Me.PyRibbonGroup.Controls.Add(Me.AeffTextBox)
        Me.PyRibbonGroup.Controls.Add(Me.AxialLoadLabel)
        Me.PyRibbonGroup.Controls.Add(Me.AxialLoadUnitLabel)
        Me.PyRibbonGroup.Controls.Add(Me.AxialLoadToggle)
        Me.PyRibbonGroup.Controls.Add(Me.AxialUltResultsToggle)
        Me.PyRibbonGroup.Controls.Add(Me.ShowAllGeoCapsToggle)
        Me.PyRibbonGroup.Controls.Add(Me.BearingFormulaBox)
        Me.PyRibbonGroup.Controls.Add(Me.CfTab0ToggleOne)
        Me.PyRibbonGroup.Controls.Add(Me.CfTab0ToggleTwo)
        Me.PyRibbonGroup.Controls.Add(Me.CfTab0ToggleThree)
        Me.PyRibbonGroup.Controls.Add(Me.CfTab0ToggleFour)
        Me.PyRibbonGroup.Controls.Add(Me.CfTabToggleFive)
        Me.PyRibbonGroup.Controls.Add(Me.CfTab0ToggleSix)
        Me.PyRibbonGroup.Controls.Add(Me.KnowledgeBaseButton)
        Me.PyRibbonGroup.Controls.Add(Me.AdditionalMultCheckBox)
        Me.PyRibbonGroup.Controls.Add(Me.AdditionalMultipliersPanel)
        Me.PyRibbonGroup.Controls.Add(Me.TertiaryPanel)
        Me.PyRibbonGroup.Controls.Add(Me.FooterLabel)
        Me.PyRibbonGroup.Name = "PyRibbonGroup"
        Me.PyRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.PyRibbonGroup.Text = "Py"
        '
        'PyCriteriaButton
        '
        Me.PyCriteriaButton.Name = "PyCriteriaButton"
        Me.PyCriteriaButton.Size = New System.Drawing.Size(120, 24)
        Me.PyCriteriaButton.Text = "Py Criteria"
        '
        'PyPanel
        '
        Me.PyPanel.Name = "PyPanel"
        Me.PyPanel.Size = New System.Drawing.Size(120, 2)
        '
        'RmTextBox
        '
        Me.RmTextBox.Name = "RmTextBox"
        Me.RmTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'RmLabel
        '
        Me.RmLabel.Name = "RmLabel"
        Me.RmLabel.Size = New System.Drawing.Size(120, 20)
        Me.RmLabel.Text = "Rm"
        '
        'YmaxTextBox
        '
        Me.YmaxTextBox.Name = "YmaxTextBox"
        Me.YmaxTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'YmaxLabel
        '
        Me.YmaxLabel.Name = "YmaxLabel"
        Me.YmaxLabel.Size = New System.Drawing.Size(120, 20)
        Me.YmaxLabel.Text = "Ymax"
        '
        'AeffLabel
        '
        Me.AeffLabel.Name = "AeffLabel"
        Me.AeffLabel.Size = New System.Drawing.Size(120, 20)
        Me.AeffLabel.Text = "Aeff"
        '
        'AeffTextBox
        '
        Me.AeffTextBox.Name = "AeffTextBox"
        Me.AeffTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'AxialLoadLabel
        '
        Me.AxialLoadLabel.Name = "AxialLoadLabel"
        Me.AxialLoadLabel.Size = New System.Drawing.Size(120, 20)
        Me.AxialLoadLabel.Text = "Axial Load"
        '
        'AxialLoadUnitLabel
        '
        Me.AxialLoadUnitLabel.Name = "AxialLoadUnitLabel"
        Me.AxialLoadUnitLabel.Size = New System.Drawing.Size(120, 20)
        '
        'AxialLoadToggle
        '
        Me.AxialLoadToggle.Name = "AxialLoadToggle"
        Me.AxialLoadToggle.Size = New System.Drawing.Size(120, 24)
        Me.AxialLoadToggle.Text = "Axial Load"
        '
        'AxialUltResultsToggle
        '
        Me.AxialUltResultsToggle.Name = "AxialUltResultsToggle"
        Me.AxialUltResultsToggle.Size = New System.Drawing.Size(120, 24)
        Me.AxialUltResultsToggle.Text = "Axial Ult Results"
        '
        'ShowAllGeoCapsToggle
        '
        Me.ShowAllGeoCapsToggle.Name = "ShowAllGeoCapsToggle"
        Me.ShowAllGeoCapsToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowAllGeoCapsToggle.Text = "Show All Geo Caps"
        '
        'BearingFormulaBox
        '
        Me.BearingFormulaBox.Name = "BearingFormulaBox"
        Me.BearingFormulaBox.Size = New System.Drawing.Size(120, 21)
        Me.BearingFormulaBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BearingFormulaBox.Items.AddRange(New Object() {"Bearing Formula 1", "Bearing Formula 2", "Bearing Formula 3"})
        '
        'CfTab0ToggleOne
        '
        Me.CfTab0ToggleOne.Name = "CfTab0ToggleOne"
        Me.CfTab0ToggleOne.Size = New System.Drawing.Size(120, 24)
        Me.CfTab0ToggleOne.Text = "Cf Tab 0 Toggle One"
        '
        'CfTab0ToggleTwo
        '
        Me.CfTab0ToggleTwo.Name = "CfTab0ToggleTwo"
        Me.CfTab0ToggleTwo.Size = New System.Drawing.Size(120, 24)
        Me.CfTab0ToggleTwo.Text = "Cf Tab 0 Toggle Two"
        '
        'CfTab0ToggleThree
        '
        Me.CfTab0ToggleThree.Name = "CfTab0ToggleThree"
        Me.CfTab0ToggleThree.Size = New System.Drawing.Size(120, 24)
        Me.CfTab0ToggleThree.Text = "Cf Tab 0 Toggle Three"
        '
        'CfTab0ToggleFour
        '
        Me.CfTab0ToggleFour.Name = "CfTab0ToggleFour"
        Me.CfTab0ToggleFour.Size = New System.Drawing.Size(120, 24)
        Me.CfTab0ToggleFour.Text = "Cf Tab 0 Toggle Four"
        '
        'CfTabToggleFive
        '
        Me.CfTabToggleFive.Name = "CfTabToggleFive"
        Me.CfTabToggleFive.Size = New System.Drawing.Size(120, 24)
        Me.CfTabToggleFive.Text = "Cf Tab Toggle Five"
        '
        'CfTab0ToggleSix
        '
        Me.CfTab0ToggleSix.Name = "CfTab0ToggleSix"
        Me.CfTab0ToggleSix.Size = New System.Drawing.Size(120, 24)
        Me.CfTab0ToggleSix.Text = "Cf Tab 0 Toggle Six"
        '
        'KnowledgeBaseButton
        '
        Me.KnowledgeBaseButton.Name = "KnowledgeBaseButton"
        Me.KnowledgeBaseButton.Size = New System.Drawing.Size(120, 24)
        Me.KnowledgeBaseButton.Text = "Knowledge Base"
        '
        'AdditionalMultCheckBox
        '
        Me.AdditionalMultCheckBox.Name = "AdditionalMultCheckBox"
        Me.AdditionalMultCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.AdditionalMultCheckBox.Text = "Additional Mult"
        '
        'AdditionalMultipliersPanel
        '
        Me.AdditionalMultipliersPanel.Name = "AdditionalMultipliersPanel"
        Me.AdditionalMultipliersPanel.Size = New System.Drawing.Size(120, 2)
        '
        'TertiaryPanel
        '
        Me.TertiaryPanel.Name = "TertiaryPanel"
        Me.TertiaryPanel.Size = New System.Drawing.Size(120, 2)
        '
        'FooterLabel
        '
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(120, 20)
        Me.FooterLabel.Text = "Footer"
        '
        'MainRibbonTab2
        '
        Me.MainRibbonTab2.Controls.Add(Me.MultRibbonGroup)
        Me.MainRibbonTab2.Controls.Add(Me.LateralRibbonGroup)
        Me.MainRibbonTab2.Controls.Add(Me.AxialRibbonGroup)
        Me.MainRibbonTab2.Controls.Add(Me.FixityRibbonGroup)
        Me.MainRibbonTab2.Controls.Add(Me.NoCyclesRibbonGroup)
        Me.MainRibbonTab2.Controls.Add(Me.CptRibbonGroup2)
        Me.MainRibbonTab2.Name = "MainRibbonTab2"
        Me.MainRibbonTab2.Text = "Main Ribbon Tab 2"
        '
        'MultRibbonGroup
        '
        Me.MultRibbonGroup.Controls.Add(Me.HintLabel)
        Me.MultRibbonGroup.Controls.Add(Me.MultFrTextBox)
        Me.MultRibbonGroup.Controls.Add(Me.MultPanel)
        Me.MultRibbonGroup.Controls.Add(Me.MultCTextBox)
        Me.MultRibbonGroup.Controls.Add(Me.MultFrLabel)
        Me.MultRibbonGroup.Controls.Add(Me.MultCLabel)
        Me.MultRibbonGroup.Name = "MultRibbonGroup"
        Me.MultRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.MultRibbonGroup.Text = "Mult"
        '
        'HintLabel
        '
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(120, 20)
        Me.HintLabel.Text = "Hint"
        '
        'MultFrTextBox
        '
        Me.MultFrTextBox.Name = "MultFrTextBox"
        Me.MultFrTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'MultPanel
        '
        Me.MultPanel.Name = "MultPanel"
        Me.MultPanel.Size = New System.Drawing.Size(120, 2)
        '
        'MultCTextBox
        '
        Me.MultCTextBox.Name = "MultCTextBox"
        Me.MultCTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'MultFrLabel
        '
        Me.MultFrLabel.Name = "MultFrLabel"
        Me.MultFrLabel.Size = New System.Drawing.Size(120, 20)
        Me.MultFrLabel.Text = "Mult Fr"
        '
        'MultCLabel
        '
        Me.MultCLabel.Name = "MultCLabel"
        Me.MultCLabel.Size = New System.Drawing.Size(120, 20)
        Me.MultCLabel.Text = "Mult C"
        '
        'LateralRibbonGroup
        '
        Me.LateralRibbonGroup.Controls.Add(Me.CalcLateralButton)
        Me.LateralRibbonGroup.Name = "LateralRibbonGroup"
        Me.LateralRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.LateralRibbonGroup.Text = "Lateral"
        '
        'CalcLateralButton
        '
        Me.CalcLateralButton.Name = "CalcLateralButton"
        Me.CalcLateralButton.Size = New System.Drawing.Size(120, 24)
        Me.CalcLateralButton.Text = "Calc Lateral"
        '
        'AxialRibbonGroup
        '
        Me.AxialRibbonGroup.Controls.Add(Me.LateralAssumeButton)
        Me.AxialRibbonGroup.Controls.Add(Me.AxialLoadDistributeToggle)
        Me.AxialRibbonGroup.Name = "AxialRibbonGroup"
        Me.AxialRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.AxialRibbonGroup.Text = "Axial"
        '
        'LateralAssumeButton
        '
        Me.LateralAssumeButton.Name = "LateralAssumeButton"
        Me.LateralAssumeButton.Size = New System.Drawing.Size(120, 24)
        Me.LateralAssumeButton.Text = "Lateral Assume"
        '
        'AxialLoadDistributeToggle
        '
        Me.AxialLoadDistributeToggle.Name = "AxialLoadDistributeToggle"
        Me.AxialLoadDistributeToggle.Size = New System.Drawing.Size(120, 24)
        Me.AxialLoadDistributeToggle.Text = "Axial Load Distribute"
        '
        'FixityRibbonGroup
        '
        Me.FixityRibbonGroup.Controls.Add(Me.FixityComboBox)
        Me.FixityRibbonGroup.Name = "FixityRibbonGroup"
        Me.FixityRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.FixityRibbonGroup.Text = "Fixity"
        '
        'FixityComboBox
        '
        Me.FixityComboBox.Name = "FixityComboBox"
        Me.FixityComboBox.Size = New System.Drawing.Size(120, 21)
        Me.FixityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FixityComboBox.Items.AddRange(New Object() {"Fixity 1", "Fixity 2"})
        '
        'NoCyclesRibbonGroup
        '
        Me.NoCyclesRibbonGroup.Controls.Add(Me.LateralLoadTypeComboBox)
        Me.NoCyclesRibbonGroup.Controls.Add(Me.LateralNoCyclesTextBox)
        Me.NoCyclesRibbonGroup.Name = "NoCyclesRibbonGroup"
        Me.NoCyclesRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.NoCyclesRibbonGroup.Text = "No Cycles"
        '
        'LateralLoadTypeComboBox
        '
        Me.LateralLoadTypeComboBox.Name = "LateralLoadTypeComboBox"
        Me.LateralLoadTypeComboBox.Size = New System.Drawing.Size(120, 21)
        Me.LateralLoadTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LateralLoadTypeComboBox.Items.AddRange(New Object() {"Lateral Load Type 1", "Lateral Load Type 2"})
        '
        'LateralNoCyclesTextBox
        '
        Me.LateralNoCyclesTextBox.Name = "LateralNoCyclesTextBox"
        Me.LateralNoCyclesTextBox.Size = New System.Drawing.Size(120, 21)
        '
        'CptRibbonGroup2
        '
        Me.CptRibbonGroup2.Controls.Add(Me.FilterBox)
        Me.CptRibbonGroup2.Controls.Add(Me.LatTestsButton)
        Me.CptRibbonGroup2.Controls.Add(Me.StartSettingsButton)
        Me.CptRibbonGroup2.Controls.Add(Me.CodeOptionsSplitButton)
        Me.CptRibbonGroup2.Controls.Add(Me.PileStrMethodBox)
        Me.CptRibbonGroup2.Controls.Add(Me.DrilledPileSideRockComboBox)
        Me.CptRibbonGroup2.Controls.Add(Me.PileSectionsButton)
        Me.CptRibbonGroup2.Controls.Add(Me.SettleUseOptCheckBox)
        Me.CptRibbonGroup2.Controls.Add(Me.SettleSeparator)
        Me.CptRibbonGroup2.Controls.Add(Me.SptFrictionComboBox)
        Me.CptRibbonGroup2.Controls.Add(Me.EsoilFromSptCheckBox)
        Me.CptRibbonGroup2.Controls.Add(Me.SoilPanel)
        Me.CptRibbonGroup2.Controls.Add(Me.SuFromSptCheckBox)
        Me.CptRibbonGroup2.Controls.Add(Me.OcrKoFromSptCheckBox)
        Me.CptRibbonGroup2.Controls.Add(Me.SoilEstRqdComboBox)
        Me.CptRibbonGroup2.Controls.Add(Me.PySoilSpringsButton)
        Me.CptRibbonGroup2.Controls.Add(Me.CheckMethodsButton)
        Me.CptRibbonGroup2.Controls.Add(Me.ShearStrengthToggle)
        Me.CptRibbonGroup2.Controls.Add(Me.SuOrCToggle)
        Me.CptRibbonGroup2.Controls.Add(Me.CptSeparator)
        Me.CptRibbonGroup2.Controls.Add(Me.CptComboBox)
        Me.CptRibbonGroup2.Controls.Add(Me.CptPanel)
        Me.CptRibbonGroup2.Controls.Add(Me.CptU2Toggle)
        Me.CptRibbonGroup2.Controls.Add(Me.CptFsToggle)
        Me.CptRibbonGroup2.Controls.Add(Me.CptQtToggle)
        Me.CptRibbonGroup2.Controls.Add(Me.CptSbtnToggle)
        Me.CptRibbonGroup2.Controls.Add(Me.CptSideMethodComboBox)
        Me.CptRibbonGroup2.Controls.Add(Me.CptLowerSeparator)
        Me.CptRibbonGroup2.Controls.Add(Me.LowerPanel)
        Me.CptRibbonGroup2.Controls.Add(Me.CaptionLabel)
        Me.CptRibbonGroup2.Name = "CptRibbonGroup2"
        Me.CptRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        Me.CptRibbonGroup2.Text = "Cpt 2"
        '
        'FilterBox
        '
        Me.FilterBox.Name = "FilterBox"
        Me.FilterBox.Size = New System.Drawing.Size(120, 21)
        Me.FilterBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'LatTestsButton
        '
        Me.LatTestsButton.Name = "LatTestsButton"
        Me.LatTestsButton.Size = New System.Drawing.Size(120, 24)
        Me.LatTestsButton.Text = "Lat Tests"
        '
        'StartSettingsButton
        '
        Me.StartSettingsButton.Name = "StartSettingsButton"
        Me.StartSettingsButton.Size = New System.Drawing.Size(120, 24)
        Me.StartSettingsButton.Text = "Start Settings"
        '
        'CodeOptionsSplitButton
        '
        Me.CodeOptionsSplitButton.Name = "CodeOptionsSplitButton"
        Me.CodeOptionsSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.CodeOptionsSplitButton.Text = "Code Options"
        '
        'PileStrMethodBox
        '
        Me.PileStrMethodBox.Name = "PileStrMethodBox"
        Me.PileStrMethodBox.Size = New System.Drawing.Size(120, 21)
        Me.PileStrMethodBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'DrilledPileSideRockComboBox
        '
        Me.DrilledPileSideRockComboBox.Name = "DrilledPileSideRockComboBox"
        Me.DrilledPileSideRockComboBox.Size = New System.Drawing.Size(120, 21)
        Me.DrilledPileSideRockComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrilledPileSideRockComboBox.Items.AddRange(New Object() {"Drilled Pile Side Rock 1", "Drilled Pile Side Rock 2", "Drilled Pile Side Rock 3"})
        '
        'PileSectionsButton
        '
        Me.PileSectionsButton.Name = "PileSectionsButton"
        Me.PileSectionsButton.Size = New System.Drawing.Size(120, 24)
        Me.PileSectionsButton.Text = "Pile Sections"
        '
        'SettleUseOptCheckBox
        '
        Me.SettleUseOptCheckBox.Name = "SettleUseOptCheckBox"
        Me.SettleUseOptCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.SettleUseOptCheckBox.Text = "Settle Use Opt"
        '
        'SettleSeparator
        '
        Me.SettleSeparator.Name = "SettleSeparator"
        Me.SettleSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'SptFrictionComboBox
        '
        Me.SptFrictionComboBox.Name = "SptFrictionComboBox"
        Me.SptFrictionComboBox.Size = New System.Drawing.Size(120, 21)
        Me.SptFrictionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SptFrictionComboBox.Items.AddRange(New Object() {"Spt Friction 1", "Spt Friction 2", "Spt Friction 3", "Spt Friction 4"})
        '
        'EsoilFromSptCheckBox
        '
        Me.EsoilFromSptCheckBox.Name = "EsoilFromSptCheckBox"
        Me.EsoilFromSptCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.EsoilFromSptCheckBox.Text = "Esoil From Spt"
        '
        'SoilPanel
        '
        Me.SoilPanel.Name = "SoilPanel"
        Me.SoilPanel.Size = New System.Drawing.Size(120, 2)
        '
        'SuFromSptCheckBox
        '
        Me.SuFromSptCheckBox.Name = "SuFromSptCheckBox"
        Me.SuFromSptCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.SuFromSptCheckBox.Text = "Su From Spt"
        '
        'OcrKoFromSptCheckBox
        '
        Me.OcrKoFromSptCheckBox.Name = "OcrKoFromSptCheckBox"
        Me.OcrKoFromSptCheckBox.Size = New System.Drawing.Size(120, 20)
        Me.OcrKoFromSptCheckBox.Text = "Ocr Ko From Spt"
        '
        'SoilEstRqdComboBox
        '
        Me.SoilEstRqdComboBox.Name = "SoilEstRqdComboBox"
        Me.SoilEstRqdComboBox.Size = New System.Drawing.Size(120, 21)
        Me.SoilEstRqdComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SoilEstRqdComboBox.Items.AddRange(New Object() {"Soil Est Rqd 1", "Soil Est Rqd 2", "Soil Est Rqd 3"})
        '
        'PySoilSpringsButton
        '
        Me.PySoilSpringsButton.Name = "PySoilSpringsButton"
        Me.PySoilSpringsButton.Size = New System.Drawing.Size(120, 24)
        Me.PySoilSpringsButton.Text = "Py Soil Springs"
        '
        'CheckMethodsButton
        '
        Me.CheckMethodsButton.Name = "CheckMethodsButton"
        Me.CheckMethodsButton.Size = New System.Drawing.Size(120, 24)
        Me.CheckMethodsButton.Text = "Check Methods"
        '
        'ShearStrengthToggle
        '
        Me.ShearStrengthToggle.Name = "ShearStrengthToggle"
        Me.ShearStrengthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShearStrengthToggle.Text = "Shear Strength"
        '
        'SuOrCToggle
        '
        Me.SuOrCToggle.Name = "SuOrCToggle"
        Me.SuOrCToggle.Size = New System.Drawing.Size(120, 24)
        Me.SuOrCToggle.Text = "Su Or C"
        '
        'CptSeparator
        '
        Me.CptSeparator.Name = "CptSeparator"
        Me.CptSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'CptComboBox
        '
        Me.CptComboBox.Name = "CptComboBox"
        Me.CptComboBox.Size = New System.Drawing.Size(120, 21)
        Me.CptComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'CptPanel
        '
        Me.CptPanel.Name = "CptPanel"
        Me.CptPanel.Size = New System.Drawing.Size(120, 2)
        '
        'CptU2Toggle
        '
        Me.CptU2Toggle.Name = "CptU2Toggle"
        Me.CptU2Toggle.Size = New System.Drawing.Size(120, 24)
        Me.CptU2Toggle.Text = "Cpt U 2"
        '
        'CptFsToggle
        '
        Me.CptFsToggle.Name = "CptFsToggle"
        Me.CptFsToggle.Size = New System.Drawing.Size(120, 24)
        Me.CptFsToggle.Text = "Cpt Fs"
        '
        'CptQtToggle
        '
        Me.CptQtToggle.Name = "CptQtToggle"
        Me.CptQtToggle.Size = New System.Drawing.Size(120, 24)
        Me.CptQtToggle.Text = "Cpt Qt"
        '
        'CptSbtnToggle
        '
        Me.CptSbtnToggle.Name = "CptSbtnToggle"
        Me.CptSbtnToggle.Size = New System.Drawing.Size(120, 24)
        Me.CptSbtnToggle.Text = "Cpt Sbtn"
        '
        'CptSideMethodComboBox
        '
        Me.CptSideMethodComboBox.Name = "CptSideMethodComboBox"
        Me.CptSideMethodComboBox.Size = New System.Drawing.Size(120, 21)
        Me.CptSideMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CptSideMethodComboBox.Items.AddRange(New Object() {"Cpt Side Method 1", "Cpt Side Method 2", "Cpt Side Method 3", "Cpt Side Method 4", "Cpt Side Method 5", "Cpt Side Method 6"})
        '
        'CptLowerSeparator
        '
        Me.CptLowerSeparator.Name = "CptLowerSeparator"
        Me.CptLowerSeparator.Size = New System.Drawing.Size(120, 5)
        '
        'LowerPanel
        '
        Me.LowerPanel.Name = "LowerPanel"
        Me.LowerPanel.Size = New System.Drawing.Size(120, 2)
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(120, 20)
        Me.CaptionLabel.Text = "Caption"
        '
        'MainRibbonTab3
        '
        Me.MainRibbonTab3.Controls.Add(Me.PileRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.AnalysisRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.EditRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.ResultRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.PlanRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.CapRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.DrawRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.ViewRibbonGroup)
        Me.MainRibbonTab3.Controls.Add(Me.AnalysisRibbonGroup2)
        Me.MainRibbonTab3.Name = "MainRibbonTab3"
        Me.MainRibbonTab3.Text = "Main Ribbon Tab 3"
        '
        'PileRibbonGroup
        '
        Me.PileRibbonGroup.Controls.Add(Me.PercentBox)
        Me.PileRibbonGroup.Controls.Add(Me.ModeDropDown)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton0)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton1)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton2)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton3)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton4)
        Me.PileRibbonGroup.Controls.Add(Me.StandardButton5)
        Me.PileRibbonGroup.Controls.Add(Me.RibbonSeparator3)
        Me.PileRibbonGroup.Controls.Add(Me.TipMethodComboBox)
        Me.PileRibbonGroup.Controls.Add(Me.TipAdvancedButton)
        Me.PileRibbonGroup.Controls.Add(Me.TrapezoidalLoadsButton)
        Me.PileRibbonGroup.Name = "PileRibbonGroup"
        Me.PileRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.PileRibbonGroup.Text = "Pile"
        '
        'PercentBox
        '
        Me.PercentBox.Name = "PercentBox"
        Me.PercentBox.Size = New System.Drawing.Size(120, 21)
        '
        'ModeDropDown
        '
        Me.ModeDropDown.Name = "ModeDropDown"
        Me.ModeDropDown.Size = New System.Drawing.Size(120, 24)
        '
        'StandardButton0
        '
        Me.StandardButton0.Name = "StandardButton0"
        Me.StandardButton0.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton0.Text = "Standard 0"
        '
        'StandardButton1
        '
        Me.StandardButton1.Name = "StandardButton1"
        Me.StandardButton1.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton1.Text = "Standard 1"
        '
        'StandardButton2
        '
        Me.StandardButton2.Name = "StandardButton2"
        Me.StandardButton2.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton2.Text = "Standard 2"
        '
        'StandardButton3
        '
        Me.StandardButton3.Name = "StandardButton3"
        Me.StandardButton3.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton3.Text = "Standard 3"
        '
        'StandardButton4
        '
        Me.StandardButton4.Name = "StandardButton4"
        Me.StandardButton4.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton4.Text = "Standard 4"
        '
        'StandardButton5
        '
        Me.StandardButton5.Name = "StandardButton5"
        Me.StandardButton5.Size = New System.Drawing.Size(120, 24)
        Me.StandardButton5.Text = "Standard 5"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        Me.RibbonSeparator3.Size = New System.Drawing.Size(120, 5)
        '
        'TipMethodComboBox
        '
        Me.TipMethodComboBox.Name = "TipMethodComboBox"
        Me.TipMethodComboBox.Size = New System.Drawing.Size(120, 21)
        Me.TipMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipMethodComboBox.Items.AddRange(New Object() {"Tip Method 1", "Tip Method 2", "Tip Method 3", "Tip Method 4", "Tip Method 5", "Tip Method 6"})
        '
        'TipAdvancedButton
        '
        Me.TipAdvancedButton.Name = "TipAdvancedButton"
        Me.TipAdvancedButton.Size = New System.Drawing.Size(120, 24)
        Me.TipAdvancedButton.Text = "Tip Advanced"
        '
        'TrapezoidalLoadsButton
        '
        Me.TrapezoidalLoadsButton.Name = "TrapezoidalLoadsButton"
        Me.TrapezoidalLoadsButton.Size = New System.Drawing.Size(120, 24)
        Me.TrapezoidalLoadsButton.Text = "Trapezoidal Loads"
        '
        'AnalysisRibbonGroup
        '
        Me.AnalysisRibbonGroup.Controls.Add(Me.DeepModeToggle0)
        Me.AnalysisRibbonGroup.Controls.Add(Me.DeepModeToggle1)
        Me.AnalysisRibbonGroup.Name = "AnalysisRibbonGroup"
        Me.AnalysisRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.AnalysisRibbonGroup.Text = "Analysis"
        '
        'DeepModeToggle0
        '
        Me.DeepModeToggle0.Name = "DeepModeToggle0"
        Me.DeepModeToggle0.Size = New System.Drawing.Size(120, 24)
        Me.DeepModeToggle0.Text = "Deep Mode 0"
        Me.DeepModeToggle0.Tag = 0
        '
        'DeepModeToggle1
        '
        Me.DeepModeToggle1.Name = "DeepModeToggle1"
        Me.DeepModeToggle1.Size = New System.Drawing.Size(120, 24)
        Me.DeepModeToggle1.Text = "Deep Mode 1"
        Me.DeepModeToggle1.Tag = 1
        '
        'EditRibbonGroup
        '
        Me.EditRibbonGroup.Controls.Add(Me.EditPileCapButton)
        Me.EditRibbonGroup.Name = "EditRibbonGroup"
        Me.EditRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.EditRibbonGroup.Text = "Edit"
        '
        'EditPileCapButton
        '
        Me.EditPileCapButton.Name = "EditPileCapButton"
        Me.EditPileCapButton.Size = New System.Drawing.Size(120, 24)
        Me.EditPileCapButton.Text = "Edit Pile Cap"
        '
        'ResultRibbonGroup
        '
        Me.ResultRibbonGroup.Controls.Add(Me.MainPanel)
        Me.ResultRibbonGroup.Controls.Add(Me.ProfileComboBox)
        Me.ResultRibbonGroup.Controls.Add(Me.EditProfileButton)
        Me.ResultRibbonGroup.Controls.Add(Me.XAxisToggle)
        Me.ResultRibbonGroup.Controls.Add(Me.XAxisToggle2)
        Me.ResultRibbonGroup.Name = "ResultRibbonGroup"
        Me.ResultRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ResultRibbonGroup.Text = "Result"
        '
        'MainPanel
        '
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(120, 2)
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.Name = "ProfileComboBox"
        Me.ProfileComboBox.Size = New System.Drawing.Size(120, 21)
        Me.ProfileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'EditProfileButton
        '
        Me.EditProfileButton.Name = "EditProfileButton"
        Me.EditProfileButton.Size = New System.Drawing.Size(120, 24)
        Me.EditProfileButton.Text = "Edit Profile"
        '
        'XAxisToggle
        '
        Me.XAxisToggle.Name = "XAxisToggle"
        Me.XAxisToggle.Size = New System.Drawing.Size(120, 24)
        Me.XAxisToggle.Text = "X Axis"
        '
        'XAxisToggle2
        '
        Me.XAxisToggle2.Name = "XAxisToggle2"
        Me.XAxisToggle2.Size = New System.Drawing.Size(120, 24)
        Me.XAxisToggle2.Text = "X Axis 2"
        '
        'PlanRibbonGroup
        '
        Me.PlanRibbonGroup.Controls.Add(Me.DsPlanButton)
        Me.PlanRibbonGroup.Name = "PlanRibbonGroup"
        Me.PlanRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.PlanRibbonGroup.Text = "Plan"
        '
        'DsPlanButton
        '
        Me.DsPlanButton.Name = "DsPlanButton"
        Me.DsPlanButton.Size = New System.Drawing.Size(120, 24)
        Me.DsPlanButton.Text = "Ds Plan"
        '
        'CapRibbonGroup
        '
        Me.CapRibbonGroup.Controls.Add(Me.PlanButton)
        Me.CapRibbonGroup.Name = "CapRibbonGroup"
        Me.CapRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.CapRibbonGroup.Text = "Cap"
        '
        'PlanButton
        '
        Me.PlanButton.Name = "PlanButton"
        Me.PlanButton.Size = New System.Drawing.Size(120, 24)
        Me.PlanButton.Text = "Plan"
        '
        'DrawRibbonGroup
        '
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle1)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle2)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDownwardToggle)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle4)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle5)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle6)
        Me.DrawRibbonGroup.Controls.Add(Me.PileCapToggle)
        Me.DrawRibbonGroup.Controls.Add(Me.CapDyyToggle7)
        Me.DrawRibbonGroup.Controls.Add(Me.ViewYInput)
        Me.DrawRibbonGroup.Controls.Add(Me.ViewWidthInput)
        Me.DrawRibbonGroup.Controls.Add(Me.PileCap3DButton)
        Me.DrawRibbonGroup.Controls.Add(Me.PileCapWizardButton)
        Me.DrawRibbonGroup.Controls.Add(Me.AddPileToggle)
        Me.DrawRibbonGroup.Controls.Add(Me.PileCapDrawToggle)
        Me.DrawRibbonGroup.Controls.Add(Me.UsePileAnalysisProfilesCheck)
        Me.DrawRibbonGroup.Controls.Add(Me.HelicalDisturbanceComboBox)
        Me.DrawRibbonGroup.Name = "DrawRibbonGroup"
        Me.DrawRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.DrawRibbonGroup.Text = "Draw"
        '
        'CapDyyToggle1
        '
        Me.CapDyyToggle1.Name = "CapDyyToggle1"
        Me.CapDyyToggle1.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle1.Text = "Cap Dyy 1"
        '
        'CapDyyToggle2
        '
        Me.CapDyyToggle2.Name = "CapDyyToggle2"
        Me.CapDyyToggle2.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle2.Text = "Cap Dyy 2"
        '
        'CapDownwardToggle
        '
        Me.CapDownwardToggle.Name = "CapDownwardToggle"
        Me.CapDownwardToggle.Size = New System.Drawing.Size(120, 24)
        Me.CapDownwardToggle.Text = "Cap Downward"
        '
        'CapDyyToggle4
        '
        Me.CapDyyToggle4.Name = "CapDyyToggle4"
        Me.CapDyyToggle4.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle4.Text = "Cap Dyy 4"
        '
        'CapDyyToggle5
        '
        Me.CapDyyToggle5.Name = "CapDyyToggle5"
        Me.CapDyyToggle5.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle5.Text = "Cap Dyy 5"
        '
        'CapDyyToggle6
        '
        Me.CapDyyToggle6.Name = "CapDyyToggle6"
        Me.CapDyyToggle6.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle6.Text = "Cap Dyy 6"
        '
        'PileCapToggle
        '
        Me.PileCapToggle.Name = "PileCapToggle"
        Me.PileCapToggle.Size = New System.Drawing.Size(120, 24)
        Me.PileCapToggle.Text = "Pile Cap"
        '
        'CapDyyToggle7
        '
        Me.CapDyyToggle7.Name = "CapDyyToggle7"
        Me.CapDyyToggle7.Size = New System.Drawing.Size(120, 24)
        Me.CapDyyToggle7.Text = "Cap Dyy 7"
        '
        'ViewYInput
        '
        Me.ViewYInput.Name = "ViewYInput"
        Me.ViewYInput.Size = New System.Drawing.Size(120, 21)
        Me.ViewYInput.DecimalPlaces = 2
        Me.ViewYInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.ViewYInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'ViewWidthInput
        '
        Me.ViewWidthInput.Name = "ViewWidthInput"
        Me.ViewWidthInput.Size = New System.Drawing.Size(120, 21)
        Me.ViewWidthInput.DecimalPlaces = 2
        Me.ViewWidthInput.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.ViewWidthInput.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'PileCap3DButton
        '
        Me.PileCap3DButton.Name = "PileCap3DButton"
        Me.PileCap3DButton.Size = New System.Drawing.Size(120, 24)
        Me.PileCap3DButton.Text = "Pile Cap 3 D"
        '
        'PileCapWizardButton
        '
        Me.PileCapWizardButton.Name = "PileCapWizardButton"
        Me.PileCapWizardButton.Size = New System.Drawing.Size(120, 24)
        Me.PileCapWizardButton.Text = "Pile Cap Wizard"
        '
        'AddPileToggle
        '
        Me.AddPileToggle.Name = "AddPileToggle"
        Me.AddPileToggle.Size = New System.Drawing.Size(120, 24)
        Me.AddPileToggle.Text = "Add Pile"
        '
        'PileCapDrawToggle
        '
        Me.PileCapDrawToggle.Name = "PileCapDrawToggle"
        Me.PileCapDrawToggle.Size = New System.Drawing.Size(120, 24)
        Me.PileCapDrawToggle.Text = "Pile Cap Draw"
        '
        'UsePileAnalysisProfilesCheck
        '
        Me.UsePileAnalysisProfilesCheck.Name = "UsePileAnalysisProfilesCheck"
        Me.UsePileAnalysisProfilesCheck.Size = New System.Drawing.Size(120, 20)
        Me.UsePileAnalysisProfilesCheck.Text = "Use Pile Analysis Profiles"
        '
        'HelicalDisturbanceComboBox
        '
        Me.HelicalDisturbanceComboBox.Name = "HelicalDisturbanceComboBox"
        Me.HelicalDisturbanceComboBox.Size = New System.Drawing.Size(120, 21)
        Me.HelicalDisturbanceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HelicalDisturbanceComboBox.Items.AddRange(New Object() {"Helical Disturbance 1", "Helical Disturbance 2", "Helical Disturbance 3"})
        '
        'ViewRibbonGroup
        '
        Me.ViewRibbonGroup.Controls.Add(Me.DeformedMeshToggle)
        Me.ViewRibbonGroup.Controls.Add(Me.CapReleaseToggle)
        Me.ViewRibbonGroup.Name = "ViewRibbonGroup"
        Me.ViewRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ViewRibbonGroup.Text = "View"
        '
        'DeformedMeshToggle
        '
        Me.DeformedMeshToggle.Name = "DeformedMeshToggle"
        Me.DeformedMeshToggle.Size = New System.Drawing.Size(120, 24)
        Me.DeformedMeshToggle.Text = "Deformed Mesh"
        '
        'CapReleaseToggle
        '
        Me.CapReleaseToggle.Name = "CapReleaseToggle"
        Me.CapReleaseToggle.Size = New System.Drawing.Size(120, 24)
        Me.CapReleaseToggle.Text = "Cap Release"
        '
        'AnalysisRibbonGroup2
        '
        Me.AnalysisRibbonGroup2.Controls.Add(Me.EquipmentCheck)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.SeismicPanel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.AyNumericUpDown)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.SpacingLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.UnitsLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.AzNumericUpDown)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.AxNumericUpDown)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.DampingLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.DepthLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.LoadLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.InfoLabel)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.CheckUpdatesButton)
        Me.AnalysisRibbonGroup2.Controls.Add(Me.StrcEurButton2)
        Me.AnalysisRibbonGroup2.Name = "AnalysisRibbonGroup2"
        Me.AnalysisRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        Me.AnalysisRibbonGroup2.Text = "Analysis 2"
        '
        'EquipmentCheck
        '
        Me.EquipmentCheck.Name = "EquipmentCheck"
        Me.EquipmentCheck.Size = New System.Drawing.Size(120, 20)
        Me.EquipmentCheck.Text = "Equipment"
        '
        'SeismicPanel
        '
        Me.SeismicPanel.Name = "SeismicPanel"
        Me.SeismicPanel.Size = New System.Drawing.Size(120, 2)
        '
        'AyNumericUpDown
        '
        Me.AyNumericUpDown.Name = "AyNumericUpDown"
        Me.AyNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me.AyNumericUpDown.DecimalPlaces = 2
        Me.AyNumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.AyNumericUpDown.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'SpacingLabel
        '
        Me.SpacingLabel.Name = "SpacingLabel"
        Me.SpacingLabel.Size = New System.Drawing.Size(120, 20)
        Me.SpacingLabel.Text = "Spacing"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(120, 20)
        Me.UnitsLabel.Text = "Units"
        '
        'AzNumericUpDown
        '
        Me.AzNumericUpDown.Name = "AzNumericUpDown"
        Me.AzNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me.AzNumericUpDown.DecimalPlaces = 2
        Me.AzNumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.AzNumericUpDown.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'AxNumericUpDown
        '
        Me.AxNumericUpDown.Name = "AxNumericUpDown"
        Me.AxNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me.AxNumericUpDown.DecimalPlaces = 2
        Me.AxNumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.AxNumericUpDown.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        '
        'DampingLabel
        '
        Me.DampingLabel.Name = "DampingLabel"
        Me.DampingLabel.Size = New System.Drawing.Size(120, 20)
        Me.DampingLabel.Text = "Damping"
        '
        'DepthLabel
        '
        Me.DepthLabel.Name = "DepthLabel"
        Me.DepthLabel.Size = New System.Drawing.Size(120, 20)
        Me.DepthLabel.Text = "Depth"
        '
        'LoadLabel
        '
        Me.LoadLabel.Name = "LoadLabel"
        Me.LoadLabel.Size = New System.Drawing.Size(120, 20)
        Me.LoadLabel.Text = "Load"
        '
        'InfoLabel
        '
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(120, 20)
        Me.InfoLabel.Text = "Info"
        '
        'CheckUpdatesButton
        '
        Me.CheckUpdatesButton.Name = "CheckUpdatesButton"
        Me.CheckUpdatesButton.Size = New System.Drawing.Size(120, 24)
        Me.CheckUpdatesButton.Text = "Check Updates"
        '
        'StrcEurButton2
        '
        Me.StrcEurButton2.Name = "StrcEurButton2"
        Me.StrcEurButton2.Size = New System.Drawing.Size(120, 24)
        Me.StrcEurButton2.Text = "Strc Eur 2"
        '
        'MainRibbonTab4
        '
        Me.MainRibbonTab4.Controls.Add(Me.PileRibbonGroup2)
        Me.MainRibbonTab4.Controls.Add(Me.ActionRibbonGroup)
        Me.MainRibbonTab4.Controls.Add(Me.BridgeRibbonGroup)
        Me.MainRibbonTab4.Controls.Add(Me.ResultsRibbonGroup2)
        Me.MainRibbonTab4.Controls.Add(Me.CenterRibbonGroup)
        Me.MainRibbonTab4.Controls.Add(Me.RightRibbonGroup)
        Me.MainRibbonTab4.Controls.Add(Me.DdragRibbonGroup)
        Me.MainRibbonTab4.Controls.Add(Me.FemRibbonGroup)
        Me.MainRibbonTab4.Name = "MainRibbonTab4"
        Me.MainRibbonTab4.Text = "Main Ribbon Tab 4"
        '
        'PileRibbonGroup2
        '
        Me.PileRibbonGroup2.Controls.Add(Me.RiskMethodComboBox)
        Me.PileRibbonGroup2.Controls.Add(Me.RiskSettingsButton)
        Me.PileRibbonGroup2.Controls.Add(Me.MenuSplitButton)
        Me.PileRibbonGroup2.Controls.Add(Me.ExposureNonToggle1)
        Me.PileRibbonGroup2.Controls.Add(Me.ExposureNonToggle2)
        Me.PileRibbonGroup2.Controls.Add(Me.ExposureNonToggle3)
        Me.PileRibbonGroup2.Controls.Add(Me.ExposureNonToggle4)
        Me.PileRibbonGroup2.Controls.Add(Me.ViewDropDown2)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle1)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle2)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle3)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle4)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle5)
        Me.PileRibbonGroup2.Controls.Add(Me.CapPileNotVisibleToggle6)
        Me.PileRibbonGroup2.Controls.Add(Me.FeOriginalMeshToggle)
        Me.PileRibbonGroup2.Controls.Add(Me.ShowPileXDirectionToggle)
        Me.PileRibbonGroup2.Controls.Add(Me.AnalysisSinglePileToggle)
        Me.PileRibbonGroup2.Name = "PileRibbonGroup2"
        Me.PileRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        Me.PileRibbonGroup2.Text = "Pile 2"
        '
        'RiskMethodComboBox
        '
        Me.RiskMethodComboBox.Name = "RiskMethodComboBox"
        Me.RiskMethodComboBox.Size = New System.Drawing.Size(120, 21)
        Me.RiskMethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RiskMethodComboBox.Items.AddRange(New Object() {"Risk Method 1", "Risk Method 2"})
        '
        'RiskSettingsButton
        '
        Me.RiskSettingsButton.Name = "RiskSettingsButton"
        Me.RiskSettingsButton.Size = New System.Drawing.Size(120, 24)
        Me.RiskSettingsButton.Text = "Risk Settings"
        '
        'MenuSplitButton
        '
        Me.MenuSplitButton.Name = "MenuSplitButton"
        Me.MenuSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.MenuSplitButton.Popup = Me.SecondaryPopupMenu
        '
        'ExposureNonToggle1
        '
        Me.ExposureNonToggle1.Name = "ExposureNonToggle1"
        Me.ExposureNonToggle1.Size = New System.Drawing.Size(120, 24)
        Me.ExposureNonToggle1.Text = "Exposure Non 1"
        Me.ExposureNonToggle1.Tag = 0
        '
        'ExposureNonToggle2
        '
        Me.ExposureNonToggle2.Name = "ExposureNonToggle2"
        Me.ExposureNonToggle2.Size = New System.Drawing.Size(120, 24)
        Me.ExposureNonToggle2.Text = "Exposure Non 2"
        Me.ExposureNonToggle2.Tag = 1
        '
        'ExposureNonToggle3
        '
        Me.ExposureNonToggle3.Name = "ExposureNonToggle3"
        Me.ExposureNonToggle3.Size = New System.Drawing.Size(120, 24)
        Me.ExposureNonToggle3.Text = "Exposure Non 3"
        Me.ExposureNonToggle3.Tag = 2
        '
        'ExposureNonToggle4
        '
        Me.ExposureNonToggle4.Name = "ExposureNonToggle4"
        Me.ExposureNonToggle4.Size = New System.Drawing.Size(120, 24)
        Me.ExposureNonToggle4.Text = "Exposure Non 4"
        Me.ExposureNonToggle4.Tag = 3
        '
        'ViewDropDown2
        '
        Me.ViewDropDown2.Name = "ViewDropDown2"
        Me.ViewDropDown2.Size = New System.Drawing.Size(120, 24)
        Me.ViewDropDown2.Text = "View 2"
        '
        'CapPileNotVisibleToggle1
        '
        Me.CapPileNotVisibleToggle1.Name = "CapPileNotVisibleToggle1"
        Me.CapPileNotVisibleToggle1.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle1.Text = "Cap Pile Not Visible 1"
        '
        'CapPileNotVisibleToggle2
        '
        Me.CapPileNotVisibleToggle2.Name = "CapPileNotVisibleToggle2"
        Me.CapPileNotVisibleToggle2.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle2.Text = "Cap Pile Not Visible 2"
        '
        'CapPileNotVisibleToggle3
        '
        Me.CapPileNotVisibleToggle3.Name = "CapPileNotVisibleToggle3"
        Me.CapPileNotVisibleToggle3.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle3.Text = "Cap Pile Not Visible 3"
        '
        'CapPileNotVisibleToggle4
        '
        Me.CapPileNotVisibleToggle4.Name = "CapPileNotVisibleToggle4"
        Me.CapPileNotVisibleToggle4.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle4.Text = "Cap Pile Not Visible 4"
        '
        'CapPileNotVisibleToggle5
        '
        Me.CapPileNotVisibleToggle5.Name = "CapPileNotVisibleToggle5"
        Me.CapPileNotVisibleToggle5.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle5.Text = "Cap Pile Not Visible 5"
        '
        'CapPileNotVisibleToggle6
        '
        Me.CapPileNotVisibleToggle6.Name = "CapPileNotVisibleToggle6"
        Me.CapPileNotVisibleToggle6.Size = New System.Drawing.Size(120, 24)
        Me.CapPileNotVisibleToggle6.Text = "Cap Pile Not Visible 6"
        '
        'FeOriginalMeshToggle
        '
        Me.FeOriginalMeshToggle.Name = "FeOriginalMeshToggle"
        Me.FeOriginalMeshToggle.Size = New System.Drawing.Size(120, 24)
        Me.FeOriginalMeshToggle.Text = "Fe Original Mesh"
        '
        'ShowPileXDirectionToggle
        '
        Me.ShowPileXDirectionToggle.Name = "ShowPileXDirectionToggle"
        Me.ShowPileXDirectionToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowPileXDirectionToggle.Text = "Show Pile X Direction"
        '
        'AnalysisSinglePileToggle
        '
        Me.AnalysisSinglePileToggle.Name = "AnalysisSinglePileToggle"
        Me.AnalysisSinglePileToggle.Size = New System.Drawing.Size(120, 24)
        Me.AnalysisSinglePileToggle.Text = "Analysis Single Pile"
        '
        'ActionRibbonGroup
        '
        Me.ActionRibbonGroup.Controls.Add(Me.ActionButtonA)
        Me.ActionRibbonGroup.Name = "ActionRibbonGroup"
        Me.ActionRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'ActionButtonA
        '
        Me.ActionButtonA.Name = "ActionButtonA"
        Me.ActionButtonA.Size = New System.Drawing.Size(120, 24)
        Me.ActionButtonA.Text = "Action Button A"
        '
        'BridgeRibbonGroup
        '
        Me.BridgeRibbonGroup.Controls.Add(Me.EditPiersButton)
        Me.BridgeRibbonGroup.Controls.Add(Me.ActionButtonB)
        Me.BridgeRibbonGroup.Name = "BridgeRibbonGroup"
        Me.BridgeRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.BridgeRibbonGroup.Text = "Bridge"
        '
        'EditPiersButton
        '
        Me.EditPiersButton.Name = "EditPiersButton"
        Me.EditPiersButton.Size = New System.Drawing.Size(120, 24)
        Me.EditPiersButton.Text = "Edit Piers"
        '
        'ActionButtonB
        '
        Me.ActionButtonB.Name = "ActionButtonB"
        Me.ActionButtonB.Size = New System.Drawing.Size(120, 24)
        Me.ActionButtonB.Text = "Action Button B"
        '
        'ResultsRibbonGroup2
        '
        Me.ResultsRibbonGroup2.Controls.Add(Me.ActionButtonC)
        Me.ResultsRibbonGroup2.Controls.Add(Me.ActionButtonD)
        Me.ResultsRibbonGroup2.Controls.Add(Me.ActionButtonE)
        Me.ResultsRibbonGroup2.Name = "ResultsRibbonGroup2"
        Me.ResultsRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        Me.ResultsRibbonGroup2.Text = "Results 2"
        '
        'ActionButtonC
        '
        Me.ActionButtonC.Name = "ActionButtonC"
        Me.ActionButtonC.Size = New System.Drawing.Size(120, 24)
        Me.ActionButtonC.Text = "Action Button C"
        '
        'ActionButtonD
        '
        Me.ActionButtonD.Name = "ActionButtonD"
        Me.ActionButtonD.Size = New System.Drawing.Size(120, 24)
        Me.ActionButtonD.Text = "Action Button D"
        '
        'ActionButtonE
        '
        Me.ActionButtonE.Name = "ActionButtonE"
        Me.ActionButtonE.Size = New System.Drawing.Size(120, 24)
        Me.ActionButtonE.Text = "Action Button E"
        '
        'CenterRibbonGroup
        '
        Me.CenterRibbonGroup.Controls.Add(Me.LeftSplitButton)
        Me.CenterRibbonGroup.Controls.Add(Me.LeftButton)
        Me.CenterRibbonGroup.Controls.Add(Me.BridgeEditElementsButton)
        Me.CenterRibbonGroup.Controls.Add(Me.CenterSplitButton)
        Me.CenterRibbonGroup.Name = "CenterRibbonGroup"
        Me.CenterRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'LeftSplitButton
        '
        Me.LeftSplitButton.Name = "LeftSplitButton"
        Me.LeftSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.LeftSplitButton.Text = "Left"
        '
        'LeftButton
        '
        Me.LeftButton.Name = "LeftButton"
        Me.LeftButton.Size = New System.Drawing.Size(120, 24)
        Me.LeftButton.Text = "Left"
        '
        'BridgeEditElementsButton
        '
        Me.BridgeEditElementsButton.Name = "BridgeEditElementsButton"
        Me.BridgeEditElementsButton.Size = New System.Drawing.Size(120, 24)
        Me.BridgeEditElementsButton.Text = "Bridge Edit Elements"
        '
        'CenterSplitButton
        '
        Me.CenterSplitButton.Name = "CenterSplitButton"
        Me.CenterSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.CenterSplitButton.Text = "Center"
        Me.CenterSplitButton.Popup = Me.CenterPopupMenu
        '
        'RightRibbonGroup
        '
        Me.RightRibbonGroup.Controls.Add(Me.LimitShaftBox)
        Me.RightRibbonGroup.Controls.Add(Me.ScodesGenEur07Button2)
        Me.RightRibbonGroup.Controls.Add(Me.ScodesGenEur07SecondButton)
        Me.RightRibbonGroup.Controls.Add(Me.ScodesGenEur07ThirdButton)
        Me.RightRibbonGroup.Controls.Add(Me.RightSplitButton)
        Me.RightRibbonGroup.Name = "RightRibbonGroup"
        Me.RightRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'LimitShaftBox
        '
        Me.LimitShaftBox.Name = "LimitShaftBox"
        Me.LimitShaftBox.Size = New System.Drawing.Size(120, 21)
        Me.LimitShaftBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LimitShaftBox.Items.AddRange(New Object() {"Limit Shaft 1", "Limit Shaft 2"})
        '
        'ScodesGenEur07Button2
        '
        Me.ScodesGenEur07Button2.Name = "ScodesGenEur07Button2"
        Me.ScodesGenEur07Button2.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07Button2.Text = "Scodes Gen Eur 072"
        '
        'ScodesGenEur07SecondButton
        '
        Me.ScodesGenEur07SecondButton.Name = "ScodesGenEur07SecondButton"
        Me.ScodesGenEur07SecondButton.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07SecondButton.Text = "Scodes Gen Eur 07 Second"
        '
        'ScodesGenEur07ThirdButton
        '
        Me.ScodesGenEur07ThirdButton.Name = "ScodesGenEur07ThirdButton"
        Me.ScodesGenEur07ThirdButton.Size = New System.Drawing.Size(120, 24)
        Me.ScodesGenEur07ThirdButton.Text = "Scodes Gen Eur 07 Third"
        '
        'RightSplitButton
        '
        Me.RightSplitButton.Name = "RightSplitButton"
        Me.RightSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.RightSplitButton.Text = "Right"
        Me.RightSplitButton.Popup = Me.RightPopupMenu
        '
        'DdragRibbonGroup
        '
        Me.DdragRibbonGroup.Controls.Add(Me.DownDragSplitButton)
        Me.DdragRibbonGroup.Name = "DdragRibbonGroup"
        Me.DdragRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.DdragRibbonGroup.Text = "Ddrag"
        '
        'DownDragSplitButton
        '
        Me.DownDragSplitButton.Name = "DownDragSplitButton"
        Me.DownDragSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.DownDragSplitButton.Popup = Me.DownDragPopupMenu
        '
        'FemRibbonGroup
        '
        Me.FemRibbonGroup.Controls.Add(Me.ResfemToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemSecondToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemThirdToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemFourthToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemFifthToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemSixthToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemSeventhToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemEighthToggle)
        Me.FemRibbonGroup.Controls.Add(Me.ResfemNinthToggle)
        Me.FemRibbonGroup.Controls.Add(Me.RotationToggle)
        Me.FemRibbonGroup.Name = "FemRibbonGroup"
        Me.FemRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.FemRibbonGroup.Text = "Fem"
        '
        'ResfemToggle
        '
        Me.ResfemToggle.Name = "ResfemToggle"
        Me.ResfemToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemToggle.Text = "Resfem"
        '
        'ResfemSecondToggle
        '
        Me.ResfemSecondToggle.Name = "ResfemSecondToggle"
        Me.ResfemSecondToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemSecondToggle.Text = "Resfem Second"
        '
        'ResfemThirdToggle
        '
        Me.ResfemThirdToggle.Name = "ResfemThirdToggle"
        Me.ResfemThirdToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemThirdToggle.Text = "Resfem Third"
        '
        'ResfemFourthToggle
        '
        Me.ResfemFourthToggle.Name = "ResfemFourthToggle"
        Me.ResfemFourthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemFourthToggle.Text = "Resfem Fourth"
        '
        'ResfemFifthToggle
        '
        Me.ResfemFifthToggle.Name = "ResfemFifthToggle"
        Me.ResfemFifthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemFifthToggle.Text = "Resfem Fifth"
        '
        'ResfemSixthToggle
        '
        Me.ResfemSixthToggle.Name = "ResfemSixthToggle"
        Me.ResfemSixthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemSixthToggle.Text = "Resfem Sixth"
        '
        'ResfemSeventhToggle
        '
        Me.ResfemSeventhToggle.Name = "ResfemSeventhToggle"
        Me.ResfemSeventhToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemSeventhToggle.Text = "Resfem Seventh"
        '
        'ResfemEighthToggle
        '
        Me.ResfemEighthToggle.Name = "ResfemEighthToggle"
        Me.ResfemEighthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemEighthToggle.Text = "Resfem Eighth"
        '
        'ResfemNinthToggle
        '
        Me.ResfemNinthToggle.Name = "ResfemNinthToggle"
        Me.ResfemNinthToggle.Size = New System.Drawing.Size(120, 24)
        Me.ResfemNinthToggle.Text = "Resfem Ninth"
        '
        'RotationToggle
        '
        Me.RotationToggle.Name = "RotationToggle"
        Me.RotationToggle.Size = New System.Drawing.Size(120, 24)
        Me.RotationToggle.Text = "Rotation"
        '
        'MainRibbonTabPage
        '
        Me.MainRibbonTabPage.Controls.Add(Me.ConsolidationRibbonGroup)
        Me.MainRibbonTabPage.Controls.Add(Me.VideoRibbonGroup)
        Me.MainRibbonTabPage.Controls.Add(Me.SupportRibbonGroup)
        Me.MainRibbonTabPage.Controls.Add(Me.PrimaryRibbonGroup)
        Me.MainRibbonTabPage.Controls.Add(Me.SecondRibbonGroup3)
        Me.MainRibbonTabPage.Controls.Add(Me.FirstRibbonGroup2)
        Me.MainRibbonTabPage.Controls.Add(Me.ThirdRibbonGroup3)
        Me.MainRibbonTabPage.Controls.Add(Me.FourthRibbonGroup3)
        Me.MainRibbonTabPage.Controls.Add(Me.FifthRibbonGroup3)
        Me.MainRibbonTabPage.Controls.Add(Me.MainRibbonGroup2)
        Me.MainRibbonTabPage.Name = "MainRibbonTabPage"
        Me.MainRibbonTabPage.Text = "Main Ribbon Tab Page"
        '
        'ConsolidationRibbonGroup
        '
        Me.ConsolidationRibbonGroup.Controls.Add(Me.AnalysisWinklerToggle)
        Me.ConsolidationRibbonGroup.Controls.Add(Me.AnalysisFemToggle)
        Me.ConsolidationRibbonGroup.Controls.Add(Me.TimeHistoriesButton)
        Me.ConsolidationRibbonGroup.Controls.Add(Me.RibbonSeparator4)
        Me.ConsolidationRibbonGroup.Controls.Add(Me.ConsolidationToggle)
        Me.ConsolidationRibbonGroup.Controls.Add(Me.EditConsolidationDatesButton)
        Me.ConsolidationRibbonGroup.Name = "ConsolidationRibbonGroup"
        Me.ConsolidationRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.ConsolidationRibbonGroup.Text = "Consolidation"
        '
        'AnalysisWinklerToggle
        '
        Me.AnalysisWinklerToggle.Name = "AnalysisWinklerToggle"
        Me.AnalysisWinklerToggle.Size = New System.Drawing.Size(120, 24)
        Me.AnalysisWinklerToggle.Text = "Analysis Winkler"
        '
        'AnalysisFemToggle
        '
        Me.AnalysisFemToggle.Name = "AnalysisFemToggle"
        Me.AnalysisFemToggle.Size = New System.Drawing.Size(120, 24)
        Me.AnalysisFemToggle.Text = "Analysis Fem"
        '
        'TimeHistoriesButton
        '
        Me.TimeHistoriesButton.Name = "TimeHistoriesButton"
        Me.TimeHistoriesButton.Size = New System.Drawing.Size(120, 24)
        Me.TimeHistoriesButton.Text = "Time Histories"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        Me.RibbonSeparator4.Size = New System.Drawing.Size(120, 5)
        '
        'ConsolidationToggle
        '
        Me.ConsolidationToggle.Name = "ConsolidationToggle"
        Me.ConsolidationToggle.Size = New System.Drawing.Size(120, 24)
        Me.ConsolidationToggle.Text = "Consolidation"
        '
        'EditConsolidationDatesButton
        '
        Me.EditConsolidationDatesButton.Name = "EditConsolidationDatesButton"
        Me.EditConsolidationDatesButton.Size = New System.Drawing.Size(120, 24)
        Me.EditConsolidationDatesButton.Text = "Edit Consolidation Dates"
        '
        'VideoRibbonGroup
        '
        Me.VideoRibbonGroup.Controls.Add(Me.DynamicSettingsButton)
        Me.VideoRibbonGroup.Controls.Add(Me.DynamicTimestepComboBox)
        Me.VideoRibbonGroup.Controls.Add(Me.SixthActionButton)
        Me.VideoRibbonGroup.Name = "VideoRibbonGroup"
        Me.VideoRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.VideoRibbonGroup.Text = "Video"
        '
        'DynamicSettingsButton
        '
        Me.DynamicSettingsButton.Name = "DynamicSettingsButton"
        Me.DynamicSettingsButton.Size = New System.Drawing.Size(120, 24)
        Me.DynamicSettingsButton.Text = "Dynamic Settings"
        '
        'DynamicTimestepComboBox
        '
        Me.DynamicTimestepComboBox.Name = "DynamicTimestepComboBox"
        Me.DynamicTimestepComboBox.Size = New System.Drawing.Size(120, 21)
        Me.DynamicTimestepComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'SixthActionButton
        '
        Me.SixthActionButton.Name = "SixthActionButton"
        Me.SixthActionButton.Size = New System.Drawing.Size(120, 24)
        Me.SixthActionButton.Text = "Sixth Action"
        '
        'SupportRibbonGroup
        '
        Me.SupportRibbonGroup.Controls.Add(Me.ViewComboBox)
        Me.SupportRibbonGroup.Controls.Add(Me.SecondaryComboBox)
        Me.SupportRibbonGroup.Controls.Add(Me.TertiaryComboBox)
        Me.SupportRibbonGroup.Name = "SupportRibbonGroup"
        Me.SupportRibbonGroup.Size = New System.Drawing.Size(130, 110)
        Me.SupportRibbonGroup.Text = "Support"
        '
        'ViewComboBox
        '
        Me.ViewComboBox.Name = "ViewComboBox"
        Me.ViewComboBox.Size = New System.Drawing.Size(120, 21)
        Me.ViewComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'SecondaryComboBox
        '
        Me.SecondaryComboBox.Name = "SecondaryComboBox"
        Me.SecondaryComboBox.Size = New System.Drawing.Size(120, 21)
        Me.SecondaryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'TertiaryComboBox
        '
        Me.TertiaryComboBox.Name = "TertiaryComboBox"
        Me.TertiaryComboBox.Size = New System.Drawing.Size(120, 21)
        Me.TertiaryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'PrimaryRibbonGroup
        '
        Me.PrimaryRibbonGroup.Controls.Add(Me.LatAnalysisTypeButton)
        Me.PrimaryRibbonGroup.Name = "PrimaryRibbonGroup"
        Me.PrimaryRibbonGroup.Size = New System.Drawing.Size(130, 110)
        '
        'LatAnalysisTypeButton
        '
        Me.LatAnalysisTypeButton.Name = "LatAnalysisTypeButton"
        Me.LatAnalysisTypeButton.Size = New System.Drawing.Size(120, 24)
        Me.LatAnalysisTypeButton.Popup = Me.LatAnalysisTypeMenu
        '
        'SecondRibbonGroup3
        '
        Me.SecondRibbonGroup3.Controls.Add(Me.ShowSlabStripsToggle)
        Me.SecondRibbonGroup3.Controls.Add(Me.StripsMxxToggle)
        Me.SecondRibbonGroup3.Controls.Add(Me.StripsMxxAltToggle)
        Me.SecondRibbonGroup3.Controls.Add(Me.StripsMxxThirdToggle)
        Me.SecondRibbonGroup3.Controls.Add(Me.SecondSplitButton)
        Me.SecondRibbonGroup3.Controls.Add(Me.MainDropDown)
        Me.SecondRibbonGroup3.Name = "SecondRibbonGroup3"
        Me.SecondRibbonGroup3.Size = New System.Drawing.Size(130, 110)
        '
        'ShowSlabStripsToggle
        '
        Me.ShowSlabStripsToggle.Name = "ShowSlabStripsToggle"
        Me.ShowSlabStripsToggle.Size = New System.Drawing.Size(120, 24)
        Me.ShowSlabStripsToggle.Text = "Show Slab Strips"
        '
        'StripsMxxToggle
        '
        Me.StripsMxxToggle.Name = "StripsMxxToggle"
        Me.StripsMxxToggle.Size = New System.Drawing.Size(120, 24)
        Me.StripsMxxToggle.Text = "Strips Mxx"
        '
        'StripsMxxAltToggle
        '
        Me.StripsMxxAltToggle.Name = "StripsMxxAltToggle"
        Me.StripsMxxAltToggle.Size = New System.Drawing.Size(120, 24)
        Me.StripsMxxAltToggle.Text = "Strips Mxx Alt"
        '
        'StripsMxxThirdToggle
        '
        Me.StripsMxxThirdToggle.Name = "StripsMxxThirdToggle"
        Me.StripsMxxThirdToggle.Size = New System.Drawing.Size(120, 24)
        Me.StripsMxxThirdToggle.Text = "Strips Mxx Third"
        '
        'SecondSplitButton
        '
        Me.SecondSplitButton.Name = "SecondSplitButton"
        Me.SecondSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.SecondSplitButton.Text = "Second"
        Me.SecondSplitButton.Popup = Me.SecondPopupMenu2
        '
        'MainDropDown
        '
        Me.MainDropDown.Name = "MainDropDown"
        Me.MainDropDown.Size = New System.Drawing.Size(120, 24)
        Me.MainDropDown.Text = "Main"
        Me.MainDropDown.Popup = Me.ThirdPopupMenu2
        '
        'FirstRibbonGroup2
        '
        Me.FirstRibbonGroup2.Name = "FirstRibbonGroup2"
        Me.FirstRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'ThirdRibbonGroup3
        '
        Me.ThirdRibbonGroup3.Controls.Add(Me.LemEqToggle)
        Me.ThirdRibbonGroup3.Controls.Add(Me.FirstDropDown)
        Me.ThirdRibbonGroup3.Name = "ThirdRibbonGroup3"
        Me.ThirdRibbonGroup3.Size = New System.Drawing.Size(130, 110)
        '
        'LemEqToggle
        '
        Me.LemEqToggle.Name = "LemEqToggle"
        Me.LemEqToggle.Size = New System.Drawing.Size(120, 24)
        Me.LemEqToggle.Text = "Lem Eq"
        '
        'FirstDropDown
        '
        Me.FirstDropDown.Name = "FirstDropDown"
        Me.FirstDropDown.Size = New System.Drawing.Size(120, 24)
        Me.FirstDropDown.Text = "First"
        Me.FirstDropDown.Popup = Me.SecondaryPopupMenu2
        '
        'FourthRibbonGroup3
        '
        Me.FourthRibbonGroup3.Controls.Add(Me.DcpCombo)
        Me.FourthRibbonGroup3.Controls.Add(Me.DcpSplitButton)
        Me.FourthRibbonGroup3.Name = "FourthRibbonGroup3"
        Me.FourthRibbonGroup3.Size = New System.Drawing.Size(130, 110)
        '
        'DcpCombo
        '
        Me.DcpCombo.Name = "DcpCombo"
        Me.DcpCombo.Size = New System.Drawing.Size(120, 21)
        Me.DcpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'DcpSplitButton
        '
        Me.DcpSplitButton.Name = "DcpSplitButton"
        Me.DcpSplitButton.Size = New System.Drawing.Size(120, 24)
        Me.DcpSplitButton.Text = "Dcp"
        Me.DcpSplitButton.Popup = Me.FourthPopupMenu2
        '
        'FifthRibbonGroup3
        '
        Me.FifthRibbonGroup3.Controls.Add(Me.SecondarySplitButton)
        Me.FifthRibbonGroup3.Controls.Add(Me.TertiarySplitButton)
        Me.FifthRibbonGroup3.Name = "FifthRibbonGroup3"
        Me.FifthRibbonGroup3.Size = New System.Drawing.Size(130, 110)
        '
        'SecondarySplitButton
        '
        Me.SecondarySplitButton.Name = "SecondarySplitButton"
        Me.SecondarySplitButton.Size = New System.Drawing.Size(120, 24)
        Me.SecondarySplitButton.Popup = Me.TertiaryPopupMenu
        '
        'TertiarySplitButton
        '
        Me.TertiarySplitButton.Name = "TertiarySplitButton"
        Me.TertiarySplitButton.Size = New System.Drawing.Size(120, 24)
        Me.TertiarySplitButton.Text = "Tertiary"
        Me.TertiarySplitButton.Popup = Me.SenaryPopupMenu
        '
        'MainRibbonGroup2
        '
        Me.MainRibbonGroup2.Controls.Add(Me.WorkshopsButton)
        Me.MainRibbonGroup2.Controls.Add(Me.ImportLoadsRobotButton)
        Me.MainRibbonGroup2.Controls.Add(Me.DingoImportMultButton)
        Me.MainRibbonGroup2.Controls.Add(Me.PilotDbBrowseButton)
        Me.MainRibbonGroup2.Controls.Add(Me.PilotImportMultipleButton)
        Me.MainRibbonGroup2.Controls.Add(Me.PilotFixOldMetricButton)
        Me.MainRibbonGroup2.Controls.Add(Me.MainDropDown2)
        Me.MainRibbonGroup2.Name = "MainRibbonGroup2"
        Me.MainRibbonGroup2.Size = New System.Drawing.Size(130, 110)
        '
        'WorkshopsButton
        '
        Me.WorkshopsButton.Name = "WorkshopsButton"
        Me.WorkshopsButton.Size = New System.Drawing.Size(120, 24)
        Me.WorkshopsButton.Text = "Workshops"
        '
        'ImportLoadsRobotButton
        '
        Me.ImportLoadsRobotButton.Name = "ImportLoadsRobotButton"
        Me.ImportLoadsRobotButton.Size = New System.Drawing.Size(120, 24)
        Me.ImportLoadsRobotButton.Text = "Import Loads Robot"
        '
        'DingoImportMultButton
        '
        Me.DingoImportMultButton.Name = "DingoImportMultButton"
        Me.DingoImportMultButton.Size = New System.Drawing.Size(120, 24)
        Me.DingoImportMultButton.Text = "Dingo Import Mult"
        '
        'PilotDbBrowseButton
        '
        Me.PilotDbBrowseButton.Name = "PilotDbBrowseButton"
        Me.PilotDbBrowseButton.Size = New System.Drawing.Size(120, 24)
        Me.PilotDbBrowseButton.Text = "Pilot Db Browse"
        '
        'PilotImportMultipleButton
        '
        Me.PilotImportMultipleButton.Name = "PilotImportMultipleButton"
        Me.PilotImportMultipleButton.Size = New System.Drawing.Size(120, 24)
        Me.PilotImportMultipleButton.Text = "Pilot Import Multiple"
        '
        'PilotFixOldMetricButton
        '
        Me.PilotFixOldMetricButton.Name = "PilotFixOldMetricButton"
        Me.PilotFixOldMetricButton.Size = New System.Drawing.Size(120, 24)
        Me.PilotFixOldMetricButton.Text = "Pilot Fix Old Metric"
        '
        'MainDropDown2
        '
        Me.MainDropDown2.Name = "MainDropDown2"
        Me.MainDropDown2.Size = New System.Drawing.Size(120, 24)
        Me.MainDropDown2.Text = "Main 2"
        Me.MainDropDown2.Popup = Me.SecondPopupMenu3
        '
        'ContextPopupMenu
        '
        '
        'SecondPopupMenu
        '
        '
        'ThirdPopupMenu
        '
        '
        'FourthPopupMenu
        '
        '
        'FifthPopupMenu
        '
        '
        'PrimaryPopupMenu
        '
        '
        'SecondaryPopupMenu
        '
        Me.SecondaryPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.ResXAxisToggle, Me.ShowGlobalAxesToggle})
        '
        'ResXAxisToggle
        '
        Me.ResXAxisToggle.Name = "ResXAxisToggle"
        Me.ResXAxisToggle.Size = New System.Drawing.Size(170, 24)
        Me.ResXAxisToggle.Text = "Res X Axis"
        Me.ResXAxisToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ShowGlobalAxesToggle
        '
        Me.ShowGlobalAxesToggle.Name = "ShowGlobalAxesToggle"
        Me.ShowGlobalAxesToggle.Size = New System.Drawing.Size(170, 24)
        Me.ShowGlobalAxesToggle.Text = "Show Global Axes"
        Me.ShowGlobalAxesToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CenterPopupMenu
        '
        Me.CenterPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.SettleDefaultToggle, Me.SettleDefaultAltToggle})
        '
        'SettleDefaultToggle
        '
        Me.SettleDefaultToggle.Name = "SettleDefaultToggle"
        Me.SettleDefaultToggle.Size = New System.Drawing.Size(170, 24)
        Me.SettleDefaultToggle.Text = "Settle Default"
        Me.SettleDefaultToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SettleDefaultToggle.Tag = 0
        '
        'SettleDefaultAltToggle
        '
        Me.SettleDefaultAltToggle.Name = "SettleDefaultAltToggle"
        Me.SettleDefaultAltToggle.Size = New System.Drawing.Size(170, 24)
        Me.SettleDefaultAltToggle.Text = "Settle Default Alt"
        Me.SettleDefaultAltToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RightPopupMenu
        '
        Me.RightPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.AdvancedMethodToggle, Me.AdvancedMethodAltToggle})
        '
        'AdvancedMethodToggle
        '
        Me.AdvancedMethodToggle.Name = "AdvancedMethodToggle"
        Me.AdvancedMethodToggle.Size = New System.Drawing.Size(170, 24)
        Me.AdvancedMethodToggle.Text = "Advanced Method"
        Me.AdvancedMethodToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AdvancedMethodToggle.Tag = 0
        '
        'AdvancedMethodAltToggle
        '
        Me.AdvancedMethodAltToggle.Name = "AdvancedMethodAltToggle"
        Me.AdvancedMethodAltToggle.Size = New System.Drawing.Size(170, 24)
        Me.AdvancedMethodAltToggle.Text = "Advanced Method Alt"
        Me.AdvancedMethodAltToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AdvancedMethodAltToggle.Tag = 1
        '
        'DownDragPopupMenu
        '
        Me.DownDragPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.DdragMethodToggle, Me.DdragMethodAltToggle, Me.DdragMethodThirdToggle})
        '
        'DdragMethodToggle
        '
        Me.DdragMethodToggle.Name = "DdragMethodToggle"
        Me.DdragMethodToggle.Size = New System.Drawing.Size(170, 24)
        Me.DdragMethodToggle.Text = "Ddrag Method"
        Me.DdragMethodToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DdragMethodToggle.Tag = 0
        '
        'DdragMethodAltToggle
        '
        Me.DdragMethodAltToggle.Name = "DdragMethodAltToggle"
        Me.DdragMethodAltToggle.Size = New System.Drawing.Size(170, 24)
        Me.DdragMethodAltToggle.Text = "Ddrag Method Alt"
        Me.DdragMethodAltToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DdragMethodAltToggle.Tag = 1
        '
        'DdragMethodThirdToggle
        '
        Me.DdragMethodThirdToggle.Name = "DdragMethodThirdToggle"
        Me.DdragMethodThirdToggle.Size = New System.Drawing.Size(170, 24)
        Me.DdragMethodThirdToggle.Text = "Ddrag Method Third"
        Me.DdragMethodThirdToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DdragMethodThirdToggle.Tag = 2
        '
        'LatAnalysisTypeMenu
        '
        Me.LatAnalysisTypeMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.LatDefinedToggle, Me.LatPushoverToggle, Me.LatDynamicToggle, Me.LatDefinedClickToggle, Me.ScodesGenEur07Button3, Me.ScodesGenEur07SecondButton2, Me.MeshOptionsButton, Me.ConeUpliftButton, Me.CapPileNotVisibleToggle, Me.ResultsRotationToggle})
        '
        'LatDefinedToggle
        '
        Me.LatDefinedToggle.Name = "LatDefinedToggle"
        Me.LatDefinedToggle.Size = New System.Drawing.Size(170, 24)
        Me.LatDefinedToggle.Text = "Lat Defined"
        Me.LatDefinedToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LatPushoverToggle
        '
        Me.LatPushoverToggle.Name = "LatPushoverToggle"
        Me.LatPushoverToggle.Size = New System.Drawing.Size(170, 24)
        Me.LatPushoverToggle.Text = "Lat Pushover"
        Me.LatPushoverToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LatDynamicToggle
        '
        Me.LatDynamicToggle.Name = "LatDynamicToggle"
        Me.LatDynamicToggle.Size = New System.Drawing.Size(170, 24)
        Me.LatDynamicToggle.Text = "Lat Dynamic"
        Me.LatDynamicToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LatDefinedClickToggle
        '
        Me.LatDefinedClickToggle.Name = "LatDefinedClickToggle"
        Me.LatDefinedClickToggle.Size = New System.Drawing.Size(170, 24)
        Me.LatDefinedClickToggle.Text = "Lat Defined Click"
        Me.LatDefinedClickToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenEur07Button3
        '
        Me.ScodesGenEur07Button3.Name = "ScodesGenEur07Button3"
        Me.ScodesGenEur07Button3.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenEur07Button3.Text = "Scodes Gen Eur 073"
        Me.ScodesGenEur07Button3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenEur07SecondButton2
        '
        Me.ScodesGenEur07SecondButton2.Name = "ScodesGenEur07SecondButton2"
        Me.ScodesGenEur07SecondButton2.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenEur07SecondButton2.Text = "Scodes Gen Eur 07 Second 2"
        Me.ScodesGenEur07SecondButton2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MeshOptionsButton
        '
        Me.MeshOptionsButton.Name = "MeshOptionsButton"
        Me.MeshOptionsButton.Size = New System.Drawing.Size(170, 24)
        Me.MeshOptionsButton.Text = "Mesh Options"
        Me.MeshOptionsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConeUpliftButton
        '
        Me.ConeUpliftButton.Name = "ConeUpliftButton"
        Me.ConeUpliftButton.Size = New System.Drawing.Size(170, 24)
        Me.ConeUpliftButton.Text = "Cone Uplift"
        Me.ConeUpliftButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CapPileNotVisibleToggle
        '
        Me.CapPileNotVisibleToggle.Name = "CapPileNotVisibleToggle"
        Me.CapPileNotVisibleToggle.Size = New System.Drawing.Size(170, 24)
        Me.CapPileNotVisibleToggle.Text = "Cap Pile Not Visible"
        Me.CapPileNotVisibleToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ResultsRotationToggle
        '
        Me.ResultsRotationToggle.Name = "ResultsRotationToggle"
        Me.ResultsRotationToggle.Size = New System.Drawing.Size(170, 24)
        Me.ResultsRotationToggle.Text = "Results Rotation"
        Me.ResultsRotationToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondPopupMenu2
        '
        Me.SecondPopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.FirstSeparator4, Me.FootViewTopRebarsToggle, Me.BottomRebarsToggle, Me.ShowReinforcementNamesToggle, Me.DrawShowLoadsToggle, Me.SecondSeparator4, Me.OptimizeReinforcementButton, Me.ThirdSeparator2, Me.ShowPunchingSurfacesToggle})
        '
        'FirstSeparator4
        '
        Me.FirstSeparator4.Name = "FirstSeparator4"
        Me.FirstSeparator4.Size = New System.Drawing.Size(170, 5)
        '
        'FootViewTopRebarsToggle
        '
        Me.FootViewTopRebarsToggle.Name = "FootViewTopRebarsToggle"
        Me.FootViewTopRebarsToggle.Size = New System.Drawing.Size(170, 24)
        Me.FootViewTopRebarsToggle.Text = "Foot View Top Rebars"
        Me.FootViewTopRebarsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BottomRebarsToggle
        '
        Me.BottomRebarsToggle.Name = "BottomRebarsToggle"
        Me.BottomRebarsToggle.Size = New System.Drawing.Size(170, 24)
        Me.BottomRebarsToggle.Text = "Bottom Rebars"
        Me.BottomRebarsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ShowReinforcementNamesToggle
        '
        Me.ShowReinforcementNamesToggle.Name = "ShowReinforcementNamesToggle"
        Me.ShowReinforcementNamesToggle.Size = New System.Drawing.Size(170, 24)
        Me.ShowReinforcementNamesToggle.Text = "Show Reinforcement Names"
        Me.ShowReinforcementNamesToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DrawShowLoadsToggle
        '
        Me.DrawShowLoadsToggle.Name = "DrawShowLoadsToggle"
        Me.DrawShowLoadsToggle.Size = New System.Drawing.Size(170, 24)
        Me.DrawShowLoadsToggle.Text = "Draw Show Loads"
        Me.DrawShowLoadsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondSeparator4
        '
        Me.SecondSeparator4.Name = "SecondSeparator4"
        Me.SecondSeparator4.Size = New System.Drawing.Size(170, 5)
        '
        'OptimizeReinforcementButton
        '
        Me.OptimizeReinforcementButton.Name = "OptimizeReinforcementButton"
        Me.OptimizeReinforcementButton.Size = New System.Drawing.Size(170, 24)
        Me.OptimizeReinforcementButton.Text = "Optimize Reinforcement"
        Me.OptimizeReinforcementButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThirdSeparator2
        '
        Me.ThirdSeparator2.Name = "ThirdSeparator2"
        Me.ThirdSeparator2.Size = New System.Drawing.Size(170, 5)
        '
        'ShowPunchingSurfacesToggle
        '
        Me.ShowPunchingSurfacesToggle.Name = "ShowPunchingSurfacesToggle"
        Me.ShowPunchingSurfacesToggle.Size = New System.Drawing.Size(170, 24)
        Me.ShowPunchingSurfacesToggle.Text = "Show Punching Surfaces"
        Me.ShowPunchingSurfacesToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThirdPopupMenu2
        '
        Me.ThirdPopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.TexasConeTxdotToggle, Me.TexasConeTxdotAltToggle, Me.FourthSeparator2, Me.ForceHardShaleToggle, Me.FifthSeparator, Me.TexasConeTxdotThirdToggle, Me.RockQuToggle})
        '
        'TexasConeTxdotToggle
        '
        Me.TexasConeTxdotToggle.Name = "TexasConeTxdotToggle"
        Me.TexasConeTxdotToggle.Size = New System.Drawing.Size(170, 24)
        Me.TexasConeTxdotToggle.Text = "Texas Cone Txdot"
        Me.TexasConeTxdotToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TexasConeTxdotAltToggle
        '
        Me.TexasConeTxdotAltToggle.Name = "TexasConeTxdotAltToggle"
        Me.TexasConeTxdotAltToggle.Size = New System.Drawing.Size(170, 24)
        Me.TexasConeTxdotAltToggle.Text = "Texas Cone Txdot Alt"
        Me.TexasConeTxdotAltToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FourthSeparator2
        '
        Me.FourthSeparator2.Name = "FourthSeparator2"
        Me.FourthSeparator2.Size = New System.Drawing.Size(170, 5)
        '
        'ForceHardShaleToggle
        '
        Me.ForceHardShaleToggle.Name = "ForceHardShaleToggle"
        Me.ForceHardShaleToggle.Size = New System.Drawing.Size(170, 24)
        Me.ForceHardShaleToggle.Text = "Force Hard Shale"
        Me.ForceHardShaleToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FifthSeparator
        '
        Me.FifthSeparator.Name = "FifthSeparator"
        Me.FifthSeparator.Size = New System.Drawing.Size(170, 5)
        '
        'TexasConeTxdotThirdToggle
        '
        Me.TexasConeTxdotThirdToggle.Name = "TexasConeTxdotThirdToggle"
        Me.TexasConeTxdotThirdToggle.Size = New System.Drawing.Size(170, 24)
        Me.TexasConeTxdotThirdToggle.Text = "Texas Cone Txdot Third"
        Me.TexasConeTxdotThirdToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RockQuToggle
        '
        Me.RockQuToggle.Name = "RockQuToggle"
        Me.RockQuToggle.Size = New System.Drawing.Size(170, 24)
        Me.RockQuToggle.Text = "Rock Qu"
        Me.RockQuToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FourthPopupMenu2
        '
        Me.FourthPopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.SixthSeparator, Me.WaveOptionsButton, Me.WaveFloodingToggle, Me.SeventhSeparator, Me.FloodAnalysisSettingsButton, Me.FlowFloodingToggle, Me.ResultsWavePressuresToggle, Me.ResultsFlowPressuresToggle, Me.ThirdSplitButton})
        '
        'SixthSeparator
        '
        Me.SixthSeparator.Name = "SixthSeparator"
        Me.SixthSeparator.Size = New System.Drawing.Size(170, 5)
        '
        'WaveOptionsButton
        '
        Me.WaveOptionsButton.Name = "WaveOptionsButton"
        Me.WaveOptionsButton.Size = New System.Drawing.Size(170, 24)
        Me.WaveOptionsButton.Text = "Wave Options"
        Me.WaveOptionsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WaveFloodingToggle
        '
        Me.WaveFloodingToggle.Name = "WaveFloodingToggle"
        Me.WaveFloodingToggle.Size = New System.Drawing.Size(170, 24)
        Me.WaveFloodingToggle.Text = "Wave Flooding"
        Me.WaveFloodingToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SeventhSeparator
        '
        Me.SeventhSeparator.Name = "SeventhSeparator"
        Me.SeventhSeparator.Size = New System.Drawing.Size(170, 5)
        '
        'FloodAnalysisSettingsButton
        '
        Me.FloodAnalysisSettingsButton.Name = "FloodAnalysisSettingsButton"
        Me.FloodAnalysisSettingsButton.Size = New System.Drawing.Size(170, 24)
        Me.FloodAnalysisSettingsButton.Text = "Flood Analysis Settings"
        Me.FloodAnalysisSettingsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FlowFloodingToggle
        '
        Me.FlowFloodingToggle.Name = "FlowFloodingToggle"
        Me.FlowFloodingToggle.Size = New System.Drawing.Size(170, 24)
        Me.FlowFloodingToggle.Text = "Flow Flooding"
        Me.FlowFloodingToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ResultsWavePressuresToggle
        '
        Me.ResultsWavePressuresToggle.Name = "ResultsWavePressuresToggle"
        Me.ResultsWavePressuresToggle.Size = New System.Drawing.Size(170, 24)
        Me.ResultsWavePressuresToggle.Text = "Results Wave Pressures"
        Me.ResultsWavePressuresToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ResultsFlowPressuresToggle
        '
        Me.ResultsFlowPressuresToggle.Name = "ResultsFlowPressuresToggle"
        Me.ResultsFlowPressuresToggle.Size = New System.Drawing.Size(170, 24)
        Me.ResultsFlowPressuresToggle.Text = "Results Flow Pressures"
        Me.ResultsFlowPressuresToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThirdSplitButton
        '
        Me.ThirdSplitButton.Name = "ThirdSplitButton"
        Me.ThirdSplitButton.Size = New System.Drawing.Size(170, 24)
        Me.ThirdSplitButton.Text = "Third"
        Me.ThirdSplitButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ThirdSplitButton.Popup = Me.PrimaryPopupMenu2
        '
        'PrimaryPopupMenu2
        '
        Me.PrimaryPopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.TimberCmiToggle})
        '
        'TimberCmiToggle
        '
        Me.TimberCmiToggle.Name = "TimberCmiToggle"
        Me.TimberCmiToggle.Size = New System.Drawing.Size(170, 24)
        Me.TimberCmiToggle.Text = "Timber Cmi"
        Me.TimberCmiToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondaryPopupMenu2
        '
        Me.SecondaryPopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.FirstSeparator5, Me.SurchargeToggle, Me.ScodesGenButton, Me.ScodesGenAltButton, Me.PunchingTensionOnlyToggle, Me.TorqueKtMaxCapToggle, Me.SecondSeparator5, Me.DepthOptionCheck, Me.PileResLocalReactToggle, Me.NoTcpLimitToggle, Me.ScodesGenThirdButton, Me.ScodesGenFourthButton, Me.AxialCheckToggle, Me.MomentXXComboBox, Me.MomentYYComboBox, Me.TorqueMethodAdvancedToggle})
        '
        'FirstSeparator5
        '
        Me.FirstSeparator5.Name = "FirstSeparator5"
        Me.FirstSeparator5.Size = New System.Drawing.Size(170, 5)
        '
        'SurchargeToggle
        '
        Me.SurchargeToggle.Name = "SurchargeToggle"
        Me.SurchargeToggle.Size = New System.Drawing.Size(170, 24)
        Me.SurchargeToggle.Text = "Surcharge"
        Me.SurchargeToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenButton
        '
        Me.ScodesGenButton.Name = "ScodesGenButton"
        Me.ScodesGenButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenButton.Text = "Scodes Gen"
        Me.ScodesGenButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenAltButton
        '
        Me.ScodesGenAltButton.Name = "ScodesGenAltButton"
        Me.ScodesGenAltButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenAltButton.Text = "Scodes Gen Alt"
        Me.ScodesGenAltButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PunchingTensionOnlyToggle
        '
        Me.PunchingTensionOnlyToggle.Name = "PunchingTensionOnlyToggle"
        Me.PunchingTensionOnlyToggle.Size = New System.Drawing.Size(170, 24)
        Me.PunchingTensionOnlyToggle.Text = "Punching Tension Only"
        Me.PunchingTensionOnlyToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TorqueKtMaxCapToggle
        '
        Me.TorqueKtMaxCapToggle.Name = "TorqueKtMaxCapToggle"
        Me.TorqueKtMaxCapToggle.Size = New System.Drawing.Size(170, 24)
        Me.TorqueKtMaxCapToggle.Text = "Torque Kt Max Cap"
        Me.TorqueKtMaxCapToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondSeparator5
        '
        Me.SecondSeparator5.Name = "SecondSeparator5"
        Me.SecondSeparator5.Size = New System.Drawing.Size(170, 5)
        '
        'DepthOptionCheck
        '
        Me.DepthOptionCheck.Name = "DepthOptionCheck"
        Me.DepthOptionCheck.Size = New System.Drawing.Size(170, 20)
        Me.DepthOptionCheck.Text = "Depth Option"
        '
        'PileResLocalReactToggle
        '
        Me.PileResLocalReactToggle.Name = "PileResLocalReactToggle"
        Me.PileResLocalReactToggle.Size = New System.Drawing.Size(170, 24)
        Me.PileResLocalReactToggle.Text = "Pile Res Local React"
        Me.PileResLocalReactToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoTcpLimitToggle
        '
        Me.NoTcpLimitToggle.Name = "NoTcpLimitToggle"
        Me.NoTcpLimitToggle.Size = New System.Drawing.Size(170, 24)
        Me.NoTcpLimitToggle.Text = "No Tcp Limit"
        Me.NoTcpLimitToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenThirdButton
        '
        Me.ScodesGenThirdButton.Name = "ScodesGenThirdButton"
        Me.ScodesGenThirdButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenThirdButton.Text = "Scodes Gen Third"
        Me.ScodesGenThirdButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenFourthButton
        '
        Me.ScodesGenFourthButton.Name = "ScodesGenFourthButton"
        Me.ScodesGenFourthButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenFourthButton.Text = "Scodes Gen Fourth"
        Me.ScodesGenFourthButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AxialCheckToggle
        '
        Me.AxialCheckToggle.Name = "AxialCheckToggle"
        Me.AxialCheckToggle.Size = New System.Drawing.Size(170, 24)
        Me.AxialCheckToggle.Text = "Axial"
        Me.AxialCheckToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MomentXXComboBox
        '
        Me.MomentXXComboBox.Name = "MomentXXComboBox"
        Me.MomentXXComboBox.Size = New System.Drawing.Size(170, 21)
        Me.MomentXXComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MomentXXComboBox.Items.AddRange(New Object() {"Moment XX 1", "Moment XX 2", "Moment XX 3"})
        '
        'MomentYYComboBox
        '
        Me.MomentYYComboBox.Name = "MomentYYComboBox"
        Me.MomentYYComboBox.Size = New System.Drawing.Size(170, 21)
        Me.MomentYYComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MomentYYComboBox.Items.AddRange(New Object() {"Moment YY 1", "Moment YY 2", "Moment YY 3"})
        '
        'TorqueMethodAdvancedToggle
        '
        Me.TorqueMethodAdvancedToggle.Name = "TorqueMethodAdvancedToggle"
        Me.TorqueMethodAdvancedToggle.Size = New System.Drawing.Size(170, 24)
        Me.TorqueMethodAdvancedToggle.Text = "Torque Method Advanced"
        Me.TorqueMethodAdvancedToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TertiaryPopupMenu
        '
        Me.TertiaryPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.DcpIgnoreToggle, Me.DcpIgnoreSecondToggle, Me.ScodesGenFifthButton, Me.ScodesGenSixthButton, Me.ImportLoadsSplitButton})
        '
        'DcpIgnoreToggle
        '
        Me.DcpIgnoreToggle.Name = "DcpIgnoreToggle"
        Me.DcpIgnoreToggle.Size = New System.Drawing.Size(170, 24)
        Me.DcpIgnoreToggle.Text = "Dcp Ignore"
        Me.DcpIgnoreToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DcpIgnoreToggle.Tag = 0
        '
        'DcpIgnoreSecondToggle
        '
        Me.DcpIgnoreSecondToggle.Name = "DcpIgnoreSecondToggle"
        Me.DcpIgnoreSecondToggle.Size = New System.Drawing.Size(170, 24)
        Me.DcpIgnoreSecondToggle.Text = "Dcp Ignore Second"
        Me.DcpIgnoreSecondToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DcpIgnoreSecondToggle.Tag = 1
        '
        'ScodesGenFifthButton
        '
        Me.ScodesGenFifthButton.Name = "ScodesGenFifthButton"
        Me.ScodesGenFifthButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenFifthButton.Text = "Scodes Gen Fifth"
        Me.ScodesGenFifthButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScodesGenSixthButton
        '
        Me.ScodesGenSixthButton.Name = "ScodesGenSixthButton"
        Me.ScodesGenSixthButton.Size = New System.Drawing.Size(170, 24)
        Me.ScodesGenSixthButton.Text = "Scodes Gen Sixth"
        Me.ScodesGenSixthButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportLoadsSplitButton
        '
        Me.ImportLoadsSplitButton.Name = "ImportLoadsSplitButton"
        Me.ImportLoadsSplitButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportLoadsSplitButton.Text = "Import Loads"
        Me.ImportLoadsSplitButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ImportLoadsSplitButton.Popup = Me.QuaternaryPopupMenu
        '
        'QuaternaryPopupMenu
        '
        Me.QuaternaryPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.ImportLoadsSapButton, Me.ImportSap2000TabButton, Me.AddLoadImporterButton, Me.SoilTypesSplitButton})
        '
        'ImportLoadsSapButton
        '
        Me.ImportLoadsSapButton.Name = "ImportLoadsSapButton"
        Me.ImportLoadsSapButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportLoadsSapButton.Text = "Import Loads Sap"
        Me.ImportLoadsSapButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportSap2000TabButton
        '
        Me.ImportSap2000TabButton.Name = "ImportSap2000TabButton"
        Me.ImportSap2000TabButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportSap2000TabButton.Text = "Import Sap 2000"
        Me.ImportSap2000TabButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddLoadImporterButton
        '
        Me.AddLoadImporterButton.Name = "AddLoadImporterButton"
        Me.AddLoadImporterButton.Size = New System.Drawing.Size(170, 24)
        Me.AddLoadImporterButton.Text = "Add Load Importer"
        Me.AddLoadImporterButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SoilTypesSplitButton
        '
        Me.SoilTypesSplitButton.Name = "SoilTypesSplitButton"
        Me.SoilTypesSplitButton.Size = New System.Drawing.Size(170, 24)
        Me.SoilTypesSplitButton.Text = "Soil Types"
        Me.SoilTypesSplitButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SoilTypesSplitButton.Popup = Me.QuinaryPopupMenu
        '
        'QuinaryPopupMenu
        '
        Me.QuinaryPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.SuProfileListsButton, Me.SecondDropDown, Me.ImportDingoButton, Me.ImportLoadsEtabsButton, Me.ImportEtabsTabButton})
        '
        'SuProfileListsButton
        '
        Me.SuProfileListsButton.Name = "SuProfileListsButton"
        Me.SuProfileListsButton.Size = New System.Drawing.Size(170, 24)
        Me.SuProfileListsButton.Text = "Su Profile Lists"
        Me.SuProfileListsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondDropDown
        '
        Me.SecondDropDown.Name = "SecondDropDown"
        Me.SecondDropDown.Size = New System.Drawing.Size(170, 24)
        Me.SecondDropDown.Text = "Second"
        Me.SecondDropDown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportDingoButton
        '
        Me.ImportDingoButton.Name = "ImportDingoButton"
        Me.ImportDingoButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportDingoButton.Text = "Import Dingo"
        Me.ImportDingoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportLoadsEtabsButton
        '
        Me.ImportLoadsEtabsButton.Name = "ImportLoadsEtabsButton"
        Me.ImportLoadsEtabsButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportLoadsEtabsButton.Text = "Import Loads Etabs"
        Me.ImportLoadsEtabsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportEtabsTabButton
        '
        Me.ImportEtabsTabButton.Name = "ImportEtabsTabButton"
        Me.ImportEtabsTabButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportEtabsTabButton.Text = "Import Etabs"
        Me.ImportEtabsTabButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SenaryPopupMenu
        '
        Me.SenaryPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.ThirdSeparator3, Me.CalibrateButton, Me.DistrurbFactors2SplitButton})
        '
        'ThirdSeparator3
        '
        Me.ThirdSeparator3.Name = "ThirdSeparator3"
        Me.ThirdSeparator3.Size = New System.Drawing.Size(170, 5)
        '
        'CalibrateButton
        '
        Me.CalibrateButton.Name = "CalibrateButton"
        Me.CalibrateButton.Size = New System.Drawing.Size(170, 24)
        Me.CalibrateButton.Text = "Calibrate"
        Me.CalibrateButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DistrurbFactors2SplitButton
        '
        Me.DistrurbFactors2SplitButton.Name = "DistrurbFactors2SplitButton"
        Me.DistrurbFactors2SplitButton.Size = New System.Drawing.Size(170, 24)
        Me.DistrurbFactors2SplitButton.Text = "Distrurb Factors 2"
        Me.DistrurbFactors2SplitButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DistrurbFactors2SplitButton.Popup = Me.MainPopupMenu
        '
        'SectionPopupMenu
        '
        '
        'ListContextMenu
        '
        '
        'TreeContextMenu
        '
        '
        'ToolbarContextMenu
        '
        '
        'RibbonContextMenu
        '
        '
        'GridContextMenu
        '
        '
        'PilePopupMenu
        '
        '
        'BoringPopupMenu
        '
        '
        'SoilPopupMenu
        '
        '
        'ToolbarPopupMenu
        '
        '
        'MainPopupMenu
        '
        Me.MainPopupMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.FirstSeparator6, Me.DisturbanceToggle, Me.DisturbanceFactorsButton, Me.SecondSeparator6, Me.TipBearingFactorsToggle, Me.TipResponseFactorsButton, Me.ImportDingoExcelButton, Me.ExportDeepFndJsonButton, Me.ImportMultipleDingoButton, Me.ImportMultipleDeepFndButton, Me.FlattenJsonFilesButton, Me.ImportFhwaDbButton, Me.FitBestBoringButton, Me.BatchImportFhwaButton, Me.ThirdSeparator4, Me.FourthSeparator3, Me.JsonOnlyCptToggle, Me.FifthSeparator2, Me.JsonOnlyCptSptToggle, Me.AiChatSplitButton, Me.TexasConeFrictionToggle, Me.SixthSeparator2, Me.StandardCanButton})
        '
        'FirstSeparator6
        '
        Me.FirstSeparator6.Name = "FirstSeparator6"
        Me.FirstSeparator6.Size = New System.Drawing.Size(170, 5)
        '
        'DisturbanceToggle
        '
        Me.DisturbanceToggle.Name = "DisturbanceToggle"
        Me.DisturbanceToggle.Size = New System.Drawing.Size(170, 24)
        Me.DisturbanceToggle.Text = "Disturbance"
        Me.DisturbanceToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DisturbanceFactorsButton
        '
        Me.DisturbanceFactorsButton.Name = "DisturbanceFactorsButton"
        Me.DisturbanceFactorsButton.Size = New System.Drawing.Size(170, 24)
        Me.DisturbanceFactorsButton.Text = "Disturbance Factors"
        Me.DisturbanceFactorsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondSeparator6
        '
        Me.SecondSeparator6.Name = "SecondSeparator6"
        Me.SecondSeparator6.Size = New System.Drawing.Size(170, 5)
        '
        'TipBearingFactorsToggle
        '
        Me.TipBearingFactorsToggle.Name = "TipBearingFactorsToggle"
        Me.TipBearingFactorsToggle.Size = New System.Drawing.Size(170, 24)
        Me.TipBearingFactorsToggle.Text = "Tip Bearing Factors"
        Me.TipBearingFactorsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TipResponseFactorsButton
        '
        Me.TipResponseFactorsButton.Name = "TipResponseFactorsButton"
        Me.TipResponseFactorsButton.Size = New System.Drawing.Size(170, 24)
        Me.TipResponseFactorsButton.Text = "Tip Response Factors"
        Me.TipResponseFactorsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportDingoExcelButton
        '
        Me.ImportDingoExcelButton.Name = "ImportDingoExcelButton"
        Me.ImportDingoExcelButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportDingoExcelButton.Text = "Import Dingo Excel"
        Me.ImportDingoExcelButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ExportDeepFndJsonButton
        '
        Me.ExportDeepFndJsonButton.Name = "ExportDeepFndJsonButton"
        Me.ExportDeepFndJsonButton.Size = New System.Drawing.Size(170, 24)
        Me.ExportDeepFndJsonButton.Text = "Export Deep Fnd Json"
        Me.ExportDeepFndJsonButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportMultipleDingoButton
        '
        Me.ImportMultipleDingoButton.Name = "ImportMultipleDingoButton"
        Me.ImportMultipleDingoButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportMultipleDingoButton.Text = "Import Multiple Dingo"
        Me.ImportMultipleDingoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportMultipleDeepFndButton
        '
        Me.ImportMultipleDeepFndButton.Name = "ImportMultipleDeepFndButton"
        Me.ImportMultipleDeepFndButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportMultipleDeepFndButton.Text = "Import Multiple Deep Fnd"
        Me.ImportMultipleDeepFndButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FlattenJsonFilesButton
        '
        Me.FlattenJsonFilesButton.Name = "FlattenJsonFilesButton"
        Me.FlattenJsonFilesButton.Size = New System.Drawing.Size(170, 24)
        Me.FlattenJsonFilesButton.Text = "Flatten Json Files"
        Me.FlattenJsonFilesButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportFhwaDbButton
        '
        Me.ImportFhwaDbButton.Name = "ImportFhwaDbButton"
        Me.ImportFhwaDbButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportFhwaDbButton.Text = "Import Fhwa Db"
        Me.ImportFhwaDbButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FitBestBoringButton
        '
        Me.FitBestBoringButton.Name = "FitBestBoringButton"
        Me.FitBestBoringButton.Size = New System.Drawing.Size(170, 24)
        Me.FitBestBoringButton.Text = "Fit Best Boring"
        Me.FitBestBoringButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BatchImportFhwaButton
        '
        Me.BatchImportFhwaButton.Name = "BatchImportFhwaButton"
        Me.BatchImportFhwaButton.Size = New System.Drawing.Size(170, 24)
        Me.BatchImportFhwaButton.Text = "Batch Import Fhwa"
        Me.BatchImportFhwaButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ThirdSeparator4
        '
        Me.ThirdSeparator4.Name = "ThirdSeparator4"
        Me.ThirdSeparator4.Size = New System.Drawing.Size(170, 5)
        '
        'FourthSeparator3
        '
        Me.FourthSeparator3.Name = "FourthSeparator3"
        Me.FourthSeparator3.Size = New System.Drawing.Size(170, 5)
        '
        'JsonOnlyCptToggle
        '
        Me.JsonOnlyCptToggle.Name = "JsonOnlyCptToggle"
        Me.JsonOnlyCptToggle.Size = New System.Drawing.Size(170, 24)
        Me.JsonOnlyCptToggle.Text = "Json Only Cpt"
        Me.JsonOnlyCptToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FifthSeparator2
        '
        Me.FifthSeparator2.Name = "FifthSeparator2"
        Me.FifthSeparator2.Size = New System.Drawing.Size(170, 5)
        '
        'JsonOnlyCptSptToggle
        '
        Me.JsonOnlyCptSptToggle.Name = "JsonOnlyCptSptToggle"
        Me.JsonOnlyCptSptToggle.Size = New System.Drawing.Size(170, 24)
        Me.JsonOnlyCptSptToggle.Text = "Json Only Cpt Spt"
        Me.JsonOnlyCptSptToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AiChatSplitButton
        '
        Me.AiChatSplitButton.Name = "AiChatSplitButton"
        Me.AiChatSplitButton.Size = New System.Drawing.Size(170, 24)
        Me.AiChatSplitButton.Text = "Ai Chat"
        Me.AiChatSplitButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TexasConeFrictionToggle
        '
        Me.TexasConeFrictionToggle.Name = "TexasConeFrictionToggle"
        Me.TexasConeFrictionToggle.Size = New System.Drawing.Size(170, 24)
        Me.TexasConeFrictionToggle.Text = "Texas Cone Friction"
        Me.TexasConeFrictionToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SixthSeparator2
        '
        Me.SixthSeparator2.Name = "SixthSeparator2"
        Me.SixthSeparator2.Size = New System.Drawing.Size(170, 5)
        '
        'StandardCanButton
        '
        Me.StandardCanButton.Name = "StandardCanButton"
        Me.StandardCanButton.Size = New System.Drawing.Size(170, 24)
        Me.StandardCanButton.Text = "Standard Can"
        Me.StandardCanButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SecondPopupMenu3
        '
        Me.SecondPopupMenu3.Items.AddRange(New System.Windows.Forms.Control() {Me.EstTipPropToggle, Me.IgnoreSamplePointsToggle, Me.ImportSoilsButton, Me.PilePluggingButton})
        '
        'EstTipPropToggle
        '
        Me.EstTipPropToggle.Name = "EstTipPropToggle"
        Me.EstTipPropToggle.Size = New System.Drawing.Size(170, 24)
        Me.EstTipPropToggle.Text = "Est Tip Prop"
        Me.EstTipPropToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IgnoreSamplePointsToggle
        '
        Me.IgnoreSamplePointsToggle.Name = "IgnoreSamplePointsToggle"
        Me.IgnoreSamplePointsToggle.Size = New System.Drawing.Size(170, 24)
        Me.IgnoreSamplePointsToggle.Text = "Ignore Sample Points"
        Me.IgnoreSamplePointsToggle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportSoilsButton
        '
        Me.ImportSoilsButton.Name = "ImportSoilsButton"
        Me.ImportSoilsButton.Size = New System.Drawing.Size(170, 24)
        Me.ImportSoilsButton.Text = "Import Soils"
        Me.ImportSoilsButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PilePluggingButton
        '
        Me.PilePluggingButton.Name = "PilePluggingButton"
        Me.PilePluggingButton.Size = New System.Drawing.Size(170, 24)
        Me.PilePluggingButton.Text = "Pile Plugging"
        Me.PilePluggingButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SaveProjectDialog
        '
        Me.SaveProjectDialog.AddExtension = True
        '
        'FRM_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1200, 700)
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.MainRibbon)
        Me.Name = "FRM_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.SecondPopupMenu3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolbarPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SoilPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BoringPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PilePopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolbarContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SectionPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SenaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QuinaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QuaternaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TertiaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondaryPopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrimaryPopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FourthPopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThirdPopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondPopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LatAnalysisTypeMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DownDragPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CenterPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrimaryPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FifthPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FourthPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThirdPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextPopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainRibbonGroup2.ResumeLayout(False)
        Me.FifthRibbonGroup3.ResumeLayout(False)
        Me.FourthRibbonGroup3.ResumeLayout(False)
        Me.ThirdRibbonGroup3.ResumeLayout(False)
        Me.FirstRibbonGroup2.ResumeLayout(False)
        Me.SecondRibbonGroup3.ResumeLayout(False)
        Me.PrimaryRibbonGroup.ResumeLayout(False)
        Me.SupportRibbonGroup.ResumeLayout(False)
        Me.VideoRibbonGroup.ResumeLayout(False)
        Me.ConsolidationRibbonGroup.ResumeLayout(False)
        Me.FemRibbonGroup.ResumeLayout(False)
        Me.DdragRibbonGroup.ResumeLayout(False)
        Me.RightRibbonGroup.ResumeLayout(False)
        Me.CenterRibbonGroup.ResumeLayout(False)
        Me.ResultsRibbonGroup2.ResumeLayout(False)
        Me.BridgeRibbonGroup.ResumeLayout(False)
        Me.ActionRibbonGroup.ResumeLayout(False)
        Me.PileRibbonGroup2.ResumeLayout(False)
        Me.AnalysisRibbonGroup2.ResumeLayout(False)
        Me.ViewRibbonGroup.ResumeLayout(False)
        Me.DrawRibbonGroup.ResumeLayout(False)
        Me.CapRibbonGroup.ResumeLayout(False)
        Me.PlanRibbonGroup.ResumeLayout(False)
        Me.ResultRibbonGroup.ResumeLayout(False)
        Me.EditRibbonGroup.ResumeLayout(False)
        Me.AnalysisRibbonGroup.ResumeLayout(False)
        Me.PileRibbonGroup.ResumeLayout(False)
        Me.CptRibbonGroup2.ResumeLayout(False)
        Me.NoCyclesRibbonGroup.ResumeLayout(False)
        Me.FixityRibbonGroup.ResumeLayout(False)
        Me.AxialRibbonGroup.ResumeLayout(False)
        Me.LateralRibbonGroup.ResumeLayout(False)
        Me.MultRibbonGroup.ResumeLayout(False)
        Me.PyRibbonGroup.ResumeLayout(False)
        Me.SettlementGroup.ResumeLayout(False)
        Me.EditPileRibbonGroup.ResumeLayout(False)
        Me.ShaftDisturbRibbonGroup.ResumeLayout(False)
        Me.DfrpRibbonGroup.ResumeLayout(False)
        Me.CreductionsGroup.ResumeLayout(False)
        Me.SettingsRibbonGroup2.ResumeLayout(False)
        Me.ResultsRibbonGroup.ResumeLayout(False)
        Me.WizardRibbonGroup.ResumeLayout(False)
        Me.LoadTestGroup.ResumeLayout(False)
        Me.EighthRibbonGroup.ResumeLayout(False)
        Me.SeventhRibbonGroup2.ResumeLayout(False)
        Me.SixthRibbonGroup2.ResumeLayout(False)
        Me.FifthRibbonGroup2.ResumeLayout(False)
        Me.FourthRibbonGroup2.ResumeLayout(False)
        Me.ThirdRibbonGroup2.ResumeLayout(False)
        Me.SecondRibbonGroup2.ResumeLayout(False)
        Me.MainRibbonGroup.ResumeLayout(False)
        Me.RibbonGroup7.ResumeLayout(False)
        Me.RibbonGroup6.ResumeLayout(False)
        Me.RibbonGroup5.ResumeLayout(False)
        Me.RibbonGroup4.ResumeLayout(False)
        Me.RibbonGroup3.ResumeLayout(False)
        Me.RibbonGroup2.ResumeLayout(False)
        Me.RibbonGroup1.ResumeLayout(False)
        Me.SeventhRibbonGroup.ResumeLayout(False)
        Me.SixthRibbonGroup.ResumeLayout(False)
        Me.FifthRibbonGroup.ResumeLayout(False)
        Me.FourthRibbonGroup.ResumeLayout(False)
        Me.FsGeoGroup.ResumeLayout(False)
        Me.SecondRibbonGroup.ResumeLayout(False)
        Me.FirstRibbonGroup.ResumeLayout(False)
        Me.WaterRibbonGroup.ResumeLayout(False)
        Me.CustomLayersRibbonGroup.ResumeLayout(False)
        Me.ThirdRibbonGroup.ResumeLayout(False)
        Me.HelicalRibbonGroup.ResumeLayout(False)
        Me.CptRibbonGroup.ResumeLayout(False)
        Me.SettingsRibbonGroup.ResumeLayout(False)
        Me.UnitsRibbonGroup.ResumeLayout(False)
        Me.LanguageRibbonGroup.ResumeLayout(False)
        Me.ProjectRibbonGroup.ResumeLayout(False)
        Me.HomeRibbonGroup.ResumeLayout(False)
        Me.MainRibbonTabPage.ResumeLayout(False)
        Me.MainRibbonTab4.ResumeLayout(False)
        Me.MainRibbonTab3.ResumeLayout(False)
        Me.MainRibbonTab2.ResumeLayout(False)
        Me.MainRibbonTab.ResumeLayout(False)
        Me.RibbonTabPage.ResumeLayout(False)
        Me.RibbonTab2.ResumeLayout(False)
        Me.RibbonTab1.ResumeLayout(False)
        Me.ThirdRibbonTab2.ResumeLayout(False)
        Me.SecondRibbonTab2.ResumeLayout(False)
        Me.HelicalTab.ResumeLayout(False)
        Me.ThirdRibbonTab.ResumeLayout(False)
        Me.SecondRibbonTab.ResumeLayout(False)
        Me.HomeRibbonTab.ResumeLayout(False)
        Me.MainRibbon.ResumeLayout(False)
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
