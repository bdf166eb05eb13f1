' Scores how closely a current pile load-settlement curve (X as load, Y as settlement) matches a
' target curve, and provides slope and inverse-interpolation helpers for such curves.
' CalculateNonPlungingFitness reads both curves at loads that are fractions of the current curve's
' peak load and sums weighted, normalized settlement gaps into PGAno. It then compares stiffness
' on both curves at the same load scale, blends the two terms into F_basic (stored in result.Low),
' and logs every step to the console. CalculateLocalStiffness returns the load-per-settlement
' slope of the segment around a given settlement. InterpolateLoadAtSettlement reads the load at a
' given settlement, and its PYresponse overload first converts the P and y arrays into points.
Partial Module SettlementFitting

    Partial Public Class SettlementFitness


#Region "Local Stiffness"

        ''' <summary>
        ''' Sorts the points by settlement, finds the first adjacent pair that brackets target, and
        ''' returns deltaX/deltaY (load change per unit settlement). For example, the pair (100, 2)
        ''' and (150, 4) gives 50 / 2 = 25. Too few points and a flat pair both return the same
        ''' fallback value.
        ''' </summary>
        Private Shared Function CalculateLocalStiffness(ByVal points As List(Of GraphDrawing2.DataPoint), ByVal target As Double) As Double
            If points Is Nothing OrElse points.Count < BinaryResources.GetInt(3) Then Return BinaryResources.GetDouble(8)

            ' برای پیدا کردن جایگاه، بارها را بر اساس نشست مرتب می‌کنیم
            Dim sorted = points.OrderBy(Function(p) p.Y).ToList()

            ' -1 stays here until the loop finds a bracketing pair, so the check after the loop
            ' detects a miss by comparing against the loop's start index.
            Dim lowerIndex As Integer = -1
            Dim upperIndex As Integer = -1

            ' یافتن محدوده‌ای که بار مورد نظر را پوشش می‌دهد (با احتیاط روی علائم)
            For i As Integer = BinaryResources.GetInt(1) To sorted.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                ' Both orderings are tested so that a pair brackets target whichever way its
                ' settlements run; on ties the earlier pair wins because of Exit For.
                If (target >= sorted(i).Y AndAlso target <= sorted(i + BinaryResources.GetInt(0)).Y) OrElse (target <= sorted(i).Y AndAlso target >= sorted(i + BinaryResources.GetInt(0)).Y) Then
                    lowerIndex = i : upperIndex = i + BinaryResources.GetInt(0) : Exit For
                End If
            Next
            ' On a miss the choice compares magnitudes, so negative settlements are judged by
            ' size. A target no larger than the first point's settlement uses the first pair, and
            ' anything else uses the last pair.
            If lowerIndex < BinaryResources.GetInt(1) Then
                ' اگر بار خارج از محدوده است، از نزدیک‌ترین نقطه استفاده کن
                If Math.Abs(target) <= Math.Abs(sorted(BinaryResources.GetInt(1)).Y) Then
                    lowerIndex = BinaryResources.GetInt(1) : upperIndex = BinaryResources.GetInt(0)
                Else
                    lowerIndex = sorted.Count - BinaryResources.GetInt(3) : upperIndex = sorted.Count - BinaryResources.GetInt(0)
                End If
            End If

            Dim lowerPoint = sorted(lowerIndex)
            Dim upperPoint = sorted(upperIndex)
            Dim deltaY As Double = upperPoint.Y - lowerPoint.Y
            Dim deltaX As Double = upperPoint.X - lowerPoint.X

            ' جلوگیری از تقسیم بر صفر
            If Math.Abs(deltaY) < BinaryResources.GetDouble(426) Then Return BinaryResources.GetDouble(8)
            Return deltaX / deltaY
        End Function

#End Region


