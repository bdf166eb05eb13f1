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

    Public Sub SwapDpoints(ByRef a As GraphDrawing2.DataPoint, ByRef b As GraphDrawing2.DataPoint)
        Dim t As GraphDrawing2.DataPoint = a
        a = b
        b = t
    End Sub

    ''' <summary>
    ''' Drops each point that has the same X and Y as the one before it.
    ''' </summary>
    Public Sub RemoveDuplicateConsecutiveDPoints(ByRef points As List(Of GraphDrawing2.DataPoint))
        For i As Integer = points.Count - 1 To 1 Step -1
            If points(i).X = points(i - 1).X AndAlso points(i).Y = points(i - 1).Y Then points.RemoveAt(i)
        Next
    End Sub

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
            Dim ya As Double = Find_VALinBetweenX(a, x(i), y(i), x(i + 1), y(i + 1))
            Dim yb As Double = Find_VALinBetweenX(b, x(i), y(i), x(i + 1), y(i + 1))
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
    ''' Point at the plan distance dist from n1 towards n2, Z taken along the line. With limited,
    ''' a distance beyond the two nodes gives False and leaves the point unchanged.
    ''' </summary>
    Public Function Find_NodeBetweenNodes(ByRef n1 As NodeTools.Node, ByRef n2 As NodeTools.Node, ByVal dist As Double,
                                          ByRef result As NodeTools.Node, ByVal limited As Boolean) As Boolean
        Dim L As Double = Math.Sqrt((n2.X - n1.X) ^ 2 + (n2.Y - n1.Y) ^ 2)
        If L = 0 Then Return False
        If limited AndAlso (dist < 0 OrElse dist > L) Then Return False
        Dim t As Double = dist / L
        result.X = n1.X + t * (n2.X - n1.X)
        result.Y = n1.Y + t * (n2.Y - n1.Y)
        result.Z = n1.Z + t * (n2.Z - n1.Z)
        Return True
    End Function

    ''' <summary>
    ''' Point at the 3D distance dist from p1 towards p2. With limited, a distance beyond the two
    ''' points gives False. A result that is Nothing is created.
    ''' </summary>
    Public Function Find_NodeBetweenNodes3D(ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByVal dist As Double,
                                            ByRef result As SlabReinforcement.SlabPoint, ByVal limited As Boolean) As Boolean
        Dim L As Double = Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2 + (p2.Z - p1.Z) ^ 2)
        If L = 0 Then Return False
        If limited AndAlso (dist < 0 OrElse dist > L) Then Return False
        Dim t As Double = dist / L
        If result Is Nothing Then result = New SlabReinforcement.SlabPoint
        result.X = p1.X + t * (p2.X - p1.X)
        result.Y = p1.Y + t * (p2.Y - p1.Y)
        result.Z = p1.Z + t * (p2.Z - p1.Z)
        Return True
    End Function

    Public Function Find_NodeBetweenNodes3DFull(ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByVal dist As Double,
                                                ByRef result As SlabReinforcement.SlabPoint, ByVal limited As Boolean) As Boolean
        Return Find_NodeBetweenNodes3D(p1, p2, dist, result, limited)
    End Function

End Module
