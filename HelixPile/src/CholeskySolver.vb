''' <summary>
''' Solves a symmetric positive definite system A*x=b by building the lower triangular Cholesky
''' factor L of A and its transpose, then solving L*y=b by forward substitution and L^T*x=y by back
''' substitution. All matrices are indexed from 1, so row and column 0 are allocated but unused, and
''' right-hand sides and results are single-column arrays read from column 1.
''' </summary>
Module CholeskySolver
    ''' <summary>
    ''' Resuelve el sistema de ecuaciones lineales A*x=b
    ''' A es cuadrada, simetrica, positiva definida
    ''' </summary>
    ''' <remarks>Tomado del libro Numerical Recipes: The Art of Scientific Computing de William H. Press</remarks>
    Public Function CholeskyDecomposition(ByRef a, ByRef b)
        Dim L(UBound(a), UBound(a, 2)) As Single
        Dim L_pro(UBound(a), UBound(a, 2)) As Single
        Dim y(,) As Single
        Dim x(,) As Single
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sum As Single
        For i = 1 To UBound(a)
            For j = 1 To UBound(a)
                ' Only the lower triangle (j <= i) is computed, so entries above the diagonal stay
                ' zero.
                If j > i Then Exit For

                If i = j Then
                    sum = 0
                    For k = 1 To j - 1
                        sum = sum + L(i, k) ^ 2
                    Next
                    L(i, j) = Math.Sqrt(a(i, j) - sum)
                    L_pro(j, i) = L(i, j)
                Else
                    sum = 0
                    For k = 1 To j - 1
                        sum = sum + L(i, k) * L(j, k)
                    Next
                    ' L(j,j) is already set because j < i and rows are filled in order; for
                    ' example a = [[4,2],[2,3]] gives L11=2, L21=2/2=1 and L22=sqrt(3-1).
                    L(i, j) = (a(i, j) - sum) / L(j, j)
                    L_pro(j, i) = L(i, j)
                End If
            Next
        Next
        '     L * (L ^ T * x) = b
        '        L * y = b
        y = frontSolution(L, b)
        '        L ^ T * x = y
        x = backSolution(L_pro, y)
        Return x
    End Function
    Public Function frontSolution(ByRef a, ByRef b)
        Dim x(UBound(a), 1) As Single
        Dim i As Integer
        Dim j As Integer
        Dim sum As Single
        For i = 1 To UBound(a)
            sum = 0
            For j = 1 To i - 1
                sum = sum + a(i, j) * x(j, 1)

            Next
            x(i, 1) = (b(i, 1) - sum) / a(i, i)
        Next
        Return x
    End Function
    Public Function backSolution(ByRef a, ByRef b)
        Dim n As Single = UBound(a)
        Dim x(n, 1) As Single
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim sum As Single
        For i = 1 To n
            j = n + 1 - i
            sum = 0
            For k = j + 1 To n
                ' m walks the already solved unknowns from n down to j+1; with n=3 and j=1, k=2
                ' gives m=3 and k=3 gives m=2.
                m = j + 1 - k + n
                sum = sum + a(j, m) * x(m, 1)
            Next
            x(j, 1) = (b(j, 1) - sum) / a(j, j)
        Next
        Return x
    End Function

End Module
