<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CptForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents PrimaryLabel As Elegant.Ui.Label
    Friend WithEvents SecondaryLabel As Elegant.Ui.Label
    Friend WithEvents TertiaryLabel As Elegant.Ui.Label
    Friend WithEvents QuaternaryLabel As Elegant.Ui.Label
    Friend WithEvents FirstButton As Elegant.Ui.Button
    Friend WithEvents SecondButton As Elegant.Ui.Button
    Friend WithEvents ThirdButton As Elegant.Ui.Button
    Friend WithEvents FourthButton As Elegant.Ui.Button
    Friend WithEvents FifthButton As Elegant.Ui.Button
    Friend WithEvents GridColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrimaryGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ImportTabButton As System.Windows.Forms.Button
    Friend WithEvents ImportGregButton As System.Windows.Forms.Button
    Friend WithEvents BoringList As System.Windows.Forms.ListBox
    Friend WithEvents GridColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ResultsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CptOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GridColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProcessCptButton As System.Windows.Forms.Button
    Friend WithEvents GridColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents NktTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NktLabel As System.Windows.Forms.Label
    Friend WithEvents GrpEnable As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents TestDepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WaterDepthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CommentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SecondButton2 As System.Windows.Forms.Button
    Friend WithEvents CptGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    Friend WithEvents EnableCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DepthLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents OptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CptGrid As System.Windows.Forms.DataGridView
    Friend WithEvents DepthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UnitColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NoteColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPageCpt As System.Windows.Forms.TabPage
    Friend WithEvents TabControlCpt As System.Windows.Forms.TabControl
    Friend WithEvents SettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents DeleteCptButton As System.Windows.Forms.Button
    Friend WithEvents AutoSaveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents FirstTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AcsButton As System.Windows.Forms.Button
    Friend WithEvents GefButton As System.Windows.Forms.Button
    Friend WithEvents SecondLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdLabel As System.Windows.Forms.Label
    Friend WithEvents YTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents FifthLabel As System.Windows.Forms.Label
    Friend WithEvents XTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SixthLabel As System.Windows.Forms.Label
    Friend WithEvents SeventhLabel As System.Windows.Forms.Label
    Friend WithEvents ZTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstOptionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SecondOptionCheck As System.Windows.Forms.CheckBox

    Dim _isReady As Boolean
End Class
