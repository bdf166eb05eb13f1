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

    Public Sub SwapValues(Of T)(ByRef a As T, ByRef b As T)
        Dim c As T = a
        a = b
        b = c
    End Sub

    Public Sub FindMaxMinOfArray(ByRef values() As Double, ByRef maxValue As Double, ByRef minValue As Double)
        maxValue = values.Max()
        minValue = values.Min()
    End Sub

    Public Function VAL_IsWithinTolerance(ByVal a As Double, ByVal b As Double, ByVal tolerance As Double) As Boolean
        Return Math.Abs(a - b) <= tolerance
    End Function

    ''' <summary>
    ''' Y at x on the straight line through (x1, y1) and (x2, y2); y1 where x1 = x2.
    ''' </summary>
    Public Function Find_VALinBetweenX(ByVal x As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        If x2 = x1 Then Return y1
        Return y1 + (x - x1) * (y2 - y1) / (x2 - x1)
    End Function

    Public Function Find_VALinBetweenX(ByVal x As Double, ByVal p1 As GraphDrawing2.DataPoint, ByVal p2 As GraphDrawing2.DataPoint) As Double
        Return Find_VALinBetweenX(x, p1.X, p1.Y, p2.X, p2.Y)
    End Function

    ''' <summary>
    ''' X at y on the straight line through p1 and p2.
    ''' </summary>
    Public Function Find_xVALinBetweenY(ByVal y As Double, ByVal p1 As GraphDrawing2.DataPoint, ByVal p2 As GraphDrawing2.DataPoint) As Double
        Return Find_VALinBetweenX(y, p1.Y, p1.X, p2.Y, p2.X)
    End Function

    ''' <summary>
    ''' Point (x, y) on the segment from (x1, y1) to (x2, y2) where the value, v1 at the start and
    ''' v2 at the end, reaches val.
    ''' </summary>
    Public Sub Find_InterValPoint(ByVal val As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal v1 As Double,
                                  ByVal x2 As Double, ByVal y2 As Double, ByVal v2 As Double, ByRef x As Double, ByRef y As Double)
        x = Find_VALinBetweenX(val, v1, x1, v2, x2)
        y = Find_VALinBetweenX(val, v1, y1, v2, y2)
    End Sub

    ''' <summary>
    ''' Y at x along the polyline xs/ys, searched from segment startIndex on. False where x lies on no
    ''' segment; else y is set and startIndex holds the segment found.
    ''' </summary>
    Public Function Find_VALatX(ByVal xs As IList(Of Double), ByVal ys As IList(Of Double), ByVal x As Double, ByRef y As Double, Optional ByRef startIndex As Integer = 0) As Boolean
        If xs Is Nothing OrElse ys Is Nothing Then Return False
        For i As Integer = Math.Max(startIndex, 0) To Math.Min(xs.Count, ys.Count) - 2
            If x >= Math.Min(xs(i), xs(i + 1)) AndAlso x <= Math.Max(xs(i), xs(i + 1)) Then
                y = Find_VALinBetweenX(x, xs(i), ys(i), xs(i + 1), ys(i + 1))
                startIndex = i
                Return True
            End If
        Next
        Return False
    End Function

    Public Function Find_VALatX(ByVal points As IList(Of GraphDrawing2.DataPoint), ByVal x As Double, ByRef y As Double, Optional ByRef startIndex As Integer = 0) As Boolean
        If points Is Nothing Then Return False
        For i As Integer = Math.Max(startIndex, 0) To points.Count - 2
            If x >= Math.Min(points(i).X, points(i + 1).X) AndAlso x <= Math.Max(points(i).X, points(i + 1).X) Then
                y = Find_VALinBetweenX(x, points(i), points(i + 1))
                startIndex = i
                Return True
            End If
        Next
        Return False
    End Function

End Module
