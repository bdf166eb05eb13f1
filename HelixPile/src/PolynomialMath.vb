''' <summary>
''' Evaluates a polynomial whose coefficients run from the highest power down, at one point: {2,3,1}
''' at 2 gives 2·4+3·2+1 = 15.
''' </summary>
Module PolynomialMath


    Public Function PolyVal(ByRef a() As Double, ByRef b As Double)
        Dim r As Double = 0
        For i = 0 To UBound(a)
            r = r + a(i) * (b ^ (UBound(a) - i))
        Next
        Return r
    End Function

End Module
