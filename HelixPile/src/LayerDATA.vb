Partial Public Class LayerData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dim at class level declares a Private field.
    ''' </summary>
    Dim _layerIndex As Integer

    ''' <summary>
    ''' Public, so code outside the form can read and set it; it is False until set.
    ''' </summary>
    Public GetVals As Boolean

    ''' <summary>
    ''' Like _layerIndex, these two Integers hold 0 until assigned, so reading them before any
    ''' assignment gives 0 and not an error.
    ''' </summary>
    Dim _boringIndex As Integer
    Dim _designSectionIndex As Integer

    ''' <summary>
    ''' Declared WithEvents so handlers can bind with Handles clauses; renaming or removing any of
    ''' these fields breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents LayerContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditSoilPropertiesMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is the older DataGrid type, not a DataGridView like LayerGrid2, so the two grids take
    ''' different events, properties and binding.
    ''' </summary>
    Friend WithEvents LayerGrid As Global.System.Windows.Forms.DataGrid
    Friend WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' When nothing is selected, SelectedIndex is -1, so any code that uses it to look up an entry
    ''' must check for that first.
    ''' </summary>
    Friend WithEvents BoringListBox As System.Windows.Forms.ListBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DeleteBoringButton As Elegant.Ui.Button
    Friend WithEvents AddBoringButton As Elegant.Ui.Button
    Friend WithEvents BoringGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MaxValueBox As Elegant.Ui.TextBox
    Friend WithEvents YCoordinateTextBox As Elegant.Ui.TextBox
    Friend WithEvents XCoordinateTextBox As Elegant.Ui.TextBox
    Friend WithEvents BoringNameTextBox As Elegant.Ui.TextBox
    Friend WithEvents ZLabel As Elegant.Ui.Label
    Friend WithEvents YLabel As Elegant.Ui.Label
    Friend WithEvents XLabel As Elegant.Ui.Label
    Friend WithEvents NameLabel As Elegant.Ui.Label
    Friend WithEvents DepthLabel As Elegant.Ui.Label
    Friend WithEvents ThicknessLabel As Elegant.Ui.Label
    Friend WithEvents ColourLabel As Elegant.Ui.Label
    Friend WithEvents ElevationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ElevationLabel As Elegant.Ui.Label
    Friend WithEvents ElevationBox As Elegant.Ui.TextBox
    Friend WithEvents KoLabel As Elegant.Ui.Label
    Friend WithEvents KoTextBox As Elegant.Ui.TextBox
    Friend WithEvents OcrLabel As Elegant.Ui.Label
    Friend WithEvents OcrBox As Elegant.Ui.TextBox
    Friend WithEvents OcrTitleLabel As Elegant.Ui.Label
    Friend WithEvents EditButton As Elegant.Ui.Button
    ''' <summary>
    ''' ActiveCheckBox is an Elegant.Ui.CheckBox while OptionCheckBox is the Windows Forms CheckBox,
    ''' so their events and properties are not interchangeable.
    ''' </summary>
    Friend WithEvents ActiveCheckBox As Elegant.Ui.CheckBox
    ''' <summary>
    ''' Inside this class the name CancelButton means this field and hides the inherited
    ''' Form.CancelButton property, so choosing which button the Esc key presses needs
    ''' MyBase.CancelButton.
    ''' </summary>
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents DeleteLayerButton As Elegant.Ui.Button
    Friend WithEvents LayerGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A combo box cell whose value is not among the column's items or data source raises the
    ''' grid's DataError event when it is shown.
    ''' </summary>
    Friend WithEvents ProfileColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Clicks on this column's buttons have no event of their own; they arrive through LayerGrid2's
    ''' CellContentClick or CellClick with this column's index.
    ''' </summary>
    Friend WithEvents EditColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CloneButton As Elegant.Ui.Button
    Friend WithEvents BoringGroup2 As System.Windows.Forms.GroupBox
    Friend WithEvents EditSptButton As Elegant.Ui.Button
    Friend WithEvents SptLabel As System.Windows.Forms.Label
    Friend WithEvents SptCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CptGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CptButton As Elegant.Ui.Button
    Friend WithEvents CptLabel As System.Windows.Forms.Label
    Friend WithEvents CptCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OptionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SuGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SuLabel As System.Windows.Forms.Label
    Friend WithEvents SuProfilesButton As Elegant.Ui.Button

    ''' <summary>
    ''' Unlike the fields around it, this one is Private and not WithEvents, so no Handles clause
    ''' can bind to it.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The provider shows its icon beside a control once SetError gives that control a message, and
    ''' the icon stays until the message is cleared.
    ''' </summary>
    Friend WithEvents InputErrorProvider As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Tip texts are not properties of the controls; each is set on this component with SetToolTip
    ''' for the control it belongs to.
    ''' </summary>
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
End Class
