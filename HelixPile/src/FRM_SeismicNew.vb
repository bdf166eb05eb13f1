' Holds the designer-side half of a seismic input form: the controls it uses (buttons, text boxes,
' check boxes, labels, panels, combo boxes, a context menu with its items, a frame skinner and an
' error provider) and a few private state fields. The controls mix Elegant.Ui types with standard
' Windows Forms types. The Partial keyword lets another part of the class add event handlers and
' logic to these same fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as the interface, so any IContainer implementation can be assigned; it stays Nothing
    ''' until something assigns it.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach through Handles clauses, and assigning a new control to the
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents EqRightButton As Elegant.Ui.Button
    Friend WithEvents EqStateButton As Elegant.Ui.Button
    Friend WithEvents EqSButton As Elegant.Ui.Button
    Friend WithEvents AnchorButton As Elegant.Ui.Button
    Friend WithEvents BaseButton As Elegant.Ui.Button
    Friend WithEvents CodeValueTextBox As Elegant.Ui.TextBox
    Friend WithEvents InputLabel As Elegant.Ui.Label
    Friend WithEvents OptionCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents UnitsLabel As Elegant.Ui.Label
    Friend WithEvents ValueLabel As Elegant.Ui.Label
    ''' <summary>
    ''' The menu items below are separate fields; nothing here puts them into this menu.
    ''' </summary>
    Friend WithEvents MainContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuItemOne As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemTwo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemThree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComputeAxButton As Elegant.Ui.Button
    Friend WithEvents LeftPanel As Elegant.Ui.Panel
    Friend WithEvents RightPanel As Elegant.Ui.Panel
    Friend WithEvents BottomPanel As Elegant.Ui.Panel
    Friend WithEvents CatAMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CatBMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CatCMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CatOtherMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zone1MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemSix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WidthTextBox As Elegant.Ui.TextBox
    Friend WithEvents TopTrapLabel As Elegant.Ui.Label
    Friend WithEvents CustomCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents ContentPanel As Elegant.Ui.Panel
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel2 As System.Windows.Forms.Label
    ''' <summary>
    ''' An ErrorProvider shows an icon beside a control once SetError gives it a message for that
    ''' control.
    ''' </summary>
    Friend WithEvents ValidationProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SectionLabel As Elegant.Ui.Label
    Friend WithEvents TrapezoidGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UseCustomTrapezoidCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CustomPanel As System.Windows.Forms.Panel
    Friend WithEvents MinLabel As Elegant.Ui.Label
    Friend WithEvents MaxLabel As Elegant.Ui.Label
    Friend WithEvents TopTrapTextBox As Elegant.Ui.TextBox
    Friend WithEvents LockCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents CustomPressButton As System.Windows.Forms.Button
    Friend WithEvents EditPanel As System.Windows.Forms.Panel
    Friend WithEvents FactorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MethodPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents SecondaryComboBox As System.Windows.Forms.ComboBox

    ' Form haricinden kontrol edilmesi gerektiğinde bir verinin düzgün girilip girilmediğini kontrol etmeyecek.

    Dim _stageIndex As Integer
    Dim _editRight As Boolean
    Dim _editBoth As Boolean
    Dim _counter2 As Integer
    Dim _useSprings As Boolean
    ''' <summary>
    ''' Both names in this one statement are Integer, each starting at 0.
    ''' </summary>
    Dim _parentSection, _counter4 As Integer
End Class
