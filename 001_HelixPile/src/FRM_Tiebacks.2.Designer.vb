Partial Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

End Class
