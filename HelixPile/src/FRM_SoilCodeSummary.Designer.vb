<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_SoilCodeSummary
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

    Friend WithEvents SummaryGroup As GroupBox
    Friend WithEvents CaseGroupBox As GroupBox
    Friend WithEvents CaseGrid As DataGridView
    Friend WithEvents CaseGrid2 As DataGridView
    Friend WithEvents DepthColumn As DataGridViewTextBoxColumn
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents AddCombinationButton As Elegant.Ui.Button
    Friend WithEvents GridPanel As Panel
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents UnitColumn As DataGridViewTextBoxColumn
    Friend WithEvents NoteColumn As DataGridViewTextBoxColumn
    Friend WithEvents MainTabs As TabControl
    Friend WithEvents SummaryTab As TabPage
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents DepthLabel As Label
    Friend WithEvents CodeLabel As Label
    Friend WithEvents CaseComboBox As ComboBox
    Friend WithEvents CodeComboBox As ComboBox
    Friend WithEvents FooterPanel As Panel
    Friend WithEvents ApplyButton As Elegant.Ui.Button
    Friend WithEvents ImportTextButton As Elegant.Ui.Button
    Friend WithEvents ActionPanel As Panel
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GridTab As TabPage
    Friend WithEvents SummaryGrid As DataGridView
    Friend WithEvents RowPanel As Panel
    Friend WithEvents ToolPanel As Panel
    Friend WithEvents ImportCombinationButton As Elegant.Ui.Button
    Friend WithEvents ImportButton As Elegant.Ui.Button
    Friend WithEvents CancelImportButton As Elegant.Ui.Button
    Friend WithEvents CancelStandardButton As Elegant.Ui.Button
    Friend WithEvents AddComboButton As Elegant.Ui.Button
    Friend WithEvents CombinationGroup As GroupBox
    Friend WithEvents OkStandardButton As Elegant.Ui.Button
    Friend WithEvents CancelStandButton As Elegant.Ui.Button
    Friend WithEvents StandardLabel As Label
    Friend WithEvents CombinationLabel As Label
    Friend WithEvents StandardCombo As ComboBox
    Friend WithEvents CodeComboBox2 As ComboBox
    Friend WithEvents ContentSplitter As SplitContainer
    Friend WithEvents StatusLabel As Label
    Friend WithEvents StatusPanel As Panel
    Friend WithEvents ImportDialog As OpenFileDialog
    Friend WithEvents ValidationErrors As ErrorProvider
    Friend WithEvents ExtraButton As Elegant.Ui.Button
    Friend WithEvents DescriptionLabel As Label
    Friend WithEvents DesignSectionGrid As DataGridView
    Friend WithEvents SelectColumn As DataGridViewCheckBoxColumn
    Friend WithEvents CodeTypeColumn As DataGridViewComboBoxColumn
    Friend WithEvents CodeColumn As DataGridViewTextBoxColumn
    Friend WithEvents DescriptionColumn As DataGridViewTextBoxColumn
    Friend WithEvents ActiveColumn As DataGridViewCheckBoxColumn
    Friend WithEvents MinColumn As DataGridViewTextBoxColumn
    Friend WithEvents MaxColumn As DataGridViewTextBoxColumn
    Friend WithEvents FactorColumn As DataGridViewTextBoxColumn
    Friend WithEvents WeightColumn As DataGridViewTextBoxColumn
    Friend WithEvents TotalColumn As DataGridViewTextBoxColumn
    Friend WithEvents CodeColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents WidthColumn As DataGridViewTextBoxColumn
    Friend WithEvents SoilCodeColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents SoilNameColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents CodeColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents StageColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents NameColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DepthColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents CaseColumn As DataGridViewTextBoxColumn
    Friend WithEvents CaseCodeColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents CaseNameColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents CaseValueColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents EnabledColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents MultipleCodesColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents SelectedColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents SectionColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents SectionNameColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents SectionValueColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCodeColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserNameColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserValueColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserEnabledColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents UserDescriptionColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserMultipleColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents UserSelectedColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents UserStageColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents IntConstants As DataGridViewTextBoxColumn
    Friend WithEvents StringLookup As DataGridViewCheckBoxColumn
    Friend WithEvents UserDepthColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseNameColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseValueColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseDescColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseCodeColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseEnabledColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents UserCaseStageColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseSectionColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseSelectColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseUnitColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseFlagColumnProperty As DataGridViewCheckBoxColumn
    Friend WithEvents UserCaseTextColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseNoteColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents UserCaseLinkColumnProperty As DataGridViewTextBoxColumn
    Friend WithEvents ActionColumnProperty As DataGridViewButtonColumn

    Private _depthIndices As Integer()
    Private _caseIndexMap As Integer()
    Private _codeIndexes As Integer()
    Private _caseIndexes As Integer()
    Private _selectionMatrix As Boolean(,)
    Private _rowFlags As Boolean()
    Private _isDirty As Boolean
End Class
