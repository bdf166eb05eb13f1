Partial Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

End Class
