' Copies each temporary trial field into its matching stored field, so the values held in the
' temporaries become the model's stored state.
Imports System.Math
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Partial Public Class HardeningModel

    Inherits constitutiveLaw

    Public Overrides Sub update()
        ep = eptemp.Clone
        snR = snRtemp.Clone
        etot = etotTemp.Clone
        sigma1 = sigma1Temp
        gamap = gamapTemp
    End Sub

End Class
