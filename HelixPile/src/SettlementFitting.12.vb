Partial Module SettlementFitting

    ''' <summary>
    ''' Fitness calculations comparing model and test load-settlement curves
    ''' </summary>
    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Interpolate settlement at a given applied load.
        ''' For a given load, find the corresponding settlement from P-s curve.
        ''' </summary>
        Private Shared Function InterpolateSettlementAtLoad(ByVal P_s_Points As List(Of GraphDrawing2.DataPoint), ByVal appliedLoad As Double) As Double
            ' Handle null or empty list
            If P_s_Points Is Nothing OrElse P_s_Points.Count = 0 Then Return BinaryResources.GetDouble(8)

            ' Sort by X (load)
            Dim sortedByLoad As List(Of GraphDrawing2.DataPoint) = P_s_Points.OrderBy(Function(p) p.X).ToList()

            ' Check boundaries
            If appliedLoad <= sortedByLoad(BinaryResources.GetInt(1)).X Then
                Return sortedByLoad(BinaryResources.GetInt(1)).Y
            ElseIf appliedLoad >= sortedByLoad(sortedByLoad.Count - BinaryResources.GetInt(0)).X Then
                Return sortedByLoad(sortedByLoad.Count - BinaryResources.GetInt(0)).Y
            End If

            ' Linear interpolation
            For ptsId As Integer = BinaryResources.GetInt(1) To sortedByLoad.Count - BinaryResources.GetInt(3)
                Dim P1 As GraphDrawing2.DataPoint = sortedByLoad(ptsId)
                Dim P2 As GraphDrawing2.DataPoint = sortedByLoad(ptsId + BinaryResources.GetInt(0))

                If appliedLoad >= P1.X AndAlso appliedLoad <= P2.X Then
                    If Math.Abs(P2.X - P1.X) < BinaryResources.GetDouble(426) Then Return P1.Y

                    Dim ratio As Double = (appliedLoad - P1.X) / (P2.X - P1.X)
                    Return P1.Y + ratio * (P2.Y - P1.Y)
                End If
            Next

            Return sortedByLoad(sortedByLoad.Count - BinaryResources.GetInt(0)).Y
        End Function

        ''' <summary>
        ''' Calculate stiffness at 85% load.
        ''' </summary>
        Private Shared Function CalculateStiffnessAt85Percent(ByVal P_s_Points As List(Of GraphDrawing2.DataPoint), ByVal ultimateLoadValue As Double) As Double
            ' Calculate load range around the reference load
            Dim P_y As Double = BinaryResources.GetDouble(251)
            Dim delta As Double = BinaryResources.GetDouble(69)

            ' Use secant approximation between lower and upper load

            ' Find critical points
            Dim load_85 As Double = ultimateLoadValue * (P_y - delta)  ' lower load
            Dim load_115 As Double = ultimateLoadValue * (P_y + delta)  ' upper load

            ' Find corresponding settlement value range
            Dim relevantPoints As New List(Of GraphDrawing2.DataPoint)()

            For Each pt In P_s_Points
                If pt.X >= load_85 AndAlso pt.X <= load_115 Then
                    relevantPoints.Add(pt)
                End If
            Next

            ' Need enough points
            If relevantPoints.Count < BinaryResources.GetInt(3) Then
                ' Not enough points, directly calculate secant stiffness from P-s curve
                If P_s_Points.Count > BinaryResources.GetInt(0) Then
                    Dim s_85 As Double, s_115 As Double
                    If GeometryHelpers.Find_VALatX(P_s_Points, load_85, s_85, BinaryResources.GetInt(1)) Then
                        If GeometryHelpers.Find_VALatX(P_s_Points, load_115, s_115, BinaryResources.GetInt(1)) Then
                            Return (load_115 - load_85) / (s_115 - s_85)
                        End If
                    End If

                    ' Fallback
                    Dim idx As Integer = P_s_Points.Count - BinaryResources.GetInt(0)
                    If ultimateLoadValue <= P_s_Points(idx).X Then
                        Return (P_s_Points(idx).X - P_s_Points(idx - BinaryResources.GetInt(0)).X) / (P_s_Points(idx).Y - P_s_Points(idx - BinaryResources.GetInt(0)).Y)
                    End If
                End If

                Return BinaryResources.GetDouble(8)
            End If

            ' Sort
            relevantPoints = relevantPoints.OrderBy(Function(p) p.X).ToList()

            ' Use first and last points to calculate secant stiffness
            Dim pt_first As GraphDrawing2.DataPoint = relevantPoints.First()
            Dim pt_last As GraphDrawing2.DataPoint = relevantPoints.Last()

            Dim deltaLoad As Double = pt_last.X - pt_first.X
            Dim deltaSettlement As Double = pt_last.Y - pt_first.Y

            ' Secant stiffness
            If Math.Abs(deltaSettlement) < BinaryResources.GetDouble(426) Then
                Return BinaryResources.GetDouble(8)
            End If
            Return deltaLoad / deltaSettlement
        End Function

        ''' <summary>
        ''' Calculate stiffness penalty term
        ''' </summary>
        Private Shared Function CalculateStiffnessPenalty(ByVal K_ratio As Double) As Double
            If K_ratio >= BinaryResources.GetDouble(248) AndAlso K_ratio <= BinaryResources.GetDouble(681) Then
                Return BinaryResources.GetDouble(8)  ' Acceptable range, no penalty
            ElseIf K_ratio > BinaryResources.GetDouble(681) Then
                Return (K_ratio - BinaryResources.GetDouble(681)) * BinaryResources.GetDouble(16)  ' Too soft
            Else
                Return (BinaryResources.GetDouble(248) - K_ratio) * BinaryResources.GetDouble(286)  ' Too stiff
            End If
        End Function

        ''' <summary>
        ''' Calculate R² (coefficient of determination) in the failure zone
        ''' Used to assess shape similarity between model and test curve in the failure zone
        ''' </summary>
        ''' <param name="modelCurve">Model load-settlement curve</param>
        ''' <param name="testCurve">Test load-settlement curve (reference/true value)</param>
        ''' <param name="useCustomMaxLoad">Whether to use custom maximum load</param>
        ''' <param name="customMaxLoad">Custom maximum load value (kN)</param>
        ''' <param name="sampleCount">Number of sample points in the failure zone</param>
        ''' <returns>R² coefficient of determination, larger value indicates better fit</returns>
        Public Shared Function CalculateR2ForFailureZone(ByVal modelCurve As MOD_HelicalPileResults.PYresponse, ByVal testCurve As MOD_HelicalPileResults.PYresponse,
                                                  ByVal useCustomMaxLoad As Boolean,
                                                  Optional ByVal customMaxLoad As Double = 0, Optional ByVal sampleCount As Integer = 20) As Double
            Try
                ' Check validity of input data
                If modelCurve.P Is Nothing OrElse testCurve.P Is Nothing Then
                    Return BinaryResources.GetDouble(3)
                End If

                If modelCurve.P.Length < BinaryResources.GetInt(2) OrElse testCurve.P.Length < BinaryResources.GetInt(2) Then
                    Return BinaryResources.GetDouble(3)
                End If

                ' Determine actual maximum load from the test curve
                Dim actualMaxLoad As Double = Math.Abs(testCurve.P(testCurve.P.Length - BinaryResources.GetInt(0)))

                ' Start of failure zone
                Dim failureZoneStartLoad As Double = actualMaxLoad * BinaryResources.GetDouble(17)

                ' If custom maximum load is used, override default maximum load
                Dim effectiveMaxLoad As Double
                If useCustomMaxLoad AndAlso customMaxLoad > BinaryResources.GetDouble(8) AndAlso customMaxLoad < actualMaxLoad Then
                    ' Use custom maximum load (truncated version)
                    effectiveMaxLoad = customMaxLoad
                Else
                    ' Use actual maximum load
                    effectiveMaxLoad = actualMaxLoad
                End If

                ' Check if failure zone data is sufficient
                If effectiveMaxLoad <= failureZoneStartLoad * BinaryResources.GetDouble(681) Then
                    ' Failure zone is too small or has no data, return low R²
                    Return BinaryResources.GetDouble(3)
                End If

                ' Create P-s curve data point lists
                Dim testPoints As New List(Of GraphDrawing2.DataPoint)
                Dim modelPoints As New List(Of GraphDrawing2.DataPoint)

                ' Construct test load-settlement points (X=load, Y=settlement)
                For i As Integer = BinaryResources.GetInt(1) To testCurve.P.Length - BinaryResources.GetInt(0)
                    testPoints.Add(New GraphDrawing2.DataPoint With {.X = testCurve.P(i), .Y = testCurve.y(i)})
                Next

                ' Construct model load-settlement points
                For i As Integer = BinaryResources.GetInt(1) To modelCurve.P.Length - BinaryResources.GetInt(0)
                    modelPoints.Add(New GraphDrawing2.DataPoint With {.X = modelCurve.P(i), .Y = modelCurve.y(i)})
                Next

                ' Sample at equal load steps in the failure zone
                Dim loadStep As Double = (effectiveMaxLoad - failureZoneStartLoad) / (sampleCount - BinaryResources.GetInt(0))

                ' Settlement values at equal load points
                Dim testValues As New List(Of Double)
                Dim modelValues As New List(Of Double)

                ' Sample at equal load points and calculate settlement
                For i As Integer = BinaryResources.GetInt(1) To sampleCount - BinaryResources.GetInt(0)
                    Dim loadAtPoint As Double = failureZoneStartLoad + i * loadStep

                    ' Find settlement values of both curves at this load
                    Dim testSettlement As Double = InterpolateSettlementAtLoad(testPoints, loadAtPoint)
                    Dim modelSettlement As Double = InterpolateSettlementAtLoad(modelPoints, loadAtPoint)

                    ' Both curves must have valid settlement values
                    If Not Double.IsNaN(testSettlement) AndAlso Not Double.IsNaN(modelSettlement) Then
                        testValues.Add(Math.Abs(testSettlement))
                        modelValues.Add(Math.Abs(modelSettlement))
                    End If
                Next

                ' Check sample count
                If testValues.Count < BinaryResources.GetInt(2) Then
                    Return BinaryResources.GetDouble(3)
                End If

                ' Average values for computing R²
                Dim testMean As Double = testValues.Average()
                Dim modelMean As Double = modelValues.Average()

                ' Calculate R² (coefficient of determination)
                Dim crossSum As Double = BinaryResources.GetDouble(8)
                Dim testSumSq As Double = BinaryResources.GetDouble(8)
                Dim modelSumSq As Double = BinaryResources.GetDouble(8)

                For i As Integer = BinaryResources.GetInt(1) To testValues.Count - BinaryResources.GetInt(0)
                    Dim testDev As Double = testValues(i) - testMean
                    Dim modelDev As Double = modelValues(i) - modelMean

                    crossSum += testDev * modelDev
                    testSumSq += testDev * testDev
                    modelSumSq += modelDev * modelDev
                Next

                If testSumSq < BinaryResources.GetDouble(677) OrElse modelSumSq < BinaryResources.GetDouble(677) Then
                    Return BinaryResources.GetDouble(3)
                End If

                Dim r As Double = crossSum / Math.Sqrt(testSumSq * modelSumSq)
                Return r * r

            Catch ex As Exception
                Console.WriteLine(TextDecoder.Decode("c", 62906) & ex.Message)
                Return BinaryResources.GetDouble(3)
            End Try
        End Function

        ''' <summary>
        ''' Calculate Truncated R² for failure zone (point list version)
        ''' Used to assess shape similarity between model and test curve in the failure zone
        ''' </summary>
        ''' <param name="modelCurve">Model load-settlement point list (X=load, Y=settlement)</param>
        ''' <param name="testCurve">Test load-settlement point list (X=load, Y=settlement) (reference/true value)</param>
        ''' <param name="useCustomMaxLoad">Whether to use custom maximum load</param>
        ''' <param name="customMaxLoad">Custom maximum load value (kN)</param>
        ''' <param name="sampleCount">Number of sample points in the failure zone</param>
        ''' <returns>Truncated R² coefficient of determination, larger value indicates better fit</returns>
        Public Shared Function CalculateR2ForFailureZone(ByVal modelCurve As List(Of GraphDrawing2.DataPoint), ByVal testCurve As List(Of GraphDrawing2.DataPoint),
                                                  ByVal useCustomMaxLoad As Boolean,
                                                  Optional ByVal customMaxLoad As Double = 0, Optional ByVal sampleCount As Integer = 20) As Double
            Try
                ' Check validity of input data
                If modelCurve Is Nothing OrElse testCurve Is Nothing Then
                    Return BinaryResources.GetDouble(3)
                End If

                If modelCurve.Count < BinaryResources.GetInt(2) OrElse testCurve.Count < BinaryResources.GetInt(2) Then
                    Return BinaryResources.GetDouble(3)
                End If

                ' Determine actual maximum load from the test curve
                Dim actualMaxLoad As Double = Math.Abs(testCurve(testCurve.Count - BinaryResources.GetInt(0)).X)

                ' Start of failure zone
                Dim failureZoneStartLoad As Double = actualMaxLoad * BinaryResources.GetDouble(17)

                ' If custom maximum load is used, override default maximum load
                Dim effectiveMaxLoad As Double
                If useCustomMaxLoad AndAlso customMaxLoad > BinaryResources.GetDouble(8) AndAlso customMaxLoad < actualMaxLoad Then
                    ' Use custom maximum load (truncated version)
                    effectiveMaxLoad = customMaxLoad
                Else
                    ' Use actual maximum load
                    effectiveMaxLoad = actualMaxLoad
                End If

                ' Check if failure zone data is sufficient
                If effectiveMaxLoad <= failureZoneStartLoad * BinaryResources.GetDouble(681) Then
                    ' Failure zone is too small or has no data, return low R²
                    Return BinaryResources.GetDouble(3)
                End If

                ' Create P-s curve data point lists
                Dim testPoints As New List(Of GraphDrawing2.DataPoint)
                Dim modelPoints As New List(Of GraphDrawing2.DataPoint)

                ' Construct test load-settlement points (X=load, Y=settlement)
                For i As Integer = BinaryResources.GetInt(1) To testCurve.Count - BinaryResources.GetInt(0)
                    testPoints.Add(New GraphDrawing2.DataPoint With {.X = testCurve(i).X, .Y = testCurve(i).Y})
                Next

                ' Construct model load-settlement points
                For i As Integer = BinaryResources.GetInt(1) To modelCurve.Count - BinaryResources.GetInt(0)
                    modelPoints.Add(New GraphDrawing2.DataPoint With {.X = modelCurve(i).X, .Y = modelCurve(i).Y})
                Next

                ' Sample at equal load steps in the failure zone
                Dim loadStep As Double = (effectiveMaxLoad - failureZoneStartLoad) / (sampleCount - BinaryResources.GetInt(0))

                ' Settlement values at equal load points
                Dim testValues As New List(Of Double)
                Dim modelValues As New List(Of Double)

                ' Sample at equal load points and calculate settlement
                For i As Integer = BinaryResources.GetInt(1) To sampleCount - BinaryResources.GetInt(0)
                    Dim loadAtPoint As Double = failureZoneStartLoad + i * loadStep

                    ' Find settlement values of both curves at this load
                    Dim testSettlement As Double = InterpolateSettlementAtLoad(testPoints, loadAtPoint)
                    Dim modelSettlement As Double = InterpolateSettlementAtLoad(modelPoints, loadAtPoint)

                    ' Both curves must have valid settlement values
                    If Not Double.IsNaN(testSettlement) AndAlso Not Double.IsNaN(modelSettlement) Then
                        testValues.Add(Math.Abs(testSettlement))
                        modelValues.Add(Math.Abs(modelSettlement))
                    End If
                Next

                ' Check sample count
                If testValues.Count < BinaryResources.GetInt(2) Then
                    Return BinaryResources.GetDouble(3)
                End If

                ' Average values for computing R²
                Dim testMean As Double = testValues.Average()
                Dim modelMean As Double = modelValues.Average()

                ' Calculate R² (coefficient of determination)
                Dim crossSum As Double = BinaryResources.GetDouble(8)
                Dim testSumSq As Double = BinaryResources.GetDouble(8)
                Dim modelSumSq As Double = BinaryResources.GetDouble(8)

                For i As Integer = BinaryResources.GetInt(1) To testValues.Count - BinaryResources.GetInt(0)
                    Dim testDev As Double = testValues(i) - testMean
                    Dim modelDev As Double = modelValues(i) - modelMean

                    crossSum += testDev * modelDev
                    testSumSq += testDev * testDev
                    modelSumSq += modelDev * modelDev
                Next

                If testSumSq < BinaryResources.GetDouble(677) OrElse modelSumSq < BinaryResources.GetDouble(677) Then
                    Return BinaryResources.GetDouble(3)
                End If

                Dim r As Double = crossSum / Math.Sqrt(testSumSq * modelSumSq)
                Return r * r

            Catch ex As Exception
                Console.WriteLine(TextDecoder.Decode("c", 58483) & ex.Message)
                Return BinaryResources.GetDouble(3)
            End Try
        End Function

        ''' <summary>
        ''' Calculate comprehensive fitness score
        ''' Determines evaluation criteria based on failure mode of the model curve
        ''' </summary>
        Private Shared Function CalculateComprehensiveFitness(ByVal modelPoints As List(Of GraphDrawing2.DataPoint),
                                                            ByVal testPoints As List(Of GraphDrawing2.DataPoint),
                                                            ByVal matchPoints As List(Of GraphDrawing2.DataPoint),
                                                            Optional ByVal loadFractions As List(Of Double) = Nothing) As FitnessResult
            Dim result As New FitnessResult()

            ' Check input validity
            If modelPoints Is Nothing OrElse modelPoints.Count < BinaryResources.GetInt(2) Then
                result.Low = BinaryResources.GetDouble(202)
                result.Label = TextDecoder.Decode("c", 62081)
                result.IsValid2 = CBool(BinaryResources.GetInt(1))
                Return result
            End If

            If testPoints Is Nothing OrElse testPoints.Count < BinaryResources.GetInt(2) Then
                result.Low = BinaryResources.GetDouble(202)
                result.Label = TextDecoder.Decode("c", 57471)
                result.IsValid2 = CBool(BinaryResources.GetInt(1))
                Return result
            End If

            Dim modelUltimateLoad As Double = modelPoints.Max(Function(p) p.X)

            ' Determine failure mode: plunging failure or normal failure
            result.IsCompleted = IsPlungingFailure(modelPoints, modelUltimateLoad)

            ' Adjust match point weights according to failure mode
            Dim adjustedMatchPoints As List(Of GraphDrawing2.DataPoint) = AdjustMatchPointWeights(matchPoints, result.IsCompleted)

            ' Calculate deviation fitness
            Dim settlementDifferences As New List(Of Double)()
            Dim differenceWeights As New List(Of Double)()

            If result.IsCompleted Then
                ' Plunging failure: compare loads at settlement levels in the failure zone

                Dim modelMaxDisplacement As Double = modelPoints.Max(Function(p) p.Y)

                ' Collect settlement levels for the failure zone
                Dim settlementLevels As New List(Of Double)

                ' If loadFractions parameter is not provided, use default values
                If loadFractions Is Nothing Then
                    loadFractions = New List(Of Double) From {BinaryResources.GetDouble(17), BinaryResources.GetDouble(9)}
                End If

                ' Add the levels below the limit to the failure zone
                For Each fraction As Double In loadFractions
                    If fraction < modelMaxDisplacement * BinaryResources.GetDouble(248) Then
                        settlementLevels.Add(fraction)
                    End If
                Next

                ' Add maximum settlement
                settlementLevels.Add(modelMaxDisplacement)

                ' Ensure the failure zone has enough levels
                If settlementLevels.Count < BinaryResources.GetInt(3) Then
                    settlementLevels.Insert(BinaryResources.GetInt(1), modelMaxDisplacement * BinaryResources.GetDouble(17))
                End If

                ' Uniform weight
                Dim equalWeight As Double = BinaryResources.GetDouble(9) / settlementLevels.Count

                ' Calculate fitness at these settlement levels
                For i As Integer = BinaryResources.GetInt(1) To settlementLevels.Count - BinaryResources.GetInt(0)
                    Dim settlementLevel As Double = settlementLevels(i)

                    ' Inverse map from Y (settlement) to X (load)
                    Dim modelValue As Double = InterpolateLoad(modelPoints, settlementLevel)
                    Dim testValue As Double = InterpolateLoad(testPoints, settlementLevel)

                    If modelValue <= BinaryResources.GetDouble(8) Then
                        result.Low = BinaryResources.GetDouble(202)
                        result.Label = String.Format(TextDecoder.Decode("c", 58316), settlementLevel)
                        result.IsValid2 = CBool(BinaryResources.GetInt(1))
                        Return result
                    End If

                    Dim deviation As Double = (testValue - modelValue) / modelValue

                    settlementDifferences.Add(deviation)
                    differenceWeights.Add(equalWeight)

                    ' Record key point deviations (for error reporting)
                    If Math.Abs(settlementLevel - settlementLevels(BinaryResources.GetInt(1))) < BinaryResources.GetDouble(241) Then
                        result.High = deviation
                    End If
                    If settlementLevels.Count > BinaryResources.GetInt(3) AndAlso Math.Abs(settlementLevel - settlementLevels(BinaryResources.GetInt(0))) < BinaryResources.GetDouble(241) Then
                        result.Mean = deviation
                    End If
                    If Math.Abs(settlementLevel - modelMaxDisplacement) < BinaryResources.GetDouble(241) Then
                        result.Variance = deviation
                    End If
                Next
            Else
                ' Normal failure: compare settlements at load levels
                For Each matchPt As GraphDrawing2.DataPoint In adjustedMatchPoints
                    Dim targetLoad As Double = modelUltimateLoad * matchPt.X
                    Dim modelValue As Double = InterpolateSettlement(modelPoints, targetLoad)
                    Dim testValue As Double = InterpolateSettlement(testPoints, targetLoad)

                    If modelValue <= BinaryResources.GetDouble(8) Then
                        result.Low = BinaryResources.GetDouble(202)
                        result.Label = String.Format(TextDecoder.Decode("c", 62099), matchPt.X)
                        result.IsValid2 = CBool(BinaryResources.GetInt(1))
                        Return result
                    End If

                    Dim deviation As Double = (testValue - modelValue) / modelValue

                    settlementDifferences.Add(deviation)
                    differenceWeights.Add(matchPt.Y)

                    ' Record key point deviations (for error reporting)
                    If Math.Abs(matchPt.X - BinaryResources.GetDouble(17)) < BinaryResources.GetDouble(241) Then
                        result.High = deviation
                    End If
                    If Math.Abs(matchPt.X - BinaryResources.GetDouble(234)) < BinaryResources.GetDouble(241) Then
                        result.Mean = deviation
                    End If
                    If Math.Abs(matchPt.X - BinaryResources.GetDouble(9)) < BinaryResources.GetDouble(241) Then
                        result.Variance = deviation
                    End If
                Next
            End If

            ' Weighted sum
            Dim weightedSum As Double = BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To settlementDifferences.Count - BinaryResources.GetInt(0)
                weightedSum += differenceWeights(i) * settlementDifferences(i) * settlementDifferences(i)
            Next

            result.Low = weightedSum
            result.IsValid2 = CBool(BinaryResources.GetInt(0))

            ' Constraints apply to normal failure only
            If Not result.IsCompleted Then
                ' Normal failure: deviation limit penalty
                If Math.Abs(result.Variance) > DeviationThreshold Then
                    ' If exceeds limit, calculate penalty
                    Dim excess As Double = Math.Abs(result.Variance) - DeviationThreshold
                    Dim penalty As Double = BinaryResources.GetDouble(85) * excess * excess
                    result.Low += penalty
                    result.IsValid2 = CBool(BinaryResources.GetInt(1))
                    result.Label = String.Format(TextDecoder.Decode("c", 58339), result.Variance, DeviationThreshold)
                Else
                    result.IsValid2 = CBool(BinaryResources.GetInt(0))
                End If

                ' Stiffness ratio constraint: test stiffness / model stiffness
                Dim K_model As Double = CalculateStiffnessAt85Percent(modelPoints, modelUltimateLoad)
                Dim K_test As Double = CalculateStiffnessAt85Percent(testPoints, modelUltimateLoad)

                If K_model > BinaryResources.GetDouble(8) Then
                    result.Median = K_test / K_model
                    Dim stiffnessPenalty As Double = CalculateStiffnessPenalty(result.Median)
                    result.Low += stiffnessPenalty
                    result.Label &= String.Format(TextDecoder.Decode("c", 57966), result.Median)
                End If
            Else
                ' Plunging failure: no stiffness ratio tracking
                result.Median = BinaryResources.GetDouble(8)
                result.Label = TextDecoder.Decode("c", 58248)
            End If

            ' Set fitness value
            result.Low = BinaryResources.GetDouble(9) + result.Low

            Return result

        End Function

        ''' <summary>
        ''' Adjust match point weights according to failure mode
        ''' </summary>
        Private Shared Function AdjustMatchPointWeights(ByVal originalMatchPoints As List(Of GraphDrawing2.DataPoint),
                                                       ByVal isPlunging As Boolean) As List(Of GraphDrawing2.DataPoint)
            Dim adjusted As New List(Of GraphDrawing2.DataPoint)

            If isPlunging Then
                ' Plunging failure: change weights of key points
                For Each pt As GraphDrawing2.DataPoint In originalMatchPoints
                    If Math.Abs(pt.X - BinaryResources.GetDouble(17)) < BinaryResources.GetDouble(241) Then
                        adjusted.Add(New GraphDrawing2.DataPoint With {.X = pt.X, .Y = BinaryResources.GetDouble(22)})
                    ElseIf Math.Abs(pt.X - BinaryResources.GetDouble(234)) < BinaryResources.GetDouble(241) Then
                        adjusted.Add(New GraphDrawing2.DataPoint With {.X = pt.X, .Y = BinaryResources.GetDouble(82)})
                    ElseIf Math.Abs(pt.X - BinaryResources.GetDouble(9)) < BinaryResources.GetDouble(241) Then
                        adjusted.Add(New GraphDrawing2.DataPoint With {.X = pt.X, .Y = BinaryResources.GetDouble(22)})
                    Else
                        adjusted.Add(pt)  ' Other points remain unchanged
                    End If
                Next
            Else
                ' Normal failure: uniform weight
                For Each pt As GraphDrawing2.DataPoint In originalMatchPoints
                    adjusted.Add(New GraphDrawing2.DataPoint With {.X = pt.X, .Y = BinaryResources.GetDouble(449)})
                Next
            End If

            Return adjusted
        End Function

        ''' <summary>
        ''' Determine plunging failure from the last part of the load-settlement curve
        ''' </summary>
        ''' <param name="points">Load-settlement curve points</param>
        ''' <param name="max_load">Maximum load</param>
        ''' <returns>True if plunging failure, False if normal failure</returns>
        Private Shared Function IsPlungingFailure(points As List(Of GraphDrawing2.DataPoint), max_load As Double) As Boolean
            Dim sortedPoints = points.OrderBy(Function(p) p.X).ToList()
            Dim len As Integer = sortedPoints.Count

            If len < BinaryResources.GetInt(2) Then Return CBool(BinaryResources.GetInt(1))

            ' Reference point and last point (ultimate failure point)
            Dim maxDisplacementIndex As Integer = Math.Max(BinaryResources.GetInt(1), CInt(len * BinaryResources.GetDouble(155)))
            Dim ultimateFailureIndex As Integer = len - BinaryResources.GetInt(0)

            If ultimateFailureIndex <= maxDisplacementIndex Then Return CBool(BinaryResources.GetInt(1))

            Dim maxDisplacementPoint = sortedPoints(maxDisplacementIndex)
            Dim ultimateFailurePoint = sortedPoints(ultimateFailureIndex)

            ' Calculate settlement increment and load increment
            Dim load_increment = ultimateFailurePoint.X - maxDisplacementPoint.X
            Dim deltaY = ultimateFailurePoint.Y - maxDisplacementPoint.Y

            If deltaY > BinaryResources.GetDouble(8) Then
                Dim initialStiffness = load_increment / deltaY

                ' Relative load gained over the final segment
                Dim relativeLoadFactor = load_increment / ultimateFailurePoint.X

                ' Plunging failure if: stiffness too small OR load gained too small
                Return initialStiffness < PlungingRatioLimit OrElse relativeLoadFactor < BinaryResources.GetDouble(456)
            Else
                Return CBool(BinaryResources.GetInt(1))
            End If
        End Function

        ''' <summary>
        ''' Interpolate settlement: Find settlement for given load
        ''' </summary>
        Private Shared Function InterpolateSettlement(points As List(Of GraphDrawing2.DataPoint), targetLoad As Double) As Double
            ' Find nearest load segment
            Dim sortedPoints = points.OrderBy(Function(p) p.X).ToList()

            ' If exceeds range, return boundary value
            If targetLoad <= sortedPoints(BinaryResources.GetInt(1)).X Then
                Return sortedPoints(BinaryResources.GetInt(1)).Y
            ElseIf targetLoad >= sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).X Then
                Return sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).Y
            End If

            ' Linear interpolation
            For i As Integer = BinaryResources.GetInt(1) To sortedPoints.Count - BinaryResources.GetInt(3)
                Dim p1 = sortedPoints(i)
                Dim p2 = sortedPoints(i + BinaryResources.GetInt(0))

                If targetLoad >= p1.X AndAlso targetLoad <= p2.X Then
                    If Math.Abs(p2.X - p1.X) < BinaryResources.GetDouble(426) Then
                        Return p1.Y
                    End If

                    Dim ratio = (targetLoad - p1.X) / (p2.X - p1.X)
                    Return p1.Y + ratio * (p2.Y - p1.Y)
                End If
            Next

            ' Default return last point settlement
            Return sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).Y
        End Function

        ''' <summary>
        ''' Interpolate load point: Find load corresponding to a given settlement
        ''' </summary>
        Private Shared Function InterpolateLoad(points As List(Of GraphDrawing2.DataPoint), targetSettlement As Double) As Double
            Dim sortedPoints = points.OrderBy(Function(p) p.Y).ToList()

            ' If exceeds range, return boundary value
            If targetSettlement <= sortedPoints(BinaryResources.GetInt(1)).Y Then
                Return sortedPoints(BinaryResources.GetInt(1)).X
            ElseIf targetSettlement >= sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).Y Then
                Return sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).X
            End If

            ' Linear interpolation: Find two points, one Y value less than target settlement, one greater
            For i As Integer = BinaryResources.GetInt(1) To sortedPoints.Count - BinaryResources.GetInt(3)
                Dim p1 = sortedPoints(i)
                Dim p2 = sortedPoints(i + BinaryResources.GetInt(0))

                If targetSettlement >= p1.Y AndAlso targetSettlement <= p2.Y Then
                    If Math.Abs(p2.Y - p1.Y) < BinaryResources.GetDouble(426) Then
                        Return p1.X
                    End If

                    ' Interpolation ratio: Settlement position in this segment
                    Dim ratio = (targetSettlement - p1.Y) / (p2.Y - p1.Y)
                    Return p1.X + ratio * (p2.X - p1.X)
                End If
            Next

            ' Default return last point load
            Return sortedPoints(sortedPoints.Count - BinaryResources.GetInt(0)).X
        End Function


        ''' <summary>
        ''' Angle to radians
        ''' </summary>
        Private Shared Function ToRadians(ByVal ang As Double) As Double
            Return ang * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        End Function


        ''' <summary>
        ''' Check if soil interacts with pile body
        ''' </summary>
        Private Function SoilInteractsWithPile(ByRef area_Check As EarthPressure.SoilLayer2, ByVal boringData As BoringHelpers.Boring, ByVal designSection As SummaryTableBuilder.DesignSection, ByVal steelPile_Cross_EI As Double, ByRef soilLayers As List(Of EarthPressure.SoilLayer2)) As Boolean
            ' Find the soil segment's top and bottom
            Dim area_pileTop As Double = BinaryResources.GetDouble(8), area_pileBottom As Double = BinaryResources.GetDouble(672), endZ As Double = BinaryResources.GetDouble(672)

            For i As Integer = BinaryResources.GetInt(0) To boringData.Layers.Count - BinaryResources.GetInt(0)
                If soilLayers(boringData.Layers(i).SoilTypeIndex).Name = area_Check.Name Then
                    area_pileTop = boringData.Layers(i).EL
                    If i < boringData.Layers.Count - BinaryResources.GetInt(0) Then
                        area_pileBottom = boringData.Layers(i + BinaryResources.GetInt(0)).EL
                        Exit For
                    Else
                        area_pileBottom = endZ
                        Exit For
                    End If
                End If
            Next

            Dim pileZ As Double = designSection.Anchors3(BinaryResources.GetInt(1)).Z()

            ' Determine if it intersects
            If area_pileTop >= steelPile_Cross_EI AndAlso area_pileBottom <= pileZ Then
                Return CBool(BinaryResources.GetInt(0))
            End If

            Return CBool(BinaryResources.GetInt(1))
        End Function


    End Class

End Module
