' Performs a stress update for one 3D strain increment: it splits the increment into volumetric
' and deviatoric parts, builds an elastic trial stress from the stored stress snR with moduli from
' calcEur, and tests the trial in principal-stress space with yieldingFunction. An admissible
' trial is kept as it is. Otherwise a Newton iteration on one plastic multiplier pulls the
' principal stresses back. When a second stress pair also violates yieldingFunction, the iteration
' runs on two multipliers instead. Results go to the ByRef arguments Sn and Dep and to the fields
' snRtemp, etotTemp, gamapTemp and sigma1Temp; snR, etot and gamap are only read.
Imports System.Math
Imports MathNet
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Public Class HardeningModel
    Inherits constitutiveLaw
    ''' <summary>
    ''' Takes a six-component strain increment dePS and writes the updated stress to Sn and the
    ''' tangent matrix to Dep; dePS itself is not modified here.
    ''' </summary>
    Public Overrides Sub CalculationDepSn3D(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)

        ' Principal stresses after the plastic return; they are only filled in the yielding
        ' branches.
        Dim _sigma1, _sigma2, _sigma3 As Double
        Dim deRC As DenseMatrix = New DenseMatrix(6, 1), s1 As Double, s2 As Double, s3 As Double
        deRC(0, 0) = dePS(0, 0)
        deRC(1, 0) = dePS(1, 0)
        deRC(2, 0) = dePS(2, 0)
        ' Halving the three shear components turns engineering shear strains into tensor shear
        ' strains, so the 2*Gur product below gives shear stress G*gamma.
        deRC(3, 0) = dePS(3, 0) / 2.0
        deRC(4, 0) = dePS(4, 0) / 2.0
        deRC(5, 0) = dePS(5, 0) / 2.0

        ' The moduli are taken from the field sigma1 and not from the principal values computed
        ' below, so they reflect the state at the start of the increment.
        Eur = calcEur(sigma1)
        ' These are the usual isotropic relations; for example, Eur = 20000 and vur = 0.2 give Gur
        ' = 8333.3 and Kur = 11111.1.
        Gur = Eur / 2.0 / (1.0 + vur)
        Kur = Eur / 3.0 / (1.0 - 2 * vur)

        Dim lamda, p As Double

        Dim deVol As Double = deRC(0, 0) + deRC(1, 0) + deRC(2, 0)
        Dim deDev As Matrix(Of Double) = deRC.Clone
        ' Removing a third of the volumetric strain from each normal component leaves the
        ' deviatoric part; for example, (0.001, 0, 0) gives deVol = 0.001 and deviatoric normals
        ' (0.000667, -0.000333, -0.000333).
        deDev(0, 0) = deDev(0, 0) - deVol / 3
        deDev(1, 0) = deDev(1, 0) - deVol / 3
        deDev(2, 0) = deDev(2, 0) - deVol / 3

        Dim deSigma0C As Matrix(Of Double) = deDev.Multiply(2.0 * Gur)

        p = Kur * deVol

        ' The trial stress is the stored stress plus 2*Gur times the deviatoric increment, with
        ' the pressure change Kur*deVol added only to the three normal components.
        Dim sigma0C As Matrix(Of Double) = snR + deSigma0C
        sigma0C(0, 0) += p
        sigma0C(1, 0) += p
        sigma0C(2, 0) += p

        Dim sigma0P As DenseMatrix = New DenseMatrix(3, 3)
        Dim sigma0V As DenseMatrix = New DenseMatrix(3, 3)
        Dim sigma0R As DenseMatrix = New DenseMatrix(3, 3)
        ' The three 3x3 matrices receive one matrix per principal direction, which is why the
        ' returned stresses can later be rebuilt as a weighted sum of them.
        Call calcPrincipalStressesWithDirs(sigma0C, sigma0P, sigma0V, sigma0R)
        ' The locals are copied from the instance fields after the call, so they hold whatever
        ' values that call left there.
        s3 = Me.s3
        s2 = Me.s2
        s1 = Me.s1

        ' The trial is checked against the committed gamap. The stress difference passed in is s1
        ' - s3.
        Dim yieldfunvalue = Me.yieldingFunction(Me.calcQa(s1), Me.calcE50(s1), s1 - s3, Me.calcEur(s1), Me.gamap)

        ' With positive s1 only lamda is computed; Sn, Dep and the temporary fields keep the
        ' values they had before the call.
        If s1 > 0 Then
            lamda = p / Kur
        Else
            If yieldfunvalue <= 0 Then
                'elastic
                snRtemp = sigma0C.Clone
                etotTemp = etot.Add(deRC)
                sigma1Temp = s1
                Me.IsYielded = False
                Sn = sigma0C.Clone
                ' Cel is scaled by calcEur(s1)/((1-2*vur)*(1+vur)); Eur = 20000 and vur = 0.2 give
                ' a factor of 27777.8.
                Dep = Cel * CDbl(calcEur(s1) / (1 - 2 * vur) / (1 + vur))
            Else
                ' a1, a2 and a3 are the elastic stress changes per unit multiplier, i.e. the
                ' elastic stiffness applied to the vector s built below. The trace of s is
                ' 2*Sin(psi), which produces the Kur terms. With psi = 0 they reduce to 2*Gur, 0
                ' and -2*Gur.
                Dim a1 As Double = 2 * Gur * (1 + Sin(psi) / 3) + Kur * 2 * Sin(psi)
                Dim a2 As Double = -4 * Gur * (Sin(psi) / 3) + Kur * 2 * Sin(psi)
                Dim a3 As Double = 2 * Gur * (-1 + Sin(psi) / 3) + Kur * 2 * Sin(psi)
                Dim s As DenseMatrix = New DenseMatrix(3, 1)
                s(0, 0) = 1.0 + Sin(psi)
                ' s(1,0) keeps the zero it was created with, so this vector loads only the first
                ' and third principal directions.
                s(2, 0) = -1.0 + Sin(psi)

                Dim lamda_t, ftp, dftp, tol, resid As Double
                ' A nonzero starting multiplier is estimated only when s1 - s3 already reaches
                ' calcQa(s1). The factor -1.0000001 flips the sign of the linear estimate and
                ' overshoots it very slightly; otherwise Newton starts from zero.
                If calcQa(s1) <= s1 - s3 Then
                    lamda_t = -1.0000001 * (calcQa(s1) - (s1 - s3)) / (2 * (-(-a1) * Sin(phi)) / (1 - Sin(phi)) / 0.9 + a1 - a3)
                Else
                    lamda_t = 0.0
                End If

                tol = 0.0000000001
                resid = 1000
                ' Newton iteration on yieldingFunction as a function of the multiplier: each pass
                ' moves all three principal stresses by lamda_t times a1..a3 and updates the
                ' hardening input through calcGama. The loop ends when |ftp| is at most 1e-8.
                Do While resid > 0.00000001
                    ftp = Me.yieldingFunction(Me.calcQa(s1 - lamda_t * a1), _
                           Me.calcE50(s1 - lamda_t * a1), _
                           s1 - lamda_t * a1 - (s3 - lamda_t * a3), _
                           Me.calcEur(s1 - lamda_t * a1), Me.calcGama(s * lamda_t))

                    Dim ftp0 = Me.yieldingFunction(Me.calcQa(s1 - (lamda_t + tol) * a1), _
                           Me.calcE50(s1 - (lamda_t + tol) * a1), _
                           s1 - (lamda_t + tol) * a1 - (s3 - (lamda_t + tol) * a3), _
                           Me.calcEur(s1 - (lamda_t + tol) * a1), Me.calcGama(s * (lamda_t + tol)))

                    ' The derivative is a forward difference with step tol = 1e-10, so a flat
                    ' yieldingFunction near lamda_t would make dftp zero and the update divide by
                    ' it.
                    dftp = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t + tol) * a1), _
                           Me.calcE50(s1 - (lamda_t + tol) * a1), _
                           s1 - (lamda_t + tol) * a1 - (s3 - (lamda_t + tol) * a3), _
                           Me.calcEur(s1 - (lamda_t + tol) * a1), Me.calcGama(s * (lamda_t + tol))) - ftp) / tol
                    lamda_t = lamda_t - ftp / dftp
                    resid = Abs(ftp)
                Loop

                _sigma1 = s1 - lamda_t * a1
                _sigma2 = s2 - lamda_t * a2
                _sigma3 = s3 - lamda_t * a3
                ' The single-multiplier return is accepted only if the returned values keep the
                ' order _sigma1 >= _sigma2 >= _sigma3.
                If (_sigma1 >= _sigma2) And (_sigma2 >= _sigma3) Then
                    'sigma1>sigma2>sigma3; the stress is in yield surface
                    snRtemp = Me.voigtToNormal(sigma0P * _sigma1 + sigma0V * _sigma2 + sigma0R * _sigma3)
                    etotTemp = etot.Add(deRC)
                    gamapTemp = Me.calcGama(lamda_t * s)
                    sigma1Temp = _sigma1
                    Sn = snRtemp.Clone
                    Dep = Cel * CDbl(calcEur(_sigma1) / (1 - 2 * vur) / (1 + vur))
                Else
                    ' When the order breaks, yieldingFunction is evaluated on the pairs (_sigma1,
                    ' _sigma2) and (_sigma2, _sigma3) to decide which second condition is active.
                    Dim ff1 = Me.yieldingFunction(Me.calcQa(_sigma1), Me.calcE50(_sigma1), _sigma1 - _sigma2, Me.calcEur(_sigma1), Me.calcGama(lamda_t * s))
                    Dim ff2 = Me.yieldingFunction(Me.calcQa(_sigma2), Me.calcE50(_sigma2), _sigma2 - _sigma3, Me.calcEur(_sigma2), Me.calcGama(lamda_t * s))

                    ' Only the first pair is violated, so a second flow vector s_III =
                    ' (1+Sin(psi), -1+Sin(psi), 0) is combined with s. Applying the stiffness to
                    ' it gives the changes a1, a3, a2 in that order, as in the updates below.
                    If (ff1 > 0) And (ff2 <= 0) Then
                        Dim s_III As DenseMatrix = New DenseMatrix(3, 1)
                        s_III(0, 0) = 1.0 + Sin(psi)
                        s_III(1, 0) = -1.0 + Sin(psi)

                        Dim lamda_t_I, lamda_t_III, ftp_I, ftp_III, detlamda_t_III As Double
                        Dim dfI_dI, dfI_dIII, dfIII_dI, dfIII_dIII As Object

                        ' The starting values solve the 2x2 linear system den_I*lI + den_III*lIII
                        ' = res_I and den_III*lI + den_I*lIII = res_III by elimination. The
                        ' results are then scaled by -1.0000001 like the single-surface guess.
                        If calcQa(s1) <= s1 - s3 Or calcQa(s1) <= s1 - s2 Then
                            Dim res_I = calcQa(s1) - (s1 - s3)
                            Dim res_III = calcQa(s1) - (s1 - s2)
                            Dim den_I As Double = 2 * (-(-a1) * Sin(phi)) / (1 - Sin(phi)) / 0.9 + a1 - a3
                            Dim den_III As Double = 2 * (-(-a1) * Sin(phi)) / (1 - Sin(phi)) / 0.9 + a1 - a2
                            lamda_t_III = (res_I - den_I * res_III / den_III) / (den_III - den_I ^ 2 / den_III)
                            lamda_t_I = (res_III - den_I * lamda_t_III) / den_III
                            lamda_t_I = -1.0000001 * lamda_t_I
                            lamda_t_III = -1.0000001 * lamda_t_III
                        Else
                            lamda_t_I = 0.0
                            lamda_t_III = 0.0
                        End If

                        tol = 0.0000000001
                        resid = 1000
                        Do While resid > 0.00000001
                            ' ftp_I checks the pair (first, third) and ftp_III checks the pair
                            ' (first, second), both at the stresses shifted by the two current
                            ' multipliers.
                            ftp_I = Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + lamda_t_III) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + lamda_t_III) * a1), _
                                 s1 - (lamda_t_I + lamda_t_III) * a1 - (s3 - lamda_t_I * a3 - lamda_t_III * a2), _
                                 Me.calcEur(s1 - (lamda_t_I + lamda_t_III) * a1), Me.calcGama(lamda_t_I * s + lamda_t_III * s_III))

                            ftp_III = Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + lamda_t_III) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + lamda_t_III) * a1), _
                                 s1 - (lamda_t_I + lamda_t_III) * a1 - (s2 - lamda_t_I * a2 - lamda_t_III * a3), _
                                 Me.calcEur(s1 - (lamda_t_I + lamda_t_III) * a1), Me.calcGama(lamda_t_I * s + lamda_t_III * s_III))

                            ' The four Jacobian entries are forward differences with step tol,
                            ' each perturbing one multiplier while the other is held fixed.
                            dfI_dI = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + tol + lamda_t_III) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + tol + lamda_t_III) * a1), _
                                 s1 - (lamda_t_I + tol + lamda_t_III) * a1 - (s3 - (lamda_t_I + tol) * a3 - lamda_t_III * a2), _
                                 Me.calcEur(s1 - (lamda_t_I + tol + lamda_t_III) * a1), Me.calcGama((lamda_t_I + tol) * s + lamda_t_III * s_III)) - ftp_I) / tol

                            dfI_dIII = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), _
                                 s1 - (lamda_t_I + (lamda_t_III + tol)) * a1 - (s3 - lamda_t_I * a3 - (lamda_t_III + tol) * a2), _
                                 Me.calcEur(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), Me.calcGama(lamda_t_I * s + (lamda_t_III + tol) * s_III)) - ftp_I) / tol

                            dfIII_dI = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + tol + lamda_t_III) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + tol + lamda_t_III) * a1), _
                                 s1 - (lamda_t_I + tol + lamda_t_III) * a1 - (s2 - (lamda_t_I + tol) * a2 - lamda_t_III * a3), _
                                 Me.calcEur(s1 - (lamda_t_I + tol + lamda_t_III) * a1), Me.calcGama((lamda_t_I + tol) * s + lamda_t_III * s_III)) - ftp_III) / tol

                            dfIII_dIII = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), _
                                 Me.calcE50(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), _
                                 s1 - (lamda_t_I + (lamda_t_III + tol)) * a1 - (s2 - lamda_t_I * a2 - (lamda_t_III + tol) * a3), _
                                 Me.calcEur(s1 - (lamda_t_I + (lamda_t_III + tol)) * a1), Me.calcGama(lamda_t_I * s + (lamda_t_III + tol) * s_III)) - ftp_III) / tol

                            ' The Newton step solves J*delta = F by elimination on the second row,
                            ' so dfIII_dI must be nonzero. delta_III comes first, and delta_I is
                            ' back-substituted from the second equation.
                            detlamda_t_III = (ftp_I - dfI_dI * ftp_III / dfIII_dI) / (dfI_dIII - dfI_dI * dfIII_dIII / dfIII_dI)
                            lamda_t_I = lamda_t_I - (ftp_III - dfIII_dIII * detlamda_t_III) / dfIII_dI
                            lamda_t_III = lamda_t_III - detlamda_t_III

                            ' Convergence uses the Euclidean norm of both residuals with the same
                            ' 1e-8 limit as the single-surface loop.
                            resid = Sqrt(ftp_I ^ 2 + ftp_III ^ 2)
                        Loop
                        _sigma1 = s1 - (lamda_t_I + lamda_t_III) * a1
                        _sigma2 = s2 - lamda_t_I * a2 - lamda_t_III * a3
                        _sigma3 = s3 - lamda_t_I * a3 - lamda_t_III * a2
                        ' The result is accepted when _sigma2 is not below _sigma1 and not below
                        ' _sigma3 by more than 1e-7.
                        If (_sigma2 - _sigma1 >= -0.0000001) And _
                        (_sigma2 - _sigma3 >= -0.0000001) Then
                            snRtemp = Me.voigtToNormal(sigma0P * _sigma1 + sigma0V * _sigma2 + sigma0R * _sigma3)
                            etotTemp = etot.Add(deRC)
                            gamapTemp = Me.calcGama(lamda_t_I * s + lamda_t_III * s_III)
                            sigma1Temp = _sigma1
                            Sn = snRtemp.Clone
                            Dep = Cel * CDbl(calcEur(_sigma1) / (1 - 2 * vur) / (1 + vur))
                        Else
                            ' In this case only a message box is shown; Sn, Dep and the temporary
                            ' fields are left unchanged.
                            MsgBox("Sn solution in Apex ")

                        End If

                    ElseIf (ff2 > 0) And (ff1 <= 0) Then
                        Dim s_II As DenseMatrix = New DenseMatrix(3, 1)
                        s_II(1, 0) = 1.0 + Sin(psi)
                        s_II(2, 0) = -1.0 + Sin(psi)

                        Dim lamda_t_I, lamda_t_II, ftp_I, ftp_II, detlamda_t_II As Double
                        Dim dfI_dI, dfI_dII, dfII_dI, dfII_dII As Object

                        ' Same elimination as in the other two-surface case, with den_II built
                        ' from a2 on the diagonal and residuals taken from calcQa(s1) and
                        ' calcQa(s2).
                        If calcQa(s1) <= s1 - s3 Or calcQa(s2) <= s2 - s3 Then
                            Dim res_I = calcQa(s1) - (s1 - s3)
                            Dim res_II = calcQa(s2) - (s2 - s3)
                            Dim den_I As Double = 2 * (-(-a1) * Sin(phi)) / (1 - Sin(phi)) / 0.9 + a1 - a3
                            Dim den_II As Double = 2 * (-(-a2) * Sin(phi)) / (1 - Sin(phi)) / 0.9 + a2 - a3
                            lamda_t_II = (res_I - den_I * res_II / den_II) / (den_II - den_I ^ 2 / den_II)
                            lamda_t_I = (res_II - den_I * lamda_t_II) / den_II
                            lamda_t_I = -1.0000001 * lamda_t_I
                            lamda_t_II = -1.0000001 * lamda_t_II
                        Else
                            lamda_t_I = 0.0
                            lamda_t_II = 0.0
                        End If

                        tol = 0.0000000001
                        resid = 1000
                        ' This loop stops at a combined residual of 1e-6, a looser limit than the
                        ' 1e-8 used by the other two loops.
                        Do While resid > 0.000001
                            ftp_I = Me.yieldingFunction(Me.calcQa(s1 - lamda_t_I * a1 - lamda_t_II * a2), _
                                 Me.calcE50(s1 - lamda_t_I * a1 - lamda_t_II * a2), _
                                 s1 - lamda_t_I * a1 - lamda_t_II * a2 - (s3 - (lamda_t_I + lamda_t_II) * a3), _
                                 Me.calcEur(s1 - lamda_t_I * a1 - lamda_t_II * a2), Me.calcGama(lamda_t_I * s + lamda_t_II * s_II))
                            ' The second condition is evaluated with calcQa, calcE50 and calcEur
                            ' at the shifted second principal stress, not the first.
                            ftp_II = Me.yieldingFunction(Me.calcQa(s2 - lamda_t_I * a2 - lamda_t_II * a1), _
                                  Me.calcE50(s2 - lamda_t_I * a2 - lamda_t_II * a1), _
                                  s2 - lamda_t_I * a2 - lamda_t_II * a1 - (s3 - (lamda_t_I + lamda_t_II) * a3), _
                                  Me.calcEur(s2 - lamda_t_I * a2 - lamda_t_II * a1), Me.calcGama(lamda_t_I * s + lamda_t_II * s_II))

                            dfI_dI = (Me.yieldingFunction(Me.calcQa(s1 - (lamda_t_I + tol) * a1 - lamda_t_II * a2), _
                                 Me.calcE50(s1 - (lamda_t_I + tol) * a1 - lamda_t_II * a2), _
                                 s1 - (lamda_t_I + tol) * a1 - lamda_t_II * a2 - (s3 - (lamda_t_I + tol + lamda_t_II) * a3), _
                                 Me.calcEur(s1 - (lamda_t_I + tol) * a1 - lamda_t_II * a2), Me.calcGama((lamda_t_I + tol) * s + lamda_t_II * s_II)) - ftp_I) / tol
                            dfI_dII = (Me.yieldingFunction(Me.calcQa(s1 - lamda_t_I * a1 - (lamda_t_II + tol) * a2), _
                                 Me.calcE50(s1 - lamda_t_I * a1 - (lamda_t_II + tol) * a2), _
                                 s1 - lamda_t_I * a1 - (lamda_t_II + tol) * a2 - (s3 - (lamda_t_I + (lamda_t_II + tol)) * a3), _
                                 Me.calcEur(s1 - lamda_t_I * a1 - (lamda_t_II + tol) * a2), Me.calcGama(lamda_t_I * s + (lamda_t_II + tol) * s_II)) - ftp_I) / tol

                            dfII_dI = (Me.yieldingFunction(Me.calcQa(s2 - (lamda_t_I + tol) * a2 - lamda_t_II * a1), _
                               Me.calcE50(s2 - (lamda_t_I + tol) * a2 - lamda_t_II * a1), _
                               s2 - (lamda_t_I + tol) * a2 - lamda_t_II * a1 - (s3 - (lamda_t_I + tol + lamda_t_II) * a3), _
                               Me.calcEur(s2 - (lamda_t_I + tol) * a2 - lamda_t_II * a1), Me.calcGama((lamda_t_I + tol) * s + lamda_t_II * s_II)) - ftp_II) / tol
                            dfII_dII = (Me.yieldingFunction(Me.calcQa(s2 - lamda_t_I * a2 - (lamda_t_II + tol) * a1), _
                                Me.calcE50(s2 - lamda_t_I * a2 - (lamda_t_II + tol) * a1), _
                                s2 - lamda_t_I * a2 - (lamda_t_II + tol) * a1 - (s3 - (lamda_t_I + (lamda_t_II + tol)) * a3), _
                                Me.calcEur(s2 - lamda_t_I * a2 - (lamda_t_II + tol) * a1), Me.calcGama(lamda_t_I * s + (lamda_t_II + tol) * s_II)) - ftp_II) / tol

                            ' This is the same row-elimination solve as in the first two-surface
                            ' case, with dfII_dI as the pivot.
                            detlamda_t_II = (ftp_I - dfI_dI * ftp_II / dfII_dI) / (dfI_dII - dfI_dI * dfII_dII / dfII_dI)
                            lamda_t_I = lamda_t_I - (ftp_II - dfII_dII * detlamda_t_II) / dfII_dI
                            lamda_t_II = lamda_t_II - detlamda_t_II

                            resid = Sqrt(ftp_I ^ 2 + ftp_II ^ 2)
                        Loop
                        ' Each multiplier moves the stresses by the stiffness image of its own
                        ' flow vector: s for lamda_t_I and s_II for lamda_t_II.
                        _sigma1 = s1 - lamda_t_I * a1 - lamda_t_II * a2
                        _sigma2 = s2 - lamda_t_I * a2 - lamda_t_II * a1
                        _sigma3 = s3 - (lamda_t_I + lamda_t_II) * a3
                        If (_sigma2 - _sigma1 >= -0.0000001) And _
                        (_sigma2 - _sigma3 >= -0.0000001) Then
                            snRtemp = Me.voigtToNormal(sigma0P * _sigma1 + sigma0V * _sigma2 + sigma0R * _sigma3)
                            etotTemp = etot.Add(deRC)
                            gamapTemp = Me.calcGama(lamda_t_I * s + lamda_t_II * s_II)
                            sigma1Temp = _sigma1
                            Sn = snRtemp.Clone
                            Dep = Cel * CDbl(calcEur(_sigma1) / (1 - 2 * vur) / (1 + vur))

                        Else
                            MsgBox("Sn solution in Apex ")

                        End If

                    Else
                        ' Both or neither of ff1 and ff2 are positive here, so no return is
                        ' attempted and no output is assigned.
                        MsgBox("Sn,trial out of criterion.")
                    End If

                End If


            End If
        End If


    End Sub

End Class
