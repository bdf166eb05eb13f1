' Holds the state of a hardening constitutive law for one material: reference stiffnesses,
' strength parameters, and a 6x1 stress, strain and plastic-strain state, each with a Temp twin.
' The constructor stores the parameters and builds Identity and an unscaled elastic pattern in
' Cel. ImposeInitialStress loads a starting stress and records its major principal stress.
Partial Public Class HardeningModel
    Inherits constitutiveLaw

#Region "Variables"
    Dim E50ref As Double
    Dim sigmaref As Double
    Dim Eurref As Double
    Dim vur As Double
    Dim Gur As Double
    Dim Kur As Double
    Dim Eur As Double

    Dim phi As Double
    Dim psi As Double
    Dim c As Double

    Dim I1, I2, I3 As Decimal
    Dim f As Double
    Dim s1, s2, s3 As Double

    Dim snR As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim etot As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim ep As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim gamap As Double
    Dim sigma1 As Double

    Dim snRtemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim eptemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim etotTemp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
    Dim gamapTemp As Double
    Dim sigma1Temp As Double

    Dim Cel As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 6)
    Dim Identity As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
#End Region

#Region "Constructors"
    Public Function getetot()
        ' Clone gives the caller a copy, so changing it leaves the stored total strain unchanged.
        Return etot.Clone()
    End Function

    Public Sub New(ByVal MATid, ByVal E50ref, ByVal Eurref, ByVal sigmaref, ByVal v, ByVal c, ByVal phi, ByVal psi)
        Me.ModelType = "Hardening"
        ' Only the three normal entries are 1, so Identity times the stress vector gives the trace
        ' (sxx+syy+szz).
        Identity(0, 0) = 1.0
        Identity(1, 0) = 1.0
        Identity(2, 0) = 1.0
        Me.MATid = MATid
        Me.E50ref = E50ref
        Me.Eurref = Eurref
        Me.sigmaref = sigmaref
        vur = v
        Dim Gref As Double = Eurref / (1 - 2 * v) / (1 + v)

        ' This is the isotropic elastic matrix without the factor Gref; for v=0.2 the diagonal is
        ' 0.8, off-diagonal 0.2 and shear 0.3.
        Cel(0, 0) = 1 - v
        Cel(0, 1) = v
        Cel(0, 2) = v
        Cel(1, 0) = v
        Cel(1, 1) = 1 - v
        Cel(1, 2) = v
        Cel(2, 0) = v
        Cel(2, 1) = v
        Cel(2, 2) = 1 - v
        Cel(3, 3) = 0.5 - v
        Cel(4, 4) = 0.5 - v
        Cel(5, 5) = 0.5 - v


        Me.phi = phi
        Me.psi = psi
        Me.c = c
    End Sub
#End Region

#Region "Methods"

    Public Overrides Sub ImposeInitialStress(ByVal sxx, ByVal syy, ByVal szz, ByVal syz, ByVal sxz, ByVal sxy)
        ' Components follow Voigt order xx,yy,zz,yz,xz,xy, matching the shear rows 3-5 of Cel.
        snR(0, 0) = sxx
        snR(1, 0) = syy
        snR(2, 0) = szz
        snR(3, 0) = syz
        snR(4, 0) = sxz
        snR(5, 0) = sxy
        calcPrincipalStresses(snR)
        ' s1 is read straight after calcPrincipalStresses(snR), so it holds the principal stress
        ' of this stress.
        sigma1 = s1
        If Double.IsNaN(sigma1) Then
            MsgBox("nan")
        End If
    End Sub
#End Region


End Class