#Region "ساده‌سازی Non-Plunging"
        ''' <summary>
        ''' The result fields hold these values: Items holds one entry per pressure point, Low holds
        ''' F_basic, Median holds the stiffness ratio, and High/Mean/Variance hold chosen PG values.
        ''' stiffnessWeight weights the stiffness difference, and the pressure-gap sum gets the
        ''' complementary weight. Empty or null currentCurve makes Max throw.
        ''' </summary>
        Private Shared Function CalculateNonPlungingFitness(ByVal currentCurve As List(Of GraphDrawing2.DataPoint), ByVal targetCurve As List(Of GraphDrawing2.DataPoint), ByVal pressures As List(Of GraphDrawing2.DataPoint), Optional ByVal stiffnessWeight As Double = 0.5, Optional ByVal normalize As Boolean = True) As FitnessResult
            Dim result As New FitnessResult() With {
                .IsCompleted = BinaryResources.GetInt(1) <> 0,
                .Items = New List(Of PlateEntry)()
            }
            Console.WriteLine("")
            Console.WriteLine("=== محاسبات Non-Plunging ===")
            Console.WriteLine(String.Format("وزن‌دهی اصلی: {0}, جزئیات: {1}, سراسری: {0}", stiffnessWeight, BinaryResources.GetDouble(9) - stiffnessWeight, stiffnessWeight))
            Console.WriteLine(String.Format("نرمال‌سازی PG: {0}", normalize))

            ' Peak settlement uses absolute values so that the normalization works for curves
            ' recorded with negative settlements.
            Dim maxLoad As Double = currentCurve.Max(Function(p) p.X)
            Dim maxSettlement As Double = currentCurve.Max(Function(p) Math.Abs(p.Y))
            Console.WriteLine(String.Format("حداکثر بار نرمال‌شده: {0:F4}", maxLoad))
            Console.WriteLine(String.Format("حداکثر نشست: {0:F2}", maxSettlement))

            Dim pressurePoints As List(Of GraphDrawing2.DataPoint)
            ' With no caller pressures, three built-in points are used, each with X as a fraction
            ' of the peak load and Y as its weight.
            If pressures Is Nothing OrElse pressures.Count = 0 Then
                pressurePoints = New List(Of GraphDrawing2.DataPoint) From {
                    New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(17), .Y = BinaryResources.GetDouble(449)},
                    New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(234), .Y = BinaryResources.GetDouble(449)},
                    New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(9), .Y = BinaryResources.GetDouble(1692)}
                }
                Console.WriteLine("استفاده از فشارهای استاندارد Non-Plunging")
            Else
                pressurePoints = pressures
                Console.WriteLine(String.Format("استفاده از فشارهای تعریف‌شده ({0} نقطه)", pressures.Count))
            End If

            Console.WriteLine("")
            Console.WriteLine("--- محاسبات PG ---")
            Dim pgSum As Double = BinaryResources.GetDouble(8)
            Dim pgValues As New List(Of Double)
            For Each pressure In pressurePoints
                ' The load is scaled from the current curve's peak: a peak of 200 with X = 0.5
                ' reads both curves at 100.
                Dim load As Double = maxLoad * pressure.X
                Dim weight As Double = pressure.Y
                Dim currentSettlement As Double = InterpolateSettlementAtLoad(currentCurve, load)
                Dim targetSettlement As Double = InterpolateSettlementAtLoad(targetCurve, load)

                ' Minimum holds the current settlement, Maximum and Average both hold the load,
                ' and Total holds the weight. Spread is filled only when PG is computed.
                Dim entry As New PlateEntry() With {
                    .Minimum = currentSettlement,
                    .Maximum = load,
                    .Average = load,
                    .Total = weight,
                    .Description = String.Format("فشار {0:F0} کیلوپاسکال", pressure.X * BinaryResources.GetDouble(88))
                }
                ' A near-zero current settlement is skipped for PG but its entry is still added.
                ' pgValues can therefore be shorter than pressurePoints, and its indices need not
                ' line up with it.
                If Math.Abs(currentSettlement) > BinaryResources.GetDouble(426) Then
                    ' With normalize set, every gap shares the peak settlement as its divisor;
                    ' otherwise each gap is relative to its own settlement. For current 4, target
                    ' 3 and peak 10 this gives 0.1 versus 0.25. A positive PG means the current
                    ' curve settles more than the target.
                    Dim normalizer As Double = If(normalize, maxSettlement, Math.Abs(currentSettlement))
                    Dim pg As Double = (Math.Abs(currentSettlement) - Math.Abs(targetSettlement)) / normalizer
                    entry.Spread = pg
                    pgSum += weight * pg
                    Console.WriteLine(String.Format("  {0}: بار={1:F4}", entry.Description, load))
                    Console.WriteLine(String.Format("    S_max={0:F2}", currentSettlement))
                    Console.WriteLine(String.Format("    S_min={0:F2}", targetSettlement))
                    Console.WriteLine(String.Format("    S_norm={0:F2}", normalizer))
                    Console.WriteLine(String.Format("    PG={0:F4}, وزن={1:F1}", pg, weight))
                    Console.WriteLine(String.Format("    PG_weighted={0:F4}", weight * pg))
                    pgValues.Add(pg)
                End If
                result.Items.Add(entry)
            Next

            Console.WriteLine("")
            Console.WriteLine(String.Format("PGAno = {0:F4}", pgSum))

            ' Fixed positions of pgValues are copied into High, Mean and Variance; with fewer
            ' values only Variance is set, from the last one. If no value was computed, all three
            ' keep their defaults.
            If pgValues.Count >= BinaryResources.GetInt(2) Then
                result.High = pgValues(BinaryResources.GetInt(1))
                result.Mean = pgValues(BinaryResources.GetInt(0))
                result.Variance = pgValues(BinaryResources.GetInt(3))
            ElseIf pgValues.Count > BinaryResources.GetInt(1) Then
                result.Variance = pgValues(pgValues.Count - BinaryResources.GetInt(0))
            End If

            ' Both curves are evaluated at the current curve's peak load so that their stiffnesses
            ' are compared at the same load.
            Dim currentStiffness As Double = CalculateStiffnessAt85Percent(currentCurve, maxLoad)
            Dim targetStiffness As Double = CalculateStiffnessAt85Percent(targetCurve, maxLoad)
            Dim stiffnessDiff As Double = BinaryResources.GetDouble(8)
            result.Median = BinaryResources.GetDouble(8)

            If Math.Abs(currentStiffness) > BinaryResources.GetDouble(426) AndAlso Math.Abs(targetStiffness) > BinaryResources.GetDouble(426) Then
                ' Median is the target/current stiffness ratio and stiffnessDiff is its relative
                ' excess: target 30 and current 20 give a ratio of 1.5 and a difference of 0.5.
                result.Median = Math.Abs(targetStiffness) / Math.Abs(currentStiffness)
                stiffnessDiff = (Math.Abs(targetStiffness) - Math.Abs(currentStiffness)) / Math.Abs(currentStiffness)
                Console.WriteLine("")
                Console.WriteLine("--- محاسبات محدودیت سختی ---")
                Console.WriteLine(String.Format("  سختی فعلی (85%): {0:F4}", currentStiffness))
                Console.WriteLine(String.Format("  سختی هدف (85%): {0:F4}", targetStiffness))
                Console.WriteLine(String.Format("  نسبت سختی: {0:F2}", result.Median))
                Console.WriteLine(String.Format("  تفاوت نرمال‌شده: {0:F4}", stiffnessDiff))
            Else
                Console.WriteLine("")
                Console.WriteLine("--- نکته: سختی قابل محاسبه نیست ---")
                Console.WriteLine("  استفاده از سختی صفر")
                ' When either stiffness is near zero, the caller's weight is overridden for the
                ' blend below, and stiffnessDiff keeps its initial value.
                stiffnessWeight = BinaryResources.GetDouble(8)
            End If

            ' F_basic is a base value plus the weighted PG sum plus the weighted stiffness
            ' difference. A larger settlement gap or a stiffer target both raise it.
            Dim pgWeighted As Double = (BinaryResources.GetDouble(9) - stiffnessWeight) * pgSum
            Dim stiffnessTerm As Double = stiffnessWeight * stiffnessDiff
            result.Low = BinaryResources.GetDouble(9) + pgWeighted + stiffnessTerm
            Console.WriteLine("")
            Console.WriteLine("========================================")
            Console.WriteLine("--- محاسبات وزن‌دهی ---")
            Console.WriteLine(String.Format("  PGAno = {0:F4}, وزن اصلی = {1:F1}، PG_weighted = {2:F4}", pgSum, BinaryResources.GetDouble(9) - stiffnessWeight, pgWeighted))
            Console.WriteLine(String.Format("  تفاوت سختی = {0:F4}, وزن = {1:F1}، جریمه/پاداش = {2:F4}", stiffnessDiff, stiffnessWeight, stiffnessTerm))
            Console.WriteLine(String.Format("  F_basic = 1 + {0:F4} + {1:F4} = {2:F4}", pgWeighted, stiffnessTerm, result.Low))

            Console.WriteLine("")
            ' These branches only choose the console message; result.Low is not changed here.
            If Math.Abs(result.Low - BinaryResources.GetDouble(9)) < BinaryResources.GetDouble(456) Then
                Console.WriteLine("--- بدون جریمه (F_basic = 1.0) ---")
            ElseIf result.Low > BinaryResources.GetDouble(102) Then
                Console.WriteLine(String.Format("--- جریمه شیب (F_basic > 1.1): {0} ---", (result.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)))
            ElseIf result.Low < BinaryResources.GetDouble(247) Then
                Console.WriteLine(String.Format("--- پاداش شیب (F_basic < 0.7): {0} ---", (BinaryResources.GetDouble(9) - result.Low) * BinaryResources.GetDouble(88)))
            Else
                If result.Low > BinaryResources.GetDouble(9) Then
                    Console.WriteLine(String.Format("--- جریمه شیب (محدود) (F_basic > 1.0): {0} ---", (result.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)))
                Else
                    Console.WriteLine(String.Format("--- پاداش شیب (محدود) (F_basic ≤ 1.0): {0} ---", (BinaryResources.GetDouble(9) - result.Low) * BinaryResources.GetDouble(88)))
                End If
            End If
            ' IsValid2 depends only on the PG value stored in Variance, tested against a fixed
            ' threshold.
            result.IsValid2 = Math.Abs(result.Variance) < BinaryResources.GetDouble(1043)

            Console.WriteLine("")
            Console.WriteLine(String.Format("تفاوت شیب فعلی (PG1 - PG_desired) = {0:F2}", result.Variance))
            Console.WriteLine(String.Format("نشست بهینه‌شده‌پذیری = {0}", If(result.IsValid2, "بله", "خیر")))
            Console.WriteLine("========================================")
            ' The label joins four lines with CRLF for display: F_basic, PGAno, the stiffness
            ' difference and the stiffness ratio.
            result.Label = String.Format("   F_basic = {0:F4}" & vbCrLf, result.Low) &
                           String.Format("   PGAno = {0:F4}" & vbCrLf, pgSum) &
                           String.Format("   S_diff = {0:F4}" & vbCrLf, stiffnessDiff) &
                           String.Format("   Sratio = {0:F4}", result.Median)
            Return result
        End Function

        ''' <summary>
        ''' Builds points from paired P (load) and y (settlement) arrays and then uses the list
        ''' overload. y must be at least as long as P, or indexing throws. A null array returns the
        ''' fallback value.
        ''' </summary>
        Private Shared Function InterpolateLoadAtSettlement(ByVal curve As MOD_HelicalPileResults.PYresponse, ByVal settlement As Double) As Double
            If curve.P Is Nothing OrElse curve.y Is Nothing Then Return BinaryResources.GetDouble(8)
            Dim points As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)()
            For i As Integer = BinaryResources.GetInt(1) To curve.P.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                points.Add(New GraphDrawing2.DataPoint() With {
                .X = curve.P(i),
                .Y = curve.y(i)
            })
            Next
            Return InterpolateLoadAtSettlement(points, settlement)
        End Function

        ''' <summary>
        ''' Inverse lookup: sorts by settlement, clamps settlements outside the range to the end
        ''' loads, and interpolates linearly inside it. For example, (100, 2) and (150, 4) at
        ''' settlement 3 give a ratio of 0.5 and a load of 125. An empty list returns the fallback
        ''' value.
        ''' </summary>
        Private Shared Function InterpolateLoadAtSettlement(ByVal points As List(Of GraphDrawing2.DataPoint), ByVal settlement As Double) As Double
            If points Is Nothing OrElse points.Count = 0 Then Return BinaryResources.GetDouble(8)
            Dim sorted As List(Of GraphDrawing2.DataPoint) = points.OrderBy(Function(p) p.Y).ToList()

            If settlement <= sorted(BinaryResources.GetInt(1)).Y Then
                Return sorted(BinaryResources.GetInt(1)).X
            ElseIf settlement >= sorted(sorted.Count - BinaryResources.GetInt(0)).Y Then
                Return sorted(sorted.Count - BinaryResources.GetInt(0)).X
            Else
                For i As Integer = BinaryResources.GetInt(1) To sorted.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                    Dim lowerPoint As GraphDrawing2.DataPoint = sorted(i)
                    Dim upperPoint As GraphDrawing2.DataPoint = sorted(i + BinaryResources.GetInt(0))
                    If settlement >= lowerPoint.Y AndAlso settlement <= upperPoint.Y Then
                        ' Equal settlements in a pair would divide by zero, so that pair's lower
                        ' load is returned.
                        If Math.Abs(upperPoint.Y - lowerPoint.Y) < BinaryResources.GetDouble(426) Then
                            Return lowerPoint.X
                        End If
                        Dim ratio As Double = (settlement - lowerPoint.Y) / (upperPoint.Y - lowerPoint.Y)
                        Return lowerPoint.X + ratio * (upperPoint.X - lowerPoint.X)
                    End If
                Next
                ' Reached only when no pair brackets the value, for example with a NaN settlement;
                ' the load of the last point is then returned.
                Return sorted(sorted.Count - BinaryResources.GetInt(0)).X
            End If
        End Function
#End Region

    End Class

End Module
