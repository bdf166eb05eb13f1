Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

End Class
