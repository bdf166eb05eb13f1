Partial Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

End Class
