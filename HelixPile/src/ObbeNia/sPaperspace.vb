' Holds paper width and height, plus an IsLayoutActive flag that starts False.
Namespace ObbeNia
Public Class sPaperspace
    Friend width As Double
    Friend height As Double
    Friend IsLayoutActive As Boolean = False

End Class
End Namespace
