''' <summary>
''' Turns CPT soundings into layered soil profiles and soil parameter sets. SetFromCPTlog converts
''' log points into CptPoint samples, SetSimilarSoilTypeLayers groups consecutive samples of the
''' same soil type, RemoveMergeOddLayers drops or merges thin groups and SplitCPTclayProfiles cuts
''' clay groups where undrained strength shifts; each group's Soil is the average of its samples
''' from SetAverageSoilProperties. SetSoilTypesAndBoring writes one sounding's profiles out as new
''' soils plus one boring. SetSoilsAndBoringsMultCPTS matches profiles across soundings into
''' MatchGroup sets, thickness-averages each set into one synthesized soil, and appends borings and
''' design sections that point at those soils. The pipeline reuses the instance's CptSamples list,
''' so each call to SetFromCPTlog replaces the samples that the later steps read.
''' </summary>
Module SoilProfiling
    ''' <summary>
    ''' One layer of a CPT sounding, built from a run of CptPoint samples. The same class also
    ''' drives the whole profiling pipeline on its own CptSamples list. The profiles it creates are
    ''' fresh instances whose settings fields start from their initializers.
    ''' </summary>
    Public Class SoilProfile
        ''' <summary>
        ''' Samples in the order of the log points. Every averaging and splitting method reads this
        ''' list, and SetFromCPTlog clears it before refilling it.
        ''' </summary>
        Public CptSamples As List(Of CptPoint) = New List(Of CptPoint)
        ''' <summary>
        ''' Depth bounds of the profile. They are set from the first and last sample by
        ''' SetFromCPTlog or ResetDepths, or set directly by the grouping and merging code;
        ''' Thickness uses their absolute difference.
        ''' </summary>
        Public StartDepth As Double
        Public EndDepth As Double
        ''' <summary>
        ''' Averaged soil parameters of the profile. SetSimilarSoilTypeLayers and SetFromExisting
        ''' replace it with SetAverageSoilProperties output, and the matching and export code read
        ''' its SoilType and values.
        ''' </summary>
        Public Soil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
        ''' <summary>
        ''' Passed as the spread argument of SetWithNormalStatRange when SetSoilTypesAndBoring
        ''' randomizes soils.
        ''' </summary>
        Public SplitFactorA As Double = BinaryResources.GetDouble(97)
        ''' <summary>
        ''' Divided by the constant from GetDouble(88) and handed to SplitCPTclayProfiles, where it
        ''' scales the allowed undrained-strength band for splitting clay.
        ''' </summary>
        Public SplitThicknessRatio As Double = BinaryResources.GetDouble(288)
        Public SplitDivisor As Double = BinaryResources.GetDouble(11)
        Public HasLayerOverride As Boolean
        ''' <summary>
        ''' When above the GetDouble(8) threshold, this replaces the unit-system default as the
        ''' thickness at or below which layers are merged or dropped.
        ''' </summary>
        Public MinimumLayerThickness As Double
        ''' <summary>
        ''' When above the GetDouble(8) threshold, this replaces the derived clay length. That
        ''' length is used both as the averaging window and as the least thickness a split clay
        ''' piece must have.
        ''' </summary>
        Public MaximumLayerThickness As Double
        ''' <summary>
        ''' Builds profiles for every sounding, groups layers that ProfileMatches across soundings,
        ''' and appends one synthesized soil per group to SoilParam, one boring per sounding to
        ''' BoringSoils, and water levels to the design sections. Profiles are computed on Me, so
        ''' Me.CptSamples ends up holding the last sounding's samples. SoilParam, BoringSoils and
        ''' eq_DesignSection are changed only after every sounding has been profiled.
        ''' </summary>
        Public Sub SetSoilsAndBoringsMultCPTS(ByRef SoilLog As List(Of CptAnalysis.CptSounding), ByRef SoilParam As List(Of EarthPressure.SoilLayer2), ByRef BoringSoils As List(Of BoringHelpers.Boring), ByVal Bdiameter As Double, ByRef CptBH As Double, ByRef CPTthickness_Total_MergedLayers As Double, ByRef eq_DesignSection() As SummaryTableBuilder.DesignSection, ByRef ProjSettings As CountryLookup.ProjectModel)
            Dim CPTSts(SoilLog.Count - 1) As BoringSoilGroup
            ' The water height of the first design section is passed as gam_w to
            ' SetCPSoilProfiles, which hands it on to merging and clay splitting.
            Dim gam_w As Double = eq_DesignSection(0).Water.Height

            For k As Integer = 0 To SoilLog.Count - 1
                Try
                    CPTSts(k) = New BoringSoilGroup
                    ' SetCPSoilProfiles returns Nothing for a sounding with no typed samples.
                    ' ResetMatched then throws, and the catch below ends the whole method before
                    ' any output list is touched.
                    CPTSts(k).Profiles = SetCPSoilProfiles(SoilLog(k).CoordinateZ, SoilLog(k), gam_w, ProjSettings.GeneralInfo)
                    ' Sizes MatchedFlags to the profile count with every flag False, ready for the
                    ' grouping pass.
                    CPTSts(k).ResetMatched()
                Catch ex As Exception
                    ' One failing sounding abandons the whole run, and nothing is appended
                    ' anywhere.
                    Exit Sub
                End Try
            Next

            Dim Boring_Data(SoilLog.Count - 1) As BoringHelpers.Boring
            For k As Integer = 0 To SoilLog.Count - 1
                ' Each boring starts with a single layer at the sounding's ground elevation. The
                ' grouped layers are added under it later and sorted by elevation.
                Boring_Data(k) = New BoringHelpers.Boring(False, False)
                Boring_Data(k).Layers.Clear()
                Boring_Data(k).Name = SoilLog(k).Name

                Boring_Data(k).Layers.Add(New BoringHelpers.SoilLayer())
                Boring_Data(k).Layers(0).EL = SoilLog(k).CoordinateZ
                Boring_Data(k).Z = SoilLog(k).CoordinateZ
                ' Total depth is the EndDepth of the last raw log point, not of the filtered
                ' profiles.
                Boring_Data(k).TotalDepth = SoilLog(k).LogPoints(SoilLog(k).LogPoints.GetUpperBound(0)).EndDepth
            Next


            ' Four stored tolerances for ProfileMatches. They are passed by position as the
            ' unit-weight, undrained-strength, modulus and friction-angle tolerances, in that
            ' order.
            Dim Minimum_offsetZ As Double = BinaryResources.GetDouble(237)
            Dim Minimum_THICKNESS As Double = BinaryResources.GetDouble(50)
            Dim Minimum_matchTHICKNESS As Double = BinaryResources.GetDouble(16)
            Dim sameSL_groupID As Double = BinaryResources.GetDouble(3)

            ' Greedy grouping: each still-unmatched layer of boring i seeds a group, and every
            ' unmatched layer of each later boring that ProfileMatches the seed joins it. Several
            ' layers of one boring can therefore fall into one group. Comparison is always against
            ' the seed, not the group average, and the last boring never seeds a group in this
            ' loop.
            Dim SameSLs As List(Of MatchGroup) = New List(Of MatchGroup)
            For i As Integer = 0 To CPTSts.GetUpperBound(0) - 1
                For j As Integer = 0 To CPTSts(i).Profiles.Count - 1
                    If CPTSts(i).MatchedFlags(j) = False Then
                        Dim ThisSL As MatchGroup = New MatchGroup
                        ThisSL.Members.Add(New LayerIndex With {.BoringIndex = i, .LayerNumber = j})
                        CPTSts(i).MatchedFlags(j) = True

                        ' Marking a joined layer as matched keeps it out of later groups and stops
                        ' it from seeding its own group when its boring's turn as i comes.
                        For p As Integer = i + 1 To CPTSts.GetUpperBound(0)
                            For u As Integer = 0 To CPTSts(p).Profiles.Count - 1
                                If CPTSts(p).MatchedFlags(u) = False Then

                                    Dim mp As Boolean = ProfileMatches(CPTSts(i).Profiles(j), CPTSts(p).Profiles(u), Minimum_offsetZ, Minimum_matchTHICKNESS, sameSL_groupID, Minimum_THICKNESS)
                                    If mp = True Then
                                        ThisSL.Members.Add(New LayerIndex With {.BoringIndex = p, .LayerNumber = u})
                                        CPTSts(p).MatchedFlags(u) = True
                                    End If
                                End If
                            Next
                        Next
                        SameSLs.Add(ThisSL)
                    End If
                Next
            Next
            ' Layers of the last boring left unmatched each become a single-member group. With
            ' only one sounding neither this block nor the loop above runs, so SameSLs stays empty
            ' and nothing is appended to any output.
            If CPTSts.GetUpperBound(0) > 0 Then
                For j As Integer = 0 To CPTSts(CPTSts.GetUpperBound(0)).Profiles.Count - 1
                    If CPTSts(CPTSts.GetUpperBound(0)).MatchedFlags(j) = False Then
                        Dim ThisSL As MatchGroup = New MatchGroup

                        ThisSL.Members.Add(New LayerIndex With {.BoringIndex = CPTSts.GetUpperBound(0), .LayerNumber = j})
                        CPTSts(CPTSts.GetUpperBound(0)).MatchedFlags(j) = True
                        SameSLs.Add(ThisSL)
                    End If
                Next
            End If

            Dim SyntheticSL_cpt As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)
            ' Starts one below SoilParam.Count and is incremented before use, so group n (counting
            ' from 0) gets index SoilParam.Count + n. That is the slot its soil will occupy once
            ' the synthesized soils are appended in the same order; e.g. with 5 existing soils the
            ' groups get 5, 6, 7.
            Dim SLcpt_id As Integer = SoilParam.Count - 1
            For Each SLCPT As MatchGroup In SameSLs
                If SLCPT.Members.Count > 0 Then
                    Dim nSL As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)

                    SLcpt_id += 1
                    SLCPT.GroupIndex = SLcpt_id
                    ' Multi-member groups are thickness-weighted: each member's values times its
                    ' thickness are summed into SL_cpt and later divided by the summed thickness.
                    ' For example, members 2 and 3 thick with friction angles 30 and 35 add 60 and
                    ' 105 to the running sum.
                    If SLCPT.Members.Count > 1 Then
                        Dim ReferenceSoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
                        ' SynthesizeSoil copies this seed soil into its result before overwriting
                        ' the averaged fields, so any field it does not average comes from the
                        ' seed member.
                        ReferenceSoil = CPTSts(SLCPT.Members(0).BoringIndex).Profiles(SLCPT.Members(0).LayerNumber).Soil

                        Dim SL_cpt As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
                        Dim TotalThickness As Double = BinaryResources.GetDouble(8)

                        IntegrateSoilxThickness(SL_cpt, ReferenceSoil, CPTSts(SLCPT.Members(0).BoringIndex).Profiles(SLCPT.Members(0).LayerNumber).Thickness)
                        TotalThickness += CPTSts(SLCPT.Members(0).BoringIndex).Profiles(SLCPT.Members(0).LayerNumber).Thickness

                        For k As Integer = 1 To SLCPT.Members.Count - 1
                            Dim ThisThickness As Double = CPTSts(SLCPT.Members(k).BoringIndex).Profiles(SLCPT.Members(k).LayerNumber).Thickness
                            IntegrateSoilxThickness(SL_cpt, CPTSts(SLCPT.Members(k).BoringIndex).Profiles(SLCPT.Members(k).LayerNumber).Soil, ThisThickness)
                            TotalThickness += ThisThickness
                        Next

                        ' Divides each summed field by TotalThickness to get the weighted
                        ' averages.
                        nSL = SynthesizeSoil(ReferenceSoil, SL_cpt, TotalThickness)
                    Else
                        ' A single-member group keeps its layer's soil as it is, copied into nSL.
                        CPTSts(SLCPT.Members(0).BoringIndex).Profiles(SLCPT.Members(0).LayerNumber).Soil.CopyTo(nSL, False, False)
                    End If
                    SyntheticSL_cpt.Add(nSL)
                End If
            Next

            ' Soils, borings and design sections are updated only when at least one group exists.
            If SyntheticSL_cpt.Count <> 0 Then
                Dim SL_start As Integer = SyntheticSL_cpt.Count
                Dim SL_end As Integer = SoilParam.Count - 1

                For k As Integer = 0 To SyntheticSL_cpt.Count - 1
                    ' Appending before naming makes SoilParam.Count - 1 the new slot, which equals
                    ' the group's GroupIndex.
                    SoilParam.Add(New EarthPressure.SoilLayer2(False))

                    Dim tempSLiD As Integer = SoilParam.Count - 1
                    ' The default name carries the slot index, e.g. "CPT_S7". Soil types 1, 3 and
                    ' 2 replace the prefix but keep the same index.
                    SyntheticSL_cpt(k).Name = "CPT_S" & tempSLiD
                    Select Case SyntheticSL_cpt(k).SoilType
                        Case 1
                            SyntheticSL_cpt(k).Name = "CPT_Cl" & tempSLiD
                        Case 3
                            SyntheticSL_cpt(k).Name = "CPT_Ag" & tempSLiD
                        Case 2
                            SyntheticSL_cpt(k).Name = "CPT_Org" & tempSLiD
                    End Select
                    ' The colour is picked by position among the new soils, not by SoilParam
                    ' index.
                    SyntheticSL_cpt(k).Color = GraphDrawing2.GetAdjustedSystemColor(k)
                    SyntheticSL_cpt(k).Description = "SynthesizedSoil"
                    ' The SoilParam slot receives a copy through CopyTo into the empty soil
                    ' appended above.
                    SyntheticSL_cpt(k).CopyTo(SoilParam(tempSLiD), False, False)
                Next

                ' Each member layer becomes a boring layer pointing at its group's soil. Ko
                ' follows KoNormallyConsolidated × OCR ^ NormalisedOcr, e.g. 0.5 × 2 ^ 0.5 ≈ 0.71.
                For Each thisSL As MatchGroup In SameSLs
                    For Each thisBoring As LayerIndex In thisSL.Members
                        Dim nL As BoringHelpers.SoilLayer = New BoringHelpers.SoilLayer
                        nL.SoilTypeIndex = thisSL.GroupIndex
                        nL.OCR = SoilParam(thisSL.GroupIndex).OCR
                        nL.Ko = SoilParam(thisSL.GroupIndex).KoNormallyConsolidated * (nL.OCR ^ SoilParam(thisSL.GroupIndex).NormalisedOcr)
                        ' The top elevation is the boring's ground level minus the profile's start
                        ' depth, e.g. 10.0 − 2.5 = 7.5.
                        nL.EL = Boring_Data(thisBoring.BoringIndex).Z - CPTSts(thisBoring.BoringIndex).Profiles(thisBoring.LayerNumber).StartDepth
                        Boring_Data(thisBoring.BoringIndex).Layers.Add(nL)
                    Next
                Next
                For Each thisBoring As BoringHelpers.Boring In Boring_Data
                    ' Layers were appended group by group, not by depth, so they must be sorted
                    ' before the borings are used.
                    thisBoring.SortLayersBasedOnElevation()
                Next

                ' Taken before AddRange, so sounding k ends up at BoringSoils index BoringStart +
                ' 1 + k. For example, with 3 existing borings, sounding 0 lands at index 3.
                Dim BoringStart As Integer = BoringSoils.Count - 1
                BoringSoils.AddRange(Boring_Data)
                Dim Elbow As Integer = BoringSoils.Count - 1

                For k As Integer = 0 To SoilLog.Count - 1
                    Dim SectionFound As Boolean = False
                    ' Only the first design section whose CPTindex equals k is updated; Exit For
                    ' leaves any later matching sections alone.
                    For thisS As Integer = 0 To eq_DesignSection.GetUpperBound(0)
                        If eq_DesignSection(thisS).CPTindex = k Then
                            eq_DesignSection(thisS).BoringIndex = BoringStart + 1 + k
                            eq_DesignSection(thisS).CPTindex = k
                            ' Water elevation is ground elevation minus water depth, e.g. 12.0 −
                            ' 3.5 = 8.5. The same value is copied into PrimaryValue.
                            eq_DesignSection(thisS).Stages(0).WaterData.Z = SoilLog(k).CoordinateZ - SoilLog(k).WaterDepth
                            eq_DesignSection(thisS).Stages(0).WaterData.PrimaryValue = eq_DesignSection(thisS).Stages(0).WaterData.Z
                            SectionFound = True
                            Exit For
                        End If
                    Next
                    ' When no section exists for this sounding, a new one is appended and linked
                    ' to the new boring. Its surface is set at the sounding's ground elevation and
                    ' it is named after the sounding.
                    If Not SectionFound Then
                        SummaryTableBuilder.ADD_DesignSection(eq_DesignSection, False)
                        With eq_DesignSection(eq_DesignSection.GetUpperBound(0))
                            .BoringIndex = BoringStart + 1 + k
                            .CPTindex = k
                            .Stages(0).WaterData.Z = SoilLog(k).CoordinateZ - SoilLog(k).WaterDepth
                            .Stages(0).WaterData.PrimaryValue = .Stages(0).WaterData.Z
                            .SetLevelSurface(SoilLog(k).CoordinateZ, -1, 0, .GetNumberOfStages)
                            .Name = SoilLog(k).Name
                        End With
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Decides whether two profiles belong in one group, and soil types must be equal. Unit
        ''' weight, modulus and, for SoilType 1, undrained strength use a band of ref_A's value
        ''' times the tolerance; other types compare friction angle with the tolerance as an
        ''' absolute band. A check is skipped when its tolerance is not above GetDouble(8). Because
        ''' the bands scale with ref_A, swapping the arguments can change the answer; e.g. unit
        ''' weight 18 with tolGamma 0.1 gives a band of 1.8.
        ''' </summary>
        Public Shared Function ProfileMatches(ByRef ref_A As SoilProfile, ByRef ref_B As SoilProfile, ByRef tolGamma As Double, ByRef tolSu As Double, ByRef tolE As Double, ByRef tolPhi As Double) As Boolean

            Dim Output As Boolean
            Dim CheckOthers As Boolean = True

            'Must be same soil type to continue
            If Not ref_A.Soil.SoilType = ref_B.Soil.SoilType Then
                Output = False
                Return Output
            End If

            If tolGamma > BinaryResources.GetDouble(8) Then
                If GeometryHelpers.VAL_IsWithinTolerance(ref_B.Soil.UnitWeightTotal, ref_A.Soil.UnitWeightTotal, ref_A.Soil.UnitWeightTotal * tolGamma) = False Then
                    Output = False
                    Return Output
                End If
            End If

            ' Type 1 is compared on undrained strength and all other types on friction angle. Both
            ' branches still go on to the modulus check below.
            If ref_A.Soil.SoilType = 1 Then
                If tolSu > BinaryResources.GetDouble(8) Then
                    If GeometryHelpers.VAL_IsWithinTolerance(ref_B.Soil.UndrainedShearStrength, ref_A.Soil.UndrainedShearStrength, ref_A.Soil.UndrainedShearStrength * tolSu) = False Then
                        Output = False
                        Return Output
                    End If
                End If
            Else
                If tolPhi > BinaryResources.GetDouble(8) Then
                    If GeometryHelpers.VAL_IsWithinTolerance(ref_B.Soil.FrictionAngle, ref_A.Soil.FrictionAngle, tolPhi) = False Then
                        Output = False
                        Return Output
                    End If
                End If
            End If

            If tolE > BinaryResources.GetDouble(8) Then
                If GeometryHelpers.VAL_IsWithinTolerance(ref_B.Soil.ElasticModulus, ref_A.Soil.ElasticModulus, ref_A.Soil.ElasticModulus * tolE) = False Then
                    Output = False
                    Return Output
                End If
            End If

            ' Reached only after every enabled check has passed. CheckOthers is never changed, so
            ' the result here is True.
            Return CheckOthers
        End Function
        ''' <summary>
        ''' Runs the single-sounding pipeline on Me and returns its profiles: sample extraction,
        ''' grouping by soil type, a merge pass, clay splitting, and a final thin-layer drop.
        ''' Returns Nothing when no samples could be grouped.
        ''' </summary>
        Public Function SetCPSoilProfiles(ByRef nloc_z As Double, ByRef SoilLog As CptAnalysis.CptSounding, ByRef gam_w As Double, ByRef ProjParams As ProjectInfoHelper.ProjectInfo2) As List(Of SoilProfile)

            ' Replaces Me.CptSamples, so the profiles depend only on this sounding.
            SetFromCPTlog(SoilLog, ProjParams, False, True, True)
            Dim OUTPUT As List(Of SoilProfile) = New List(Of SoilProfile)
            SetSimilarSoilTypeLayers(OUTPUT, ProjParams)

            If OUTPUT.Count = 0 Then
                Return Nothing
            Else
                ' The default thin-layer limit depends on the unit system. A MinimumLayerThickness
                ' above the GetDouble(8) threshold overrides both defaults.
                Dim CPTminThickness As Double = BinaryResources.GetDouble(9)

                If ProjParams.UnitSystem > 1 Then
                    CPTminThickness = BinaryResources.GetDouble(1)
                End If

                If Me.MinimumLayerThickness > BinaryResources.GetDouble(8) Then
                    CPTminThickness = Me.MinimumLayerThickness
                End If

                ' Neighbour limit for merging: a thin layer is folded into the preceding layer in
                ' the list only when that layer is itself no thicker than this.
                Dim CPTminThicknessX2 As Double = CPTminThickness * BinaryResources.GetDouble(43)

                RemoveMergeOddLayers(OUTPUT, CPTminThickness, CPTminThicknessX2, gam_w, ProjParams)

                ' The clay split length is scaled from the thin-layer limit unless
                ' MaximumLayerThickness overrides it. SplitCPTclayProfile uses it as both the
                ' averaging window and the least thickness a clay piece may have.
                Dim clayminThickness As Double = (CPTminThickness * BinaryResources.GetDouble(11))
                If Me.MaximumLayerThickness > BinaryResources.GetDouble(8) Then
                    clayminThickness = Me.MaximumLayerThickness
                End If

                ' The reused variable now holds the relative Su band for clay splitting, derived
                ' from SplitThicknessRatio.
                CPTminThicknessX2 = Me.SplitThicknessRatio / BinaryResources.GetDouble(88)

                SplitCPTclayProfiles(OUTPUT, CPTminThicknessX2, clayminThickness, gam_w, ProjParams)

                ' The final pass only drops layers at or below the limit, including thin pieces
                ' created by the split, without merging them.
                RemoveMergeOddLayers(OUTPUT, CPTminThickness)

                Return OUTPUT
            End If

        End Function
        ''' <summary>
        ''' Turns the thickness-weighted sums in NEW_SoilPar into averages by dividing each by
        ''' totalT, applied over a copy of ref_Soil for every field it does not touch. It then
        ''' recomputes the Rankine coefficients from the averaged angles. For example, a
        ''' friction-angle sum of 165 over a total thickness of 5 gives 33. Double division by a
        ''' zero totalT yields Infinity or NaN rather than an exception.
        ''' </summary>
        Public Shared Function SynthesizeSoil(ByRef ref_Soil As EarthPressure.SoilLayer2, ByRef NEW_SoilPar As EarthPressure.SoilLayer2, ByRef totalT As Double) As EarthPressure.SoilLayer2
            Dim OUTPUT As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
            ref_Soil.CopyTo(OUTPUT, False, False)

            OUTPUT.FrictionAngle = NEW_SoilPar.FrictionAngle / totalT
            OUTPUT.FRpeak = NEW_SoilPar.FRpeak / totalT
            OUTPUT.ConstantVolumeFrictionAngle = NEW_SoilPar.ConstantVolumeFrictionAngle / totalT
            ' The averaged constant-volume angle is immediately replaced by one derived from the
            ' averaged peak angle through a tan/atan relation with stored constants.
            OUTPUT.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(OUTPUT.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(83)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            OUTPUT.ElasticModulus = NEW_SoilPar.ElasticModulus / totalT
            OUTPUT.UndrainedShearStrength = NEW_SoilPar.UndrainedShearStrength / totalT
            OUTPUT.Cohesion = NEW_SoilPar.Cohesion / totalT
            OUTPUT.OCR = NEW_SoilPar.OCR / totalT
            OUTPUT.KoNormallyConsolidated = NEW_SoilPar.KoNormallyConsolidated / totalT
            OUTPUT.UnitWeightTotal = NEW_SoilPar.UnitWeightTotal / totalT
            OUTPUT.UnitWeightDry = NEW_SoilPar.UnitWeightDry / totalT
            OUTPUT.PoissonRatio = NEW_SoilPar.PoissonRatio / totalT
            ' Each variability flag is set when the summed flag value divided by totalT differs
            ' from the GetDouble(8) constant.
            OUTPUT.VAR_C = Not (NEW_SoilPar.VAR_C / totalT = BinaryResources.GetDouble(8))
            OUTPUT.VAR_Su = Not (NEW_SoilPar.VAR_Su / totalT = BinaryResources.GetDouble(8))
            OUTPUT.VAR_FR = Not (NEW_SoilPar.VAR_FR / totalT = BinaryResources.GetDouble(8))
            OUTPUT.VAR_E = Not (NEW_SoilPar.VAR_E / totalT = BinaryResources.GetDouble(8))
            OUTPUT.NormalisedOcr = NEW_SoilPar.NormalisedOcr / totalT
            ' The Rankine coefficients are computed last so they use the final angles.
            OUTPUT.ActiveCoefficientCv = EarthPressure.Rankine_Ka(OUTPUT.ConstantVolumeFrictionAngle, False)
            OUTPUT.RankineActiveCoefficient = EarthPressure.Rankine_Ka(OUTPUT.FRpeak, False)
            OUTPUT.PassiveCoefficientCv = EarthPressure.Rankine_Kp(OUTPUT.ConstantVolumeFrictionAngle, False)
            OUTPUT.RankinePassiveCoefficient = EarthPressure.Rankine_Kp(OUTPUT.FRpeak, False)

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Adds one member's values, each multiplied by its thickness differentialT, into the
        ''' running sums held in ref_Soil. Call it once per group member on a fresh SoilLayer2, then
        ''' pass the sums to SynthesizeSoil. For example, a layer 2 thick with E 10000 adds 20000 to
        ''' ElasticModulus.
        ''' </summary>
        Public Shared Sub IntegrateSoilxThickness(ByRef ref_Soil As EarthPressure.SoilLayer2, ByRef NEW_SoilPar As EarthPressure.SoilLayer2, ByRef differentialT As Double)

            ref_Soil.FrictionAngle += NEW_SoilPar.FrictionAngle * differentialT
            ref_Soil.FRpeak += NEW_SoilPar.FRpeak * differentialT
            ref_Soil.ConstantVolumeFrictionAngle += NEW_SoilPar.ConstantVolumeFrictionAngle * differentialT
            ' The constant-volume running sum is overwritten here from the running FRpeak total,
            ' so SynthesizeSoil later divides this derived value.
            ref_Soil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(ref_Soil.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(83)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
            ref_Soil.ElasticModulus += NEW_SoilPar.ElasticModulus * differentialT
            ref_Soil.UndrainedShearStrength += NEW_SoilPar.UndrainedShearStrength * differentialT
            ref_Soil.Cohesion += NEW_SoilPar.Cohesion * differentialT
            ref_Soil.OCR += NEW_SoilPar.OCR * differentialT
            ref_Soil.KoNormallyConsolidated += NEW_SoilPar.KoNormallyConsolidated * differentialT
            ref_Soil.UnitWeightTotal += NEW_SoilPar.UnitWeightTotal * differentialT
            ref_Soil.UnitWeightDry += NEW_SoilPar.UnitWeightDry * differentialT
            ref_Soil.PoissonRatio += NEW_SoilPar.PoissonRatio * differentialT
            ' Each flag becomes true when the running flag value plus this member's weighted flag
            ' differs from GetDouble(8).
            ref_Soil.VAR_C = Not (ref_Soil.VAR_C + NEW_SoilPar.VAR_C * differentialT = BinaryResources.GetDouble(8))
            ref_Soil.VAR_Su = Not (ref_Soil.VAR_Su + NEW_SoilPar.VAR_Su * differentialT = BinaryResources.GetDouble(8))
            ref_Soil.VAR_FR = Not (ref_Soil.VAR_FR + NEW_SoilPar.VAR_FR * differentialT = BinaryResources.GetDouble(8))
            ref_Soil.VAR_E = Not (ref_Soil.VAR_E + NEW_SoilPar.VAR_E * differentialT = BinaryResources.GetDouble(8))
            ref_Soil.NormalisedOcr += NEW_SoilPar.NormalisedOcr * differentialT
            ' The coefficients here come from running sums; SynthesizeSoil recomputes them from
            ' the averages.
            ref_Soil.ActiveCoefficientCv = EarthPressure.Rankine_Ka(ref_Soil.ConstantVolumeFrictionAngle, False)
            ref_Soil.RankineActiveCoefficient = EarthPressure.Rankine_Ka(ref_Soil.FRpeak, False)
            ref_Soil.PassiveCoefficientCv = EarthPressure.Rankine_Kp(ref_Soil.ConstantVolumeFrictionAngle, False)
            ref_Soil.RankinePassiveCoefficient = EarthPressure.Rankine_Kp(ref_Soil.FRpeak, False)
        End Sub
        ''' <summary>
        ''' Returns the OCR limit for the soil: a stored constant for SoilType 1, otherwise the
        ''' Rankine passive coefficient of the soil's friction angle.
        ''' </summary>
        Public Shared Function LimitOCRvalue(ByRef refSoil As EarthPressure.SoilLayer2) As Double

            Dim OcrPassive As Double = BinaryResources.GetDouble(93)

            If refSoil.SoilType = 1 Then
                Return OcrPassive
            End If

            OcrPassive = EarthPressure.Rankine_Kp(refSoil.FrictionAngle, False)

            Return OcrPassive

        End Function
        ''' <summary>
        ''' Uses the absolute difference, so the result does not depend on which bound is deeper.
        ''' </summary>
        Public Function Thickness() As Double
            Return Math.Abs(EndDepth - StartDepth)
        End Function
        ''' <summary>
        ''' Single-sounding counterpart of SetSoilsAndBoringsMultCPTS. It runs the same profiling
        ''' steps on Me, appends one new soil per profile to SoilParam, and rebuilds BoringSoils
        ''' with one layer per profile plus a default first layer. Bdiameter is passed where the
        ''' multi-sounding path passes the water height.
        ''' </summary>
        Public Sub SetSoilTypesAndBoring(ByRef Z As Double, ByRef SoilParam As List(Of EarthPressure.SoilLayer2), ByRef SoilLog As CptAnalysis.CptSounding, ByRef BoringSoils As BoringHelpers.Boring, ByRef Bdiameter As Double, ByRef ProjParams As ProjectInfoHelper.ProjectInfo2, Optional UseAvailableSoils As Boolean = False, Optional randomizeSp As Boolean = False)

            SetFromCPTlog(SoilLog, ProjParams, False, True, True)

            Dim OUTPUT As List(Of SoilProfile) = New List(Of SoilProfile)
            SetSimilarSoilTypeLayers(OUTPUT, ProjParams)

            ' With no typed samples, SoilParam and BoringSoils are left untouched.
            If OUTPUT.Count = 0 Then
                Exit Sub
            End If

            Dim CPTminThickness As Double = BinaryResources.GetDouble(9)

            If ProjParams.UnitSystem > 1 Then
                CPTminThickness = BinaryResources.GetDouble(1)
            End If

            If Me.MinimumLayerThickness > BinaryResources.GetDouble(8) Then
                CPTminThickness = Me.MinimumLayerThickness
            End If

            Dim CPTminThicknessX2 As Double = CPTminThickness * BinaryResources.GetDouble(43)

            RemoveMergeOddLayers(OUTPUT, CPTminThickness, CPTminThicknessX2, Bdiameter, ProjParams)

            Dim clayminThickness As Double = (CPTminThickness * BinaryResources.GetDouble(11))
            If Me.MaximumLayerThickness > BinaryResources.GetDouble(8) Then
                clayminThickness = Me.MaximumLayerThickness
            End If

            CPTminThicknessX2 = Me.SplitThicknessRatio / BinaryResources.GetDouble(88)

            SplitCPTclayProfiles(OUTPUT, CPTminThicknessX2, clayminThickness, Bdiameter, ProjParams)

            RemoveMergeOddLayers(OUTPUT, CPTminThickness)

            ' The old layers are discarded, and the first layer added back is a default one.
            BoringSoils.Layers.Clear()
            BoringSoils.Layers.Add(New BoringHelpers.SoilLayer)

            Dim SoilProfiles As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)

            ' With UseAvailableSoils, the list is passed to RedimPreserve with 0 before new soils
            ' are appended, so the new indexes follow whatever that call leaves.
            If UseAvailableSoils = True Then
                EarthPressure.SoilLayer2.RedimPreserve(SoilParam, 0)
            End If

            For k As Integer = 0 To OUTPUT.Count - 1

                Dim tempNtv As BoringHelpers.SoilLayer = New BoringHelpers.SoilLayer

                ' tempSLiD + 1 is the index of the soil appended on the next line. It is also the
                ' SoilTypeIndex stored on the boring layer.
                Dim tempSLiD As Integer = SoilParam.Count - 1

                SoilParam.Add(New EarthPressure.SoilLayer2(False))

                OUTPUT(k).Soil.CopyTo(SoilParam(tempSLiD + 1), False, False)

                If randomizeSp = True Then
                    ' Optionally replaces the copy with values drawn at the SplitFactorA
                    ' probability level from each parameter's variability.
                    SoilParam(tempSLiD + 1) = SetWithNormalStatRange(SoilParam(tempSLiD + 1), Me.SplitFactorA)
                End If

                ' The & operator binds more loosely than +, so the index is added first; e.g.
                ' tempSLiD 4 appends "_CPT_S5".
                SoilParam(tempSLiD + 1).Name = SoilParam(tempSLiD + 1).Name & "_CPT_S" & tempSLiD + 1

                SoilParam(tempSLiD + 1).Color = GraphDrawing2.GetSystemColor(tempSLiD + 1)
                ' Elevation is ground Z minus start depth, rounded to one decimal; e.g. 10.0 −
                ' 2.34 gives 7.7.
                tempNtv.EL = Math.Round(Z - OUTPUT(k).StartDepth, 1)
                tempNtv.SoilTypeIndex = tempSLiD + 1
                ' OCR is floored at the GetDouble(9) constant before Ko is derived as KoNC × OCR ^
                ' NormalisedOcr.
                tempNtv.OCR = Math.Max(OUTPUT(k).Soil.OCR, BinaryResources.GetDouble(9))
                tempNtv.Ko = OUTPUT(k).Soil.KoNormallyConsolidated * (tempNtv.OCR ^ OUTPUT(k).Soil.NormalisedOcr)

                BoringSoils.Layers.Add(tempNtv)

            Next

            ' Sorts the layers by elevation before storing the ground level Z.
            BoringSoils.SortLayersBasedOnElevation()
            BoringSoils.Z = Z
        End Sub
        ''' <summary>
        ''' Rebuilds CptSamples from the log. Each log point with a positive SBTn gets its soil from
        ''' AdjustSoilProp, type-specific drainage and modulus settings, strengths scaled by
        ''' ProjParams.Offset, a bond value, and the cone readings. A point whose processing throws
        ''' is skipped silently.
        ''' </summary>
        Public Sub SetFromCPTlog(ByRef SoilLog As CptAnalysis.CptSounding, ByRef ProjParams As ProjectInfoHelper.ProjectInfo2, Optional ByVal isCONE As Boolean = False, Optional ByVal adjust_x As Boolean = True, Optional ByVal adjust_ex As Boolean = True)

            CptSamples.Clear()

            For i As Integer = 0 To SoilLog.LogPoints.GetUpperBound(0)
                If SoilLog.LogPoints(i).SBTn > 0 Then
                    Try
                        Dim newPoint As CptPoint = New CptPoint
                        SoilLog.LogPoints(i).AdjustSoilProp(newPoint.LayerSoil, ProjParams, isCONE, adjust_x, adjust_ex)

                        ' SoilType 1 is treated as undrained: Eu takes the elastic modulus and
                        ' cohesion is reset to a stored constant. Other types get the drained
                        ' coefficient set.
                        If newPoint.LayerSoil.SoilType = 1 Then
                            newPoint.LayerSoil.IsUndrained = True
                            newPoint.LayerSoil.IsDrained = False
                            newPoint.LayerSoil.Coefh = BinaryResources.GetDouble(8)
                            newPoint.LayerSoil.Coefv = BinaryResources.GetDouble(9)
                            newPoint.LayerSoil.ModulusExponent = BinaryResources.GetDouble(9)

                            newPoint.LayerSoil.Eu = newPoint.LayerSoil.ElasticModulus
                            newPoint.LayerSoil.Cohesion = BinaryResources.GetDouble(8)
                        Else
                            newPoint.LayerSoil.Coefh = BinaryResources.GetDouble(9)
                            newPoint.LayerSoil.Coefv = BinaryResources.GetDouble(8)
                            newPoint.LayerSoil.ModulusExponent = BinaryResources.GetDouble(22)
                        End If

                        ' Cohesion and undrained strength are both scaled by GetDouble(9) /
                        ' ProjParams.Offset, after the type-specific cohesion reset above.
                        newPoint.LayerSoil.Cohesion *= (BinaryResources.GetDouble(9) / ProjParams.Offset)
                        newPoint.LayerSoil.UndrainedShearStrength *= (BinaryResources.GetDouble(9) / ProjParams.Offset)

                        newPoint.LayerSoil.Model = 0
                        newPoint.LayerSoil.SpringType = newPoint.LayerSoil.SpringType
                        newPoint.LayerSoil.EurRatio = BinaryResources.GetDouble(43)
                        Dim Bcf_enfactor As Integer = 1
                        Dim Bstyle As Integer = 1
                        Dim Bprefac As Double = BinaryResources.GetDouble(9)

                        ' Bond factors by type: SoilType 1 uses factor 3 and style 2 for the
                        ' estimate, types 3 and 2 change only the prefactor, and all other types
                        ' keep the defaults.
                        Select Case newPoint.LayerSoil.SoilType
                            Case 1
                                Bcf_enfactor = 3
                                Bstyle = 2
                            Case 3
                                Bprefac = BinaryResources.GetDouble(1596)
                            Case 2
                                Bprefac = BinaryResources.GetDouble(2)
                        End Select

                        ' The bond is the prefactor times the Bustamante bond for the PL value
                        ' estimated from the log point's mean N60.
                        Dim unNSPT As Double = SoilLog.LogPoints(i).MeanN60
                        Dim unPL As Double = EarthPressure.EstimatePLfromSPT(unNSPT, ProjParams.UnitSystem, Bstyle)
                        newPoint.LayerSoil.Bond = Bprefac * EarthPressure.Soil_EST_BondPL_Bustamante(unPL, ProjParams.UnitSystem, Bcf_enfactor)

                        newPoint.StartDepth = SoilLog.LogPoints(i).StartDepth
                        newPoint.EndDepth = SoilLog.LogPoints(i).EndDepth
                        newPoint.ConeResistance = SoilLog.LogPoints(i).Correlations.ConeResistance
                        newPoint.SleeveFriction = SoilLog.LogPoints(i).Correlations.SleeveFriction

                        ' The cone readings are stored on the point and also on its soil, so the
                        ' soil carries them too.
                        newPoint.LayerSoil.qC = newPoint.ConeResistance
                        newPoint.LayerSoil.qS = newPoint.SleeveFriction

                        CptSamples.Add(newPoint)
                    Catch ex As Exception
                    End Try
                End If
            Next

            ' In a single-line If, every statement after Then belongs to the If. Both depths are
            ' therefore set only when samples exist; otherwise the previous depths remain.
            If CptSamples.Count > 0 Then StartDepth = CptSamples(0).StartDepth : EndDepth = CptSamples(CptSamples.Count - 1).EndDepth
        End Sub
        ''' <summary>
        ''' Splits CptSamples into profiles of consecutive samples with the same SoilType, each
        ''' averaged without rounding. For example, types 1,1,2,2,2,1 give profiles over samples
        ''' 0–1, 2–4 and 5. An exception ends the grouping, and the profiles already built stay in
        ''' OUTPUT.
        ''' </summary>
        Public Sub SetSimilarSoilTypeLayers(ByRef OUTPUT As List(Of SoilProfile), ByRef ProjParams As ProjectInfoHelper.ProjectInfo2)
            OUTPUT.Clear()

            Dim i As Integer
            Try
                For i = 0 To CptSamples.Count - 1
                    Dim nextI As Integer = FindNextLastSimilarSLtype(i)
                    Dim TempProf As SoilProfile = New SoilProfile()

                    TempProf.StartDepth = CptSamples(i).StartDepth
                    TempProf.EndDepth = CptSamples(nextI).EndDepth
                    For j As Integer = i To nextI
                        TempProf.CptSamples.Add(CptSamples(j))
                    Next
                    TempProf.Soil = TempProf.SetAverageSoilProperties(ProjParams, False)
                    OUTPUT.Add(TempProf)

                    ' Jumping the loop variable to the run's end lets Next move on to the first
                    ' sample of the following run.
                    i = nextI
                Next

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Drops every profile whose Thickness is at or below minThick, without merging, so the
        ''' neighbours keep their own depths. Walking backwards keeps unvisited indexes valid after
        ''' each RemoveAt.
        ''' </summary>
        Public Sub RemoveMergeOddLayers(ByRef Input As List(Of SoilProfile), ByRef minThick As Double)

            If Input.Count > 0 Then
                For i As Integer = Input.Count - 1 To 0 Step -1
                    If Input(i).Thickness <= minThick Then
                        If Input.Count > 0 Then
                            Input.RemoveAt(i)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes profiles at or below minThick. When the preceding profile is no thicker than
        ''' twiceMinThick, the two are first merged into that preceding slot. Because the walk is
        ''' backwards, a merged profile is checked again on the next step, so a chain of thin layers
        ''' can collapse into one. ext_LLoffsetZ and ProjParams are only passed on to
        ''' MergeCPTprofilers.
        ''' </summary>
        Public Sub RemoveMergeOddLayers(ByRef Input As List(Of SoilProfile), ByRef minThick As Double, ByRef twiceMinThick As Double, ByRef ext_LLoffsetZ As Double, ByRef ProjParams As ProjectInfoHelper.ProjectInfo2)
            If Input.Count > 0 Then
                For i As Integer = Input.Count - 1 To 0 Step -1
                    If Input(i).Thickness <= minThick Then
                        If (Input.Count > 0) AndAlso i >= 0 Then
                            If i >= 1 AndAlso Input(i - 1).Thickness <= twiceMinThick Then
                                ' With SurroundingSameType False, the merged profile gets the
                                ' combined samples and depths but keeps its constructor-default
                                ' Soil, which ResetSoilsToRankine then resets.
                                Input(i - 1) = MergeCPTprofilers(Input(i - 1), Input(i), ext_LLoffsetZ, ProjParams, False)
                            End If
                            Input.RemoveAt(i)
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the index of the last sample in the run of equal SoilType that starts at i_. For
        ''' example, types 1,1,2 with i_ 0 give 1. The last index is returned when the run reaches
        ''' the end of the list.
        ''' </summary>
        Public Function FindNextLastSimilarSLtype(ByRef i_ As Integer) As Integer
            Dim k_ As Integer = i_

            If i_ = CptSamples.Count - 1 Then Return i_

            For k As Integer = i_ + 1 To CptSamples.Count - 1
                If CptSamples(k).LayerSoil.SoilType <> CptSamples(i_).LayerSoil.SoilType Then
                    k_ = k - 1
                    Return k_
                End If
            Next
            k_ = CptSamples.Count - 1
            Return k_
        End Function
        ''' <summary>
        ''' Combines two profiles. The one with the greater StartDepth contributes all its samples
        ''' first; then the other's samples are added if their StartDepth is not beyond the end of
        ''' that first profile's last sample. The start depth comes from the first profile and the
        ''' end depth from the other. The first profile must hold at least one sample, or indexing
        ''' its last sample throws.
        ''' </summary>
        Public Function MergeCPTprofilers(ByRef ref_LP_A As SoilProfile, ByRef ref_LP_b As SoilProfile, ByRef ext_LLoffsetZ As Double, ByRef ReAverageParams As ProjectInfoHelper.ProjectInfo2, Optional ByRef SurroundingSameType As Boolean = False) As SoilProfile

            Dim OUTPUT As SoilProfile = New SoilProfile
            Dim ext_DepthOverLap As Double

            If ref_LP_A.StartDepth > ref_LP_b.StartDepth Then
                OUTPUT.CptSamples.AddRange(ref_LP_A.CptSamples)
                ext_DepthOverLap = ref_LP_A.CptSamples(ref_LP_A.CptSamples.Count - 1).EndDepth
                For k As Integer = 0 To ref_LP_b.CptSamples.Count - 1
                    If ref_LP_b.CptSamples(k).StartDepth <= ext_DepthOverLap Then
                        OUTPUT.CptSamples.Add(ref_LP_b.CptSamples(k))
                    End If
                Next
                OUTPUT.StartDepth = ref_LP_A.StartDepth
                OUTPUT.EndDepth = ref_LP_b.EndDepth
            Else
                OUTPUT.CptSamples.AddRange(ref_LP_b.CptSamples)
                ext_DepthOverLap = ref_LP_b.CptSamples(ref_LP_b.CptSamples.Count - 1).EndDepth
                For k As Integer = 0 To ref_LP_A.CptSamples.Count - 1
                    If ref_LP_A.CptSamples(k).StartDepth <= ext_DepthOverLap Then
                        OUTPUT.CptSamples.Add(ref_LP_A.CptSamples(k))
                    End If
                Next
                OUTPUT.StartDepth = ref_LP_b.StartDepth
                OUTPUT.EndDepth = ref_LP_A.EndDepth
            End If


            'Redo SL parameters for new layer if similar layers go other side and are same type.
            If SurroundingSameType = True Then
                ' With SurroundingSameType, the merged samples are re-averaged. When either input
                ' is SoilType 1, the clay's strength and angle are blended with the other
                ' profile's by thickness, and the result takes the other profile's type. If both
                ' are type 1, the second block runs last and decides.
                OUTPUT.Soil = OUTPUT.SetAverageSoilProperties(ReAverageParams, False)

                If (ref_LP_A.Soil.SoilType = 1) Or (ref_LP_b.Soil.SoilType = 1) Then
                    If ref_LP_A.Soil.SoilType = 1 Then
                        OUTPUT.Soil.Cohesion = AverageSLclayC(ref_LP_A, ref_LP_b)
                        OUTPUT.Soil.SoilType = ref_LP_b.Soil.SoilType
                        OUTPUT.Soil.FrictionAngle = AverageSLclayPHI(ref_LP_A, ref_LP_b)
                    End If
                    If ref_LP_b.Soil.SoilType = 1 Then
                        OUTPUT.Soil.Cohesion = AverageSLclayC(ref_LP_b, ref_LP_A)
                        OUTPUT.Soil.SoilType = ref_LP_A.Soil.SoilType
                        OUTPUT.Soil.FrictionAngle = AverageSLclayPHI(ref_LP_b, ref_LP_A)
                    End If
                End If
            End If

            ' The Rankine reset runs in every case, on whichever Soil the profile holds.
            EarthPressure.ResetSoilsToRankine(OUTPUT.Soil)

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Thickness-weighted blend of the clay's undrained strength, scaled by GetDouble(17), with
        ''' the other profile's cohesion: (k·Su_A·t_A + c_B·t_B)/(t_A + t_B). For example, t_A 1 and
        ''' t_B 3 give the clay term a quarter of the weight. A zero total thickness gives NaN.
        ''' </summary>
        Public Function AverageSLclayC(ByRef ref_LP_A As SoilProfile, ByRef ref_LP_b As SoilProfile) As Double
            Return ((BinaryResources.GetDouble(17) * ref_LP_A.Soil.UndrainedShearStrength * Math.Abs(ref_LP_A.EndDepth - ref_LP_A.StartDepth)) + (ref_LP_b.Soil.Cohesion * Math.Abs(ref_LP_b.EndDepth - ref_LP_b.StartDepth))) / (Math.Abs(ref_LP_A.EndDepth - ref_LP_A.StartDepth) + Math.Abs(ref_LP_b.EndDepth - ref_LP_b.StartDepth))
        End Function
        ''' <summary>
        ''' Same weighting applied to friction angle, with the clay's angle scaled by GetDouble(1).
        ''' </summary>
        Public Function AverageSLclayPHI(ByRef ref_LP_A As SoilProfile, ByRef ref_LP_b As SoilProfile) As Double
            Return ((BinaryResources.GetDouble(1) * ref_LP_A.Soil.FrictionAngle * Math.Abs(ref_LP_A.EndDepth - ref_LP_A.StartDepth)) + (ref_LP_b.Soil.FrictionAngle * Math.Abs(ref_LP_b.EndDepth - ref_LP_b.StartDepth))) / (Math.Abs(ref_LP_A.EndDepth - ref_LP_A.StartDepth) + Math.Abs(ref_LP_b.EndDepth - ref_LP_b.StartDepth))
        End Function
        ''' <summary>
        ''' Walks backwards so inserted pieces never shift profiles still to be visited. A clay
        ''' profile is replaced only when its split gives more than one piece. minThick arrives in
        ''' SplitCPTclayProfile as the Su band factor and clayminThickness as the length limit.
        ''' </summary>
        Public Sub SplitCPTclayProfiles(ByRef Input As List(Of SoilProfile), ByRef minThick As Double, ByRef clayminThickness As Double, ByRef LLoffsetZ As Double, ByRef ProjParams As ProjectInfoHelper.ProjectInfo2)
            For i As Integer = Input.Count - 1 To 0 Step -1
                If Input(i).Soil.SoilType = 1 Then
                    Dim TempArr As List(Of SoilProfile) = New List(Of SoilProfile)
                    TempArr = Input(i).SplitCPTclayProfile(minThick, clayminThickness, LLoffsetZ, ProjParams)

                    If TempArr.Count > 1 Then
                        Input.RemoveAt(i)
                        Input.InsertRange(i, TempArr)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Cuts this clay profile where undrained strength changes. Su values at or below the
        ''' threshold get a default. Moving averages over N_pts samples are built forward, then
        ''' backward for the tail, and runs whose values stay within ref_minLYRthickness × a
        ''' starting average become pieces. A piece thinner than ref_minLYRthicknessX2 is not
        ''' emitted; its samples roll into the next piece. Needs at least one sample.
        ''' </summary>
        Public Function SplitCPTclayProfile(ByRef ref_minLYRthickness As Double, ByRef ref_minLYRthicknessX2 As Double, ByRef LLoffsetZ As Double, ByRef ext_ProjParams As ProjectInfoHelper.ProjectInfo2) As List(Of SoilProfile)
            Dim OUTPUT As List(Of SoilProfile) = New List(Of SoilProfile)

            ' Window length in samples: the split length divided by the first sample's thickness,
            ' converted to Integer with rounding (e.g. 1.5 / 0.02 = 75), and never less than 2.
            Dim N_pts As Integer = ref_minLYRthicknessX2 / (CptSamples(0).EndDepth - CptSamples(0).StartDepth)

            N_pts = Math.Max(N_pts, 2)

            If N_pts > 0 Then
                Dim C_SU As Double = Soil.UndrainedShearStrength
                Dim N_CPTS As Integer = CptSamples.Count - 1

                Dim Array_avgSu As List(Of Double) = New List(Of Double)
                Dim Array_SU As List(Of Double) = New List(Of Double)
                Dim NR_STARTi As Integer
                Dim NR_ENDi As Integer
                Dim NR_LASTi As Integer

                Dim default_SUvalue As Double = BinaryResources.GetDouble(443)
                ' The default Su is a stored constant, or, for unit systems above 1, LLoffsetZ
                ' scaled by GetDouble(83).
                If ext_ProjParams.UnitSystem > 1 Then default_SUvalue = LLoffsetZ * BinaryResources.GetDouble(83)

                For i As Integer = 0 To N_CPTS
                    If CptSamples(i).LayerSoil.UndrainedShearStrength > BinaryResources.GetDouble(8) Then
                        Array_SU.Add(CptSamples(i).LayerSoil.UndrainedShearStrength)
                    Else
                        Array_SU.Add(default_SUvalue)
                    End If
                Next

                ' Forward averages span indexes i to i + N_pts, clipped to the last index. For
                ' example, 10 samples with N_pts 3 give windows starting at 0 through 6.
                For i As Integer = 0 To System.Math.Max(N_CPTS - N_pts, 0)
                    NR_ENDi = Array_SU.Count - 1
                    NR_ENDi = Math.Min((i + N_pts), NR_ENDi)
                    Dim C_average As Double = GeometryHelpers.List_FindAverage(Array_SU, i, NR_ENDi)
                    Array_avgSu.Add(C_average)
                Next
                ' Backward averages for the tail are appended after the forward ones, and only
                ' when above the threshold. For example, 10 samples with N_pts 3 add the windows
                ' ending at 9, 8 and 7.
                For i As Integer = N_CPTS To System.Math.Max(N_CPTS - N_pts + 1, 1) Step -1
                    Dim C_average As Double = GeometryHelpers.List_FindAverage(Array_SU, System.Math.Max(i - N_pts, 0), i)
                    If C_average > BinaryResources.GetDouble(8) Then
                        Array_avgSu.Add(C_average)
                    End If
                Next
                NR_STARTi = 0
                N_CPTS = Array_avgSu.Count - 1

                For i As Integer = 0 To N_CPTS
                    Try
                        Dim C_SUc As Double = Array_avgSu(i) * ref_minLYRthickness
                        Dim tempCP As SoilProfile = New SoilProfile
                        ' The band is Array_avgSu(i) times ref_minLYRthickness. The run is first
                        ' extended along the averages, then from there along the raw Su values;
                        ' NR_LASTi is the last sample of the piece.
                        NR_ENDi = ListFindLastNextNumberWithinRange(Array_avgSu, i, Array_avgSu(i), C_SUc)
                        NR_LASTi = ListFindLastNextNumberWithinRange(Array_SU, NR_ENDi, Array_avgSu(i), C_SUc)
                        ' SetFromExisting copies samples NR_STARTi to NR_LASTi. An index past the
                        ' sample list throws, and the catch skips this step.
                        tempCP = SetFromExisting(NR_STARTi, NR_LASTi, ext_ProjParams)

                        ' SetFromExisting leaves the depths unset, so they are taken from the
                        ' copied samples before Thickness is checked.
                        tempCP.ResetDepths()
                        If tempCP.Thickness >= ref_minLYRthicknessX2 Then
                            OUTPUT.Add(tempCP)
                            NR_STARTi = NR_LASTi + 1
                        End If

                        ' Continuing from NR_LASTi makes Next resume after the piece. A thin piece
                        ' does not move NR_STARTi, so its samples join the next piece.
                        i = NR_LASTi
                        If i = N_CPTS Then Exit For
                    Catch ex As Exception
                    End Try
                Next
            End If

            If OUTPUT.Count > 0 Then
                Dim lastIndex As Integer = OUTPUT.Count - 1
                ' The final piece is stretched to the parent profile's EndDepth, so the pieces
                ' reach the original bottom.
                OUTPUT(lastIndex).EndDepth = EndDepth
            End If

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Builds a new profile from deep copies of samples ext_LayerSta to ext_LayerEnd and
        ''' averages them without rounding. StartDepth and EndDepth are not set here.
        ''' </summary>
        Public Function SetFromExisting(ByRef ext_LayerSta As Integer, ByRef ext_LayerEnd As Integer, ByRef ext_ProjParams As ProjectInfoHelper.ProjectInfo2) As SoilProfile
            Dim OUTPUT As SoilProfile = New SoilProfile

            For k As Integer = ext_LayerSta To ext_LayerEnd
                Dim tempCP As CptPoint = New CptPoint
                CptSamples(k).Copy(tempCP)
                OUTPUT.CptSamples.Add(tempCP)
            Next

            OUTPUT.Soil = OUTPUT.SetAverageSoilProperties(ext_ProjParams, False)

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Scans forward from NR_STARTi and returns the index before the first value that fails
        ''' VAL_IsWithinTolerance against minus with band plus. It returns NR_STARTi when the very
        ''' next value fails and the last index when none fails; e.g. passes at 3 and 4 then a
        ''' failure at 5 give 4.
        ''' </summary>
        Public Function ListFindLastNextNumberWithinRange(ByRef Input As List(Of Double), ByRef NR_STARTi As Integer, ByRef minus As Double, ByRef plus As Double) As Integer

            ListFindLastNextNumberWithinRange = NR_STARTi
            For k As Integer = NR_STARTi + 1 To Input.Count - 1
                If GeometryHelpers.VAL_IsWithinTolerance(Input(k), minus, plus) = False Then
                    Return k - 1
                End If
            Next
            Return Input.Count - 1
        End Function
        ''' <summary>
        ''' With no samples, the depths are left unchanged.
        ''' </summary>
        Public Sub ResetDepths()
            If CptSamples.Count <> 0 Then
                StartDepth = CptSamples(0).StartDepth
                EndDepth = CptSamples(CptSamples.Count - 1).EndDepth
            End If
        End Sub
        ''' <summary>
        ''' Builds the profile's soil. It copies the sample at index CInt((Count − 1) /
        ''' GetDouble(11)) as the base, then overwrites the strength, stiffness, weight and CPT
        ''' fields with plain sample averages. Optional rounding runs before the Rankine
        ''' coefficients are derived, and each variability flag reflects that property's standard
        ''' deviation. Needs at least one sample.
        ''' </summary>
        Public Function SetAverageSoilProperties(ByRef projParams As ProjectInfoHelper.ProjectInfo2, Optional ByVal ROUND2tenths As Boolean = True) As EarthPressure.SoilLayer2

            Dim OUTPUT As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)

            Dim Iqbaln60 As Integer = CptSamples.Count - 1
            Iqbaln60 = CInt(Iqbaln60 / BinaryResources.GetDouble(11))  'Set n60 at a greater depth in the CPT profile
            CptSamples(Iqbaln60).LayerSoil.CopyTo(OUTPUT, False, False)

            OUTPUT.FrictionAngle = ReturnAveragePHI()

            OUTPUT.FRpeak = ReturnAveragePHIpeak()

            OUTPUT.ConstantVolumeFrictionAngle = ReturnAveragePHIcv()
            ' As in SynthesizeSoil, the averaged constant-volume angle is replaced by one derived
            ' from the averaged peak angle. For non-clay types it is replaced again below.
            OUTPUT.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(OUTPUT.FRpeak * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(83)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)

            OUTPUT.ElasticModulus = ReturnAverageE()

            OUTPUT.UndrainedShearStrength = ReturnAverageSu()

            OUTPUT.Cohesion = ReturnAverageC()

            OUTPUT.OCR = ReturnAverageOCR()

            OUTPUT.KoNormallyConsolidated = ReturnAverageKoNC()

            OUTPUT.UnitWeightTotal = ReturnAverageGT()

            OUTPUT.UnitWeightDry = ReturnAverageGD()

            OUTPUT.PoissonRatio = ReturnAverageV()

            OUTPUT.qC = ReturnAverage_qc()
            OUTPUT.qS = ReturnAverage_fs()
            OUTPUT.nSPT = ReturnAverage_Nspt()

            ' Types other than 1 use the averaged friction angle as their constant-volume angle.
            If OUTPUT.SoilType <> 1 Then
                OUTPUT.ConstantVolumeFrictionAngle = OUTPUT.FrictionAngle
                OUTPUT.FRpeak = OUTPUT.FRpeak
            End If

            ' Rounding comes before the Rankine coefficients so they match the stored angles.
            ' Strengths round to projParams.Style decimals.
            If ROUND2tenths = True Then
                OUTPUT.FrictionAngle = Math.Round(OUTPUT.FrictionAngle, 1)
                OUTPUT.ConstantVolumeFrictionAngle = Math.Round(OUTPUT.ConstantVolumeFrictionAngle, 1)
                OUTPUT.FRpeak = Math.Round(OUTPUT.FRpeak, 1)
                OUTPUT.UnitWeightDry = Math.Round(OUTPUT.UnitWeightDry, 1)
                OUTPUT.UnitWeightTotal = Math.Round(OUTPUT.UnitWeightTotal, 1)
                OUTPUT.UndrainedShearStrength = Math.Round(OUTPUT.UndrainedShearStrength, projParams.Style)
                OUTPUT.Cohesion = Math.Round(OUTPUT.Cohesion, projParams.Style)
                OUTPUT.ElasticModulus = Math.Round(OUTPUT.ElasticModulus, 0)
                OUTPUT.OCR = Math.Round(OUTPUT.OCR, 2)
            End If

            OUTPUT.ActiveCoefficientCv = EarthPressure.Rankine_Ka(OUTPUT.ConstantVolumeFrictionAngle, False)
            OUTPUT.RankineActiveCoefficient = EarthPressure.Rankine_Ka(OUTPUT.FRpeak, False)
            OUTPUT.PassiveCoefficientCv = EarthPressure.Rankine_Kp(OUTPUT.ConstantVolumeFrictionAngle, False)
            OUTPUT.RankinePassiveCoefficient = EarthPressure.Rankine_Kp(OUTPUT.FRpeak, False)

            ' Each flag is set when the standard deviation of that property over the samples
            ' differs from GetDouble(8).
            OUTPUT.VAR_C = Not (ReturnStandardDevC() = BinaryResources.GetDouble(8))
            OUTPUT.VAR_Su = Not (ReturnStandardDevSu() = BinaryResources.GetDouble(8))
            OUTPUT.VAR_FR = Not (ReturnStandardDevPHI() = BinaryResources.GetDouble(8))
            OUTPUT.VAR_E = Not (ReturnStandardDevE() = BinaryResources.GetDouble(8))

            ' Reaction constants: kReese switches with the unit system, and SoilType 5 below
            ' overrides Krm.
            OUTPUT.Krm = BinaryResources.GetDouble(817)
            OUTPUT.kReese = BinaryResources.GetDouble(97)
            If projParams.UnitSystem > 1 Then OUTPUT.kReese = BinaryResources.GetDouble(1673)

            Dim strType As String
            Dim StrName As String
            ' Sets the name, description prefix and PYmodel by SoilType. For types not listed,
            ' PYmodel stays as copied from the base sample.
            Select Case OUTPUT.SoilType
                Case 0
                    strType = "clpt"
                    StrName = "CPTcl"
                    OUTPUT.PYmodel = 0
                Case 2
                    strType = "sndFe"
                    StrName = "CPTsn"
                    OUTPUT.PYmodel = 2
                Case 4
                    strType = "organ"
                    StrName = "organ"
                    OUTPUT.PYmodel = 0
                Case 3
                    strType = "sandB"
                    StrName = "CPTsBe"
                    OUTPUT.PYmodel = 0
                Case 5
                    strType = "sildB"
                    strType = "sands"
                    OUTPUT.PYmodel = 5
                    OUTPUT.Krm = BinaryResources.GetDouble(454)
                Case 1
                    strType = "siltM"
                    StrName = "sandMx"

                    OUTPUT.PYmodel = BinaryResources.GetInt(17)
                    OUTPUT.e50 = BinaryResources.GetDouble(456)
            End Select
            OUTPUT.Name = StrName

            ' The description ends with the profile's depth range rounded to two decimals, so
            ' StartDepth and EndDepth should be set before this is called.
            OUTPUT.Description = strType & "LAYER" & " " & "FR" & "=" &
                Math.Round(StartDepth, 2) & "-" & Math.Round(EndDepth, 2)

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Returns a clone whose friction angle, cohesion, modulus and, for SoilType 1, undrained
        ''' strength are replaced by StatisticsHelper.xAtCumulativeDensityFunction. That function
        ''' takes the value, its variability flag and the probability ref_stDev / GetDouble(88), and
        ''' lower bounds are applied afterwards.
        ''' </summary>
        Public Function SetWithNormalStatRange(ByRef ref_SoilParam As EarthPressure.SoilLayer2, ByRef ref_stDev As Double) As EarthPressure.SoilLayer2
            Dim OUTPUT As EarthPressure.SoilLayer2 = ref_SoilParam.Clone(False, False)
            Dim probablePercent As Double = ref_stDev / BinaryResources.GetDouble(88)
            OUTPUT.FrictionAngle = StatisticsHelper.xAtCumulativeDensityFunction(ref_SoilParam.FrictionAngle, ref_SoilParam.VAR_FR, probablePercent)
            OUTPUT.FrictionAngle = Math.Max(OUTPUT.FrictionAngle, BinaryResources.GetDouble(8))

            OUTPUT.Cohesion = StatisticsHelper.xAtCumulativeDensityFunction(OUTPUT.Cohesion, ref_SoilParam.VAR_C, probablePercent)
            OUTPUT.Cohesion = Math.Max(OUTPUT.Cohesion, BinaryResources.GetDouble(8))

            If OUTPUT.SoilType = 1 Then
                OUTPUT.UndrainedShearStrength = StatisticsHelper.xAtCumulativeDensityFunction(OUTPUT.UndrainedShearStrength, ref_SoilParam.VAR_Su, probablePercent)
                OUTPUT.UndrainedShearStrength = Math.Max(OUTPUT.UndrainedShearStrength, OUTPUT.UndrainedShearStrength / BinaryResources.GetDouble(43))
            End If

            OUTPUT.ElasticModulus = StatisticsHelper.xAtCumulativeDensityFunction(OUTPUT.ElasticModulus, ref_SoilParam.VAR_E, probablePercent)
            OUTPUT.ElasticModulus = Math.Max(OUTPUT.ElasticModulus, BinaryResources.GetDouble(8))

            Return OUTPUT
        End Function
        ''' <summary>
        ''' Every average helper below gives each sample equal weight, whatever the sample's
        ''' thickness.
        ''' </summary>
        Public Function ReturnAveragePHI() As Double
            Dim Array_phi As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_phi.Add(CptSamples(i).LayerSoil.FrictionAngle)
            Next
            Return GeometryHelpers.List_FindAverage(Array_phi)
        End Function
        ''' <summary>
        ''' Standard deviation of the sample friction angles, used for the VAR_FR flag.
        ''' </summary>
        Public Function ReturnStandardDevPHI() As Double
            Dim Array_phi As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_phi.Add(CptSamples(i).LayerSoil.FrictionAngle)
            Next
            Return StatisticsHelper.GetStandardDeviation(Array_phi)
        End Function
        Public Function ReturnAveragePHIcv() As Double
            Dim Array_phi As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_phi.Add(CptSamples(i).LayerSoil.ConstantVolumeFrictionAngle)
            Next
            Return GeometryHelpers.List_FindAverage(Array_phi)
        End Function
        Public Function ReturnAveragePHIpeak() As Double
            Dim Array_phi As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_phi.Add(CptSamples(i).LayerSoil.FRpeak)
            Next
            Return GeometryHelpers.List_FindAverage(Array_phi)
        End Function
        ''' <summary>
        ''' Average total unit weight; it becomes UnitWeightTotal and is what ProfileMatches
        ''' compares first.
        ''' </summary>
        Public Function ReturnAverageGT() As Double
            Dim Array_gt As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_gt.Add(CptSamples(i).LayerSoil.UnitWeightTotal)
            Next
            Return GeometryHelpers.List_FindAverage(Array_gt)
        End Function
        Public Function ReturnAverageGD() As Double
            Dim Array_gd As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_gd.Add(CptSamples(i).LayerSoil.UnitWeightDry)
            Next
            Return GeometryHelpers.List_FindAverage(Array_gd)
        End Function
        ''' <summary>
        ''' Average modulus; ProfileMatches also checks it and IntegrateSoilxThickness weights it.
        ''' </summary>
        Public Function ReturnAverageE() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.ElasticModulus)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnAverageOCR() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.OCR)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnAverageKoNC() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.KoNormallyConsolidated)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        ''' <summary>
        ''' Averages the samples' stored values as they are; the substitution of a default for low
        ''' Su happens only inside SplitCPTclayProfile.
        ''' </summary>
        Public Function ReturnAverageSu() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.UndrainedShearStrength)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnAverageC() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.Cohesion)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnAverageV() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.PoissonRatio)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnStandardDevC() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.Cohesion)
            Next
            Return StatisticsHelper.GetStandardDeviation(Array_soilPar)
        End Function
        Public Function ReturnStandardDevSu() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.UndrainedShearStrength)
            Next
            Return StatisticsHelper.GetStandardDeviation(Array_soilPar)
        End Function
        Public Function ReturnStandardDevE() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.ElasticModulus)
            Next
            Return StatisticsHelper.GetStandardDeviation(Array_soilPar)
        End Function
        ''' <summary>
        ''' Reads the point's ConeResistance rather than the copy on LayerSoil.
        ''' </summary>
        Public Function ReturnAverage_qc() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).ConeResistance)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        Public Function ReturnAverage_fs() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).SleeveFriction)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        ''' <summary>
        ''' Averages the nSPT carried on each sample's soil.
        ''' </summary>
        Public Function ReturnAverage_Nspt() As Double
            Dim Array_soilPar As List(Of Double) = New List(Of Double)
            For i As Integer = 0 To CptSamples.Count - 1
                Array_soilPar.Add(CptSamples(i).LayerSoil.nSPT)
            Next
            Return GeometryHelpers.List_FindAverage(Array_soilPar)
        End Function
        ''' <summary>
        ''' Labels each boring layer's soil with the SBTn mix of the log points that fall in it.
        ''' Each point's elevation is Layers(1).EL minus its start depth plus a GetDouble(241)
        ''' offset, and LayerIndexAtEL maps it to a layer. Only layers above index 0 and points with
        ''' a positive SBTn are counted. Needs at least two boring layers.
        ''' </summary>
        Public Shared Sub GenerateDetailedSoilDescriptionForBoringSoils(ByRef ref_soilContourBoring As BoringHelpers.Boring, ByRef ref_Boring As CptAnalysis.CptSounding, ByRef ref_soilParamList As List(Of EarthPressure.SoilLayer2), ByRef ref_PrjSettings As ProjectInfoHelper.ProjectInfo2)
            If ref_Boring Is Nothing OrElse ref_Boring.LogPoints Is Nothing Then Exit Sub

            Dim layerSoilNtypeCounts As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))

            For n As Integer = 0 To ref_Boring.LogPoints.GetUpperBound(0)
                Dim elevationIndex As Integer = SurfaceLineModule.LayerIndexAtEL(ref_soilContourBoring, ref_soilContourBoring.Layers(1).EL - (ref_Boring.LogPoints(n).StartDepth + BinaryResources.GetDouble(241)))
                If elevationIndex > 0 Then
                    If ref_Boring.LogPoints(n).SBTn > 0 Then
                        If Not layerSoilNtypeCounts.ContainsKey(elevationIndex) Then
                            layerSoilNtypeCounts(elevationIndex) = New Dictionary(Of Integer, Integer)
                        End If
                        Dim SBTn As Integer = ref_Boring.LogPoints(n).SBTn
                        If layerSoilNtypeCounts(elevationIndex).ContainsKey(SBTn) Then
                            layerSoilNtypeCounts(elevationIndex)(SBTn) += 1
                        Else
                            layerSoilNtypeCounts(elevationIndex)(SBTn) = 1
                        End If
                    End If
                End If
            Next

            ' Counts per layer are sorted highest first; OrderByDescending is stable, so ties keep
            ' dictionary order.
            For Each kvp As KeyValuePair(Of Integer, Dictionary(Of Integer, Integer)) In layerSoilNtypeCounts
                Dim soilLayerIndex As Integer = kvp.Key
                Dim SBTnCounts As Dictionary(Of Integer, Integer) = kvp.Value
                Dim totalCount As Integer = SBTnCounts.Values.Sum()

                Dim sortedSBTn As List(Of KeyValuePair(Of Integer, Integer)) = SBTnCounts.OrderByDescending(Function(x) x.Value).ToList()
                ' Several layers can share one SoilTypeIndex, so the last layer processed sets
                ' that soil's description.
                Dim prSoilIndex As Integer = ref_soilContourBoring.Layers(soilLayerIndex).SoilTypeIndex
                Dim layerDescription As String = BuildLayerDescription(sortedSBTn, totalCount, ref_Boring)
                ref_soilParamList(prSoilIndex).Description = layerDescription

                Dim SoilDescription As String = EarthPressure.SoilLayer2.GetSoilDescriptionFromParameters(ref_soilParamList(prSoilIndex).SoilType, ref_soilParamList(prSoilIndex), ref_PrjSettings)
                ' A parameter-based description is appended after " -> " unless the text already
                ' contains it, ignoring case.
                If Not SoilDescription Is Nothing AndAlso Not ref_soilParamList(prSoilIndex).Description.ToLower.Contains(SoilDescription.ToLower) Then
                    ref_soilParamList(prSoilIndex).Description = ref_soilParamList(prSoilIndex).Description + " -> " + SoilDescription
                End If
            Next
        End Sub
        ''' <summary>
        ''' Starts with the most frequent SBTn. Other codes whose share reaches GetDouble(286) are
        ''' listed under "WITH ALATES", those reaching only GetDouble(69) under "WITH SLATES", and
        ''' the rest are left out. For example, counts 6, 3 and 1 of 10 give shares 0.6, 0.3 and 0.1
        ''' to test. "(MIXED)" is added when the dominant share is below GetDouble(17); sortedSBTn
        ''' must not be empty.
        ''' </summary>
        Private Shared Function BuildLayerDescription(ByVal sortedSBTn As List(Of KeyValuePair(Of Integer, Integer)),
                                               ByVal totalCount As Integer,
                                               ref_Boring As CptAnalysis.CptSounding) As String

            Dim description As New System.Text.StringBuilder()

            Dim dominantSBTn As Integer = sortedSBTn(0).Key
            Dim dominantPercentage As Double = CDbl(sortedSBTn(0).Value) / totalCount

            Dim DominantSoil As String = GetSimplifiedDescription(dominantSBTn, ref_Boring)
            description.Append(DominantSoil)

            Dim withLates As New List(Of String)
            Dim withSlates As New List(Of String)

            For i As Integer = 1 To sortedSBTn.Count - 1
                Dim sbtn As Integer = sortedSBTn(i).Key
                Dim percentage As Double = CDbl(sortedSBTn(i).Value) / totalCount

                If percentage >= BinaryResources.GetDouble(286) Then
                    withLates.Add(GetSimplifiedDescription(sbtn, ref_Boring))
                ElseIf percentage >= BinaryResources.GetDouble(69) Then
                    withSlates.Add(GetSimplifiedDescription(sbtn, ref_Boring))
                End If
            Next

            If withLates.Count > 0 Then
                description.Append(" WITH ALATES: " + String.Join(", ", withLates))
            End If

            If withSlates.Count > 0 Then
                description.Append(" WITH SLATES: " + String.Join(", ", withSlates))
            End If

            If dominantPercentage < BinaryResources.GetDouble(17) Then
                description.Append("(MIXED)")
            End If

            Return description.ToString()
        End Function
        ''' <summary>
        ''' Codes 1 to 9 map to fixed names, and any other code uses the log's own description
        ''' table. The raw text is fetched from the first log point for every code, so the log needs
        ''' at least one point.
        ''' </summary>
        Private Shared Function GetSimplifiedDescription(sbtn As Integer, ref_Boring As CptAnalysis.CptSounding) As String
            Dim rawDescription As String = ref_Boring.LogPoints(0).ReturnCPTsoilDescriptions(sbtn)

            Select Case sbtn
                Case 1
                    Return "Peat"
                Case 2
                    Return "Sand"
                Case 3
                    Return "Silt"
                Case 4
                    Return "Aggregate"
                Case 5
                    Return "Organic Clay"
                Case 6
                    Return "Clay"
                Case 7
                    Return "Silty Clay"
                Case 8
                    Return "Fine Sand"
                Case 9
                    Return "Sandy Silt"
                Case Else
                    Return rawDescription
            End Select

        End Function

    End Class
    ''' <summary>
    ''' Profiles of one sounding plus a parallel MatchedFlags array, used while grouping layers
    ''' across soundings.
    ''' </summary>
    Public Class BoringSoilGroup
        Public MatchedFlags() As Boolean
        Public Profiles As List(Of SoilProfile) = New List(Of SoilProfile)
        ''' <summary>
        ''' Call this after Profiles is set. ReDim creates one False flag per profile and discards
        ''' earlier flags; an empty list leaves MatchedFlags as Nothing.
        ''' </summary>
        Public Sub ResetMatched()
            Dim lastIndex As Integer = Me.Profiles.Count - 1
            If lastIndex >= 0 Then
                ReDim Me.MatchedFlags(lastIndex)
            Else
                Me.MatchedFlags = Nothing
            End If

        End Sub
    End Class
    ''' <summary>
    ''' One CPT log point with its derived soil, depth interval and cone readings.
    ''' </summary>
    Public Class CptPoint
        Public LayerSoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(False)
        Public StartDepth As Double
        Public EndDepth As Double
        ''' <summary>
        ''' SetFromCPTlog does not set this; Copy carries it over.
        ''' </summary>
        Public SourceIndex As Integer
        Public ConeResistance As Double

        Public SleeveFriction As Double
        ''' <summary>
        ''' ByRef lets a Nothing target be replaced by a new instance, which the caller's variable
        ''' then receives. The soil goes through CopyTo while the scalar fields are assigned
        ''' directly.
        ''' </summary>
        Public Sub Copy(ByRef C2 As CptPoint)
            If C2 Is Nothing Then
                C2 = New CptPoint
            End If
            LayerSoil.CopyTo(C2.LayerSoil, False, False)

            C2.StartDepth = StartDepth
            C2.EndDepth = EndDepth


            C2.SourceIndex = Me.SourceIndex
            C2.ConeResistance = Me.ConeResistance
            C2.SleeveFriction = SleeveFriction
        End Sub
    End Class
    ''' <summary>
    ''' Layers judged equivalent across soundings. GroupIndex stays -1 until
    ''' SetSoilsAndBoringsMultCPTS assigns it the SoilParam slot of the group's synthesized soil.
    ''' </summary>
    Public Class MatchGroup
        Public Members As List(Of LayerIndex) = New List(Of LayerIndex)
        Public GroupIndex As Integer = -1
    End Class
    ''' <summary>
    ''' Locates one profile: BoringIndex selects the sounding in CPTSts, and LayerNumber the profile
    ''' within it.
    ''' </summary>
    Public Structure LayerIndex
        Public BoringIndex As Integer
        Public LayerNumber As Integer
    End Structure
End Module
