''' <summary>
''' Estimates a curvature value at each sample by fitting a cubic in z to a five-sample window of ux
''' and evaluating the fit's second derivative. CalculateCurvature picks the window. LSfitting
''' builds the Jacobian (Jeval) and the residual (rEval) at the starting coefficients, then forms
''' the normal equations AᵀA·Δ = Aᵀr with TransposeMatrix and multiplyMatrix. CholeskyDecomposition
''' solves them by chaining frontSolution and backSolution, and addMatrix adds Δ to the starting
''' coefficients. Every helper indexes from 1, so row and column 0 are allocated but unused, and
''' UBound gives the size.
''' </summary>
Public Class InclinationFitting
    Public Shared Function CalculateCurvature(ByVal z As List(Of Double), ByVal ux As List(Of Double)) As List(Of Double)
        Dim curvature As New List(Of Double)
        ' Needs at least five samples. Indexes 0 and 1 reuse the first five samples, the last two
        ' indexes reuse the last five, and all others use a window centred on the index.
        For index = 0 To z.Count - 1 Step 1
            Dim Ap(5, 1), Apx(5, 1), Fa(,) As Double
            If index - 2 < 0 Then
                For index2 = 1 To 5 Step 1
                    Ap(index2, 1) = z(index2 - 1)
                    Apx(index2, 1) = ux(index2 - 1)
                Next
                Fa = LSfitting("LINEAR", Ap, Apx)
                ' For the cubic a(z³ − 3·z1·z²) + b·z + c, the second derivative is 6a·z − 6a·z1,
                ' where z1 is Ap(1, 1).
                curvature.Add(z(index) * 6 * Fa(1, 1) + 2 * (-3 * Fa(1, 1) * Ap(1, 1)))
            ElseIf index + 2 > z.Count - 1 Then
                For index1 = 1 To 5 Step 1
                    ' With 10 samples, index1 = 1..5 maps to positions 5..9.
                    Ap(index1, 1) = z(z.Count - 1 + index1 - 5)
                    Apx(index1, 1) = ux(z.Count - 1 + index1 - 5)
                Next
                Fa = LSfitting("LINEAR", Ap, Apx)
                curvature.Add(z(index) * 6 * Fa(1, 1) + 2 * Fa(2, 1))
            Else
                For index1 = 1 To 5 Step 1
                    ' Offsets run from −2 to +2, so index 4 takes samples 2 to 6.
                    Ap(index1, 1) = z(index + (index1 - 3))
                    Apx(index1, 1) = ux(index + (index1 - 3))
                Next
                Fa = LSfitting("LINEAR", Ap, Apx)
                curvature.Add(z(index) * 6 * Fa(1, 1) + 2 * Fa(2, 1))
            End If

        Next
        Return curvature
    End Function
    Public Shared Function LSfitting(ByRef type As String, ByRef X As Double(,), ByRef Y As Double(,))
        Dim A1 As Double(,),
    Atrans As Double(,),
    b As Double(,),
    a(,) As Double
        '3 Parameter Fitting
        If type = "POLYNOMIAL3" Then
            ReDim a(3, 1)
        End If
        'multi Fitting
        If type = "MultiFitting" Then
            ReDim a(4, 1)
        End If

        'Create Coefficient Matrix
        For index1 = 1 To UBound(a, 1) Step 1
            ' Coefficients start at zero, so the residual equals y. For models linear in their
            ' coefficients, one normal-equation solve then yields the least-squares coefficients
            ' directly.
            a(index1, 1) = 0
        Next

        A1 = Jeval(type, a, X)
        Atrans = TransposeMatrix(A1)
        b = rEval(type, a, X, Y)
        ' The correction Δ from solving AᵀA·Δ = Aᵀr is added to the starting coefficients.
        Return addMatrix(a, CholeskyDecomposition(multiplyMatrix(Atrans, A1), multiplyMatrix(Atrans, b)))

    End Function
    Public Shared Function rEval(ByRef functiontype, ByRef b, ByRef x, ByRef y)
        Dim A(UBound(x, 1), 1) As Double

        If (functiontype = "MultiFitting") Then
            For index = 1 To UBound(x, 1) Step 1
                ' The cubic term is anchored at the window's first abscissa x(1, 1), matching the
                ' Jacobian column built for the "LINEAR" type.
                A(index, 1) = y(index, 1) - (b(1, 1) * x(index, 1) ^ 3 + -3 * b(1, 1) * x(1, 1) * x(index, 1) ^ 2 + b(2, 1) * x(index, 1) + b(3, 1))
            Next
        ElseIf (functiontype = "POLYNOMIAL3") Then
            For index = 1 To UBound(x, 1) Step 1
                A(index, 1) = y(index, 1) - (b(1, 1) * x(index, 1) ^ 3 + b(2, 1) * x(index, 1) ^ 2 + b(3, 1) * x(index, 1) + b(4, 1))
            Next
        End If

        Return A
    End Function
    Public Shared Function Jeval(ByRef functiontype, ByRef b, ByRef x)

        Dim n As Integer = UBound(x, 1)
        Dim j(,) As Double
        If (functiontype = "LINEAR") Then
            ReDim j(n, 3)
            For index = 1 To n Step 1
                ' Column 1 is the derivative with respect to the first coefficient. For x = 2 and
                ' x(1, 1) = 1 it gives 8 − 6 = 2.
                j(index, 1) = x(index, 1) ^ 3 - 3 * x(1, 1) * x(index, 1) ^ 2
                j(index, 2) = x(index, 1)
                j(index, 3) = 1
            Next
        ElseIf functiontype = "POLYNOMIAL3" Then
            ReDim j(n, 4)
            For index = 1 To n Step 1
                j(index, 1) = x(index, 1) ^ 3
                j(index, 2) = x(index, 1) ^ 2
                j(index, 3) = x(index, 1)
                j(index, 4) = 1
            Next
        End If
        Return j
    End Function
    Public Shared Function CholeskyDecomposition(ByRef A, ByRef b)

        Dim sum As Double
        Dim L(UBound(A, 1), UBound(A, 2)) As Double
        Dim U(UBound(A, 1), UBound(A, 2)) As Double

        ' Factorises A = L·Lᵀ, filling only the lower triangle because j stops at k. A must be
        ' symmetric positive definite, or Sqrt gets a negative argument. For [[4,2],[2,5]]: L11 =
        ' 2, L21 = 1, L22 = √(5 − 1) = 2.
        For k = 1 To UBound(A, 1) Step 1
            For j = 1 To UBound(A, 1) Step 1
                If j > k Then Exit For
                If k = j Then
                    sum = 0
                    For i = 1 To j - 1 Step 1
                        sum += (L(k, i) ^ 2)
                    Next
                    L(k, j) = Math.Sqrt(A(k, j) - sum)
                    U(j, k) = L(k, j)
                Else
                    sum = 0
                    For i = 1 To j - 1 Step 1
                        sum += (L(k, i) * L(j, i))
                    Next
                    L(k, j) = (A(k, j) - sum) / L(j, j)
                    U(j, k) = L(k, j)

                End If
            Next
        Next
        ' U holds Lᵀ. Solves L·c = b, then Lᵀ·d = c.
        Return backSolution(U, frontSolution(L, b))
    End Function
    Public Shared Function frontSolution(ByRef L, ByRef b)

        Dim sum As Double
        Dim c(UBound(L, 1), 1) As Double
        For k = 1 To UBound(L, 1) Step 1
            sum = 0
            For j = 1 To k - 1 Step 1
                sum += L(k, j) * c(j, 1)
            Next
            ' Forward substitution in top-down order, because each c(k) uses the c(j) values
            ' already found above it.
            c(k, 1) = (b(k, 1) - sum) / L(k, k)
        Next
        Return c
    End Function
    Public Shared Function backSolution(ByRef U, ByRef b)

        Dim m As Double
        Dim sum As Double
        Dim k, n As Integer
        m = UBound(U, 1)
        Dim d(m, 1) As Double

        For i As Integer = 1 To m Step 1
            ' Rows are solved bottom-up because each d(k) needs the later d values.
            k = m + 1 - i
            sum = 0
            For j As Integer = k + 1 To m Step 1
                ' As j runs from k+1 to m, n runs from m down to k+1. For m = 4 and k = 2, n is 4
                ' and then 3.
                n = k + 1 - j + m
                sum += U(k, n) * d(n, 1)
            Next
            d(k, 1) = (b(k, 1) - sum) / U(k, k)
        Next
        Return d
    End Function
    Public Shared Function TransposeMatrix(ByRef A)
        Dim C(UBound(A, 2), UBound(A, 1)) As Double
        For index = 1 To UBound(A, 1) Step 1
            For index1 = 1 To UBound(A, 2) Step 1
                C(index1, index) = A(index, index1)
            Next
        Next
        Return C
    End Function
    Public Shared Function multiplyMatrix(ByRef A, ByRef B)

        ' The inner dimension is taken from A's column count, so B needs at least that many rows.
        ' Results accumulate into c, which starts at zero.
        Dim n, m, s As Double
        m = UBound(A, 1)
        n = UBound(A, 2)
        s = UBound(B, 2)
        Dim c(m, s) As Double

        For i As Integer = 1 To m Step 1
            For j As Integer = 1 To s Step 1
                For k As Integer = 1 To n Step 1
                    c(i, j) = c(i, j) + A(i, k) * B(k, j)
                Next
            Next
        Next
        Return c

    End Function
    Public Shared Function addMatrix(ByRef A, ByRef B)

        ' The loops use A's bounds, so B must be at least as large as A.
        Dim C(UBound(A, 1), UBound(A, 2)) As Double

        For i = 1 To UBound(A, 1) Step 1
            For j = 1 To UBound(A, 2) Step 1
                C(i, j) = A(i, j) + B(i, j)
            Next
        Next
        Return C
    End Function

End Class
