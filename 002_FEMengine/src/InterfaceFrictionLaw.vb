Imports MathNet.Numerics.LinearAlgebra.Double

Public Class InterfaceFrictionLaw


    Dim Dn, Dt, phi, psi, h, hp As Double
    Dim IsElastic As Boolean = False
    Dim s As DenseMatrix = New DenseMatrix(2, 1)
    Public etot As DenseMatrix = New DenseMatrix(2, 1)
    Dim sTemp As DenseMatrix = New DenseMatrix(2, 1)
    Dim etotTemp As DenseMatrix = New DenseMatrix(2, 1)
    Public Sub New(ByVal phi, ByVal psi, ByVal Kt, ByVal Kn, Optional ByVal iselastic = False)
        Me.psi = psi
        Me.phi = phi
        Dt = Kt
        Dn = Kn
        ' Angles are in degrees. The trailing factor converts them to radians.
        hp = Math.Tan(psi / 360 * 2 * Math.PI)
        h = Math.Tan(phi / 360 * 2 * Math.PI)
        IsElastic = iselastic
    End Sub

    Public Function copyMe()

        ' Only parameters are passed, so the stress state is not copied.
        Return New InterfaceFrictionLaw(phi, psi, Dt, Dn, IsElastic)
    End Function

    Public Sub CalculationDepSnPlaneStrain(ByRef de As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)


        Dim dSN, dsTT As Double
        Dim dST As Integer
        dSN = s(0, 0) + Dn * de(0, 0)
        dsTT = s(1, 0) + Dt * de(1, 0)

        ' Trial stress stays elastic when |tau| + h·sigma_n < 0, so compression is negative. A
        ' zero trial stress is also treated as elastic, so Sign(0) never reaches the return.
        If Not ((Math.Abs(dsTT) + h * dSN) < 0 Or IsElastic = True Or dsTT = 0 And dSN = 0) Then
            ' le critère de rupture n'est pas vérifié
            dST = Math.Sign(dsTT)
            Dim gamma As Double
            ' Plastic multiplier that returns the trial stress onto f = 0. Example: Dt = Dn = 1, h
            ' = hp = 1, trial (sn, tau) = (-1, 3) gives f = 2, gamma = 1, and the result (-2, 2)
            ' satisfies |2| + 1·(-2) = 0.
            gamma = (Math.Abs(dsTT) + h * dSN) / (Dt + h * Dn * hp)
            Dim ff As Double

            ff = Math.Abs(Math.Abs(dsTT - gamma * Dt * dST) + h * (dSN - gamma * Dn * hp))

            ' The return is kept only if the shear keeps its sign and lands on the surface within
            ' 1e-8. Otherwise the joint is treated as separated.
            If (CInt(Math.Sign(dsTT - gamma * Dt * dST)) = dST) And ff < 0.00000001 Then
                If (dsTT - gamma * Dt * dST) >= 0 And (dSN - gamma * Dn * hp) >= 0 Then ' glissement

                End If
                Sn(0, 0) = dSN - gamma * Dn * hp
                Sn(1, 0) = dsTT - gamma * Dt * dST


                ' Consistent tangent of the return mapping. It is non-symmetric unless h = hp.
                Dep(0, 0) = Dn - h * Dn ^ 2 * hp / (Dt + h * Dn * hp)
                Dep(1, 1) = Dt - dST * Dt ^ 2 * dST / (Dt + h * Dn * hp)
                Dep(0, 1) = -hp * Dn * Dt * dST / (Dt + h * Dn * hp)
                Dep(1, 0) = -h * Dn * Dt * dST / (Dt + h * Dn * hp)
                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)


            Else

                If hp <> 0 Then
                    gamma = dSN / (Dn * hp)
                Else
                    gamma = 0
                End If
                If (dSN - gamma * Dn * hp) < 0 Then  ' arrachement
                End If
                Sn(0, 0) = 0 * (dSN - gamma * Dn * hp)
                Sn(1, 0) = 0

                Dep(0, 0) = 0 * Dn
                Dep(1, 1) = 0 * Dt

                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)

            End If
        Else

            Sn(0, 0) = dSN
            Sn(1, 0) = dsTT

            Dep(0, 0) = Dn
            Dep(1, 1) = Dt
            sTemp = Sn.Clone()
            etotTemp = etot.Add(de)
        End If

    End Sub

    ''' <summary>
    ''' Variant that handles zero shear separately and keeps 10% stiffness on separation.
    ''' </summary>
    Public Sub CalculationDepSnPlaneStrainOld(ByRef de As DenseMatrix, ByRef Dep As DenseMatrix, ByRef Sn As DenseMatrix)


        Dim dSN, dsTT As Double
        Dim dST As Integer
        dSN = s(0, 0) + Dn * de(0, 0)
        dsTT = s(1, 0) + Dt * de(1, 0)

        If Not ((Math.Abs(dsTT) + h * dSN) < 0 Or IsElastic = True Or dsTT = 0 And dSN = 0) Then
            ' le critère de rupture n'est pas vérifié
            dST = Math.Sign(dsTT)
            Dim gamma As Double
            If dST = 0 Then
                gamma = h * dSN / (h * Dn * hp)
            Else
                gamma = (Math.Abs(dsTT) + h * dSN) / (Dt + h * Dn * hp)
            End If

            If CInt(Math.Sign(dsTT - gamma * Dt * dST)) = dST Then

                If dST = 0 Then

                    Sn(0, 0) = dSN - gamma * Dn * hp
                    Sn(1, 0) = dsTT - gamma * Dt * dST
                    Dep(0, 0) = 0
                    Dep(1, 1) = 0
                    Dep(0, 1) = 0
                    Dep(1, 0) = 0

                    sTemp = Sn.Clone()
                    etotTemp = etot.Add(de)
                Else

                    Sn(0, 0) = dSN - gamma * Dn * hp
                    Sn(1, 0) = dsTT - gamma * Dt * dST


                    Dep(0, 0) = Dn - h * Dn ^ 2 * hp / (Dt + h * Dn * hp)
                    Dep(1, 1) = Dt - dST * Dt ^ 2 * dST / (Dt + h * Dn * hp)
                    Dep(0, 1) = -hp * Dn * Dt * dST / (Dt + h * Dn * hp)
                    Dep(1, 0) = -h * Dn * Dt * dST / (Dt + h * Dn * hp)
                    sTemp = Sn.Clone()
                    etotTemp = etot.Add(de)

                End If

            Else

                Sn(0, 0) = 0 * (dSN - gamma * Dn * hp)
                Sn(1, 0) = 0

                Dep(0, 0) = 0.1 * Dn
                Dep(1, 1) = 0.1 * Dt

                sTemp = Sn.Clone()
                etotTemp = etot.Add(de)

            End If
        Else

            Sn(0, 0) = dSN
            Sn(1, 0) = dsTT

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
    ''' Commits the trial state. Each calculation starts from the committed s, so repeated
    ''' iterations within a step do not stack up stress.
    ''' </summary>
    Public Sub update()
        s = sTemp.Clone()
        etot = etotTemp.Clone()

    End Sub
End Class
