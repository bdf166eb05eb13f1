''' <summary>
''' Draws stratified, randomly jittered samples and fits a straight-line model by least squares.
''' Both samplers step an index up to n, shift it by a random fraction, divide by n, map the result
''' to a normal or uniform value, and pass the list to ShuffleList for random order. The fit
''' combines Jeval and rEval through MatrixOperations, solves with CholeskySolver, and adds that
''' step to the starting parameters.
''' </summary>
Module LatinHypercubeSampler
    Public Function LHSNormalDistribution(ByVal n, ByVal m1, ByVal m2) As Object

        Dim PI As Double = BinaryResources.GetInt(0) / n
        Dim cdfValue As Double '均匀分布
        Dim NormalValue As New List(Of Double) '正态分布
        Dim result As New List(Of Double) '正态分布
        Dim rand As New Random()
        For i = BinaryResources.GetInt(0) To n Step BinaryResources.GetInt(0)
            ' Each value is i over n, shifted by a random integer divided by a resource constant
            ' and by n, so each index step yields one jittered sample.
            cdfValue = (i - rand.Next(BinaryResources.GetInt(1), BinaryResources.GetInt(45)) / BinaryResources.GetDouble(88)) / n
            ' cdfValue is remapped by resource constants and passed through invErFunction, then
            ' scaled by m2 and shifted by m1.
            NormalValue.Add(m1 + m2 * (Math.Sqrt(BinaryResources.GetDouble(11)) * invErFunction(BinaryResources.GetDouble(11) * cdfValue - BinaryResources.GetDouble(9))))
        Next
        ShuffleList(NormalValue, result)
        Return result
    End Function

    Public Function LHSUniformDistribution(ByVal n, ByVal m1, ByVal m2) As Object
        Dim PI As Double = BinaryResources.GetInt(0) / n
        Dim cdfValue As Double = Nothing '均匀分布
        Dim NormalValue As New List(Of Double)
        Dim result As New List(Of Double)
        Dim rand As New Random()
        For i = BinaryResources.GetInt(0) To n Step BinaryResources.GetInt(0)
            cdfValue = (i - rand.Next(BinaryResources.GetInt(1), BinaryResources.GetInt(45)) / BinaryResources.GetDouble(88)) / n
            ' Linear map of cdfValue onto the span from m1 to m2; with m1 = 2, m2 = 6 and cdfValue
            ' 0.25 it gives 3.
            NormalValue.Add(m1 + cdfValue * (m2 - m1))
        Next

        ShuffleList(NormalValue, result)
        Return result
    End Function

    Public Function invErFunction(ByVal a)
        Dim pi As Double = BinaryResources.GetDouble(10)
        ' Evaluates a truncated power series in a, with coefficients and powers of the value named
        ' pi read from BinaryResources.
        Return BinaryResources.GetDouble(17) * Math.Sqrt(pi) * (a + pi / BinaryResources.GetDouble(95) * a ^ BinaryResources.GetInt(2) + BinaryResources.GetDouble(94) * Math.Pow(pi, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(1880) * a ^ BinaryResources.GetInt(16) + BinaryResources.GetDouble(621) * Math.Pow(pi, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(2808) * a ^ BinaryResources.GetInt(18) + BinaryResources.GetDouble(2809) * a ^ BinaryResources.GetInt(20) + BinaryResources.GetDouble(2810) * Math.Pow(pi, BinaryResources.GetDouble(60)) / BinaryResources.GetDouble(2811) * a ^ BinaryResources.GetInt(22))
    End Function
    Public Function ShuffleList(ByRef a, ByRef b)
        b.clear
        Dim count As Integer = a.Count - BinaryResources.GetInt(0)
        Dim rand As New Random()
        For i = BinaryResources.GetInt(1) To count
            ' The upper bound tracks a.Count, which drops by one each pass as a is consumed.
            Dim k As Integer = rand.Next(BinaryResources.GetInt(1), a.Count)

            b.add(a(k))
            ' Remove deletes the first element equal to the picked value, which with duplicate
            ' values may sit at a position other than k.
            a.Remove(a(k))
        Next
        Return b

    End Function
    Public Function LSfittingLog(ByRef x, ByRef y)
        Dim varname As String = TextDecoder.Decode("", 61852)
        Dim matrix(BinaryResources.GetInt(2) - 1, BinaryResources.GetInt(3) - 1) As Single
        For i = BinaryResources.GetInt(0) To UBound(matrix, BinaryResources.GetInt(0))
            matrix(i, BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
        Next
        Dim matrix_NZ, matrix_NZT As Single(,)
        Dim matrix_R As Single(,)
        Dim matrix_NZTNZ, matrix_NZTR As Object
        ' Jeval gives one row per x entry, holding a constant column and the x values.
        matrix_NZ = Jeval(varname, matrix, x)
        matrix_NZT = MatrixOperations.TransposeMatrix(matrix_NZ)
        matrix_R = rEval(varname, matrix, x, y)
        matrix_NZTNZ = MatrixOperations.multiplyMatrix(matrix_NZT, matrix_NZ)
        matrix_NZTR = MatrixOperations.multiplyMatrix(matrix_NZT, matrix_R)
        ' The CholeskySolver result for the normal-equation products is added to the starting
        ' parameters to give the fitted coefficients.
        Return CType(MatrixOperations.addMatrix(matrix, CholeskySolver.CholeskyDecomposition(matrix_NZTNZ, matrix_NZTR)), Single(,))

    End Function
    Public Function rEval(ByRef a, ByRef b, ByRef c, ByRef d)
        Dim matrix(UBound(c, BinaryResources.GetInt(0)), BinaryResources.GetInt(3) - 1) As Single
        For i = BinaryResources.GetInt(0) To UBound(c, BinaryResources.GetInt(0))
            ' The residual is y minus the line prediction: one parameter entry plus another times
            ' x.
            matrix(i, BinaryResources.GetInt(0)) = d(i, BinaryResources.GetInt(0)) - (b(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) + b(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) * c(i, BinaryResources.GetInt(0)))
        Next
        Return matrix
    End Function
    Public Function Jeval(ByRef a, ByRef b, ByRef c)
        Dim nn As Integer = UBound(c, BinaryResources.GetInt(0))
        Dim matrix(nn, BinaryResources.GetInt(2) - 1) As Single
        For i = BinaryResources.GetInt(0) To nn
            matrix(i, BinaryResources.GetInt(0)) = BinaryResources.GetFloat(0)
            matrix(i, BinaryResources.GetInt(3)) = c(i, BinaryResources.GetInt(0))
        Next
        Return matrix
    End Function
End Module
