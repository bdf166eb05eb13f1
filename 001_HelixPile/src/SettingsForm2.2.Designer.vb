Partial Class SettingsForm2
    Inherits System.Windows.Forms.Form

End Class
