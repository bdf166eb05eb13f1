Partial Friend Class SettingsForm2
    Inherits System.Windows.Forms.Form

    Private WithEvents OkButton As Elegant.Ui.Button
    Private Shadows WithEvents CancelButton As Elegant.Ui.Button
End Class
