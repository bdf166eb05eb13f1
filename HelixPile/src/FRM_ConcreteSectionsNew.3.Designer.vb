Imports correlationControl
Partial Class FRM_ConcreteSectionsNew
    Inherits System.Windows.Forms.Form

    Friend WithEvents SteelBeamsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SteelBeamsTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelBeamsButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents SteelBeamsTab As TabPage
    Friend WithEvents RotationGroup As GroupBox
    Friend WithEvents RotationTextBox As TextBox
    Friend WithEvents RotationLabel As Label
    Friend WithEvents RotationUnitLabel As Label
    Friend WithEvents RotationValueTextBox As TextBox
    Friend WithEvents GroutGroup As GroupBox
    Friend WithEvents GroutDiameterLabel As Label
    Friend WithEvents GroutDiameterTextBox As TextBox
    Friend WithEvents GroutDiameterUnitLabel As Label
    Friend WithEvents SteelSecHasConcCheckBox As CheckBox
    Private WithEvents ApplyButton As Elegant.Ui.Button
    Friend WithEvents ConcreteTab As TabPage
    Friend WithEvents SteelSectionGroup As GroupBox
    Friend WithEvents SteelSectionLabel As Label
    Friend WithEvents SteelSectionUnitLabel As Label
    Friend WithEvents SteelSectionComboBox As ComboBox
    Friend WithEvents TimberMatLabel As Label
    Friend WithEvents TimberDimensionLabel As Label
    Friend WithEvents TimberDimensionTextBox As TextBox
    Friend WithEvents TimberMatComboBox As ComboBox
    Friend WithEvents ConcreteMatLabel As Label
    Friend WithEvents MaterialPanel As Panel
    Friend WithEvents RebarGroup As GroupBox
    Friend WithEvents RebarLabel As Label
    Friend WithEvents RebarSizeComboBox As ComboBox
    Friend WithEvents RebarSizeLabel As Label
    Friend WithEvents RebarCountComboBox As ComboBox
    Friend WithEvents RebarMatComboBox As ComboBox
    Friend WithEvents RebarMatLabel As Label
    Friend WithEvents ConcMatComboBox As ComboBox
    Friend WithEvents ConcMatLabel As Label
    Friend WithEvents NameLabel As Label
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents NameGroup As GroupBox
    Friend WithEvents NameCaptionLabel As Label
    Friend WithEvents NameTextBox As TextBox
    Private WithEvents TypeDropDown As Elegant.Ui.DropDown
    Friend WithEvents IconImageList As ImageList
    Friend WithEvents InputErrorProvider As ErrorProvider
    Friend WithEvents ActionPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents TypeRectButton As Elegant.Ui.Button
    Friend WithEvents TypeCircleButton As Elegant.Ui.Button
    Friend WithEvents TypeTeeButton As Elegant.Ui.Button
    Friend WithEvents TypeAngleButton As Elegant.Ui.Button
    Friend WithEvents TypeChannelButton As Elegant.Ui.Button
    Friend WithEvents TypeIButton As Elegant.Ui.Button
    Friend WithEvents TypeBoxButton As Elegant.Ui.Button
    Friend WithEvents TypePipeButton As Elegant.Ui.Button
    Friend WithEvents TypeCustomButton As Elegant.Ui.Button
    Friend WithEvents TypeButtonPanel As Panel
    Friend WithEvents EnvironmentTab As TabPage
    Friend WithEvents GenerateEnvButton As Button
    Friend WithEvents CorrelationPicker As CorrelationValuePicker
    Friend WithEvents LeftPanel2 As Panel
    Friend WithEvents RightPanel2 As Panel

End Class
