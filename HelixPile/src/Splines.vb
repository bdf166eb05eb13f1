''' <summary>
''' Fits a cubic spline through points y(0..n) by solving one tridiagonal system for the slope at
''' each point, then storing per-segment coefficients a to d. SplineValue finds the segment holding
''' a query x and evaluates its cubic.
''' </summary>
Public Class Splines
    Dim n As Integer
    Dim a(), b(), c(), d() As Single
    Dim x(), y() As Double
    Public Sub New(ByVal x As Object, ByVal y As Object) 'constractor
        Me.x = x
        Me.y = y
        n = UBound(x)

        ReDim a(n - 1), b(n - 1), c(n - 1), d(n - 1)

        Dim uig(n + 1, 1), d1(n + 1, 1) As Single
        Dim A1(n + 1, n + 1) As Single

        ' Indexing starts at 1, so row k is the slope equation for point k-1.
        A1(1, 1) = 2
        A1(1, 2) = 1

        For i = 2 To n Step 1
            A1(i, i - 1) = 1
            A1(i, i) = 4
            A1(i, i + 1) = 1

        Next

        A1(n + 1, n) = 1
        A1(n + 1, n + 1) = 2

        ReDim d1(n + 1, 1)

        d1(1, 1) = 3 * (y(1) - y(0))

        For i = 2 To n Step 1
            d1(i, 1) = 3 * (y(i) - y(i - 2))
        Next

        d1(n + 1, 1) = 3 * (y(n) - y(n - 1))

        uig = CholeskySolver.CholeskyDecomposition(A1, d1)

        ' Each cubic runs over t from 0 to 1, and a+b+c+d equals y(i+1).
        For i = 0 To n - 1 Step 1
            a(i) = y(i)
            b(i) = uig(i + 1, 1)
            c(i) = 3 * (y(i + 1) - y(i)) - 2 * uig(i + 1, 1) - uig(i + 2, 1)
            d(i) = 2 * (y(i) - y(i + 1)) + uig(i + 1, 1) + uig(i + 2, 1)
        Next
    End Sub

    Public Function SplineValue(ByVal xo As Object)
        Dim value As Object
        For i = 1 To n Step 1
            If xo >= x(i - 1) And xo <= x(i) Then
                ' For example, xo=3 in segment 2..4 gives t=0.5. An xo outside every segment
                ' returns 0.
                xo = (xo - x(i - 1)) / (x(i) - x(i - 1))
                value = d(i - 1) * xo ^ 3 + c(i - 1) * xo ^ 2 + b(i - 1) * xo + a(i - 1)
                Exit For
            Else : value = 0
            End If
        Next

        Return value
    End Function

End Class
