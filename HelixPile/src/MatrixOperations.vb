''' <summary>
''' Basic operations on 1-based Single matrices whose row and column 0 are left unused, supplying
''' the transposes, products and sums that the curve fitter needs to build its normal equations.
''' Each function allocates and returns a new matrix rather than writing into its inputs.
''' </summary>
Module MatrixOperations
    Function MatrixRange(ByRef a, ByVal db, ByVal deb, ByVal dd, ByVal ded)
        ' The bounds are inclusive: rows db..deb and columns dd..ded of a become rows 1..mb and
        ' columns 1..md, so db=2 and deb=4 give mb=3.
        Dim mb As Integer = deb - db + 1
        Dim md As Integer = ded - dd + 1
        Dim matriz(mb, md) As Single
        Dim i As Integer
        Dim j As Integer
        For i = 1 To mb
            For j = 1 To md
                matriz(i, j) = a(db + i - 1, dd + j - 1)
            Next
        Next
        Return matriz
    End Function
    Function TransposeMatrix(ByRef a)
        Dim i As Integer
        Dim j As Integer
        Dim matriz(UBound(a, 2), UBound(a)) As Single
        For i = 1 To UBound(a)
            For j = 1 To UBound(a, 2)
                matriz(j, i) = a(i, j)
            Next
        Next
        Return matriz
    End Function
    Function multiplyMatrix(ByRef a, ByRef b)
        Dim ar As Single = UBound(a)
        Dim ac As Single = UBound(a, 2)
        Dim br As Single = UBound(b, 2)
        ' The result has a's row count and b's column count, and the inner loop runs over a's
        ' columns, so b needs at least that many rows.
        Dim matriz(ar, br) As Single
        Dim i As Integer
        Dim j As Integer
        Dim h As Integer
        For i = 1 To ar
            For j = 1 To br
                For h = 1 To ac
                    matriz(i, j) += a(i, h) * b(h, j)
                Next
            Next
        Next
        Return matriz
    End Function
    Function addMatrix(ByRef a, ByRef b)
        Dim i As Integer
        Dim j As Integer
        Dim matriz(UBound(a), UBound(a, 2)) As Single
        For i = 1 To UBound(a)
            For j = 1 To UBound(a, 2)
                matriz(i, j) = a(i, j) + b(i, j)
            Next
        Next
        Return matriz
    End Function
    Function diffMatrix(ByRef a, ByRef b)
        Dim i As Integer
        Dim j As Integer
        Dim matriz(UBound(a), UBound(a, 2)) As Single
        For i = 1 To UBound(a)
            For j = 1 To UBound(a, 2)
                matriz(i, j) = a(i, j) - b(i, j)
            Next
        Next
        Return matriz
    End Function

End Module
