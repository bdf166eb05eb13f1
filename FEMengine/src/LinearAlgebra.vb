''' <summary>
''' Plain array algebra used by the stress updates.
''' </summary>
Public Module LinearAlgebra
    ''' <summary>
    ''' Matrix product A*B of two rectangular arrays.
    ''' </summary>
    Public Function multiplyMatrix(ByVal A(,) As Double, ByVal B(,) As Double) As Double(,)
        Dim C(A.GetUpperBound(0), B.GetUpperBound(1)) As Double
        For i = 0 To A.GetUpperBound(0)
            For j = 0 To B.GetUpperBound(1)
                For k = 0 To A.GetUpperBound(1)
                    C(i, j) += A(i, k) * B(k, j)
                Next
            Next
        Next
        Return C
    End Function
End Module
