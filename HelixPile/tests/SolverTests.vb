Namespace HelixPile.Tests
    ' The program's own linear solver (CholeskySolver.vb), used through its public module as the program calls it.
    Public Class SolverTests
        <Fact>
        Public Sub CholeskySolvesASymmetricPositiveDefiniteSystem()
            ' Arrays are 1-based as the program builds them: row/column 0 is unused.
            Dim a(2, 2) As Single
            a(1, 1) = 4 : a(1, 2) = 2
            a(2, 1) = 2 : a(2, 2) = 3
            Dim b(2, 1) As Single
            b(1, 1) = 8 : b(2, 1) = 8
            Dim x = Global.HelixPile.CholeskySolver.CholeskyDecomposition(a, b)
            Assert.Equal(1.0, CDbl(x(1, 1)), 4)
            Assert.Equal(2.0, CDbl(x(2, 1)), 4)
        End Sub
    End Class
End Namespace
