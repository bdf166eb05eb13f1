Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents groupBox15 As GroupBox
    Friend WithEvents label144 As Label
    Friend WithEvents label145 As Label
    Friend WithEvents textBox210 As TextBox
    Friend WithEvents label146 As Label
    Friend WithEvents label147 As Label
    Friend WithEvents textBox34 As TextBox
    Friend WithEvents label148 As Label
    Friend WithEvents label149 As Label
    Friend WithEvents checkBox11 As CheckBox
    Friend WithEvents panel24 As Panel
    Friend WithEvents label1210 As Label
    Friend WithEvents label1410 As Label
    Friend WithEvents label156 As Label
    Friend WithEvents label157 As Label
    Friend WithEvents comboBox44 As ComboBox
    Friend WithEvents label158 As Label
    Friend WithEvents textBox51 As TextBox
    Friend WithEvents label159 As Label
    Friend WithEvents label160 As Label
    Friend WithEvents label161 As Label
    Friend WithEvents tabControl07 As TabControl
    Friend WithEvents label164 As Label
    Friend WithEvents label165 As Label
    Friend WithEvents panel34 As Panel
    Friend WithEvents textBox54 As TextBox
    Friend WithEvents label166 As Label
    Friend WithEvents label167 As Label
    Friend WithEvents label168 As Label
    Friend WithEvents label169 As Label
    Friend WithEvents groupBox34 As GroupBox
    Friend WithEvents panel35 As Panel
    Friend WithEvents label170 As Label
    Friend WithEvents comboBox45 As ComboBox
    Friend WithEvents label171 As Label
    Friend WithEvents comboBox46 As ComboBox
    Friend WithEvents groupBox35 As GroupBox
    Friend WithEvents panel36 As Panel
    Friend WithEvents label174 As Label
    Friend WithEvents label175 As Label
    Friend WithEvents comboBox113 As ComboBox
    Friend WithEvents label176 As Label
    Friend WithEvents label177 As Label
    Friend WithEvents comboBox122 As ComboBox
End Class
