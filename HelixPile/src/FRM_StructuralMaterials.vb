' Declares the designer half of a partial Windows Forms dialog with input controls grouped by
' material kind: concrete, steel, rebar, a wood-named set and GFRP. Each control field is declared
' WithEvents, so a Handles clause can bind to it, and assigning a new control moves those handlers
' across automatically. The class also keeps arrays of MaterialRoutines.Material records next to
' matching Integer index arrays, a database path, and two public fields that outside code can read
' or set. Dispose releases the designer component container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's Dispose run even when disposing the component
        ' container throws, so window handles and child controls are still released.
        Try
            ' When disposing is False, the call comes from the finalizer and other managed objects
            ' must not be touched, so the container is released only on an explicit Dispose; the
            ' Nothing check covers a form that never created a container.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Passing the same flag on lets the base Form apply the same managed versus finalizer
            ' distinction to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents ConcreteDeleteButton As System.Windows.Forms.Button
    Friend WithEvents ConcreteSymbolLabel As System.Windows.Forms.Label
    Friend WithEvents ImportSteelButton As System.Windows.Forms.Button
    Friend WithEvents ConcreteHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SectionColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SectionColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SectionColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SectionColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SteelModulusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConcreteFactorLabel As System.Windows.Forms.Label
    Friend WithEvents ConcreteNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConcreteAreaLabel As System.Windows.Forms.Label
    Friend WithEvents SteelPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ConcreteDefinedLabel As System.Windows.Forms.Label
    Friend WithEvents ConcreteStrengthLabel As System.Windows.Forms.Label
    Friend WithEvents SteelUnitWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SteelDefinedLabel As System.Windows.Forms.Label
    Friend WithEvents AddConcreteButton As System.Windows.Forms.Button
    Friend WithEvents SteelStandardLabel As System.Windows.Forms.Label
    Friend WithEvents ImportConcreteButton As System.Windows.Forms.Button
    Friend WithEvents ConcreteStandardLabel As System.Windows.Forms.Label
    Friend WithEvents ConcretePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ConcreteColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConcreteColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConcreteColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConcreteColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConcreteColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SteelDiameterLabel As System.Windows.Forms.Label
    Friend WithEvents SteelHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SteelNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ConcreteStrengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SteelFactorLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the System.Windows.Forms buttons declared above, this one and TimberDefaultButton
    ''' come from the Elegant.Ui library, so their properties and events follow that library's
    ''' Button type.
    ''' </summary>
    Friend WithEvents AddButton As Elegant.Ui.Button
    Friend WithEvents FrameSkin As Elegant.Ui.FormFrameSkinner
    ''' <summary>
    ''' An ErrorProvider shows an icon beside a control once error text is set for that control, and
    ''' clearing the text removes the icon.
    ''' </summary>
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ConcreteGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SteelGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RebarGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SteelVInput As System.Windows.Forms.TextBox
    Friend WithEvents SteelVLabel As System.Windows.Forms.Label
    Friend WithEvents ConcVInput As System.Windows.Forms.TextBox
    Friend WithEvents ConcVLabel As System.Windows.Forms.Label
    Friend WithEvents FbuWoodInput As System.Windows.Forms.TextBox
    Friend WithEvents FbuWoodLabel2 As System.Windows.Forms.Label
    Friend WithEvents FcuWoodLabel As System.Windows.Forms.Label
    Friend WithEvents TimberDefaultButton As Elegant.Ui.Button
    Friend WithEvents TimberNameBox As System.Windows.Forms.TextBox
    Friend WithEvents WNameLabel As System.Windows.Forms.Label
    Friend WithEvents GfrpTabPage As System.Windows.Forms.TabPage
    Friend WithEvents GfrpGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GfrpGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GfrpDescriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GfrpMaterialColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GfrpEBox As System.Windows.Forms.TextBox
    Friend WithEvents GfrpELabel As System.Windows.Forms.Label
    Friend WithEvents GfrpMaterialLabel As System.Windows.Forms.Label
    Friend WithEvents GfrpNameBox As System.Windows.Forms.TextBox
    Friend WithEvents GfrpNameLabel As System.Windows.Forms.Label
    Friend WithEvents GfrpList As System.Windows.Forms.ListBox
    Friend WithEvents RValueInput As System.Windows.Forms.TextBox
    Friend WithEvents RValueLabel As System.Windows.Forms.Label
    Friend WithEvents RUnitLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Each Material array starts as Nothing and has no length until it is assigned, so reading
    ''' Length or looping over one beforehand throws NullReferenceException.
    ''' </summary>
    Private _materialRecords() As MaterialRoutines.Material
    Private _sectionRecords() As MaterialRoutines.Material
    Private _loadRecords() As MaterialRoutines.Material

    Private _steelMaterials() As MaterialRoutines.Material
    Private _materialNames() As String

    Private _concreteMaterials() As MaterialRoutines.Material
    Private _rebarMaterials() As MaterialRoutines.Material
    Private _secondaryMaterials() As MaterialRoutines.Material

    Private _otherMaterials() As MaterialRoutines.Material
    ''' <summary>
    ''' These Integer arrays sit beside the Material arrays of the same categories; they also stay
    ''' Nothing until assigned.
    ''' </summary>
    Private _concreteIndices() As Integer
    Private _steelIndices() As Integer
    Private _rebarIndices() As Integer
    Private _resultIndexes() As Integer
    Private _otherIndices() As Integer
    ''' <summary>
    ''' Dim at class level declares a Private field, the same access as the explicitly Private
    ''' fields above.
    ''' </summary>
    Dim _databasePath As String

    ''' <summary>
    ''' Public field rather than a property, so any caller can set it without a check; it starts as
    ''' False.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' Public String field that starts as Nothing, so code that concatenates it or calls methods on
    ''' it before it is set must allow for that.
    ''' </summary>
    Public SteelWorldDir As String

End Class
