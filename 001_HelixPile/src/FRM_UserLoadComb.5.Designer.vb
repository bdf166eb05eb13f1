Partial Class FRM_UserLoadComb
    Inherits System.Windows.Forms.Form

End Class
