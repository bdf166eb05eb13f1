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

End Module
