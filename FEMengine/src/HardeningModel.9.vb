' Converts between 3x3 tensors and six-entry Voigt columns ordered xx, yy, zz, yz, xz, xy, returns
' the stored stress, clones the material with its current stress, and computes a double-dot
' product of two symmetric tensors held in Voigt form.
Imports MathNet.Numerics.LinearAlgebra
Imports System.Math

Partial Public Class HardeningModel
    Inherits constitutiveLaw

    ''' <summary>
    ''' Only the upper triangle of B is read, so B must be symmetric; each entry is rounded to 7
    ''' decimals, e.g. 0.123456789 becomes 0.1234568.
    ''' </summary>
    Function voigtToNormal(ByVal B) As Object
        Dim voigt2D As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(6, 1)
        voigt2D(0, 0) = Round(B(0, 0), 7)
        voigt2D(1, 0) = Round(B(1, 1), 7)
        voigt2D(2, 0) = Round(B(2, 2), 7)
        voigt2D(3, 0) = Round(B(1, 2), 7)
        voigt2D(4, 0) = Round(B(0, 2), 7)
        voigt2D(5, 0) = Round(B(0, 1), 7)
        Return voigt2D
    End Function

    Overrides Function getStress()
        Return snR
    End Function
    Function CopyMat()
        Dim mat As HardeningModel = New HardeningModel(MATid, E50ref, Eurref, sigmaref, vur, c, phi, psi)
        ' The clone starts from this material's current stress snR rather than a zero stress.
        mat.ImposeInitialStress(snR(0, 0), snR(1, 0), snR(2, 0), snR(3, 0), snR(4, 0), snR(5, 0))
        Return mat
    End Function

    Function InnerProduct(ByVal A, ByVal B) As Object 'to calculate double dot product of

        Dim Tensor2DS As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        Dim TensorS As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)

        Tensor2DS(0, 0) = A(0, 0)
        Tensor2DS(1, 1) = A(1, 0)
        Tensor2DS(2, 2) = A(2, 0)
        Tensor2DS(1, 2) = A(3, 0)
        Tensor2DS(2, 1) = A(3, 0)
        Tensor2DS(0, 2) = A(4, 0)
        Tensor2DS(2, 0) = A(4, 0)
        Tensor2DS(0, 1) = A(5, 0)
        Tensor2DS(1, 0) = A(5, 0)


        TensorS(0, 0) = B(0, 0)
        TensorS(1, 1) = B(1, 0)
        TensorS(2, 2) = B(2, 0)
        TensorS(1, 2) = B(3, 0)
        TensorS(2, 1) = B(3, 0)
        TensorS(0, 2) = B(4, 0)
        TensorS(2, 0) = B(4, 0)
        TensorS(0, 1) = B(5, 0)
        TensorS(1, 0) = B(5, 0)
        ' trace(Aᵀ·B) sums the products of matching entries, so each shear term counts twice: A =
        ' B = (0,0,0,0,0,1) gives 2.
        Return Tensor2DS.TransposeThisAndMultiply(TensorS).Trace
    End Function


End Class
