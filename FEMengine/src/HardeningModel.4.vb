' Integrates one plane-strain strain increment through a hardening constitutive law: it builds an
' elastic trial stress, tests it with yieldingFunction, and if it yields, pulls it back onto the
' surface in principal-stress space by a Newton solve on a plastic multiplier.
' calcPrincipalStressesWithDirs splits the trial state into principal values and three direction
' matrices. The corrected principal values are put back together with those same matrices. If the
' single-surface return breaks the descending order, a two-multiplier return on one of two
' neighbouring planes is tried, and if that also fails the stress is set to zero. Results go only
' to the Temp fields and to the ByRef Sn and Dep. snR, etot and gamap are read but never written
' here.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.[Double]

Partial Public Class HardeningModel
    Inherits constitutiveLaw

    ''' <summary>
    ''' dePS and Sn are 3x1 plane columns whose third entry pairs with index 5 of the six-component
    ''' columns. Dep is filled only at (0,0), (0,1), (1,0), (1,1) and (2,2); its other entries keep
    ''' whatever the caller passed in.
    ''' </summary>
    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim de6 As New DenseMatrix(6, 1)
        de6(0, 0) = dePS(0, 0)
        de6(1, 0) = dePS(1, 0)
        ' The third plane entry is halved when copied to index 5. Index 2 stays zero. Example:
        ' dePS(2) = 0.002 gives de6(5) = 0.001, so the trial shear grows by 2*Gur*0.001.
        de6(5, 0) = dePS(2, 0) / 2

        ' The moduli come from the stored sigma1, not from the trial stress. Gur and Kur are the
        ' usual isotropic shear and bulk moduli for Eur and vur.
        Eur = calcEur(sigma1) : Gur = Eur / 2 / (1 + vur) : Kur = Eur / 3 / (1 - 2 * vur)

        ' Only indices 0 and 1 can be nonzero, so div is their sum. Example: 0.003 and -0.001 give
        ' div = 0.002, and 0.002/3 is taken off each normal entry.
        Dim div As Double = de6(0, 0) + de6(1, 0) + de6(2, 0)
        Dim devdeps As Matrix(Of Double) = de6.Clone
        devdeps(0, 0) = devdeps(0, 0) - div / 3
        devdeps(1, 0) = devdeps(1, 0) - div / 3
        devdeps(2, 0) = devdeps(2, 0) - div / 3

        Dim dev2G As Matrix(Of Double) = devdeps.Multiply(2 * Gur)
        ' This holds Kur*div, and it is added only to the normal components.
        Dim Kdiv As Double = Kur * div
        ' Trial stress = snR + 2*Gur*(deviatoric increment) + Kur*div on indices 0 to 2. Shear
        ' entries get only the 2*Gur part.
        Dim snRtrial As Matrix(Of Double) = snR + dev2G
        snRtrial(0, 0) = snRtrial(0, 0) + Kdiv
        snRtrial(1, 0) = snRtrial(1, 0) + Kdiv
        snRtrial(2, 0) = snRtrial(2, 0) + Kdiv

        Dim Vdir1s As New DenseMatrix(3, 3)
        Dim Vdir2s As New DenseMatrix(3, 3)
        Dim Vdir3s As New DenseMatrix(3, 3)
        Call calcPrincipalStressesWithDirs(snRtrial, Vdir1s, Vdir2s, Vdir3s)

        ' These locals keep the trial values fixed through the whole return. They pair with
        ' Vdir1s, Vdir2s and Vdir3s in that order whenever stress is rebuilt.
        Dim sig3 As Double = s3 : Dim sig2 As Double = s2 : Dim sig1 As Double = s1

        ' The elastic test uses the trial sig1 for calcQa, calcE50 and calcEur, sig1 - sig3 as the
        ' deviator, and the committed gamap.
        If yieldingFunction(calcQa(sig1), calcE50(sig1), sig1 - sig3, calcEur(sig1), gamap) <= 0 Then
            ' Elastic step: the trial stress is accepted as it is, and gamapTemp is not touched.
            snRtemp = snRtrial.Clone
            etotTemp = etot.Add(de6)
            sigma1Temp = sig1
            IsYielded = False
            Sn(0, 0) = snRtemp(0, 0)
            Sn(1, 0) = snRtemp(1, 0)
            Sn(2, 0) = snRtemp(5, 0)

            ' Dep is Cel scaled by this factor, using rows and columns 0, 1 and 5 of Cel. The same
            ' pattern repeats in every branch, but there Eur is evaluated at the corrected s(0).
            Dim factor As Double = calcEur(sig1) / (1 - 2 * vur) / (1 + vur)
            Dep(0, 0) = Cel(0, 0) * factor
            Dep(0, 1) = Cel(0, 1) * factor
            Dep(1, 0) = Cel(1, 0) * factor
            Dep(1, 1) = Cel(1, 1) * factor
            Dep(2, 2) = Cel(5, 5) * factor
        Else
            ' M1, M2 and M3 equal the isotropic elastic matrix (Kur, Gur) in principal space times
            ' Mp. So sig_i - dGama*M_i is the stress after a plastic flow of dGama*Mp. Mp(1,0)
            ' stays zero.
            Dim M1 As Double = 2 * Gur * (1 + Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            Dim M2 As Double = -4 * Gur * (Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            Dim M3 As Double = 2 * Gur * (-1 + Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            Dim Mp As New DenseMatrix(3, 1) : Mp(0, 0) = 1 + Math.Sin(psi) : Mp(2, 0) = -1 + Math.Sin(psi)

            Dim dGama As Double
            ' Starting guess: linearise the change in (sig1 - sig3) - calcQa(sig1) per unit dGama,
            ' using M1 - M3 plus a term in M1. Then step slightly past that linear root.
            If calcQa(sig1) <= sig1 - sig3 Then
                dGama = -1.0000000001 * (calcQa(sig1) - (sig1 - sig3)) / (2 * (-(-M1) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + M1 - M3)
            Else
                dGama = 0
            End If
            ' With positive sig1, the guess is raised so that sig1 - dGama*M1 ends just below
            ' zero. Example: sig1 = 10, M1 = 1000 gives dGama >= 0.0100000001, so the corrected
            ' value is -1e-7.
            If sig1 > 0 Then
                dGama = Math.Max(dGama, (1.00000001 * sig1 / M1))
            End If

            Dim ddGama As Double = 0.0000000001
            Dim maxError As Double = 1000
            ' Newton iteration on f(dGama). The slope is a forward difference with step 1e-10, and
            ' the loop stops once |f| <= 1e-8.
            Do While (maxError > 0.00000001)
                ' Every argument is evaluated at the corrected stresses, and the hardening input
                ' is calcGama of the plastic increment Mp*dGama.
                Dim f0 As Double = yieldingFunction(calcQa(sig1 - dGama * M1), calcE50(sig1 - dGama * M1), sig1 - dGama * M1 - (sig3 - dGama * M3), calcEur(sig1 - dGama * M1), calcGama(Mp * dGama))
                Dim f1 As Double = yieldingFunction(calcQa(sig1 - (dGama + ddGama) * M1), calcE50(sig1 - (dGama + ddGama) * M1), sig1 - (dGama + ddGama) * M1 - (sig3 - (dGama + ddGama) * M3), calcEur(sig1 - (dGama + ddGama) * M1), calcGama(Mp * (dGama + ddGama)))
                Dim dfdgama As Double = (f1 - f0) / ddGama
                If dfdgama = 0 Then MsgBox("gg")
                dGama = dGama - f0 / dfdgama

                maxError = Math.Abs(f0)
            Loop

            Dim s(2) As Double
            s(0) = sig1 - dGama * M1
            s(1) = sig2 - dGama * M2
            s(2) = sig3 - dGama * M3

            ' The single-plane result is kept only if the corrected values stay in descending
            ' order.
            If s(0) >= s(1) And s(1) >= s(2) Then

                ' The trial directions are reused with the new principal values. The result is
                ' read at indices 0, 1 and 5, just like snRtrial.
                snRtemp = voigtToNormal(Vdir1s * s(0) + Vdir2s * s(1) + Vdir3s * s(2))
                etotTemp = etot.Add(de6)

                gamapTemp = calcGama(dGama * Mp)
                sigma1Temp = s(0)

                Sn(0, 0) = snRtemp(0, 0)
                Sn(1, 0) = snRtemp(1, 0)
                Sn(2, 0) = snRtemp(5, 0)

                Dim factor As Double = calcEur(s(0)) / (1 - 2 * vur) / (1 + vur)
                Dep(0, 0) = Cel(0, 0) * factor
                Dep(0, 1) = Cel(0, 1) * factor
                Dep(1, 0) = Cel(1, 0) * factor
                Dep(1, 1) = Cel(1, 1) * factor
                Dep(2, 2) = Cel(5, 5) * factor
            Else
                ' fa tests the pair (s(0), s(1)) and fb tests the pair (s(1), s(2)) at the
                ' corrected values. The branch taken depends on which one is still violated.
                Dim fa As Object = yieldingFunction(calcQa(s(0)), calcE50(s(0)), s(0) - s(1), calcEur(s(0)), calcGama(dGama * Mp))
                Dim fb As Object = yieldingFunction(calcQa(s(1)), calcE50(s(1)), s(1) - s(2), calcEur(s(1)), calcGama(dGama * Mp))
                If fa > 0 And fb <= 0 Then
                    ' Second plane, between the first and second principal values. Elasticity
                    ' times MpB gives (M1, M3, M2), which is why s(1) and s(2) use M3 and M2
                    ' swapped for dGamB1.
                    Dim MpB As New DenseMatrix(3, 1) : MpB(0, 0) = 1 + Math.Sin(psi) : MpB(1, 0) = -1 + Math.Sin(psi)
                    Dim dGamA1, dGamB1 As Double
                    Dim f0a, f0b As Double
                    Dim dfaa, dfab, dfba, dfbb
                    ' The guess solves pb*A + pa*B = bb and pa*A + pb*B = aa. It then negates and
                    ' scales both, like the single-plane guess.
                    If calcQa(sig1) <= sig1 - sig3 Or calcQa(sig1) <= sig1 - sig2 Then
                        Dim aa = calcQa(sig1) - (sig1 - sig3) : Dim bb = calcQa(sig1) - (sig1 - sig2)
                        Dim pa As Double = 2 * (-(-M1) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + M1 - M3 : Dim pb As Double = 2 * (-(-M1) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + M1 - M2
                        dGamB1 = (aa - (pa * bb / pb)) / (pb - pa ^ 2 / pb)
                        dGamA1 = (bb - pa * dGamB1) / pb
                        dGamA1 = -1.0000000001 * dGamA1
                        dGamB1 = -1.0000000001 * dGamB1
                    Else
                        dGamA1 = 0
                        dGamB1 = 0
                    End If

                    ddGama = 0.0000000001
                    maxError = 1000
                    Do While (maxError > 0.00000001)
                        ' f0a uses deviator s(0) - s(2), and f0b uses s(0) - s(1). Both use calcQa
                        ' of the corrected first value and calcGama of the combined plastic
                        ' increment.
                        f0a = yieldingFunction(calcQa(sig1 - (dGamA1 + dGamB1) * M1), calcE50(sig1 - (dGamA1 + dGamB1) * M1), sig1 - (dGamA1 + dGamB1) * M1 - (sig3 - dGamA1 * M3 - dGamB1 * M2), calcEur(sig1 - (dGamA1 + dGamB1) * M1), calcGama(dGamA1 * Mp + dGamB1 * MpB))
                        f0b = yieldingFunction(calcQa(sig1 - (dGamA1 + dGamB1) * M1), calcE50(sig1 - (dGamA1 + dGamB1) * M1), sig1 - (dGamA1 + dGamB1) * M1 - (sig2 - dGamA1 * M2 - dGamB1 * M3), calcEur(sig1 - (dGamA1 + dGamB1) * M1), calcGama(dGamA1 * Mp + dGamB1 * MpB))

                        ' Forward-difference Jacobian: dfaa and dfab are f0a's slopes in A and B,
                        ' and dfba and dfbb are f0b's slopes.
                        dfaa = (yieldingFunction(calcQa(sig1 - (dGamA1 + ddGama + dGamB1) * M1), calcE50(sig1 - (dGamA1 + ddGama + dGamB1) * M1), sig1 - (dGamA1 + ddGama + dGamB1) * M1 - (sig3 - (dGamA1 + ddGama) * M3 - dGamB1 * M2), calcEur(sig1 - (dGamA1 + ddGama + dGamB1) * M1), calcGama((dGamA1 + ddGama) * Mp + dGamB1 * MpB)) - f0a) / ddGama
                        dfab = (yieldingFunction(calcQa(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), calcE50(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1 - (sig3 - dGamA1 * M3 - (dGamB1 + ddGama) * M2), calcEur(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), calcGama(dGamA1 * Mp + (dGamB1 + ddGama) * MpB)) - f0a) / ddGama
                        dfba = (yieldingFunction(calcQa(sig1 - (dGamA1 + ddGama + dGamB1) * M1), calcE50(sig1 - (dGamA1 + ddGama + dGamB1) * M1), sig1 - (dGamA1 + ddGama + dGamB1) * M1 - (sig2 - (dGamA1 + ddGama) * M2 - dGamB1 * M3), calcEur(sig1 - (dGamA1 + ddGama + dGamB1) * M1), calcGama((dGamA1 + ddGama) * Mp + dGamB1 * MpB)) - f0b) / ddGama
                        dfbb = (yieldingFunction(calcQa(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), calcE50(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1 - (sig2 - dGamA1 * M2 - (dGamB1 + ddGama) * M3), calcEur(sig1 - (dGamA1 + (dGamB1 + ddGama)) * M1), calcGama(dGamA1 * Mp + (dGamB1 + ddGama) * MpB)) - f0b) / ddGama

                        ' Solves the 2x2 Newton system by elimination with dfba as pivot. dGa is
                        ' the step in B, and A's step follows from the second row.
                        Dim dGa As Double = (f0a - dfaa * f0b / dfba) / (dfab - dfaa * dfbb / dfba)
                        dGamA1 = dGamA1 - (f0b - dfbb * dGa) / dfba
                        dGamB1 = dGamB1 - dGa

                        ' Convergence uses the Euclidean norm of both yield values against 1e-8.
                        maxError = Math.Sqrt(f0a ^ 2 + f0b ^ 2)
                    Loop

                    s(0) = sig1 - (dGamA1 + dGamB1) * M1
                    s(1) = sig2 - dGamA1 * M2 - dGamB1 * M3
                    s(2) = sig3 - dGamA1 * M3 - dGamB1 * M2

                    ' Order is accepted with a tolerance of 1e-6, so nearly equal values left by
                    ' the two-surface return still count as sorted.
                    If s(0) - s(1) >= -0.000001 And s(1) - s(2) >= -0.000001 Then

                        snRtemp = voigtToNormal(Vdir1s * s(0) + Vdir2s * s(1) + Vdir3s * s(2))
                        etotTemp = etot.Add(de6)

                        gamapTemp = calcGama(dGamA1 * Mp + dGamB1 * MpB)
                        sigma1Temp = s(0)

                        Sn(0, 0) = snRtemp(0, 0)
                        Sn(1, 0) = snRtemp(1, 0)
                        Sn(2, 0) = snRtemp(5, 0)

                        Dim factor As Double = calcEur(s(0)) / (1 - 2 * vur) / (1 + vur)
                        Dep(0, 0) = Cel(0, 0) * factor
                        Dep(0, 1) = Cel(0, 1) * factor
                        Dep(1, 0) = Cel(1, 0) * factor
                        Dep(1, 1) = Cel(1, 1) * factor
                        Dep(2, 2) = Cel(5, 5) * factor
                    Else

                        ' Fallback: dGam3 equals div, the stress is zeroed, and gamapTemp grows by
                        ' div/sin(psi). sigma1Temp becomes 0, so Eur for Dep is evaluated at zero.
                        Dim dGam3 As Double = Kdiv / Kur
                        s(0) = 0 : s(1) = 0 : s(2) = 0
                        snRtemp = snRtemp * 0
                        etotTemp = etot.Add(de6)
                        gamapTemp = gamap + dGam3 / Math.Sin(psi)
                        sigma1Temp = s(0)

                        Sn(0, 0) = snRtemp(0, 0)
                        Sn(1, 0) = snRtemp(1, 0)
                        Sn(2, 0) = snRtemp(5, 0)

                        Dim factor As Double = calcEur(s(0)) / (1 - 2 * vur) / (1 + vur)
                        Dep(0, 0) = Cel(0, 0) * factor
                        Dep(0, 1) = Cel(0, 1) * factor
                        Dep(1, 0) = Cel(1, 0) * factor
                        Dep(1, 1) = Cel(1, 1) * factor
                        Dep(2, 2) = Cel(5, 5) * factor
                    End If

                ElseIf fb > 0 And fa <= 0 Then
                    ' Elasticity times MpC gives (M2, M1, M3): the first and second principal
                    ' values swap roles for dGamB2, and the third gets M3 from both multipliers.
                    Dim MpC As New DenseMatrix(3, 1) : MpC(1, 0) = 1 + Math.Sin(psi) : MpC(2, 0) = -1 + Math.Sin(psi)
                    Dim dGamA2, dGamB2 As Double
                    Dim f0a, f0b As Double
                    Dim dfaa, dfab, dfba, dfbb
                    ' Same guess as the other corner, but with bb and pb built from sig2, M2 and
                    ' M3 for the plane between the second and third values.
                    If calcQa(sig1) <= sig1 - sig3 Or calcQa(sig2) <= sig2 - sig3 Then
                        Dim aa = calcQa(sig1) - (sig1 - sig3) : Dim bb = calcQa(sig2) - (sig2 - sig3)
                        Dim pa As Double = 2 * (-(-M1) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + M1 - M3 : Dim pb As Double = 2 * (-(-M2) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + M2 - M3
                        dGamB2 = (aa - (pa * bb / pb)) / (pb - pa ^ 2 / pb)
                        dGamA2 = (bb - pa * dGamB2) / pb
                        dGamA2 = -1.0000000001 * dGamA2
                        dGamB2 = -1.0000000001 * dGamB2
                    Else
                        dGamA2 = 0
                        dGamB2 = 0
                    End If

                    ddGama = 0.0000000001
                    maxError = 1000
                    Do While (maxError > 0.00000001)
                        ' f0a tests s(0) - s(2) with calcQa(s(0)). f0b tests s(1) - s(2) with
                        ' calcQa(s(1)).
                        f0a = yieldingFunction(calcQa(sig1 - dGamA2 * M1 - dGamB2 * M2), calcE50(sig1 - dGamA2 * M1 - dGamB2 * M2), sig1 - dGamA2 * M1 - dGamB2 * M2 - (sig3 - (dGamA2 + dGamB2) * M3), calcEur(sig1 - dGamA2 * M1 - dGamB2 * M2), calcGama(dGamA2 * Mp + dGamB2 * MpC))
                        f0b = yieldingFunction(calcQa(sig2 - dGamA2 * M2 - dGamB2 * M1), calcE50(sig2 - dGamA2 * M2 - dGamB2 * M1), sig2 - dGamA2 * M2 - dGamB2 * M1 - (sig3 - (dGamA2 + dGamB2) * M3), calcEur(sig2 - dGamA2 * M2 - dGamB2 * M1), calcGama(dGamA2 * Mp + dGamB2 * MpC))

                        dfaa = (yieldingFunction(calcQa(sig1 - (dGamA2 + ddGama) * M1 - dGamB2 * M2), calcE50(sig1 - (dGamA2 + ddGama) * M1 - dGamB2 * M2), sig1 - (dGamA2 + ddGama) * M1 - dGamB2 * M2 - (sig3 - (dGamA2 + ddGama + dGamB2) * M3), calcEur(sig1 - (dGamA2 + ddGama) * M1 - dGamB2 * M2), calcGama((dGamA2 + ddGama) * Mp + dGamB2 * MpC)) - f0a) / ddGama
                        dfab = (yieldingFunction(calcQa(sig1 - dGamA2 * M1 - (dGamB2 + ddGama) * M2), calcE50(sig1 - dGamA2 * M1 - (dGamB2 + ddGama) * M2), sig1 - dGamA2 * M1 - (dGamB2 + ddGama) * M2 - (sig3 - (dGamA2 + (dGamB2 + ddGama)) * M3), calcEur(sig1 - dGamA2 * M1 - (dGamB2 + ddGama) * M2), calcGama(dGamA2 * Mp + (dGamB2 + ddGama) * MpC)) - f0a) / ddGama
                        dfba = (yieldingFunction(calcQa(sig2 - (dGamA2 + ddGama) * M2 - dGamB2 * M1), calcE50(sig2 - (dGamA2 + ddGama) * M2 - dGamB2 * M1), sig2 - (dGamA2 + ddGama) * M2 - dGamB2 * M1 - (sig3 - (dGamA2 + ddGama + dGamB2) * M3), calcEur(sig2 - (dGamA2 + ddGama) * M2 - dGamB2 * M1), calcGama((dGamA2 + ddGama) * Mp + dGamB2 * MpC)) - f0b) / ddGama
                        dfbb = (yieldingFunction(calcQa(sig2 - dGamA2 * M2 - (dGamB2 + ddGama) * M1), calcE50(sig2 - dGamA2 * M2 - (dGamB2 + ddGama) * M1), sig2 - dGamA2 * M2 - (dGamB2 + ddGama) * M1 - (sig3 - (dGamA2 + (dGamB2 + ddGama)) * M3), calcEur(sig2 - dGamA2 * M2 - (dGamB2 + ddGama) * M1), calcGama(dGamA2 * Mp + (dGamB2 + ddGama) * MpC)) - f0b) / ddGama

                        ' Same elimination as the other corner, giving the Newton steps for dGamA2
                        ' and dGamB2.
                        Dim dGa As Double = (f0a - dfaa * f0b / dfba) / (dfab - dfaa * dfbb / dfba)
                        dGamA2 = dGamA2 - (f0b - dfbb * dGa) / dfba
                        dGamB2 = dGamB2 - dGa

                        maxError = Math.Sqrt(f0a ^ 2 + f0b ^ 2)
                    Loop

                    ' Principal values after both flows. The order check below decides between
                    ' this result and the zero-stress fallback.
                    s(0) = sig1 - dGamA2 * M1 - dGamB2 * M2
                    s(1) = sig2 - dGamA2 * M2 - dGamB2 * M1
                    s(2) = sig3 - (dGamA2 + dGamB2) * M3

                    If s(0) - s(1) >= -0.000001 And s(1) - s(2) >= -0.000001 Then

                        snRtemp = voigtToNormal(Vdir1s * s(0) + Vdir2s * s(1) + Vdir3s * s(2))
                        etotTemp = etot.Add(de6)

                        gamapTemp = calcGama(dGamA2 * Mp + dGamB2 * MpC)
                        sigma1Temp = s(0)

                        Sn(0, 0) = snRtemp(0, 0)
                        Sn(1, 0) = snRtemp(1, 0)
                        Sn(2, 0) = snRtemp(5, 0)

                        Dim factor As Double = calcEur(s(0)) / (1 - 2 * vur) / (1 + vur)
                        Dep(0, 0) = Cel(0, 0) * factor
                        Dep(0, 1) = Cel(0, 1) * factor
                        Dep(1, 0) = Cel(1, 0) * factor
                        Dep(1, 1) = Cel(1, 1) * factor
                        Dep(2, 2) = Cel(5, 5) * factor
                    Else

                        Dim dGam3 As Double = Kdiv / Kur
                        s(0) = 0 : s(1) = 0 : s(2) = 0
                        snRtemp = snRtemp * 0
                        etotTemp = etot.Add(de6)
                        gamapTemp = gamap + dGam3 / Math.Sin(psi)
                        sigma1Temp = s(0)

                        Sn(0, 0) = snRtemp(0, 0)
                        Sn(1, 0) = snRtemp(1, 0)
                        Sn(2, 0) = snRtemp(5, 0)

                        Dim factor As Double = calcEur(s(0)) / (1 - 2 * vur) / (1 + vur)
                        Dep(0, 0) = Cel(0, 0) * factor
                        Dep(0, 1) = Cel(0, 1) * factor
                        Dep(1, 0) = Cel(1, 0) * factor
                        Dep(1, 1) = Cel(1, 1) * factor
                        Dep(2, 2) = Cel(5, 5) * factor
                    End If
                Else
                    ' Reached when fa and fb are both positive or both non-positive. Sn, Dep and
                    ' every Temp field are left unchanged.
                    MsgBox("Sn,trial out of criterion.")
                End If
            End If
        End If

    End Sub
End Class
