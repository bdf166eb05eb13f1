<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()

        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents SideNavigation As Elegant.Ui.NavigationBar
    Friend WithEvents MainButton As Elegant.Ui.Button
    Friend WithEvents SectionSelector As Elegant.Ui.ComboBox
    Friend WithEvents SectionLabel As Elegant.Ui.Label
    Friend WithEvents WallLabel As Elegant.Ui.Label
    Friend WithEvents WallSelector As Elegant.Ui.ComboBox
    Friend WithEvents SidePanel As Panel
    Friend WithEvents TableContextMenu As ContextMenuStrip
    Friend WithEvents CopyMenuItem As ToolStripMenuItem
    Friend WithEvents CopyTableButton As Elegant.Ui.Button
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents PagesTabs As TabControl
    Friend WithEvents SummaryTab As TabPage
    Friend WithEvents ResultsGrid As DataGridView
    Friend WithEvents SummaryToggle As Elegant.Ui.ToggleButton
    Friend WithEvents CurrentToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ToggleFour As Elegant.Ui.ToggleButton
    Friend WithEvents CurrentTab As TabPage
    Friend WithEvents SecondSummaryToggle As Elegant.Ui.ToggleButton
    Friend WithEvents Divider As Elegant.Ui.Separator
    Friend WithEvents UpperPanel As Elegant.Ui.Panel
    Friend WithEvents LowerPanel As Elegant.Ui.Panel
    Friend WithEvents DetailGrid As DataGridView
    Friend WithEvents DetailToggle As Elegant.Ui.ToggleButton
    Friend WithEvents DetailTab As TabPage
    Friend WithEvents PageGrid As DataGridView
    Friend WithEvents PageTab As TabPage
    Friend WithEvents LowerGrid As DataGridView
    Friend WithEvents StagesGroup As GroupBox
    Friend WithEvents StagesPlatesSelector As Elegant.Ui.ComboBox
    Friend WithEvents StagesToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ReportsButton As Elegant.Ui.Button
    Friend WithEvents ReportPanel As Panel
    Friend WithEvents CapsPanel As Panel
    Friend WithEvents CapsSelector As Elegant.Ui.ComboBox
    Friend WithEvents CapsLabel As Elegant.Ui.Label
    Friend WithEvents CapsTab As TabPage
    Friend WithEvents CapsGrid As DataGridView
    Friend WithEvents CapsToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ShowAllOption As CheckBox
    Friend WithEvents PlatesTab As TabPage
    Friend WithEvents PlatesToggle As Elegant.Ui.ToggleButton
    Friend WithEvents PlatesGrid As DataGridView
    Friend WithEvents FootingsTab As TabPage
    Friend WithEvents FootingsToggle As Elegant.Ui.ToggleButton
    Friend WithEvents FootingsGrid As DataGridView
    Friend WithEvents FooterPanel As Panel
    Friend WithEvents HelpLink As LinkLabel

    Private _designSectionIndex As Integer
    Private _isLoaded As Boolean
End Class
