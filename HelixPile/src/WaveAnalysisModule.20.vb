Partial Friend Module WaveAnalysisModule

    Partial Public Class WaveAnalysisSettings
#Region "Utilities and Parameters"


        ''' <summary>
        ''' Public class constant of 1 that callers can read as a default version number.
        ''' </summary>
        Public Const DefaultVersion As Integer = 1

#End Region

#Region "Regular Wave Properties"
        ''' <summary>
        ''' Regular Wave Properties--Peak Period, Tp [S]
        ''' </summary>
        ''' <param name="hydraulicEng"></param>
        ''' <param name="designHeight">Design Wave Height [L]</param>
        ''' <returns>Peak Period [S]</returns>
        ''' <remarks></remarks>
        Public Shared Function Tp_ASCE7_22_Equation539(ByRef hydraulicEng As ProjectInfoHelper.ProjectInfo2, ByRef designHeight As Double) As Double
            ' g is one of two stored gravitational constants. A UnitSystem above the threshold
            ' selects the second one, so designHeight must be given in the units that match that
            ' choice.
            Dim g As Double = BinaryResources.GetDouble(2967)
            If hydraulicEng.UnitSystem > BinaryResources.GetInt(0) Then g = BinaryResources.GetDouble(1642)

            ' Peak period is a stored coefficient times √(designHeight / g). A negative height
            ' gives NaN from Math.Sqrt.
            Tp_ASCE7_22_Equation539 = BinaryResources.GetDouble(219) * Math.Sqrt(designHeight / g)
        End Function


        ''' <summary>
        ''' Regular Wave Properties--Wavelength, L [L]
        ''' </summary>
        ''' <param name="hydraulicEng"></param>
        ''' <param name="d">Depth at pile location [L]</param>
        ''' <param name="wavePeriod">Peak Period [S]</param>
        ''' <returns>Wavelength [L]</returns>
        ''' <remarks></remarks>
        Public Shared Function WaveLength_ASCE7_22(ByRef hydraulicEng As ProjectInfoHelper.ProjectInfo2, ByRef d As Double, ByRef wavePeriod As Double) As Double
            ' Uses the same unit-system choice of g as Tp_ASCE7_22_Equation539, so d and
            ' wavePeriod must be in matching units.
            Dim g As Double = BinaryResources.GetDouble(2967)
            If hydraulicEng.UnitSystem > BinaryResources.GetInt(0) Then g = BinaryResources.GetDouble(1642)

            ' Explicit wavelength formula: g·T^p / c times (c2 − exp(−(c/T·√(d/g))^p2))^p3, with
            ' every coefficient and exponent read from BinaryResources. It needs no iteration. A
            ' wavePeriod of zero divides by zero inside the exponential.
            WaveLength_ASCE7_22 = g * wavePeriod ^ BinaryResources.GetDouble(PowerExponent) / BinaryResources.GetDouble(397) * (BinaryResources.GetDouble(9) - Math.Exp(-(BinaryResources.GetDouble(397) / wavePeriod * Math.Sqrt(d / g)) ^ BinaryResources.GetDouble(101))) ^ BinaryResources.GetDouble(22)
        End Function

        ''' <summary>
        ''' Returns the stored PeakPeriod when equationId falls in the listed range. Any other id
        ''' computes the period from Hdesign with the shared formula above.
        ''' </summary>
        Public Function Tp_ASCE7_22(ByRef hydraulicEng As ProjectInfoHelper.ProjectInfo2, ByRef equationId As Integer) As Double
            Select Case equationId
                Case BinaryResources.GetInt(3) To BinaryResources.GetInt(3) + BinaryResources.GetInt(0)
                    Tp_ASCE7_22 = PeakPeriod
                Case Else
                    Tp_ASCE7_22 = Tp_ASCE7_22_Equation539(hydraulicEng, Hdesign)
            End Select
        End Function

#End Region

