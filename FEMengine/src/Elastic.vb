''' <summary>
''' Linear elastic plane-strain law: it builds the stiffness from Young's modulus and Poisson's
''' ratio, then adds stiffness times the strain increment to the committed stress to get a trial
''' stress. The trial stays in SnTemp until update commits it to Sn, which getStress reports.
''' </summary>
Public Class Elastic
    Inherits constitutiveLaw
    Dim E As Double ' Young's modulus
    Dim v As Double 'Poisson's ratio
    Dim Sn As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 1) 'Sigma_(n-1)  
    Dim SnTemp As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

    Public Sub New(ByVal MATid, ByVal E, ByVal v)
        Me.E = E
        Me.v = v
        Me.MATid = MATid
    End Sub


    Public Overrides Sub CalculationDepSn3D(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)


    End Sub

    Public Overrides Sub CalculationDepSnPlaneStrain(ByRef de As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        ' Shared factor E/((1-2v)(1+v)); with E=200 and v=0.25 it is 320, giving Dep(0,0)=240,
        ' Dep(0,1)=80 and Dep(2,2)=80.
        Dim ECPS As Double = E / (1 - 2 * v) / (1 + v)
        Dep(0, 0) = (1 - v) * ECPS
        Dep(0, 1) = v * ECPS
        Dep(1, 0) = v * ECPS
        Dep(1, 1) = (1 - v) * ECPS
        Dep(2, 2) = (1 / 2 - v) * ECPS

        ' Me.Sn is the committed field, since the parameter Sn hides it; the field is left
        ' unchanged here.
        SnTemp = Me.Sn + Dep * de
        Sn = SnTemp.Clone()
    End Sub

    Public Function CopyMat()
        Return New Elastic(MATid, E, v)
    End Function

    Public Overrides Function getStress()
        Dim q As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        q(0, 0) = Sn(0, 0)
        q(1, 0) = Sn(1, 0)
        ' The in-plane shear goes to slot 5 of the six-component vector; the out-of-plane entries
        ' stay zero.
        q(5, 0) = Sn(2, 0)
        Return q
    End Function

    Public Overrides Sub update()
        ' Commits the trial stress set by CalculationDepSnPlaneStrain, so that call must come
        ' first.
        Sn = SnTemp.Clone()
    End Sub
End Class
