Public Class PileCapResults3D
End Class