#Region "Scour"
        ''' <summary>
        ''' Calculate exposure length with scour depth for non-breaking waves
        ''' </summary>
        ''' <param name="W">Validated Width of column, wall, or panel perpendicular to wave direction [L]</param>
        ''' <param name="scourDepth">Predicted maximum scour depth, S [L]</param>
        ''' <param name="kp"></param>
        ''' <remarks></remarks>
        Public Shared Function ScourDepth_ASCE722_NonBreakingWaves(ByRef W As Double, ByRef scourDepth As Double, ByRef kp As Double) As Double
            ' A is the width scaled by a stored factor, and B is a stored multiple of scourDepth
            ' divided by kp. A kp of zero makes B infinite or NaN.
            Dim A As Double = BinaryResources.GetDouble(1) * W
            Dim B As Double = BinaryResources.GetDouble(397) * scourDepth / kp
            ' A / sinh(B)^p is capped by Math.Min, so the returned exposure length never exceeds
            ' W.
            ScourDepth_ASCE722_NonBreakingWaves = Math.Min(A / GeometryHelpers.sinh(B) ^ BinaryResources.GetDouble(897), W)
        End Function

        ''' <summary>
        ''' Scour depth for a single pile from its exposed area and clearance parameter
        ''' </summary>
        ''' <param name="A">Exposed area(single pile)</param>
        ''' <param name="js"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ScourDepthSinglePile_ASCE722(ByRef A As Double, js As Double) As Double
            Dim S As Double
            ' The inline If turns an exact floating comparison of js with a stored value into 1 or
            ' 0. Only that comparison selects which of the two stored factors multiplies A.
            If If(js = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                S = BinaryResources.GetDouble(52) * A
            Else
                S = BinaryResources.GetDouble(PowerExponent) * A
            End If
            Return S
        End Function
#End Region

#Region "Wave Loads on Structure Elements"
        ''' <summary>
        ''' Vertical Pile with Nonbreaking Waves
        ''' </summary>
        ''' <param name="hyd"></param>
        ''' <param name="W">minimum width of pile [L]</param>
        ''' <param name="ds">stillwater depth, inluding storm surge[L]</param>
        ''' <param name="Kz"></param>
        ''' <param name="canUseCanadianFactors"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FwaveVerticalPile_ASCE7_NonBreaking(ByRef hyd As ProjectInfoHelper.ProjectInfo2, ByRef W As Double, ByRef ds As Double,
                                                                   ByRef Kz As Double, canUseCanadianFactors As Boolean) As Double
            ' Force = constant × u × W × hyd.Gap × ds^p × Kz. canUseCanadianFactors replaces the
            ' default coefficient u with a shared alternative.
            Dim constant As Double = BinaryResources.GetDouble(17)
            Dim u As Double = BinaryResources.GetDouble(2)
            If canUseCanadianFactors Then u = BinaryResources.GetDouble(138)
            Return constant * u * W * hyd.Gap * ds ^ BinaryResources.GetDouble(PowerExponent) * Kz
        End Function

        ''' <summary>
        ''' Same product as the nonbreaking version. Only the default u differs; the alternative
        ''' used with canUseCanadianFactors is the same stored value.
        ''' </summary>
        Public Shared Function FwaveVerticalPile_ASCE7_Breaking(ByRef hyd As ProjectInfoHelper.ProjectInfo2, ByRef W As Double, ByRef ds As Double,
                                                                   ByRef Kz As Double, canUseCanadianFactors As Boolean) As Double
            Dim constant As Double = BinaryResources.GetDouble(17)
            Dim u As Double = BinaryResources.GetDouble(629)
            If canUseCanadianFactors Then u = BinaryResources.GetDouble(138)
            Return constant * u * W * hyd.Gap * ds ^ BinaryResources.GetDouble(PowerExponent) * Kz
        End Function
#End Region

        ''' <summary>
        ''' Sign2 gives explicit ±1 values, so a member can be used directly as a numeric sign
        ''' multiplier.
        ''' </summary>
        Enum Sign2
            Negative = -1
            Positive = 1
        End Enum

        ''' <summary>
        ''' BermDimensions is a plain value type, so assigning it copies all seven fields, and
        ''' changing the copy leaves the source unchanged.
        ''' </summary>
        Structure BermDimensions
            Public Height As Double
            Public Period As Double
            Public Depth As Double
            Public Velocity As Double
            Public Diameter As Double
            Public Density As Double
            Public IsBreaking As Boolean
        End Structure

    End Class  'WaveAnalysisSettings class

    Public Class ScourSite
        Public Diameter As Double
        Public Width As Double
        Public Depth As Double
        Public Length As Double
        Public Thickness As Double
        Public Profile As GraphDrawing2.DataPoint
        Public Roughness As Double
        Public Porosity As Double

        ''' <summary>
        ''' The constructor gives every numeric field a stored default. Profile stays Nothing until
        ''' a caller assigns it, so code reading Profile must handle Nothing.
        ''' </summary>
        Sub New()
            Diameter = BinaryResources.GetDouble(8)
            Width = BinaryResources.GetDouble(8)
            Depth = BinaryResources.GetDouble(9)
            Length = BinaryResources.GetDouble(15)
            Thickness = BinaryResources.GetDouble(8)
            Profile = Nothing
            Roughness = BinaryResources.GetDouble(8)
            Porosity = BinaryResources.GetDouble(8)
        End Sub
    End Class

    Public Class ScourSiteList
        ''' <summary>
        ''' Sites is created at construction, so a new ScourSiteList starts with an empty list
        ''' rather than Nothing.
        ''' </summary>
        Public Sites As List(Of ScourSite) = New List(Of ScourSite)
    End Class

    Public Class FirstStage

        ''' <summary>
        ''' Shared read-only table built once for the type, mapping a category key to ten (psi,
        ''' Shields value) points. Every list uses the same ten psi abscissae in the same order.
        ''' GetShieldsParameter's bracketing search relies on that order, and its end-segment
        ''' extrapolation relies on each list having at least two points.
        ''' </summary>
        Private Shared ReadOnly ShieldsTable As New Dictionary(Of Integer, List(Of ShieldsPoint)) From {
            {BinaryResources.GetInt(0), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(2995)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(2996)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(1594)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(2899)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(2997)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(133)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(2998)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(1594)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(1043)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(2999))}},
            {BinaryResources.GetInt(3), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(2897)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(2995)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(2996)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(3000)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(2899)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(2998)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(1043)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(2996)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(836)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(69))}},
            {BinaryResources.GetInt(2), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(3001)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(2987)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(3002)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(2996)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(1594)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(1043)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(779)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(3002)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(69)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(2897))}},
            {BinaryResources.GetInt(15), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(3003)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(434)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(69)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(836)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(3004)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(2996)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(3002)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(3005)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(2987)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(3006))}},
            {BinaryResources.GetInt(16), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(2949)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(3007)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(0)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(3005)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(2999)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(836)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(3005)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(2898)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(3008)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(3007))}},
            {BinaryResources.GetInt(17), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(3009)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(2760)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(434)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(2898)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(3010)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(2995)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(2898)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(3011)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(1649)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(3003))}},
            {BinaryResources.GetInt(18), New List(Of ShieldsPoint) From {
                New ShieldsPoint(BinaryResources.GetDouble(9), BinaryResources.GetDouble(1822)),
                New ShieldsPoint(BinaryResources.GetDouble(11), BinaryResources.GetDouble(2949)),
                New ShieldsPoint(BinaryResources.GetDouble(15), BinaryResources.GetDouble(3007)),
                New ShieldsPoint(BinaryResources.GetDouble(92), BinaryResources.GetDouble(3008)),
                New ShieldsPoint(BinaryResources.GetDouble(85), BinaryResources.GetDouble(3012)),
                New ShieldsPoint(BinaryResources.GetDouble(97), BinaryResources.GetDouble(3013)),
                New ShieldsPoint(BinaryResources.GetDouble(359), BinaryResources.GetDouble(3011)),
                New ShieldsPoint(BinaryResources.GetDouble(98), BinaryResources.GetDouble(2988)),
                New ShieldsPoint(BinaryResources.GetDouble(88), BinaryResources.GetDouble(3014)),
                New ShieldsPoint(BinaryResources.GetDouble(137), BinaryResources.GetDouble(3015))}}}

        ''' <summary>
        ''' The lookup validates its inputs, returns a table value on a near-exact psi match, and
        ''' otherwise interpolates in log–log space between the bracketing pair. Outside the table
        ''' it extends the leading or trailing segment instead. A category that passes the range
        ''' check but is not a dictionary key makes the indexer at 441 throw KeyNotFoundException.
        ''' </summary>
        Public Shared Function GetShieldsParameter(psiValue As Double, category As Integer) As Double
            If category < BinaryResources.GetInt(0) OrElse category > BinaryResources.GetInt(18) Then
                Throw New ArgumentException(TextDecoder.Decode("", 58754), TextDecoder.Decode("", 60793))
            End If
            ' psiValue at or below the stored bound is rejected; values that pass must be positive
            ' for Math.Log10 at 472.
            If psiValue <= BinaryResources.GetDouble(8) Then
                Throw New ArgumentException(TextDecoder.Decode("", 59094), TextDecoder.Decode("", 63266))
            End If

            Dim points As List(Of ShieldsPoint) = ShieldsTable(category)

            For Each point As ShieldsPoint In points
                ' A psi within the stored tolerance of a table point returns that point's value
                ' directly and skips interpolation.
                If Math.Abs(point.Psi - psiValue) < BinaryResources.GetDouble(426) Then
                    Return point.ShieldsValue
                End If
            Next

            Dim lowerPoint As ShieldsPoint = Nothing
            Dim upperPoint As ShieldsPoint = Nothing
            ' found starts from a stored flag and is set again at 457 when a bracketing pair is
            ' located.
            Dim found As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0

            ' Walks neighbouring pairs (i, i + step) and takes the first pair whose Psi values
            ' enclose psiValue. The loop limits and step come from stored integers.
            For i As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                If points(i).Psi <= psiValue AndAlso points(i + BinaryResources.GetInt(0)).Psi >= psiValue Then
                    lowerPoint = points(i)
                    upperPoint = points(i + BinaryResources.GetInt(0))
                    found = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Exit For
                End If
            Next

            ' Without a bracketing pair, a psi below the leading point uses the leading pair, and
            ' anything else uses the last two entries (Count minus the offsets). Out-of-range
            ' values are extrapolated along the end segment.
            If Not found Then
                If psiValue < points(BinaryResources.GetInt(1)).Psi Then
                    lowerPoint = points(BinaryResources.GetInt(1))
                    upperPoint = points(BinaryResources.GetInt(0))
                Else
                    lowerPoint = points(points.Count - BinaryResources.GetInt(3))
                    upperPoint = points(points.Count - BinaryResources.GetInt(0))
                End If
            End If

            Dim logPsi As Double = Math.Log10(psiValue)
            Dim logLowerPsi As Double = Math.Log10(lowerPoint.Psi)
            Dim logUpperPsi As Double = Math.Log10(upperPoint.Psi)
            Dim logLowerValue As Double = Math.Log10(lowerPoint.ShieldsValue)
            Dim logUpperValue As Double = Math.Log10(upperPoint.ShieldsValue)
            ' Linear interpolation of log10(value) against log10(psi). For example, points (1,
            ' 0.1) and (10, 0.05) with psi = 3.16 give a fraction of about 0.5 and logValue ≈ −1 +
            ' (−1.301 + 1)·0.5 ≈ −1.15. Two points with equal Psi would divide by zero here.
            Dim logValue As Double = logLowerValue + (logUpperValue - logLowerValue) * (logPsi - logLowerPsi) / (logUpperPsi - logLowerPsi)

            ' Raising the stored base to logValue turns the interpolated logarithm back into a
            ' Shields value.
            Return BinaryResources.GetDouble(85) ^ logValue
        End Function

        Public Shared Function GetDamageCategoryDescription(category As Integer) As String
            Dim description As String
            ' The category is shifted by a stored offset onto seven described cases. Any other
            ' category gets the fallback description, not an exception.
            Select Case category - BinaryResources.GetInt(0)
                Case 0
                    description = TextDecoder.Decode("", 61715)
                Case 1
                    description = TextDecoder.Decode("", 62747)
                Case 2
                    description = TextDecoder.Decode("", 60625)
                Case 3
                    description = TextDecoder.Decode("", 61895)
                Case 4
                    description = TextDecoder.Decode("", 59760)
                Case 5
                    description = TextDecoder.Decode("", 60939)
                Case 6
                    description = TextDecoder.Decode("", 61606)
                Case Else
                    description = TextDecoder.Decode("", 63694)
            End Select
            Return description
        End Function

        ''' <summary>
        ''' D* = d·(Δ·g/ν²)^p, where p is a stored exponent. The optional defaults 9.81 and 0.000001
        ''' fit SI inputs (metres, m/s², m²/s), so callers using other units must pass gravity and
        ''' viscosity explicitly.
        ''' </summary>
        Public Shared Function CalculateDstar(grainDiameter As Double, submergedDensity As Double, Optional gravity As Double = 9.81, Optional viscosity As Double = 0.000001) As Double
            Return grainDiameter * (submergedDensity * gravity / (viscosity * viscosity)) ^ BinaryResources.GetDouble(430)
        End Function

        Public Shared Function ShieldsShearStressParameter_PSI(ByRef sedimentWeight As Double, ByRef fluidWeight As Double, ByRef grainDiameter As Double, ByRef shearStress As Double) As Double
            ' Shields mobility ψ = τ / (d·(γs − γw)). Equal sediment and fluid weights divide by
            ' zero, and a sediment weight below the fluid weight gives a negative ψ.
            Return shearStress / (grainDiameter * (sedimentWeight - fluidWeight))
        End Function

        Public Shared Function ShieldsParameter_PSIcritical(velocity As Double, ByRef weightFactor As Double, diameter As Double) As Double
            ' The velocity raised to a stored power, divided by weightFactor × diameter. The
            ' result is infinite when either factor is zero.
            Return velocity ^ BinaryResources.GetDouble(11) / (weightFactor * diameter)
        End Function

        Public Shared Function ShieldsParameter_PSIcritical_Chezy(numerator As Double, ByRef weightFactor As Double, diameter As Double, ByRef chezyCoefficient As Double, ByRef velocity As Double) As Double
            ' The Chezy form divides the numerator by velocity^p × weightFactor × diameter /
            ' chezyCoefficient. A larger Chezy coefficient therefore raises the result in
            ' proportion.
            Return numerator / (velocity ^ BinaryResources.GetDouble(11) * weightFactor * diameter / chezyCoefficient)
        End Function

        ''' <summary>
        ''' Private pair type for ShieldsTable, holding one abscissa (Psi) and its tabulated
        ''' ShieldsValue.
        ''' </summary>
        Private Structure ShieldsPoint
            Public Psi As Double
            Public ShieldsValue As Double

            Public Sub New(psiValue As Double, parameterValue As Double)
                Psi = psiValue
                ShieldsValue = parameterValue
            End Sub
        End Structure
    End Class

End Module
