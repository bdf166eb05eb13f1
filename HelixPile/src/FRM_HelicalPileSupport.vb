' Declares the designer-managed half of a Windows Forms dialog for helical pile support input: its
' labels, text boxes, group boxes, combo boxes, panels, button and layer-grid column objects, plus
' private working state. That state is two Helical_Pile values, a cursor point, a selected row,
' shaft and geometry numbers, grid counters, three mode constants and a result object. The control
' fields are declared WithEvents, so Handles clauses in the class's partial parts can attach to
' their events.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form

    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend lets other code in the same assembly reach each control. Because the field is
    ''' WithEvents, assigning a new instance moves any Handles-bound handlers onto that instance.
    ''' </summary>
    Friend WithEvents TitleLabel3 As System.Windows.Forms.Label
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DiameterLabel2 As System.Windows.Forms.Label
    Friend WithEvents LengthLabel As System.Windows.Forms.Label
    Friend WithEvents EmbedmentLabel As System.Windows.Forms.Label
    Friend WithEvents PileXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents PileZTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LoadGroup3 As System.Windows.Forms.GroupBox
    Friend WithEvents LoadLabel2 As System.Windows.Forms.Label
    Friend WithEvents MomentLabel As System.Windows.Forms.Label
    Friend WithEvents MomentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LayerGroup As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Two parallel sets of text, combo-box, button and check-box columns follow. Each column is
    ''' its own field, so a handler bound to one set does not fire for the matching column of the
    ''' other set.
    ''' </summary>
    Friend WithEvents LayerDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayerSoilColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents LayerButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents LayerCheckColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LayerThicknessColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayerTypeColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents LayerActionColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents LayerSelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FinishGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FinishLabel As System.Windows.Forms.Label
    Friend WithEvents FinishUnitLabel As System.Windows.Forms.Label
    Friend WithEvents FinishTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinishButton As System.Windows.Forms.Button
    Friend WithEvents DeepFoundationTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FhwaTipLabel As System.Windows.Forms.Label
    Friend WithEvents FhwaTipTreatmentBox As System.Windows.Forms.ComboBox
    Friend WithEvents DriveLabel As System.Windows.Forms.Label
    Friend WithEvents DriveSequenceBox As System.Windows.Forms.ComboBox
    Friend WithEvents DriveLabel2 As System.Windows.Forms.Label
    Friend WithEvents DriveSequence2Box As System.Windows.Forms.ComboBox
    Friend WithEvents ConcretePanel As System.Windows.Forms.Panel
    Friend WithEvents ConcretePlacementBox As System.Windows.Forms.ComboBox
    Friend WithEvents BottomLabel As System.Windows.Forms.Label
    Friend WithEvents BottomCleanOutBox As System.Windows.Forms.ComboBox
    Friend WithEvents BottomLabel2 As System.Windows.Forms.Label
    Friend WithEvents BottomBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents ExtraBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExtraLabel As System.Windows.Forms.Label

    Private HelixStart As MOD_Helical.Helical_Pile

    Private HelixEnd As MOD_Helical.Helical_Pile
    ''' <summary>
    ''' Point is a value type, so the field starts at (0, 0) rather than Nothing.
    ''' </summary>
    Private CursorLocation As Point

    ''' <summary>
    ''' An unassigned Integer is 0, which is also a valid first row index, so 0 by itself cannot
    ''' signal that no row was picked.
    ''' </summary>
    Private SelectedRow As Integer
    ''' <summary>
    ''' These Double fields start at 0.0 and carry no unit in their type.
    ''' </summary>
    Private ShaftLength As Double
    Private ShaftDiameter As Double
    Private ThicknessValue As Double
    Private PitchValue As Double

    Private CurrentPileCount As Integer
    Private CurrentLayerIndex As Integer
    Private RowCount As Integer
    Private ColumnCount As Integer
    Private DefaultStatus As Integer

    ''' <summary>
    ''' Const values are fixed at compile time and name the modes 0, 1 and 2. Being plain Integers,
    ''' they do not stop other Integer fields from holding values outside this set.
    ''' </summary>
    Private Const ModeNone As Integer = 0
    Private Const ModeStandard As Integer = 1
    Private Const ModeAdvanced As Integer = 2

    Private SupportResult As MOD_HelicalPileResults.HelicalPileResults

End Class
