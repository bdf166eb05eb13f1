''' <summary>
''' Fits a two-parameter model by one Gauss-Newton step from the start point (1,1). The Jacobian and
''' the residual vector are built from the x and y data, the normal equations J^T*J*delta = J^T*r
''' are solved with CholeskyDecomposition, and delta is added to the start point. Both models are
''' linear in their parameters, so this single step reaches the least-squares solution.
''' </summary>
Module CurveFitter
    Function LSfitting(ByRef a, ByRef b, ByRef c)
        Dim Y(2, 1) As Single
        Dim i As Integer
        For i = 1 To UBound(Y)
            Y(i, 1) = 1
        Next
        Dim A_pro As Single(,) = Jeval(a, Y, b)
        Dim A_ As Single(,) = TransposeMatrix(A_pro)
        Dim X As Single(,) = rEval(a, Y, b, c)
        Dim solu As Single(,) = CholeskyDecomposition(multiplyMatrix(A_, A_pro), multiplyMatrix(A_, X))
        Dim solu_adic As Single(,) = addMatrix(Y, solu)
        If a = "Log" Then
            ' In "Log" mode the fit is ln y = p1 + p2*ln x, so p1 is turned into the power-law
            ' coefficient e^p1.
            solu_adic(1, 1) = Math.Exp(solu_adic(1, 1))
        End If
        Return (solu_adic)
    End Function
    Public Function rEval(ByRef a, ByRef b, ByRef c, ByRef d)
        Dim A_pro(UBound(c), 1) As Single
        If a = "Log" Then
            Dim i As Integer
            For i = 1 To UBound(c)
                A_pro(i, 1) = Math.Log(d(i, 1)) - (b(1, 1) + b(2, 1) * Math.Log(c(i, 1)))
            Next
        ElseIf a = "EXP" Then
            Dim j As Integer
            For j = 1 To UBound(c)
                A_pro(j, 1) = d(j, 1) - (b(1, 1) + b(2, 1) * Math.Log(c(j, 1)))
            Next
        End If

        Return A_pro
    End Function
    Public Function Jeval(ByRef a, ByRef b, ByRef c)
        Dim n As Integer = UBound(c)
        Dim A_pro(n, 2) As Single
        If a = "Log" Then
            Dim j As Integer
            For j = 1 To n
                A_pro(j, 1) = 1
                A_pro(j, 2) = Math.Log(c(j, 1))
            Next
        ElseIf a = "EXP" Then
            Dim j As Integer
            For j = 1 To n
                A_pro(j, 1) = 1
                A_pro(j, 2) = Math.Log(c(j, 1))
            Next
        End If

        Return A_pro
    End Function
End Module
