' Builds and runs a combined pile-group and pile-cap analysis for one stage of a footing. Each
' pile's axial, helix and tip spring responses are scaled by group factors. Its X and Y lateral
' group multipliers are blended according to its plan angle, and a soil-pile model is assembled
' with water table, soil layers, pile properties, loads and prestress. The stage's group factors
' are then stored on each pile's results. A slab model is built from the cap outline, loaded with
' point, area, line, sidewall and earthquake loads, and given the pile models and springs.
' Optional raft soil springs are added before the finite-element solve, and mobilized soil
' stresses under the footing base are computed last.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' The per-pile lists and LoadSeries arrays (piles, pySettings, loadGroups and the five
        ''' factor arrays) are all read with the same index as footing.Piles, so each needs at least
        ''' footing.Piles.Count entries in the same pile order. Each series' Values is read at index
        ''' stage. Only trapezoidLoads may be Nothing or shorter.
        ''' </summary>
        Public Sub PerformPYAnalysisPilegroup(ByRef footing As FootingModule.Footing, ByRef stage As Integer, ByRef caseNumber As Integer, ByVal flag As Boolean, ByRef section As SummaryTableBuilder.DesignSection, ByRef piles As List(Of FootingModule.FootingPile), ByRef pySettings As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings), ByRef loadGroups As List(Of Loads.LoadGroup), ByRef trapezoidLoads As List(Of SummaryTableBuilder.LoadCalculator), ByRef lateralFactors As LoadAnalysis.LoadSeries(), ByRef axialFactors As LoadAnalysis.LoadSeries(), ByRef pyFactors As LoadAnalysis.LoadSeries(), ByRef factorsX As LoadAnalysis.LoadSeries(), ByRef factorsY As LoadAnalysis.LoadSeries(), ByRef raftCurve As MOD_HelicalPileResults.PYresponse, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settlementCalc As SoilStressUpdater.SettlementCalculator, ByRef raftValue As Double, ByRef raftFlag As Boolean, ByRef raftOption As Integer, ByRef raftMode As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim pathX As Double()
            Dim pathY As Double()
            Dim waterIndex As Integer
            Dim raftResult As Double
            Dim pileX As Double
            Dim slabModel As PileSlabAnalysis.SlabPileModel
            Dim pileXs As List(Of Single)
            Dim pileYs As List(Of Single)
            Dim unitFactor As Double
            Dim directionA As Double
            Dim directionB As Double
            Dim directionC As Double
            Dim maxLoadFactor As Double
            Dim includeUplift As Boolean
            Dim meshNodes As List(Of HelixPile.MeshNode)
            Dim headerText As String
            Dim elasticModulus As Double
            Dim poissonRatio As Double
            Dim unitWeight As Double
            Dim pileModels As New List(Of PileAnalysisModule2.PileModel)
            Dim soilCode As New SoilCodeDefaults.SoilCodeSet
            ' The code set is reset to defaults before the stage's user code is written over it,
            ' so no values from a previous use remain.
            Call SoilCodeDefaults.Reset_SoilCode(soilCode)
            Dim tempSection As SummaryTableBuilder.DesignSection = section
            Dim userCodeIndex As Integer = section.Return_UserCodeIndex()
            ' Fills soilCode for this stage; the earthquake coefficients, load factors and
            ' resistance factor read later all come from this filled set, so this call must stay
            ' ahead of them.
            tempSection.Return_TempUserCode(stage, userCodeIndex, soilCode)
            Dim eqX As Double = section.Return_EQx(stage, soilCode)
            Dim eqY As Double = section.Return_EQy(stage, soilCode)
            Dim eqZ As Double = section.Return_EQz(stage, soilCode)
            ' For a pile raft using pile method 0, free lengths are set automatically before any
            ' pile springs are built in the loop below.
            If footing.TreatAsPileRaft And footing.PileRaftPileMethod = 0 Then
                Call SetFreeLengthForInternalPilesAuto(stage, footing, section, soilLayers, axialFactors, project)
            End If
            For pileIndex As Integer = 0 To footing.Piles.Count - 1
                ' Adjusts this pile's lateral assumptions in pySettings, which are copied into the
                ' X and Y multipliers further down, so the adjustment must come first.
                Call AdjustPYfactorsForLatAnalysis(lateralFactors(pileIndex).Values, pySettings(pileIndex), stage, piles(pileIndex).Element.MyPile.GetLength())
                pileX = piles(pileIndex).Element.MyPile.X
                Dim surfacePoint As System.Drawing.Point = piles(pileIndex).Element.MyPile.PileSurfaceIntersect(stage, section)
                ' The pile's X is replaced by the X where the pile meets the ground surface; that
                ' point chooses the boring and the water elevation used for this pile.
                pileX = CDbl(surfacePoint.X)
                Dim boring As BoringHelpers.Boring = section.BoringAtX(pileX, stage, soilLayers)
                ' Non-helical piles read their properties from entry 0 of the HelicalAnchors table
                ' instead of their own index.
                Dim anchorIndex As Integer = piles(pileIndex).Element.MyPile.Index
                If piles(pileIndex).Element.MyPile.IsHelical = False Then
                    anchorIndex = 0
                End If
                'Add springs
                Call SetPileAxialPYspringsForOpenSees(stage, loadGroups(pileIndex), section, piles(pileIndex).Element.MyPile, pySettings(pileIndex), piles(pileIndex).Element.MyRes, True)
                'Adjust pile resonse for lateral group analysis
                If axialFactors(pileIndex).IsValid = True Then
                    ' IsValid decides which argument slot carries the stage factor: when valid,
                    ' the constant is divided by the factor in the second slot; otherwise the
                    ' factor goes in the first slot. Helix and tip adjustments below follow the
                    ' same pattern, so keep them consistent. A zero factor in the valid branch
                    ' gives an infinite Double, not an exception.
                    Call AdjustStressPointAxialPY(piles(pileIndex).Element.MyRes.StressPoints(stage), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / axialFactors(pileIndex).Values(stage), 0)
                Else
                    Call AdjustStressPointAxialPY(piles(pileIndex).Element.MyRes.StressPoints(stage), axialFactors(pileIndex).Values(stage), BinaryResources.GetDouble(9), 0)
                End If
                ' Piles without helix plates have MyPlates as Nothing and skip this block, but the
                ' tip plate below is still adjusted.
                If piles(pileIndex).Element.MyRes.MyPlates IsNot Nothing Then
                    For helixIndex As Integer = 0 To piles(pileIndex).Element.MyRes.MyPlates.GetUpperBound(0)
                        If pyFactors(pileIndex).IsValid = True Then
                            ' Compression and tension p-y responses of each helix get identical
                            ' scaling, so both directions stay in step.
                            Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyPlates(helixIndex).MyPY(stage), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / pyFactors(pileIndex).Values(stage), 0)
                            Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyPlates(helixIndex).MyPYtension(stage), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / pyFactors(pileIndex).Values(stage), 0)
                        Else
                            Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyPlates(helixIndex).MyPY(stage), pyFactors(pileIndex).Values(stage), BinaryResources.GetDouble(9), 0)
                            Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyPlates(helixIndex).MyPYtension(stage), pyFactors(pileIndex).Values(stage), BinaryResources.GetDouble(9), 0)
                        End If
                    Next
                End If
                ' MyTipPlate is dereferenced without a Nothing check, so every pile result needs a
                ' tip plate.
                If pyFactors(pileIndex).IsValid = True Then
                    Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyTipPlate.MyPY(stage), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) / pyFactors(pileIndex).Values(stage), 0)
                Else
                    Call AdjustPYresponseByFactors(piles(pileIndex).Element.MyRes.MyTipPlate.MyPY(stage), pyFactors(pileIndex).Values(stage), BinaryResources.GetDouble(9), 0)
                End If
                Dim pileSoilModel As New PileAnalysisModule2.PileModel
                Dim multipliersX As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                Dim multipliersY As New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
                ' Both direction multipliers start as copies of the same lateral assumptions and
                ' then receive direction-specific group factors.
                pySettings(pileIndex).LateralAssume.Copy(multipliersX)
                pySettings(pileIndex).LateralAssume.Copy(multipliersY)
                ' Piles whose plan angle differs from the constant GetDouble(8) get blended X and
                ' Y factors; otherwise factorsX and factorsY are applied unchanged.
                If piles(pileIndex).Element.AnglePlan <> BinaryResources.GetDouble(8) Then
                    Dim factorsAlongX As New List(Of Double)
                    Dim factorsAlongY As New List(Of Double)
                    ' The absolute value makes a pile rotated either way in plan receive the same
                    ' blend.
                    Dim planAngle As Double = Math.Abs(piles(pileIndex).Element.AnglePlan)
                    ' Four angle bands follow, each as wide as GetDouble(198). Within a band,
                    ' ratio runs from 0 to 1, and bands alternate between starting from the
                    ' original and the swapped factors. Example in this band with an X factor 0.8,
                    ' Y factor 0.6 and ratio 0.25: X gets 0.8+0.25*(0.6-0.8)=0.75, Y gets
                    ' 0.6+0.25*(0.8-0.6)=0.65.
                    If planAngle <= BinaryResources.GetDouble(198) Then
                        Dim ratio As Double = planAngle / BinaryResources.GetDouble(198)
                        ' Loops over factorsX's count, so factorsY must hold at least as many
                        ' values.
                        For valueIndex As Integer = 0 To factorsX(pileIndex).Values.Count - 1
                            factorsAlongX.Add(factorsX(pileIndex).Values(valueIndex) + ratio * (factorsY(pileIndex).Values(valueIndex) - factorsX(pileIndex).Values(valueIndex)))
                            factorsAlongY.Add(factorsY(pileIndex).Values(valueIndex) + ratio * (factorsX(pileIndex).Values(valueIndex) - factorsY(pileIndex).Values(valueIndex)))
                        Next
                    ElseIf planAngle <= BinaryResources.GetDouble(90) Then
                        ' This band starts from the swapped factors, so at its lower edge (ratio
                        ' 0) it matches the end of the first band (ratio 1), keeping the blend
                        ' continuous.
                        Dim ratio As Double = (planAngle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(198)
                        For valueIndex As Integer = 0 To factorsX(pileIndex).Values.Count - 1
                            factorsAlongX.Add(factorsY(pileIndex).Values(valueIndex) + ratio * (factorsX(pileIndex).Values(valueIndex) - factorsY(pileIndex).Values(valueIndex)))
                            factorsAlongY.Add(factorsX(pileIndex).Values(valueIndex) + ratio * (factorsY(pileIndex).Values(valueIndex) - factorsX(pileIndex).Values(valueIndex)))
                        Next
                    ElseIf planAngle <= BinaryResources.GetDouble(721) Then
                        ' Third band returns to the unswapped start, again matching the swapped
                        ' end of the band before it.
                        Dim ratio As Double = (planAngle - BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(198)
                        For valueIndex As Integer = 0 To factorsX(pileIndex).Values.Count - 1
                            factorsAlongX.Add(factorsX(pileIndex).Values(valueIndex) + ratio * (factorsY(pileIndex).Values(valueIndex) - factorsX(pileIndex).Values(valueIndex)))
                            factorsAlongY.Add(factorsY(pileIndex).Values(valueIndex) + ratio * (factorsX(pileIndex).Values(valueIndex) - factorsY(pileIndex).Values(valueIndex)))
                        Next
                    ElseIf planAngle <= BinaryResources.GetDouble(719) Then
                        ' Fourth band starts swapped once more. An angle beyond this band matches
                        ' no branch and both lists stay empty.
                        Dim ratio As Double = (planAngle - BinaryResources.GetDouble(721)) / BinaryResources.GetDouble(198)
                        For valueIndex As Integer = 0 To factorsX(pileIndex).Values.Count - 1
                            factorsAlongX.Add(factorsY(pileIndex).Values(valueIndex) + ratio * (factorsX(pileIndex).Values(valueIndex) - factorsY(pileIndex).Values(valueIndex)))
                            factorsAlongY.Add(factorsX(pileIndex).Values(valueIndex) + ratio * (factorsY(pileIndex).Values(valueIndex) - factorsX(pileIndex).Values(valueIndex)))
                        Next
                    End If
                    ' The blended lists are turned into direction-specific multipliers using the
                    ' stage and the pile length, the same way the unblended case does below.
                    Call AdjustPYfactorsForLatAnalysisXY(factorsAlongX, multipliersX, stage, piles(pileIndex).Element.MyPile.GetLength())
                    Call AdjustPYfactorsForLatAnalysisXY(factorsAlongY, multipliersY, stage, piles(pileIndex).Element.MyPile.GetLength())
                    pileSoilModel.inputGeneral(multipliersX, multipliersY, 0)
                Else
                    Call AdjustPYfactorsForLatAnalysisXY(factorsX(pileIndex).Values, multipliersX, stage, piles(pileIndex).Element.MyPile.GetLength())
                    Call AdjustPYfactorsForLatAnalysisXY(factorsY(pileIndex).Values, multipliersY, stage, piles(pileIndex).Element.MyPile.GetLength())
                    pileSoilModel.inputGeneral(multipliersX, multipliersY, 0)
                End If
                ' Water elevation is taken at the surface-intersection X found above, so piles
                ' under a sloping water line can get different levels.
                Dim waterLevel As Double = FlowBoundaryHelpers.Water_EL(stage, pileX, section, waterIndex)
                pileSoilModel.addWaterTable(waterLevel, section.Water.Height, section.ProjectInfo)
                ' Boring layers are numbered from 1. Each layer's bottom is the next layer's top
                ' elevation, and the last layer extends down to the fixed value GetFloat(62).
                For layerIndex As Integer = 1 To boring.Nlayers
                    Dim layerTop As Single = CSng(boring.EL(layerIndex))
                    Dim layerBottom As Single
                    If layerIndex = boring.Nlayers Then
                        layerBottom = BinaryResources.GetFloat(62)
                    Else
                        layerBottom = CSng(boring.EL(layerIndex + 1))
                    End If
                    ' Soil properties come from soilLayers through the layer's SoilTypeIndex, so
                    ' several layers can share one soil type.
                    Call pileSoilModel.addSoilLayer(soilLayers(boring.Layers(layerIndex).SoilTypeIndex), layerTop, layerBottom)
                Next
                ' The correction uses the top elevation of the first boring layer and is skipped
                ' when the settings ask to ignore it.
                If pySettings(pileIndex).LateralAssume.IgnoreGeorgiadisCorrect = False Then Call pileSoilModel.ImplementGeorgiadisCorrection(boring.EL(1))
                Call pileSoilModel.addPileProperties(CountryLookup.HelicalAnchors(anchorIndex), piles(pileIndex).Element.MyPile, piles(pileIndex).Element.MyRes)
                Call pileSoilModel.addPointDynamicLoads(loadGroups(pileIndex), stage)
                Call pileSoilModel.addPrestress(footing.Piles(pileIndex).Element.MyPile.IsPrestressed(stage), footing.Piles(pileIndex).Element.MyPile.Prestress(stage), footing.Piles(pileIndex).Element.MyPile.Lfree)
                ' Trapezoid loads are optional: a Nothing list, a list shorter than the pile count
                ' or a Nothing entry simply adds none for that pile.
                If trapezoidLoads Is Nothing = False AndAlso trapezoidLoads.Count > pileIndex AndAlso trapezoidLoads(pileIndex) Is Nothing = False Then
                    Call pileSoilModel.addTrapezoidLoads(trapezoidLoads(pileIndex), stage)
                End If
                ' pileModels keeps footing.Piles order, matching pileXs and pileYs built below;
                ' DefineSlabandPiles pairs them by position.
                pileModels.Add(pileSoilModel)
            Next
            'Store results so that they are combined in next lateral analysis step
            For pileIndex As Integer = 0 To footing.Piles.Count - 1
                Dim footingPile As FootingModule.FootingPile = footing.Piles(pileIndex)
                ' Values are appended rather than written at the stage index, so each call adds
                ' one entry per pile for the next lateral step to combine.
                footingPile.Element.MyRes.Px_Group.Values.Add(factorsX(pileIndex).Values(stage))
                footingPile.Element.MyRes.Py_Group.Values.Add(factorsY(pileIndex).Values(stage))
                footingPile.Element.MyRes.Pz_Group.Values.Add(axialFactors(pileIndex).Values(stage))
                footingPile.Element.MyRes.Pz_Bearing_Group.Values.Add(pyFactors(pileIndex).Values(stage))
            Next
            slabModel = New PileSlabAnalysis.SlabPileModel
            pileXs = New List(Of Single)
            pileYs = New List(Of Single)
            For pileIndex As Integer = 0 To footing.Piles.Count - 1
                ' Plan coordinates of the pile elements are used here, not the ground-surface
                ' intersection used for the soil model.
                pileXs.Add(CSng(footing.Piles(pileIndex).Element.X))
                pileYs.Add(CSng(footing.Piles(pileIndex).Element.Y))
            Next
            ' For unit system 1 or the systems GetInt(16) and GetInt(2), the factor is
            ' GetDouble(9) divided by the length unit factor raised to GetDouble(11); otherwise
            ' the stress unit factor is used. It scales only the elastic modulus passed to the
            ' slab.
            If CountryLookup.GeneralInfo.UnitSystem = 1 Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(16) Or CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(2) Then
                unitFactor = BinaryResources.GetDouble(9) / Math.Pow(CountryLookup.GeneralInfo.LengthUnitFactor, BinaryResources.GetDouble(11))
            Else
                unitFactor = CountryLookup.GeneralInfo.StressUnitFactor
            End If
            ' With load type 1, every load group is recalculated for all stages before loads are
            ' passed to the cap, so the cap sees current values.
            If footing.LoadType = 1 Then
                For Each loadGroup As Loads.LoadGroup In footing.MyLoads
                    loadGroup.CalculateAllLoadsAllStages(section, -1)
                Next
            End If
            ' All three directions start at the same constant, so each holds a defined value
            ' before GetPositiveLoadingDirections is called.
            directionB = BinaryResources.GetDouble(9)
            directionC = BinaryResources.GetDouble(9)
            directionA = BinaryResources.GetDouble(9)
            Call footing.GetPositiveLoadingDirections(stage, section, directionA, directionB, directionC)
            ' Uses the larger of the two factors from the first code case; when IsActive6 is set,
            ' the larger of the live and dead ValMax values replaces it. Only the point loads use
            ' this factor.
            maxLoadFactor = Math.Max(soilCode.Cases(0).F_LV, soilCode.Cases(0).F_LP)
            If soilCode.IsActive6 Then maxLoadFactor = Math.Max(soilCode.Cases(0).FS_LiveLoad.ValMax, soilCode.Cases(0).FS_DeadLoad.ValMax)
            Call PassPointLoadsToPileCapGroup(footing, stage, slabModel, maxLoadFactor)
            Call PassAreaLoadsToPileCapGroup(footing, stage, slabModel, soilCode, section, directionA)
            Call PassLineLoadsToPileCapGroup(footing, stage, slabModel, soilCode, directionB, directionC, directionA)
            ' Cleared so springs from a previous run are not combined into allSprings below.
            footing.SlabSprings.Clear()
            includeUplift = section.Stages(stage).WaveSettings.FootingIncludeUplift
            'Add sidewall loads
            If footing.UseSideWalls Then
                ' The uplift setting read above applies only to sidewall loads.
                Call PassSideWallLoadsToPileCapGroup(footing, stage, section, slabModel, includeUplift)
                Call PassSideWallSoilPointLoadsPileCapGroup(footing, stage, slabModel)
                Call PassSideWallSoilspringsPileCapGroup(footing, stage, project.Sleeves, slabModel, section.GetNumberOfStages())
            End If
            'Earthquake loading
            If eqX <> BinaryResources.GetDouble(8) Or eqY <> BinaryResources.GetDouble(8) Or eqZ <> BinaryResources.GetDouble(8) Then
                Call PassearthquakeLoadsToPileCapGroup(footing, slabModel, eqX, eqY, eqZ)
            End If
            'Define new slabs and springs to it
            Call footing.GeneratePathPTS(pathX, pathY, True, False)
            meshNodes = New List(Of HelixPile.MeshNode)
            ' Mesh nodes take the outline points in reverse order. Example: path points p0..p3
            ' become nodes p3, p2, p1, p0.
            For nodeIndex As Integer = 0 To pathX.GetUpperBound(0)
                meshNodes.Add(New HelixPile.MeshNode(0, pathX(pathX.GetUpperBound(0) - nodeIndex), pathY(pathX.GetUpperBound(0) - nodeIndex), 0))
            Next
            ' Restraint springs go into the slab model here and are also merged into allSprings
            ' for the solve.
            For springIndex As Integer = 0 To footing.RestrainSlabSprings.Count - 1
                slabModel.slab.Springs.Add(footing.RestrainSlabSprings(springIndex))
            Next
            headerText = UnitConversions.RowHeaderText
            ' Concrete properties are the default; material type 1 replaces all three with the
            ' steel entry's values.
            elasticModulus = CountryLookup.Concrete(footing.ConcMatIndex).E
            poissonRatio = CountryLookup.Concrete(footing.ConcMatIndex).PoissonRatio
            unitWeight = CountryLookup.Concrete(footing.ConcMatIndex).UnitWeight
            If footing.MaterialType = 1 Then
                elasticModulus = CountryLookup.Steel(footing.SteelMatIndex).E
                poissonRatio = CountryLookup.Steel(footing.SteelMatIndex).PoissonRatio
                unitWeight = CountryLookup.Steel(footing.SteelMatIndex).UnitWeight
            End If
            Call slabModel.DefineSlabandPiles(headerText, meshNodes, footing.Thickness, footing.CenterX, footing.CenterY, footing.BaseElevation, unitFactor * elasticModulus, poissonRatio, unitWeight, pileModels, pileXs, pileYs, footing.IgnorePileCapWeight, footing.RigidPerimeterConnection, footing.THETA)
            Call slabModel.AddSlabPostProcessing(footing, meshNodes, stage)
            ' Dynamic post-processing is added only when the stage analysis type equals GetInt(3),
            ' using its DYN_N value.
            If section.Stages(stage).AnalysisData.Parameters.AnalysisType = BinaryResources.GetInt(3) Then
                Call slabModel.AddSlabPostProcessingdyn(footing, meshNodes, stage, section.Stages(stage).AnalysisData.Parameters.DYN_N)
            End If
            If footing.TreatAsPileRaft Then
                ' Method 0 uses a single lateral stiffness taken at the footing center together
                ' with raftCurve; method 1 sets properties at each point. Any other value adds no
                ' raft properties.
                Select Case footing.PileRaftSoilSpringMethod
                    Case 0
                        Dim lateralK As Double = settlementCalc.SetLateralK(footing, stage, footing.CenterX, footing.CenterY, soilLayers, section)
                        Call slabModel.addraftproperties(raftCurve, footing, lateralK)
                    Case 1
                        Try
                            ' A failure here is shown to the user and raised again, so the solve
                            ' below does not run without these properties.
                            Call slabModel.addraftpropertiesAtEachPT(settlementCalc, footing, soilLayers, raftResult, raftValue, section, raftFlag, raftOption, raftMode, stage)
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                            Throw
                        End Try
                End Select
            End If
            ' SlabSprings come first and restraint springs after them; this combined list is what
            ' the pile-group solve receives.
            Dim allSprings As List(Of HelixPile.slabSpring) = New List(Of HelixPile.slabSpring)
            allSprings.AddRange(footing.SlabSprings)
            allSprings.AddRange(footing.RestrainSlabSprings)
            'RunPile Group results as direct algoritm
            Call slabModel.RunPilegroupPY_DeepFEM(footing, section, footing.Piles, allSprings, footing.TreatAsPileRaft, stage, section.ProjectInfo, soilCode.Cases(0).F_RES, section.Stages(stage).AnalysisData.Parameters)
            'Calculate mobilized soil stresses for pile base stresses
            Call SoilSpringSetup.MseCalculator.CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(footing, stage)
        End Sub
    End Class
End Module
