' Compares an initial settlement solution with its target, then builds a mutated copy of a
' soil-layer set for the settlement-fitting search. EvaluateInitialSolution_OLD drops a zero
' trailing point from the best curve and derives a ratio against the target. It scores that ratio
' through CalculateSettlementFitness and returns LayerFlags saying which side of the target the
' solution falls on. CreateIndividualWithGuidance takes a LayerFlags and a ratio rr, and picks
' soil layers either from given indices or by sampling depths below the first anchor. It then
' scales their strength, stiffness and bond properties with random mutation factors, floors and
' unit-converted minimums.
Imports System.Math

Partial Module SettlementFitting
    Partial Class SettlementFitness
#Region "Initial Evaluation"
        ''' <summary>
        ''' Returns LayerFlags whose Ratio, Limit and direction flags describe the initial solution.
        ''' Because ind_best is ByRef and its arrays are redimensioned, the caller sees ind_best
        ''' with its last P/y point removed when that point was trimmed.
        ''' </summary>
        Public Shared Function EvaluateInitialSolution_OLD(ByRef ind As MOD_HelicalPileResults.PYresponse, ByRef ind_best As MOD_HelicalPileResults.PYresponse, ByRef ExactSolution As Boolean, ByRef targetValue As Double,
                                                           ByVal targetW As Double, Optional ByVal xPoint As List(Of GraphDrawing2.DataPoint) = Nothing,
                                                           Optional xs As List(Of Double) = Nothing) As LayerFlags
            EvaluateInitialSolution_OLD = New LayerFlags

            'Test Exact Solution
            Dim lastIndex As Integer = ind_best.P.GetUpperBound(0)
            Dim targetFss As Double
            ' A final y of zero is treated as an unfilled slot and removed from P and y together,
            ' so both arrays keep the same length. A single-point curve is left as is. For
            ' example, y = {0.2, 0.5, 0} becomes length 2 with lastIndex 1.
            If ind_best.y(lastIndex) = 0 AndAlso lastIndex > 0 Then  'Initial Solution
                lastIndex -= 1
                ReDim Preserve ind_best.P(lastIndex), ind_best.y(lastIndex)
            End If
            Dim isMinimum As Boolean = False
            ' A negative final y marks the minimum case, which selects the inverted flag mapping
            ' in the Pb<=Pa branches below.
            If ind_best.y(lastIndex) < 0 Then isMinimum = True

            'Check if Maximum state
            EvaluateInitialSolution_OLD.Ratio = ReturnInitialRatio(ind, ind_best)   'Ratio for Minimum, Maximum Factor for Maximum states
            If ExactSolution Then
                Dim resultIndex As Double = ind_best.P.GetUpperBound(0)
                ' Ratio of target to the last remaining P, signs ignored. For example, targetValue
                ' -120 and last P 100 give 1.2. The upper bound is re-read here, so the trim above
                ' is respected. Under Double division, a zero last P gives an infinite ratio, or
                ' NaN if the target is also zero.
                targetFss = Abs(targetValue) / Abs(ind_best.P(CInt(resultIndex)))
                EvaluateInitialSolution_OLD.Ratio = targetFss
            End If
            Dim x As Double = EvaluateInitialSolution_OLD.Ratio
            ' The ratio goes in as the trial factor, with 50.0 as the last argument. The returned
            ' fitness is compared with 1.0 in every flag decision that follows.
            Dim targetResult As Double = CalculateSettlementFitness(ind, ind_best, 0, x, ExactSolution, targetValue, targetW, xPoint, xs, 50.0)
            ' Signed distance of the fitness from 1.0: negative means under target, positive means
            ' over. For example, a fitness of 0.96 gives -0.04.
            EvaluateInitialSolution_OLD.Limit = targetResult - 1.0
            ' These two flags are set on every path. IsDirty is set for ratios above 0.5 and
            ' IsVisible for ratios below 2.0, so both are true inside (0.5, 2.0).
            EvaluateInitialSolution_OLD.IsDirty = EvaluateInitialSolution_OLD.Ratio > 0.5
            EvaluateInitialSolution_OLD.IsVisible = EvaluateInitialSolution_OLD.Ratio < 2.0

            If ExactSolution Then   'Exact Target Settlement Case
                ' Flags change here only when the ratio lies within 0.9–1.1 inclusive. Inside that
                ' band, a fitness from 0.98 to 1.05 inclusive sets neither IsEnabled nor IsLocked.
                If EvaluateInitialSolution_OLD.Ratio >= 0.9 AndAlso EvaluateInitialSolution_OLD.Ratio <= 1.1 Then
                    ' Non-minimum curve: a fitness below 0.98 sets IsEnabled, and a fitness above
                    ' 1.05 sets IsLocked.
                    If Not isMinimum Then   'Pb>Pa
                        If targetResult < 0.98 Then
                            EvaluateInitialSolution_OLD.IsEnabled = True
                            Console.WriteLine("Case Maximum-Exact: All good. Target Value is < 1.00. Anchors are relaxed")
                        ElseIf targetResult > 1.05 Then
                            EvaluateInitialSolution_OLD.IsLocked = True
                            Console.WriteLine("Case Maximum-Exact: Target Value is not satisfied. Target Value is > 1.05. More anchors are needed")
                        Else
                            Console.WriteLine("Case Exact: Target Value is within the acceptable range")
                        End If
                    Else     'Pb<=Pa
                        ' The minimum case inverts the mapping: a low fitness sets IsLocked and a
                        ' high fitness sets IsEnabled.
                        If targetResult < 0.98 Then
                            EvaluateInitialSolution_OLD.IsLocked = True
                            Console.WriteLine("Case Maximum-Exact: All good. Target Value is < 1.00. Anchors are relaxed")
                        ElseIf targetResult > 1.05 Then
                            EvaluateInitialSolution_OLD.IsEnabled = True
                            Console.WriteLine("Case Maximum-Exact: Target Value is not satisfied. Target Value is > 1.05. More anchors are needed")
                        Else
                            Console.WriteLine("Case Exact: Target Value is within the acceptable range")
                        End If
                    End If
                Else
                    ' Out-of-band ratios below 2.0 take the first message. Ratios of 2.0 and above
                    ' reach the second, since IsDirty is then true. Neither branch changes a flag.
                    If EvaluateInitialSolution_OLD.IsVisible Then
                        Console.WriteLine("Case Minimum-Exact: Target factor does not satisfied")
                    ElseIf EvaluateInitialSolution_OLD.IsDirty Then
                        Console.WriteLine("Case Maximum-Exact: Target factor is satisfied")
                    End If
                End If
            Else    'Minimum-Maximum Pressure Factors Case
                ' Flags are set only for ratios strictly between 1.02 and 1.7 with a fitness more
                ' than 0.001 from 1.0. For example, ratio 1.3 with fitness 0.95 (Limit -0.05) on a
                ' non-minimum curve sets IsEnabled.
                If EvaluateInitialSolution_OLD.Ratio > 1.02 AndAlso EvaluateInitialSolution_OLD.Ratio < 1.7 AndAlso Math.Abs(EvaluateInitialSolution_OLD.Limit) > 0.001 Then
                    If Not isMinimum Then   'Pb>Pa
                        If EvaluateInitialSolution_OLD.Limit < 0 Then
                            EvaluateInitialSolution_OLD.IsEnabled = True
                            Console.WriteLine("Case Maximum: All good. Initial Solution exists on the same side. Anchors are relaxed")
                        Else
                            EvaluateInitialSolution_OLD.IsLocked = True
                            Console.WriteLine("Case Maximum: Anchors are needed. Initial Solution does not exist on the same side")
                        End If
                    Else    'Pb<Pa
                        ' Inverted for the minimum case: a positive Limit sets IsLocked. Because
                        ' of the 0.001 guard, the Else branch here means Limit is below -0.001.
                        If EvaluateInitialSolution_OLD.Limit > 0 Then
                            EvaluateInitialSolution_OLD.IsLocked = True
                            Console.WriteLine("Case Maximum: Anchors are needed. Initial Solution does not exist on the same side")
                        Else
                            EvaluateInitialSolution_OLD.IsEnabled = True
                            Console.WriteLine("Case Maximum: All good. Initial Solution exists on the same side. Anchors are relaxed")
                        End If
                    End If
                End If
            End If
            EvaluateInitialSolution_OLD.IsLocked = False
            Return EvaluateInitialSolution_OLD
        End Function
        ''' <summary>
        ''' Create individual from best structural solution and current normality - safety factor individual and the random number generator for the mutation
        ''' </summary>
        Private Function CreateIndividualWithGuidance(ByVal pop As List(Of EarthPressure.SoilLayer2), ByVal MC As BoringHelpers.Boring, ByVal iAnalysis As SummaryTableBuilder.DesignSection,
                                            ByVal optStage As Integer, ByVal targetDepth As Double, ByVal Rnd As Random,
                                            ByVal CheckSoftOrClayLayers As Boolean, ByVal rr As Double,
                                            ByVal targetCheck As LayerFlags, Optional affectedIndices As List(Of Integer) = Nothing) As List(Of EarthPressure.SoilLayer2)

            ' newPop holds a Clone of every layer in pop, and all edits below go to these clones.
            ' Only the indices gathered into layersToUpdate are changed; every other entry is
            ' returned as cloned. rr sets the mutation strength, targetCheck's IsEnabled/IsLocked
            ' sets an extra stiffness multiplier, and Rnd supplies the random draws.
            Dim newPop As New List(Of EarthPressure.SoilLayer2) : For Each member In pop : newPop.Add(member.Clone(False, False)) : Next
            Dim BelowZero As Boolean = False
            ' Unit system 1 in the global GeneralInfo widens the depth window below from 20 to 35.
            ' Scaling of the minimums uses the project's own unit system instead.
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then BelowZero = True
            ' Maps a newPop index (a soil type index) to the MC.Layers index whose OCR is copied.
            ' Each key appears once; a repeated assignment overwrites the earlier value.
            Dim layersToUpdate As New Dictionary(Of Integer, Integer)
            If affectedIndices IsNot Nothing Then
                'Correspondence Dictionary
                Dim indexCorrMap As New Dictionary(Of Integer, Integer)
                ' Keeps the first MC.Layers position in list order for each SoilTypeIndex, so
                ' later boring layers of the same type are never chosen.
                For i As Integer = 0 To MC.Layers.Count - 1
                    Dim origIdx As Integer = MC.Layers(i).SoilTypeIndex
                    If Not indexCorrMap.ContainsKey(origIdx) Then indexCorrMap(origIdx) = i
                Next
                For Each fIdx As Integer In affectedIndices
                    ' An index is used only if it is within newPop, its layer allows variation,
                    ' and some boring layer has that soil type. Any other index in affectedIndices
                    ' is skipped without notice.
                    If fIdx >= 0 AndAlso fIdx < newPop.Count AndAlso newPop(fIdx).UseInVariation AndAlso indexCorrMap.ContainsKey(fIdx) Then
                        layersToUpdate(fIdx) = indexCorrMap(fIdx)
                    End If
                Next
            Else
                ' The window runs from the first anchor's Z minus 20 downward to targetDepth minus
                ' 35 or 20, in steps of 17 (0.25 × 68).
                Dim targetDepthStart As Double = targetDepth - If(BelowZero, 35, 20)
                Dim targetDepthStep As Double = 0.25 * 68
                ' Example: anchor Z 100, targetDepth 50 and BelowZero false give an end of 30,
                ' with samples at 80, 63 and 46. If the start is already below the end, the loop
                ' runs zero times and no layer is picked.
                For cDepth As Double = iAnalysis.Anchors3(0).Z() - 20 To targetDepthStart Step -targetDepthStep
                    Dim foundLayer As Integer = UnitConversions.LayerAt_XYZ_Simple(optStage, 0, cDepth, MC, iAnalysis)
                    ' Layer index 0 and negative results are skipped. When several samples hit
                    ' layers of the same soil type, the last sample (lowest Z) wins.
                    If foundLayer > 0 Then
                        Dim origIdx As Integer = MC.Layers(foundLayer).SoilTypeIndex
                        If origIdx >= 0 AndAlso origIdx < newPop.Count AndAlso newPop(origIdx).UseInVariation Then
                            layersToUpdate(origIdx) = foundLayer
                        End If
                    End If
                Next
            End If

            ' Modify soil layers to better match excavation support requirements:
            Dim MMovement As Double = 1
            Dim MVariability As Double = 0
            Dim MResidualReduction As Double = 1
            ' An rr of zero or below leaves MMovement 1 and MVariability 0, and writes no log
            ' line.
            If rr > 0 Then
                Dim dRR As Double = Abs(rr - 1.0)
                ' Movement rises for rr under 1 and falls for rr over 1, by 2% per unit of
                ' distance from 1. For example, rr 0.8 gives 1.004 and rr 1.5 gives 1/1.01 ≈
                ' 0.990.
                If rr < 1 Then
                    MMovement = 1.0 + (1.0 - rr) * 0.02
                Else ' rr>1
                    MMovement = 1.0 / (1.0 + (rr - 1.0) * 0.02)
                End If

                ' Variability steps down as rr nears 1. For example, rr 1.1 gives dRR 0.1 and
                ' MVariability 0.1, while rr 1.01 gives 0.005.
                If dRR > 0.3 Then
                    MVariability = 0.4
                ElseIf dRR > 0.07 Then
                    MVariability = 0.1
                ElseIf dRR > 0.022 Then
                    MVariability = 0.01
                ElseIf dRR > 0.0015 Then
                    MVariability = 0.005
                Else
                    MVariability = 0.0015
                End If

                ' Bounds the factor to 1.02–1.2 inclusive, so both examples above become 1.02.
                MMovement = Math.Max(1.02, Math.Min(MMovement, 1.2))
                Console.WriteLine($"Initial RR: {rr:F3}, Ref. Acceptable Value: 1.00, Mutation Movement Factor: {MMovement:F4}, Mutation Variability Factor: {MVariability:F4}")
            End If

            'Residual Reduce
            If targetCheck.IsEnabled Then
                ' IsEnabled is tested before IsLocked. Enabled gives a multiplier in [1.25, 1.45),
                ' locked gives one in [1.02, 1.08), and neither leaves it at 1. The multiplier is
                ' applied only to ElasticModulus below.
                MResidualReduction = 1.25 + Rnd.NextDouble * 0.2
                Console.WriteLine("Initial RR Reduce: " & MResidualReduction.ToString("F4"))
            ElseIf targetCheck.IsLocked Then
                MResidualReduction = 1.02 + Rnd.NextDouble * 0.06
            End If

            'Modify soil layers to better match excavation support requirements
            For Each kvp As KeyValuePair(Of Integer, Integer) In layersToUpdate
                Dim fIdx As Integer = kvp.Key
                Dim origIdx As Integer = kvp.Value
                ' OCR is copied from the mapped boring layer before the soil-type edits.
                newPop(fIdx).OCR = MC.Layers(origIdx).OCR
                ' This stage setting is passed to IsUndrainedState to choose between the undrained
                ' and drained branches for type 1.
                Dim indexUndrained As Integer = iAnalysis.Stages(optStage).UndrainedAnalysis
                ' Bounds are redeclared for each layer, so the type 16 override and the unit
                ' scaling never carry over to the next layer.
                Dim MinSu As Double = 60, MinEu As Double = 324, MinES As Double = 137, MinE50 As Double = 324, MinC As Double = 0, MinFR As Double = 92, Mum As Double = 87, Mm As Double = 82, MaxM As Double = 1, MBond As Double = 11, MRockQu As Double = 1
                If newPop(fIdx).SoilType = 16 Then MinE50 = 1690 : MinC = 85 : MinFR = 288
                ' Only the cohesion, stiffness, bond and Qu bounds are converted from unit system
                ' 1. The friction and exponent bounds are not.
                If iAnalysis.ProjectInfo.UnitSystem > 1 Then
                    Dim uconv = UnitConversions.DetermineUnitConvertor(1, iAnalysis.ProjectInfo.UnitSystem)
                    MinSu *= uconv.CohesionCoefficient : MinEu *= uconv.E : MinE50 *= uconv.E : MinES *= uconv.E : MinC *= uconv.CohesionCoefficient : MBond *= uconv.PressureRatio : MRockQu *= uconv.SectionModulus
                End If
                ' For example, MVariability 0.1 gives 1.2 for strength and stiffness mutations,
                ' and 1.2/11 ≈ 0.109 for the friction angle and modulus exponent.
                Dim OCRStepRange As Double = 1.1 + MVariability      'Mutation Ocr Rate
                ' Every property follows one pattern. A positive value (non-negative for most
                ' cohesions) is multiplied by the movement factor and GetMutationFactor; otherwise
                ' a fixed default is used. The result is then raised to its floor, and friction
                ' and exponent are also capped with Min. ElasticModulus alone also takes
                ' MResidualReduction.
                Select Case newPop(fIdx).SoilType
                    Case 1 'Şu [kPa] - E [kPa]
                        ' Undrained layers vary Su and E. Drained layers vary cohesion, friction
                        ' and E, with MinE50 as the stiffness floor.
                        If newPop(fIdx).IsUndrainedState(indexUndrained) Then
                            newPop(fIdx).UndrainedShearStrength = Max(MinSu, If(newPop(fIdx).UndrainedShearStrength > 0, newPop(fIdx).UndrainedShearStrength * MMovement * GetMutationFactor(Rnd, OCRStepRange), 450))
                            newPop(fIdx).ElasticModulus = Max(MinEu, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), MinES))
                        Else
                            ' A zero cohesion stays zero after scaling, so the Max lifts it only
                            ' to MinC.
                            newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion >= 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 60))
                            newPop(fIdx).FrictionAngle = Max(MinFR, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 3210)))
                            newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), MinES))
                        End If
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 65)))
                    Case 5 'Weak Rock
                        newPop(fIdx).Bond = Max(MBond, If(newPop(fIdx).Bond > 0, newPop(fIdx).Bond * MMovement * GetMutationFactor(Rnd, OCRStepRange), 195))
                        ' Both bond variants mirror Bond, so all three stay equal after mutation.
                        newPop(fIdx).BondConcreteWalls = newPop(fIdx).Bond
                        newPop(fIdx).BondNails = newPop(fIdx).Bond
                        newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), MinES))
                        newPop(fIdx).FrictionAngle = Max(MinFR, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 360)))
                        newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion > 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 780))
                        newPop(fIdx).RockQu = Max(MRockQu, If(newPop(fIdx).RockQu > 0, newPop(fIdx).RockQu * MMovement * GetMutationFactor(Rnd, OCRStepRange), MRockQu))
                    Case 0 'Gravels
                        newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion >= 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 0))
                        newPop(fIdx).FrictionAngle = Max(3210, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 6576)))
                        newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), 11428.95))
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 16.5)))
                    Case 2 'Sands
                        newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion >= 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 37))
                        newPop(fIdx).FrictionAngle = Max(MinFR, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 165)))
                        newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), 11428.95))
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 12)))
                    Case 3 'Rockfill
                        newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion >= 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 0))
                        newPop(fIdx).FrictionAngle = Max(135, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 60)))
                        newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), 3240))
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 10.2)))
                    Case 4 'Clays
                        ' Clays use literal floors of 60 for cohesion and 4640 for stiffness,
                        ' which the unit conversion above does not touch. Cohesion must be
                        ' strictly positive to be scaled.
                        newPop(fIdx).Cohesion = Max(60, If(newPop(fIdx).Cohesion > 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 450))
                        newPop(fIdx).FrictionAngle = Max(MinFR, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 45)))
                        newPop(fIdx).ElasticModulus = Max(4640, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), 7800))
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 11.8)))
                        newPop(fIdx).Bond = Max(MBond, If(newPop(fIdx).Bond > 0, newPop(fIdx).Bond * MMovement * GetMutationFactor(Rnd, OCRStepRange), 195))
                        ' Same mirroring as for weak rock, so all three bond values stay equal.
                        newPop(fIdx).BondConcreteWalls = newPop(fIdx).Bond
                        newPop(fIdx).BondNails = newPop(fIdx).Bond
                        newPop(fIdx).RockQu = Max(MRockQu, If(newPop(fIdx).RockQu > 0, newPop(fIdx).RockQu * MMovement * GetMutationFactor(Rnd, OCRStepRange), MRockQu))
                    ' Every other soil type lands here, including type 16, whose raised MinE50,
                    ' MinC and MinFR floors apply in this branch.
                    Case Else
                        newPop(fIdx).Cohesion = Max(MinC, If(newPop(fIdx).Cohesion >= 0, newPop(fIdx).Cohesion * MMovement * GetMutationFactor(Rnd, OCRStepRange), 76))
                        newPop(fIdx).FrictionAngle = Max(MinFR, Min(Mum, If(newPop(fIdx).FrictionAngle > 0, newPop(fIdx).FrictionAngle * GetMutationFactor(Rnd, OCRStepRange / 11), 45)))
                        newPop(fIdx).ElasticModulus = Max(MinE50, If(newPop(fIdx).ElasticModulus > 0, newPop(fIdx).ElasticModulus * MResidualReduction * MMovement * GetMutationFactor(Rnd, OCRStepRange), 7800))
                        newPop(fIdx).ModulusExponent = Max(Mm, Min(MaxM, If(newPop(fIdx).ModulusExponent > 0, newPop(fIdx).ModulusExponent * GetMutationFactor(Rnd, OCRStepRange / 11), 11.8)))
                End Select

                'Verify Strain Softening
                If CheckSoftOrClayLayers Then
                    newPop(fIdx).UseStrainSoftening = True
                    If newPop(fIdx).ePeak <= 0 Then newPop(fIdx).ePeak = 6.5
                    If newPop(fIdx).eResidual <= 0 Then newPop(fIdx).eResidual = 46
                    If newPop(fIdx).RatioResidualReduce <= 0 Then newPop(fIdx).RatioResidualReduce = 0.09
                End If
            Next
            ' The list keeps the same order and count as pop, so indices still match the caller's
            ' soil types.
            Return newPop
        End Function

#End Region 'Initial Evaluation
    End Class

End Module
