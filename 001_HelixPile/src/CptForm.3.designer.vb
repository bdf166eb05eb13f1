Partial Class CptForm
    Inherits System.Windows.Forms.Form

End Class
