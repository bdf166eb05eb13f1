Partial Module SoilSpringSetup
    Public Sub SoilSpringPressuresKp(layerIndex As Integer, ByRef soil As SoilMath.SoilData2, ByRef sigmaV As Double, ByRef stage As StageListHelpers.StageSettings, ByRef wallFactor As Double, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef stress As Double, setResult As Boolean, ByRef undrainedCoeff As Double, ByRef layerInfo As ProjectInfoHelper.ProjectInfo2, Optional load_Factor As Double = 1)

        Dim PressureCoeff As Double = sigmaV
        Dim Contribution_of_Adhesion_to_Kp As Double = 0

        If soil.IsActive(layerIndex) = False Then
            soil.Flow(layerIndex) = 0
            soil.Porosity(layerIndex) = 0
            soil.Pressure(layerIndex) = 0
            soil.Sv(layerIndex) = sigmaV
            Exit Sub
        End If
        If soil.SoilType(layerIndex) = MODsoils.SoilType.CLAY Then
            Select Case stage.UndrainedAnalysis
                Case 0
                    'do nothing..
                Case 1
                    If soil.IsDrained(layerIndex) Then
                        'do nothing..
                    End If
                Case 2
                    PressureCoeff = undrainedCoeff
            End Select
        End If
        If writeReport And PressureCoeff = 0 Then report.Add_SimpleEqual(TextDecoder.Decode("", 59928), TextDecoder.Decode("", 59801), Math.Round(stress, 2), TextDecoder.Decode("", 62895))
        If stage.UseWallKpC Then
            Contribution_of_Adhesion_to_Kp = wallFactor
        End If
        soil.Sv(layerIndex) = sigmaV
        soil.Flow(layerIndex) = stress * PressureCoeff + 2 * (soil.Cohesion(layerIndex)) * ((stress * (1 + Contribution_of_Adhesion_to_Kp)) ^ 0.5)
        soil.Flow(layerIndex) = Math.Max(0, soil.Flow(layerIndex)) / load_Factor

        If setResult Then soil.R(layerIndex) = soil.Flow(layerIndex)
        If writeReport And PressureCoeff = 0 Then
            Dim _D_EqualTags(15), _D_RowTags(15), _D_MergedTags(15), _D_MappingTags(15) As String
            _D_EqualTags(1) = TextDecoder.Decode("", 59928) : _D_RowTags(1) = TextDecoder.Decode("", 59801) : _D_EqualTags(0) = GeometryHelpers.ConfigTextFour : _D_RowTags(0) = TextDecoder.Decode("", 63537)
            _D_EqualTags(3) = TextDecoder.Decode("", 58517) : _D_RowTags(3) = TextDecoder.Decode("", 59801) : _D_EqualTags(2) = TextDecoder.Decode("", 59199) & GeometryHelpers.ConfigTextSeven : _D_RowTags(2) = TextDecoder.Decode("", 59633)
            _D_EqualTags(15) = TextDecoder.Decode("", 63066) : _D_MergedTags(15) = TextDecoder.Decode("", 62213)
            If soil.SoilType(layerIndex) = MODsoils.SoilType.CLAY And stage.UndrainedAnalysis = SoilModule.UndrainedCluFlag.Alpha_Method Then _D_RowTags(0) = TextDecoder.Decode("", 60489) : _D_EqualTags(3) = TextDecoder.Decode("", 59919)
            report.Add_MergeGeneric(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61207), _D_MappingTags, _D_EqualTags, _D_RowTags, _D_MergedTags, Math.Round(soil.Flow(layerIndex), 2), layerInfo.Grade & TextDecoder.Decode("", 58673))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59633), Math.Round(Contribution_of_Adhesion_to_Kp, 2), TextDecoder.Decode("", 57680))
        End If
    End Sub
    Public Sub SoilSpringPressuresKa(layerIndex As Integer, ByRef soil As SoilMath.SoilData2, ByRef sigmaV As Double, ByRef stage As StageListHelpers.StageSettings, ByRef wallFactor As Double, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef stress As Double, setResult As Boolean, ByRef undrainedCoeff As Double, ByRef layerInfo As ProjectInfoHelper.ProjectInfo2, Optional load_Factor As Double = 1)
        Dim PressureCoeff As Double = sigmaV
        Dim Contribution_of_Adhesion_to_Ka As Double = 0

        If soil.IsActive(layerIndex) = False Then
            soil.Flow(layerIndex) = 0
            soil.Porosity(layerIndex) = 0
            soil.Pressure(layerIndex) = 0
            soil.Sv(layerIndex) = sigmaV
            Exit Sub
        End If
        If soil.SoilType(layerIndex) = MODsoils.SoilType.CLAY Then
            Select Case stage.UndrainedAnalysis
                Case 0
                    'do nothing..
                Case 1
                    If soil.IsDrained(layerIndex) Then
                        'do nothing..
                    End If
                Case 2
                    PressureCoeff = undrainedCoeff
            End Select
        End If
        If writeReport And PressureCoeff = 0 Then report.Add_SimpleEqual(TextDecoder.Decode("", 63659), TextDecoder.Decode("", 58140), Math.Round(stress, 2), TextDecoder.Decode("", 61805))
        If stage.UseWallKaC Then
            Contribution_of_Adhesion_to_Ka = wallFactor
        End If
        soil.Sv(layerIndex) = sigmaV
        soil.Porosity(layerIndex) = stress * PressureCoeff - 2 * (soil.Cohesion(layerIndex)) * ((stress * (1 + Contribution_of_Adhesion_to_Ka)) ^ 0.5)
        soil.Porosity(layerIndex) = Math.Max(0, soil.Porosity(layerIndex)) * load_Factor
        If setResult Then soil.R(layerIndex) = soil.Porosity(layerIndex)
        If writeReport And PressureCoeff = 0 Then
            Dim _D_EqualTags(15), _D_RowTags(15), _D_MergedTags(15), _D_MappingTags(15) As String
            _D_EqualTags(1) = TextDecoder.Decode("", 63659) : _D_RowTags(1) = TextDecoder.Decode("", 58140) : _D_EqualTags(0) = GeometryHelpers.ConfigTextFour : _D_RowTags(0) = TextDecoder.Decode("", 58723)
            _D_EqualTags(3) = TextDecoder.Decode("", 61288) : _D_RowTags(3) = TextDecoder.Decode("", 58140) : _D_EqualTags(2) = TextDecoder.Decode("", 59335) & GeometryHelpers.ConfigTextSeven : _D_RowTags(2) = TextDecoder.Decode("", 57613)
            _D_EqualTags(15) = TextDecoder.Decode("", 59578) : _D_MergedTags(15) = TextDecoder.Decode("", 62412)
            If soil.SoilType(layerIndex) = MODsoils.SoilType.CLAY And stage.UndrainedAnalysis = SoilModule.UndrainedCluFlag.Alpha_Method Then _D_RowTags(0) = TextDecoder.Decode("", 57933) : _D_EqualTags(3) = TextDecoder.Decode("", 61395)
            report.Add_MergeGeneric(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58223), _D_MappingTags, _D_EqualTags, _D_RowTags, _D_MergedTags, Math.Round(soil.Porosity(layerIndex), 2), layerInfo.Grade & TextDecoder.Decode("", 59611))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63076), Math.Round(Contribution_of_Adhesion_to_Ka, 2), TextDecoder.Decode("", 62053))
        End If
    End Sub

    Public Sub SetUp_SoilSpringStrengths(ByRef Current_Canvas As BoringHelpers.Boring, ByRef RES As WallAnalysis.WallSolver, ByRef Stages As List(Of StageListHelpers.StageSettings), flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef DrivenSide As SoilCodeDefaults.SoilCodeSet, ByRef SETTINGS As SummaryTableBuilder.DesignSection, ByRef DifferentModels_Dw_Dq_Posted As Boolean, ByRef CurrentStage As Integer, ByRef disable_Kp_Rankine_Clay_Calcs As Boolean, ByRef Update_SuSVE_StressInAllStages As Boolean, wall As WallAnalysis.RetainingWall, ByRef Report As FileUtilities.LogFile, ByRef borings As List(Of BoringHelpers.Boring), ByRef LayerLines As List(Of EarthPressure.SoilLayer2), ByRef sptRecords As List(Of SptAnalysis.BoringRecord), ByRef cptSoundings As List(Of CptAnalysis.CptSounding), ByRef project As CountryLookup.ProjectModel)

        If Not disable_Kp_Rankine_Clay_Calcs Then
            If (Not IsNothing(Report)) Then
                Report.WriteMSG(TextDecoder.Decode("", 59688) & CStr(CurrentStage) & TextDecoder.Decode("", 61651) & Current_Canvas.Name)
            End If
            If SETTINGS.SoilZones.Count = 0 Then
                Call SetUp_SoilSpringStrengths_BASE(Current_Canvas, RES, Stages, flowSettings, soilLayers, DrivenSide, SETTINGS, DifferentModels_Dw_Dq_Posted, CurrentStage, wall, LayerLines, project.SuProfiles)
            Else
                Call SetUp_SoilSpringStrengths_BASE_WithSoilZones(Current_Canvas, RES, Stages, flowSettings, soilLayers, DrivenSide, SETTINGS, DifferentModels_Dw_Dq_Posted, CurrentStage, wall, LayerLines, project.SuProfiles)
            End If
        Else
            If (Not IsNothing(Report)) Then
                Report.WriteMSG(TextDecoder.Decode("", 59431) & CStr(CurrentStage) & TextDecoder.Decode("", 62109) & CStr(RES.RES.x))
            End If
            If Not wall.UseRT_Wall Then
                If SETTINGS.SoilZones.Count = 0 Then
                    Call SetUp_SoilSpringStrengthsCustomLayerLines(Current_Canvas, RES, Stages, flowSettings, soilLayers, DrivenSide, SETTINGS, DifferentModels_Dw_Dq_Posted, CurrentStage, wall, LayerLines, project)
                Else
                    Call SetUp_SoilSpringStrengthsCustomLayerLines_WithSoilZones(Current_Canvas, RES, Stages, flowSettings, soilLayers, DrivenSide, SETTINGS, DifferentModels_Dw_Dq_Posted, CurrentStage, wall, LayerLines, project)
                End If
            Else
                Call SetUp_SoilSpringStrengthsCustomLayerLines_GravityWall(Current_Canvas, RES, Stages, flowSettings, soilLayers, DrivenSide, SETTINGS, DifferentModels_Dw_Dq_Posted, CurrentStage, SETTINGS.Walls(CurrentStage).TieRods, wall, LayerLines, project)
            End If
        End If
        SetUp_SoilSpringSoilTypes(RES, soilLayers, Stages.Count - 1)
        Call SetUp_SoilSpringStrengthsSPT_DS(RES, SETTINGS.Options, False, SETTINGS.ProjectInfo, SETTINGS, DrivenSide, sptRecords)
        Call SetUp_SoilSpringStrengthsCPT_DS(RES, SETTINGS.Options, True, SETTINGS.ProjectInfo, SETTINGS, DrivenSide, cptSoundings, soilLayers, borings)


        If Update_SuSVE_StressInAllStages = True Then
            Dim Showonce As New Integer
            Showonce = 1
            SetUp_SuSVE_ClayStrengthsAllStages(Showonce, RES, soilLayers, Stages, DrivenSide, SETTINGS.UpdateSuAtEveryStage, SETTINGS.ProjectInfo)
        End If
        For mm As Integer = 1 To SETTINGS.GetNumberOfStages()
            If Stages(mm).PileLayerSettings.AnalysisMode > 1 Then
                Dim LefthandKe As Double = Stages(mm).ReturnFScohesion(DrivenSide)
                AdjustSoilSpringStrengthsForUnsaturatedBehavior(mm, SETTINGS, Stages, RES, soilLayers, LefthandKe, project)
            End If
        Next
        RecheckSoilSpringAct(RES, Stages)
    End Sub
    Public Sub SetUp_SoilSpringStrengths_BASE(ByVal mx As BoringHelpers.Boring, ByRef Res As WallAnalysis.WallSolver, ByRef boring As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef Wat As List(Of EarthPressure.SoilLayer2), ByRef DrivenSide As SoilCodeDefaults.SoilCodeSet, ByRef settings As SummaryTableBuilder.DesignSection, ByRef DifferentModels_Dw_Dq_Posted As Boolean, ByRef CurrentStage As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef LayerLines As List(Of EarthPressure.SoilLayer2), ByRef rockProfiles As List(Of ProfileStore.Profile))

        '*************************************************************************
        'CALCULATES PASSIVE AND ACTIVE PRESSURES TO THE RIGHT AND LEFT OF THE WALL
        '*************************************************************************


        Dim n_of_soil_layers As Integer = mx.Nlayers()
        Dim Load_Factor As Double = 1 / settings.ProjectInfo.w
        Dim Load_Factor_Squared As Double = (settings.ProjectInfo.z) ^ 2
        For i As Integer = 1 To n_of_soil_layers
            Call SetLeftSideSprings(mx, i, Res, Wat, boring, DrivenSide, settings, LayerLines, rockProfiles)
            Call SetRightSideSprings(mx, i, Res, Wat, boring, DrivenSide, settings, LayerLines, rockProfiles)
        Next
        Dim r, n As Integer
        Dim current_Test As Double
        Dim PreviousStage_Y_top As Double

        For i As Integer = 1 To n_of_soil_layers

            n = boring(i).LeftSurface.GetUpperBound(1)
            r = 1
            current_Test = boring(i).WaterData.Z
            PreviousStage_Y_top = boring(i).WaterData.PrimaryValue
            If boring(i).WaterData.UseWaterLine Then
                current_Test = boring(i).WaterData.CustomSurface.Y_Surface(Res.RES.x)
                PreviousStage_Y_top = boring(i).WaterData.CustomSurface.Y_Surface(boring(i).RightSurface(1).X)
            End If
            For j As Integer = 1 To Res.NodeCount()
                If DifferentModels_Dw_Dq_Posted Then '(using another software models)
                    If Res.RES.EL(j) < boring(i).LeftSurface(n).Y Then '* All Nodes below laminar end should be fixed - GETS BURIED.
                        Res.ActiveSpringsA(j).IsActive(i) = False 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) > boring(i).LeftSurface(n).Y Then '* All Nodes above laminar end - activate spring on the left side (Support condition)
                        Res.ActiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = True
                    End If
                    If Res.RES.EL(j) = boring(i).LeftSurface(n).Y Then '* All Nodes coincident with laminar end - Set T to Support, M to free(where they meet)...
                        Res.ActiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) < boring(i).RightSurface(r).Y Then '* All Nodes below laminar end should be fixed - GETS BURIED.
                        Res.PassiveSpringsA(j).IsActive(i) = False     'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) > boring(i).RightSurface(r).Y Then       '* All Nodes above laminar end - activate spring on the left side (Support condition)
                        Res.PassiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = True
                    End If
                    If Res.RES.EL(j) = boring(i).RightSurface(r).Y Then          '* All Nodes coincident with laminar end - Set T to Support, M to free(where they meet)...
                        Res.PassiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = False
                    End If
                End If
                Res.ActiveSpringsA(j).v(i) = True       ' I can't set all to false on just one call, as L AND RAre overlapping. 
                Res.ActiveSpringsB(j).v(i) = True
                If Res.RES.EL(j) < current_Test Then
                    Res.ActiveSpringsA(j).v(i) = False
                    Res.ActiveSpringsB(j).v(i) = False
                End If


                Res.PassiveSpringsA(j).v(i) = True
                Res.PassiveSpringsB(j).v(i) = True
                If Res.RES.EL(j) < PreviousStage_Y_top Then
                    Res.PassiveSpringsA(j).v(i) = False
                    Res.PassiveSpringsB(j).v(i) = False
                End If
            Next

            Try
                If settings.Anchors IsNot Nothing Then
                    settings.Anchors(1).DeactivateWallSpringsAboveCurrentWallTop(i, Res, settings.Anchors, CurrentStage, wall, settings.Walls(CurrentStage))
                End If
            Catch ex As Exception

            End Try

        Next
    End Sub

    Public Sub SetUp_SoilSpringStrengthsCustomLayerLines(ByVal canvas As BoringHelpers.Boring, ByRef Res As WallAnalysis.WallSolver, ByRef boring As List(Of StageListHelpers.StageSettings), ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef Wat As List(Of EarthPressure.SoilLayer2), ByRef DrivenSide As SoilCodeDefaults.SoilCodeSet, ByRef settings As SummaryTableBuilder.DesignSection, ByRef DifferentModels_Dw_Dq_Posted As Boolean, ByRef CurrentStage As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef LayerLines As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)

        '*************************************************************************
        'CALCULATES PASSIVE AND ACTIVE PRESSURES TO THE RIGHT AND LEFT OF THE WALL
        '*************************************************************************


        'EQUIVALENT CANVAS:
        Dim Equivalent_Canvas As New BoringHelpers.Boring(True, True)
        canvas.CopyTo(Equivalent_Canvas, True, True)
        Equivalent_Canvas.Nlayers() 'Because Canvas n of layers calculation includes 1 top fictitious layer

        Dim n_of_soil_layers As Integer = boring.Count - 1
        Dim Load_Factor As Double = 1 / settings.ProjectInfo.w
        Dim Load_Factor_Squared As Double = (settings.ProjectInfo.z) ^ 2

        settings.SurfaceLines(1).GenerateEquivalentBoringAtX(1, Res.RES.x, settings, Equivalent_Canvas, Wat, project)
        Equivalent_Canvas.Nlayers()
        For i As Integer = 1 To n_of_soil_layers
            Call SetLeftSideSprings(Equivalent_Canvas, i, Res, Wat, boring, DrivenSide, settings, LayerLines, project.SuProfiles)
        Next

        settings.SurfaceLines(1).GenerateEquivalentBoringAtX(1, boring(1).RightSurface(1).X, settings, Equivalent_Canvas, Wat, project)
        Equivalent_Canvas.Nlayers()
        For i As Integer = 1 To n_of_soil_layers
            Call SetRightSideSprings(Equivalent_Canvas, i, Res, Wat, boring, DrivenSide, settings, LayerLines, project.SuProfiles)
        Next

        Dim r, n As Integer
        Dim current_Test As Double
        Dim PreviousStage_Y_top As Double

        For i As Integer = 1 To n_of_soil_layers

            n = boring(i).LeftSurface.GetUpperBound(1)
            r = 1
            current_Test = boring(i).WaterData.Z
            PreviousStage_Y_top = boring(i).WaterData.PrimaryValue
            If boring(i).WaterData.UseWaterLine Then
                current_Test = boring(i).WaterData.CustomSurface.Y_Surface(Res.RES.x)
                PreviousStage_Y_top = boring(i).WaterData.CustomSurface.Y_Surface(boring(i).RightSurface(1).X)
            End If
            For j As Integer = 1 To Res.NodeCount()
                If DifferentModels_Dw_Dq_Posted Then '(using another software models)
                    If Res.RES.EL(j) < boring(i).LeftSurface(n).Y Then '* All Nodes below laminar end should be fixed - GETS BURIED.
                        Res.ActiveSpringsA(j).IsActive(i) = False 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) > boring(i).LeftSurface(n).Y Then '* All Nodes above laminar end - activate spring on the left side (Support condition)
                        Res.ActiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = True
                    End If
                    If Res.RES.EL(j) = boring(i).LeftSurface(n).Y Then '* All Nodes coincident with laminar end - Set T to Support, M to free(where they meet)...
                        Res.ActiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.ActiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) < boring(i).RightSurface(r).Y Then '* All Nodes below laminar end should be fixed - GETS BURIED.
                        Res.PassiveSpringsA(j).IsActive(i) = False     'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = False
                    End If
                    If Res.RES.EL(j) > boring(i).RightSurface(r).Y Then       '* All Nodes above laminar end - activate spring on the left side (Support condition)
                        Res.PassiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = True
                    End If
                    If Res.RES.EL(j) = boring(i).RightSurface(r).Y Then          '* All Nodes coincident with laminar end - Set T to Support, M to free(where they meet)...
                        Res.PassiveSpringsA(j).IsActive(i) = True 'I can't set all to false on just one call, as L AND RAre overlapping. 
                        Res.PassiveSpringsB(j).IsActive(i) = False
                    End If
                End If

                Res.ActiveSpringsA(j).v(i) = True       ' I can't set all to false on just one call, as L AND RAre overlapping. 
                Res.ActiveSpringsB(j).v(i) = True
                If Res.RES.EL(j) < current_Test Then
                    Res.ActiveSpringsA(j).v(i) = False
                    Res.ActiveSpringsB(j).v(i) = False
                End If


                Res.PassiveSpringsA(j).v(i) = True
                Res.PassiveSpringsB(j).v(i) = True
                If Res.RES.EL(j) < PreviousStage_Y_top Then
                    Res.PassiveSpringsA(j).v(i) = False
                    Res.PassiveSpringsB(j).v(i) = False
                End If
            Next
            Try
                If settings.Anchors IsNot Nothing Then
                    settings.Anchors(1).DeactivateWallSpringsAboveCurrentWallTop(i, Res, settings.Anchors, CurrentStage, wall, settings.Walls(CurrentStage))
                End If

            Catch ex As Exception

            End Try
        Next
        Return
    End Sub
End Module
