Partial Friend Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Chooses one spring-setup path from IsQuickSAND, SoilZones and UseRT_Wall, then runs the
        ''' same finishing steps on RES for every path. Those steps fill in soil types, then
        ''' SPT-based and CPT-based strengths, then optional clay strengths, then per-stage
        ''' adjustments, and finally a recheck. The recheck runs last, so it sees every flag and
        ''' strength set by the earlier calls.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsDeepEX(ByRef sp As BoringHelpers.Boring, ByRef RES As WallAnalysis.WallSolver, ByRef allBoringsX As List(Of StageListHelpers.StageSettings), ByVal K0 As FlowBoundaryHelpers.FlowSettings,
                                          ByRef qf As List(Of EarthPressure.SoilLayer2), ByRef DB As SoilCodeDefaults.SoilCodeSet, ByRef Data As SummaryTableBuilder.DesignSection, ByRef isPassive As Boolean,
                                          ByRef stageCounter As Integer, ByRef IsQuickSAND As Boolean, ByRef ERRORS As Boolean,
                                          ByVal iCoord As WallAnalysis.RetainingWall, ByRef OutputWindow As FileUtilities.LogFile, ByRef IntSurfaces As List(Of BoringHelpers.Boring), ByRef IntSoilProperties As List(Of EarthPressure.SoilLayer2),
                                          ByRef usedSoilTypes As List(Of SptAnalysis.BoringRecord), ByRef InterfaceSpringKS As List(Of CptAnalysis.CptSounding),
                                          ByRef SoilSpringSlopeInfo As CountryLookup.ProjectModel)
            ' When IsQuickSAND is False, the springs come straight from the boring sp. Otherwise
            ' equivalent borings are built from the custom layer lines, or the gravity-wall
            ' variant is used.
            If IsQuickSAND = False Then
                If OutputWindow IsNot Nothing Then
                    OutputWindow.WriteMSG("New " & stageCounter & " " & sp.Name)
                End If
                ' An empty SoilZones list selects the plain variant. Any zones at all select the
                ' _WithSoilZones variant, which takes the same arguments.
                If Data.SoilZones.Count = 0 Then
                    ' Only the SuProfiles member of SoilSpringSlopeInfo is passed here. The
                    ' custom-layer-line variants below receive the whole object.
                    SetUp_SoilSpringStrengths_BASE(sp, RES, allBoringsX, K0, qf, DB, Data, isPassive, stageCounter, iCoord, IntSoilProperties, SoilSpringSlopeInfo.SuProfiles)
                Else
                    SetUp_SoilSpringStrengths_BASE_WithSoilZones(sp, RES, allBoringsX, K0, qf, DB, Data, isPassive, stageCounter, iCoord, IntSoilProperties, SoilSpringSlopeInfo.SuProfiles)
                End If
            Else
                If OutputWindow IsNot Nothing Then
                    OutputWindow.WriteMSG("New QS(" & stageCounter & ") DEEPEX Soil - " & RES.RES.x)
                End If
                ' UseRT_Wall on iCoord overrides the soil-zone test. When it is True, the
                ' gravity-wall routine runs whether or not zones exist, and it also gets the tie
                ' rods of the wall at index stageCounter.
                If iCoord.UseRT_Wall = False Then
                    If Data.SoilZones.Count = 0 Then
                        SetUp_SoilSpringStrengthsCustomLayerLines(sp, RES, allBoringsX, K0, qf, DB, Data, isPassive, stageCounter, iCoord, IntSoilProperties, SoilSpringSlopeInfo)
                    Else
                        SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(sp, RES, allBoringsX, K0, qf, DB, Data, isPassive, stageCounter, iCoord, IntSoilProperties, SoilSpringSlopeInfo)
                    End If

                Else
                    SetUp_SoilSpringStrengthsCustomLayerLines_GravityWall(sp, RES, allBoringsX, K0, qf, DB, Data, isPassive, stageCounter, Data.Walls(stageCounter).TieRods, iCoord, IntSoilProperties, SoilSpringSlopeInfo)
                End If
            End If
            ' Uses allBoringsX.Count - 1, the same stage count that the setup loops iterate over.
            SetUp_SoilSpringSoilTypes(RES, qf, allBoringsX.Count - 1)
            ' The SPT and CPT steps are passed the literal selectors 0 and 1. The CPT step also
            ' receives the interface spring list, qf and IntSurfaces.
            SetUp_SoilSpringStrengthsSPT_DS(RES, Data.Options, 0, Data.ProjectInfo, Data, DB, usedSoilTypes)
            SetUp_SoilSpringStrengthsCPT_DS(RES, Data.Options, 1, Data.ProjectInfo, Data, DB, InterfaceSpringKS, qf, IntSurfaces)
            ' The clay strengths for all stages are set only when ERRORS is True. They are
            ' computed after the SPT and CPT steps.
            If ERRORS = True Then SetUp_SuSVE_ClayStrengthsAllStages(1, RES, qf, allBoringsX, DB, Data.UpdateSuAtEveryStage, Data.ProjectInfo)

            ' Stages are counted from Data.GetNumberOfStages, yet the loop indexes
            ' allBoringsX(RR). So allBoringsX must hold at least GetNumberOfStages + 1 entries,
            ' with entry 0 left unused here.
            For RR = 1 To Data.GetNumberOfStages
                ' Only stages whose AnalysisMode is above 1 are adjusted. Each such stage gets its
                ' own cohesion factor from ReturnFScohesion(DB), which is passed into the
                ' adjustment.
                If allBoringsX(RR).PileLayerSettings.AnalysisMode > 1 Then
                    Dim FSS As Double = allBoringsX(RR).ReturnFScohesion(DB)
                    AdjustSoilSpringStrengthsForUnsaturatedBehavior(RR, Data, allBoringsX, RES, qf, FSS, SoilSpringSlopeInfo)
                End If
            Next

            RecheckSoilSpringAct(RES, allBoringsX)
        End Sub


        ''' <summary>
        ''' Sets the left and right spring properties from the boring sp for each stage. It then
        ''' sets two kinds of per-node flags for each stage: IsActive on/off flags, only when
        ''' isPassive is True, and v flags from the water levels. Last, it lets the first anchor
        ''' adjust springs against the current wall top.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths_BASE(ByVal sp As BoringHelpers.Boring, ByRef RES As WallAnalysis.WallSolver, ByRef allBoringsX As List(Of StageListHelpers.StageSettings), ByRef K0 As FlowBoundaryHelpers.FlowSettings,
                                              ByRef qf As List(Of EarthPressure.SoilLayer2), ByRef DB As SoilCodeDefaults.SoilCodeSet, ByRef Data As SummaryTableBuilder.DesignSection, ByRef isPassive As Boolean,
                                              ByRef stageCounter As Integer, ByRef iCoord As WallAnalysis.RetainingWall, ByRef IntSoilProperties As List(Of EarthPressure.SoilLayer2),
                                              ByRef SoilSpringSlopeProfile As List(Of ProfileStore.Profile))

            ' Nlayers is called on sp before the spring setters read it.
            sp.Nlayers()
            Dim NumSoilSprings As Integer = allBoringsX.Count - 1 'need -1 because to deactive the springs near the rt border wall from the initial activation
            ' The left and right setters share one loop over stages 1..NumSoilSprings. Entry 0 of
            ' allBoringsX is never set up as a stage here.
            For nv = 1 To NumSoilSprings
                SetLeftSideSprings(sp, nv, RES, qf, allBoringsX, DB, Data,
                       IntSoilProperties, SoilSpringSlopeProfile)
                SetRightSideSprings(sp, nv, RES, qf, allBoringsX, DB, Data,
                           IntSoilProperties, SoilSpringSlopeProfile)
            Next
            ' Runs as a second pass, after every stage has its spring properties. The flags below
            ' therefore sit on top of fully built springs.
            For nv = 1 To NumSoilSprings

                ' rn is the last index of the left surface, so the left cutoff elevation is the Y
                ' of its final point. The right cutoff uses the point at index 1.
                Dim rn As Integer = allBoringsX(nv).LeftSurface.GetUpperBound(0)
                Dim left As Integer = 1 'deepex purposes only on left side
                Dim YT As Double = allBoringsX(nv).WaterData.Z
                Dim YD As Double = allBoringsX(nv).WaterData.PrimaryValue
                ' With a custom water line, the active-side level YT is sampled at the wall x
                ' (RES.RES.x). The passive-side level YD is sampled at the x of this stage's
                ' right-surface point 1. Otherwise both come from the fixed WaterData values.
                If allBoringsX(nv).WaterData.UseWaterLine = True Then
                    YT = allBoringsX(nv).WaterData.CustomSurface.Y_Surface(RES.RES.x)
                    YD = allBoringsX(nv).WaterData.CustomSurface.Y_Surface(allBoringsX(nv).RightSurface(1).X)
                End If

                For i = 1 To RES.NodeCount

                    ' The three comparisons give each node one state per side. For a cutoff Y of
                    ' 10: a node at EL 12 gets A=1, B=1; a node at EL 8 gets A=0, B=0; a node
                    ' exactly at EL 10 gets A=1, B=0.
                    If isPassive = True Then
                        If RES.RES.EL(i) < allBoringsX(nv).LeftSurface(rn).Y Then     'deactivate soil spring footing at initial pushing the wall in 
                            RES.ActiveSpringsA(i).IsActive(nv) = 0                        'from right to compact the soil at load stage 1 start
                            RES.ActiveSpringsB(i).IsActive(nv) = 0
                        End If
                        If RES.RES.EL(i) > allBoringsX(nv).LeftSurface(rn).Y Then     'and activate it above that elevation
                            RES.ActiveSpringsA(i).IsActive(nv) = 1
                            RES.ActiveSpringsB(i).IsActive(nv) = 1
                        End If

                        ' The exact-equality test compares Doubles, so only a node elevation
                        ' identical to the surface Y falls in this split A-on/B-off case.
                        If RES.RES.EL(i) = allBoringsX(nv).LeftSurface(rn).Y Then
                            RES.ActiveSpringsA(i).IsActive(nv) = 1
                            RES.ActiveSpringsB(i).IsActive(nv) = 0

                        End If

                        If RES.RES.EL(i) < allBoringsX(nv).RightSurface(left).Y Then     'deactivate soil spring footing at initial pushing the wall in 
                            RES.PassiveSpringsA(i).IsActive(nv) = 0                    'from right to compact the soil at load stage 1 start
                            RES.PassiveSpringsB(i).IsActive(nv) = 0
                        End If
                        If RES.RES.EL(i) > allBoringsX(nv).RightSurface(left).Y Then     'and activate it above that elevation
                            RES.PassiveSpringsA(i).IsActive(nv) = 1
                            RES.PassiveSpringsB(i).IsActive(nv) = 1
                        End If

                        If RES.RES.EL(i) = allBoringsX(nv).RightSurface(left).Y Then
                            RES.PassiveSpringsA(i).IsActive(nv) = 1
                            RES.PassiveSpringsB(i).IsActive(nv) = 0

                        End If


                    End If

                    ' The v flags are set for every node whether or not isPassive is True. The
                    ' default is 1, and it is cleared below the level. For example, with YT = 5, a
                    ' node at EL 3 ends with v = 0, while nodes at EL 5 and above keep v = 1.
                    RES.ActiveSpringsA(i).v(nv) = 1
                    RES.ActiveSpringsB(i).v(nv) = 1
                    If RES.RES.EL(i) < YT Then
                        RES.ActiveSpringsA(i).v(nv) = 0
                        RES.ActiveSpringsB(i).v(nv) = 0
                    End If
                    RES.PassiveSpringsA(i).v(nv) = 1
                    RES.PassiveSpringsB(i).v(nv) = 1
                    If RES.RES.EL(i) < YD Then                  'under the dredge depth reamin as fixity only
                        RES.PassiveSpringsA(i).v(nv) = 0
                        RES.PassiveSpringsB(i).v(nv) = 0
                    End If

                Next


                Try
                    If Data.Anchors IsNot Nothing Then
                        ' Runs once per stage, after that stage's node flags, so it can override
                        ' them for stage nv. The call is made on element 0 and receives the whole
                        ' Anchors list. If it throws, the error is discarded and the loop moves on
                        ' to the next stage.
                        Data.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(nv, RES, Data.Anchors, stageCounter, iCoord, Data.Walls(stageCounter))
                    End If
                Catch ex As Exception
                End Try

            Next
        End Sub
        ''' <summary>
        ''' Works like SetUp_SoilSpringStrengths_BASE, with one difference: the springs do not come
        ''' from sp directly. They come from equivalent borings generated from the first surface
        ''' line at two x positions, the wall x for the left side and a right-surface x for the
        ''' right side.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines(ByVal sp As BoringHelpers.Boring, ByRef RES As WallAnalysis.WallSolver, ByRef allBoringsX As List(Of StageListHelpers.StageSettings), ByRef K0 As FlowBoundaryHelpers.FlowSettings,
                                                         ByRef qf As List(Of EarthPressure.SoilLayer2), ByRef DB As SoilCodeDefaults.SoilCodeSet, ByRef Data As SummaryTableBuilder.DesignSection, ByRef isPassive As Boolean,
                                                         ByRef stageCounter As Integer, ByRef iCoord As WallAnalysis.RetainingWall, ByRef IntSoilProperties As List(Of EarthPressure.SoilLayer2),
                                                         ByRef SoilSpringSlopeInfo As CountryLookup.ProjectModel)

            ' sp is copied into a new boring, dbSP, and only dbSP is handed on to the generator
            ' and the spring setters.
            Dim dbSP As New BoringHelpers.Boring(True, True)
            sp.CopyTo(dbSP, True, True)
            dbSP.Nlayers()

            Dim NumSoilSprings As Integer = allBoringsX.Count - 1
            'Wall LEFT side
            Data.SurfaceLines(0).GenerateEquivalentBoringAtX(0, RES.RES.x, Data, dbSP, qf, SoilSpringSlopeInfo)
            dbSP.Nlayers()

            ' All left-side springs must be set before dbSP is regenerated for the right side. The
            ' same dbSP object is reused for both sides.
            For nv = 1 To NumSoilSprings
                SetLeftSideSprings(dbSP, nv, RES, qf, allBoringsX, DB, Data,
                                   IntSoilProperties, SoilSpringSlopeInfo.SuProfiles)
            Next

            ' The right-side boring is generated at the x of point 0 of allBoringsX(0)'s right
            ' surface. Element 0 serves only as this reference and is not one of the looped
            ' stages.
            Data.SurfaceLines(0).GenerateEquivalentBoringAtX(0, allBoringsX(0).RightSurface(0).X, Data, dbSP, qf, SoilSpringSlopeInfo)
            dbSP.Nlayers()
            For nv = 1 To NumSoilSprings

                SetRightSideSprings(dbSP, nv, RES, qf, allBoringsX, DB, Data,
                                   IntSoilProperties, SoilSpringSlopeInfo.SuProfiles)
            Next

            ' This flag pass matches the one in SetUp_SoilSpringStrengths_BASE: IsActive cutoffs
            ' at the left and right surfaces when isPassive is True, v flags from YT and YD, then
            ' the anchor call.
            For nv = 1 To NumSoilSprings

                Dim rn As Integer = allBoringsX(nv).LeftSurface.GetUpperBound(0)
                Dim left As Integer = 1 'deepex purposes only on left side
                Dim YT As Double = allBoringsX(nv).WaterData.Z
                Dim YD As Double = allBoringsX(nv).WaterData.PrimaryValue
                If allBoringsX(nv).WaterData.UseWaterLine = True Then
                    YT = allBoringsX(nv).WaterData.CustomSurface.Y_Surface(RES.RES.x)
                    YD = allBoringsX(nv).WaterData.CustomSurface.Y_Surface(allBoringsX(nv).RightSurface(1).X)
                End If

                For i = 1 To RES.NodeCount

                    If isPassive = True Then
                        If RES.RES.EL(i) < allBoringsX(nv).LeftSurface(rn).Y Then     'deactivate soil spring footing at initial pushing the wall in 
                            RES.ActiveSpringsA(i).IsActive(nv) = 0                        'from right to compact the soil at load stage 1 start
                            RES.ActiveSpringsB(i).IsActive(nv) = 0
                        End If
                        If RES.RES.EL(i) > allBoringsX(nv).LeftSurface(rn).Y Then     'and activate it above that elevation
                            RES.ActiveSpringsA(i).IsActive(nv) = 1
                            RES.ActiveSpringsB(i).IsActive(nv) = 1
                        End If

                        If RES.RES.EL(i) = allBoringsX(nv).LeftSurface(rn).Y Then
                            RES.ActiveSpringsA(i).IsActive(nv) = 1
                            RES.ActiveSpringsB(i).IsActive(nv) = 0

                        End If

                        If RES.RES.EL(i) < allBoringsX(nv).RightSurface(left).Y Then     'deactivate soil spring footing at initial pushing the wall in 
                            RES.PassiveSpringsA(i).IsActive(nv) = 0                    'from right to compact the soil at load stage 1 start
                            RES.PassiveSpringsB(i).IsActive(nv) = 0
                        End If
                        If RES.RES.EL(i) > allBoringsX(nv).RightSurface(left).Y Then     'and activate it above that elevation
                            RES.PassiveSpringsA(i).IsActive(nv) = 1
                            RES.PassiveSpringsB(i).IsActive(nv) = 1
                        End If

                        If RES.RES.EL(i) = allBoringsX(nv).RightSurface(left).Y Then
                            RES.PassiveSpringsA(i).IsActive(nv) = 1
                            RES.PassiveSpringsB(i).IsActive(nv) = 0

                        End If


                    End If

                    RES.ActiveSpringsA(i).v(nv) = 1
                    RES.ActiveSpringsB(i).v(nv) = 1
                    If RES.RES.EL(i) < YT Then
                        RES.ActiveSpringsA(i).v(nv) = 0
                        RES.ActiveSpringsB(i).v(nv) = 0
                    End If
                    RES.PassiveSpringsA(i).v(nv) = 1
                    RES.PassiveSpringsB(i).v(nv) = 1
                    ' Below YD the passive v flags become 0, while the IsActive flags set above
                    ' are left unchanged.
                    If RES.RES.EL(i) < YD Then                  'under the dredge depth reamin as fixity only
                        RES.PassiveSpringsA(i).v(nv) = 0
                        RES.PassiveSpringsB(i).v(nv) = 0
                    End If

                Next


                ' As in the base routine, an exception from the anchor call is discarded, and the
                ' remaining stages are still processed.
                Try
                    If Data.Anchors IsNot Nothing Then
                        Data.Anchors(0).DeactivateWallSpringsAboveCurrentWallTop(nv, RES, Data.Anchors, stageCounter, iCoord, Data.Walls(stageCounter))
                    End If
                Catch ex As Exception
                End Try

            Next


        End Sub

    End Class
End Module
