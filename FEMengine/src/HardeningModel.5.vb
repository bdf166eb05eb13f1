' Performs the stress update at one material point for a plane-strain hardening model. A 2D strain
' increment is expanded to six components, and an elastic trial stress is built from the stored
' stress snR using unloading moduli derived from Eur. The trial stress's principal values are then
' tested with yieldingFunction. An elastic step accepts the trial stress as it is. A yielding step
' is returned to one yield plane, or to the intersection of two planes, by Newton iterations with
' finite-difference derivatives on plastic multipliers. Results go only to Sn, Dep and the *Temp
' fields; snR, etot and gamap are read but never changed here.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Public Class HardeningModel
    Inherits constitutiveLaw

    ' Calculates at one material point the new stresses Sn and the matrix Dep under plane-strain conditions
    Public Sub CalculationDepSnPlaneStrainold(ByRef dePS As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)
        Dim sigTrial1, sigTrial2, sigTrial3 As Double
        Dim deps3D As New DenseMatrix(6, 1)

        ' Components 0 and 1 are the xx and yy normals, 5 is shear, and 2 (zz) stays zero for
        ' plane strain. The engineering shear in dePS(2,0) is halved into a tensor shear.
        deps3D(0, 0) = dePS(0, 0)
        deps3D(1, 0) = dePS(1, 0)
        deps3D(5, 0) = dePS(2, 0) / 2.0

        'We must calculate the stress increment that corresponds to the input strain increment

        Eur = calcEur(sigma1)

        'Now we calculate the elastic trial stress Sn,trial
        Gur = Eur / 2.0 / (1.0 + vur)
        ' Gur and Kur come from Eur and vur by the isotropic relations. They are class fields that
        ' the plastic branch reuses to build nph1..nph3.
        Kur = Eur / 3.0 / (1.0 - 2 * vur)
        'Elastic increment stress = C*depsP
        Dim deVol As Double
        Dim deDev As Matrix(Of Double), devsigmap As Matrix(Of Double)
        ' deps3D(2,0) is always zero, so deVol is exx+eyy. For example,
        ' dePS=(0.001,-0.0005,0.0002) gives deVol=0.0005 and deDev(0,0)=0.001-0.000167=0.000833.
        deVol = deps3D(0, 0) + deps3D(1, 0) + deps3D(2, 0)
        deDev = deps3D.Clone
        deDev(0, 0) -= deVol / 3
        deDev(1, 0) -= deVol / 3
        deDev(2, 0) -= deVol / 3
        devsigmap = deDev.Multiply(2.0 * Gur)
        Dim KdeVol As Double
        KdeVol = Kur * deVol
        Dim snRtrial As Matrix(Of Double)

        ' snRtrial holds the total trial stress: the previous stress snR plus
        ' the elastic increment K*dev + 2G*deviatoric.
        snRtrial = snR + devsigmap 'This is to calculate the incremental stress
        ' The volumetric part K*deVol goes only onto the three normal components; shear gets only
        ' the deviatoric part.
        snRtrial(0, 0) += KdeVol
        snRtrial(1, 0) += KdeVol
        snRtrial(2, 0) += KdeVol

        'Determination of principal stresses

        Dim vn1 As New DenseMatrix(3, 3)
        Dim vn2 As New DenseMatrix(3, 3)
        Dim vn3 As New DenseMatrix(3, 3)
        ' vn1..vn3 are filled with the direction projections that later rebuild a Cartesian stress
        ' as vn1*σ1+vn2*σ2+vn3*σ3. The principal values are read from Me.s1..Me.s3 right after the
        ' call.
        calcPrincipalStressesWithDirs(snRtrial, vn1, vn2, vn3)

        Dim s1, s2, s3 As Double
        ' Local s3 takes Me.s1 and local s1 takes Me.s3. The rest of the method treats local s3 as
        ' the first principal value and s1 as the last, as the ordering test sigTrial1 >=
        ' sigTrial2 >= sigTrial3 assumes.
        s1 = Me.s3
        s2 = Me.s2
        s3 = Me.s1

        'Criterion

        Dim f As Object


        ' The yield test uses qa, E50 and Eur evaluated at s3, the deviator s3-s1 and the current
        ' hardening value gamap.
        f = yieldingFunction(calcQa(s3), calcE50(s3), s3 - s1, calcEur(s3), gamap)
        If f <= 0 Then

            ' Elastic step: the trial stress and the summed strain are stored as temp state, and
            ' gamapTemp is left as it is.
            snRtemp = snRtrial.Clone
            etotTemp = etot.Add(deps3D)
            sigma1Temp = s3
            IsYielded = False
            Sn(0, 0) = snRtrial(0, 0)
            Sn(1, 0) = snRtrial(1, 0)
            ' Sn returns xx, yy and shear (Voigt index 5), the same layout as the input strain.
            Sn(2, 0) = snRtrial(5, 0)

            ' Dep is Cel scaled by E/((1-2v)(1+v)), with E taken from calcEur at the current major
            ' stress.
            Dep = Cel * CDbl(calcEur(s3) / (1 - 2 * vur) / (1 + vur))

            Exit Sub
        Else
            'Initialization
            Dim nph1, nph2, nph3 As Double
            ' nph1..nph3 equal the elastic stiffness applied to the flow direction (1+sinψ, 0,
            ' -1+sinψ), giving 2G times the deviatoric part plus 2K·sinψ. For example, ψ=0, G=1000
            ' and K=2000 give nph1=2000, nph2=0 and nph3=-2000.
            nph1 = 2 * Gur * (1 + Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            nph2 = -4 * Gur * (Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            nph3 = 2 * Gur * (-1 + Math.Sin(psi) / 3) + Kur * 2 * Math.Sin(psi)
            ' nph is the plastic strain direction per unit multiplier; its middle entry stays
            ' zero. k*nph is passed to calcGama to get the hardening value.
            Dim nph As New DenseMatrix(3, 1)
            nph(0, 0) = 1 + Math.Sin(psi)
            nph(2, 0) = -1 + Math.Sin(psi)

            Dim k, fk, dfdk, kStep, residual As Double
            ' When the trial deviator already exceeds qa, the starting k comes from a linearized
            ' reduction rate for q, enlarged by 1.0001. Otherwise Newton starts from zero.
            If calcQa(s3) <= s3 - s1 Then
                k = -1.0001 * (calcQa(s3) - (s3 - s1)) / (2 * ((-(-nph1)) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + nph1 - nph3)
            Else
                k = 0
            End If

            ' kStep is the forward-difference step for df/dk. Setting residual to 1000 makes the
            ' loop run at least once. It ends only when |f| is 1e-8 or less.
            kStep = 0.0000000001
            residual = 1000
            While residual > 0.00000001

                fk = yieldingFunction(calcQa(s3 - k * nph1), calcE50(s3 - k * nph1), s3 - k * nph1 - (s1 - k * nph3), calcEur(s3 - k * nph1), calcGama(nph * k))
                Dim fTest As Object = yieldingFunction(calcQa(s3 - (k + kStep) * nph1), calcE50(s3 - (k + kStep) * nph1), s3 - (k + kStep) * nph1 - (s1 - (k + kStep) * nph3), calcEur(s3 - (k + kStep) * nph1), calcGama(nph * (k + kStep)))
                ' dfdk is a forward difference with step kStep, because yieldingFunction and the
                ' calc* hardening terms are only evaluated, not differentiated.
                dfdk = (yieldingFunction(calcQa(s3 - (k + kStep) * nph1), calcE50(s3 - (k + kStep) * nph1), s3 - (k + kStep) * nph1 - (s1 - (k + kStep) * nph3), calcEur(s3 - (k + kStep) * nph1), calcGama(nph * (k + kStep))) - fk) / kStep
                ' Newton step on k. residual is taken from fk before this update, so the final k
                ' is one step past the last value checked.
                k = k - fk / dfdk
                residual = Math.Abs(fk)
            End While
            '
            'Return mapping trial stress back to yield line
            '
            ' sig_trial_1 = sig_3 - k*nph1 , sig_trial_2 = sig_2 - k*nph2 , sig_trial_3 = sig_1 - k*nph3
            '
            sigTrial1 = s3 - k * nph1
            sigTrial2 = s2 - k * nph2
            sigTrial3 = s1 - k * nph3

            ' If the returned principal stresses keep their order, the single-plane return is
            ' accepted. Otherwise a corner return is tried.
            If (sigTrial1 >= sigTrial2 And sigTrial2 >= sigTrial3) Then

                ' The Cartesian stress is rebuilt from the original principal directions with the
                ' corrected values, then converted by voigtToNormal.
                snRtemp = voigtToNormal((vn1 * sigTrial1 + vn2 * sigTrial2 + vn3 * sigTrial3))

                etotTemp = etot.Add(deps3D)
                gamapTemp = calcGama(k * nph)
                sigma1Temp = sigTrial1
                Sn = snRtemp.Clone

                Dep = Cel * CDbl(calcEur(sigTrial1) / (1 - 2 * vur) / (1 + vur))

                Exit Sub
            Else
                ' f1 checks the plane between the first and second corrected values, and f2 checks
                ' the second value against s1. Which of them is violated decides the corner used.
                Dim f1 As Object = yieldingFunction(calcQa(sigTrial1), calcE50(sigTrial1), sigTrial1 - sigTrial2, calcEur(sigTrial1), calcGama(k * nph))
                Dim f2 As Object = yieldingFunction(calcQa(sigTrial2), calcE50(sigTrial2), sigTrial2 - s1, calcEur(sigTrial2), calcGama(k * nph))

                If f1 > 0 And f2 <= 0 Then
                    ' nphB is the flow direction of the second plane, acting on components 0 and
                    ' 1. A second multiplier k2 scales it.
                    Dim nphB As New DenseMatrix(3, 1)
                    nphB(0, 0) = 1 + Math.Sin(psi)
                    nphB(1, 0) = -1 + Math.Sin(psi)

                    Dim k1, k2, g1, g2, dk2 As Double
                    Dim d11, d12, d21, d22 As Object
                    Dim r1, r2 As Object
                    Dim c1, c2 As Double
                    If calcQa(s3) <= s3 - s1 Or calcQa(s3) <= s3 - s2 Then
                        r1 = calcQa(s3) - (s3 - s1)
                        r2 = calcQa(s3) - (s3 - s2)
                        c1 = 2 * ((-(-nph1)) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + nph1 - nph3
                        c2 = 2 * ((-(-nph1)) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + nph1 - nph2
                        ' The start values solve the linear system c1·k1+c2·k2=r1 and
                        ' c2·k1+c1·k2=r2, and are then scaled by -1.00001.
                        k2 = (r1 - c1 * r2 / c2) / (c2 - c1 ^ 2 / c2)
                        k1 = (r2 - c1 * k2) / c2
                        k1 = -1.00001 * k1
                        k2 = -1.00001 * k2
                    Else
                        k1 = 0
                        k2 = 0
                    End If

                    kStep = 0.0000000001
                    residual = 1000
                    While residual > 0.00000001
                        ' g1 and g2 are the yield values on the two active planes. Both share a
                        ' major stress reduced by (k1+k2)*nph1.
                        g1 = yieldingFunction(calcQa(s3 - (k1 + k2) * nph1), calcE50(s3 - (k1 + k2) * nph1), s3 - (k1 + k2) * nph1 - (s1 - k1 * nph3 - k2 * nph2), calcEur(s3 - (k1 + k2) * nph1), calcGama(k1 * nph + k2 * nphB))
                        g2 = yieldingFunction(calcQa(s3 - (k1 + k2) * nph1), calcE50(s3 - (k1 + k2) * nph1), s3 - (k1 + k2) * nph1 - (s2 - k1 * nph2 - k2 * nph3), calcEur(s3 - (k1 + k2) * nph1), calcGama(k1 * nph + k2 * nphB))
                        ' d11, d12, d21 and d22 form the forward-difference Jacobian of (g1,g2)
                        ' with respect to (k1,k2).
                        d11 = (yieldingFunction(calcQa(s3 - (k1 + kStep + k2) * nph1), calcE50(s3 - (k1 + kStep + k2) * nph1), s3 - (k1 + kStep + k2) * nph1 - (s1 - (k1 + kStep) * nph3 - k2 * nph2), calcEur(s3 - (k1 + kStep + k2) * nph1), calcGama((k1 + kStep) * nph + k2 * nphB)) - g1) / kStep
                        d12 = (yieldingFunction(calcQa(s3 - (k1 + (k2 + kStep)) * nph1), calcE50(s3 - (k1 + (k2 + kStep)) * nph1), s3 - (k1 + (k2 + kStep)) * nph1 - (s1 - k1 * nph3 - (k2 + kStep) * nph2), calcEur(s3 - (k1 + (k2 + kStep)) * nph1), calcGama(k1 * nph + (k2 + kStep) * nphB)) - g1) / kStep
                        d21 = (yieldingFunction(calcQa(s3 - (k1 + kStep + k2) * nph1), calcE50(s3 - (k1 + kStep + k2) * nph1), s3 - (k1 + kStep + k2) * nph1 - (s2 - (k1 + kStep) * nph2 - k2 * nph3), calcEur(s3 - (k1 + kStep + k2) * nph1), calcGama((k1 + kStep) * nph + k2 * nphB)) - g2) / kStep
                        d22 = (yieldingFunction(calcQa(s3 - (k1 + (k2 + kStep)) * nph1), calcE50(s3 - (k1 + (k2 + kStep)) * nph1), s3 - (k1 + (k2 + kStep)) * nph1 - (s2 - k1 * nph2 - (k2 + kStep) * nph3), calcEur(s3 - (k1 + (k2 + kStep)) * nph1), calcGama(k1 * nph + (k2 + kStep) * nphB)) - g2) / kStep
                        ' The 2x2 Newton system is solved by elimination: dk2 first, then the k1
                        ' step from the second equation. A zero d21 would divide by zero.
                        dk2 = (g1 - d11 * g2 / d21) / (d12 - d11 * d22 / d21)
                        k1 = k1 - (g2 - d22 * dk2) / d21
                        k2 = k2 - dk2
                        residual = Math.Sqrt(g1 ^ 2 + g2 ^ 2)
                        sigTrial1 = s3 - k1 * nph1 - k2 * nph2
                        sigTrial2 = s2 - k1 * nph2 - k2 * nph1
                        sigTrial3 = s1 - (k1 + k2) * nph3
                        ' The middle value must stay at least as large as the other two, within
                        ' 1e-7. Because this runs inside the loop, the outputs are rewritten on
                        ' each iteration and the last pass's values stand.
                        If sigTrial2 - sigTrial1 >= -0.0000001 And sigTrial2 - sigTrial3 >= -0.0000001 Then
                            snRtemp = voigtToNormal((vn1 * sigTrial1 + vn2 * sigTrial2 + vn3 * sigTrial3))
                            etotTemp = etot.Add(deps3D)
                            gamapTemp = calcGama(k1 * nph + k2 * nphB)
                            sigma1Temp = sigTrial1
                            Sn = snRtemp.Clone
                            Dep = Cel * CDbl(calcEur(sigTrial1) / (1 - 2 * vur) / (1 + vur))
                        Else
                            MsgBox("Sn solution in Apex ")
                        End If
                    End While
                ElseIf f2 > 0 And f1 <= 0 Then
                    ' nphC is the flow direction of the second plane, acting on components 1 and
                    ' 2, for the case where only the s2-versus-s1 plane is violated.
                    Dim nphC As New DenseMatrix(3, 1)
                    nphC(1, 0) = 1 + Math.Sin(psi)
                    nphC(2, 0) = -1 + Math.Sin(psi)

                    Dim k1, k2, g1, g2, dk2 As Double
                    Dim d11, d12, d21, d22 As Object
                    Dim r1, r2 As Object
                    Dim c1, c2 As Double
                    If calcQa(s3) <= s3 - s1 Or calcQa(s2) <= s2 - s1 Then
                        r1 = calcQa(s3) - (s3 - s1)
                        r2 = calcQa(s2) - (s2 - s1)
                        c1 = 2 * ((-(-nph1)) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + nph1 - nph3
                        c2 = 2 * ((-(-nph2)) * Math.Sin(phi)) / (1 - Math.Sin(phi)) / 0.9 + nph2 - nph3
                        ' The start values come from the same linear system as in the other corner
                        ' branch, with c2 built from nph2 instead of nph1.
                        k2 = (r1 - c1 * r2 / c2) / (c2 - c1 ^ 2 / c2)
                        k1 = (r2 - c1 * k2) / c2
                        k1 = -1.00001 * k1
                        k2 = -1.00001 * k2
                    Else
                        k1 = 0
                        k2 = 0
                    End If

                    kStep = 0.0000000001
                    residual = 1000
                    While residual > 0.00000001
                        g1 = yieldingFunction(calcQa(s3 - k1 * nph1 - k2 * nph2), calcE50(s3 - k1 * nph1 - k2 * nph2), s3 - k1 * nph1 - k2 * nph2 - (s1 - (k1 + k2) * nph3), calcEur(s3 - k1 * nph1 - k2 * nph2), calcGama(k1 * nph + k2 * nphC))
                        g2 = yieldingFunction(calcQa(s2 - k1 * nph2 - k2 * nph1), calcE50(s2 - k1 * nph2 - k2 * nph1), s2 - k1 * nph2 - k2 * nph1 - (s1 - (k1 + k2) * nph3), calcEur(s2 - k1 * nph2 - k2 * nph1), calcGama(k1 * nph + k2 * nphC))
                        d11 = (yieldingFunction(calcQa(s3 - (k1 + kStep) * nph1 - k2 * nph2), calcE50(s3 - (k1 + kStep) * nph1 - k2 * nph2), s3 - (k1 + kStep) * nph1 - k2 * nph2 - (s1 - (k1 + kStep + k2) * nph3), calcEur(s3 - (k1 + kStep) * nph1 - k2 * nph2), calcGama((k1 + kStep) * nph + k2 * nphC)) - g1) / kStep
                        d12 = (yieldingFunction(calcQa(s3 - k1 * nph1 - (k2 + kStep) * nph2), calcE50(s3 - k1 * nph1 - (k2 + kStep) * nph2), s3 - k1 * nph1 - (k2 + kStep) * nph2 - (s1 - (k1 + (k2 + kStep)) * nph3), calcEur(s3 - k1 * nph1 - (k2 + kStep) * nph2), calcGama(k1 * nph + (k2 + kStep) * nphC)) - g1) / kStep
                        d21 = (yieldingFunction(calcQa(s2 - (k1 + kStep) * nph2 - k2 * nph1), calcE50(s2 - (k1 + kStep) * nph2 - k2 * nph1), s2 - (k1 + kStep) * nph2 - k2 * nph1 - (s1 - (k1 + kStep + k2) * nph3), calcEur(s2 - (k1 + kStep) * nph2 - k2 * nph1), calcGama((k1 + kStep) * nph + k2 * nphC)) - g2) / kStep
                        d22 = (yieldingFunction(calcQa(s2 - k1 * nph2 - (k2 + kStep) * nph1), calcE50(s2 - k1 * nph2 - (k2 + kStep) * nph1), s2 - k1 * nph2 - (k2 + kStep) * nph1 - (s1 - (k1 + (k2 + kStep)) * nph3), calcEur(s2 - k1 * nph2 - (k2 + kStep) * nph1), calcGama(k1 * nph + (k2 + kStep) * nphC)) - g2) / kStep
                        dk2 = (g1 - d11 * g2 / d21) / (d12 - d11 * d22 / d21)
                        k1 = k1 - (g2 - d22 * dk2) / d21
                        k2 = k2 - dk2
                        residual = Math.Sqrt(g1 ^ 2 + g2 ^ 2)
                    End While
                    ' Corrected principal values are formed once, after the Newton loop has
                    ' converged.
                    sigTrial1 = s3 - (k1 + k2) * nph1
                    sigTrial2 = s2 - k1 * nph2 - k2 * nph3
                    sigTrial3 = s1 - k1 * nph3 - k2 * nph2
                    If sigTrial2 - sigTrial1 >= -0.0000001 And sigTrial2 - sigTrial3 >= -0.0000001 Then
                        snRtemp = voigtToNormal((vn1 * sigTrial1 + vn2 * sigTrial2 + vn3 * sigTrial3))
                        etotTemp = etot.Add(deps3D)
                        gamapTemp = calcGama(k1 * nph + k2 * nphC)
                        sigma1Temp = sigTrial1
                        Sn = snRtemp.Clone
                        Dep = Cel * CDbl(calcEur(sigTrial1) / (1 - 2 * vur) / (1 + vur))
                    Else
                        MsgBox("Sn solution in Apex ")
                    End If
                Else
                    ' Reached when f1 and f2 are both positive or both non-positive. Only a
                    ' message is shown, and Sn, Dep and the temp fields are not written in this
                    ' case.
                    MsgBox("Sn,trial out of criterion.")
                End If
            End If
        End If


    End Sub

End Class
