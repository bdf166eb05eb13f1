Partial Module SettlementFitting
    Partial Public Class SettlementFitness
        ''' <summary>
        ''' Builds a child layer list by walking the indices that both parents share, so parent2
        ''' must hold every index the loop reaches in parent1. At each index one parent's layer is
        ''' chosen whole by a coin toss at threshold GetDouble(17) and cloned. If that layer takes
        ''' part in variation, each fitted parameter of its soil type is then redrawn on its own
        ''' from either parent at the same index. A child layer can therefore mix parameters from
        ''' both parents, while its type and flags come from the layer chosen first.
        ''' </summary>
        Private Function Crossover(parent1 As List(Of EarthPressure.SoilLayer2), parent2 As List(Of EarthPressure.SoilLayer2), r As Random) As List(Of EarthPressure.SoilLayer2)
            Dim child As New List(Of EarthPressure.SoilLayer2)

            For L = GetInt(1) To parent1.Count - GetInt(0)
                ' The layer picked here fixes the soil type, the drained flag and the
                ' strain-softening flag for this child entry. Any field not redrawn below keeps
                ' this parent's value through the clone.
                Dim p = If(r.NextDouble() < GetDouble(17), parent1(L), parent2(L))
                ' The child list holds the result of Clone, not p itself. Mutate later writes into
                ' the child's entries.
                Dim c = p.Clone(GetInt(1), GetInt(1))
                ' Layers with UseInVariation off are added exactly as cloned, so they pass through
                ' unchanged.
                If p.UseInVariation Then
                    ' Each case redraws the same parameters that Mutate varies for that soil type,
                    ' each with its own GetDouble(17) toss. Type 1 splits on the stored
                    ' IsUndrained flag. Undrained layers take undrained strength and modulus,
                    ' drained ones take cohesion, friction and modulus, and both take
                    ' ModulusExponent.
                    Select Case p.SoilType
                        Case 1
                            If p.IsUndrained Then
                                If r.NextDouble() < GetDouble(17) Then c.UndrainedShearStrength = parent1(L).UndrainedShearStrength Else c.UndrainedShearStrength = parent2(L).UndrainedShearStrength
                                If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            Else
                                If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                                If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                                If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            End If
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                        ' Type 5 redraws Bond together with modulus, cohesion and friction, and
                        ' has no ModulusExponent draw. RockQu, which Mutate changes for this type,
                        ' is not redrawn here, so it stays as it came from p through the clone.
                        Case 5
                            If r.NextDouble() < GetDouble(17) Then c.Bond = parent1(L).Bond Else c.Bond = parent2(L).Bond
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                        ' Types 0, 2, 3, 4 and any other type all redraw the same four fields:
                        ' cohesion, friction angle, modulus and modulus exponent.
                        Case 0
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                        Case 2
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                        Case 3
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                        Case 4
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                        Case Else
                            If r.NextDouble() < GetDouble(17) Then c.Cohesion = parent1(L).Cohesion Else c.Cohesion = parent2(L).Cohesion
                            If r.NextDouble() < GetDouble(17) Then c.FrictionAngle = parent1(L).FrictionAngle Else c.FrictionAngle = parent2(L).FrictionAngle
                            If r.NextDouble() < GetDouble(17) Then c.ElasticModulus = parent1(L).ElasticModulus Else c.ElasticModulus = parent2(L).ElasticModulus
                            If r.NextDouble() < GetDouble(17) Then c.ModulusExponent = parent1(L).ModulusExponent Else c.ModulusExponent = parent2(L).ModulusExponent
                    End Select
                    ' The flag is read from the clone, which carries p's setting. The three
                    ' strain-softening values are redrawn only for layers that use it.
                    If c.UseStrainSoftening Then
                        If r.NextDouble() < GetDouble(17) Then c.ePeak = parent1(L).ePeak Else c.ePeak = parent2(L).ePeak
                        If r.NextDouble() < GetDouble(17) Then c.eResidual = parent1(L).eResidual Else c.eResidual = parent2(L).eResidual
                        If r.NextDouble() < GetDouble(17) Then c.RatioResidualReduce = parent1(L).RatioResidualReduce Else c.RatioResidualReduce = parent2(L).RatioResidualReduce
                    End If
                End If
                ' The child entries keep the parents' index order, so index L in the child still
                ' matches soil-type index L used by Mutate.
                child.Add(c)
            Next
            Return child
        End Function
        ''' <summary>
        ''' Changes, in place, the soil parameters in c for the soil types selected either by
        ''' extraDraw or by sampling the boring down past curDepth. Each parameter changes only when
        ''' its own draw falls below mutationRate. Strengths, moduli and bond are scaled by a random
        ''' factor and floored, while friction angles take bounded additive steps. The progress
        ''' argument picks the direction of those friction steps.
        ''' </summary>
        Private Sub Mutate(c As List(Of EarthPressure.SoilLayer2), m As BoringHelpers.Boring, r As SummaryTableBuilder.DesignSection, indexStage As Integer, curDepth As Double, rnd As Random, mutationRate As Double, mutationChanceinLayers As Double, Optional progress As Double = -1.0, Optional progChange As Double = 0.01, Optional extraDraw As List(Of Integer) = Nothing)
            ' Both flags start from GetInt(1) and are reassigned only in the progress branches
            ' below. When tempMean holds, friction angles step down. When only tempPower holds,
            ' they step up. Otherwise they move by a centred random offset.
            Dim tempMean As Boolean = GetInt(1)
            Dim tempPower As Boolean = GetInt(1)
            Dim mutationPower As Double = GetDouble(9)
            ' progChange sets a band around GetDouble(9). Progress above the band clears tempMean,
            ' and progress below it clears tempPower. Inside the band, or when progress is not
            ' above GetDouble(8), both flags keep their starting values.
            If progress > GetDouble(8) Then
                If progress > GetDouble(9) + progChange Then
                    tempMean = GetInt(0)
                    mutationPower = Math.Max(GetDouble(17), GetDouble(9) / progress)
                ElseIf progress < GetDouble(9) - progChange Then
                    tempPower = GetInt(0)
                    mutationPower = Math.Min(GetDouble(11), progress)
                End If
            End If

            ' Keyed by soil-type index, so each soil is mutated at most once per call, even when
            ' several depths or repeated extraDraw entries reach it. When depths reach the same
            ' soil again, the later layer number overwrites the stored value.
            Dim Soils As New Dictionary(Of Integer, Integer)
            If extraDraw IsNot Nothing Then
                For Each li In extraDraw
                    ' Out-of-range indices and soils excluded from variation are skipped, which
                    ' guarantees that c(li) is valid in the loop below.
                    If li < GetInt(1) OrElse li >= c.Count OrElse Not c(li).UseInVariation Then Continue For
                    Soils(li) = li
                Next
            Else
                ' The sampled depth runs past curDepth by an extra amount chosen by whether the
                ' general unit system equals GetInt(0).
                Dim DepthOpenCut As Double = curDepth + If(CountryLookup.GeneralInfo().UnitSystem = GetInt(0), GetDouble(85), GetDouble(43))
                ' A For loop with a Double step evaluates its bounds once. Layers thinner than the
                ' GetDouble(17) step can fall between samples and are never selected.
                For d1 As Double = GetDouble(8) To DepthOpenCut Step GetDouble(17)
                    ' Looks up the boring layer at each sampled depth. Layer numbers at or below
                    ' GetInt(1) are skipped before the boring's layer table is indexed.
                    Dim lNo = UnitConversions.LayerAt_XYZ_Simple(GetInt(1), GetDouble(8), d1, m, Nothing)
                    If lNo <= GetInt(1) Then Continue For
                    ' The boring layer's SoilTypeIndex is the index into c, tying geometry in the
                    ' boring to the parameter set being fitted.
                    Dim li = m.Layers(lNo).SoilTypeIndex
                    If li < GetInt(1) OrElse li >= c.Count OrElse Not c(li).UseInVariation Then Continue For
                    Soils(li) = lNo
                Next
            End If

            For Each li In Soils
                Dim soilIndex = li.Key
                Dim layerNo = li.Value
                Dim sarga = c(soilIndex)
                ' The stage's undrained setting is passed to IsUndrainedState. This decides the
                ' type-1 branch here, whereas Crossover used the layer's stored IsUndrained flag.
                Dim st = r.Stages(indexStage).UndrainedAnalysis

                ' These are the lower limits each mutated value is clamped to. saec floors the
                ' undrained modulus and saeci the drained modulus, safi and safa bound friction
                ' angles, sam and sam_Max bound ModulusExponent, sab floors Bond and sarm floors
                ' RockQu.
                Dim samc = GetDouble(60)
                Dim saec = GetDouble(98)
                Dim saeci = GetDouble(98)
                Dim sac = GetDouble(8)
                Dim safi = GetDouble(92)
                Dim safa = GetDouble(307)
                Dim sam = GetDouble(82)
                Dim sam_Max = GetDouble(9)
                Dim sab = GetDouble(60)
                Dim sarm = GetDouble(9)
                ' For soil type GetInt(16), the drained modulus floor, the cohesion floor and the
                ' lower friction bound are replaced by other constants.
                If sarga.SoilType = GetInt(16) Then
                    saeci = GetDouble(476)
                    sac = GetDouble(88)
                    safi = GetDouble(97)
                End If

                ' Only the five limits multiplied here are converted from unit system GetInt(0) to
                ' the project's system. sac, the friction bounds and the exponent bounds are used
                ' as set above.
                If r.ProjectInfo.UnitSystem > GetInt(0) Then
                    Dim uniT = GetInt(0)
                    Dim Factor = UnitConversions.DetermineUnitConvertor(uniT, r.ProjectInfo.UnitSystem)
                    samc *= Factor.CohesionCoefficient
                    saeci *= Factor.SectionModulus
                    saec *= Factor.SectionModulus
                    sab *= Factor.PressureRatio
                    sarm *= Factor.SectionModulus
                End If

                ' ff wraps GetMutationChange, which ignores its flag and returns GetMutationFactor
                ' at the given power. Each ff.Invoke below is therefore a random multiplicative
                ' factor.
                Dim ff = New MutationScaler(Of Random, Double, Boolean, Double)(AddressOf GetMutationChange)

                Select Case sarga.SoilType
                    Case 1
                        If sarga.IsUndrainedState(st) Then
                            ' Every parameter has its own mutationRate draw, so any subset may
                            ' change in one call. Scaled values are floored by Math.Max but have
                            ' no upper limit.
                            If rnd.NextDouble < mutationRate Then sarga.UndrainedShearStrength = Math.Max(samc, sarga.UndrainedShearStrength * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                            If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saec, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        Else
                            If rnd.NextDouble < mutationRate Then
                                ' Cohesion equal to GetDouble(8) is not scaled. With probability
                                ' GetDouble(16), and only while tempPower holds, it is seeded at
                                ' sac times GetDouble(85); otherwise it is set back to
                                ' GetDouble(8).
                                If sarga.Cohesion = GetDouble(8) Then
                                    sarga.Cohesion = If(rnd.NextDouble() < GetDouble(16) AndAlso tempPower, sac * GetDouble(85), GetDouble(8))
                                Else
                                    ' Nonzero cohesion is scaled using sam, the exponent floor, as
                                    ' the mutation power, which gives cohesion a different spread
                                    ' from the moduli's GetDouble(286).
                                    sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, sam, GetInt(0)))
                                End If
                            End If
                            If rnd.NextDouble < mutationRate Then
                                If tempMean Then
                                    ' Whichever direction is chosen, the new angle is clamped
                                    ' between safi and safa. For example, a downward step that
                                    ' would fall below safi lands exactly on safi.
                                    sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                                ElseIf tempPower Then
                                    sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                                Else
                                    sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                                End If
                            End If
                            If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        End If
                        ' The exponent factor uses power GetDouble(16) and is clamped on both
                        ' sides, to sam and sam_Max.
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                    Case 5
                        ' Type 5 scales Bond, modulus, cohesion and RockQu, and its friction steps
                        ' use GetDouble(11) and GetDouble(15) instead of the GetDouble(43) and
                        ' GetDouble(92) steps used by the other types.
                        If rnd.NextDouble < mutationRate Then sarga.Bond = Math.Max(sab, sarga.Bond * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle - GetDouble(11) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + GetDouble(11) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(15)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.RockQu = Math.Max(sarm, sarga.RockQu * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                    Case 0
                        If rnd.NextDouble < mutationRate Then
                            ' Type 0 seeds cohesion from sac times GetDouble(60), not the
                            ' GetDouble(85) multiplier used for type 1.
                            If sarga.Cohesion = GetDouble(8) Then
                                sarga.Cohesion = If(rnd.NextDouble() < GetDouble(16) AndAlso tempPower, sac * GetDouble(60), GetDouble(8))
                            Else
                                sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, sam, GetInt(0)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                ' Type 0 clamps friction from below at GetDouble(367) rather than
                                ' safi, so the soil-type override of safi does not reach it.
                                sarga.FrictionAngle = Math.Max(GetDouble(367), Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(GetDouble(367), Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(GetDouble(367), Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                    Case 2
                        ' Type 2 has no special handling for cohesion at GetDouble(8); it is
                        ' always scaled and floored at sac.
                        If rnd.NextDouble < mutationRate Then sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                    Case 3
                        If rnd.NextDouble < mutationRate Then
                            If sarga.Cohesion = GetDouble(8) Then
                                sarga.Cohesion = If(rnd.NextDouble() < GetDouble(16) AndAlso tempPower, sac * GetDouble(60), GetDouble(8))
                            Else
                                sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, sam, GetInt(0)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                ' Type 3 uses its own lower friction bound, GetDouble(195), in
                                ' place of safi.
                                sarga.FrictionAngle = Math.Max(GetDouble(195), Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(GetDouble(195), Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(GetDouble(195), Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                    Case 4
                        ' Type 4 floors cohesion at GetDouble(60) and modulus at GetDouble(86).
                        ' These constants are not unit-converted, unlike saeci and sac.
                        If rnd.NextDouble < mutationRate Then sarga.Cohesion = Math.Max(GetDouble(60), sarga.Cohesion * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(GetDouble(86), sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                        If rnd.NextDouble < mutationRate Then sarga.RockQu = Math.Max(sarm, sarga.RockQu * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                    Case Else
                        If rnd.NextDouble < mutationRate Then
                            If sarga.Cohesion = GetDouble(8) Then
                                sarga.Cohesion = If(rnd.NextDouble() < GetDouble(16) AndAlso tempPower, sac * GetDouble(60), GetDouble(8))
                            Else
                                sarga.Cohesion = Math.Max(sac, sarga.Cohesion * ff.Invoke(rnd, sam, GetInt(0)))
                            End If
                        End If

                        If rnd.NextDouble < mutationRate Then
                            If tempMean Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle - GetDouble(43) * rnd.NextDouble))
                            ElseIf tempPower Then
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + GetDouble(43) * rnd.NextDouble))
                            Else
                                sarga.FrictionAngle = Math.Max(safi, Math.Min(safa, sarga.FrictionAngle + (rnd.NextDouble - GetDouble(17)) * GetDouble(92)))
                            End If
                        End If
                        If rnd.NextDouble < mutationRate Then sarga.ElasticModulus = Math.Max(saeci, sarga.ElasticModulus * ff.Invoke(rnd, GetDouble(286), GetInt(0)))
                        If rnd.NextDouble < mutationRate Then sarga.ModulusExponent = Math.Max(sam, Math.Min(sam_Max, sarga.ModulusExponent * GetMutationFactor(rnd, GetDouble(16))))
                End Select

                ' ePeak is mutated before eResidual, so eResidual's floor uses the updated peak
                ' plus GetDouble(9). That floor is applied only when eResidual's own draw passes.
                ' RatioResidualReduce is held between GetDouble(16) and GetDouble(247).
                If sarga.UseStrainSoftening Then
                    If rnd.NextDouble < mutationRate Then sarga.ePeak = Math.Max(GetDouble(17), sarga.ePeak * GetMutationFactor(rnd, GetDouble(16)))
                    If rnd.NextDouble < mutationRate Then sarga.eResidual = Math.Max(sarga.ePeak + GetDouble(9), sarga.eResidual * GetMutationFactor(rnd, GetDouble(16)))
                    If rnd.NextDouble < mutationRate Then sarga.RatioResidualReduce = Math.Max(GetDouble(16), Math.Min(GetDouble(247), sarga.RatioResidualReduce * GetMutationFactor(rnd, GetDouble(16))))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Maps a uniform draw u linearly to GetDouble(9) + (GetDouble(11)*u −
        ''' GetDouble(9))*mutationpower. The factor is uniformly distributed, and a larger
        ''' mutationpower widens its spread around GetDouble(9).
        ''' </summary>
        Private Function GetMutationFactor(rnd As Random, mutationpower As Double) As Double
            Return GetDouble(9) + (GetDouble(11) * rnd.NextDouble - GetDouble(9)) * mutationpower
        End Function
        ' The scaling that Mutate draws a parameter's change from: the mutation factor at that power
        ' (the twin fitter's adaptive factor: the variance flag does not change the draw).
        Private Delegate Function MutationScaler(Of TRandom, TPower, TFlag, TResult)(rnd As TRandom, mutationpower As TPower, reduceVariance As TFlag) As TResult
        ''' <summary>
        ''' reduceVariance is accepted to fit the MutationScaler signature but does not affect the
        ''' result.
        ''' </summary>
        Private Function GetMutationChange(rnd As Random, mutationpower As Double, reduceVariance As Boolean) As Double
            Return GetMutationFactor(rnd, mutationpower)
        End Function
        ''' <summary>
        ''' Generates a random number with a Gaussian distribution.
        ''' </summary>
        ''' <param name="rnd">The random number generator to use.</param>
        ''' <param name="mean">The mean of the Gaussian distribution.</param>
        ''' <param name="standardDeviation">The standard deviation of the Gaussian distribution.</param>
        ''' <returns>A random number with a Gaussian distribution.</returns>
        Private Function RandomGaussian(rnd As Random, mean As Double, standardDeviation As Double) As Double
            ' Generate two random numbers, U1 and U2.
            Dim U1 As Double = GetDouble(9) - rnd.NextDouble()
            Dim U2 As Double = GetDouble(9) - rnd.NextDouble()

            ' Use the Box-Muller transform to generate a random number with a standard normal distribution.
            Dim randStdNormal As Double = Math.Sqrt(GetDouble(192) * Math.Log(U1)) * Math.Sin(GetDouble(397) * U2)

            ' Transform the random number to have the desired mean and standard deviation.
            Return mean + standardDeviation * randStdNormal
        End Function
        ''' <summary>
        ''' Finds the displacement nearest the target, then lets InterpolateValue shift that index
        ''' onto the segment that brackets the target before interpolating the load.
        ''' </summary>
        Private Shared Function FindLoadAtDisplacement(ByVal x() As Double, ByVal y() As Double, ByVal targetDisplacement As Double) As Double
            ' Find the index of the nearest displacement to the target displacement
            Dim index As Integer = FindNearestIndex(x, targetDisplacement)

            ' Interpolate the load based on the nearest displacements
            Return InterpolateValue(x, y, targetDisplacement, index)
        End Function
        ''' <summary>
        ''' Compares the computed load-displacement curve with the observed one at a single shared
        ''' displacement and returns the computed load divided by the observed load. The comparison
        ''' point stays inside the observed range: the computed peak displacement if it is within
        ''' the observed final displacement, otherwise the observed final displacement. For example,
        ''' a computed load of 120 against an observed load of 100 returns 1.2, printed as 1.20.
        ''' </summary>
        Private Shared Function ReturnInitialRatio(ByRef WorkCurve As MOD_HelicalPileResults.PYresponse, ObservedCurve As MOD_HelicalPileResults.PYresponse) As Double
            Dim OutP = GetDouble(3)
            ' The last observed point is located through P's upper bound and that index is also
            ' used for y, so the two observed arrays must have the same length.
            Dim ObsFinalLoad = ObservedCurve.P(ObservedCurve.P.GetUpperBound(GetInt(1)))
            Dim ObsFinalDisp = ObservedCurve.y(ObservedCurve.P.GetUpperBound(GetInt(1)))
            Dim ObsMax = Array_FindMax(WorkCurve.y)
            Dim ObsMaxLoad = Array_FindMax(WorkCurve.P)
            ' When the final observed displacement is below GetDouble(8), the minimum computed
            ' displacement is used instead of the maximum, so curves running in the negative
            ' direction are compared at their far end.
            If ObservedCurve.y(ObservedCurve.P.GetUpperBound(GetInt(1))) < GetDouble(8) Then
                ObsMax = Array_FindMin(WorkCurve.y)
            End If
            If Math.Abs(ObsMax) <= Math.Abs(ObsFinalDisp) Then
                'Find Observed Load at Instance
                Dim LoadIndex = FindNearestIndex(ObservedCurve.y, ObsMax)
                Dim GeneObsLoad = InterpolateValue(ObservedCurve.y, ObservedCurve.P, ObsMax, LoadIndex)

                Dim GeneObsMaxLoad = FindLoadAtDisplacement(WorkCurve.y, WorkCurve.P, ObsMax)

                ' When either load is not above GetDouble(8), the ratio is not formed and the
                ' fallback GetDouble(3) is returned, which avoids dividing by a non-positive
                ' observed load.
                If GeneObsMaxLoad > GetDouble(8) And GeneObsLoad > GetDouble(8) Then
                    OutP = GeneObsMaxLoad / GeneObsLoad
                Else
                    OutP = GetDouble(3)
                End If
            Else
                Dim GeneObsMaxLoadIndex = FindNearestIndex(WorkCurve.y, ObsFinalDisp)
                Dim GeneObsMaxLoad = InterpolateValue(WorkCurve.y, WorkCurve.P, ObsFinalDisp, GeneObsMaxLoadIndex)

                Dim ObsMaxLoadIndex = FindNearestIndex(ObservedCurve.y, ObsFinalDisp)
                Dim ObsLoad = InterpolateValue(ObservedCurve.y, ObservedCurve.P, ObsFinalDisp, ObsMaxLoadIndex)

                If GeneObsMaxLoad > GetDouble(8) And ObsLoad > GetDouble(8) Then
                    OutP = GeneObsMaxLoad / ObsLoad
                Else
                    OutP = GetDouble(3)
                End If
            End If
            ' Each call writes the ratio to the console, formatted with two decimals.
            Console.WriteLine("Initial Factor: " & OutP.ToString("0.00"))
            Return OutP
        End Function

        ''' <summary>
        ''' Returns the fallback GetDouble(3) for a section that has not been calculated. Otherwise
        ''' it compares the observed curve with the computed response at pointID of anchor
        ''' GetInt(1). pointID must be a valid index into that response list.
        ''' </summary>
        Public Shared Function ReturnInitialRatio(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ObservedCurve As MOD_HelicalPileResults.PYresponse, ByRef pointID As Integer) As Double
            Dim retVal As Double
            If Not designSection.IsCalculated Then
                retVal = GetDouble(3)
            Else
                retVal = ReturnInitialRatio(designSection.Anchors3(GetInt(1)).MyRes.PYresponse(pointID), ObservedCurve)
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' A linear scan over every point. Because the comparison is strict, ties keep the earliest
        ''' index. An empty array, or points all farther than GetDouble(202) from the target, leave
        ''' the starting index GetInt(1).
        ''' </summary>
        Private Shared Function FindNearestIndex(ByVal x() As Double, ByVal targetX As Double) As Integer
            ' Initialize variables to keep track of the nearest point and its distance
            Dim nearestDistance As Double = GetDouble(202)
            Dim nearestIndex As Integer = GetInt(1)

            ' Loop through the points to find the nearest point and its distance
            For i As Integer = GetInt(1) To x.Length - GetInt(0)
                Dim distance As Double = Math.Abs(x(i) - targetX)
                If distance < nearestDistance Then
                    nearestDistance = distance
                    nearestIndex = i
                End If
            Next

            ' Return the index of the nearest point
            Return nearestIndex
        End Function

        ''' <summary>
        ''' Turns the nearest index into the left end of a segment and interpolates linearly on it.
        ''' At the first or last index the segment is forced inward. Elsewhere, the first and last x
        ''' values show whether x rises or falls, and the index steps back when the target lies on
        ''' the earlier side of the nearest point.
        ''' </summary>
        Private Shared Function InterpolateValue(ByVal x() As Double, ByVal y() As Double, ByVal targetX As Double, ByVal indexLeft As Integer) As Double
            If indexLeft = 0 Then
                indexLeft = GetInt(1)
            ElseIf indexLeft = x.Length - GetInt(0) Then
                indexLeft = x.Length - GetInt(3)
                ' At the last point, a target equal to the last x returns the last y directly,
                ' without forming a segment.
                If targetX = x(x.Length - GetInt(0)) Then
                    InterpolateValue = y(y.Length - GetInt(0))
                    Exit Function
                End If
            Else
                Dim testTrend = x(x.GetUpperBound(0)) > x(GetInt(1))
                If testTrend Then
                    If targetX < x(indexLeft) Then
                        indexLeft -= GetInt(0)
                    End If
                Else
                    If targetX > x(indexLeft) Then
                        indexLeft -= GetInt(0)
                    End If
                End If
            End If

            ' indexRight is the other end of the segment, so indexLeft must leave room for it
            ' within the array.
            Dim indexRight = indexLeft + GetInt(0)

            ' Perform linear interpolation
            If x(indexRight) - x(indexLeft) = GetDouble(8) Then
                InterpolateValue = y(indexLeft)
            Else
                ' For example, x values 2 and 4 with y values 10 and 20 give slope 5, so a target
                ' of 3 returns 10 + 5*1 = 15. Targets outside the segment are extrapolated along
                ' the same line.
                Dim slope As Double = (y(indexRight) - y(indexLeft)) / (x(indexRight) - x(indexLeft))
                InterpolateValue = y(indexLeft) + slope * (targetX - x(indexLeft))
            End If

        End Function

    End Class
End Module
