''' <summary>
''' Computes a pile value from the pile type, length, soil index and the project's unit system,
''' using constants read from BinaryResources and keeping no state between calls. Returnfs and
''' ReturnQult follow the same path. Each picks three constants by pile type and clamps the soil
''' index between two stored bounds. ReturnValBetweenLowAveHigh then interpolates a coefficient from
''' those constants. Finally ReturnVal multiplies that coefficient by the square root of the capped
''' length and converts the result when the project uses a different unit system from the reference
''' one.
''' </summary>
Module CalculationModule2
'-------------------------------------------------------------------

    Public Class StressCalculator
        ''' <summary>
        ''' Only a pileType equal to the stored integer takes the first constant triple; every other
        ''' value takes the second.
        ''' </summary>
        Function Returnfs(ByRef pileType As Integer, ByRef length As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef soilIndex As Double, ByRef extraValue1 As Double, ByRef extraValue2 As Double) As Double
            If pileType = BinaryResources.GetInt(0) Then
                Dim fsmax As Double = BinaryResources.GetDouble(878)
                Dim fsm100 As Double = BinaryResources.GetDouble(327)
                Dim fs100 As Double = BinaryResources.GetDouble(377)
                ' Max followed by Min clamps the soil index to the range between the two stored
                ' bounds, so interpolation never extrapolates past them. The lower bound is the
                ' same value that ReturnValBetweenLowAveHigh subtracts, so a clamped index at that
                ' bound gives x = 0 there.
                Dim I As Double = Math.Max(soilIndex, BinaryResources.GetDouble(85))
                I = Math.Min(I, BinaryResources.GetDouble(198))
                ' Argument order maps fs100 to low, fsm100 to average and fsmax to high.
                Dim fs As Double = ReturnValBetweenLowAveHigh(fs100, fsm100, fsmax, I)
                Returnfs = ReturnVal(length, projectInfo, fs, pileType)
            Else
                Dim fsmax As Double = BinaryResources.GetDouble(1035)
                Dim fsm100 As Double = BinaryResources.GetDouble(98)
                Dim fs100 As Double = BinaryResources.GetDouble(115)
                Dim I As Double = Math.Max(soilIndex, BinaryResources.GetDouble(85))
                I = Math.Min(I, BinaryResources.GetDouble(198))
                Dim fs As Double = ReturnValBetweenLowAveHigh(fs100, fsm100, fsmax, I)
                Returnfs = ReturnVal(length, projectInfo, fs, pileType)
            End If
        End Function

        ''' <summary>
        ''' The length is copied into L and only L is capped, so the caller's length is unchanged
        ''' even though it is passed ByRef. For example, a coefficient of 2 and L = 9 give 2 × 3 = 6
        ''' before any unit conversion.
        ''' </summary>
        Function ReturnVal(ByRef length As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef coefficient As Double, ByRef pileType As Integer) As Double
            Dim L As Double = length
            L = Math.Min(L, BinaryResources.GetDouble(831))
            ' Lengths below the stored minimum return a fixed stored value at once and skip unit
            ' conversion.
            If L < BinaryResources.GetDouble(43) Then
                ReturnVal = BinaryResources.GetDouble(8)
                Exit Function
            End If

            Dim Val As Double = coefficient * Math.Sqrt(L)

            ' Values are treated as reference-unit results and are multiplied by the
            ' reference-to-project stress factor only when the systems differ.
            If projectInfo.UnitSystem <> BinaryResources.GetInt(3) Then
                Val *= UnitConversions.DetermineUnitConvertorStress(BinaryResources.GetInt(3), projectInfo.UnitSystem)
            End If

            ReturnVal = Val
        End Function

        ''' <summary>
        ''' Piecewise linear: at x = 0 the result equals averageValue, and the slope comes from
        ''' (average − low) up to the threshold and (high − average) beyond it, with both sides
        ''' sharing one divisor. For example, with a divisor of 10, average 3, high 7 and x = 5 past
        ''' the threshold, y = 3 + 4 × 5 / 10 = 5.
        ''' </summary>
        Function ReturnValBetweenLowAveHigh(ByRef lowValue As Double, ByRef averageValue As Double, ByRef highValue As Double, position As Double) As Double
            Dim x As Double = position - BinaryResources.GetDouble(85)
            Dim y As Double
            If x <= BinaryResources.GetDouble(87) Then
                y = averageValue + (averageValue - lowValue) * x / BinaryResources.GetDouble(359)
            Else
                y = averageValue + (highValue - averageValue) * x / BinaryResources.GetDouble(359)
            End If

            ReturnValBetweenLowAveHigh = y
        End Function
        ''' <summary>
        ''' Same steps as Returnfs, so the two functions differ only in their six constants.
        ''' </summary>
        Function ReturnQult(ByRef pileType As Integer, ByRef length As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef soilIndex As Double, ByRef extraValue1 As Double, ByRef extraValue2 As Double) As Double
            If pileType = BinaryResources.GetInt(0) Then
                Dim fsmax As Double = BinaryResources.GetDouble(3263)
                Dim fsm100 As Double = BinaryResources.GetDouble(3264)
                Dim fs100 As Double = BinaryResources.GetDouble(3265)
                Dim I As Double = Math.Max(soilIndex, BinaryResources.GetDouble(85))
                I = Math.Min(I, BinaryResources.GetDouble(198))
                Dim fs As Double = ReturnValBetweenLowAveHigh(fs100, fsm100, fsmax, I)
                ReturnQult = ReturnVal(length, projectInfo, fs, pileType)
            Else
                Dim fsmax As Double = BinaryResources.GetDouble(3266)
                Dim fsm100 As Double = BinaryResources.GetDouble(1678)
                Dim fs100 As Double = BinaryResources.GetDouble(3267)
                Dim I As Double = Math.Max(soilIndex, BinaryResources.GetDouble(85))
                I = Math.Min(I, BinaryResources.GetDouble(198))
                Dim fs As Double = ReturnValBetweenLowAveHigh(fs100, fsm100, fsmax, I)
                ReturnQult = ReturnVal(length, projectInfo, fs, pileType)
            End If
        End Function
    End Class
'---------------------------------------
End Module
