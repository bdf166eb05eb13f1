Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Refines one spring's strength at one stage from a CPT sounding. It copies the spring's
        ''' soil layer and lets the sounding adjust that copy at the node's depth. It then writes
        ''' the adjusted angle back into the spring's VoidRatio slot and, for clay, may replace its
        ''' cohesion, applying the soil code's partial factors. When the sounding has no usable
        ''' point at that depth, the spring is left as it was. The VoidRatio slot holds the angle in
        ''' radians when inDegrees is False.
        ''' </summary>
        Public Shared Sub Setup_SoilSpringStrengthCPT(ByRef cptTop As Double, ByRef nodeLevel As Double, ByRef spring As SoilMath.SoilData2, ByRef cpt As CptAnalysis.CptSounding, ByRef stage As Integer, ByRef sample As SoilModule.SoilSample, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef reserved1 As Double, ByRef inDegrees As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef reserved2 As Double, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stageData As StageListHelpers.StageSettings)
            '###################################################################################################################################################################################################'
            'Retrieve soil data from CPT
            Dim r1 As Double = cptTop - nodeLevel
            ' Depth is measured down from the top of the sounding: with cptTop 12.0 and nodeLevel
            ' 7.5, r1 is 4.5. The point index found for that depth decides whether anything is
            ' adjusted.
            Dim Index As Integer = cpt.FindIndexAtDepth(r1)
            ' An index of 0 or below counts as no match, and a negative SBTn on the matched point
            ' also leaves the spring unchanged.
            If Index >= 1 AndAlso cpt.LogPoints(Index).SBTn >= 0 Then
                ' Working on a fresh SoilLayer2 filled by CopyTo means AdjustSoilAtDepth changes
                ' only this copy. The layer in soilLayers, shared by every spring that points at
                ' the same index, is not changed.
                Dim ss As New EarthPressure.SoilLayer2(True)
                soilLayers(spring.SoilIndex(stage)).CopyTo(ss, True, True)
                ' The copy is given the angle in degrees: a stored 0.5236 rad becomes about 30
                ' before adjustment.
                ss.FrictionAngle = spring.VoidRatio(stage)
                If Not inDegrees Then ss.FrictionAngle *= 180 / Math.PI
                ' Both cohesion and undrained strength of the copy start from the spring's current
                ' cohesion, so the sounding works from the spring's own value.
                ss.Cohesion = spring.Cohesion(stage)
                ss.UndrainedShearStrength = spring.Cohesion(stage)
                ' The sample's active and cohesive flags and the inDegrees flag are passed to the
                ' sounding along with the copy and the depth.
                cpt.AdjustSoilAtDepth(ss, r1, projectInfo, inDegrees, sample.IsActive, sample.IsCohesive)
                ' Reverses the earlier conversion so the stored angle is back in the spring's
                ' unit; 30 degrees returns to about 0.5236 rad.
                spring.VoidRatio(stage) = ss.FrictionAngle
                If Not inDegrees Then spring.VoidRatio(stage) *= Math.PI / 180

                ' Applies the friction factor F_Fr of the code's first case to the tangent of the
                ' stored angle, with Atan turning the factored tangent back into an angle.
                If soilCode.Cases(1).F_Fr = 1 And soilCode.Cases(1).F_Fr > 0 Then
                    spring.VoidRatio(stage) = Math.Atan(Math.Tan(spring.VoidRatio(stage)) / soilCode.Cases(1).F_Fr) * 1
                End If

                ' SoilType 0 marks clay here, and only this branch can replace the spring's
                ' cohesion with the CPT-derived undrained strength. In the other branch the
                ' cohesion given to the copy is never read back, so the factor acts on the
                ' spring's own value.
                If ss.SoilType = 0 Then
                    ' With UndrainedAnalysis above 1, a clay spring becomes purely undrained: its
                    ' angle is set to 0 and its cohesion is taken from the adjusted copy's
                    ' UndrainedShearStrength.
                    If stageData.UndrainedAnalysis > 1 Then
                        spring.VoidRatio(stage) = 0
                        spring.Cohesion(stage) = ss.UndrainedShearStrength
                    End If
                    'handle any future factor for undrained shear
                    If Not soilCode.Cases(1).F_Su = 1 Then
                        ' Dividing by F_Su reduces strength: F_Su 1.25 turns 50 into 40. A factor
                        ' of exactly 1 skips the step, and a factor of 0 would make the Double
                        ' result infinite.
                        spring.Cohesion(stage) *= (1 / soilCode.Cases(1).F_Su)
                    End If
                Else
                    'handle any future factor
                    If Not soilCode.Cases(1).F_C = 1 Then
                        ' Applies the same reduction to non-clay soils with F_C; F_C 1.5 turns
                        ' cohesion 6 into 4.
                        spring.Cohesion(stage) *= (1 / soilCode.Cases(1).F_C)
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Refreshes the SoilType of the springs on both faces for stages 1 to stageCount. Each
        ''' spring looks up the soil layer that its SoilIndex points to at that stage. Run it after
        ''' SoilIndex has been set for those stages, or the types follow stale indexes. The loop
        ''' starts at spring 1 and takes its bound from ActiveSpringsA, so the other three spring
        ''' arrays need at least that many entries.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringSoilTypes(ByRef solver As WallAnalysis.WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stageCount As Integer)
            For ly As Integer = 1 To stageCount
                For i1 As Integer = 1 To solver.ActiveSpringsA.GetUpperBound(1)
                    solver.ActiveSpringsA(i1).SoilType(ly) = soilLayers(solver.ActiveSpringsA(i1).SoilIndex(ly)).SoilType
                    solver.ActiveSpringsB(i1).SoilType(ly) = soilLayers(solver.ActiveSpringsB(i1).SoilIndex(ly)).SoilType
                    solver.PassiveSpringsA(i1).SoilType(ly) = soilLayers(solver.PassiveSpringsA(i1).SoilIndex(ly)).SoilType
                    solver.PassiveSpringsB(i1).SoilType(ly) = soilLayers(solver.PassiveSpringsB(i1).SoilIndex(ly)).SoilType
                Next
            Next
        End Sub
        ''' <summary>
        ''' Not correct when using single stage input
        ''' </summary>
        Public Shared Sub RecheckSoilSpringAct(ByRef solver As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings))
            ' Runs the single-stage check for stages 1 to Count - 1, so list entry 0 is not
            ' visited. Each list position q is also the stage slot in the springs' IsActive
            ' arrays.
            For q = 1 To stages.Count - 1
                RecheckSoilSpringAct(solver, stages(q), q)
            Next
        End Sub
        ''' <summary>
        ''' Switches on, at stage n, the springs of nodes below the stage's ground surface (an element split
        ''' in a new element may have left them off). None are switched off; errors skip the node.
        ''' </summary>
        Public Shared Sub RecheckSoilSpringAct(ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef n As Integer)
            ' With On Error Resume Next a failing statement is skipped and execution continues. If
            ' computing the surface level fails, y0 keeps its default of 0 for the comparisons
            ' below.
            On Error Resume Next
            ' Ground level of this stage at the wall's X position; only nodes strictly below it
            ' get springs switched on.
            Dim y0 As Double = SurfaceCalculations.Y_Surface(solver.RES.X, stage)
            ' All four spring sets are checked in one pass with the same elevation rule, so a node
            ' below ground is switched on on both faces.
            For Each springs As SoilMath.SoilData2() In {solver.ActiveSpringsA, solver.ActiveSpringsB, solver.PassiveSpringsA, solver.PassiveSpringsB}
                ' This loop covers index 0 as well, unlike the 1-based node loops elsewhere in
                ' this class.
                For i As Integer = 0 To springs.GetUpperBound(0)
                    ' The test is a strict inequality, so a node exactly at y0 is left as it was.
                    If solver.RES.EL(i) < y0 Then springs(i).IsActive(n) = True
                Next
            Next
        End Sub
        ''' <summary>
        ''' Runs the clay strength update for stages 1 to Count - 1, skipping any stage whose
        ''' UndrainedAnalysis is 2. perStage decides which column of the solver's per-stage stress
        ''' results is read. False reads the single column stageIndex for every stage, and True
        ''' reads each stage's own column.
        ''' </summary>
        Public Shared Sub SetUp_SuSVE_ClayStrengthsAllStages(ByRef stageIndex As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stages As List(Of StageListHelpers.StageSettings), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef perStage As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            If Not perStage Then
                For q = 1 To stages.Count - 1
                    If stages(q).UndrainedAnalysis <> 2 Then
                        ' Example: with stageIndex 3, stage 5 gets its strengths from column 3 of
                        ' AtRestV and ResultsRa.
                        SetUp_SuSVE_ClayStrengths(q, stageIndex, solver, soilLayers, stages(q), soilCode, projectInfo)
                    End If
                Next
            Else
                For q = 1 To stages.Count - 1
                    If stages(q).UndrainedAnalysis <> 2 Then
                        ' Here Index and IndexB are equal, so stage 5 reads column 5.
                        SetUp_SuSVE_ClayStrengths(q, q, solver, soilLayers, stages(q), soilCode, projectInfo)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Chooses the undrained strength factor CaseSu and passes it to the overload below. The
        ''' factor differs from 1 only when UseMultipleCodes is set. With SoilCode_Use it then comes
        ''' from the global Columns table at the stage's own code index and case, and otherwise from
        ''' case 1 of the soilCode passed in.
        ''' </summary>
        Public Shared Sub SetUp_SuSVE_ClayStrengths(ByRef Index As Integer, ByRef IndexB As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stageData As StageListHelpers.StageSettings, ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim CaseSu As Double
            If stageData.SoilCode_Use Then
                If stageData.UseMultipleCodes Then
                    CaseSu = SoilCodeDefaults.Columns(stageData.SoilCode_Index).Cases(stageData.SoilCode_Case).F_Su
                Else
                    CaseSu = 1
                End If
            Else
                If stageData.UseMultipleCodes Then
                    CaseSu = soilCode.Cases(1).F_Su
                Else
                    CaseSu = 1
                End If
            End If
            SetUp_SuSVE_ClayStrengths(Index, IndexB, solver, soilLayers, stageData, CaseSu, projectInfo)
        End Sub
        ''' <summary>
        ''' Recomputes, for one stage, the cohesion of clay springs whose layer strength grows with
        ''' vertical stress. Index selects the stage slot written in each spring, and IndexB selects
        ''' the column of the solver's stress results that is read. UndrainedAnalysis is an integer
        ''' tested as a Boolean here, so any nonzero value, including 2 and 3, runs the update.
        ''' </summary>
        Public Shared Sub SetUp_SuSVE_ClayStrengths(ByRef Index As Integer, ByRef IndexB As Integer, ByRef solver As WallAnalysis.WallSolver, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stageData As StageListHelpers.StageSettings, ByRef CaseSu As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            If stageData.UndrainedAnalysis Then
                Dim i As Integer
                ' Searches for at least one clay layer (SoilType 0) that has UseClaySVEslope set.
                For i = 0 To soilLayers.Count - 1
                    If soilLayers(i).SoilType = 0 And soilLayers(i).UseClaySVEslope Then Exit For
                Next
                ' When the search loop ends without Exit For, i equals soilLayers.Count and the
                ' stage is left untouched; an empty layer list takes this exit at once.
                If i = soilLayers.Count Then Exit Sub

                ' The arrays are sized from the second dimension of RES.EL, which also bounds the
                ' node loop below.
                Dim Su0(solver.RES.EL.GetUpperBound(1)) As Double
                Dim v(solver.RES.EL.GetUpperBound(1)) As Double
                Dim Y(solver.RES.EL.GetUpperBound(1)) As Double

                ' Nodes start at 1, so node 0 is not updated.
                For j = 1 To solver.RES.EL.GetUpperBound(1)
                    ' Active springs on both faces take their vertical stress from AtRestV at
                    ' column IndexB.
                    SetUpClaySoilSpringC_ForSuSVE(solver.ActiveSpringsA(j), Index, CaseSu, solver.AtRestV(j, IndexB), soilLayers, stageData, projectInfo)
                    SetUpClaySoilSpringC_ForSuSVE(solver.ActiveSpringsB(j), Index, CaseSu, solver.AtRestV(j, IndexB), soilLayers, stageData, projectInfo)
                    ' Su0 is read after the B-face update, so it holds the recomputed cohesion for
                    ' this node.
                    Su0(j) = solver.ActiveSpringsB(j).Cohesion(Index)
                    v(j) = solver.AtRestV(j, IndexB)
                    Y(j) = solver.RES.EL(j)
                    ' Passive springs use ResultsRa at the same column as their stress input
                    ' instead of AtRestV.
                    SetUpClaySoilSpringC_ForSuSVE(solver.PassiveSpringsA(j), Index, CaseSu, solver.ResultsRa(j, IndexB), soilLayers, stageData, projectInfo)
                    SetUpClaySoilSpringC_ForSuSVE(solver.PassiveSpringsB(j), Index, CaseSu, solver.ResultsRa(j, IndexB), soilLayers, stageData, projectInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Sets one spring's cohesion from a linear law: start strength times projectInfo.Offset
        ''' plus the layer's slope times vertical stress, divided by CaseSoil. The result is capped
        ''' at UndrainedShearStrength / CaseSu * Offset and floored at 0. Example: SuStart 20,
        ''' Offset 1, slope 0.25, stress 100 and CaseSoil 1.25 give 36; with UndrainedShearStrength
        ''' 60 the cap is 48, so 36 stays. The cap always divides by CaseSu, even when CaseSoil has
        ''' been reset to 1.
        ''' </summary>
        Public Shared Sub SetUpClaySoilSpringC_ForSuSVE(ByRef spring As SoilMath.SoilData2, ByRef Index As Integer, ByRef CaseSu As Double, ByRef verticalStress As Double, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef stageData As StageListHelpers.StageSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Springs that are off at this stage, springs in non-clay layers and layers without
            ' the slope option keep their cohesion.
            If spring.IsActive(Index) AndAlso soilLayers(spring.SoilIndex(Index)).SoilType = 0 AndAlso soilLayers(spring.SoilIndex(Index)).UseClaySVEslope Then
                ' With UndrainedAnalysis 3, layers flagged IsDrained are skipped; every other mode
                ' updates them.
                If stageData.UndrainedAnalysis <> 3 OrElse Not soilLayers(spring.SoilIndex(Index)).IsDrained Then
                    Dim CaseSoil As Double = CaseSu
                    ' Layers with UseInVariation False are not factored in the linear law, so
                    ' CaseSoil drops to 1.
                    If Not soilLayers(spring.SoilIndex(Index)).UseInVariation Then CaseSoil = 1
                    Dim z1 As Double = soilLayers(spring.SoilIndex(Index)).SuStart / CaseSu
                    Dim z2 As Double = soilLayers(spring.SoilIndex(Index)).UndrainedShearStrength / CaseSu
                    spring.Cohesion(Index) = (soilLayers(spring.SoilIndex(Index)).SuStart * projectInfo.Offset + soilLayers(spring.SoilIndex(Index)).fClaySVEslope * verticalStress) / CaseSoil
                    spring.Cohesion(Index) = Math.Min(spring.Cohesion(Index), z2 * projectInfo.Offset)
                    ' The floor keeps a negative slope or stress from producing negative cohesion.
                    spring.Cohesion(Index) = Math.Max(spring.Cohesion(Index), 0)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Entry point that fills spring properties for one wall or one alignment. CustomLayerLines
        ''' chooses between the boring-based long section and the custom layer-line path. A section
        ''' with any SoilZones goes to the zone-aware variant of each. This overload passes soilCode
        ''' and the project's Sleeves and SuProfiles to the base method.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardProperties(ByRef boringLog As BoringHelpers.Boring, ByRef solver As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef resetActive As Boolean, ByRef stageNo As Integer, ByRef CustomLayerLines As Boolean, ByRef wall As WallAnalysis.RetainingWall, ByRef logFile As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel, ByRef soilCode As SoilCodeDefaults.SoilCodeSet)
            '###################################################################################################################################################################################################'
            'Define soil properties for every soil layer  : base method
            '###################################################################################################################################################################################################'
            If Not CustomLayerLines Then
                ' logFile may be Nothing, in which case no message is written.
                If logFile IsNot Nothing Then logFile.WriteMSG("Setting up Springs Stage " & stageNo & " for Wall " & boringLog.Name)

                ' With zero zones the plain base path runs; otherwise the zone-aware variant runs,
                ' taking stageNo instead of the code set.
                If section.SoilZones.Count = 0 Then
                    SetUp_SoilSpringStandardProp_BASE(boringLog, solver, stages, flow, soilLayers, soilCode, section, resetActive, project.Sleeves, project.SuProfiles)
                Else
                    SetUp_SoilSpringStandardProp_BASE_WithZones(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo)
                End If
            Else
                ' On the custom path the message names the alignment by the solver's x position
                ' rather than by the boring.
                If logFile IsNot Nothing Then logFile.WriteMSG("Setting up Springs Stage " & stageNo & " for Alignment " & solver.RES.x)

                If section.SoilZones.Count = 0 Then
                    SetUp_SoilSpringStandardPropCustomLayerLines(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo, wall, project)
                Else
                    SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo, wall, project)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same routing as the overload above but without a soil code set. The non-zone
        ''' long-section case goes to the BASE overload that takes stageNo and the wall.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardProperties(ByRef boringLog As BoringHelpers.Boring, ByRef solver As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef resetActive As Boolean, ByRef stageNo As Integer, ByRef CustomLayerLines As Boolean, ByRef wall As WallAnalysis.RetainingWall, ByRef logFile As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)
            '###################################################################################################################################################################################################'
            'Define soil properties for every soil layer  : base method
            '###################################################################################################################################################################################################'
            If Not CustomLayerLines Then
                If logFile IsNot Nothing Then logFile.WriteMSG("Setting up Springs Stage " & stageNo & " for Wall " & boringLog.Name)

                If section.SoilZones.Count = 0 Then
                    'Non-Custom Long Section, One line at centre of wall, No Zones, range of stages
                    SetUp_SoilSpringStandardProp_BASE(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo, wall)
                Else
                    'Non-Custom Long Section, One line at centre of wall, With Zones, range of stages
                    SetUp_SoilSpringStandardProp_BASE_WithZones(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo)
                End If
            Else
                If logFile IsNot Nothing Then logFile.WriteMSG("Setting up Springs Stage " & stageNo & " for Alignment " & solver.RES.x)

                'This is the custom layerline option of the code
                If section.SoilZones.Count = 0 Then
                    'Custom Long Section, multiple lines within wall, No Zones, one stage
                    SetUp_SoilSpringStandardPropCustomLayerLines(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo, wall, project)
                Else
                    'Custom Long Section, multiple lines within wall, With Zones, one stage
                    SetUp_SoilSpringStandardPropCustomLayerLines_WitZones(boringLog, solver, stages, flow, soilLayers, section, resetActive, stageNo, wall, project)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Assigns spring properties for stages 1 to Count - 1 by handing each stage to
        ''' SetLeftSideSprings and then to SetRightSideSprings. The caller fills the layerSet
        ''' parameter with project.Sleeves.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardProp_BASE(ByRef boringLog As BoringHelpers.Boring, ByRef solver As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef resetActive As Boolean, ByRef layerSet As List(Of EarthPressure.SoilLayer2), ByRef suProfiles As List(Of ProfileStore.Profile))
            '###################################################################################################################################################################################################'
            'Define soil properties for every soil layer  : base method
            '###################################################################################################################################################################################################'
            Dim nly As Integer = boringLog.Nlayers
            ' nLi is the last stage index; stage 0 is never filled.
            Dim nLi As Integer = stages.Count - 1
            Dim sp_LH As Double
            Dim SP_Kh As Double
            'Convert from per m2 to per cm2
            sp_LH = 1 / section.ProjectInfo.w
            SP_Kh = section.ProjectInfo.z ^ 2

            'For All Stages assign soil properties to each spring
            'Loop all stages
            For Stage = 1 To stages.Count - 1
                ' The left side is set before the right side for each stage, and both receive the
                ' same layer lists and Su profiles.
                SetLeftSideSprings(boringLog, Stage, solver, soilLayers, stages, soilCode, section, layerSet, suProfiles)
                SetRightSideSprings(boringLog, Stage, solver, soilLayers, stages, soilCode, section, layerSet, suProfiles)
            Next
        End Sub
        ''' <summary>
        ''' Fills soil index, layer id, unit weights, stiffness, OCR, Ko, shear stiffness and
        ''' interface values for every node's four springs at each stage, from the boring's layers.
        ''' It then sets which springs are active and fixed from the stage's ground surfaces and
        ''' water levels. Finally it lets anchors switch off springs above the wall top.
        ''' </summary>
        Public Shared Sub SetUp_SoilSpringStandardProp_BASE(ByRef boringLog As BoringHelpers.Boring, ByRef solver As WallAnalysis.WallSolver, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef flow As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef resetActive As Boolean, ByRef stageNo As Integer, ByRef wall As WallAnalysis.RetainingWall)
            '###################################################################################################################################################################################################'
            'Define soil properties for every soil layer  : base method
            '###################################################################################################################################################################################################'
            Dim Start_Ind As Integer = 0
            ' nly serves as the highest index read from boringLog.Layers, so entries 0 to nly must
            ' exist.
            Dim nly As Integer = boringLog.Nlayers
            Dim nLi As Integer = stages.Count - 1
            Dim PL_Cur As Integer = Start_Ind
            ' These starting values are overwritten from ProjectInfo just below; w 0.4 gives sp_LH
            ' 2.5 and z 250 gives SP_Kh 62500.
            Dim sp_LH As Double = 2.5
            Dim SP_Kh As Double = 62500
            'Convert from per m2 to per cm2
            sp_LH = 1 / section.ProjectInfo.w
            ' Values divided by sp_LH are in effect multiplied by w: with w 0.4, a UnitWeightTotal
            ' of 18 is stored as 7.2. Stiffness becomes kReese times w times z squared; kReese 10
            ' with w 0.4 and z 250 gives 250000.
            SP_Kh = section.ProjectInfo.z ^ 2

            'For All Stages assign soil properties to each spring
            'Loop all stages
            For i2 = 1 To stages.Count - 1
                ' nly 0 means a single layer: Layers(0) is applied to every node, with layer id 0.
                If nly = 0 Then
                    Try
                        ' Nodes run from 1 to NodeCount, so index 0 of the spring arrays is not
                        ' touched.
                        For z = 1 To solver.NodeCount
                            'For a single layer we just start cutting the layer to the soil springs
                            solver.ActiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            solver.ActiveSpringsB(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            solver.PassiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            solver.PassiveSpringsB(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            solver.ActiveSpringsA(z).LayerIds(i2) = 0
                            solver.ActiveSpringsB(z).LayerIds(i2) = 0
                            solver.PassiveSpringsA(z).LayerIds(i2) = 0
                            solver.PassiveSpringsB(z).LayerIds(i2) = 0

                            ' Values are computed on ActiveSpringsA and copied to the other
                            ' springs, so all four springs of a node carry the same numbers for
                            ' this stage. The FrictionAngle slot receives UnitWeightTotal scaled
                            ' by sp_LH, and e50 is divided by 10.
                            solver.ActiveSpringsA(z).FrictionAngle(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).UnitWeightTotal / sp_LH
                            solver.ActiveSpringsA(z).UnitWeight(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).UnitWeightDry / sp_LH
                            solver.ActiveSpringsA(z).e50(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).e50 / 10
                            solver.ActiveSpringsA(z).Stiffness(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).kReese / sp_LH * SP_Kh
                            ' OCR always goes to slot 1, whatever the stage, so each stage writes
                            ' the same entry.
                            solver.ActiveSpringsA(z).OCR(1) = boringLog.Layers(Start_Ind).OCR
                            solver.ActiveSpringsA(z).Ko(i2) = boringLog.Layers(Start_Ind).Ko

                            solver.ActiveSpringsB(z).SoilIndex(i2) = (boringLog.Layers(Start_Ind).SoilTypeIndex)
                            solver.ActiveSpringsB(z).FrictionAngle(i2) = solver.ActiveSpringsA(z).FrictionAngle(i2)
                            solver.ActiveSpringsB(z).UnitWeight(i2) = solver.ActiveSpringsA(z).UnitWeight(i2)
                            solver.ActiveSpringsB(z).e50(i2) = solver.ActiveSpringsA(z).e50(i2)
                            solver.ActiveSpringsB(z).Stiffness(i2) = solver.ActiveSpringsA(z).Stiffness(i2)
                            solver.ActiveSpringsB(z).OCR(1) = boringLog.Layers(Start_Ind).OCR
                            'same
                            solver.ActiveSpringsB(z).Ko(i2) = solver.ActiveSpringsA(z).Ko(i2)

                            solver.PassiveSpringsB(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            ' These lines assign whole per-stage arrays rather than the slot for
                            ' stage i2.
                            solver.PassiveSpringsB(z).FrictionAngle = solver.ActiveSpringsA(z).FrictionAngle
                            solver.PassiveSpringsB(z).UnitWeight = solver.ActiveSpringsA(z).UnitWeight
                            solver.PassiveSpringsB(z).e50 = solver.ActiveSpringsA(z).e50
                            solver.PassiveSpringsB(z).Stiffness = solver.ActiveSpringsA(z).Stiffness
                            solver.PassiveSpringsB(z).OCR(1) = boringLog.Layers(Start_Ind).OCR

                            solver.PassiveSpringsB(z).Ko = solver.ActiveSpringsA(z).Ko

                            solver.PassiveSpringsA(z).Kx(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).ShearStiffnessZ
                            solver.PassiveSpringsB(z).Kx(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).ShearStiffnessZ
                            solver.PassiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(Start_Ind).SoilTypeIndex
                            solver.PassiveSpringsA(z).FrictionAngle(i2) = solver.ActiveSpringsA(z).FrictionAngle(i2)
                            solver.PassiveSpringsA(z).UnitWeight(i2) = solver.ActiveSpringsA(z).UnitWeight(i2)
                            solver.PassiveSpringsA(z).e50(i2) = solver.ActiveSpringsA(z).e50(i2)
                            solver.PassiveSpringsA(z).Stiffness(i2) = solver.ActiveSpringsA(z).Stiffness(i2)
                            solver.PassiveSpringsA(z).OCR(1) = boringLog.Layers(Start_Ind).OCR

                            solver.PassiveSpringsA(z).Ko = solver.ActiveSpringsA(z).Ko

                            ' PressureAu and PressureAv are per node, not per stage, so the last
                            ' stage processed decides their values.
                            solver.PressureAu(z) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).PoissonRatio
                            solver.PressureAv(z) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).PoissonRatio
                            ' Depth is one value per spring, holding the layer's
                            ' InterfaceFriction, and is rewritten at each stage.
                            solver.PassiveSpringsA(z).Depth = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).InterfaceFriction
                            solver.PassiveSpringsB(z).Depth = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).InterfaceFriction
                            solver.ActiveSpringsA(z).Depth = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).InterfaceFriction
                            solver.ActiveSpringsB(z).Depth = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).InterfaceFriction

                            solver.ActiveSpringsA(z).Kx(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).ShearStiffnessZ
                            solver.ActiveSpringsB(z).Kx(i2) = soilLayers(boringLog.Layers(Start_Ind).SoilTypeIndex).ShearStiffnessZ
                        Next

                    Catch ex As Exception
                        ' Any exception in the node loop shows the full exception text, captioned
                        ' with config text 904. The dialog's answer is not read, and the stage
                        ' loop goes on with the next stage.
                        MsgBox(ex.ToString, vbOKCancel, ReportModule.SelectConfigTextByIndex(904))
                    End Try
                ElseIf nly > 0 Then
                    'For more than one layer we perform a search at the wall depth to the next elevation and add the next soil layer to the list

                    PL_Cur = Start_Ind
                    ' The first pass fills the B springs on both faces and PressureAv. PL_Cur
                    ' walks down the boring as z increases, so nodes must run from top to bottom
                    ' and layers must be ordered by falling EL. The pointer moves at most one
                    ' layer per node.
                    For z = 1 To solver.NodeCount
                        'must search constantly because a change of layer may mean we can add one or more layers during a stage
                        If PL_Cur + 1 <= nly Then
                            If solver.RES.EL(z) < boringLog.Layers(PL_Cur).EL And solver.RES.EL(z) > boringLog.Layers(PL_Cur + 1).EL Then
                                PL_Cur = PL_Cur
                            End If
                            ' On this pass a node exactly at the next layer's top EL is placed in
                            ' the lower layer: with layer 1 starting at EL -3.0, a node at -3.0
                            ' gets layer 1.
                            If solver.RES.EL(z) <= boringLog.Layers(PL_Cur + 1).EL Then
                                PL_Cur += 1
                            End If
                        End If
                        ' Clamps the layer pointer to nly, the last layer index that can be read.
                        PL_Cur = Math.Min(PL_Cur, nly)


                        ' IsDrained on the B springs is written only for clay layers and takes the
                        ' layer's IsUndrained value. For other soils the flag keeps whatever the
                        ' spring held before.
                        If soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).SoilType = 0 Then
                            solver.ActiveSpringsB(z).IsDrained(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).IsUndrained
                            solver.PassiveSpringsB(z).IsDrained(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).IsUndrained

                        End If


                        ' The B springs record both the soil type index and the boring layer
                        ' number PL_Cur for this stage.
                        solver.ActiveSpringsB(z).SoilIndex(i2) = (boringLog.Layers(PL_Cur).SoilTypeIndex)
                        solver.PassiveSpringsB(z).SoilIndex(i2) = (boringLog.Layers(PL_Cur).SoilTypeIndex)
                        solver.ActiveSpringsB(z).LayerIds(i2) = PL_Cur
                        solver.PassiveSpringsB(z).LayerIds(i2) = PL_Cur

                        solver.ActiveSpringsB(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex

                        ' Uses the same conversions as the single-layer branch: unit-weight values
                        ' divided by sp_LH, e50 by 10, and stiffness from kReese times SP_Kh over
                        ' sp_LH.
                        solver.ActiveSpringsB(z).FrictionAngle(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).UnitWeightTotal / sp_LH
                        solver.ActiveSpringsB(z).UnitWeight(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).UnitWeightDry / sp_LH
                        solver.ActiveSpringsB(z).e50(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).e50 / 10
                        solver.ActiveSpringsB(z).Stiffness(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).kReese / sp_LH * SP_Kh
                        solver.ActiveSpringsB(z).OCR(1) = boringLog.Layers(PL_Cur).OCR
                        solver.ActiveSpringsB(z).Ko(i2) = boringLog.Layers(PL_Cur).Ko
                        solver.ActiveSpringsB(z).Depth = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).InterfaceFriction

                        solver.ActiveSpringsB(z).Kx(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).ShearStiffnessZ

                        solver.PassiveSpringsB(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex
                        solver.PassiveSpringsB(z).FrictionAngle(i2) = solver.ActiveSpringsB(z).FrictionAngle(i2)
                        solver.PassiveSpringsB(z).UnitWeight(i2) = solver.ActiveSpringsB(z).UnitWeight(i2)
                        solver.PassiveSpringsB(z).e50(i2) = solver.ActiveSpringsB(z).e50(i2)
                        solver.PassiveSpringsB(z).Stiffness(i2) = solver.ActiveSpringsB(z).Stiffness(i2)
                        solver.PassiveSpringsB(z).OCR(1) = boringLog.Layers(PL_Cur).OCR

                        solver.PassiveSpringsB(z).Ko(i2) = boringLog.Layers(PL_Cur).Ko

                        solver.PressureAv(z) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).PoissonRatio
                        solver.PassiveSpringsB(z).Depth = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).InterfaceFriction
                        solver.PassiveSpringsB(z).Kx(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).ShearStiffnessZ

                    Next

                    ' The second pass repeats the walk from the first layer to fill the A springs
                    ' and PressureAu.
                    PL_Cur = Start_Ind
                    For z = 1 To solver.NodeCount
                        'must search constantly because a change of layer may mean we can add one or more layers during a stage
                        If PL_Cur + 1 <= nly Then
                            If solver.RES.EL(z) < boringLog.Layers(PL_Cur).EL And Not solver.RES.EL(z) >= boringLog.Layers(PL_Cur + 1).EL Then
                                PL_Cur = PL_Cur
                            End If
                            ' The comparison is strict here, so a node exactly at a layer top
                            ' stays in the upper layer on the A side. At EL -3.0 the A springs get
                            ' layer 0, while the B springs got layer 1.
                            If solver.RES.EL(z) < boringLog.Layers(PL_Cur + 1).EL Then
                                PL_Cur += 1
                            End If
                        End If
                        PL_Cur = Math.Min(PL_Cur, nly)

                        ' The A springs record the soil type index and the boring layer number in
                        ' the same way as the B springs.
                        solver.ActiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex
                        solver.PassiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex
                        solver.ActiveSpringsA(z).LayerIds(i2) = PL_Cur
                        solver.PassiveSpringsA(z).LayerIds(i2) = PL_Cur
                        ' On the A side, non-clay layers are always marked drained, while clay
                        ' takes the layer's IsUndrained value.
                        If soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).SoilType <> 0 Then
                            solver.ActiveSpringsA(z).IsDrained(i2) = True
                            solver.PassiveSpringsA(z).IsDrained(i2) = True
                        Else
                            solver.ActiveSpringsA(z).IsDrained(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).IsUndrained
                            solver.PassiveSpringsA(z).IsDrained(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).IsUndrained
                        End If

                        solver.ActiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex
                        solver.ActiveSpringsA(z).FrictionAngle(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).UnitWeightTotal / sp_LH 'prefer boulder  1000
                        solver.ActiveSpringsA(z).UnitWeight(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).UnitWeightDry / sp_LH 'prefer boulder  1000
                        solver.ActiveSpringsA(z).e50(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).e50 / 10
                        solver.ActiveSpringsA(z).Stiffness(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).kReese / sp_LH * SP_Kh    'prefer boulder 5000

                        solver.ActiveSpringsA(z).OCR(1) = boringLog.Layers(PL_Cur).OCR
                        solver.ActiveSpringsA(z).Ko(i2) = boringLog.Layers(PL_Cur).Ko
                        solver.ActiveSpringsA(z).Depth = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).InterfaceFriction
                        solver.ActiveSpringsA(z).Kx(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).ShearStiffnessZ

                        solver.PassiveSpringsA(z).SoilIndex(i2) = boringLog.Layers(PL_Cur).SoilTypeIndex
                        solver.PassiveSpringsA(z).FrictionAngle(i2) = solver.ActiveSpringsA(z).FrictionAngle(i2)
                        solver.PassiveSpringsA(z).UnitWeight(i2) = solver.ActiveSpringsA(z).UnitWeight(i2)
                        solver.PassiveSpringsA(z).e50(i2) = solver.ActiveSpringsA(z).e50(i2)
                        solver.PassiveSpringsA(z).Stiffness(i2) = solver.ActiveSpringsA(z).Stiffness(i2)
                        solver.PassiveSpringsA(z).OCR(1) = boringLog.Layers(PL_Cur).OCR
                        solver.PassiveSpringsA(z).Ko(i2) = boringLog.Layers(PL_Cur).Ko
                        ' PressureAu is the A-side counterpart of the PressureAv set in the first
                        ' pass.
                        solver.PressureAu(z) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).PoissonRatio

                        solver.PassiveSpringsA(z).Depth = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).InterfaceFriction
                        solver.PassiveSpringsA(z).Kx(i2) = soilLayers(boringLog.Layers(PL_Cur).SoilTypeIndex).ShearStiffnessZ

                    Next

                End If
            Next

            'Reset Springs at Water
            'Every primary wall knows what wall springs it is connected to
            'and resets those that are not active

            'Reset springs attached every primary wall ----
            For iii = 1 To nLi
                'Loop the length of each secondary wall
                Dim vt_Aut As Integer = stages(iii).LeftSurface.GetUpperBound(1)
                ' The left surface is read at its last point, vt_Aut (the upper bound of its
                ' second dimension), and the right surface at its first point. Those two
                ' elevations decide activity on the active and passive faces.
                Dim vt_Avt As Integer = 1
                ' Default water levels: WaterData.Z for the active springs and PrimaryValue for
                ' the passive springs.
                Dim vt_YRt As Double = stages(iii).WaterData.Z
                Dim vt_Yt As Double = stages(iii).WaterData.PrimaryValue

                If stages(iii).WaterData.UseWaterLine Then
                    ' With a custom water line, both levels come from that line instead. The
                    ' active level is sampled at the wall's x, and the passive level at the x of
                    ' the right surface's first point.
                    vt_YRt = stages(iii).WaterData.CustomSurface.Y_Surface(solver.RES.x)
                    vt_Yt = stages(iii).WaterData.CustomSurface.Y_Surface(stages(iii).RightSurface(1).X)
                End If

                For z = 1 To solver.NodeCount

                    ' Activity is rewritten only when resetActive is set, while fixity below is
                    ' set on every call.
                    If resetActive Then

                        'If  WHOLE REST OF WALL IS ACTIVE BUT WE ARE BELOW DIGGING LEVEL, DEACTIVATE IT
                        If solver.RES.EL(z) < stages(iii).LeftSurface(vt_Aut).Y Then
                            ' Nodes below the left surface lose both active springs at this stage,
                            ' and nodes above it get both.
                            solver.ActiveSpringsA(z).IsActive(iii) = False
                            solver.ActiveSpringsB(z).IsActive(iii) = False
                        End If

                        If solver.RES.EL(z) > stages(iii).LeftSurface(vt_Aut).Y Then
                            solver.ActiveSpringsA(z).IsActive(iii) = True
                            solver.ActiveSpringsB(z).IsActive(iii) = True
                        End If

                        ' Exact equality splits the pair: at a dig level of 5.0, a node at 5.0
                        ' keeps the A spring on and turns the B spring off. This is an exact
                        ' Double comparison, so a level that differs only by rounding falls into
                        ' one of the other two cases.
                        If solver.RES.EL(z) = stages(iii).LeftSurface(vt_Aut).Y Then
                            solver.ActiveSpringsA(z).IsActive(iii) = True
                            solver.ActiveSpringsB(z).IsActive(iii) = False
                        End If

                        ' The passive pair follows the same three rules, measured against the
                        ' right surface's first point.
                        If solver.RES.EL(z) < stages(iii).RightSurface(vt_Avt).Y Then
                            solver.PassiveSpringsA(z).IsActive(iii) = False
                            solver.PassiveSpringsB(z).IsActive(iii) = False
                        End If

                        If solver.RES.EL(z) > stages(iii).RightSurface(vt_Avt).Y Then
                            solver.PassiveSpringsA(z).IsActive(iii) = True
                            solver.PassiveSpringsB(z).IsActive(iii) = True
                        End If

                        If solver.RES.EL(z) = stages(iii).RightSurface(vt_Avt).Y Then
                            solver.PassiveSpringsA(z).IsActive(iii) = True
                            solver.PassiveSpringsB(z).IsActive(iii) = False
                        End If

                    End If

                    ' Fixity starts True and is cleared only for nodes strictly below the water
                    ' level. With water at -2.0, a node at -3.0 is not fixed, and nodes at -1.0 or
                    ' -2.0 are.
                    solver.ActiveSpringsA(z).IsFixed(iii) = True
                    solver.ActiveSpringsB(z).IsFixed(iii) = True

                    If solver.RES.EL(z) < vt_YRt Then
                        solver.ActiveSpringsA(z).IsFixed(iii) = False
                        solver.ActiveSpringsB(z).IsFixed(iii) = False
                    End If

                    ' Passive springs use the passive-side level vt_Yt in the same way.
                    solver.PassiveSpringsA(z).IsFixed(iii) = True
                    solver.PassiveSpringsB(z).IsFixed(iii) = True


                    If solver.RES.EL(z) < vt_Yt Then
                        solver.PassiveSpringsA(z).IsFixed(iii) = False
                        solver.PassiveSpringsB(z).IsFixed(iii) = False
                    End If
                Next

                'Apply to retianing wall
                Try
                    ' When anchors are present, they may switch off wall springs above the current
                    ' wall top for stage iii, using the wall entry at stageNo. Any exception from
                    ' that call is swallowed and the stage loop goes on.
                    If section.Anchors IsNot Nothing Then
                        section.Anchors(1).DeactivateWallSpringsAboveCurrentWallTop(iii, solver, section.Anchors, stageNo, wall, section.Walls(stageNo))
                    End If
                Catch

                End Try


            Next

        End Sub

    End Class

End Module
