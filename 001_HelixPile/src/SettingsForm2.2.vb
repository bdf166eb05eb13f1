Partial Class SettingsForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Elegant.Ui controls are Private, while the standard controls are Friend. Other types in
    ''' the assembly can reach the standard controls but not these. Widening their access would
    ''' expose them as well.
    ''' </summary>
    Private WithEvents firstElegantButton As Elegant.Ui.Button
    Private WithEvents resetButton As Elegant.Ui.Button
    Private WithEvents closeButton As Elegant.Ui.Button
    Private WithEvents fourthElegantButton As Elegant.Ui.Button
    Private WithEvents dropDown As Elegant.Ui.DropDown
    Private WithEvents fifthElegantButton As Elegant.Ui.Button
    Private WithEvents exportButton As Elegant.Ui.Button
    Private WithEvents importButton As Elegant.Ui.Button
    Private WithEvents copyButton As Elegant.Ui.Button
    Private WithEvents ninthElegantButton As Elegant.Ui.Button
    Private WithEvents boldToggle As Elegant.Ui.ToggleButton
    Private WithEvents italicToggle As Elegant.Ui.ToggleButton
    Private WithEvents thirdToggleButton As Elegant.Ui.ToggleButton
    Private WithEvents saveButton As Elegant.Ui.Button
    Private WithEvents deleteButton As Elegant.Ui.Button
    Private WithEvents addButton As Elegant.Ui.Button
    Private WithEvents editButton As Elegant.Ui.Button
    Private WithEvents fourteenthElegantButton As Elegant.Ui.Button
    Private WithEvents fifteenthElegantButton As Elegant.Ui.Button
    Private WithEvents refreshButton As Elegant.Ui.Button
    Private WithEvents browseButton As Elegant.Ui.Button
End Class
