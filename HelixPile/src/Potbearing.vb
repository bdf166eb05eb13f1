Public Class potbearing

    Public FrictionCoefficient As Double = 0.08
    Public StiffnessZ As Double
    Public Kinitial As Double = 40030
    Public Kfree As Double = 5500

End Class
