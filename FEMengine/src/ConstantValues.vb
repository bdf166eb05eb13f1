Imports MathNet.Numerics.LinearAlgebra.Double

''' <summary>
''' Constant tensors of the stress updates. The plane-strain ones are in {xx, yy, xy} with
''' engineering shear: FOID the fourth-order identity, SOPID the second-order identity, DEVPRJ the
''' deviatoric projection. Id is the 6x6 deviatoric projection in {xx, yy, zz, yz, xz, xy} and
''' IdentityV3 the 3x3 identity.
''' </summary>
Public Module ConstantValues
    Public FOID(2, 2) As Double
    Public SOPID(2) As Double
    Public DEVPRJ(2, 2) As Double
    Public Id As DenseMatrix
    Public IdentityV3 As DenseMatrix

    Sub New()
        parametrizeConstants()
    End Sub

    Public Sub parametrizeConstants()
        SOPID = New Double() {1, 1, 0}
        FOID = New Double(2, 2) {{1, 0, 0}, {0, 1, 0}, {0, 0, 0.5}}
        For i = 0 To 2
            For j = 0 To 2
                DEVPRJ(i, j) = FOID(i, j) - SOPID(i) * SOPID(j) / 3
            Next
        Next
        IdentityV3 = DenseMatrix.CreateIdentity(3)
        Id = New DenseMatrix(6, 6)
        For i = 0 To 5
            For j = 0 To 5
                If i < 3 And j < 3 Then Id(i, j) = If(i = j, 1, 0) - 1 / 3
            Next
            If i >= 3 Then Id(i, i) = 0.5
        Next
    End Sub
End Module
