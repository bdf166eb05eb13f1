' Scores one pile-length trial by comparing a set of weighted points on one load–settlement curve
' against the resistance read from a second curve. CalculatePlungingFitnessWithPlateauTension
' builds the point list from the candidate soil settlements, the pit-bottom underconsolidated
' point and the pile tip, then normalises the weights. For each point it computes a relative
' deviation between the two curves and sums the weighted deviations. A stiffness ratio between the
' pile tip and the plateau front gives a tip penalty, and the two penalties are combined into
' result.Low. Every step is also written to the console as a trace.
Partial Friend Module SettlementFitting

    Partial Public Class SettlementFitness

#Region "【5. 塑性铰弹簧计算】"

        ''' <summary>
        ''' Relies on the shared helpers InterpolateLoadAtSettlement and CalculateLocalStiffness.
        ''' The X value of each point is the negated depth or settlement, which is the sign those
        ''' helpers are called with here. The function leaves its inputs unchanged apart from the
        ''' PlateEntry objects it creates.
        ''' </summary>
        Private Shared Function CalculatePlungingFitnessWithPlateauTension(
    ByVal tzCurve As List(Of GraphDrawing2.DataPoint),           ' TzCurve
    ByVal tzCurve2 As List(Of GraphDrawing2.DataPoint),          ' TzCurve2
    ByVal pFrontUC As PlateauResult,      ' 坑底平台点（转换后的欠固结坐标）
    ByVal qRear As Double,                      ' 坑底平台压力
    ByVal qTip As Double,                      ' 桩底平台压力
    ByVal candidateSettlements As List(Of Double),          ' 候选的欠固结区土位移（可为 Nothing）
    Optional ByVal underconsolidatedRatio As Double = 0.2,     ' 欠固结区漏斗填充比例
    Optional ByVal isKbAutoIncrease As Boolean = True) As FitnessResult
            Dim result As New FitnessResult
            result.IsCompleted = BinaryResources.GetInt(0) <> 0
            result.Items = New List(Of PlateEntry)

            Console.WriteLine("")
            Console.WriteLine("===== CalculatePlungingFitnessWithPlateauTension 计算详情 =====")
            Console.WriteLine($"N_underconsolidated_ratio = {underconsolidatedRatio}")
            Console.WriteLine($"Is_KB_Auto_Increase = {isKbAutoIncrease}")
            Console.WriteLine($"qRear = {qRear}")
            Console.WriteLine($"坑底欠固结点 pFront_UC: Y={pFrontUC.Resistance}")

            ' ====== Step 2: 坑底开始，逐级递增 ======
            Dim pList As New List(Of PlateEntry)

            Dim n As Integer = BinaryResources.GetInt(0)

            ' The candidate list is used only when it is non-null and longer than the
            ' BinaryResources.GetInt(1) count. Otherwise only the two fixed points below are
            ' scored.
            If candidateSettlements IsNot Nothing AndAlso candidateSettlements.Count > BinaryResources.GetInt(1) Then
                Console.WriteLine("")
                Console.WriteLine("--- Step 2: 使用候选土位移桩段 ---")
                For Each candidateY As Double In candidateSettlements
                    ' A candidate at or below pFrontUC.Depth is skipped, so every candidate point
                    ' lies above the plateau point. Duplicate candidates are not removed and each
                    ' one adds its own weight.
                    If candidateY < pFrontUC.Depth Then
                        ' The load comes from the first curve, tzCurve. It is stored as Maximum
                        ' and later compared with the second curve in Step 4, and points whose
                        ' load does not exceed the threshold are dropped here.
                        Dim candidateQ As Double = InterpolateLoadAtSettlement(tzCurve, -candidateY)
                        If candidateQ > BinaryResources.GetDouble(8) Then
                            pList.Add(New PlateEntry With {
                        .Minimum = -candidateY,
                        .Maximum = candidateQ,
                        .Total = BinaryResources.GetDouble(9),
                        .Description = $"候选土位移[{candidateY}]"
                    })
                            Console.WriteLine($"候选桩段: X={-candidateY}, Y={candidateQ}")
                            n += BinaryResources.GetInt(0)
                        End If
                    Else
                        Console.WriteLine($"跳过候选土位移 {candidateY}（>= ba.pFront_UC.Y={pFrontUC.Depth}）")
                    End If
                Next
            End If

            ' The plateau point is always added, even when no candidates pass, so the list never
            ' ends up empty.
            pList.Add(New PlateEntry With {
        .Minimum = -pFrontUC.Depth,
        .Maximum = pFrontUC.Resistance,
        .Total = BinaryResources.GetDouble(11),
        .Description = "坑底欠固结区最大深度"
    })
            Console.WriteLine($"坑底欠固结区最大深度: X={-pFrontUC.Depth}, Y={pFrontUC.Resistance}")

            ' The pile-tip point is added last. Because of that, pList.Last in Step 4 is always
            ' this entry. It reuses the plateau resistance as its reference load, but its X is
            ' qRear rather than a depth.
            pList.Add(New PlateEntry With {
        .Minimum = qRear,
        .Maximum = pFrontUC.Resistance,
        .Total = BinaryResources.GetDouble(101),
        .Description = "桩端"
    })
            Console.WriteLine($"桩端: X={qRear}, Y={pFrontUC.Resistance}")

            ' ====== Step 3: 权重归一化 ======
            Dim totalWeight = pList.Sum(Function(p) p.Total)
            ' Dividing by the total weight turns the weights into fractions that add up to one.
            ' For example, totals of 2 and 6 become 0.25 and 0.75. If all weights summed to zero,
            ' the division would give NaN or infinity in every entry.
            For Each entry In pList
                entry.Total /= totalWeight
            Next

            Console.WriteLine("")
            Console.WriteLine("--- Step 3: 权重归一化后 ---")
            For Each entry In pList
                Console.WriteLine($"点: {entry.Description} X={entry.Minimum}, e={entry.Total}")
            Next

            ' ====== Step 4: 计算土阻力 ======
            Console.WriteLine("")
            Console.WriteLine("--- Step 4: 计算土阻力 ---")
            Dim sumForwardWeightFactor As Double = BinaryResources.GetDouble(8)
            Dim d_Max As Double = BinaryResources.GetDouble(8)

            For Each entry In pList
                ' Average is the second curve's resistance at the same X, so both curves are
                ' compared point by point.
                entry.Average = InterpolateLoadAtSettlement(tzCurve2, entry.Minimum)
                If entry.Maximum > BinaryResources.GetDouble(8) Then
                    Dim d_Denominator As Double
                    ' With automatic increase, every deviation is scaled by the one plateau
                    ' resistance, so the points can be compared with each other. Without it, each
                    ' point is scaled by its own load.
                    If isKbAutoIncrease Then
                        d_Denominator = pFrontUC.Resistance
                    Else
                        d_Denominator = entry.Maximum
                    End If
                    ' Example: Average 120, Maximum 100 and denominator 100 give a Spread of 0.2.
                    ' A positive Spread means the second curve lies above the stored load.
                    entry.Spread = (entry.Average - entry.Maximum) / d_Denominator
                    ' The weighted sum becomes the backfill term in Step 6. d_Max only tracks the
                    ' largest absolute deviation for the log.
                    sumForwardWeightFactor += entry.Total * entry.Spread
                    Console.WriteLine($"桩段: {entry.Description}")
                    Console.WriteLine($"  X={entry.Minimum}")
                    Console.WriteLine($"  Y={entry.Maximum}")
                    Console.WriteLine($"  土抗力p={entry.Average}")
                    Console.WriteLine($"  Denominator={d_Denominator}")
                    Console.WriteLine($"  d={entry.Spread}, weight={entry.Total}")
                    Console.WriteLine($"  累加={entry.Total * entry.Spread}")
                    d_Max = Math.Max(d_Max, Math.Abs(entry.Spread))
                End If
                ' Entries whose load fails the threshold still go into Items, but this loop leaves
                ' their Spread unset and they add nothing to the sum.
                result.Items.Add(entry)
            Next

            Console.WriteLine("")
            Console.WriteLine($"Sum_Forward_to_Pile_Weight_Factor = {sumForwardWeightFactor}")

            ' Variance is the pile-tip deviation, since the tip entry is always last, and it
            ' decides IsValid2 in Step 7. Mean and High pick entries by index from the end and
            ' from the start of the list, falling back to the GetDouble(8) value when the list is
            ' too short.
            result.Variance = If(pList.Count > BinaryResources.GetInt(1), pList.Last.Spread, BinaryResources.GetDouble(8))
            result.Mean = If(pList.Count > BinaryResources.GetInt(0), pList(pList.Count - BinaryResources.GetInt(3)).Spread, BinaryResources.GetDouble(8))
            result.High = If(pList.Count > BinaryResources.GetInt(3), pList(BinaryResources.GetInt(1)).Spread, BinaryResources.GetDouble(8))

            ' ====== Step 5: 计算桩端点 ======
            Dim f_PileTip_Accepted As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
            Dim g_Backfill_Factor As Double = BinaryResources.GetDouble(8)
            ' Local stiffness is taken from the second curve at the pile-tip X and at a scaled
            ' plateau depth.
            Dim k_Spring_Stiffness_PileTip As Double = CalculateLocalStiffness(tzCurve2, qRear)
            Dim k_Spring_Stiffness_Plateau_Front As Double = CalculateLocalStiffness(tzCurve2, -pFrontUC.Depth * BinaryResources.GetDouble(17))
            Console.WriteLine("")
            Console.WriteLine("--- Step 5: 桩底的土弹簧反力因子计算 (Calculate k_Factor) ---")
            Console.WriteLine($"k_Spring_Stiffness_Plateau_Front = {k_Spring_Stiffness_Plateau_Front}")
            Console.WriteLine($"k_Spring_Stiffness_PileTip = {k_Spring_Stiffness_PileTip}")

            ' The ratio is only formed when the front stiffness is clearly non-zero. Otherwise
            ' Median gets the fallback value and the backfill factor keeps its initial value.
            If Math.Abs(k_Spring_Stiffness_Plateau_Front) > BinaryResources.GetDouble(426) Then
                Dim o_Ratio As Double = Math.Abs(k_Spring_Stiffness_PileTip) / Math.Abs(k_Spring_Stiffness_Plateau_Front)
                result.Median = o_Ratio
                Console.WriteLine($"k_Factor = {o_Ratio}")
                ' Below the GetDouble(82) threshold the tip counts as accepted and gives no
                ' penalty. At or above it, the backfill factor is the negated excess, so a larger
                ' ratio pulls the score further down.
                If o_Ratio < BinaryResources.GetDouble(82) Then
                    f_PileTip_Accepted = (BinaryResources.GetInt(0) And &HFF) <> 0
                    g_Backfill_Factor = BinaryResources.GetDouble(8)
                    Console.WriteLine($"k_Pile_Side= {o_Ratio * BinaryResources.GetDouble(88)}")
                Else
                    f_PileTip_Accepted = (BinaryResources.GetInt(1) And &HFF) <> 0
                    g_Backfill_Factor = -(o_Ratio - BinaryResources.GetDouble(82))
                    Console.WriteLine($"k_Pile_Tip = {o_Ratio * BinaryResources.GetDouble(88)}")
                    Console.WriteLine($"g_Backfill_Factor = {g_Backfill_Factor}")
                End If
            Else
                Console.WriteLine("坑底弹簧刚度为0，跳过k因子计算")
                result.Median = BinaryResources.GetDouble(8)
            End If

            ' ====== Step 6: 验证桩长补偿判据 (Validate Pile Length Compensation) ======
            Dim h_Penalty_Backfill As Double = (BinaryResources.GetDouble(9) - underconsolidatedRatio) * sumForwardWeightFactor
            Dim i_Penalty_PileTip As Double = underconsolidatedRatio * g_Backfill_Factor
            result.Low = BinaryResources.GetDouble(9) + h_Penalty_Backfill + i_Penalty_PileTip

            Console.WriteLine("")
            Console.WriteLine("========================================================")
            Console.WriteLine("--- Step 6: 验证桩长补偿判据 (Validate Pile Length Compensation) ---")
            Console.WriteLine($"h_Penalty_Backfill = {sumForwardWeightFactor} * {BinaryResources.GetDouble(9) - underconsolidatedRatio} = {h_Penalty_Backfill}")
            Console.WriteLine($"i_Penalty_PileTip = {g_Backfill_Factor} * {underconsolidatedRatio} = {i_Penalty_PileTip}")
            Console.WriteLine($"g.Fitness = 1.0 + {h_Penalty_Backfill} + {i_Penalty_PileTip} = {result.Low}")
            Console.WriteLine("")
            ' These branches only choose a log message and leave result unchanged. Closeness to
            ' the base value is tested first, then the two outer thresholds, then the side of the
            ' base value.
            If Math.Abs(result.Low - BinaryResources.GetDouble(9)) < BinaryResources.GetDouble(456) Then
                Console.WriteLine(" 完美桩长 (Perfect Length), Slope_Last ≈ 0")
            ElseIf result.Low > BinaryResources.GetDouble(102) Then
                Console.WriteLine($"桩嵌固不足 (Pile Too Short), Slope_Last > 0，桩底土弹簧产生向下的嵌固抗力。土抗力总和不足以抵消荷载——桩须外扩{(result.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)}米。")
            ElseIf result.Low < BinaryResources.GetDouble(247) Then
                Console.WriteLine($"桩过长 (Pile Too Long), Slope_Last < 0，桩底土弹簧产生向上的土抗力。土抗力总和大于荷载——桩须内缩{(BinaryResources.GetDouble(9) - result.Low) * BinaryResources.GetDouble(88)}米。")
            ElseIf result.Low > BinaryResources.GetDouble(9) Then
                Console.WriteLine($"桩过长 (Pile Too Long), Slope_Last > 0，桩底土弹簧产生向上的土抗力。土抗力总和大于荷载——桩须内缩{(result.Low - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(88)}米。")
            Else
                Console.WriteLine($"桩嵌固不足 (Pile Too Short), Slope_Last < 0，桩底土弹簧产生向下的嵌固抗力。土抗力总和不足以抵消荷载——桩须外扩{(BinaryResources.GetDouble(9) - result.Low) * BinaryResources.GetDouble(88)}米。")
            End If
            ' The acceptance flag changes only this message and the label. The score has already
            ' been computed.
            If Not f_PileTip_Accepted Then
                Console.WriteLine("桩过长，额外削去util_Penalty_PileTip")
            End If

            ' ====== Step 7: 判定是否成功 ======
            result.IsValid2 = Math.Abs(result.Variance) < BinaryResources.GetDouble(1043)

            Console.WriteLine("")
            ' IsValid2 depends only on the pile-tip deviation being within the GetDouble(1043)
            ' tolerance, not on result.Low.
            Console.WriteLine($"g.Slope_Last = {result.Variance}")
            Console.WriteLine($"判定结果: {If(result.IsValid2, "成功", "失败")}")
            Console.WriteLine($"d_Max = {d_Max}")
            Console.WriteLine("========================================================")

            ' ====== Step 7: 生成摘要 ======
            result.Label = $"Fit={result.Low}" & $":ForceNeed={sumForwardWeightFactor:F2}" & $":PileTipAccepted={If(f_PileTip_Accepted, "True", "False")}" & $":TotalPoints={pList.Count}"

            ' The label combines the score, the weighted deviation sum, the tip acceptance and the
            ' point count into one colon-separated string.
            Return result
        End Function
#End Region        ' End of: 5. 塑性铰桩计算

    End Class

End Module
