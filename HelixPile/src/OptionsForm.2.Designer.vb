Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
End Class
