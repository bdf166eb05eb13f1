<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_HelicalAnalysisSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds an IContainer, which groups components so that disposing the container disposes each
    ''' component added to it; it is Nothing until assigned.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Every control field is declared Friend WithEvents, so a method in this class whose Handles
    ''' clause names the field is attached to that control's events, and assigning another control
    ''' to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents SettlementShaftRmBox As System.Windows.Forms.TextBox
    Friend WithEvents SettlementShaftRmLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' TextBox fields hold their content only as a string in Text; a numeric setting read from one
    ''' has to be parsed by the reader, and empty or non-numeric text fails that parse.
    ''' </summary>
    Friend WithEvents SettlementShaftExpBox As System.Windows.Forms.TextBox
    Friend WithEvents SettlementShaftExpLabel As System.Windows.Forms.Label
    Friend WithEvents SettlementYmaxBox As System.Windows.Forms.TextBox
    Friend WithEvents DiameterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents SettlementYmaxLabel As System.Windows.Forms.Label
    Friend WithEvents SettlementAeffectLabel As System.Windows.Forms.Label
    Friend WithEvents SettlementAeffectBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Panel and GroupBox fields are containers: hiding or disabling one also hides or disables
    ''' every control placed inside it.
    ''' </summary>
    Friend WithEvents SettlementPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' CheckBox fields report a Boolean through Checked, which is False until code or the user sets
    ''' it.
    ''' </summary>
    Friend WithEvents SettlementCorrosionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SettlementShaftPanel As System.Windows.Forms.Panel
    Friend WithEvents ShaftDisturbTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShaftDisturbanceCheck As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ComboBox fields report SelectedIndex as -1 while nothing is selected, so a reader that
    ''' indexes a list with it has to handle that case.
    ''' </summary>
    Friend WithEvents SoilFrictionSptBox As System.Windows.Forms.ComboBox
    Friend WithEvents SoilGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SoilLabel As System.Windows.Forms.Label
    Friend WithEvents EstimateSuCheck As System.Windows.Forms.CheckBox
    Friend WithEvents EstimateECheck As System.Windows.Forms.CheckBox
    Friend WithEvents RockOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BearingCapPanel As System.Windows.Forms.Panel
    Friend WithEvents DrilledPileLabel As System.Windows.Forms.Label
    Friend WithEvents BearingFormulationBox As System.Windows.Forms.ComboBox
    Friend WithEvents AdhesionLabel As System.Windows.Forms.Label
    Friend WithEvents CfactorLabel As System.Windows.Forms.Label
    Friend WithEvents SettlementExpRfBox As System.Windows.Forms.TextBox
    Friend WithEvents AdhesionModeBox As System.Windows.Forms.ComboBox
    Friend WithEvents AdhesionPanel As System.Windows.Forms.Panel
    Friend WithEvents SettlementGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RfLabel As System.Windows.Forms.Label
    Friend WithEvents ExpLabel As System.Windows.Forms.Label
    Friend WithEvents CfactorRockBox As System.Windows.Forms.TextBox
    Friend WithEvents NcrLabel As System.Windows.Forms.Label
    Friend WithEvents SteelAdhLabel As System.Windows.Forms.Label
    Friend WithEvents SteelAdhBox As System.Windows.Forms.TextBox
    Friend WithEvents RockLabel As System.Windows.Forms.Label
    Friend WithEvents RockNcrLabel As System.Windows.Forms.Label
    Friend WithEvents NcrRockBox As System.Windows.Forms.TextBox
    Friend WithEvents QRockLabel As System.Windows.Forms.Label
    Friend WithEvents QRockMethodBox As System.Windows.Forms.ComboBox
    Friend WithEvents EstimateOcrCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PercentUpliftBox As System.Windows.Forms.TextBox
    Friend WithEvents LimitTensionSveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents LimitTensionPanel As System.Windows.Forms.Panel
    Friend WithEvents NorlandLabel As System.Windows.Forms.Label
    Friend WithEvents NorlandMethodBox As System.Windows.Forms.ComboBox
    Friend WithEvents CylinderMethodPanel As System.Windows.Forms.Panel
    Friend WithEvents ExtraLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' The settings object is private. Code outside this class can only reach it through members
    ''' that this class declares.
    ''' </summary>
    Private _analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings
    ''' <summary>
    ''' Like the settings object above, this is private, and as an Integer field it holds 0 until
    ''' some code assigns it.
    ''' </summary>
    Private _sectionIndex As Integer
    ''' <summary>
    ''' GetValues is a public field, not a property. Any caller can set or clear it, and no code
    ''' runs when it changes. It starts as False until something assigns it.
    ''' </summary>
    Public GetValues As Boolean
End Class
