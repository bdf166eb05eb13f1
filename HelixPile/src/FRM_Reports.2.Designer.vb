Partial Class FRM_Reports
    Inherits System.Windows.Forms.Form

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents ModelTree As TreeView
    Friend WithEvents ReportTree As TreeView
    Friend WithEvents SectionListBox As ListBox
    Friend WithEvents SaveTemplateButton As Elegant.Ui.Button
    Friend WithEvents TemplateGroup As GroupBox
    Friend WithEvents LoadTemplateButton As Elegant.Ui.Button
    Friend WithEvents ContextMenuProvider As Elegant.Ui.ContextMenuExtenderProvider
    Friend Shadows WithEvents ContextMenu As Elegant.Ui.ContextMenu
    Friend WithEvents HostControl As Control
    Friend WithEvents DeleteTemplateButton As Elegant.Ui.Button
    Friend WithEvents SaveTemplateAsButton As Elegant.Ui.Button
    Friend WithEvents StepCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents DetailsCheckedList As CheckedListBox
    Friend WithEvents StepNumeric As Elegant.Ui.NumericUpDown
    Friend WithEvents GraphGroup As GroupBox
    Friend WithEvents DeleteGraphButton As Elegant.Ui.Button
    Friend WithEvents NewGraphButton As Elegant.Ui.Button
    Friend WithEvents GraphLine2TextBox As Elegant.Ui.TextBox
    Friend WithEvents GraphLine1TextBox As Elegant.Ui.TextBox
    Friend WithEvents StageCurvesCheckedList As CheckedListBox
    Friend WithEvents PrintCheckBox As Elegant.Ui.CheckBox
    Friend WithEvents NotesTextBox As Elegant.Ui.TextBox
    Friend WithEvents CaptionLabel As Elegant.Ui.Label
    Friend WithEvents NoteLabel As Elegant.Ui.Label
    Friend WithEvents StageGroup As GroupBox
    Friend WithEvents StepLabel As Label
    Friend WithEvents InfoLabel As Elegant.Ui.Label
    Friend WithEvents UnitLabel As Elegant.Ui.Label
    Friend WithEvents RangeLabel As Elegant.Ui.Label
    Friend WithEvents ExportSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents ImportSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents ExportMenu As Elegant.Ui.PopupMenu
    Friend WithEvents AddGraphButton As Elegant.Ui.Button
    Friend WithEvents EditGraphButton As Elegant.Ui.Button
    Friend WithEvents RemoveGraphButton As Elegant.Ui.Button
    Friend WithEvents AddMenu As Elegant.Ui.PopupMenu
    Friend WithEvents MoveUpButton As Elegant.Ui.Button
    Friend WithEvents MoveDownButton As Elegant.Ui.Button
    Friend WithEvents DuplicateButton As Elegant.Ui.Button
    Friend WithEvents PreviewButton As Elegant.Ui.Button
    Friend WithEvents ResetButton As Elegant.Ui.Button
    Friend WithEvents PrintSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents PrintMenu As Elegant.Ui.PopupMenu
    Friend WithEvents PrintButton As Elegant.Ui.Button
    Friend WithEvents PrintPreviewButton As Elegant.Ui.Button
    Friend WithEvents PrintSetupButton As Elegant.Ui.Button
    Friend WithEvents LayoutSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents LayoutMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ZoomInButton As Elegant.Ui.Button
    Friend WithEvents ZoomOutButton As Elegant.Ui.Button
    Friend WithEvents FitButton As Elegant.Ui.Button
    Friend WithEvents UnitDropDown As Elegant.Ui.DropDown
    Friend WithEvents UnitMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ApplyButton As Elegant.Ui.Button
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents BrepSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents BrepMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ScaleDropDown As Elegant.Ui.DropDown
    Friend WithEvents ScaleMenu As Elegant.Ui.PopupMenu
End Class
