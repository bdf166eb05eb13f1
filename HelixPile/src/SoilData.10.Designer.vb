Partial Class SoilData
    Inherits System.Windows.Forms.Form

    Friend WithEvents PercentGravelCaption As System.Windows.Forms.Label
    Friend WithEvents PercentSandCaption As System.Windows.Forms.Label
    Friend WithEvents PercentGravelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PercentGravelUnit As System.Windows.Forms.Label
    Friend WithEvents ExactRockTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExactRockTypeCaption As System.Windows.Forms.Label
    Friend WithEvents RecTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RecCaption As System.Windows.Forms.Label
    Friend WithEvents McCaption As System.Windows.Forms.Label
    Friend WithEvents McTextBox As System.Windows.Forms.TextBox
    Friend WithEvents McUnit As System.Windows.Forms.Label
    Friend WithEvents SoilTypeCaption As System.Windows.Forms.Label
    Friend WithEvents SoilClassComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SoilTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Private WithEvents PassButton As Elegant.Ui.Button
    Friend WithEvents AstmClassComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ClassificationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AstmCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AstmCaption As System.Windows.Forms.Label
    Friend WithEvents UscsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UscsCaption As System.Windows.Forms.Label
    Friend WithEvents SoilTabs As System.Windows.Forms.TabControl
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents ClassificationTab As System.Windows.Forms.TabPage
    Friend WithEvents FhwaDescribeCaption As System.Windows.Forms.Label
    Friend WithEvents FhwaDescribeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FhwaCodeCaption As System.Windows.Forms.Label
    Friend WithEvents PlasticityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PlasticityCaption As System.Windows.Forms.Label
    Friend WithEvents FhwaCodeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SecondaryCaption As System.Windows.Forms.Label
    Friend WithEvents SecondaryCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NMinCaption As System.Windows.Forms.Label
    Friend WithEvents NMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NMaxCaption As System.Windows.Forms.Label
    Friend WithEvents NMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CloneButton As Elegant.Ui.Button
    Friend WithEvents RockQtCaption As System.Windows.Forms.Label
    Friend WithEvents RockQtTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RockQtUnit As System.Windows.Forms.Label
    Friend WithEvents RockQtNote As System.Windows.Forms.Label

End Class
