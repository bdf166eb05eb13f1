Public Class FEanchor3D
End Class
