' Runs the per-stage water pressure, wave pressure, vertical stress and spring steps for one
' design section. The all-stages routine sets up standard spring properties once, then calls the
' single-stage routine for each stage with that stage's entry from CasesTable, and finally sets up
' clay strengths across all stages. Each stage call writes its results into the shared ByRef
' objects, mainly TheCase, DS and LEM_Controls. Within a stage, the water, wave, vertical stress
' and optional flood steps run before spring activation.
Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        Public Shared Sub CalculateLEM_WaterPressuresAndVerticalStressesAllStages(ByRef InputMotion As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef CasesTable As List(Of StageListHelpers.StageSettings), ByRef LEM_Results As FlowBoundaryHelpers.FlowSettings, ByRef SoilData As BoringHelpers.Boring, ByRef LEM_Controls As List(Of EarthPressure.SoilLayer2), ByRef SoilStrengths As SoilCodeDefaults.SoilCodeSet, ByRef RunLEM As Boolean, ByRef CHECKER As Integer, ByRef A As ProjectInfoHelper.ProjectInfo2, ByRef AddWallCase As WallAnalysis.RetainingWall, ByRef XMLPROPERTIES As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)


            ' Runs once before any stage is processed; the Boolean argument is CBool of
            ' BinaryResources.GetInt(0), which is True for any nonzero value.
            Call SetUp_SoilSpringStandardProperties(SoilData, InputMotion, CasesTable, LEM_Results, LEM_Controls, DS, CBool(BinaryResources.GetInt(0)), CHECKER, RunLEM, AddWallCase, XMLPROPERTIES, Project)

            ' Visits stage numbers from GetInt(1) through DS.GetNumberOfStages() inclusive,
            ' stepping by GetInt(0); CasesTable is indexed by the same number, so it needs an
            ' entry for every visited index.
            For i As Integer = BinaryResources.GetInt(1) To DS.GetNumberOfStages() Step BinaryResources.GetInt(0)
                Call CalculateLEM_WaterPressuresAndVerticalStresses(i, InputMotion, DS, CasesTable(i), LEM_Results, SoilData, LEM_Controls, SoilStrengths, RunLEM, CHECKER, A, AddWallCase, XMLPROPERTIES, Project)
            Next

            ' Runs only after the loop, so clay strengths are set up once every stage's water
            ' pressures and vertical stresses have been written.
            Call SetUp_SuSVE_ClayStrengthsAllStages(BinaryResources.GetInt(1), InputMotion, LEM_Controls, CasesTable, SoilStrengths, DS.UpdateSuAtEveryStage, DS.ProjectInfo)

        End Sub


        ''' <summary>
        ''' Works on one stage and writes its results into TheCase, DS and the other ByRef objects
        ''' rather than returning a value.
        ''' </summary>
        Public Shared Sub CalculateLEM_WaterPressuresAndVerticalStresses(ByRef Stage As Integer, ByRef InputMotion As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef TheCase As StageListHelpers.StageSettings, ByRef LEM_Results As FlowBoundaryHelpers.FlowSettings, ByRef SoilData As BoringHelpers.Boring, ByRef LEM_Controls As List(Of EarthPressure.SoilLayer2), ByRef SoilStrengths As SoilCodeDefaults.SoilCodeSet, ByRef RunLEM As Boolean, ByRef CHECKER As Integer, ByRef A As ProjectInfoHelper.ProjectInfo2, ByRef AddWallCase As WallAnalysis.RetainingWall, ByRef XMLPROPERTIES As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)

            ' Reset on every call, so each stage gets a fresh SurfaceLine instead of one left by
            ' an earlier call.
            TheCase.WaterData.UseSeepage = CBool(BinaryResources.GetInt(1))
            TheCase.WaterData.SecondarySurface = New SurfaceLineModule.SurfaceLine

            ' The single-wall water routine runs only when DS.UseRightWall is False.
            If DS.UseRightWall = False Then
                Call FlowBoundaryHelpers.Calculate_WaterPressures(Stage, InputMotion, TheCase, TheCase.WaterData, SoilData, A, LEM_Controls, SoilStrengths, DS, RunLEM, AddWallCase, CBool(BinaryResources.GetInt(0)), XMLPROPERTIES, Project)
            End If

            If DS.GetNumberOfWalls() > BinaryResources.GetInt(1) Then
                ' When the wall count exceeds GetInt(1), the two-wall routine is chosen by
                ' default.
                Dim RunTwoWallsWaterForces As Boolean = CBool(BinaryResources.GetInt(1))


                ' For CHECKER 0 with a water mode equal to GetInt(2) or GetInt(19), the flag is
                ' replaced by CBool(GetInt(0)).
                If CHECKER = 0 AndAlso (TheCase.WaterData.Mode = BinaryResources.GetInt(2) Or TheCase.WaterData.Mode = BinaryResources.GetInt(19)) Then
                    RunTwoWallsWaterForces = CBool(BinaryResources.GetInt(0))
                End If


                If RunTwoWallsWaterForces Then


                    ' Passes wall CHECKER's settings together with the stage and water data of
                    ' walls GetInt(1) and GetInt(0) for this stage.
                    FlowBoundaryHelpers.Calculate_WaterPressures_2WALLS(Stage, DS.Walls(CHECKER).Settings, DS.Walls(BinaryResources.GetInt(1)).Stages(Stage), DS.Walls(BinaryResources.GetInt(0)).Stages(Stage), DS.Water(BinaryResources.GetInt(1), Stage), DS.Water(BinaryResources.GetInt(0), Stage), SoilData, CHECKER, DS.ProjectInfo, LEM_Controls, SoilStrengths, DS, RunLEM, CBool(BinaryResources.GetInt(0)), XMLPROPERTIES, Project)

                    ' Wall CHECKER takes wall GetInt(1)'s partial-coefficient earth pressures for
                    ' this stage.
                    DS.Walls(CHECKER).Stages(Stage).ConstantPatialCoefficientEarthPressures = DS.Walls(BinaryResources.GetInt(1)).Stages(Stage).ConstantPatialCoefficientEarthPressures

                ElseIf If(TheCase.WaterData.Mode = BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1) And If(TheCase.WaterData.Mode = BinaryResources.GetInt(19), 1, 0) = BinaryResources.GetInt(1) Then

                    Call FlowBoundaryHelpers.Calculate_WaterPressures(Stage, InputMotion, TheCase, TheCase.WaterData, SoilData, A, LEM_Controls, SoilStrengths, DS, RunLEM, AddWallCase, CBool(BinaryResources.GetInt(0)), XMLPROPERTIES, Project)

                End If


            End If


            ' Wave pressures are computed before vertical stresses, with GetDouble(9) passed as
            ' the numeric argument.
            TheCase.WaveSettings.CalculateWavePressures(Stage, DS, CHECKER, TheCase.MyXML, InputMotion, Project, CBool(BinaryResources.GetInt(1)), SoilStrengths, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9))

            Calculate_VerticalStresses_Soil(Stage, AddWallCase, SoilData, TheCase, LEM_Results, A.UnitSystem, LEM_Controls, DS.ProjectInfo, DS, CHECKER, RunLEM, SoilStrengths, CBool(BinaryResources.GetInt(0)), TheCase.MyXML, InputMotion, Project)

            ' Flood pressures are added only when CalculationMode exceeds GetInt(1), using the
            ' SoilStrengths case at index GetInt(1).
            If TheCase.FloodSettings.CalculationMode > BinaryResources.GetInt(1) Then
                DebrisLoadModule.Context.CalculateFloodPressuresOnWallSide(DS, Stage, CHECKER, InputMotion, SoilStrengths.Cases(BinaryResources.GetInt(1)), Project.Walls, CBool(BinaryResources.GetInt(1)), BinaryResources.GetDouble(9), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), TheCase.MyXML)
            End If

            ' Springs are activated only after all pressure and stress steps have run, and
            ' SV_Springs follows for the same stage.
            Call Activate_Springs(Stage, InputMotion, TheCase, DS, CHECKER, AddWallCase)

            Call SV_Springs(Stage, InputMotion)

        End Sub

    End Class
End Module
