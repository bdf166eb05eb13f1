Imports System.Math

Partial Module SettlementFitting
    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Returns the population standard deviation: the mean of the squared deviations, then the
        ''' square root, dividing by the count rather than by count minus one. For {2, 4} the mean
        ''' is 3, both squared deviations are 1, their average is 1, so the result is 1. Arrays of
        ''' length zero or one return 0 before Average runs, so Average is never called on an empty
        ''' array.
        ''' </summary>
        Private Function CalculateStdDev(ByVal values() As Double) As Double
            If values.Length <= 1 Then Return 0.0
            Dim mean As Double = values.Average()
            Return Math.Sqrt(values.Select(Function(v) (v - mean) * (v - mean)).Average())
        End Function

        ''' <summary>
        ''' Priority-Based Tournament Selection
        ''' Selects individuals based on diversity priority rather than pure fitness
        ''' </summary>
        Private Function PriorityTournamentSelection(ByVal PopulationFrits() As Double,
                             ByVal DiverseIndices As List(Of Integer),
                             ByVal TournamentSize As Integer,
                             ByVal rnd As Random,
                             Optional ByVal GenerationNumbers() As Double = Nothing,
                             Optional ByVal FitnessThreshold As Double = 0.02) As Integer
            ' Create tournament
            Dim Tournament As New List(Of Integer)

            ' Fill tournament with diversity-prioritized members
            For t2 = 1 To TournamentSize
                ' With probability, choose from diverse individuals
                If DiverseIndices.Count > 0 AndAlso rnd.NextDouble() < BinaryResources.GetDouble(2) Then
                    ' Choose from diverse pool
                    Dim DiverseIndex As Integer = rnd.Next(0, DiverseIndices.Count)
                    ' Picks from the diverse pool use a random position in DiverseIndices, so an
                    ' index listed twice there is twice as likely to be drawn. Both sources draw
                    ' with replacement, so one individual can fill several tournament slots.
                    ' TournamentSize must be at least 1, or Tournament stays empty and reading
                    ' Tournament(0) below throws.
                    Tournament.Add(DiverseIndices(DiverseIndex))
                Else
                    ' Choose randomly from entire population
                    Tournament.Add(rnd.Next(0, PopulationFrits.Length))
                End If
            Next

            ' Select the best from tournament with diversity consideration
            Dim bestIndex As Integer = Tournament(0)
            ' Lower fitness values count as better throughout this selection, as in
            ' TournamentSelection and GetEliteIndices. The first slot starts as champion, and each
            ' later slot is compared against the current champion, not against the first slot.
            Dim bestFitness As Double = PopulationFrits(bestIndex)

            ' Within FitnessThreshold of the champion, fitness alone never changes the winner: a
            ' challenger wins only with a strictly higher GenerationNumbers score, and when
            ' GenerationNumbers is Nothing the champion stays. Outside the threshold, a strictly
            ' lower fitness wins. Example with threshold 0.02 and champion 0.50: a challenger at
            ' 0.51 is a near tie decided by diversity, one at 0.40 replaces it outright, and one
            ' at 0.60 is ignored.
            For t2 = 1 To Tournament.Count - 1
                Dim currentIndex As Integer = Tournament(t2)
                Dim CurrentFitness As Double = PopulationFrits(currentIndex)

                ' If current individual is within threshold of best fitness
                If Abs(CurrentFitness - bestFitness) <= FitnessThreshold Then
                    ' Prefer more diverse individuals
                    If GenerationNumbers IsNot Nothing Then
                        ' Indices past the end of GenerationNumbers fall back to the same fixed
                        ' score GetDouble(3), so a short array never throws here. Two indices that
                        ' are both past the end tie, and the champion is kept.
                        Dim CurrentDiversity As Double = If(currentIndex < GenerationNumbers.Length,
                              GenerationNumbers(currentIndex), BinaryResources.GetDouble(3))
                        Dim BestDiveristy As Double = If(bestIndex < GenerationNumbers.Length,
                              GenerationNumbers(bestIndex), BinaryResources.GetDouble(3))

                        ' The comparison is strict, so equal diversity scores keep the current
                        ' champion. Because bestFitness moves with each winner, the threshold
                        ' window can shift across later slots.
                        If CurrentDiversity > BestDiveristy Then
                            bestIndex = currentIndex
                            bestFitness = CurrentFitness
                        End If
                    End If
                ElseIf CurrentFitness < bestFitness Then
                    ' Clear winner based on fitness
                    bestIndex = currentIndex
                    bestFitness = CurrentFitness
                End If
            Next

            ' Returns a population index, not a fitness value.
            Return bestIndex
        End Function


        ''' <summary>
        ''' Builds one candidate soil profile. TestSoil is filled from Layer.Clone results, and only
        ''' its entries are changed and returned. A layer is mutated only when a boring layer maps
        ''' to it in the elevation scan below; every other entry comes back as cloned. p sets the
        ''' mutation strength: the default of -1 leaves the multiplier at 1 and the extra spread at
        ''' 0.
        ''' </summary>
        Private Function CreateIndividual(ByVal soilLayers As List(Of EarthPressure.SoilLayer2),
                                          ByVal Borings As BoringHelpers.Boring, ByVal designSection As SummaryTableBuilder.DesignSection,
                                          ByVal BoringNumber As Integer,
                                          ByVal LayerElevation As Double, ByVal rnd As Random, ByVal IsDly As Boolean, Optional p As Double = -1) As List(Of EarthPressure.SoilLayer2)

            Dim TestSoil As New List(Of EarthPressure.SoilLayer2)
            For Each Layer In soilLayers
                TestSoil.Add(Layer.Clone(False, False))
            Next

            Dim CalculationUnitsIsEnglish As Boolean = False

            ' UnitSystem 1 selects the English-units offset for the lower search limit; every
            ' other value selects the other constant.
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then CalculationUnitsIsEnglish = True

            Dim FindLayerElevation As Double = LayerElevation - If(CalculationUnitsIsEnglish, BinaryResources.GetDouble(85), BinaryResources.GetDouble(43))

            Dim VariationFindInterval As Double = BinaryResources.GetDouble(17)
            Dim LayerMatches As New Dictionary(Of Integer, Integer)
            ' Samples elevations from just below the first anchor's Z down to FindLayerElevation,
            ' stepping by VariationFindInterval. With a negative step the loop runs only while
            ' SearchElevation is at or above the end, so if the start already lies below the end,
            ' nothing is sampled and no layer is mutated. A later sample overwrites an earlier one
            ' for the same soil index, so the deepest sampled boring layer mapped to each soil
            ' type wins.
            For SearchElevation As Double = designSection.Anchors3(0).Z - BinaryResources.GetDouble(241) To FindLayerElevation Step -VariationFindInterval
                Dim IndependentLayerNo As Integer = UnitConversions.LayerAt_XYZ_Simple(BoringNumber, 0.0, SearchElevation, Borings, designSection)

                ' Boring layer numbers of zero or less are skipped. The soil index must also lie
                ' within TestSoil and be flagged UseInVariation before it is recorded.
                If IndependentLayerNo > 0 Then
                    Dim JsonLayerNo As Integer = Borings.Layers(IndependentLayerNo).SoilTypeIndex
                    If JsonLayerNo >= 0 AndAlso JsonLayerNo < TestSoil.Count AndAlso TestSoil(JsonLayerNo).UseInVariation Then
                        LayerMatches(JsonLayerNo) = IndependentLayerNo
                    End If
                End If
            Next

            ' Mutation rates
            Dim mutationFactor_MUL As Double = 1.0
            Dim mutationFactor_TOP As Double = 0.0

            ' A p at or below zero skips this block. A small p sets the multiplier to 1/p, capped
            ' by GetDouble(51), so a smaller p gives a larger multiplier. A large p uses p itself,
            ' floored at GetDouble(2). In between, the multiplier stays 1 and only the additive
            ' spread changes.
            If p > 0.0 Then
                If p < BinaryResources.GetDouble(17) Then
                    mutationFactor_MUL = Min(BinaryResources.GetDouble(51), 1.0 / p)
                    mutationFactor_TOP = BinaryResources.GetDouble(22)
                ElseIf p > BinaryResources.GetDouble(11) Then
                    mutationFactor_MUL = Max(BinaryResources.GetDouble(2), p)
                    mutationFactor_TOP = BinaryResources.GetDouble(22)
                Else
                    mutationFactor_TOP = BinaryResources.GetDouble(16)
                End If
                ' A final clamp puts the multiplier between GetDouble(111) and GetDouble(83). It
                ' applies after whichever branch ran, including the middle one.
                mutationFactor_MUL = Max(BinaryResources.GetDouble(111), Min(mutationFactor_MUL, BinaryResources.GetDouble(83)))
            End If

            ' Declared outside the loop and reassigned for each layer, always to the same value,
            ' since it depends only on mutationFactor_TOP.
            Dim mutationFactor_ADD As Double
            For Each Match In LayerMatches
                Dim MainLayerNo As Integer = Match.Key
                Dim IndLayerNo As Integer = Match.Value

                Dim Layer As EarthPressure.SoilLayer2 = TestSoil(MainLayerNo)

                ' OCR is copied from the matched boring layer and not mutated, so every candidate
                ' keeps the boring's value.
                Layer.OCR = Borings.Layers(IndLayerNo).OCR
                ' The undrained stage index is read from the stage at position BoringNumber, and
                ' the same index is passed to IsUndrainedState below.
                Dim StageIndex_OfUndrainedAnalysis As Integer = designSection.Stages(BoringNumber).UndrainedAnalysis

                ' Bounds and defaults
                Dim MinSu As Double = BinaryResources.GetDouble(60), MinE As Double = BinaryResources.GetDouble(86), DefaultE As Double = BinaryResources.GetDouble(137)
                Dim MinE_Granular As Double = BinaryResources.GetDouble(476), MinCohesion As Double = 0.0, MaxCohesion As Double = BinaryResources.GetDouble(92)
                Dim MaxFR As Double = BinaryResources.GetDouble(307), descriptiveratio As Double = BinaryResources.GetDouble(82), MinM As Double = BinaryResources.GetDouble(155)
                Dim MinBound As Double = BinaryResources.GetDouble(11), DefaultK As Double = 1.0

                ' The soil type equal to GetInt(16) gets its own granular modulus floor and
                ' cohesion range. The Else branch only sets MinBound to the value it already had.
                If Layer.SoilType = BinaryResources.GetInt(16) Then
                    MinE_Granular = BinaryResources.GetDouble(1690)
                    MinCohesion = BinaryResources.GetDouble(85)
                    MaxCohesion = BinaryResources.GetDouble(288)
                Else
                    MinBound = BinaryResources.GetDouble(11)
                End If

                Dim uofConverter As UnitConversions.UnitConversion
                Dim USysa As Integer
                ' For UnitSystem above 1, the floors and defaults are converted from system 1 with
                ' the matching converter factors. MaxCohesion, MaxFR, descriptiveratio and MinM
                ' are not converted and keep their stored values in every unit system.
                If designSection.ProjectInfo.UnitSystem > 1 Then
                    USysa = 1
                    uofConverter = UnitConversions.DetermineUnitConvertor(USysa, designSection.ProjectInfo.UnitSystem)
                    MinSu *= uofConverter.CohesionCoefficient
                    MinE *= uofConverter.E
                    MinE_Granular *= uofConverter.E
                    DefaultE *= uofConverter.E
                    MinCohesion *= uofConverter.CohesionCoefficient
                    MinBound *= uofConverter.PressureRatio
                    DefaultK *= uofConverter.SectionModulus
                End If

                mutationFactor_ADD = BinaryResources.GetDouble(286) + mutationFactor_TOP

                ' Every property follows one pattern. A positive current value (some cohesion
                ' lines also accept zero) is multiplied by mutationFactor_MUL and by a random
                ' factor from GetMutationFactor with spread mutationFactor_ADD. A non-positive
                ' value is replaced by a fixed default. The result is then floored by Max and, for
                ' angles and exponents, also capped by Min. Friction angle and modulus exponent
                ' use the smaller spread mutationFactor_ADD / GetDouble(11) and skip the
                ' multiplier, so p scales strengths and moduli but not those two.
                Select Case Layer.SoilType
                    Case 1
                        ' Type 1 chooses its strength parameters by drainage. In an undrained
                        ' stage only Su and E change; otherwise cohesion, friction angle and E
                        ' change. The exponent and bond are mutated in both cases.
                        If Layer.IsUndrainedState(StageIndex_OfUndrainedAnalysis) Then
                            Layer.UndrainedShearStrength = Max(MinSu, If(Layer.UndrainedShearStrength > 0.0, Layer.UndrainedShearStrength * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(87)))
                            Layer.ElasticModulus = Max(MinE, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), DefaultE))
                        Else
                            ' Because the test is >= 0, a zero cohesion stays zero after
                            ' multiplication and then rises only to MinCohesion, so a layer
                            ' without cohesion gets no default here.
                            Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion >= 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(60)))
                            Layer.FrictionAngle = Max(MaxCohesion, Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(367))))
                            Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), DefaultE))
                        End If
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(17))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        ' Copying Bond into BondConcreteWalls and BondNails keeps all three bond
                        ' values equal on every mutated layer.
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond

                    ' Type 5 skips the modulus exponent. Unlike most cohesion lines it treats zero
                    ' cohesion as missing and replaces it with the GetDouble(88) default. It also
                    ' mutates RockQu, with DefaultK as both the floor and the default.
                    Case 5
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond
                        Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), DefaultE))
                        Layer.FrictionAngle = Max(MaxCohesion, Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(316))))
                        Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion > 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(88)))
                        Layer.RockQu = Max(DefaultK, If(Layer.RockQu > 0.0, Layer.RockQu * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), DefaultK))

                    ' Type 0 uses the fixed lower friction bound GetDouble(367) instead of
                    ' MaxCohesion. Its modulus default is DefaultE scaled by GetDouble(83).
                    Case 0
                        Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion >= 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), 0.0))
                        Layer.FrictionAngle = Max(BinaryResources.GetDouble(367), Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(880))))
                        Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(83) * DefaultE))
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(22))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond

                    Case 2
                        Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion >= 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(43)))
                        Layer.FrictionAngle = Max(MaxCohesion, Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(195))))
                        Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(1673)))
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(17))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond

                    ' Type 3 floors the friction angle at GetDouble(195) and uses its own modulus
                    ' and exponent defaults.
                    Case 3
                        Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion >= 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), 0.0))
                        Layer.FrictionAngle = Max(BinaryResources.GetDouble(195), Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(115))))
                        Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(942)))
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(103))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond

                    ' Type 4 floors cohesion and modulus with fixed constants rather than MinSu
                    ' and MinE, so these floors do not follow the unit conversion above. Like type
                    ' 5, it also mutates RockQu.
                    Case 4
                        Layer.Cohesion = Max(BinaryResources.GetDouble(60), If(Layer.Cohesion > 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(87)))
                        Layer.FrictionAngle = Max(MaxCohesion, Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(135))))
                        Layer.ElasticModulus = Max(BinaryResources.GetDouble(86), If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(1691)))
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(23))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond
                        Layer.RockQu = Max(DefaultK, If(Layer.RockQu > 0.0, Layer.RockQu * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), DefaultK))

                    ' Any soil type not listed above takes the general parameter set with its own
                    ' defaults.
                    Case Else
                        Layer.Cohesion = Max(MinCohesion, If(Layer.Cohesion >= 0.0, Layer.Cohesion * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(43)))
                        Layer.FrictionAngle = Max(MaxCohesion, Min(MaxFR, If(Layer.FrictionAngle > 0.0, Layer.FrictionAngle * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(135))))
                        Layer.ElasticModulus = Max(MinE_Granular, If(Layer.ElasticModulus > 0.0, Layer.ElasticModulus * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(949)))
                        Layer.ModulusExponent = Max(descriptiveratio, Min(MinM, If(Layer.ModulusExponent > 0.0, Layer.ModulusExponent * GetMutationFactor(rnd, mutationFactor_ADD / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(22))))
                        Layer.Bond = Max(MinBound, If(Layer.Bond > 0.0, Layer.Bond * mutationFactor_MUL * GetMutationFactor(rnd, mutationFactor_ADD), BinaryResources.GetDouble(195)))
                        Layer.BondConcreteWalls = Layer.Bond
                        Layer.BondNails = Layer.Bond
                End Select


                ' Handle strain softening once
                If IsDly Then
                    ' When IsDly is set, strain softening is switched on for each matched layer.
                    ' Only a non-positive peak strain, residual strain or reduction ratio gets a
                    ' default; positive values already on the layer are kept.
                    Layer.UseStrainSoftening = True
                    If Layer.ePeak <= 0.0 Then Layer.ePeak = BinaryResources.GetDouble(11)
                    If Layer.eResidual <= 0.0 Then Layer.eResidual = BinaryResources.GetDouble(85)
                    If Layer.RatioResidualReduce <= 0.0 Then Layer.RatioResidualReduce = BinaryResources.GetDouble(111)

                End If
            Next

            ' Layers that are not in LayerMatches come back as cloned, without mutation.
            Return TestSoil
        End Function


        ''' <summary>
        ''' Scores one candidate soil profile. It runs the support-capacity and settlement analyses
        ''' with TestSoil, then compares the computed load–settlement curve at PileIndex with the
        ''' measured pyCurve through CalculateSettlementFitness. The selection functions treat lower
        ''' results as better. PultStrength and PassedPile are passed by reference and handed on; a
        ''' failed analysis sets PultStrength and returns a fixed fitness instead.
        ''' </summary>
        Private Function EvaluateFitness(ByRef PileGroup As CountryLookup.ProjectModel, ByVal TestSoil As List(Of EarthPressure.SoilLayer2),
                ByVal pyCurve As MOD_HelicalPileResults.PYresponse, ByVal helicalPile As MOD_Helical.Helical_Pile, ByVal designSection As SummaryTableBuilder.DesignSection,
                 ByVal analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByVal pileResults As MOD_HelicalPileResults.HelicalPileResults,
                      ByVal PileIndex As Integer, ByVal stage_LatExp As Boolean, ByRef analyzer As PileAnalysisModule4.PileAnalyzer,
                                                   ByRef PultStrength As Double, ByRef PassedPile As Boolean,
                                                   Optional ByVal AllWorstResids As List(Of GraphDrawing2.DataPoint) = Nothing,
                                                   Optional ByVal AllWorst_p_multipliers As List(Of Double) = Nothing)


            ' The analyzer receives TestSoil1, a new list of Layer.Clone results, rather than the
            ' caller's TestSoil list.
            Dim TestSoil1 As New List(Of EarthPressure.SoilLayer2)
            For Each Layer In TestSoil
                TestSoil1.Add(Layer.Clone(False, False))
            Next

            ' Bor starts empty and is filled from the selected boring by CopyTo further down.
            Dim Bor As New BoringHelpers.Boring(False, False)
            Dim nStages As Integer = designSection.GetNumberOfStages
            Dim OuterStagesList As New List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

            ' The SPT estimation settings of stage 0 are copied into designSection.Options before
            ' any analysis, so they apply to every stage run below.
            If designSection.Stages(0).GeneralInfo.SoilFrictionFromSPT > 0 Then designSection.Options.SptCount = designSection.Stages(0).GeneralInfo.SoilFrictionFromSPT
            If designSection.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT Then designSection.Options.IsActive = True
            If designSection.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT Then designSection.Options.IsActive = True
            If designSection.Stages(0).GeneralInfo.Soil_EstimateOCR_FromSPT Then designSection.Options.IsCohesive = True

            ' SettlementImposedYmax is the minimum settlement limit enforced for passed piles. For
            ' UnitSystem above 1 it uses a different constant multiplied by ProjectInfo.Scale.
            Dim SettlementImposedYmax As Double = BinaryResources.GetDouble(60)
            If designSection.ProjectInfo.UnitSystem > 1 Then SettlementImposedYmax = BinaryResources.GetDouble(286) * designSection.ProjectInfo.Scale

            ' For each Stage
            For j As Integer = 0 To nStages
                Dim stageAnalysisSettings As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(designSection.ProjectInfo)
                designSection.Stages(j).GeneralInfo.CopyTo(stageAnalysisSettings)
                stageAnalysisSettings.PerformTorqueAnalysis = False
                stageAnalysisSettings.TorqueFactorProfile = 0
                stageAnalysisSettings.PerformDepthAnalysis = False
                If PassedPile Then stageAnalysisSettings.Settlement_Ymax = System.Math.Max(stageAnalysisSettings.Settlement_Ymax, SettlementImposedYmax)
                OuterStagesList.Add(stageAnalysisSettings)
            Next

            ' analysisSettings overwrites the entry at position PileIndex, so PileIndex must lie
            ' between 0 and nStages.
            analysisSettings.CopyTo(OuterStagesList(PileIndex))

            ' With at least two measured points, the absolute value of the last measured y becomes
            ' the settlement limit at PileIndex. CalibratedYMAX keeps the sign, which later
            ' chooses the trimming direction. With fewer points, CalibratedYMAX stays 0 and the
            ' stage's own limit is used.
            Dim LastLoadIndex As Integer = pyCurve.y.Count - 1

            Dim CalibratedYMAX As Double = 0.0
            If LastLoadIndex >= 1 Then
                OuterStagesList(PileIndex).Settlement_Ymax = Math.Abs(pyCurve.y(LastLoadIndex))
                CalibratedYMAX = pyCurve.y(LastLoadIndex)
                ' For passed piles the limit is raised to at least SettlementImposedYmax, after
                ' the measured value has replaced the stage value.
                If PassedPile Then OuterStagesList(PileIndex).Settlement_Ymax = System.Math.Max(OuterStagesList(PileIndex).Settlement_Ymax, SettlementImposedYmax)
            End If
            Dim Borings As BoringHelpers.Boring = PileGroup.Borings(designSection.BoringIndex)
            Borings.CopyTo(Bor, False, False)

            ' ZSecond stays -1 for non-helical piles. For helical piles it is the upper bound of
            ' the plate array, plus one with an external pipe. It sizes the result arrays in
            ' Redim_ResultsNstages.
            Dim ZSecond As Integer = -1
            If helicalPile.IsHelical Then
                ZSecond = PileGroup.ExtraSettings(helicalPile.Index).MyPlates.GetUpperBound(0)

                If PileGroup.ExtraSettings(helicalPile.Index).HasExternalPipe Then ZSecond += 1

            End If


            ' Run the analysis again
            Try
                ' Results are initialised, loads are computed for all stages, result arrays are
                ' resized, axial forces are set, then capacities and settlement are calculated. An
                ' exception in any of these steps ends the evaluation through the Catch block.
                analyzer.InitializeResultsetc(helicalPile, pileResults, designSection)

                designSection.Anchors3(0).MyLoads.CalculateAllLoadsAllStages(designSection, -1)

                pileResults.Redim_ResultsNstages(nStages, True, ZSecond)

                ' Fx takes whichever of the primary and secondary axial loads has the larger
                ' magnitude; a tie goes to the primary load.
                If Math.Abs(designSection.Anchors3(0).MyLoads.AxialPrimary(PileIndex)) >= Math.Abs(designSection.Anchors3(0).MyLoads.AxialSecondary(PileIndex)) Then
                    pileResults.Fx(PileIndex) = designSection.Anchors3(0).MyLoads.AxialPrimary(PileIndex)
                    pileResults.FxTension(PileIndex) = designSection.Anchors3(0).MyLoads.AxialSecondary(PileIndex)
                Else
                    pileResults.Fx(PileIndex) = designSection.Anchors3(0).MyLoads.AxialSecondary(PileIndex)
                    pileResults.FxTension(PileIndex) = designSection.Anchors3(0).MyLoads.AxialSecondary(PileIndex)
                End If

                analyzer.CalculateSupportCapacities(designSection, helicalPile, TestSoil1,
                                               pileResults.MyXML, pileResults, Bor, nStages, OuterStagesList, False, Nothing, Nothing,
                                               PileGroup,
                                               stage_LatExp,
                                               False)

                analyzer.PerformSettlementAnalysis(TestSoil1, helicalPile, designSection, OuterStagesList, pileResults, stage_LatExp, PileGroup)
            Catch ex As Exception
                ' On failure the message is only written to the console. PultStrength is set to
                ' GetDouble(3), and the fixed value GetDouble(202) is returned as this candidate's
                ' fitness.
                Console.WriteLine("z. Șubă. " & ex.Message)
                PultStrength = BinaryResources.GetDouble(3)
                Return BinaryResources.GetDouble(202)
            End Try

            ' The last P entry of the computed curve is taken as the geotechnical ultimate.
            ' PultGEO stores its magnitude, while the signed value is passed to the fitness
            ' calculation.
            Dim LastLayerNum As Integer = pileResults.PYresponse(PileIndex).P.GetUpperBound(0)

            Dim PultGeoStrength As Double = pileResults.PYresponse(PileIndex).P(LastLayerNum)
            Dim SettlementImposedYF As Double = BinaryResources.GetDouble(286)

            pileResults.PultGEO(PileIndex) = Math.Abs(PultGeoStrength)


            ' Trimming runs only for passed piles. A negative CalibratedYMAX selects tension
            ' trimming, using its magnitude. Zero or positive selects the normal trim, including
            ' the 0 left when fewer than two points were measured.
            If PassedPile Then
                Dim ForceNormalTrimming As Boolean = False
                If CalibratedYMAX < 0.0 Then ForceNormalTrimming = True

                If Not ForceNormalTrimming Then
                    ' Apply the normal (downward) trimming.
                    PileAnalysisModule4.PileAnalyzer.SettlementPYtrim(pileResults.PYresponse(PileIndex), designSection.ProjectInfo, CalibratedYMAX)
                Else
                    ' Apply the upward trimming required for uplift/negative settlement.
                    PileAnalysisModule4.PileAnalyzer.SettlementPYtrimTension(pileResults.PYresponse(PileIndex), designSection.ProjectInfo, -CalibratedYMAX)
                End If
            End If

            ' As with the settlement limit, the imposed value for the fitness switches to a
            ' different constant scaled by ProjectInfo.Scale when UnitSystem is above 1.
            If designSection.ProjectInfo.UnitSystem > 1 Then SettlementImposedYF = BinaryResources.GetDouble(1688) * designSection.ProjectInfo.Scale
            ' The computed curve passed here is the one trimmed above when the pile passed; it is
            ' compared against the measured pyCurve.
            Return CalculateSettlementFitness(pileResults.PYresponse(PileIndex), pyCurve, PileIndex, PultStrength, PassedPile, PultGeoStrength, SettlementImposedYF, AllWorstResids, AllWorst_p_multipliers, BinaryResources.GetDouble(134))
        End Function


        ''' <summary>
        ''' Compares two curves by the load ratio FirstPY.P / SecondPY.P and returns a bounded
        ''' ratio. RatioUltSimple receives the ratio of the two last loads. With corrw set, that
        ''' last-load ratio is blended with a depth-weighted average of point-by-point ratios;
        ''' otherwise the last-load ratio is used alone.
        ''' </summary>
        Public Shared Function CalculateSettlementFitnessRatio(FirstPY As MOD_HelicalPileResults.PYresponse, SecondPY As MOD_HelicalPileResults.PYresponse,
                                                               oPile As Integer, ByRef RatioUltSimple As Double,
                                            Optional ResidualWeight As Double = 0.95,
                                            Optional ByVal corrw As Boolean = True) As Double
            Dim fitnessRatio As Double
            Try

                ' Local input variables for modification
                Dim FirstPY_P() As Double = FirstPY.P
                Dim FirstPY_Y() As Double = FirstPY.y
                Dim SecondPY_P() As Double = SecondPY.P
                Dim SecondPY_Y() As Double = SecondPY.y

                ' Point-by-point ratios use only the shared length. If either curve has no points,
                ' the result is 0 and RatioUltSimple is set to GetDouble(3).
                Dim Common_L As Integer = Math.Min(SecondPY_P.Length, FirstPY_P.Length)

                If Common_L = 0 Then
                    RatioUltSimple = BinaryResources.GetDouble(3) ' No data to compare
                    Return 0.0
                End If

                Dim SummeWeights As Double = 0.0
                Dim SummePndyOF As Double = 0.0
                For k = 0 To Common_L - 1
                    ' Points where SecondPY_P is zero or negative are skipped, so they add to
                    ' neither sum and never cause a division by zero.
                    If SecondPY_P(k) > 0.0 Then
                        Dim DepthPonyratio As Double = FirstPY_P(k) / SecondPY_P(k)
                        Dim Weight_k As Double = 1.0
                        ' VB's / operator is floating-point division even for integers, so k /
                        ' Common_L is a fraction from 0 up to just below 1; with Common_L = 10, k
                        ' = 3 gives 0.3. Points in the upper and lower bands get different
                        ' weights, and points between them keep a weight of 1.
                        Dim DepthNormq As Double = k / Common_L

                        If DepthNormq < BinaryResources.GetDouble(82) Then
                            Weight_k *= BinaryResources.GetDouble(17) ' weight for the upper part of the depth
                        ElseIf DepthNormq > BinaryResources.GetDouble(155) Then
                            Weight_k *= BinaryResources.GetDouble(11)
                        End If

                        SummePndyOF += Weight_k * DepthPonyratio
                        SummeWeights += Weight_k
                    End If
                Next

                Dim ratio_L_AvgP As Double = 1.0


                ' If every point was skipped, SummeWeights stays 0 and the average ratio keeps its
                ' default of 1.
                If SummeWeights > 0.0 Then ratio_L_AvgP = SummePndyOF / SummeWeights

                Dim ratio_L_SimplePondy As Double = 1.0
                ' The last-load ratio uses each curve's own last element, not the element at
                ' Common_L - 1, so curves of different lengths still compare their final loads. A
                ' non-positive final SecondPY load leaves this ratio at 1.
                If SecondPY_P.Length > 0 AndAlso FirstPY_P.Length > 0 Then
                    Dim fsecond As Double = SecondPY_P(SecondPY_P.Length - 1)
                    Dim First As Double = FirstPY_P(FirstPY_P.Length - 1)
                    If fsecond > 0.0 Then
                        ratio_L_SimplePondy = First / fsecond
                    End If
                End If

                RatioUltSimple = ratio_L_SimplePondy


                Dim ratio_L As Double
                If corrw Then
                    ' A linear blend: with ResidualWeight 0.95, a last-load ratio of 1.2 and an
                    ' average ratio of 1.0, the result is 0.95 × 1.2 + 0.05 × 1.0 = 1.19.
                    ratio_L = ResidualWeight * ratio_L_SimplePondy + (1.0 - ResidualWeight) * ratio_L_AvgP
                Else
                    ratio_L = ratio_L_SimplePondy
                End If

                ' Ensure fitnessRatio is bounded properly to prevent NaN or Infinity
                fitnessRatio = ratio_L
                ' A non-positive ratio returns 0. Otherwise the ratio is capped at GetDouble(85)
                ' and then floored at GetDouble(16), checked in that order.
                If fitnessRatio <= 0.0 Then
                    Return 0.0
                End If
                If fitnessRatio > BinaryResources.GetDouble(85) Then
                    Return BinaryResources.GetDouble(85)
                End If
                If fitnessRatio < BinaryResources.GetDouble(16) Then
                    Return BinaryResources.GetDouble(16)

                End If

            Catch ex As Exception
                ' Any exception returns 0 and sets RatioUltSimple to GetDouble(3), the same
                ' outcome as empty input.
                Console.WriteLine("Error calculating settlement fitness: " & ex.Message)
                RatioUltSimple = BinaryResources.GetDouble(3)
                Return 0.0
            End Try
            Return fitnessRatio
        End Function

        ''' <summary>
        ''' Gives the same bounded result as CalculateSettlementFitnessRatio with corrw False, using
        ''' only the two last loads. The difference is a non-positive final SecondPY load: here it
        ''' returns 0 and sets RatioUltSimple to GetDouble(3), instead of using a ratio of 1.
        ''' </summary>
        Public Shared Function CalculateSettlementFitnessRatioSimple(FirstPY As MOD_HelicalPileResults.PYresponse, SecondPY As MOD_HelicalPileResults.PYresponse,
                                                               oPile As Integer,
                                                                  ByRef RatioUltSimple As Double) As Double
            Try
                ' Local input variables for modification
                Dim FirstPY_P() As Double = FirstPY.P
                Dim SecondPY_P() As Double = SecondPY.P
                If FirstPY_P.Length = 0 OrElse SecondPY_P.Length = 0 Then
                    RatioUltSimple = BinaryResources.GetDouble(3)
                    Return 0.0
                End If

                Dim fsecond As Double = SecondPY_P(SecondPY_P.Length - 1)
                Dim First As Double = FirstPY_P(FirstPY_P.Length - 1)
                If fsecond <= 0.0 Then
                    RatioUltSimple = BinaryResources.GetDouble(3)
                    Return 0.0
                End If
                Dim ratio_L_SimplePondy As Double = First / fsecond

                RatioUltSimple = ratio_L_SimplePondy

                ' Ensure fitnessRatio is bounded properly to prevent NaN or Infinity
                Dim fitnessRatio As Double = ratio_L_SimplePondy
                If fitnessRatio <= 0.0 Then
                    Return 0.0
                End If
                If fitnessRatio > BinaryResources.GetDouble(85) Then
                    Return BinaryResources.GetDouble(85)
                End If
                If fitnessRatio < BinaryResources.GetDouble(16) Then
                    Return BinaryResources.GetDouble(16)

                End If
                Return fitnessRatio
            Catch ex As Exception
                Console.WriteLine("Error calculating settlement fitness simple: " & ex.Message)
                RatioUltSimple = BinaryResources.GetDouble(3)
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Draws TournamentSize members with replacement from the whole population and returns the
        ''' index with the lowest fitness. A TournamentSize of 1 or less returns one random index.
        ''' Ties keep the earlier draw because the comparison is strict. On an empty array,
        ''' rnd.Next(0, 0) returns 0, and reading index 0 then throws.
        ''' </summary>
        Private Function TournamentSelection(ByVal PopulationFrits() As Double, ByVal TournamentSize As Integer, ByVal rnd As Random) As Integer
            ' Standard tournament selection - pick best from random sample
            Dim bestIndex As Integer = rnd.Next(0, PopulationFrits.Length)
            Dim bestFitness As Double = PopulationFrits(bestIndex)

            For t2 = 1 To TournamentSize - 1
                Dim currentIndex As Integer = rnd.Next(0, PopulationFrits.Length)

                If PopulationFrits(currentIndex) < bestFitness Then
                    bestIndex = currentIndex
                    bestFitness = PopulationFrits(currentIndex)
                End If
            Next

            Return bestIndex
        End Function

        ''' <summary>
        ''' Returns the indices of the EliteCount lowest fitness values, best first. List.Sort is
        ''' not stable, so equal fitness values can come back in any order. Take returns every index
        ''' when EliteCount exceeds the population size, and none when it is zero or negative.
        ''' </summary>
        Private Function GetEliteIndices(ByVal PopulationFrits() As Double, ByVal EliteCount As Integer) As List(Of Integer)
            ' Create array of indices
            Dim IndexList As New List(Of Integer)
            For i = 0 To PopulationFrits.Length - 1
                IndexList.Add(i)
            Next

            ' Sort by fitness (ascending - lower is better)
            IndexList.Sort(Function(x, y) PopulationFrits(x).CompareTo(PopulationFrits(y)))

            ' Take the best EliteCount individuals
            Return IndexList.Take(EliteCount).ToList()
        End Function


    End Class

End Module
