Partial Friend Class FootingDesignForm
    Inherits System.Windows.Forms.Form

End Class
