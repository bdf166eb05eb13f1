Partial Friend Module SettlementFitting

#If Not CLOUDDATA Then
    Partial Public Class FitState
        Public PlungeLength As Double ' settlement length taken as plunging, in project units

        ' Constants for calibration thresholds

        ''' <summary>
        ''' Represents calibration results and targets
        ''' </summary>
        Structure CalibrationResult
            Dim Fitness As Double
            ' Measured relative load differences (predicted vs actual)
            Dim InitialLoadChange As Double
            Dim MidLoadChange As Double
            Dim FinalLoadChange As Double
            Dim SlopeRatio As Double              ' Predicted/actual slope ratio in the upper load range
            Dim IsPlunging As Boolean
            Dim Diagnosis As String
            Dim Recommendations As List(Of SoilAdjustment)
        End Structure ' CalibrationResult

        ''' <summary>
        ''' Represents adjustment recommendations for soil layers
        ''' </summary>
        Structure SoilAdjustment
            Dim SoilIndex As Integer
            Dim SoilZone As String
            Dim Direction As String
            Dim Value As Double
            Dim Description2 As String
        End Structure ' SoilAdjustment

        ''' <summary>
        ''' Performs comprehensive calibration analysis on load test data
        ''' </summary>
        ''' <param name="actualData">Actual load test data</param>
        ''' <param name="predictedData">Predicted load test data</param>
        ''' <param name="targetPile">Pile geometry</param>
        ''' <param name="targetBore">Bore profile with layer data</param>
        ''' <returns>CalibrationResult with complete analysis and recommendations</returns>
        Public Function CalibrateLoadTest(ByVal actualData As List(Of DisplacementPoint), ByVal predictedData As List(Of DisplacementPoint), ByVal targetPile As MOD_Helical.Helical_Pile, ByVal targetBore As BoringHelpers.Boring) As CalibrationResult
            Dim result As New CalibrationResult()
            result.Recommendations = New List(Of SoilAdjustment)()

            ' Step 1: Determine if plunging failure occurred or not
            result.IsPlunging = IsPlungingFailure(actualData)

            ' Step 2: Sample loads at predefined fractions of the data range
            Dim actualQ17 As Double = GetLoadAtPercentage(actualData, BinaryResources.GetDouble(17))
            Dim actualQ83 As Double = GetLoadAtPercentage(actualData, BinaryResources.GetDouble(234))
            Dim actualQmax As Double = GetLoadAtPercentage(actualData, BinaryResources.GetDouble(9))

            Dim predictedQ17 As Double = GetLoadAtPercentage(predictedData, BinaryResources.GetDouble(17))
            Dim predictedQ83 As Double = GetLoadAtPercentage(predictedData, BinaryResources.GetDouble(234))
            Dim predictedQmax As Double = GetLoadAtPercentage(predictedData, BinaryResources.GetDouble(9))

            ' Calculate measured relative differences (predicted vs actual)
            result.InitialLoadChange = (predictedQ17 - actualQ17) / actualQ17
            result.MidLoadChange = (predictedQ83 - actualQ83) / actualQ83
            result.FinalLoadChange = (predictedQmax - actualQmax) / actualQmax

            ' Step 3: Calculate objective fitness based on failure type
            If result.IsPlunging Then
                result.Fitness = CalculatePlungingFitness(result.InitialLoadChange, result.MidLoadChange, result.FinalLoadChange)
                result.SlopeRatio = BinaryResources.GetDouble(8)

            Else
                If Math.Abs(result.FinalLoadChange) > BinaryResources.GetDouble(9) - SlopeDeviationLimit Then
                    result.Fitness = BinaryResources.GetDouble(202)
                    result.Diagnosis = "Both actual and predicted plunged - calibration success"
                    Return result
                End If

                Dim referenceA_35 = CalculateSlopeAt85Percent(actualData)
                Dim referenceB_35 = CalculateSlopeAt85Percent(predictedData)

                ' Ratio of predicted to actual slope in the upper load range
                result.SlopeRatio = referenceB_35 / referenceA_35

                result.Fitness = CalculateNonPlungingFitness(result.InitialLoadChange, result.MidLoadChange, result.FinalLoadChange, result.SlopeRatio)
            End If

            ' Step 4: Diagnose primary issue based on failure type and measured differences
            result.Diagnosis = DiagnosePrimaryIssue(result.InitialLoadChange, result.MidLoadChange, result.FinalLoadChange, result.SlopeRatio, result.IsPlunging)

            ' Step 5: Generate recommendations with complete soil data
            result.Recommendations = GenerateAdjustmentRecommendations(result, targetPile, targetBore)

            Return result
        End Function

        ''' <summary>
        ''' Determines whether the load test shows a plunging failure from the ratio of end to initial stiffness
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <returns>True if the curve indicates plunging</returns>
        Public Function IsPlungingFailure(ByVal data As List(Of DisplacementPoint)) As Boolean
            Dim initialStiffness = CalculateInitialStiffness(data)
            Dim endStiffness = CalculateEndStiffness(data)

            Return If(initialStiffness > 0, endStiffness / initialStiffness < SlopeEndFraction, True)

        End Function

        ''' <summary>
        ''' Calculates initial stiffness from the first part of the data
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <returns>Initial stiffness</returns>
        Public Function CalculateInitialStiffness(ByVal data As List(Of DisplacementPoint)) As Double
            Dim initialIndex = Math.Max(1, CInt(data.Count * BinaryResources.GetDouble(82)))
            If initialIndex >= data.Count Then initialIndex = data.Count - 1

            Dim deltaLoad As Double = data(initialIndex).Load - data(0).Load
            Dim deltaDisp As Double = data(initialIndex).Displacement - data(0).Displacement

            Return If(deltaDisp > BinaryResources.GetDouble(8), deltaLoad / deltaDisp, BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' Calculates end stiffness from the last part of the data
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <returns>End stiffness</returns>
        Public Function CalculateEndStiffness(ByVal data As List(Of DisplacementPoint)) As Double
            Dim endStartIndex = Math.Max(0, CInt(data.Count * BinaryResources.GetDouble(155)))
            Dim endEndIndex = data.Count - 1

            If endEndIndex <= endStartIndex Then Return BinaryResources.GetDouble(8)

            Dim deltaLoad As Double = data(endEndIndex).Load - data(endStartIndex).Load
            Dim deltaDisp As Double = data(endEndIndex).Displacement - data(endStartIndex).Displacement

            Return If(deltaDisp > BinaryResources.GetDouble(8), deltaLoad / deltaDisp, BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' Calculates slope in the upper load range for non-plunging failure analysis
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <returns>Slope in the upper load range</returns>
        Private Function CalculateSlopeAt85Percent(ByVal data As List(Of DisplacementPoint)) As Double
            Dim startIndex = CInt(data.Count * BinaryResources.GetDouble(155))
            Dim endIndex = CInt(data.Count * BinaryResources.GetDouble(247))
            If endIndex >= data.Count Then endIndex = data.Count - 1
            If startIndex >= endIndex Then startIndex = endIndex - 1
            If startIndex < 0 Then startIndex = 0

            Dim deltaLoad As Double = data(endIndex).Load - data(startIndex).Load
            Dim deltaDisp As Double = data(endIndex).Displacement - data(startIndex).Displacement

            Return If(deltaDisp > BinaryResources.GetDouble(8), deltaLoad / deltaDisp, BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' Calculates objective function for plunging failure cases
        ''' as a weighted sum of the squared load differences
        ''' </summary>
        ''' <param name="deltaQ17">Relative load difference at the first sample point</param>
        ''' <param name="deltaQ83">Relative load difference at the middle sample point</param>
        ''' <param name="deltaQmax">Relative difference in maximum load</param>
        ''' <returns>Objective function value (fitness)</returns>
        Private Function CalculatePlungingFitness(ByVal deltaQ17 As Double, ByVal deltaQ83 As Double, ByVal deltaQmax As Double) As Double
            Return BinaryResources.GetDouble(22) * deltaQ17 * deltaQ17 +
                   BinaryResources.GetDouble(82) * deltaQ83 * deltaQ83 +
                   BinaryResources.GetDouble(22) * deltaQmax * deltaQmax
        End Function

        ''' <summary>
        ''' Calculates objective function for non-plunging failure cases
        ''' as a weighted sum of the squared load differences plus a slope penalty
        ''' </summary>
        ''' <param name="deltaQ17">Relative load difference at the first sample point</param>
        ''' <param name="deltaQ83">Relative load difference at the middle sample point</param>
        ''' <param name="deltaQmax">Relative difference in maximum load</param>
        ''' <param name="estimatedIndependent">Slope ratio in the upper load range</param>
        ''' <returns>Objective function value (fitness)</returns>
        Private Function CalculateNonPlungingFitness(ByVal deltaQ17 As Double, ByVal deltaQ83 As Double, ByVal deltaQmax As Double, ByVal estimatedIndependent As Double) As Double
            Dim independentPenalty As Double = BinaryResources.GetDouble(449) * deltaQ17 * deltaQ17 + BinaryResources.GetDouble(449) * deltaQ83 * deltaQ83 + BinaryResources.GetDouble(449) * deltaQmax * deltaQmax
            Dim independent = CalculateSlopePenalty(estimatedIndependent)
            Return independentPenalty + BinaryResources.GetDouble(286) * independent
        End Function

        ''' <summary>
        ''' Calculates penalty function for slope ratio deviation outside the tolerated band
        ''' </summary>
        ''' <param name="R_tilde">Slope ratio</param>
        ''' <returns>Penalty value for slope deviation</returns>
        Private Function CalculateSlopePenalty(ByVal R_tilde As Double) As Double

            Dim TopPenalty As Double = BinaryResources.GetDouble(9) + SecondaryLimit
            Dim BotPenalty As Double = BinaryResources.GetDouble(9) - LowerSlopeTolerance

            If R_tilde > TopPenalty Then
                Dim term As Double = R_tilde - TopPenalty
                Return BinaryResources.GetDouble(85) * term * term
            ElseIf R_tilde < BotPenalty Then
                Dim term As Double = BotPenalty - R_tilde
                Return BinaryResources.GetDouble(11) * term * term
            Else
                Return BinaryResources.GetDouble(8) ' No penalty within ideal range
            End If
        End Function

        ''' <summary>
        ''' Gets load value at a specific percentage of the data range
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <param name="percentage">Percentage in decimal (0.2 = 20%)</param>
        ''' <returns>Load value at specified percentage</returns>
        Private Function GetLoadAtPercentage(ByVal data As List(Of DisplacementPoint), ByVal percentage As Double) As Double
            Dim targetIndex = CInt(data.Count * percentage)
            If targetIndex >= data.Count Then targetIndex = data.Count - 1
            If targetIndex < 0 Then targetIndex = 0
            Return data(targetIndex).Load
        End Function

        ''' <summary>
        ''' Gets Displacement value at a specific percentage of the data
        ''' </summary>
        ''' <param name="data">Load test data</param>
        ''' <param name="percentage">Percentage in decimal (0.2 = 20%)</param>
        ''' <returns>Displacement value at specified percentage</returns>
        Private Function GetDisplacementAtPercentage(ByVal data As List(Of DisplacementPoint), ByVal percentage As Double) As Double
            Dim targetIndex = CInt(data.Count * percentage)
            If targetIndex >= data.Count Then targetIndex = data.Count - 1
            If targetIndex < 0 Then targetIndex = 0
            Return data(targetIndex).Displacement
        End Function

        ''' <summary>
        ''' Diagnoses primary issue using measured load differences and the slope ratio
        ''' </summary>
        ''' <param name="deltaQ17">Relative load difference at the first sample point</param>
        ''' <param name="deltaQ83">Relative load difference at the middle sample point</param>
        ''' <param name="deltaQmax">Relative difference in maximum load</param>
        ''' <param name="estimatedIndependent">Slope ratio</param>
        ''' <param name="isPlunging">Whether the test shows plunging failure</param>
        ''' <returns>Primary issue description</returns>
        Private Function DiagnosePrimaryIssue(ByVal deltaQ17 As Double, ByVal deltaQ83 As Double, ByVal deltaQmax As Double,
                                              ByVal estimatedIndependent As Double, ByVal isPlunging As Boolean) As String

            Dim threshold As Double = BinaryResources.GetDouble(286)

            Dim Q17Flexible As Boolean = Math.Abs(deltaQ17) < threshold
            Dim QMaxFlexible As Boolean = Math.Abs(deltaQmax) < threshold

            If isPlunging Then
                If Q17Flexible And QMaxFlexible Then
                    Return "Ratios are within accepted thresholds - minimal calibration needed" ' Safe Guard
                ElseIf Not Q17Flexible And QMaxFlexible Then
                    Return "Initial stiffness issue - adjust shaft soil layers (Q17 error)"
                ElseIf Q17Flexible And Not QMaxFlexible Then
                    Return "Plunging capacity issue - adjust tip soil layers (Q83 error)"
                Else
                    Return "Ratio issues - Same loadSystem (QR83, QR17, R9Ratio) - Comprehensive soil parameter adjustment needed"
                End If
            Else
                Dim RFlexible As Boolean = Math.Abs(estimatedIndependent - BinaryResources.GetDouble(9)) < LowerSlopeTolerance
                If Q17Flexible And QMaxFlexible And RFlexible Then
                    Return "Ratios are within accepted thresholds - minimal calibration needed" ' Safe Guard
                ElseIf Not Q17Flexible And RFlexible Then
                    Return "Initial stiffness issue - adjust shaft soil layers (Q17 error)"
                ElseIf Q17Flexible And Not RFlexible Then
                    Return "Plunging capacity issue - adjust tip soil layers (Q83 error)"
                Else
                    Return "Ratio issues - Same loadSystem (QR83, QR17, R9Ratio) - Comprehensive soil parameter adjustment needed"
                End If
            End If

        End Function


        ''' <summary>
        ''' Gets mapping of bore layer indices to total thickness intersected by pile shaft
        ''' </summary>
        ''' <param name="targetPile">Pile geometry to analyze</param>
        ''' <param name="targetBore">Bore profile with layer data</param>
        ''' <returns>Dictionary mapping soil type indices to intersection lengths</returns>
        Private Function GetShaftSoilDistribution(ByVal targetPile As MOD_Helical.Helical_Pile, ByVal targetBore As BoringHelpers.Boring) As Dictionary(Of Integer, Double)
            Dim result As New Dictionary(Of Integer, Double)()

            ' Calculate pile shaft divisions
            Dim numDivisions As Integer = BinaryResources.GetInt(42)
            Dim segmentLength As Double = targetPile.GetLength() / numDivisions

            ' Check each shaft division against bore layers using full geometry
            For i As Integer = 0 To numDivisions - 1
                Dim segmentElevation As Double = targetPile.Z - i * segmentLength * Math.Sin(GeometryHelpers.ToRadians(targetPile.Angle))

                ' Get layer index directly using LayerIndexAtEL
                Dim layerIndex As Integer = targetBore.LayerIndexAtEL(segmentElevation)

                ' If segment falls within a valid soil layer
                If layerIndex >= 0 And layerIndex < targetBore.Layers.Count Then
                    Dim soilType As Integer = targetBore.Layers(layerIndex).SoilTypeIndex
                    If result.ContainsKey(soilType) Then
                        result(soilType) += segmentLength
                    Else
                        result.Add(soilType, segmentLength)
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Gets the tip soil layer index for pile based on full geometry analysis
        ''' </summary>
        ''' <param name="targetPile">Pile geometry to analyze</param>
        ''' <param name="targetBore">Bore profile with layer data</param>
        ''' <returns>Soil type index at pile tip</returns>
        Private Function GetTipSoilIndex(ByVal targetPile As MOD_Helical.Helical_Pile, ByVal targetBore As BoringHelpers.Boring) As Integer
            ' Calculate tip elevation using pile angle
            Dim tipElevation As Double = targetPile.Z - targetPile.GetLength() * Math.Sin(GeometryHelpers.ToRadians(targetPile.Angle))

            ' Use LayerIndexAtEL to get layer index at tip elevation
            Dim layerIndex As Integer = targetBore.LayerIndexAtEL(tipElevation)

            ' Convert to soil type index if valid
            If layerIndex >= 0 And layerIndex < targetBore.Layers.Count Then
                Return targetBore.Layers(layerIndex).SoilTypeIndex
            Else
                Return -1 ' Invalid index
            End If
        End Function

        ''' <summary>
        ''' Generates soil-specific adjustment recommendations with complete soil data
        ''' </summary>
        ''' <param name="result">Calibration result with diagnosis</param>
        ''' <param name="targetPile">Pile geometry</param>
        ''' <param name="targetBore">Bore profile with layer data</param>
        ''' <returns>List of adjustment recommendations for each soil layer encountered</returns>
        Private Function GenerateAdjustmentRecommendations(ByVal result As CalibrationResult, ByVal targetPile As MOD_Helical.Helical_Pile, ByVal targetBore As BoringHelpers.Boring) As List(Of SoilAdjustment)
            Dim recommendations As New List(Of SoilAdjustment)()

            ' Calculate adjustment factors and directions
            Dim adjFactor = GetDirectionalAdjustment(result.FinalLoadChange, result.MidLoadChange, result.InitialLoadChange, result.SlopeRatio)

            ' Get soil distributions from geometry analysis
            Dim shaftSoilDistribution = GetShaftSoilDistribution(targetPile, targetBore)
            Dim tipSoilIndex = GetTipSoilIndex(targetPile, targetBore)

            ' Generate recommendations based on issue and available soils
            If result.Diagnosis = "Initial stiffness issue - adjust shaft soil layers (Q17 error)" _
                OrElse result.Diagnosis = "Ratio issues - Same loadSystem (QR83, QR17, R9Ratio) - Comprehensive soil parameter adjustment needed" Then
                ' Add adjustments for all shaft soils based on their pile length contribution
                For Each soilEntry In shaftSoilDistribution
                    Dim weightFactor = soilEntry.Value / targetPile.GetLength()
                    Dim rec = CreateShaftAdjustment(soilEntry.Key, adjFactor.PrimaryFactor * weightFactor * adjFactor.ShaftScale, adjFactor.SecondaryFactor * weightFactor * adjFactor.ShaftScale, result)
                    recommendations.Add(rec)
                Next
            End If

            If result.Diagnosis = "Plunging capacity issue - adjust tip soil layers (Q83 error)" _
                OrElse result.Diagnosis = "Ratio issues - Same loadSystem (QR83, QR17, R9Ratio) - Comprehensive soil parameter adjustment needed" Then
                If tipSoilIndex >= 0 Then
                    Dim rec = CreateTipAdjustment(tipSoilIndex, adjFactor.PrimaryFactor * adjFactor.TipScale, adjFactor.SecondaryFactor * adjFactor.TipScale, result)
                    recommendations.Add(rec)
                End If
            End If

            Return recommendations
        End Function

        ''' <summary>
        ''' Determines adjustment directions and factors using the load differences
        ''' </summary>
        ''' <param name="qRMax">Relative difference in maximum load</param>
        ''' <param name="qR83">Relative load difference at the middle sample point</param>
        ''' <param name="qR17">Relative load difference at the first sample point</param>
        ''' <param name="rDiff">Slope ratio</param>
        ''' <returns>Adjustment factors and directions</returns>
        Private Function GetDirectionalAdjustment(ByVal qRMax As Double, ByVal qR83 As Double, ByVal qR17 As Double, ByVal rDiff As Double) As DirectionalAdjustment
            Dim result As New DirectionalAdjustment()
            ' Decide whether shaft or tip leads the adjustment
            If Math.Abs(qR17) > Math.Abs(qRMax) * BinaryResources.GetDouble(83) Then
                result.Label = "Shaft Sorted"
                result.ShaftScale = BinaryResources.GetDouble(2)
                result.TipScale = BinaryResources.GetDouble(5)
            Else
                result.Label = "Tip Sorted"
                result.ShaftScale = BinaryResources.GetDouble(5)
                result.TipScale = BinaryResources.GetDouble(2)

            End If

            ' Determine factors based on the signs of the load differences
            If qRMax > BinaryResources.GetDouble(8) And qR83 > BinaryResources.GetDouble(8) Then
                result.PrimaryFactor = BinaryResources.GetDouble(1686)
                result.SecondaryFactor = BinaryResources.GetDouble(1686)

            ElseIf qRMax < BinaryResources.GetDouble(8) And qR83 > BinaryResources.GetDouble(8) Then
                result.PrimaryFactor = BinaryResources.GetDouble(286)
                result.SecondaryFactor = BinaryResources.GetDouble(69)

            ElseIf qRMax < BinaryResources.GetDouble(8) And qR83 < BinaryResources.GetDouble(8) Then
                result.PrimaryFactor = BinaryResources.GetDouble(16)
                result.SecondaryFactor = BinaryResources.GetDouble(16)

            ElseIf qRMax > BinaryResources.GetDouble(8) And qR83 < BinaryResources.GetDouble(8) Then
                result.PrimaryFactor = BinaryResources.GetDouble(687)
                result.SecondaryFactor = BinaryResources.GetDouble(1698)

            End If

            Return result
        End Function

        ''' <summary>
        ''' Creates shaft adjustment recommendation directly using the calculated factor
        ''' </summary>
        ''' <param name="soilIndex">Soil type index</param>
        ''' <param name="adjLoad">Load adjustment factor</param>
        ''' <param name="exchangeableWeight">Exchangeable weight factor</param>
        ''' <param name="result">Calibration result</param>
        ''' <returns>SoilAdjustment structure</returns>
        Private Function CreateShaftAdjustment(ByVal soilIndex As Integer, ByVal adjLoad As Double, ByVal exchangeableWeight As Double, ByVal result As CalibrationResult) As SoilAdjustment
            Dim rec As New SoilAdjustment()

            ' Use the full index directly - no conversion needed
            rec.SoilIndex = soilIndex
            rec.SoilZone = "Shaft"

            ' Determine adjustment type and value based on the trend
            If Math.Abs(adjLoad) > Math.Abs(exchangeableWeight) Then
                rec.Direction = "Load adjustment"
                rec.Value = adjLoad
                rec.Description2 = "Increase Sensitivity"
            Else
                rec.Direction = "Exchangeable weight adjustment"
                rec.Value = exchangeableWeight
                rec.Description2 = "Decrease Sensitivity"
            End If

            Return rec
        End Function

        ''' <summary>
        ''' Creates tip adjustment recommendation directly using the calculated factor
        ''' </summary>
        ''' <param name="soilIndex">Soil type index at pile tip</param>
        ''' <param name="adjustmentFactor">Load adjustment factor</param>
        ''' <param name="exchangeableWeight">Exchangeable weight factor</param>
        ''' <param name="result">Calibration result</param>
        ''' <returns>SoilAdjustment structure</returns>
        Private Function CreateTipAdjustment(ByVal soilIndex As Integer, ByVal adjustmentFactor As Double, ByVal exchangeableWeight As Double, ByVal result As CalibrationResult) As SoilAdjustment
            Dim rec As New SoilAdjustment()

            ' Use the full index directly - no conversion needed
            rec.SoilIndex = soilIndex
            rec.SoilZone = "Tip"

            ' Determine adjustment type and value based on the trend
            If result.IsPlunging Then
                rec.Direction = "Load adjustment"
                rec.Value = adjustmentFactor
                rec.Description2 = "Increase Sensitivity"
            ElseIf Math.Abs(result.SlopeRatio - BinaryResources.GetDouble(9)) > BinaryResources.GetDouble(16) Then
                rec.Direction = "Exchangeable weight adjustment"
                rec.Value = exchangeableWeight
                rec.Description2 = "Decrease Sensitivity"
            Else
                rec.Direction = "Load adjustment"
                rec.Value = adjustmentFactor
                rec.Description2 = "Increase Sensitivity"
            End If

            Return rec
        End Function

        Private Structure DirectionalAdjustment
            Dim Label As String
            Dim ShaftScale As Double
            Dim TipScale As Double
            Dim PrimaryFactor As Double
            Dim SecondaryFactor As Double
        End Structure

    End Class
#End If

    Public Structure DisplacementPoint
        Public Displacement As Double
        Public Load As Double
    End Structure

End Module
