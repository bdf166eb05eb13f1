Partial Public Class FRM_Tiebacks
    Inherits Form

End Class
