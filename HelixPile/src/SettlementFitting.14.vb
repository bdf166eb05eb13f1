Partial Module SettlementFitting

    Partial Public Class SettlementFitness

        ''' <summary>
        ''' Ground-Only material mutation (soil DOFs only, no structure).
        ''' - FR, c (friction/cohesion): Always mutated in Ground-Only (no penalty for increase)
        ''' - Su (undrained strength): Always mutated in Ground-Only (no penalty for increase)
        ''' - Bond (shaft resistance): Always mutated in Ground-Only (no penalty for increase)
        ''' </summary>
        Private Sub MutateStrengthOnly(ByVal soilLayers As List(Of EarthPressure.SoilLayer2), ByVal boringData As BoringHelpers.Boring, ByVal FEMmodel As SummaryTableBuilder.DesignSection, ByVal targetLayerID As Integer, ByVal rng As Random, ByVal mutationRate As Double, isGroundOnly As Boolean, Optional ByVal layersWithConstraint As List(Of Integer) = Nothing, Optional ByVal epsilon As Double = 0.1)

            '  Mutate the strength parameters (FR, c) for Sand/Clay/Glacial Till/Marl/Chalk and Su and Boundary(Bond) based on the specified layerID.
            ' Adaptive scale factors based on epsilon (finer mutation as epsilon decreases)
            Dim minScaleFactor As Double, maxScaleFactor As Double
            Dim minFactor_FRc As Double, maxFactor_FRc As Double
            ' The bands are tested from the top down, so the first threshold that epsilon exceeds
            ' picks the pair. An epsilon at or below the last threshold falls through to the Else
            ' band. Several resource values act as a threshold here and as a factor in another
            ' band, so changing one resource index moves both.
            If epsilon > BinaryResources.GetDouble(17) Then
                minScaleFactor = BinaryResources.GetDouble(5)
                maxScaleFactor = BinaryResources.GetDouble(17)
                ' The scale pair (minScaleFactor, maxScaleFactor) multiplies the current value of
                ' Su, c and Bond, so those changes are proportional. The FR pair is added to the
                ' friction angle as an absolute offset.
                minFactor_FRc = BinaryResources.GetDouble(43)
                maxFactor_FRc = BinaryResources.GetDouble(92)
            ElseIf epsilon > BinaryResources.GetDouble(5) Then
                minScaleFactor = BinaryResources.GetDouble(82)
                maxScaleFactor = BinaryResources.GetDouble(22)
                minFactor_FRc = BinaryResources.GetDouble(11)
                maxFactor_FRc = BinaryResources.GetDouble(60)
            ElseIf epsilon > BinaryResources.GetDouble(286) Then
                minScaleFactor = BinaryResources.GetDouble(16)
                maxScaleFactor = BinaryResources.GetDouble(1)
                minFactor_FRc = BinaryResources.GetDouble(83)
                maxFactor_FRc = BinaryResources.GetDouble(315)
            ElseIf epsilon > BinaryResources.GetDouble(828) Then
                minScaleFactor = BinaryResources.GetDouble(69)
                maxScaleFactor = BinaryResources.GetDouble(286)
                minFactor_FRc = BinaryResources.GetDouble(9)
                maxFactor_FRc = BinaryResources.GetDouble(43)
            Else
                minScaleFactor = BinaryResources.GetDouble(134)
                maxScaleFactor = BinaryResources.GetDouble(16)
                minFactor_FRc = BinaryResources.GetDouble(17)
                maxFactor_FRc = BinaryResources.GetDouble(83)
            End If

            ' Get ground level for sand detection
            Dim groundLevel As Double = FEMmodel.Anchors3(0).Z
            ' Lfree plus Lfix is taken as the full anchor length, so sandThreshold is that length
            ' below the first anchor's Z. For example, Z = 100, Lfree = 10 and Lfix = 8 give 82.
            Dim soilTopLayer As Double = FEMmodel.Anchors3(0).Lfree + FEMmodel.Anchors3(0).Lfix
            Dim sandThreshold As Double = groundLevel - soilTopLayer

            ' *** Unit-system check: imperial uses feet, metric uses meters ***
            Dim useImperialGeo As Boolean = (FEMmodel.ProjectInfo.UnitSystem = 1)

            Console.WriteLine(String.Format("Soil Only Material Variation for RNode Displacements Convergence. Epsilon: {0}, Mutation Range :[{1:0}%, {2:0}%]", If(isGroundOnly, TextDecoder.Decode("", 58218), TextDecoder.Decode("", 59034)), epsilon, minScaleFactor * BinaryResources.GetDouble(88), maxScaleFactor * BinaryResources.GetDouble(88)))
            ' Holds the soil-record indices changed in this call. It stops a record that appears
            ' twice in layersToMutate from being changed twice, and its size is the count reported
            ' at the end.
            Dim mutatedSolutions As New HashSet(Of Integer)
            ' Holds SoilTypeIndex values, which index soilLayers, not positions in
            ' boringData.Layers.
            Dim layersToMutate As New List(Of Integer)

            '0. Use provided layer list or determine layers based on proximity to target layer
            If layersWithConstraint IsNot Nothing Then
                ' A supplied list is taken as given, without the duplicate filtering applied to
                ' discovered layers. A repeated index gets a second roll only if the first pass
                ' changed nothing, because mutatedSolutions is filled only on success.
                layersToMutate.AddRange(layersWithConstraint)
            Else
                ' Alternative 1: Using XYZ coordinates directly
                Dim layerAboveID As Integer = UnitConversions.LayerAt_XYZ_Simple(targetLayerID, 0.0, groundLevel - BinaryResources.GetDouble(241), boringData, FEMmodel)
                ' LayerAt_XYZ_Simple returns a position in boringData.Layers, and a negative
                ' result adds nothing. The first probe is a fixed resource distance below
                ' groundLevel; the second is at sandThreshold.
                If layerAboveID >= 0 Then layersToMutate.Add(boringData.Layers(layerAboveID).SoilTypeIndex)
                Dim layerUnderID As Integer = UnitConversions.LayerAt_XYZ_Simple(targetLayerID, 0.0, sandThreshold, boringData, FEMmodel)
                If layerUnderID >= 0 AndAlso Not layersToMutate.Contains(boringData.Layers(layerUnderID).SoilTypeIndex) Then layersToMutate.Add(boringData.Layers(layerUnderID).SoilTypeIndex)
                ' The scan starts at 1, so the first boring layer joins only through the two
                ' probes above. The scan adds the soil type of each layer whose EL lies below
                ' groundLevel, each type once.
                For i = 1 To boringData.Layers.Count - 1
                    If boringData.Layers(i).EL >= groundLevel = False And boringData.Layers(i).EL < groundLevel Then
                        If layersToMutate.Contains(boringData.Layers(i).SoilTypeIndex) = False Then layersToMutate.Add(boringData.Layers(i).SoilTypeIndex)
                    End If
                Next i
            End If

            For Each m As Integer In layersToMutate

                ' Mutate the strength parameters (FR, c) for Sand/Clay/Glacial Till/Marl/Chalk and Su based on the specified layerID.
                If m > 0 AndAlso m < soilLayers.Count AndAlso soilLayers(m).UseInVariation AndAlso Not mutatedSolutions.Contains(m) Then
                    ' Fix deserialized soilLayers that have rEur=0 (from older project files)
                    If soilLayers(m).EurRatio = 0 Then soilLayers(m).EurRatio = BinaryResources.GetDouble(43)

                    ' Index 0, indices at or beyond soilLayers.Count, and records with
                    ' UseInVariation off were all filtered out by the test above.
                    Dim FEMmodel_solution_new As EarthPressure.SoilLayer2 = soilLayers(m)
                    ' Set only when a parameter branch below actually runs. A record whose
                    ' SoilType is outside 0 to 5, or whose relevant parameters are all zero, is
                    ' not counted as mutated.
                    Dim isAcceseptedTmp1 As Boolean = False
                    Dim mutationRange As Double
                    ' Ground-only and combined runs use different multipliers for every change
                    ' below, including the FR offset.
                    mutationRange = If(isGroundOnly = True, BinaryResources.GetDouble(9), BinaryResources.GetDouble(3))

                    ' One roll per record decides whether anything changes. When it succeeds,
                    ' every eligible parameter of that record changes in the same pass.
                    If rng.NextDouble() <= mutationRate Then
                        Select Case FEMmodel_solution_new.SoilType
                            Case 1 ' Sand
                                ' Mutate Su in Sand
                                'GO: Always mutate for any difference (no penalty for increase)
                                If FEMmodel_solution_new.UndrainedShearStrength > 0 Then
                                    ' delta = mutationRange × Su × s, with s drawn uniformly in
                                    ' [minScaleFactor, maxScaleFactor). For example, Su = 40 and u
                                    ' = 0.5 give 40 × mutationRange × the band midpoint. No random
                                    ' sign is drawn, so the direction follows the sign of the
                                    ' scale factors.
                                    Dim mutationFactor As Double = mutationRange * FEMmodel_solution_new.UndrainedShearStrength * (minScaleFactor + rng.NextDouble() * (maxScaleFactor - minScaleFactor))
                                    Dim newSu As Double = FEMmodel_solution_new.UndrainedShearStrength + mutationFactor
                                    ' Clamp to material bounds based on unit system
                                    Dim suLower As Double = If(useImperialGeo, BinaryResources.GetDouble(87), BinaryResources.GetDouble(101))
                                    Dim suUpper As Double = If(useImperialGeo, BinaryResources.GetInt(720), BinaryResources.GetInt(861))
                                    ' Clamping after the change means an overshooting draw lands
                                    ' exactly on suLower or suUpper. Both bounds switch with the
                                    ' unit system.
                                    FEMmodel_solution_new.UndrainedShearStrength = Math.Max(suLower, Math.Min(suUpper, newSu))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Sand (Mat): [{0}, {1}] - Su mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor, FEMmodel_solution_new.UndrainedShearStrength))
                                End If
                            ' Types 0, 2, 3 and 4 share one branch. FR and cohesion are tested
                            ' separately, so either or both may change in one pass.
                            Case 0, 2, 3, 4 ' Mutate Clay, Glacial Till, Marl, Chalk

                                ' Mutate FR for Clay/Glacial Till/Marl/Chalk
                                If FEMmodel_solution_new.FrictionAngle > 0 Then
                                    ' Unlike Su, c and Bond, FR moves by an absolute offset,
                                    ' mutationRange × f, with f uniform in [minFactor_FRc,
                                    ' maxFactor_FRc). The offset does not depend on the current
                                    ' angle, so 28 and 34 move by the same amount for the same
                                    ' draw.
                                    Dim mutationFactor_FR As Double = mutationRange * (minFactor_FRc + rng.NextDouble() * (maxFactor_FRc - minFactor_FRc))
                                    Dim newFR_FR As Double = FEMmodel_solution_new.FrictionAngle + mutationFactor_FR
                                    ' Clamp to material bounds
                                    Dim frLower As Double = BinaryResources.GetDouble(1048)
                                    Dim frUpper As Double = BinaryResources.GetDouble(309)
                                    ' These FR bounds do not switch with the unit system.
                                    FEMmodel_solution_new.FrictionAngle = Math.Max(frLower, Math.Min(frUpper, newFR_FR))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Clay (Mat): [{0}, {1}] - FR mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_FR, FEMmodel_solution_new.FrictionAngle))
                                End If

                                ' Mutate C for Clay/Glacial Till/Marl/Chalk
                                If FEMmodel_solution_new.Cohesion > 0 OrElse isGroundOnly Then
                                    ' A proportional change of zero stays zero. In ground-only
                                    ' mode, a zero cohesion is therefore first seeded with a small
                                    ' type-specific value that the proportional step below can
                                    ' move. Outside ground-only mode, a zero cohesion is left
                                    ' alone.
                                    If FEMmodel_solution_new.Cohesion = 0 AndAlso isGroundOnly Then ' *** add small c variation ***
                                        ' Only types 0, 2, 3 and 4 reach here, and each has its
                                        ' own seed per unit system.
                                        Select Case FEMmodel_solution_new.SoilType
                                            Case 0 ' Clay
                                                FEMmodel_solution_new.Cohesion = If(useImperialGeo, BinaryResources.GetDouble(87), BinaryResources.GetDouble(101))
                                            Case 2 ' Marl
                                                FEMmodel_solution_new.Cohesion = If(useImperialGeo, BinaryResources.GetInt(45), BinaryResources.GetInt(16))
                                            Case 3 ' Moraine
                                                FEMmodel_solution_new.Cohesion = If(useImperialGeo, BinaryResources.GetDouble(87), BinaryResources.GetDouble(101))
                                            Case 4 ' Chalk
                                                FEMmodel_solution_new.Cohesion = If(useImperialGeo, BinaryResources.GetInt(41), BinaryResources.GetInt(21))
                                        End Select
                                        Console.WriteLine(String.Format("(Mat): [{0}, {1}] - c initialized to small value for ground-only variation: {2}", m, FEMmodel_solution_new.Name, FEMmodel_solution_new.Cohesion))
                                    End If
                                    ' Same proportional formula as Su, applied to the existing or
                                    ' just-seeded cohesion.
                                    Dim mutationFactor_c As Double = mutationRange * FEMmodel_solution_new.Cohesion * (minScaleFactor + rng.NextDouble() * (maxScaleFactor - minScaleFactor))
                                    Dim new_c As Double = FEMmodel_solution_new.Cohesion + mutationFactor_c
                                    ' Clamp to material bounds (c can be 0)
                                    Dim cLower As Double = 0
                                    ' The lower bound is 0, so cohesion can be driven to zero. A
                                    ' later call then changes it again only in ground-only mode,
                                    ' where it is re-seeded.
                                    Dim cUpper As Double = If(useImperialGeo, BinaryResources.GetInt(2255), BinaryResources.GetInt(45))
                                    FEMmodel_solution_new.Cohesion = Math.Max(cLower, Math.Min(cUpper, new_c))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Clay (Mat): [{0}, {1}] - c mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_c, FEMmodel_solution_new.Cohesion))
                                End If

                            ' For SoilType 5, Bond, cohesion and FR are each tested on their own,
                            ' so any subset of the three may change in one pass.
                            Case 5 ' Mutate Boundary (treat Bond like cohesion)
                                ' Mutate Bond directly (Material Coupling)
                                'GO: Always mutate for any difference (no penalty for increase)
                                If FEMmodel_solution_new.Bond > 0 Then
                                    ' Bond uses the proportional formula of Su and c, with its own
                                    ' unit-dependent bounds.
                                    Dim mutationFactor_Bond As Double = mutationRange * FEMmodel_solution_new.Bond * (minScaleFactor + rng.NextDouble() * (maxScaleFactor - minScaleFactor))
                                    Dim newBond As Double = FEMmodel_solution_new.Bond + mutationFactor_Bond
                                    ' Clamp to material bounds
                                    Dim bondLower As Double = If(useImperialGeo, BinaryResources.GetInt(45), BinaryResources.GetInt(18))
                                    Dim bondUpper As Double = If(useImperialGeo, BinaryResources.GetInt(2257), BinaryResources.GetInt(2256))
                                    FEMmodel_solution_new.Bond = Math.Max(bondLower, Math.Min(bondUpper, newBond))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Bound (Mat): [{0}, {1}] - Bond mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_Bond, FEMmodel_solution_new.Bond))
                                End If

                                ' Mutate C for Boundary
                                If FEMmodel_solution_new.Cohesion > 0 Then
                                    Dim mutationFactor_c As Double = mutationRange * FEMmodel_solution_new.Cohesion * (minScaleFactor + rng.NextDouble() * (maxScaleFactor - minScaleFactor))
                                    Dim new_c As Double = FEMmodel_solution_new.Cohesion + mutationFactor_c
                                    ' Clamp to material bounds
                                    Dim cLower2 As Double = If(useImperialGeo, BinaryResources.GetInt(861), BinaryResources.GetInt(71))
                                    ' Cohesion of type 5 is clamped to its own range, not the [0,
                                    ' cUpper] range used for types 0 to 4.
                                    Dim cUpper2 As Double = If(useImperialGeo, BinaryResources.GetInt(719), BinaryResources.GetInt(2258))
                                    FEMmodel_solution_new.Cohesion = Math.Max(cLower2, Math.Min(cUpper2, new_c))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Clay (Mat): [{0}, {1}] - c mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_c, FEMmodel_solution_new.Cohesion))
                                End If

                                ' Mutate FR for Boundary
                                If FEMmodel_solution_new.FrictionAngle > 0 Then
                                    ' Both ends of the FR band are multiplied by the same resource
                                    ' 17 factor k. The offset is therefore drawn uniformly between
                                    ' minFactor_FRc × k and maxFactor_FRc × k, then scaled by
                                    ' mutationRange.
                                    Dim mutationFactor_FR As Double = mutationRange * (minFactor_FRc * BinaryResources.GetDouble(17) + rng.NextDouble() * (maxFactor_FRc - minFactor_FRc) * BinaryResources.GetDouble(17))
                                    Dim newFR_Bound As Double = FEMmodel_solution_new.FrictionAngle + mutationFactor_FR
                                    ' Clamp to material bounds
                                    Dim frLower2 As Double = BinaryResources.GetDouble(288)
                                    ' The upper FR bound matches the one for types 0 to 4; only
                                    ' the lower bound differs.
                                    Dim frUpper2 As Double = BinaryResources.GetDouble(309)
                                    FEMmodel_solution_new.FrictionAngle = Math.Max(frLower2, Math.Min(frUpper2, newFR_Bound))
                                    isAcceseptedTmp1 = True
                                    Console.WriteLine(String.Format("Clay (Mat): [{0}, {1}] - FR mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_FR, FEMmodel_solution_new.FrictionAngle))
                                End If
                        End Select

                        ' Add modified solution to list
                        If isAcceseptedTmp1 Then
                            ' A record is recorded as soon as any branch changed it, so later
                            ' repeats of m in layersToMutate are skipped.
                            mutatedSolutions.Add(m)
                        End If
                    End If
                End If
            Next

            ' The count is of distinct soil records, not parameters. Zero can mean every roll
            ' failed as well as that no eligible record was found.
            If mutatedSolutions.Count = 0 Then
                Console.WriteLine("Warning: No solutions were mutated for SoilType in targeted layers.")
            Else
                Console.WriteLine(String.Format("Successfully mutated {0} solution(s) for SoilType in targeted layers.", mutatedSolutions.Count))
            End If

        End Sub

        ''' <summary>
        ''' Ground-Only stiffness mutation (soil DOFs only, no structure).
        ''' - E: Always mutated
        ''' - m: Mutated with a chance scaled from the mutation rate
        ''' </summary>
        Private Sub MutateStiffnessOnly(ByVal soilLayers As List(Of EarthPressure.SoilLayer2), ByVal boringData As BoringHelpers.Boring, ByVal FEMmodel As SummaryTableBuilder.DesignSection, ByVal targetLayerID As Integer, ByVal rng As Random, ByVal mutationRate As Double, Optional ByVal layersWithConstraint As List(Of Integer) = Nothing)

            ' Mutate the stiffness parameter (E) for Sand/Clay/Glacial Till/Marl/Chalk and Boundary based on the specified layerID.

            ' Get ground level for sand detection
            Dim groundLevel As Double = FEMmodel.Anchors3(0).Z
            ' Same geometry as the strength routine: sandThreshold lies Lfree + Lfix below the
            ' first anchor's Z and is the lower end of the elevation scan.
            Dim soilTopLayer As Double = FEMmodel.Anchors3(0).Lfree + FEMmodel.Anchors3(0).Lfix
            Dim sandThreshold As Double = groundLevel - soilTopLayer

            ' *** Unit-system check: imperial uses feet, metric uses meters ***
            Dim useImperialG As Boolean = (FEMmodel.ProjectInfo.UnitSystem = 1)

            Console.WriteLine("Soil Only Material Variation for RNode Displacements Convergence.")
            ' Collects records whose E changed. Exponent-only changes are not added, so the final
            ' count covers E mutations only.
            Dim mutatedSolutions As New HashSet(Of Integer)

            ' --- determine DeterministicStressConvertor be GO approach, by calculating the stress via compressive strength of rock ---
            Dim DeterministicStressConvertor As Double
            ' This factor multiplies every E bound below, so one bound table serves either unit
            ' system.
            DeterministicStressConvertor = UnitConversions.DetermineUnitConvertorStress(1, FEMmodel.ProjectInfo.UnitSystem)

            ' Mutate the stiffness parameter (E) for Sand/Clay/Glacial Till/Marl/Chalk and Boundary

            '0. Use provided layer list or determine layers in soil profile (ALL layers for full stiffness discovery)
            Dim layersToMutate As New List(Of Integer)
            If layersWithConstraint IsNot Nothing Then
                ' A supplied list skips discovery. Range and UseInVariation are checked again in
                ' the main loop.
                layersToMutate.AddRange(layersWithConstraint)
            Else
                Dim stepSize As Double = If(useImperialG, BinaryResources.GetDouble(9), BinaryResources.GetDouble(5)) ' feet for Imperial, meters for Metric
                ' With a negative Step, the loop runs while elevation ≥ sandThreshold, sampling
                ' groundLevel, groundLevel − step, and so on. Had the step been 5, ground 100 and
                ' threshold 82 would give samples at 100, 95, 90 and 85. If sandThreshold is above
                ' groundLevel, the loop does not run and nothing is discovered.
                For elevation As Double = groundLevel To sandThreshold Step -stepSize
                    Dim tempLayerID As Integer = UnitConversions.LayerAt_XYZ_Simple(targetLayerID, 0.0, elevation, boringData, FEMmodel)

                    ' Unlike the probes in the strength routine, which accept 0, this test needs a
                    ' result above 0, so the first boring layer is never sampled here.
                    If tempLayerID > 0 Then
                        Dim foundLayerID As Integer = boringData.Layers(tempLayerID).SoilTypeIndex
                        ' Filtering at discovery time keeps each eligible soil record once, in
                        ' order of first appearance from the top down.
                        If foundLayerID >= 0 AndAlso foundLayerID < soilLayers.Count AndAlso soilLayers(foundLayerID).UseInVariation AndAlso Not layersToMutate.Contains(foundLayerID) Then
                            layersToMutate.Add(foundLayerID)
                        End If
                    End If
                Next
            End If

            For Each m As Integer In layersToMutate
                ' Index 0 is accepted here, whereas the strength routine requires m > 0.
                If m >= 0 AndAlso m < soilLayers.Count AndAlso soilLayers(m).UseInVariation AndAlso Not mutatedSolutions.Contains(m) Then
                    Dim FEMmodel_solution_new As EarthPressure.SoilLayer2 = soilLayers(m)
                    ' One roll per record gates both E and the exponent, and the exponent then
                    ' needs a second roll of its own.
                    If rng.NextDouble() <= mutationRate Then


                        ' Mutate E for all layers (Sand/Clay/Glacial Till/Marl/Chalk/Boundary) — Ground-Only, always mutate
                        If FEMmodel_solution_new.ElasticModulus > 0 Then
                            ' Magnitude of the relative change: a + u × b, with u uniform in [0,
                            ' 1) and a, b from resources 16 and 286.
                            Dim mutationFacto8445 As Double = BinaryResources.GetDouble(16) + rng.NextDouble() * BinaryResources.GetDouble(286)
                            ' The sign is drawn separately and is negative when the roll falls
                            ' below resource 17. For example, E = 20000 with magnitude f becomes
                            ' 20000 × (1 − f) or 20000 × (1 + f) before clamping.
                            Dim mutationFactor_E As Double = FEMmodel_solution_new.ElasticModulus * mutationFacto8445 * If(rng.NextDouble() < BinaryResources.GetDouble(17), -1, 1)
                            Dim newE As Double = FEMmodel_solution_new.ElasticModulus + mutationFactor_E
                            ' Clamp to material bounds based on SoilType
                            Dim eLower As Double
                            Dim eUpper As Double
                            ' Bounds depend on SoilType, and type 4 plus any unlisted type take
                            ' the Case Else range.
                            Select Case FEMmodel_solution_new.SoilType
                                Case 1 ' Sand
                                    eLower = BinaryResources.GetDouble(87) * DeterministicStressConvertor
                                    eUpper = BinaryResources.GetDouble(1673) * DeterministicStressConvertor
                                Case 0, 2, 3 ' Clay, Marl, Glacial Till
                                    eLower = BinaryResources.GetDouble(88) * DeterministicStressConvertor
                                    eUpper = BinaryResources.GetDouble(1695) * DeterministicStressConvertor
                                Case 5 ' Boundary (treated like Clay)
                                    eLower = BinaryResources.GetDouble(443) * DeterministicStressConvertor
                                    eUpper = BinaryResources.GetDouble(1696) * DeterministicStressConvertor
                                Case Else ' Fallback
                                    eLower = BinaryResources.GetDouble(137) * DeterministicStressConvertor
                                    eUpper = BinaryResources.GetDouble(314) * DeterministicStressConvertor
                            End Select
                            ' Clamping after the change lets a large draw settle exactly on a
                            ' bound, so repeated calls can hold E there.
                            FEMmodel_solution_new.ElasticModulus = Math.Max(eLower, Math.Min(eUpper, newE))
                            Console.WriteLine(String.Format("Layer/Boundary (Mat): [{0}, {1}] - E mutate for double stress: Null to {3}", m, FEMmodel_solution_new.Name, mutationFactor_E, FEMmodel_solution_new.ElasticModulus))
                            ' Add modified solution to list
                            mutatedSolutions.Add(m)
                        End If

                        ' Mutate m for all layers (Sand/Clay/Glacial Till/Marl/Chalk/Boundary) — Ground-Only
                        If FEMmodel_solution_new.ModulusExponent > 0 AndAlso rng.NextDouble() < mutationRate * BinaryResources.GetDouble(5) Then
                            ' The shift is (u − c) × d, with c and d from resources 17 and 16,
                            ' added to the exponent whatever its current size. The shift happens
                            ' with probability mutationRate × resource 5, on top of the
                            ' record-level roll.
                            Dim mutationFactor_sd As Double = (rng.NextDouble() - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(16)
                            Dim newM As Double = FEMmodel_solution_new.ModulusExponent + mutationFactor_sd
                            ' Clamp to material bounds
                            Dim mLower As Double = BinaryResources.GetDouble(82)
                            Dim mUpper As Double = BinaryResources.GetDouble(9)
                            FEMmodel_solution_new.ModulusExponent = Math.Max(mLower, Math.Min(mUpper, newM))
                            Console.WriteLine(String.Format(TextDecoder.Decode("", 59084), m, FEMmodel_solution_new.Name, mutationFactor_sd, FEMmodel_solution_new.ModulusExponent))
                        End If
                    End If
                End If
            Next

            ' Only E changes are counted, so a call that changed exponents alone still reports
            ' none.
            If mutatedSolutions.Count = 0 Then
                Console.WriteLine("Warning: No solutions were mutated for E-parameter of SoilTypes in targeted layers")
            Else
                Console.WriteLine(String.Format("Successfully mutated {0} solution(s) for E-parameter of SoilTypes in targeted layers", mutatedSolutions.Count))
            End If

        End Sub

    End Class

End Module
