Partial Class FRM_WaveOptions
    Inherits System.Windows.Forms.Form

End Class
