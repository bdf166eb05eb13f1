Partial Module GeometryHelpers

    ' Greek letters written into the calculation reports (GREEK_R is rho, the reinforcement ratio).
    Public Const GREEK_ALPHA As String = "α"
    Public Const GREEK_BETA As String = "β"
    Public Const GREEK_GAMMA As String = "γ"
    Public Const GREEK_DELTA As String = "δ"
    Public Const GREEK_DELTA_CAP As String = "Δ"
    Public Const GREEK_THETA As String = "θ"
    Public Const GREEK_Lamda As String = "λ"
    Public Const GREEK_PI As String = "π"
    Public Const GREEK_R As String = "ρ"
    Public Const GREEK_Sigma As String = "σ"
    Public Const GREEK_TAU As String = "τ"
    Public Const GREEK_PHI As String = "φ"
    Public Const GREEK_PSI As String = "ψ"
    Public Const GREEK_omega As String = "ω"

    Public Const DegreestoRadians As Double = Math.PI / 180
    Public Const twopi As Double = 2 * Math.PI
    Public Const ftPI_over_2 As Double = Math.PI / 2
    ' Tolerance for comparisons with zero (the value GeometryHelpers' own tests use).
    Public Const Epsilon As Double = 0.0000001

    Public Sub FindMaxMinOfArray(ByRef values() As Double, ByRef maxValue As Double, ByRef minValue As Double)
        maxValue = values.Max()
        minValue = values.Min()
    End Sub

    ''' <summary>
    ''' Point (x, y) on the segment from (x1, y1) to (x2, y2) where the value, v1 at the start and
    ''' v2 at the end, reaches val.
    ''' </summary>
    Public Sub Find_InterValPoint(ByVal val As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal v1 As Double,
                                  ByVal x2 As Double, ByVal y2 As Double, ByVal v2 As Double, ByRef x As Double, ByRef y As Double)
        Dim t As Double = If(v2 = v1, 0, (val - v1) / (v2 - v1))
        x = x1 + t * (x2 - x1)
        y = y1 + t * (y2 - y1)
    End Sub

    ''' <summary>
    ''' Point on the segment from nodeA to nodeB where the value, valueA at nodeA and valueB at nodeB,
    ''' is zero. False (and zeroNode left as it is) when both values have the same sign.
    ''' </summary>
    Public Function Find_ZeroValFromNodes(ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByVal valueA As Double, ByVal valueB As Double, ByRef zeroNode As sNodeCl) As Boolean
        If valueA * valueB > 0 OrElse (valueA = 0 AndAlso valueB = 0) Then Return False
        If zeroNode Is Nothing Then zeroNode = nodeA.clone
        Find_InterValPoint(0, nodeA.x, nodeA.y, valueA, nodeB.x, nodeB.y, valueB, zeroNode.x, zeroNode.y)
        Return True
    End Function

    ''' <summary>
    ''' Centre of the circle of the given radius that touches both legs of the corner at vertex, the
    ''' legs running from vertex to pointA and from vertex to pointC (the fillet of that corner).
    ''' Legs in one line leave the centre at the vertex.
    ''' </summary>
    Public Sub FindCircleCenterWithRadiusDK(ByVal pointA As System.Drawing.PointF, ByVal vertex As System.Drawing.PointF, ByVal pointC As System.Drawing.PointF,
                                            ByVal radius As Double, ByRef center As System.Drawing.PointF)
        Dim ax As Double = pointA.X - vertex.X, ay As Double = pointA.Y - vertex.Y
        Dim cx As Double = pointC.X - vertex.X, cy As Double = pointC.Y - vertex.Y
        Dim la As Double = Math.Sqrt(ax * ax + ay * ay), lc As Double = Math.Sqrt(cx * cx + cy * cy)
        center = vertex
        If la = 0 OrElse lc = 0 Then Exit Sub
        ax /= la : ay /= la : cx /= lc : cy /= lc
        Dim sx As Double = ax + cx, sy As Double = ay + cy
        Dim lb As Double = Math.Sqrt(sx * sx + sy * sy)
        If lb < Epsilon Then Exit Sub
        Dim halfAngle As Double = Math.Acos(Math.Max(-1, Math.Min(1, ax * cx + ay * cy))) / 2
        Dim d As Double = radius / Math.Sin(halfAngle)
        center = New System.Drawing.PointF(CSng(vertex.X + sx / lb * d), CSng(vertex.Y + sy / lb * d))
    End Sub

    ''' <summary>
    ''' Distance below the top edge of a trapezoid of height h, with the value topValue at its top
    ''' and bottomValue at its bottom, to its centroid. A zero sum of values gives mid-height.
    ''' </summary>
    Public Function TrapezoidRight_Center(ByVal h As Double, ByVal topValue As Double, ByVal bottomValue As Double) As Double
        If topValue + bottomValue = 0 Then Return h / 2
        Return h * (topValue + 2 * bottomValue) / (3 * (topValue + bottomValue))
    End Function

    ''' <summary>
    ''' First point where the ray from (x0, y0) at angle theta (radians from the X axis) crosses the
    ''' path xp/yp. False when no segment of the path is crossed.
    ''' </summary>
    Public Function Path_Vector_Intesect(ByRef xp() As Double, ByRef yp() As Double, ByRef xInt As Double, ByRef yInt As Double,
                                         ByVal theta As Double, ByVal x0 As Double, ByVal y0 As Double) As Boolean
        Dim dx As Double = Math.Cos(theta), dy As Double = Math.Sin(theta)
        Dim best As Double = Double.MaxValue
        For i As Integer = 0 To xp.GetUpperBound(0) - 1
            Dim ex As Double = xp(i + 1) - xp(i), ey As Double = yp(i + 1) - yp(i)
            Dim den As Double = dx * ey - dy * ex
            If den = 0 Then Continue For
            Dim t As Double = ((xp(i) - x0) * ey - (yp(i) - y0) * ex) / den
            Dim u As Double = ((xp(i) - x0) * dy - (yp(i) - y0) * dx) / den
            If t >= 0 AndAlso u >= 0 AndAlso u <= 1 AndAlso t < best Then
                best = t
                xInt = x0 + t * dx
                yInt = y0 + t * dy
            End If
        Next
        Return best < Double.MaxValue
    End Function

    ''' <summary>
    ''' First crossing of the segment (x1, y1)-(x2, y2) with the path xs/ys, walking the path from its
    ''' start.
    ''' </summary>
    Public Function Path_Segment_Intersect_Array(ByRef xs() As Double, ByRef ys() As Double, ByVal x1 As Double, ByVal y1 As Double,
                                                 ByVal x2 As Double, ByVal y2 As Double, ByRef xi As Double, ByRef yi As Double) As Boolean
        If xs Is Nothing Then Return False
        Dim ex As Double = x2 - x1, ey As Double = y2 - y1
        For i As Integer = 0 To xs.GetUpperBound(0) - 1
            Dim px As Double = xs(i + 1) - xs(i), py As Double = ys(i + 1) - ys(i)
            Dim den As Double = ex * py - ey * px
            If den = 0 Then Continue For
            Dim t As Double = ((xs(i) - x1) * py - (ys(i) - y1) * px) / den
            Dim u As Double = ((xs(i) - x1) * ey - (ys(i) - y1) * ex) / den
            If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then
                xi = x1 + t * ex
                yi = y1 + t * ey
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Integral of the piecewise linear y(x) from xFrom to xTo (trapezoid rule, the end segments
    ''' cut at the limits). The points run in either direction of x.
    ''' </summary>
    Public Function Integral_Array(ByRef x() As Double, ByRef y() As Double, ByVal xFrom As Double, ByVal xTo As Double) As Double
        Dim lo As Double = Math.Min(xFrom, xTo), hi As Double = Math.Max(xFrom, xTo)
        Dim sum As Double = 0
        For i As Integer = 0 To x.GetUpperBound(0) - 1
            Dim a As Double = Math.Max(Math.Min(x(i), x(i + 1)), lo)
            Dim b As Double = Math.Min(Math.Max(x(i), x(i + 1)), hi)
            If b <= a Then Continue For
            Dim slope As Double = (y(i + 1) - y(i)) / (x(i + 1) - x(i))
            Dim ya As Double = y(i) + (a - x(i)) * slope
            Dim yb As Double = y(i) + (b - x(i)) * slope
            sum += (ya + yb) / 2 * (b - a)
        Next
        Return If(xTo < xFrom, -sum, sum)
    End Function

    ''' <summary>
    ''' Slope at x2 of the parabola through (x1, f1), (x2, f2) and (x3, f3).
    ''' </summary>
    Public Function CalculateQuadraticDerivative(ByVal x1 As Double, ByVal f1 As Double, ByVal x2 As Double, ByVal f2 As Double,
                                                 ByVal x3 As Double, ByVal f3 As Double) As Double
        Return f1 * (x2 - x3) / ((x1 - x2) * (x1 - x3)) +
               f2 * (2 * x2 - x1 - x3) / ((x2 - x1) * (x2 - x3)) +
               f3 * (x2 - x1) / ((x3 - x1) * (x3 - x2))
    End Function


    ''' <summary>
    ''' Points along the path px/py, the first at the distance offset from its start (from its end
    ''' when fromEnd) and then one every interval, to the far end. zs holds the direction of the
    ''' segment under each point (radians from the X axis, in the walking direction). False when no
    ''' point falls on the path.
    ''' </summary>
    Public Function Find_PathIntervalPoints(ByRef px() As Double, ByRef py() As Double, ByVal offset As Double, ByVal interval As Double,
                                            ByRef xs() As Double, ByRef ys() As Double, ByRef zs() As Double, ByVal fromEnd As Boolean) As Boolean
        Dim n As Integer = px.GetUpperBound(0)
        Dim x(n), y(n) As Double
        For i As Integer = 0 To n
            x(i) = If(fromEnd, px(n - i), px(i))
            y(i) = If(fromEnd, py(n - i), py(i))
        Next
        Dim lx As New List(Of Double), ly As New List(Of Double), lz As New List(Of Double)
        Dim target As Double = offset, walked As Double = 0
        For i As Integer = 0 To n - 1
            Dim segL As Double = Math.Sqrt((x(i + 1) - x(i)) ^ 2 + (y(i + 1) - y(i)) ^ 2)
            If segL = 0 Then Continue For
            Dim ang As Double = Math.Atan2(y(i + 1) - y(i), x(i + 1) - x(i))
            If ang < 0 Then ang += 2 * Math.PI
            While target >= walked AndAlso target <= walked + segL
                Dim t As Double = (target - walked) / segL
                lx.Add(x(i) + t * (x(i + 1) - x(i)))
                ly.Add(y(i) + t * (y(i + 1) - y(i)))
                lz.Add(ang)
                If interval <= 0 Then Exit For
                target += interval
            End While
            walked += segL
        Next
        xs = lx.ToArray : ys = ly.ToArray : zs = lz.ToArray
        Return lx.Count > 0
    End Function

End Module
