' Fits a cubic spline through ordered points, writing each segment as a cubic in a local parameter
' that runs from 0 to 1 between neighbouring x values, and tabulates cumulative arc length along
' it. The constructor solves for the knot derivatives, turns them into per-segment coefficients,
' integrates length segment by segment with simpsonRuleL and records knot slopes in theta. The
' lookup functions pick a segment by arc length or by x and evaluate inside it. They rely on
' ArcLengths and the coefficient arrays, which the constructor fills or copyme copies.
' SplineXvalue inverts arc length by calling SplineL repeatedly.
Imports System.Math

Public Class SplineArcLength

    Public Parameters() As Double
    Public XValues() As Double
    Public YValues() As Double
    ''' <summary>
    ''' Cumulative length from the first knot: entry 0 stays 0 and entry i ends at knot i.
    ''' </summary>
    Public ArcLengths() As Double


    ''' <summary>
    ''' Slope dy/dx at each knot.
    ''' </summary>
    Public theta() As Double

    ''' <summary>
    ''' Segment count, equal to UBound of the x array, so there are n+1 knots.
    ''' </summary>
    Private n As Integer


    ''' <summary>
    ''' Coefficients of y = a + b*t + c*t^2 + d*t^3 for each segment, indexed 0 to n-1 and held as
    ''' Single.
    ''' </summary>
    Private a() As Single
    Private b() As Single
    Private c() As Single
    Private d() As Single

    ''' <summary>
    ''' Leaves every array unallocated; copyme fills them directly.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal x, ByVal y)
        Me.XValues = x
        Me.YValues = y
        Me.n = UBound(x)

        ReDim Me.a(Me.n - 1)
        ReDim Me.b(Me.n - 1)
        ReDim Me.c(Me.n - 1)
        ReDim Me.d(Me.n - 1)

        ' These arrays are used from index 1, so row k belongs to knot k-1.
        Dim sol(Me.n + 1, 1), M(Me.n + 1, Me.n + 1), bV(Me.n + 1, 1) As Single

        ' Tridiagonal system for the derivatives in t. For x = 0,1,2 and y = 0,1,2, the rows 2 1 /
        ' 1 4 1 / 1 2 with right side 3, 6, 3 give derivatives 1,1,1, and c and d then come out as
        ' 0, a straight line.
        M(1, 1) = 2
        M(1, 2) = 1
        For i = 2 To Me.n
            M(i, i - 1) = 1
            M(i, i) = 4
            M(i, i + 1) = 1
        Next i
        M(Me.n + 1, Me.n) = 1
        M(Me.n + 1, Me.n + 1) = 2

        bV(1, 1) = 3 * (y(1) - y(0))
        For i = 2 To Me.n
            bV(i, 1) = 3 * (y(i) - y(i - 2))
        Next i
        bV(Me.n + 1, 1) = 3 * (y(Me.n) - y(Me.n - 1))

        ' sol(k,1) is read as the derivative at knot k-1.
        sol = CholeskySolver.CholeskyDecomposition(M, bV)

        For i = 0 To Me.n - 1
            Me.a(i) = y(i)
            Me.b(i) = sol(i + 1, 1)
            Me.c(i) = 3 * (y(i + 1) - y(i)) - 2 * sol(i + 1, 1) - sol(i + 2, 1)
            Me.d(i) = 2 * (y(i) - y(i + 1)) + sol(i + 1, 1) + sol(i + 2, 1)
        Next i

        ReDim ArcLengths(Me.n)

        For i = 1 To Me.n

            ArcLengths(i) = ArcLengths(i - 1) + simpsonRuleL(19, x(i - 1), x(i), i)

        Next i

        ReDim theta(Me.n)
        Dim xt
        xt = (x(0) - x(0)) / (x(1) - x(0))
        ' With xt = 0 this is b(0) over the first interval width; the loop uses xt = 1, the slope
        ' at the end of segment i-1.
        theta(0) = (3 * Me.d(0) * xt ^ 2 + 2 * Me.c(0) * xt + Me.b(0)) / (x(1) - x(0))
        For i = 1 To Me.n
            xt = (x(i) - x(i - 1)) / (x(i) - x(i - 1))
            theta(i) = (3 * Me.d(i - 1) * xt ^ 2 + 2 * Me.c(i - 1) * xt + Me.b(i - 1)) / (x(i) - x(i - 1))
        Next i

    End Sub

    Public Function SplineValue(ByVal xo, ByVal Li)

        For i = 1 To Me.n
            ' An Li on a shared boundary matches the earlier segment; an out-of-range Li returns
            ' 0.
            If Li >= ArcLengths(i - 1) And Li <= ArcLengths(i) Then
                xo = (xo - Me.XValues(i - 1)) / (Me.XValues(i) - Me.XValues(i - 1))
                SplineValue = Me.d(i - 1) * xo ^ 3 + Me.c(i - 1) * xo ^ 2 + Me.b(i - 1) * xo + Me.a(i - 1)
                Exit Function
            End If
        Next i

        SplineValue = 0

    End Function
    Public Function SplineAngle(ByVal xo, ByVal Li)

        For i = 1 To Me.n
            If Li >= ArcLengths(i - 1) And Li <= ArcLengths(i) Then
                Dim sign As Double = 1
                ' Flips the sign when the segment runs toward smaller x.
                If Me.XValues(i) < Me.XValues(i - 1) Then sign = -1
                xo = (xo - Me.XValues(i - 1)) / (Me.XValues(i) - Me.XValues(i - 1))
                SplineAngle = sign * (3 * Me.d(i - 1) * xo ^ 2 + 2 * Me.c(i - 1) * xo + Me.b(i - 1)) / (Me.XValues(i) - Me.XValues(i - 1))
                Exit Function
            End If
        Next i

        SplineAngle = 0

    End Function
    Public Function SplineL(ByVal xo)

        For i = 1 To Me.n
            ' Only a segment whose x values increase can match here; otherwise the result is 0.
            If xo >= Me.XValues(i - 1) And xo <= Me.XValues(i) Then
                SplineL = ArcLengths(i - 1) + simpsonRuleL(19, Me.XValues(i - 1), xo, i)
                Exit Function
            End If
        Next i

        SplineL = 0

    End Function
    ''' <summary>
    ''' Skips the search; the caller supplies the segment index, as SplineXvalue does.
    ''' </summary>
    Public Function SplineL(ByVal xo, ByVal i)
        SplineL = ArcLengths(i - 1) + simpsonRuleL(19, Me.XValues(i - 1), xo, i)

    End Function
    Public Function SplineXvalue(ByVal Li)
        'Use the Newton-Raphson method

        Dim Df#, F#
        Dim dX# = 0.0001
        Dim Xzero As Double

        For i = 1 To Me.n
            If Li >= ArcLengths(i - 1) And Li <= ArcLengths(i) Then
                Xzero = Me.XValues(i - 1)

                ' The forward-difference step points from XValues(i-1) toward XValues(i).
                If Me.XValues(i) < Me.XValues(i - 1) Then dX = -dX

                For j As Integer = 0 To 45
                    F = (SplineL(Xzero, i) - Li)
                    Df = ((SplineL(Xzero + dX, i) - Li) - (SplineL(Xzero, i) - Li)) / dX
                    Xzero = Xzero - (F / Df)
                    ' F is the residual before the update, so the returned x is one Newton step
                    ' past it. After 46 steps without convergence, a message is shown and the last
                    ' estimate is still returned.
                    If Math.Abs(F) < 1 / 1000000000 Then
                        SplineXvalue = Xzero
                        Exit Function
                    End If
                Next j
                MsgBox("error in SplineXvalue")


                SplineXvalue = Xzero

                Exit Function
            End If
        Next i

        SplineXvalue = 0

    End Function
    Public Function getXYfromL(ByRef L)

        For i As Integer = 0 To UBound(XValues)

        Next i


    End Function



    ''' <summary>
    ''' Integrates sqrt(1 + (dy/dx)^2) from x1 to x2 inside segment index, taking dy/dx as the
    ''' t-derivative over the segment width. Here n is the subinterval count and shadows the field.
    ''' The ends weigh 1, interior weights alternate 4 and 2 starting with 4, and the sum is scaled
    ''' by k/3.
    ''' </summary>
    Public Function simpsonRuleL(ByVal n, ByVal x1, ByVal x2, ByVal index)


        Dim n1 As Integer = 4
        Dim k = (x2 - x1) / n
        Dim x3 As Double = (x1 - XValues(index - 1)) / (XValues(index) - XValues(index - 1))
        Dim sum1 As Double = Math.Sqrt((1 + ((3 * d(index - 1) * x3 ^ 2 + 2 * c(index - 1) * x3 + b(index - 1)) / (XValues(index) - XValues(index - 1))) ^ 2))

        For i = 1 To n - 1

            x3 = (x1 + i * k - XValues(index - 1)) / (XValues(index) - XValues(index - 1))

            sum1 = sum1 + n1 * Math.Sqrt((1 + ((3 * d(index - 1) * x3 ^ 2 + 2 * c(index - 1) * x3 + b(index - 1)) / (XValues(index) - XValues(index - 1))) ^ 2))

            If n1 = 4 Then
                n1 = 2
            Else
                n1 = 4
            End If
        Next i

        x3 = (x2 - XValues(index - 1)) / (XValues(index) - XValues(index - 1))
        sum1 = sum1 + Math.Sqrt((1 + ((3 * d(index - 1) * x3 ^ 2 + 2 * c(index - 1) * x3 + b(index - 1)) / (XValues(index) - XValues(index - 1))) ^ 2))
        simpsonRuleL = sum1 * (k) / 3

    End Function

    ''' <summary>
    ''' Allocates every array afresh and copies it element by element; Parameters is left unset on
    ''' the copy.
    ''' </summary>
    Public Function copyme()


        Dim newspline As New SplineArcLength
        newspline.n = n
        ReDim newspline.a(Me.n - 1)
        ReDim newspline.b(Me.n - 1)
        ReDim newspline.c(Me.n - 1)
        ReDim newspline.d(Me.n - 1)

        ReDim newspline.XValues(Me.n)
        ReDim newspline.YValues(Me.n)
        ReDim newspline.ArcLengths(Me.n)
        ReDim newspline.theta(Me.n)


        For i = 0 To n - 1
            newspline.a(i) = Me.a(i)
            newspline.b(i) = Me.b(i)
            newspline.c(i) = Me.c(i)
            newspline.d(i) = Me.d(i)
        Next

        For i = 0 To n
            newspline.XValues(i) = Me.XValues(i)
            newspline.YValues(i) = Me.YValues(i)
            newspline.ArcLengths(i) = Me.ArcLengths(i)
            newspline.theta(i) = Me.theta(i)
        Next

        Return newspline

    End Function


End Class
