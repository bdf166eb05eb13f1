' Fits a cubic spline through the points in y by solving a tridiagonal system once, in the
' constructor, for a slope at every point, then storing four polynomial coefficients per segment.
' Each segment is parameterised from 0 to 1 whatever the x spacing, so SplineValue uses x only to
' pick a segment and rescale its input. copyme duplicates the fitted state into a new instance.
Option Strict Off
Option Explicit On

Public Class SplinesLORNETIA


    Dim n As Integer

    Dim a() As Single
    Dim b() As Single
    Dim c() As Single
    Dim d() As Single
    Public x() As Double
    Public y() As Double

    Public Sub New()
    End Sub


    Public Sub New(ByVal x, ByVal y)
        Me.x = x
        Me.y = y

        ' n is the highest index, so there are n+1 points and n segments, and each coefficient
        ' array holds one entry per segment.
        n = UBound(x)

        ReDim a(n - 1)
        ReDim b(n - 1)
        ReDim c(n - 1)
        ReDim d(n - 1)

        Dim i As Integer
        Dim ydd(n + 1, 1) As Single

        ' These arrays are indexed from 1, so their row 0 and column 0 stay unused.
        Dim Aspline(n + 1, n + 1) As Single
        Dim b_out(n + 1, 1) As Single


        Aspline(1, 1) = 2
        Aspline(1, 2) = 1
        For i = 2 To n
            Aspline(i, i - 1) = 1
            Aspline(i, i) = 4
            Aspline(i, i + 1) = 1
        Next


        Aspline(n + 1, n) = 1
        Aspline(n + 1, n + 1) = 2

        b_out(1, 1) = 3 * (y(1) - y(0))


        For i = 2 To n
            b_out(i, 1) = 3 * (y(i) - y(i - 2))
        Next


        b_out(n + 1, 1) = 3 * (y(n) - y(n - 1))


        ' Result row k is the slope at point k-1 in the unit parameter, because b(i) is the
        ' cubic's derivative at the start of its segment.
        ydd = CholeskySolver.CholeskyDecomposition(Aspline, b_out)
        For i = 0 To n - 1
            a(i) = y(i)
            b(i) = ydd(i + 1, 1)
            ' With these c and d, the cubic reaches y(i+1) at t = 1 with slope ydd(i+2, 1).
            c(i) = 3 * (y(i + 1) - y(i)) - 2 * ydd(i + 1, 1) - ydd(i + 2, 1)
            d(i) = 2 * (y(i) - y(i + 1)) + ydd(i + 1, 1) + ydd(i + 2, 1)

        Next


    End Sub

    ' This function implements the third degree polynomial found
    ' between the i-1 and i element in the vector x.
    Public Function SplineValue(ByVal xo)


        Dim i As Integer
        For i = 1 To n
            If (xo >= x(i - 1)) And (xo <= x(i)) Then

                ' Maps xo into 0..1 within the segment; for example, x = 0, 2, 4 and xo = 3 give i
                ' = 2 and t = 0.5.
                xo = (xo - x(i - 1)) / (x(i) - x(i - 1))
                SplineValue = d(i - 1) * (xo ^ 3) + c(i - 1) * (xo ^ 2) + _
                b(i - 1) * xo + a(i - 1)

                Exit Function
            End If
        Next i

        ' Reached only when xo lies outside every segment.
        SplineValue = 0

    End Function

    Public Function getXYfromL(ByRef L) As Object


        Dim i As Integer

        For i = 0 To UBound(x)
        Next i


    End Function

    Public Function copyme() As Object
        Dim ToolOut As New SplinesLORNETIA
        Dim i As Integer
        ToolOut.n = Me.n

        ReDim ToolOut.a(n - 1)
        ReDim ToolOut.b(n - 1)
        ReDim ToolOut.c(n - 1)
        ReDim ToolOut.d(n - 1)

        ReDim ToolOut.x(0 To n)
        ReDim ToolOut.y(0 To n)

        For i = 0 To n - 1
            ToolOut.a(i) = Me.a(i)
            ToolOut.b(i) = Me.b(i)
            ToolOut.c(i) = Me.c(i)
            ToolOut.d(i) = Me.d(i)
        Next

        For i = 0 To n

            ToolOut.x(i) = Me.x(i)
            ToolOut.y(i) = Me.y(i)

        Next

        copyme = ToolOut
    End Function
End Class
