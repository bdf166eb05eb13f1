Partial Class FRM_Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrimaryPopupMenu2 As Elegant.Ui.PopupMenu

    Friend WithEvents TimberCmiToggle As Elegant.Ui.ToggleButton
    Friend WithEvents FirstRibbonGroup2 As Elegant.Ui.RibbonGroup
    Friend WithEvents LemEqToggle As Elegant.Ui.ToggleButton
    Friend WithEvents FirstDropDown As Elegant.Ui.DropDown
    Friend WithEvents SecondaryPopupMenu2 As Elegant.Ui.PopupMenu
    Friend WithEvents FirstSeparator5 As Elegant.Ui.Separator
    Friend WithEvents SurchargeToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ScodesGenButton As Elegant.Ui.Button
    Friend WithEvents ScodesGenAltButton As Elegant.Ui.Button
    Friend WithEvents PunchingTensionOnlyToggle As Elegant.Ui.ToggleButton
    Friend WithEvents TorqueKtMaxCapToggle As Elegant.Ui.ToggleButton
    Friend WithEvents SecondSeparator5 As Elegant.Ui.Separator
    Private WithEvents DepthOptionCheck As Elegant.Ui.CheckBox
    Friend WithEvents PileResLocalReactToggle As Elegant.Ui.ToggleButton
    Friend WithEvents NoTcpLimitToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ScodesGenThirdButton As Elegant.Ui.Button
    Friend WithEvents ScodesGenFourthButton As Elegant.Ui.Button
    Friend WithEvents AxialCheckToggle As Elegant.Ui.ToggleButton
    Private WithEvents MomentXXComboBox As Elegant.Ui.ComboBox
    Private WithEvents MomentYYComboBox As Elegant.Ui.ComboBox
    Friend WithEvents TorqueMethodAdvancedToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ThirdRibbonGroup3 As Elegant.Ui.RibbonGroup
    Private WithEvents DcpCombo As Elegant.Ui.ComboBox
    Friend WithEvents DcpSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents FourthRibbonGroup3 As Elegant.Ui.RibbonGroup
    Friend WithEvents SecondarySplitButton As Elegant.Ui.SplitButton
    Friend WithEvents TertiaryPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents DcpIgnoreToggle As Elegant.Ui.ToggleButton
    Friend WithEvents DcpIgnoreSecondToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ScodesGenFifthButton As Elegant.Ui.Button
    Friend WithEvents ScodesGenSixthButton As Elegant.Ui.Button
    Friend WithEvents ImportLoadsSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents QuaternaryPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ImportLoadsSapButton As Elegant.Ui.Button
    Friend WithEvents ImportSap2000TabButton As Elegant.Ui.Button
    Friend WithEvents AddLoadImporterButton As Elegant.Ui.Button
    Friend WithEvents SoilTypesSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents QuinaryPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents SuProfileListsButton As Elegant.Ui.Button
    Friend WithEvents SecondDropDown As Elegant.Ui.DropDown
    Friend WithEvents ApplicationMenuRightPane As Elegant.Ui.ApplicationMenuRightPanePopupMenu
    Friend WithEvents ImportDingoButton As Elegant.Ui.Button
    Friend WithEvents ImportLoadsEtabsButton As Elegant.Ui.Button
    Friend WithEvents ImportEtabsTabButton As Elegant.Ui.Button
    Friend WithEvents FifthRibbonGroup3 As Elegant.Ui.RibbonGroup
    Friend WithEvents TertiarySplitButton As Elegant.Ui.SplitButton
    Friend WithEvents SenaryPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ThirdSeparator3 As Elegant.Ui.Separator
    Friend WithEvents CalibrateButton As Elegant.Ui.Button
    Friend WithEvents DistrurbFactors2SplitButton As Elegant.Ui.SplitButton
End Class
