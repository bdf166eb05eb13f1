Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        ' First index of the stage, node and surface-line loops (GetUpperBound(iBC1) reads the one dimension).
        Private Const iBC1 As Integer = 0
        ''' <summary>
        ''' Runs the full spring setup for one wall section. It first picks a strength routine:
        ''' standard boring or custom layer lines, with or without soil zones, and for custom layers
        ''' also the wall kind. It then applies soil types, SPT and CPT data, an optional clay
        ''' strength update, unsaturated adjustments and a final activity recheck. Each later call
        ''' gets the same nodes object after the strength routine has written to it. Unlike the
        ''' overload below, this one takes wall and can adjust unsaturated stages.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths(ByRef soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByVal flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef customLayers As Boolean, ByRef updateClayStrengths As Boolean, ByVal wall As WallAnalysis.RetainingWall, ByRef log As FileUtilities.LogFile, ByRef borings As List(Of BoringHelpers.Boring), ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef cptSoundings As List(Of CptAnalysis.CptSounding), ByRef project As CountryLookup.ProjectModel)

            ' customLayers False means the standard setup from soil. The log message is skipped
            ' when log is Nothing, here and in the custom branch.
            If customLayers = False Then
                If Not log Is Nothing Then
                    log.WriteMSG("Running Soil Spring Setup at Standard Section " & sectionIndex & " Boring: " & soil.Name)
                End If
                ' With no soil zones the plain BASE routine is used. Any zone at all sends the
                ' call to the zone-aware routine, which adjusts the boring per stage.
                If section.SoilZones.Count = 0 Then
                    Call SetUp_SoilSpringStrengths_BASE(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, wall, springLayers, project.SuProfiles)
                Else
                    Call SetUp_SoilSpringStrengths_BASE_WithSoilZones(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, wall, springLayers, project.SuProfiles)
                End If
            Else
                If Not log Is Nothing Then
                    log.WriteMSG("Running Soil Spring Setup - For Custom(NonStandard) Soil Layers at Section: " & sectionIndex & " Node: " & nodes.RES.x)
                End If
                ' For custom layers, UseRT_Wall True takes the gravity wall routine, which also
                ' gets the tie rods of section.Walls(sectionIndex). That routine is used whether
                ' or not soil zones exist.
                If wall.UseRT_Wall = False Then
                    If section.SoilZones.Count = 0 Then
                        Call SetUp_SoilSpringStrengthsCustomLayerLines(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, wall, springLayers, project)
                    Else
                        Call SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, wall, springLayers, project)
                    End If
                Else
                    Call SetUp_SoilSpringStrengthsCustomLayerLines_GravityWall(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, section.Walls(sectionIndex).TieRods, wall, springLayers, project)
                End If
            End If
            ' stages.Count - 1 is the last stage index, since the stage lists here are indexed
            ' from 0 through Count - 1.
            Call SetUp_SoilSpringSoilTypes(nodes, soilLayers, stages.Count - 1)
            Call SetUp_SoilSpringStrengthsSPT_DS(nodes, section.Options, 0, section.ProjectInfo, section, soilCodes, sptRecords)
            Call SetUp_SoilSpringStrengthsCPT_DS(nodes, section.Options, 1, section.ProjectInfo, section, soilCodes, cptSoundings, soilLayers, borings)
            If updateClayStrengths = True Then
                Call SetUp_SuSVE_ClayStrengthsAllStages(1, nodes, soilLayers, stages, soilCodes, section.UpdateSuAtEveryStage, section.ProjectInfo)
            End If
            ' Stages are read by index 1 through GetNumberOfStages. So stages must hold at least
            ' GetNumberOfStages + 1 items, or Item throws ArgumentOutOfRangeException. Stage 0 is
            ' never adjusted.
            Dim NumStages As Integer = section.GetNumberOfStages
            For step_ As Integer = 1 To NumStages
                ' Only stages whose AnalysisMode compares greater than SeepageModeOne are
                ' adjusted, using the cohesion factor that stage returns for soilCodes. Stages at
                ' or below that mode keep the strengths set above.
                If stages.Item(step_).PileLayerSettings.AnalysisMode > UnsatAnalysisModule.UnsatAnalysisSettings.SeepageModeOne Then
                    Call AdjustSoilSpringStrengthsForUnsaturatedBehavior(step_, section, stages, nodes, soilLayers, stages.Item(step_).ReturnFScohesion(soilCodes), project)
                End If
            Next
            ' This call comes after every strength and adjustment call for the section.
            Call RecheckSoilSpringAct(nodes, stages)
        End Sub
        ''' <summary>
        ''' Same flow as the overload above but with no wall argument. Custom layers always go to
        ''' the custom layer line routines, never the gravity wall one, and no unsaturated
        ''' adjustment loop runs.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths(ByRef soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByVal flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef customLayers As Boolean, ByRef updateClayStrengths As Boolean, ByRef log As FileUtilities.LogFile, ByRef borings As List(Of BoringHelpers.Boring), ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef cptSoundings As List(Of CptAnalysis.CptSounding), ByRef project As CountryLookup.ProjectModel)

            If customLayers = False Then
                If Not log Is Nothing Then
                    log.WriteMSG("Running Soil Spring Setup at Standard Section " & sectionIndex & " Boring: " & soil.Name)
                End If
                If section.SoilZones.Count = 0 Then
                    Call SetUp_SoilSpringStrengths_BASE(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, springLayers, project.SuProfiles)
                Else
                    Call SetUp_SoilSpringStrengths_BASE_WithSoilZones(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, springLayers, project.SuProfiles)
                End If
            Else
                If Not log Is Nothing Then
                    log.WriteMSG("Running Soil Spring Setup - For Custom(NonStandard) Soil Layers at Section: " & sectionIndex & " Node: " & nodes.RES.x)
                End If
                If section.SoilZones.Count = 0 Then
                    Call SetUp_SoilSpringStrengthsCustomLayerLines(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, springLayers, project)
                Else
                    Call SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(soil, nodes, stages, flowSettings, soilLayers, soilCodes, section, updateActivity, sectionIndex, springLayers, project)
                End If
            End If
            ' Soil types, SPT and CPT data and the optional clay strength update are applied in
            ' the same order as in the overload above.
            Call SetUp_SoilSpringSoilTypes(nodes, soilLayers, stages.Count - 1)
            Call SetUp_SoilSpringStrengthsSPT_DS(nodes, section.Options, 0, section.ProjectInfo, section, soilCodes, sptRecords)
            Call SetUp_SoilSpringStrengthsCPT_DS(nodes, section.Options, 1, section.ProjectInfo, section, soilCodes, cptSoundings, soilLayers, borings)
            If updateClayStrengths = True Then
                Call SetUp_SuSVE_ClayStrengthsAllStages(1, nodes, soilLayers, stages, soilCodes, section.UpdateSuAtEveryStage, section.ProjectInfo)
            End If

            Call RecheckSoilSpringAct(nodes, stages)
        End Sub
        ''' <summary>
        ''' Standard setup. It sets left and right spring strengths for every stage from 0 through
        ''' the last, then sets activity and water flags per node for stages 1 onward. soil is used
        ''' as given, with no equivalent boring and no zone changes.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths_BASE(ByVal soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef suProfiles As List(Of ProfileStore.Profile))
            Dim m As Integer
            soil.Nlayers()
            ' Nstrata is the last stage index, not a count. With three stages it is 2, so the
            ' strength loop runs for stages 0, 1 and 2.
            Dim Nstrata As Integer = stages.Count - 1

            ' Both sides are set for a stage before the next stage starts.
            For step_ As Integer = iBC1 To Nstrata

                Call SetLeftSideSprings(soil, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, suProfiles)
                Call SetRightSideSprings(soil, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, suProfiles)

            Next

            ' The flag pass starts at stage 1. Stage 0 flags are not touched here and keep
            ' whatever they held before the call.
            For step_ As Integer = 1 To Nstrata
                ' Water levels default to the fixed values Z and PrimaryValue. With a water line,
                ' both come from the custom surface at the node's x, so in that case they are
                ' equal.
                Dim waterLevel As Double = stages.Item(step_).WaterData.Z
                Dim Ylr_0 As Double = stages.Item(step_).WaterData.PrimaryValue
                If stages.Item(step_).WaterData.UseWaterLine = True Then
                    waterLevel = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                    Ylr_0 = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                End If
                ' Ground elevation for this stage at nodes.RES.x. The same ground value is
                ' compared with every node's EL, because all nodes share that one x.
                Dim YsurfaceGround As Double = SurfaceCalculations.Y_SurfaceGeneral(step_, nodes.RES.x, section, CountryLookup.Project3D)

                ' The node loop includes NodeCount, so it visits NodeCount + 1 entries starting at
                ' index 0.
                For m = iBC1 To nodes.NodeCount
                    ' Activity flags change only when updateActivity is True; the water flags
                    ' below are recomputed either way. Exactly one of the three comparisons holds
                    ' for a number. Below ground both springs go off, above ground both go on, and
                    ' at ground A goes on and B off. With ground 10.0: EL 12.0 turns A and B on,
                    ' EL 10.0 turns on A only, EL 8.0 turns both off. If EL or the ground is NaN,
                    ' no comparison holds and the flags keep their old values.
                    If updateActivity = True Then
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = False
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = True
                        End If
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        ' Passive springs follow the same three-way rule as the active ones,
                        ' against the same ground value.
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = False
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = True
                        End If
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                    End If
                    ' v starts True for each stage and is cleared for nodes below the level; a
                    ' node exactly at the level stays True. With waterLevel 5.0, v is cleared for
                    ' EL 4.0 but not for EL 5.0 or 6.0.
                    nodes.ActiveSpringsA(m).v(step_) = True
                    nodes.ActiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < waterLevel Then
                        nodes.ActiveSpringsA(m).v(step_) = False
                        nodes.ActiveSpringsB(m).v(step_) = False
                    End If
                    ' Passive v is tested against Ylr_0 rather than waterLevel. When the two
                    ' differ, a node can end with active v False and passive v True, or the
                    ' reverse.
                    nodes.PassiveSpringsA(m).v(step_) = True
                    nodes.PassiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < Ylr_0 Then
                        nodes.PassiveSpringsA(m).v(step_) = False
                        nodes.PassiveSpringsB(m).v(step_) = False
                    End If
                Next

            Next
        End Sub
        ''' <summary>
        ''' Custom layer setup. It builds an equivalent boring at the node's x from the first
        ''' surface line. From that one boring it sets left springs for all stages, then right
        ''' springs for all stages. Finally it sets activity and water flags for stages 0 through
        ''' the last.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines(ByVal soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)

            Dim m As Integer, y5 As Integer

            ' The spring calls read this fresh Boring, filled from soil by CopyTo, rather than
            ' soil itself.
            Dim soilnodal_line As New BoringHelpers.Boring(True, True)
            Call soil.CopyTo(soilnodal_line)
            soilnodal_line.Nlayers()

            Dim Nstrata As Integer = stages.Count - 1

            section.SurfaceLines(iBC1).GenerateEquivalentBoringAtX(iBC1, nodes.RES.x, section, soilnodal_line, soilLayers, project)
            soilnodal_line.Nlayers()
            ' All left springs are set before any right spring, and both loops read the same
            ' soilnodal_line.
            For step_ As Integer = iBC1 To Nstrata

                Call SetLeftSideSprings(soilnodal_line, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, project.SuProfiles)

            Next
            soilnodal_line.Nlayers()
            For step_ As Integer = iBC1 To Nstrata

                Call SetRightSideSprings(soilnodal_line, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, project.SuProfiles)

            Next
            ' Unlike the BASE routines, this flag pass includes stage 0.
            For step_ As Integer = iBC1 To Nstrata
                ' y5 is the last index of the stage's LeftSurface points. If LeftSurface is empty,
                ' y5 is -1 and the lookup below throws IndexOutOfRangeException. That lookup runs
                ' only when updateActivity is True.
                y5 = stages.Item(step_).LeftSurface.GetUpperBound(iBC1)
                Dim waterLevel As Double = stages.Item(step_).WaterData.Z
                Dim Ylr_0 As Double = stages.Item(step_).WaterData.PrimaryValue
                If stages.Item(step_).WaterData.UseWaterLine = True Then
                    waterLevel = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                End If

                Dim YsurfaceGround As Double = SurfaceCalculations.Y_SurfaceGeneral(step_, nodes.RES.x, section, project)

                For m = iBC1 To nodes.NodeCount
                    If updateActivity = True Then
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = False
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = True
                        End If
                        ' This check comes after the below and above checks. So a node whose EL
                        ' equals the Y of the last LeftSurface point ends with A on and B off,
                        ' whatever its position against YsurfaceGround.
                        If nodes.RES.EL(m) = stages.Item(step_).LeftSurface(y5).Y Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = False
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = True
                        End If
                        ' Passive springs use YsurfaceGround for all three cases.
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                    End If


                    ' Active v is set True, then cleared below waterLevel; passive v is cleared
                    ' below Ylr_0. Nodes exactly at a level keep v True.
                    nodes.ActiveSpringsA(m).v(step_) = True
                    nodes.ActiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < waterLevel Then
                        nodes.ActiveSpringsA(m).v(step_) = False
                        nodes.ActiveSpringsB(m).v(step_) = False
                    End If
                    nodes.PassiveSpringsA(m).v(step_) = True
                    nodes.PassiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < Ylr_0 Then
                        nodes.PassiveSpringsA(m).v(step_) = False
                        nodes.PassiveSpringsB(m).v(step_) = False
                    End If


                Next

            Next
        End Sub
        ''' <summary>
        ''' Standard setup with soil zones. For each stage, a working boring is filled from soil and
        ''' adjusted for that stage's zones at the node's x, then left springs are set from it.
        ''' Activity and water flags are then set for stages 1 onward by the same rules as the BASE
        ''' routine.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengths_BASE_WithSoilZones(ByVal soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef suProfiles As List(Of ProfileStore.Profile))
            Dim m As Integer
            Dim Nstrata As Integer = stages.Count - 1


            Dim soilnodal_line As New BoringHelpers.Boring(True, True)
            Call soil.CopyTo(soilnodal_line, 0, True)
            Call SoilModel.SoilZone.AdjustBoringForZones(soilnodal_line, iBC1, nodes.RES.x, soilLayers, section.SoilZones)

            For step_ As Integer = iBC1 To Nstrata
                ' Copying from soil again each stage means each stage's zone adjustment starts
                ' from soil's layers, not from the previous stage's adjusted boring.
                Call soil.CopyTo(soilnodal_line, 0, True)
                Call SoilModel.SoilZone.AdjustBoringForZones(soilnodal_line, step_, nodes.RES.x, soilLayers, section.SoilZones)
                ' Nlayers is called after the zone adjustment and before the springs read the
                ' boring.
                soilnodal_line.Nlayers()
                Call SetLeftSideSprings(soilnodal_line, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, suProfiles)
            Next

            ' The flag pass starts at stage 1, as in the BASE routine, so stage 0 flags are left
            ' unchanged. With a water line, both water levels follow the custom surface.
            For step_ As Integer = 1 To Nstrata
                Dim waterLevel As Double = stages.Item(step_).WaterData.Z
                Dim Ylr_0 As Double = stages.Item(step_).WaterData.PrimaryValue
                If stages.Item(step_).WaterData.UseWaterLine = True Then
                    waterLevel = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                    Ylr_0 = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                End If
                Dim YsurfaceGround As Double = SurfaceCalculations.Y_SurfaceGeneral(step_, nodes.RES.x, section, CountryLookup.Project3D)

                For m = iBC1 To nodes.NodeCount
                    If updateActivity = True Then
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = False
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = True
                        End If
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = False
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = True
                        End If
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                    End If
                    nodes.ActiveSpringsA(m).v(step_) = True
                    nodes.ActiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < waterLevel Then
                        nodes.ActiveSpringsA(m).v(step_) = False
                        nodes.ActiveSpringsB(m).v(step_) = False
                    End If
                    nodes.PassiveSpringsA(m).v(step_) = True
                    nodes.PassiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < Ylr_0 Then
                        nodes.PassiveSpringsA(m).v(step_) = False
                        nodes.PassiveSpringsB(m).v(step_) = False
                    End If
                Next

            Next
        End Sub
        ''' <summary>
        ''' Custom layers with soil zones. It builds one equivalent boring at the node's x. For each
        ''' stage it copies that boring into a working boring, applies the stage's zones and sets
        ''' left springs, then repeats the same for right springs. Finally it sets flags for stages
        ''' 0 through the last.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(ByVal soil As BoringHelpers.Boring, ByRef nodes As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef updateActivity As Boolean, ByRef sectionIndex As Integer, ByRef springLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
            Dim m As Integer
            Dim soilnodal_line As New BoringHelpers.Boring(True, True)
            ' soilnodal_line_wzones holds the equivalent boring from the surface line and is the
            ' source for every stage. soilnodal_line is the per-stage working copy that the zones
            ' change.
            Dim soilnodal_line_wzones As New BoringHelpers.Boring(True, True)
            ' soilnodal_line is filled from soil here, but each stage loop below copies
            ' soilnodal_line_wzones into it before the springs read it.
            Call soil.CopyTo(soilnodal_line)
            soilnodal_line.Nlayers()

            Dim Nstrata As Integer = stages.Count - 1

            section.SurfaceLines(iBC1).GenerateEquivalentBoringAtX(iBC1, nodes.RES.x, section, soilnodal_line_wzones, soilLayers, project)

            For step_ As Integer = iBC1 To Nstrata
                ' Copying from the unzoned equivalent boring each stage means the stage's zones
                ' are applied to the boring as generated, not to the previous stage's adjusted
                ' copy.
                Call soilnodal_line_wzones.CopyTo(soilnodal_line)
                Call SoilModel.SoilZone.AdjustBoringForZones(soilnodal_line, step_, nodes.RES.x, soilLayers, section.SoilZones)
                Call SetLeftSideSprings(soilnodal_line, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, project.SuProfiles)
            Next

            ' The equivalent boring is generated again before the right side loop, so the right
            ' springs start from a boring built the same way as for the left.
            section.SurfaceLines(iBC1).GenerateEquivalentBoringAtX(iBC1, nodes.RES.x, section, soilnodal_line_wzones, soilLayers, project)
            For step_ As Integer = iBC1 To Nstrata
                Call soilnodal_line_wzones.CopyTo(soilnodal_line)
                Call SoilModel.SoilZone.AdjustBoringForZones(soilnodal_line, step_, nodes.RES.x, soilLayers, section.SoilZones)
                Call SetRightSideSprings(soilnodal_line, step_, nodes, soilLayers, stages, soilCodes, section, springLayers, project.SuProfiles)
            Next

            ' y5 and the at-ground active check work as in the custom layer routine above. An
            ' empty LeftSurface throws IndexOutOfRangeException when updateActivity is True. Here,
            ' with a water line, both water levels follow the custom surface.
            For step_ As Integer = iBC1 To Nstrata
                Dim y5 As Integer = stages.Item(step_).LeftSurface.GetUpperBound(iBC1)
                Dim waterLevel As Double = stages.Item(step_).WaterData.Z
                Dim Ylr_0 As Double = stages.Item(step_).WaterData.PrimaryValue
                If stages.Item(step_).WaterData.UseWaterLine = True Then
                    waterLevel = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                    Ylr_0 = stages.Item(step_).WaterData.CustomSurface.Y_Surface(nodes.RES.x)
                End If

                Dim YsurfaceGround As Double = SurfaceCalculations.Y_SurfaceGeneral(step_, nodes.RES.x, section, project)

                For m = iBC1 To nodes.NodeCount
                    If updateActivity = True Then
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = False
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = True
                        End If
                        ' This runs after the below and above checks, so a node at the last
                        ' LeftSurface point's Y ends with A on and B off.
                        If nodes.RES.EL(m) = stages.Item(step_).LeftSurface(y5).Y Then
                            nodes.ActiveSpringsA(m).IsActive(step_) = True
                            nodes.ActiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) < YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = False
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                        If nodes.RES.EL(m) > YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = True
                        End If
                        If nodes.RES.EL(m) = YsurfaceGround Then
                            nodes.PassiveSpringsA(m).IsActive(step_) = True
                            nodes.PassiveSpringsB(m).IsActive(step_) = False
                        End If
                    End If


                    ' Active v is cleared below waterLevel and passive v below Ylr_0, as in the
                    ' other routines. Nodes exactly at a level keep v True.
                    nodes.ActiveSpringsA(m).v(step_) = True
                    nodes.ActiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < waterLevel Then
                        nodes.ActiveSpringsA(m).v(step_) = False
                        nodes.ActiveSpringsB(m).v(step_) = False
                    End If
                    nodes.PassiveSpringsA(m).v(step_) = True
                    nodes.PassiveSpringsB(m).v(step_) = True
                    If nodes.RES.EL(m) < Ylr_0 Then
                        nodes.PassiveSpringsA(m).v(step_) = False
                        nodes.PassiveSpringsB(m).v(step_) = False
                    End If


                Next

            Next
        End Sub

    End Class
End Module
