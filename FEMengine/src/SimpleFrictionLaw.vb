' Models a joint with normal and tangential stiffness: each trial call turns a strain increment
' into stress and a diagonal stiffness held only in temporary state, and update commits that state
' once the iteration converges.
Imports Double_LinearAlgebra = MathNet.Numerics.LinearAlgebra.Double

Public Class SimpleFrictionLaw

    Private Dn As Double
    Private Dt As Double
    Private status As String

    'internal Variables ('Temp' is for assigning values temporarily during BFGS iterations. 'Temp' variables become original variables after a converged solution)
    Private s As New Double_LinearAlgebra.DenseMatrix(2, 1)
    Public etot As New Double_LinearAlgebra.DenseMatrix(2, 1)
    Private sTemp As New Double_LinearAlgebra.DenseMatrix(2, 1)
    Private etotTemp As New Double_LinearAlgebra.DenseMatrix(2, 1)

    Public Sub New(ByVal phi, ByVal psi, ByVal Kt, ByVal Kn, Optional ByVal iselastic = False)

        Dt = Kt
        Dn = Kn

    End Sub
    Function GetStatus()

        Return status

    End Function
    Function copyMe()

        ' The copy keeps both stiffnesses but starts with zero stress and strain.
        Return New SimpleFrictionLaw(0, 0, Dt, Dn, False)

    End Function
    Sub CalculationDepSnPlaneStrain(ByRef de As Double_LinearAlgebra.DenseMatrix, ByRef Dep As Double_LinearAlgebra.DenseMatrix, ByRef Sn As Double_LinearAlgebra.DenseMatrix)
        ' In compression the normal stress grows from the stored stress; otherwise it restarts
        ' from total strain, e.g. Dn=100, etot=0.01, de=-0.03 gives -2.
        Dim stressNormTemp As Double = If(etot(0, 0) < 0.0, s(0, 0) + Dn * de(0, 0), Dn * (etot(0, 0) + de(0, 0)))
        Dim stressTanTemp As Double = s(1, 0) + Dt * de(1, 0)

        ' Contact holds only while the new normal strain is negative; zero or positive strain
        ' zeroes both stress and stiffness.
        If etot(0, 0) + de(0, 0) < 0.0 Then
            status = "fully bonded"

            Sn(0, 0) = stressNormTemp
            Sn(1, 0) = stressTanTemp

            Dep(0, 0) = Dn
            Dep(1, 1) = Dt

            sTemp = Sn.Clone()
            etotTemp = etot.Add(de)
        Else
            status = "no contact"

            Sn(0, 0) = 0
            Sn(1, 0) = 0

            Dep(0, 0) = 0
            Dep(1, 1) = 0

            sTemp = Sn.Clone()
            etotTemp = etot.Add(de)
        End If
    End Sub
    Function getstress()

        Return s

    End Function
    Sub update()

        ' Clones keep later trial calls from changing the committed values.
        s = sTemp.Clone()
        etot = etotTemp.Clone()

    End Sub

End Class
