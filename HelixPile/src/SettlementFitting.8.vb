Partial Module SettlementFitting

    Partial Public Class SettlementFitness

        ''' <summary>
        ''' محاسبه فیتنس با الگوریتم دقیق بر اساس دست‌نوشته
        ''' </summary>
        Public Shared Function CalculateSettlementFitness(loadStg As MOD_HelicalPileResults.PYresponse, settStg As MOD_HelicalPileResults.PYresponse, targetStageIndex As Integer,
                                ByRef penalty As Double, ByRef isPlunging As Boolean, ByRef factor As Double,
                                loadingRate As Double,
                                Optional failureZonePoints As List(Of GraphDrawing2.DataPoint) = Nothing,
                                Optional previewValues As List(Of Double) = Nothing,
                                Optional tolerance As Double = 0.03) As Double

            ' Every failure exit (no usable plateau, non-positive reference load, or any exception
            ' in the Catch below) sets penalty and the return value from the same two
            ' BinaryResources entries. A caller therefore gets one uniform failure result,
            ' whichever step failed.
            Try
                Console.WriteLine("")
                Console.WriteLine("╔══════════════════════════════════════════════════════════════╗")
                Console.WriteLine("║  START: CalculateSettlementFitness (Detailed Formula)       ║")
                Console.WriteLine("╔══════════════════════════════════════════════════════════════╗")

                ' ==================== مرحله ۰: تشخیص Plateau ====================
                Dim plateauResult = FindUltimatePlateauStart(settStg, tolerance)

                ' FindUltimatePlateauStart leaves LayerId at -1 only when it exits early: the P or
                ' y array is missing, there are too few points, or the base P is not above its
                ' floor. A completed scan always stores an index in LayerId. This check therefore
                ' rejects curves the scan could not process, as long as IsActive is also false.
                If Not plateauResult.IsActive AndAlso plateauResult.LayerId < 0 Then
                    Console.WriteLine("   ❌ ERROR: No significant plateau detected!")
                    penalty = BinaryResources.GetDouble(3)
                    Return BinaryResources.GetDouble(202)
                End If

                ' isPlunging is ByRef, so the caller sees whether a plateau was found even if a
                ' later step fails.
                isPlunging = plateauResult.IsActive
                Dim P_failure As Double
                Dim P_at_failure As Double
                Dim S_failure As Double
                ' The sign of the last settlement on settStg picks the sign convention. When that
                ' settlement is negative, the failure settlement is negated below, both for
                ' interpolating on loadStg and for the tension fitness variant. This keeps the
                ' lookup on the same side of zero as the curve data.
                Dim IsCompactionPile As Boolean = settStg.y(settStg.y.GetUpperBound(0)) < CDbl(0)
                If isPlunging Then

                    ' Resistance is the P value the plateau scan used as its base, and Depth is
                    ' the y where the plateau begins. The failure settlement is that start plus
                    ' loadingRate, capped at Thickness, the y at the scan's end point. For
                    ' example, Depth 1.2, loadingRate 0.5 and Thickness 1.5 give Min(1.7, 1.5) =
                    ' 1.5.
                    P_failure = plateauResult.Resistance
                    S_failure = Math.Min(plateauResult.Depth + loadingRate,
                                        plateauResult.Thickness)

                    Console.WriteLine("")
                    Console.WriteLine("📍 STEP 0: Plateau Detection (CORRECTED)")
                    Console.WriteLine((String.Format("   Plateau Stress (PLUNGE): {0:F2} kPa", P_failure)))
                    Console.WriteLine((String.Format("   Settlement at Plunge Start: {0:F4} cm", plateauResult.Depth)))
                    Console.WriteLine((String.Format("   Target Load: {0:F2} kPa", plateauResult.Modulus)))
                    Console.WriteLine((String.Format("   Settlement at Target Load: {0:F4} cm", S_failure)))
                    Console.WriteLine((String.Format("   Failure Settlement (Plunge Start + LoadingRate): {0:F4} cm", loadingRate)))
                    Console.WriteLine("")
                    If Not IsCompactionPile Then
                        P_at_failure = InterpolateLoadAtSettlement(loadStg, S_failure)
                    Else
                        P_at_failure = InterpolateLoadAtSettlement(loadStg, -S_failure)
                    End If

                    Console.WriteLine((String.Format("   Load at Failure Settlement: {0:F2} kPa", factor)))
                    Console.WriteLine((String.Format("   Interpolated Load at Failure Settlement: {0:F2} kPa", P_at_failure)))
                Else
                    ' ========== حالت غیر Plunging ==========
                    P_failure = settStg.P(settStg.P.Length - 1)
                    ' With no plateau, the comparison falls back to the final points of both
                    ' curves. settStg's last load is the reference and loadStg's last load is the
                    ' value compared with it.
                    P_at_failure = loadStg.P(loadStg.P.Length - 1)
                    S_failure = plateauResult.Thickness

                    Console.WriteLine("")
                    Console.WriteLine("📍 STEP 0: Non-Plunging Case")
                    Console.WriteLine((String.Format("   Last Load Path Stress: {0:F2} kPa", P_failure)))
                    Console.WriteLine((String.Format("   Last Load Settlement Stress: {0:F2} kPa", P_at_failure)))
                    Console.WriteLine((String.Format("   Settlement at Last Load: {0:F2} cm", S_failure)))
                End If

                ' penalty becomes the ratio of the load read from loadStg to the reference load
                ' from settStg. For example, 450 / 500 = 0.9. EvaluateCPTFitness binds this ByRef
                ' to PredictionValue, so this ratio is the "prediction" the CPT optimisers steer
                ' toward StressBar. The > 0 guard avoids division by zero and negative ratios.
                If P_failure > CDbl(0) Then
                    penalty = P_at_failure / P_failure
                    Console.WriteLine((String.Format("   - Factor = P_load / P_plateau = {0:F4}", penalty)))

                    ' This classification only writes to the console. It does not change penalty
                    ' or the returned fitness, and the weighted penalties it prints are never
                    ' applied.
                    If Math.Abs(penalty - CDbl(1)) < BinaryResources.GetDouble(456) Then
                        Console.WriteLine("      ≈ 1 → Excellent match!")
                    ElseIf penalty < BinaryResources.GetDouble(247) Then
                        Console.WriteLine((String.Format("      Under-loading → penalty = |factor - 1| * weight = {0:F3}", (CDbl(1) - penalty) * BinaryResources.GetDouble(88))))
                    ElseIf penalty > BinaryResources.GetDouble(102) Then
                        Console.WriteLine((String.Format("      Over-loading → penalty = |factor - 1| * weight = {0:F3}", (penalty - CDbl(1)) * BinaryResources.GetDouble(88))))
                    Else
                        Console.WriteLine("      Acceptable range")
                    End If
                Else
                    Console.WriteLine("   ❌ P_failure ≤ 0 - Invalid")
                    penalty = BinaryResources.GetDouble(3)
                    Return BinaryResources.GetDouble(202)
                End If

                ' آماده‌سازی داده‌ها
                Dim est As New List(Of GraphDrawing2.DataPoint)
                Dim emp As New List(Of GraphDrawing2.DataPoint)

                ' Both point lists use X = load and Y = settlement, indexed by P. Each y array
                ' must therefore be at least as long as its P array. est comes from the settlement
                ' curve and emp from the load curve.
                For i As Integer = 0 To settStg.P.Length - 1
                    est.Add(New GraphDrawing2.DataPoint With {
                        .X = settStg.P(i),
                        .Y = settStg.y(i)
                    })
                Next

                For i As Integer = 0 To loadStg.P.Length - 1
                    emp.Add(New GraphDrawing2.DataPoint With {
                        .X = loadStg.P(i),
                        .Y = loadStg.y(i)
                    })
                Next

                ' محاسبه فیتنس
                Dim forceFitness As FitnessResult

                ' The plunging branch chooses between the normal and tension variants using the
                ' same sign test as the interpolation. The tension variant receives the negated
                ' failure settlement. The non-plunging branch uses the optional failureZonePoints,
                ' which may be Nothing.
                If plateauResult.IsActive Then
                    If Not IsCompactionPile Then
                        forceFitness = CalculatePlungingFitnessWithPlateau(est, emp, plateauResult,
                       S_failure, loadingRate, previewValues,
                      BinaryResources.GetDouble(82), True)
                    Else
                        forceFitness = CalculatePlungingFitnessWithPlateauTension(est, emp, plateauResult,
                        -S_failure, loadingRate, previewValues,
                        BinaryResources.GetDouble(82), True)
                    End If

                Else
                    forceFitness = CalculateNonPlungingFitness(est, emp, failureZonePoints,
                        BinaryResources.GetDouble(17), True)
                End If

                ' ==================== اصلاح خودکار: مقایسه با R2 منطقه شکست ====================
                Dim r2_failure As Double = CalculateR2ForFailureZone(emp, est, plateauResult.IsActive,
                                                          CDbl(0),
                                                      BinaryResources.GetInt(42))

                ' When the failure-zone R² clears its threshold and lies closer to 1 than the
                ' current fitness, Low is moved to R²'s distance from 1 while keeping its own side
                ' of 1. For example, Low 1.30 and R² 0.92 give a deviation of 0.08, which is less
                ' than 0.30, so Low becomes 1.08. With Low 0.70, it becomes 0.92.
                If r2_failure > BinaryResources.GetDouble(248) Then
                    Dim deviation_from_1 As Double = Math.Abs(CDbl(1) - r2_failure)
                    Dim current_deviation_from_1 As Double = Math.Abs(CDbl(1) - forceFitness.Low)

                    If deviation_from_1 < current_deviation_from_1 Then

                        If forceFitness.Low > CDbl(1) Then
                            forceFitness.Low = CDbl(1) + deviation_from_1
                        Else
                            forceFitness.Low = CDbl(1) - deviation_from_1
                        End If
                    End If
                End If

                Console.WriteLine("")
                Console.WriteLine("📍 STEP 3: Final Fitness Score")
                Console.WriteLine((String.Format("   Final Fitness = {0:F2}", forceFitness.Low)))
                Console.WriteLine((String.Format("   R² = {0:F2}", forceFitness.Label)))
                Console.WriteLine((String.Format("└─ Points Used: {0}", forceFitness.IsValid2)))
                Console.WriteLine("╔══════════════════════════════════════════════════════════════╗")
                Console.WriteLine("")

                ' Only Low is returned. Label and IsValid2 are printed above but never reach the
                ' caller, and the load ratio leaves through penalty.
                Return forceFitness.Low

            Catch ex As Exception
                Console.WriteLine("❌ ERROR in CalculateSettlementFitness: " & ex.Message)
                Console.WriteLine(ex.StackTrace)
                penalty = BinaryResources.GetDouble(3)
                Return BinaryResources.GetDouble(202)
            End Try
        End Function

    End Class

End Module
