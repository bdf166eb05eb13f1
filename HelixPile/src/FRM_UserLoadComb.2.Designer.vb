Partial Class FRM_UserLoadComb
    Inherits System.Windows.Forms.Form

    Private WithEvents ElegantPanel As Elegant.Ui.Panel
End Class
