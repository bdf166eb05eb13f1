<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_ConcreteSectionsNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the Handles clauses in the form's other partial class bind to these
    ''' controls. Assigning a new control to one of these fields moves its handlers onto that
    ''' control.
    ''' </summary>
    Friend WithEvents UseGfrpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GfrpPanel As System.Windows.Forms.Panel
    Friend WithEvents GfrpLabel As System.Windows.Forms.Label
    Friend WithEvents GfrpComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GfrpTabPage As System.Windows.Forms.TabPage
    Friend WithEvents GfrpContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SectionSubTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SectionGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MaterialTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MaterialGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PrestressLayoutComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PrestressLayoutPanel As System.Windows.Forms.Panel
    Friend WithEvents PrestressGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PrestressPanel As System.Windows.Forms.Panel
    Friend WithEvents PrestressBTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrestressBLabel As System.Windows.Forms.Label
    Friend WithEvents PrestressNxLabel As System.Windows.Forms.Label
    Friend WithEvents PrestressInputPanel As System.Windows.Forms.Panel
    Friend WithEvents PrestressTitleLabel As System.Windows.Forms.Label
    Friend WithEvents PrestressNxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrestressDxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrestressNyLabel As System.Windows.Forms.Label
    Friend WithEvents PrestressDxLabel As System.Windows.Forms.Label
    Friend WithEvents PrestressDyLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' After a successful validation, its text holds the rounded bar count stored in
    ''' Prestress.PrestressSet_NbarsY.
    ''' </summary>
    Friend WithEvents PrestressNbarsYBox As System.Windows.Forms.TextBox
    Friend WithEvents PrestressDataGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PrestressBarsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents BarNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BarActionColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents TendonTab As System.Windows.Forms.TabPage
    Friend WithEvents TendonLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' This box, TendonTfTextBox, TdBox and CeBox each accept only a positive number and write it
    ''' straight into the selected section's Prestress on validation. A rejected value keeps focus
    ''' in the box and shows InputErrorProvider's message.
    ''' </summary>
    Friend WithEvents TendonTiTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TendonUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TendonForceLabel As System.Windows.Forms.Label
    Friend WithEvents TdBox As System.Windows.Forms.TextBox
    Friend WithEvents TendonAreaLabel As System.Windows.Forms.Label
    Friend WithEvents TendonDiameterLabel As System.Windows.Forms.Label
    Friend WithEvents TendonTfTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TendonCountLabel As System.Windows.Forms.Label
    Friend WithEvents TendonLengthLabel As System.Windows.Forms.Label
    Friend WithEvents CeBox As System.Windows.Forms.TextBox
    Friend WithEvents TendonModulusLabel As System.Windows.Forms.Label
    Friend WithEvents TendonStressLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' On validation, a value above BinaryResources.GetDouble(88) is replaced by 0, the same rule
    ''' JackMaxPTextBox follows.
    ''' </summary>
    Friend WithEvents HBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Visible only while JackAtStressLimitCheck is checked, because its CheckedChanged handler
    ''' copies Checked into Visible.
    ''' </summary>
    Friend WithEvents JackPanel As System.Windows.Forms.Panel
    Friend WithEvents JackLabel As System.Windows.Forms.Label
    Friend WithEvents JackMaxLabel As System.Windows.Forms.Label
    Friend WithEvents JackMaxPTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its Click handler, not CheckedChanged, writes Prestress.jackAtStressLimit, and only when a
    ''' section is selected.
    ''' </summary>
    Friend WithEvents JackAtStressLimitCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ClearPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Its SelectedIndex becomes the selected section's ClearanceType, with -1 stored as 0, and it
    ''' decides whether the clearance boxes show C or Cclear.
    ''' </summary>
    Friend WithEvents ClearComboBox As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Arrays are reference types, so this and the other array fields stay Nothing until assigned;
    ''' indexing or reading Length before then throws.
    ''' </summary>
    Private _sections As SectionModule.ConcreteSection()
    Private _rebarGroups As SectionAnalysis.SectionState()
    ''' <summary>
    ''' A single section reference kept separately from the _sections array; nothing in these
    ''' declarations ties the two together.
    ''' </summary>
    Private _section As SectionModule.ConcreteSection
    ''' <summary>
    ''' Starts at 0, which is also the first valid array and list index, so the default alone cannot
    ''' tell "nothing chosen" apart from the first entry.
    ''' </summary>
    Private _sectionIndex As Integer
    ''' <summary>
    ''' Public and starts False; nothing in the declaration resets it, so it keeps its last value
    ''' for as long as this form instance lives.
    ''' </summary>
    Public ValuesChanged As Boolean
    Private _elementKey As ProjectInfoHelper.ProjectInfo2
    ''' <summary>
    ''' Starts at 0.0 until assigned.
    ''' </summary>
    Private _drawScale As Double
    Private _barSets As SectionAnalysis.RebarPoint()
    Private _reinforcementLayer As SectionModule.ReinforcementLayer
    ''' <summary>
    ''' Starts False until some code assigns it.
    ''' </summary>
    Private _isLoaded As Boolean
    ''' <summary>
    ''' Starts at 0 until assigned, so the default alone cannot tell an unset form type from type 0.
    ''' </summary>
    Private _formType As Integer

End Class
