' Implements an elastoplastic law for a two-component interface (normal at index 0, shear at index
' 1) with a friction angle and a dilation angle given in degrees. Each call to a Calculation
' method starts from the committed stress s, adds an elastic trial increment and returns mapped
' stresses Sn and a tangent Dep. It also stores the result as trial state in sTemp and etotTemp.
' update copies the trial state into s and etot, so repeated calls before update all start from
' the same committed state.
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class InterfaceFrictionLaw


    ''' <summary>
    ''' Dn and Dt are the normal and shear stiffnesses; h and hp are the tangents of the friction
    ''' and dilation angles.
    ''' </summary>
    Dim Dn, Dt, phi, psi, h, hp As Double
    Dim IsElastic As Boolean = False
    ''' <summary>
    ''' Committed stress; sTemp and etotTemp hold the trial result until update is called.
    ''' </summary>
    Dim s As DenseMatrix = New DenseMatrix(2, 1)
    Public etot As DenseMatrix = New DenseMatrix(2, 1)
    Dim sTemp As DenseMatrix = New DenseMatrix(2, 1)
    Dim etotTemp As DenseMatrix = New DenseMatrix(2, 1)
    Public Sub New(ByVal phi, ByVal psi, ByVal Kt, ByVal Kn, Optional ByVal iselastic = False)
        Me.psi = psi
        Me.phi = phi
        Dt = Kt
        Dn = Kn
        ' Converts degrees to radians before taking the tangent.
        hp = Math.Tan(psi / 360 * 2 * Math.PI)
        h = Math.Tan(phi / 360 * 2 * Math.PI)
        IsElastic = iselastic
    End Sub

    Public Function copyMe()

        ' The copy has the same parameters but zero stress and strain history.
        Return New InterfaceFrictionLaw(phi, psi, Dt, Dn, IsElastic)
    End Function

    Public Sub CalculationDepSnPlaneStrain(ByRef de As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)


        Dim snTrial, tauTrial As Double
        Dim tauSign As Integer
        ' Elastic predictor from the committed stress, never from sTemp.
        snTrial = s(0, 0) + Dn * de(0, 0)
        tauTrial = s(1, 0) + Dt * de(1, 0)

        ' Stays elastic when f = |tau| + h*sn is negative, when forced elastic, or when both trial
        ' components are zero.
        If Not ((Math.Abs(tauTrial) + h * snTrial) < 0 Or IsElastic = True Or tauTrial = 0 And snTrial = 0) Then
            ' le critère de rupture n'est pas vérifié
            tauSign = Math.Sign(tauTrial)
            Dim gamma As Double
            ' Plastic multiplier for return to f = 0. For example, with Dn = Dt = 100, h = 1, hp =
            ' 0 and trial (-1, 2), f = 1 and gamma = 0.01.
            gamma = (Math.Abs(tauTrial) + h * snTrial) / (Dt + h * Dn * hp)
            Dim ff As Double

            ff = Math.Abs(Math.Abs(tauTrial - gamma * Dt * tauSign) + h * (snTrial - gamma * Dn * hp))

            ' The return is accepted only if the shear keeps its sign and the corrected point
            ' satisfies f = 0 within 1e-8. In the example the corrected state is (-1, 1) and f =
            ' 0.
            If (Math.Sign(tauTrial - gamma * Dt * tauSign) = tauSign) And ff < 0.00000001 Then
                If (tauTrial - gamma * Dt * tauSign) >= 0 And (snTrial - gamma * Dn * hp) >= 0 Then ' glissement

                End If
                Sn(0, 0) = snTrial - gamma * Dn * hp
                Sn(1, 0) = tauTrial - gamma * Dt * tauSign


                ' Consistent tangent. For the example the diagonal is 100 and 0, Dep(0,1) = 0 and
                ' Dep(1,0) = -100.
                Dep(0, 0) = Dn - h * Dn ^ 2 * hp / (Dt + h * Dn * hp)
                Dep(1, 1) = Dt - tauSign * Dt ^ 2 * tauSign / (Dt + h * Dn * hp)
                Dep(0, 1) = -hp * Dn * Dt * tauSign / (Dt + h * Dn * hp)
                Dep(1, 0) = -h * Dn * Dt * tauSign / (Dt + h * Dn * hp)
                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)


            Else

                ' When the return is rejected, the stress and the tangent diagonal are set to
                ' zero.
                If hp <> 0 Then
                    gamma = snTrial / (Dn * hp)
                Else
                    gamma = 0
                End If
                If (snTrial - gamma * Dn * hp) < 0 Then  ' arrachement
                End If
                Sn(0, 0) = 0 * (snTrial - gamma * Dn * hp)
                Sn(1, 0) = 0

                Dep(0, 0) = 0 * Dn
                Dep(1, 1) = 0 * Dt

                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)

            End If
        Else

            ' This branch writes only the diagonal of Dep; the off-diagonal entries keep whatever
            ' the caller passed in.
            Sn(0, 0) = snTrial
            Sn(1, 0) = tauTrial

            Dep(0, 0) = Dn
            Dep(1, 1) = Dt
            sTemp = Sn.Clone()
            etotTemp = etot.Add(de)
        End If

    End Sub

    ''' <summary>
    ''' Variant that treats zero trial shear separately and keeps one tenth of the elastic stiffness
    ''' when the return is rejected.
    ''' </summary>
    Public Sub CalculationDepSnPlaneStrainOld(ByRef de As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)


        Dim snTrial, tauTrial As Double
        Dim tauSign As Integer
        snTrial = s(0, 0) + Dn * de(0, 0)
        tauTrial = s(1, 0) + Dt * de(1, 0)

        If Not ((Math.Abs(tauTrial) + h * snTrial) < 0 Or IsElastic = True Or tauTrial = 0 And snTrial = 0) Then
            ' le critère de rupture n'est pas vérifié
            tauSign = Math.Sign(tauTrial)
            Dim gamma As Double
            If tauSign = 0 Then
                gamma = h * snTrial / (h * Dn * hp)
            Else
                gamma = (Math.Abs(tauTrial) + h * snTrial) / (Dt + h * Dn * hp)
            End If

            If Math.Sign(tauTrial - gamma * Dt * tauSign) = tauSign Then

                If tauSign = 0 Then

                    Sn(0, 0) = snTrial - gamma * Dn * hp
                    Sn(1, 0) = tauTrial - gamma * Dt * tauSign
                    Dep(0, 0) = 0
                    Dep(1, 1) = 0
                    Dep(0, 1) = 0
                    Dep(1, 0) = 0

                    sTemp = Sn.Clone()
                    etotTemp = etot.Add(de)
                Else

                    Sn(0, 0) = snTrial - gamma * Dn * hp
                    Sn(1, 0) = tauTrial - gamma * Dt * tauSign


                    Dep(0, 0) = Dn - h * Dn ^ 2 * hp / (Dt + h * Dn * hp)
                    Dep(1, 1) = Dt - tauSign * Dt ^ 2 * tauSign / (Dt + h * Dn * hp)
                    Dep(0, 1) = -hp * Dn * Dt * tauSign / (Dt + h * Dn * hp)
                    Dep(1, 0) = -h * Dn * Dt * tauSign / (Dt + h * Dn * hp)
                    sTemp = Sn.Clone()
                    etotTemp = etot.Add(de)

                End If

            Else

                Sn(0, 0) = 0 * (snTrial - gamma * Dn * hp)
                Sn(1, 0) = 0

                Dep(0, 0) = 0.1 * Dn
                Dep(1, 1) = 0.1 * Dt

                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)

            End If
        Else

            Sn(0, 0) = snTrial
            Sn(1, 0) = tauTrial

            Dep(0, 0) = Dn
            Dep(1, 1) = Dt
            sTemp = Sn.Clone()
            etotTemp = etot.Add(de)
        End If

    End Sub

    Public Function getstress()
        Return s
    End Function
    Public Function getStressTemp()
        Return sTemp
    End Function
    ''' <summary>
    ''' Commits the trial state. Call this only once an increment is accepted.
    ''' </summary>
    Public Sub update()
        s = sTemp.Clone()
        etot = etotTemp.Clone()

    End Sub
End Class
