' Declares the form's Elegant.Ui buttons, drop-down and toggle buttons as WithEvents fields, so
' handlers can attach to them through Handles clauses. Assigning a new instance to any of these
' fields hooks it to those handlers and unhooks the previous instance.
Partial Class SettingsForm2
    Inherits System.Windows.Forms.Form

    Private WithEvents ResetViewButton As Elegant.Ui.Button
    Private WithEvents UpdateButton As Elegant.Ui.Button
    Private WithEvents MenuButton1 As Elegant.Ui.Button
    Private WithEvents MenuButton2 As Elegant.Ui.Button
    ''' <summary>
    ''' The drop-down is the only member here that is neither a Button nor a ToggleButton, so its
    ''' handlers must match the DropDown's own event signatures.
    ''' </summary>
    Private WithEvents ActionsDropDown As Elegant.Ui.DropDown
    Private WithEvents MenuButton3 As Elegant.Ui.Button
    Private WithEvents MenuButton4 As Elegant.Ui.Button
    Private WithEvents MenuButton5 As Elegant.Ui.Button
    Private WithEvents MenuButton6 As Elegant.Ui.Button
    Private WithEvents MenuButton7 As Elegant.Ui.Button
    Private WithEvents FirstToggle As Elegant.Ui.ToggleButton
    Private WithEvents SecondToggle As Elegant.Ui.ToggleButton
    Private WithEvents ThirdToggle As Elegant.Ui.ToggleButton
    Private WithEvents MenuButton8 As Elegant.Ui.Button
    Private WithEvents NavigationButton As Elegant.Ui.Button
    Private WithEvents FooterButton As Elegant.Ui.Button
    Private WithEvents GroupsResetButton As Elegant.Ui.Button
    Private WithEvents GroupsAddButton As Elegant.Ui.Button
    Private WithEvents ListsUpdateButton As Elegant.Ui.Button
    Private WithEvents ListsAddButton As Elegant.Ui.Button
    Private WithEvents NotesUpdateButton As Elegant.Ui.Button
End Class
