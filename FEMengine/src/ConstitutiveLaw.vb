''' <summary>
''' Base type for material constitutive laws: it holds a model name, a material id and a yield flag,
''' and declares overridable hooks for initial stress, stress updates and stress queries, all empty
''' here, so any behaviour must come from an override.
''' </summary>
Public Class constitutiveLaw
    Public ModelType As String
    Public MATid As Integer
    ''' <summary>
    ''' Starts False, and nothing in this class changes it.
    ''' </summary>
    Public IsYielded As Boolean = False

    '---------------------------
    Public Overridable Sub ImposeInitialStress(sxx, syy, szz, syz, sxz, sxy)

    End Sub
    Public Overridable Sub CalculationDepSn3D(ByRef dePS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

    End Sub
    Public Overridable Sub CalculationDepSnPlaneStrain(ByRef de As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

    End Sub
    Public Overridable Sub CalculationDepSnPlaneStrainElastic(ByRef de As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Dep As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef Sn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)

    End Sub

    Public Overridable Sub update()

    End Sub
    ''' <summary>
    ''' With no Return and no declared type, this returns Nothing as Object unless an override
    ''' supplies a value.
    ''' </summary>
    Public Overridable Function getStress()

    End Function

End Class
