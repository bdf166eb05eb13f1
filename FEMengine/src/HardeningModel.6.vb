' Evaluates a hyperbolic stress-strain law on top of constitutiveLaw. calcE50, calcEur and calcQa
' turn a principal stress into stress-dependent stiffnesses and an asymptotic deviator from the
' fields c, phi, E50ref, Eurref and sigmaref, and yieldingFunction combines them with the deviator
' q and the accumulated shear gp. calcGama adds the largest of the first three strain increments
' to gamap. calcPrincipalStressesWithDirs writes the shared fields I1, I2, I3, f, s1, s2 and s3
' and fills the three direction matrices passed to it.
Partial Public Class HardeningModel
    Inherits constitutiveLaw


    Public Sub MohrCoulombCriterion()


    End Sub
    Function yieldingFunction(ByRef qa, ByRef E50, ByRef q, ByRef Eur, ByRef gp)
        ' At or beyond qa the hyperbola's denominator would reach zero or turn negative, so 1 is
        ' returned. Otherwise, with qa=100, E50=1000, q=50, Eur=3000 and gp=0, the result is
        ' 0.1-0.0333=0.0667.
        If (q >= qa) Then
            yieldingFunction = 1
        Else
            yieldingFunction = ((qa / E50 * q) / (qa - q)) - ((2 * q) / Eur) - gp
        End If

    End Function
    Function calcE50(ByVal sigma1)
        ' Compression is negative, so -sigma1 grows with confinement. The 0.001 keeps the
        ' denominator nonzero when sigmaref+c/tan(phi) is zero.
        calcE50 = (E50ref * (-sigma1 + c / Math.Tan(phi))) / (sigmaref + 0.001 + c / Math.Tan(phi))
    End Function
    Function calcEur(ByVal sigma1)
        calcEur = (Eurref * (-sigma1 + c / Math.Tan(phi))) / (sigmaref + 0.001 + c / Math.Tan(phi))
    End Function
    Function calcQa(ByVal sigma1)
        ' Mohr-Coulomb triaxial deviator divided by 0.9, so qa lies above that limit.
        calcQa = 2 * (-sigma1 * Math.Sin(phi) + c * Math.Cos(phi)) / (1 - Math.Sin(phi)) / 0.9
    End Function
    Function calcGama(ByVal dep)

        ' Start value below any expected increment. With dep=(0.001,-0.002,0.0005) the result is
        ' gamap+0.002.
        Dim gamas As Double = -10000
        For i As Integer = 0 To 2
            gamas = Math.Max(gamas, dep(i, 0))
        Next
        calcGama = gamap + 2 * gamas

    End Function
    Sub calcPrincipalStressesWithDirs(ByRef s, ByRef Dir1, ByRef Dir2, ByRef Dir3)

        ' Rounding lets nearly equal normal stresses pass the exact equality tests below.
        s(0, 0) = Math.Round(s(0, 0), 6)
        s(1, 0) = Math.Round(s(1, 0), 6)
        s(2, 0) = Math.Round(s(2, 0), 6)
        'Calculate invariants
        I1 = s(0, 0) + s(1, 0) + s(2, 0)

        I2 = s(0, 0) * s(1, 0) + s(1, 0) * s(2, 0) + s(2, 0) * s(0, 0) - s(3, 0) ^ 2 - s(4, 0) ^ 2 - s(5, 0) ^ 2
        I3 = s(0, 0) * s(1, 0) * s(2, 0) + 2 * s(3, 0) * s(4, 0) * s(5, 0) - s(0, 0) * s(3, 0) ^ 2 - s(1, 0) * s(4, 0) ^ 2 - s(2, 0) * s(5, 0) ^ 2

        ' Discriminant of the characteristic cubic: it is near zero when two or three roots
        ' coincide.
        Dim delta As Double = 18 * CDbl(I1) * I2 * I3 - 4 * I1 ^ 3 * I3 + I1 ^ 2 * I2 ^ 2 - 4 * I2 ^ 3 - 27 * I3 ^ 2

        'Special Cases
        If ((Math.Abs(delta) < 0.00000001) Or (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0)) Then
            Dim delta2 As Double = I1 ^ 2 - 3 * I2
            If ((Math.Abs(delta2) < 0.00000001) Or (s(0, 0) = s(1, 0) And s(0, 0) = s(2, 0) And s(3, 0) = 0 And s(4, 0) = 0 And s(5, 0) = 0)) Then
                s1 = I1 / 3
                s2 = I1 / 3
                s3 = I1 / 3

            Else
                ' Closed form for the double and the single root. The swap leaves the larger value
                ' in s1.
                s1 = (-9 * I3 + I1 * I2) / 2 / delta2
                s2 = s1
                s3 = (-4 * I1 * I2 + 9 * I3 + I1 ^ 3) / delta2
                If s1 < s3 Then
                    s1 = s3
                    s3 = s2
                End If
            End If
            'General case
        Else

            ' Clamping keeps Acos from returning NaN when rounding pushes the ratio just past ±1.
            f = 1.0 / 3.0 * Math.Acos(Math.Max(-1, Math.Min(1, (2 * I1 ^ 3 - 9 * I1 * I2 + 27 * I3) / (2 * (I1 ^ 2 - 3 * I2) ^ (3 / 2)))))

            s1 = I1 / 3 + 2.0 / 3.0 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f)
            s2 = I1 / 3 + 2.0 / 3.0 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - 2.0 / 3.0 * Math.PI)
            s3 = I1 / 3 + 2.0 / 3.0 * Math.Sqrt(I1 ^ 2 - 3 * I2) * Math.Cos(f - 4.0 / 3.0 * Math.PI)

        End If


        If s1 = s2 And s2 = s3 Then

            '3 identical eigenvalues => Hydrostatic loading
            Dir1(0, 0) = 1
            Dir2(1, 1) = 1
            Dir3(2, 2) = 1

        Else
            Dim m As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
            m(0, 0) = s(0, 0)
            m(1, 1) = s(1, 0)
            m(2, 2) = s(2, 0)
            m(1, 2) = s(3, 0)
            m(2, 1) = s(3, 0)
            m(0, 2) = s(4, 0)
            m(2, 0) = s(4, 0)
            m(0, 1) = s(5, 0)
            m(1, 0) = s(5, 0)

            If s1 = s2 Then
                ' Projection onto the single root's eigenspace. Its denominator is the cubic's
                ' derivative there, which is nonzero because the root is simple.
                Dir3 = 1 / (3 * s3 ^ 2 - 2 * I1 * s3 + I2) * (m * m - (I1 - s3) * m + (I2 - s3 * (I1 - s3)) * ConstantValues.IdentityV3)
                Dir1(2, 2) = 1
                Dir2(1, 1) = 1
            ElseIf s1 = s3 Then
                Dir2 = 1 / (3 * s2 ^ 2 - 2 * I1 * s2 + I2) * (m * m - (I1 - s2) * m + (I2 - s2 * (I1 - s2)) * ConstantValues.IdentityV3)
                Dir1(2, 2) = 1
                Dir3(0, 0) = 1
            ElseIf s3 = s2 Then
                Dir1 = 1 / (3 * s1 ^ 2 - 2 * I1 * s1 + I2) * (m * m - (I1 - s1) * m + (I2 - s1 * (I1 - s1)) * ConstantValues.IdentityV3)
                Dir2(1, 1) = 1
                Dir3(0, 0) = 1
            Else
                ' All roots are distinct, so each matrix is the projection for its own eigenvalue.
                Dir1 = 1 / (3 * s1 ^ 2 - 2 * I1 * s1 + I2) * (m * m - (I1 - s1) * m + (I2 - s1 * (I1 - s1)) * ConstantValues.IdentityV3)
                Dir2 = 1 / (3 * s2 ^ 2 - 2 * I1 * s2 + I2) * (m * m - (I1 - s2) * m + (I2 - s2 * (I1 - s2)) * ConstantValues.IdentityV3)
                Dir3 = 1 / (3 * s3 ^ 2 - 2 * I1 * s3 + I2) * (m * m - (I1 - s3) * m + (I2 - s3 * (I1 - s3)) * ConstantValues.IdentityV3)

            End If

        End If

    End Sub

End Class
