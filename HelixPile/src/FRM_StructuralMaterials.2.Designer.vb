Partial Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents ConcreteTab As System.Windows.Forms.TabPage
    Friend WithEvents StandardComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MaterialComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SectionGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SteelGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SteelList As System.Windows.Forms.ListBox
    Friend WithEvents ConcreteUnitLabel As System.Windows.Forms.Label
    Friend WithEvents FutValueBox As System.Windows.Forms.TextBox
    Friend WithEvents FtValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ConcreteDensityLabel As System.Windows.Forms.Label
    Friend WithEvents ConcreteCodeLabel As System.Windows.Forms.Label
    Friend WithEvents SteelTab As System.Windows.Forms.TabPage
    Friend WithEvents ConcreteStandardBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConcreteGradeBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConcreteGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ConcreteList As System.Windows.Forms.ListBox
    Friend WithEvents _elasticityBox As System.Windows.Forms.TextBox
End Class
