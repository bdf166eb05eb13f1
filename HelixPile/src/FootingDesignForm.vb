' Declares part of a Windows Forms form that holds private numeric state and the controls the form
' hosts. Each control sits in a Friend WithEvents field, so handlers elsewhere in the class can
' bind to its events with Handles clauses. No control is created, sized or placed here. Every
' control field stays Nothing, and every number stays zero, until other code of the class assigns
' it. The grid columns have fields of their own, so code can reach a column through its field
' instead of through its position in the grid.
Partial Class FootingDesignForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public, so any code holding the form can read or overwrite it. It starts at zero, which is
    ''' also a valid first row index, so zero alone does not show that a row was picked.
    ''' </summary>
    Public ActiveRow As Integer

    Private PileSpacingX As Double
    Private PileSpacingY As Double
    Private Span As Double
    Private Depth As Double
    Private Offset As Double
    ''' <summary>
    ''' Shadows hides the inherited Form.Height inside this class. Here an unqualified Height, or
    ''' Me.Height, means this Double and not the window height; MyBase.Height reaches the window.
    ''' Code outside the class cannot access a Private member, so there Height still resolves to the
    ''' form's own property.
    ''' </summary>
    Private Shadows Height As Double
    Private Thickness As Double

    Private SectionIndex As Integer

    ''' <summary>
    ''' Both counters default to zero and are changed only by code of this class, since both are
    ''' Private.
    ''' </summary>
    Private nStages As Integer
    Private _formIndex As Integer
    ''' <summary>
    ''' Because the fields are WithEvents, assigning a different control detaches the Handles
    ''' bindings from the old control and attaches them to the new one. Setting a field to Nothing
    ''' leaves its handlers unbound.
    ''' </summary>
    Friend WithEvents HeaderLabel2 As System.Windows.Forms.Label
    Friend WithEvents BottomXRebarCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomYSpaceBox As System.Windows.Forms.TextBox
    Friend WithEvents TopLabel As System.Windows.Forms.Label
    Friend WithEvents BottomLabel As System.Windows.Forms.Label
    Friend WithEvents BottomYCoverBox As System.Windows.Forms.TextBox
    Friend WithEvents CenterLabel As System.Windows.Forms.Label
    Friend WithEvents LeftLabel As System.Windows.Forms.Label
    Friend WithEvents MiddleLabel As System.Windows.Forms.Label
    Friend WithEvents RightLabel As System.Windows.Forms.Label
    Friend WithEvents BottomRightRowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MiddlePanel As System.Windows.Forms.Panel
    Friend WithEvents RightTopValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents RebarLabelD As System.Windows.Forms.Label
    Friend WithEvents CenterValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CenterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents BottomYLabel As System.Windows.Forms.Label
    Friend WithEvents OffsetLabel As System.Windows.Forms.Label
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents TopRightComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReinforcementCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReinforcementPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' These buttons come from the Elegant.Ui library, not System.Windows.Forms, so their members
    ''' and events follow that library's Button type.
    ''' </summary>
    Friend WithEvents RegenDefaultButton As Elegant.Ui.Button
    Friend WithEvents RegenStripReinforcementsButton As Elegant.Ui.Button
    Friend WithEvents EmbedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SettingsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents MainTabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PileTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SlabStripGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GridCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents BarSizeComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A column field keeps pointing at the same column when the user or code reorders columns;
    ''' only its DisplayIndex changes. Integer column positions would then refer to different
    ''' columns.
    ''' </summary>
    Friend WithEvents BarIdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BarDiameterColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BarLengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QuantityColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpacingColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A checkbox cell's new value is committed only when the cell leaves edit mode or CommitEdit
    ''' is called. Until then, reading the cell value just after a click can return the old state.
    ''' </summary>
    Friend WithEvents SelectedColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MarkColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NotesColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WidthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HeightColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A button column raises no Click event of its own. Clicks on its cells arrive through the
    ''' owning DataGridView's CellContentClick or CellClick events, with the column index in the
    ''' event arguments.
    ''' </summary>
    Friend WithEvents RemoveColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents WidthLabel2 As System.Windows.Forms.Label
    Friend WithEvents GeneralNotesBox As System.Windows.Forms.TextBox
    Friend WithEvents PanLabelKa As System.Windows.Forms.Label
    Friend WithEvents StripModeLabel As System.Windows.Forms.Label
    Friend WithEvents DesignCodeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents MaterialPanelPrimary As System.Windows.Forms.Panel
    Friend WithEvents MaterialLabel As System.Windows.Forms.Label
    Friend WithEvents GradeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MaterialPanel As System.Windows.Forms.Panel
    Friend WithEvents MaterialTypeLabel As System.Windows.Forms.Label
    Friend WithEvents MaterialTypeBox As System.Windows.Forms.ComboBox
    Friend WithEvents MatchEmbedButton As Elegant.Ui.Button
    Friend WithEvents MatchPileLengthsButton As Elegant.Ui.Button
    Friend WithEvents RegenPlacedButton As Elegant.Ui.Button
    Friend WithEvents HiddenCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SideWallsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ParametersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstValueBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstValueLabel As System.Windows.Forms.Label
    Friend WithEvents PanLabelKr As System.Windows.Forms.Label
    Friend WithEvents SecondValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ThirdValueLabel As System.Windows.Forms.Label
    Friend WithEvents FourthValueLabel As System.Windows.Forms.Label
    Friend WithEvents StripIdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripWidthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripLengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripNotesColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Like the other button column, this one reports clicks through its grid's cell events.
    ''' </summary>
    Friend WithEvents StripActionColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents StripDepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripBarColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StripSpacingColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EmbedmentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This checkbox column follows the same edit-commit rule, so a click shows up in the cell
    ''' value only after the edit is committed.
    ''' </summary>
    Friend WithEvents StripSelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PlateBColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlateTColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents CenterPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents MatchUnbracedButton As Elegant.Ui.Button

    ''' <summary>
    ''' Disposing an IContainer disposes every component that was added to it. The field itself is
    ''' Nothing until it is assigned.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' An ErrorProvider shows its icon beside a control only after SetError is called for that
    ''' control with message text. The icon stays until that control's error is cleared again.
    ''' </summary>
    Friend WithEvents InputErrorProvider As System.Windows.Forms.ErrorProvider

End Class
