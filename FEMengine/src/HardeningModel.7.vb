Imports System.Math

Partial Public Class HardeningModel
    Inherits constitutiveLaw
    Public Sub calcPrincipalStresses(ByRef s As Object)
        '----------------------------------------------------------------------------------------------
        'this function calculates the principal stresses based on the stress invariants
        'Nx3 uses I1, I2, I3 but it is N/mm2 instead of N/m2.
        'Hence the large numbers in the calculation of f.
        'A consequence is that there are rounding errors, that's why I introduced the round function.
        '----------------------------------------------------------------------------------------------
        s(0, 0) = Math.Round(s(0, 0), 6)
        s(1, 0) = Math.Round(s(1, 0), 6)
        s(2, 0) = Math.Round(s(2, 0), 6)
        I1 = CType(s(0, 0) + s(1, 0) + s(2, 0), Decimal)
        I2 = CType(s(0, 0) * s(1, 0) + s(1, 0) * s(2, 0) + s(2, 0) * s(0, 0) - s(3, 0) ^ 2 - s(4, 0) ^ 2 - s(5, 0) ^ 2, Decimal)
        I3 = CType(s(0, 0) * s(1, 0) * s(2, 0) + 2 * s(3, 0) * s(4, 0) * s(5, 0) - s(0, 0) * s(3, 0) ^ 2 - s(1, 0) * s(4, 0) ^ 2 - s(2, 0) * s(5, 0) ^ 2, Decimal)
        ' v is the discriminant of the characteristic cubic. A value near zero means at least two
        ' principal stresses coincide, so the trigonometric branch is skipped.
        Dim v As Double = 18 * CDbl(I1) * I2 * I3 - 4 * (I1 ^ 3) * I3 + (I1 ^ 2) * (I2 ^ 2) - 4 * (I2 ^ 3) - 27 * (I3 ^ 2)
        If System.Math.Abs(v) < 1.0E-08 Or (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
            Dim g As Double = I1 ^ 2 - 3 * I2
            ' For roots a, a, b, g equals (a-b)^2, so g near zero means all three roots are equal.
            If System.Math.Abs(g) < 1.0E-08 Or (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0) Then
                s1 = I1 / 3
                s2 = I1 / 3
                s3 = I1 / 3
            Else
                ' For double root a and single root b, (I1*I2-9*I3)/2 = a*(a-b)^2, so dividing by
                ' g leaves a.
                s1 = CType((-9 * I3 + I1 * I2) / 2, Double) / g
                s2 = s1
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / g
                ' Swap so that s1 holds the larger value and s3 the smaller.
                If s1 < s3 Then
                    s1 = s3
                    s3 = s2
                End If
            End If
        Else
            ' The clamp keeps Acos defined when rounding pushes the ratio past ±1. Example: normal
            ' stresses 3, 2, 1 with no shear give I1=6, I2=11, I3=6, a ratio of 0 and f=pi/6.
            f = 1 / 3 * Acos(Max(-1, Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ 1.5))))
            ' Because f lies in [0, pi/3], the results come out ordered with s1 >= s2 >= s3. In
            ' the example, s1 = 2 + 2/3*sqrt(3)*cos(pi/6) = 3.
            s1 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f)
            s2 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - 120 / 180 * PI)
            s3 = I1 / 3 + 2 / 3 * Sqrt(I1 ^ 2 - 3 * I2) * Cos(f - 240 / 180 * PI)
        End If
    End Sub
End Class
