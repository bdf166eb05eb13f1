Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' Copy this <see cref="DesignSection"/> instance to <paramref name="target"/>. This method copies almost everything.
        ''' </summary>
        Public Sub Copy_DesignSection(ByRef target As DesignSection,
                        ByVal CopySoilUnitWeight As Boolean,
                        ByVal CopyWaterTable As Boolean,
                        ByVal CopySoilProperties As Boolean,
                        ByVal CopyStages As Boolean,
                        ByVal Copy_IgnoreSoils As Boolean,
                        ByVal CopyFlexuralStiffness As Boolean,
                        ByVal CopyProjectInfo As Boolean,
                        ByVal CopyStagesData As Boolean,
                        ByVal CopyLoadCombination As Boolean,
                        ByVal CopySearches As Boolean,
                        ByVal Copy_HardeningSoil_Solution As Boolean,
                        ByRef CopyParameters As Boolean,
                        ByRef NoPenetrationResults As Boolean,
                        ByRef project As CountryLookup.ProjectModel)

            ' Because target is passed ByRef, a Nothing target is replaced here by a new
            ' DesignSection, and the caller's variable receives that new instance.
            If (target Is Nothing) Then target = New DesignSection

            ' copyModel is handed to each wall's Copy and each stage's Copy_Methods below. It
            ' becomes False only when CopyParameters is False and the target already has
            ' HasFemModel set.
            Dim copyModel As Boolean = True
            Dim n As Integer
            Dim n2 As Integer
            Dim stageCount As Integer
            Dim MethodNo As Integer
            Dim i As Integer
            Dim j As Integer

            ' Each group below has its own Try and swallows its own failures. Anything that
            ' escapes them reaches the message box at the end and skips the remaining steps.
            Try

                'ProjectInfo
                If CopyProjectInfo Then
                    target.Name = Name
                End If

                'Parameters
                If CopyParameters Then
                    ' HasResults and HasFemModel are copied only when CopyParameters is set.
                    ' Otherwise the target keeps its own values, and these decide copyModel.
                    target.HasResults = HasResults
                    target.HasFemModel = HasFemModel
                ElseIf target.HasFemModel Then
                    copyModel = False
                End If

                target.HasToeBerm = HasToeBerm

                ' With Copy_HardeningSoil_Solution set, the target keeps its own conventional,
                ' spring and model-type choices. The same flag is also passed to the stage surface
                ' and method copies further down.
                If Not Copy_HardeningSoil_Solution Then
                    target.UseConventional = UseConventional
                    target.UseSprings = UseSprings
                    target.ModelType = ModelType
                End If

                target.Geometry = ProjectInfo
                target.ProjectInfo = ProjectInfo

                UnitConversions.SetDefaultGlobal(target.GroundProfile, target.Geometry)

                target.GroundProfile = GroundProfile

                target.OptionNoTension = OptionNoTension
                target.FootingCount = FootingCount

                target.ActiveWallIndex = ActiveWallIndex

                target.FemIterations = FemIterations

                target.FEMenableK0Conditions = FEMenableK0Conditions
                target.SolverStep = SolverStep
                target.AngleFromY = AngleFromY
                target.Auto_Redesign_Supports = Auto_Redesign_Supports

                target.AutoSoilKpFlag = AutoSoilKpFlag

                target.AutoRedesignFlag = AutoRedesignFlag

                target.Auto_SoilKp = Auto_SoilKp

                target.Auto_SoilKp_Caquot = Auto_SoilKp_Caquot

                target.Auto_SoikKo_Paratie = Auto_SoikKo_Paratie

                target.LoadCase = LoadCase

                target.ScaleFactor = ScaleFactor


                target.UserDrivingSide = UserDrivingSide
                target.ProblemType = ProblemType

                target.ShapeType = ShapeType

                target.UseLimitState = UseLimitState

                target.Depth2 = Depth2

                target.UseElastic = UseElastic
                target.SlipFactor = SlipFactor

                target.StageCountSetting = StageCountSetting

                target.BoringIndex = BoringIndex

                target.SPTindex = SPTindex

                target.CPTindex = CPTindex

                target.ConcCodeIndex = ConcCodeIndex

                target.MySupportConcCodeALL = MySupportConcCodeALL

                target.MySupportConcCodeULT = MySupportConcCodeULT

                target.MySteelCode = MySteelCode


                target.ControlESP = ControlESP
                target.CopyParatieDirectory = CopyParatieDirectory

                target.MySupportSteelCodeALL = MySupportSteelCodeALL
                target.MySupportSteelCodeULT = MySupportSteelCodeULT

                target.ConvergeIterations = ConvergeIterations
                target.ReferenceDepth = ReferenceDepth

                target.SizeStandard = SizeStandard

                target.UseRightWall = UseRightWall
                target.IsDesignCheckPassed = IsDesignCheckPassed

                target.UseSoilBonds = UseSoilBonds

                target.UseCustomMode = UseCustomMode

                target.StackDiagramsTypeL = StackDiagramsTypeL

                target.StackDiagramsTypeR = StackDiagramsTypeR

                target.SteelCodeIndex = SteelCodeIndex
                target.ConcCodeIndex = ConcCodeIndex

                target.CopyParatieDirectory = CopyParatieDirectory

                target.DoNotPerformStructuralDesign = DoNotPerformStructuralDesign

                target.ExamineHighSeismicReinfRequire = ExamineHighSeismicReinfRequire

                target.HasWarnings = HasWarnings

                If CopyLoadCombination Then
                    target.UseLoadCombination = UseLoadCombination
                    target.LoadCombinationIndex = LoadCombinationIndex
                End If


                target.Crack_AllowWidth_LongTerm = Crack_AllowWidth_LongTerm
                target.Crack_AllowWidth_ShortTerm = Crack_AllowWidth_ShortTerm

                target.CustomSoilLineTablePosition = CustomSoilLineTablePosition
                target.UseCustomResultAxisElevation = UseCustomResultAxisElevation
                target.CustomAxisElevationDifference = CustomAxisElevationDifference


                target.HasGroundwater = HasGroundwater
                target.PileCount = PileCount
                target.MeshSetting = MeshSetting
                target.MaxIterations = MaxIterations

                ' A Nothing Options on the source is first replaced by a new SoilSample, so the
                ' source itself changes here and CopyTo always has an object to copy from.
                If Options Is Nothing Then Options = New SoilModule.SoilSample
                Options.CopyTo(target.Options)

                target.WaterLevel = WaterLevel

                target.HasWater = HasWater

                target.SolverMode = SolverMode

                target.FE_HardeningSoil_Solution = FE_HardeningSoil_Solution
                target.HasWaterPressure = HasWaterPressure

                target.MinBasalStability = MinBasalStability

                target.FrictionAngle = FrictionAngle

                target.DilatancyAngle = DilatancyAngle

                target.Cohesion = Cohesion

                target.IsStable = IsStable

                target.ShowResults = ShowResults

                'StaticsAndSafetyParameters 

                target.STAT_Use = STAT_Use
                target.STAT_nITER = STAT_nITER

                target.STAT_Confidence = STAT_Confidence

                target.STAT_AutoSTRconfidence = STAT_AutoSTRconfidence


                '-------------------------------------------------------
                'Walls redimension
                target.UseRightWall = UseRightWall

                ' The wall and stage counts are used as upper bounds, because the loops below run
                ' 0 To n. The target is resized with them before any loop indexes target.Walls(i)
                ' or STAGES(i).
                n = GetNumberOfWalls()
                target.SetNumberOfWalls(n)


                stageCount = GetNumberOfStages()
                target.RedimPreserveStaging(stageCount)


                target.LastModified = LastModified
                target.UseSuProfile = UseSuProfile

                target.DesignIndex = DesignIndex

                target.ExcavationOffset = ExcavationOffset


                target.DesignMode = DesignMode

                target.DesignStage = DesignStage
                target.PressureFactor = PressureFactor


                target.PressureLimit = PressureLimit
                target.ModelIndex = ModelIndex

                ' If the clone fails, the target keeps whatever CalculationOptions it already had.
                Try
                    target.CalculationOptions = CalculationOptions.Clone
                Catch ex As Exception

                End Try

                'Walls
                For i = 0 To n
                    ' The walls are copied first, since the tie-rod path and stage steps that
                    ' follow read target.Walls(i).MyWall.
                    Me.Walls(i).MyWall.Copy(target.Walls(i).MyWall, True, True, NoPenetrationResults, True, copyModel)
                Next

                Try
                    n = GetNumberOfWalls()

                    ' For each wall, tie-rod data is copied first. Set_RT_WallPath then runs
                    ' against the target's own wall, ProjectInfo and the project, so it depends on
                    ' the MyWall copies made just above.
                    For i = 0 To n
                        Dim newWall As New WallStressCalculator.WallData
                        WallStressCalculator.Copy_RT_Wall(Me.Walls(i).TieRods, target.Walls(i).TieRods)
                        WallStressCalculator.Set_RT_WallPath(target.Walls(i).TieRods, target.Walls(i).MyWall, target.ProjectInfo, project)
                    Next

                Catch ex As Exception

                End Try


                'WallElements

                Try
                    BeamDrawing.CopyWallElements(Me.Anchors, target.Anchors)

                Catch ex As Exception

                End Try

                Try
                    BeamDesignHelpers.CopyWaleBeams(Me.Beams, target.Beams, True)

                Catch ex As Exception

                End Try


                Try
                    target.UseCustomLineMode = UseCustomLineMode

                    ' The target list is cleared and rebuilt. A new SurfaceLine is added before
                    ' each Copy so that index i exists in the target. An empty source leaves the
                    ' target list empty.
                    target.SurfaceLines.Clear()

                    If Me.SurfaceLines.Count > 0 Then
                        n = Me.SurfaceLines.Count - 1
                        For i = 0 To n

                            target.SurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                            Me.SurfaceLines(i).Copy(Me.SurfaceLines(i), target.SurfaceLines(i))

                        Next
                    End If

                Catch ex As Exception

                End Try

                ' From here on, n is the source's stage upper bound. The earlier values of n, used
                ' for walls and surface lines, no longer apply.
                n = GetNumberOfStages()

                'stages
                If Not CopyStagesData Then

                    ' When stage data is not copied, the target's soil code index, case and use
                    ' per stage are saved from its wall 0. They are then written to every wall of
                    ' the resized target.
                    Dim OldNStages As Integer
                    Try
                        ' An unreadable stage count gives -1, which skips both the saving and the
                        ' writing back.
                        OldNStages = target.GetNumberOfStages
                    Catch ex As Exception
                        OldNStages = -1
                    End Try

                    ' The saved arrays are sized to the larger of the two upper bounds, so any
                    ' stage index of either section fits.
                    MethodNo = Math.Max(OldNStages, n)

                    Dim CodeIndex(MethodNo) As Integer
                    Dim SoilCode_Cases(MethodNo) As Integer
                    Dim UseCase(MethodNo) As Boolean

                    If OldNStages >= 0 Then
                        For i = 0 To OldNStages
                            CodeIndex(i) = target.Walls(0).STAGES(i).SoilCode_Index
                            SoilCode_Cases(i) = target.Walls(0).STAGES(i).SoilCode_Case
                            UseCase(i) = target.Walls(0).STAGES(i).SoilCode_Use
                        Next
                    End If


                    For w As Integer = 0 To Me.GetNumberOfWalls()

                        If OldNStages >= 0 Then
                            ' Only stages that both sections have get their own saved values back.
                            Dim TotStages As Integer = Math.Min(OldNStages, n)

                            For i = 0 To TotStages
                                If target.Walls(w).STAGES(i) Is Nothing Then target.Walls(w).STAGES(i) = New StageListHelpers.StageSettings

                                target.Walls(w).STAGES(i).SoilCode_Index = CodeIndex(i)
                                target.Walls(w).STAGES(i).SoilCode_Case = SoilCode_Cases(i)
                                target.Walls(w).STAGES(i).SoilCode_Use = UseCase(i)

                            Next

                            ' New stages repeat the last saved stage. Example: the target had
                            ' stages 0 to 2 (OldNStages 2) and the source has 0 to 4 (n 4). Stages
                            ' 0 to 2 get their saved values, and stages 3 and 4 get stage 2's
                            ' values.
                            If n > OldNStages Then

                                For i = OldNStages + 1 To MethodNo
                                    If target.Walls(w).STAGES(i) Is Nothing Then target.Walls(w).STAGES(i) = New StageListHelpers.StageSettings

                                    target.Walls(w).STAGES(i).SoilCode_Index = CodeIndex(OldNStages)
                                    target.Walls(w).STAGES(i).SoilCode_Case = SoilCode_Cases(OldNStages)
                                    target.Walls(w).STAGES(i).SoilCode_Use = UseCase(OldNStages)

                                Next
                            End If


                        End If


                    Next



                End If


                ' For each wall and each source stage 0 To n, a missing target stage is created
                ' first. Then its name, factors, surfaces, methods and water data are copied, and
                ' CopyStagesData reaches Copy_Methods here.
                For w As Integer = 0 To Me.GetNumberOfWalls()

                    For i = 0 To n
                        If target.Walls(w).STAGES(i) Is Nothing Then target.Walls(w).STAGES(i) = New StageListHelpers.StageSettings

                        Try
                            ' Every wall takes its stage names from the source's wall 0. If this
                            ' fails, the target's name is left as it was.
                            target.Walls(w).STAGES(i).Name = Me.Walls(0).STAGES(i).Name

                        Catch ex As Exception

                        End Try

                        target.Walls(w).STAGES(i).FactorA = Me.Walls(w).STAGES(i).FactorA
                        target.Walls(w).STAGES(i).FactorB = Me.Walls(w).STAGES(i).FactorB

                        Me.Walls(w).STAGES(i).CopyStage_Surfaces(target.Walls(w).STAGES(i), True, Copy_HardeningSoil_Solution)

                        Me.Walls(w).STAGES(i).Copy_Methods(target.Walls(w).STAGES(i), CopyStagesData, False, False, Copy_HardeningSoil_Solution, copyModel)

                        Me.Walls(w).STAGES(i).CopyStage_WaterData(Me.Walls(w).STAGES(i).WaterData, target.Walls(w).STAGES(i).WaterData)

                    Next

                    ' Groundwater is copied once per wall, after all of that wall's stages.
                    FlowBoundaryHelpers.CopyWater(Me.Walls(w).GroundWater, target.Walls(w).GroundWater, True, False)

                Next


                Try
                    ' When there is more than one stage, stages 1 to n of each target wall take
                    ' UseMultipleCodes and clones of the MultCode list of target wall 0, stage 0.
                    ' Example: n = 3 and stage 0 holding two codes gives stages 1, 2 and 3 two
                    ' separate cloned codes each.
                    If n > 0 Then
                        For w As Integer = 0 To GetNumberOfWalls()
                            i = 0
                            For i = 1 To n
                                target.Walls(w).STAGES(i).MultCode.Clear()
                                target.Walls(w).STAGES(i).UseMultipleCodes = target.Walls(0).STAGES(0).UseMultipleCodes
                                For j = 0 To target.Walls(0).STAGES(0).MultCode.Count - 1
                                    target.Walls(w).STAGES(i).MultCode.Add(target.Walls(0).STAGES(0).MultCode(j).Clone())
                                Next
                            Next
                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    ' A new array with the source's upper bound is made, and each element is
                    ' assigned from the source. If the source array is Nothing, GetUpperBound
                    ' throws before the target is touched, so the target's array is kept.
                    n = Me.SoilLayers.GetUpperBound(0)
                    target.SoilLayers = New GraphDrawing2.SeriesStyle(n) {}
                    For i = 0 To n
                        If target.SoilLayers(i).LinePen Is Nothing Then target.SoilLayers(i).LinePen = New Pen(Color.Black)
                        target.SoilLayers(i) = Me.SoilLayers(i)
                    Next

                Catch ex As Exception

                End Try

                Try
                    ' Ties follow the same resize-and-assign pattern as SoilLayers.
                    n = Me.Ties.GetUpperBound(0)
                    target.Ties = New GraphDrawing2.SeriesStyle(n) {}
                    For i = 0 To n
                        target.Ties(i).LinePen = New Pen(Color.LightGray)
                        target.Ties(i) = Me.Ties(i)
                    Next

                Catch ex As Exception

                End Try

                Try
                    ' BearingLayers follow the same pattern again, with the same effect when the
                    ' source array is Nothing.
                    n = Me.BearingLayers.GetUpperBound(0)
                    target.BearingLayers = New GraphDrawing2.SeriesStyle(n) {}
                    For i = 0 To n
                        target.BearingLayers(i).LinePen = New Pen(Color.Blue)
                        target.BearingLayers(i) = Me.BearingLayers(i)
                    Next

                Catch ex As Exception

                End Try


                Try
                    ' Supports are rebuilt one at a time by CopySupport, with NoPenetrationResults
                    ' passed on. Reading IsActive of the first support happens before any add, so
                    ' if that throws, the target list is left empty.
                    target.Supports2.Clear()

                    If Me.Supports2.Count > 0 Then
                        n = Me.Supports2.Count - 1
                        Dim nv As Integer = Me.Supports2(0).IsActive.GetUpperBound(0)
                        For i = 0 To n

                            target.Supports2.Add(New SoilReinforcement.Support)
                            SoilReinforcement.CopySupport(Me.Supports2(i), target.Supports2(i), False, True, NoPenetrationResults)

                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    target.FootingList.Clear()

                    If Me.FootingList.Count > 0 Then
                        n = Me.FootingList.Count - 1
                        For i = 0 To n

                            target.FootingList.Add(New HeelBlockModule.HeelBlock)
                            Me.FootingList(i).CopyTo(target.FootingList(i))

                        Next
                    End If

                Catch ex As Exception
                    ' A failed footing copy clears the list, so the target is not left half
                    ' filled.
                    target.FootingList.Clear()
                End Try


                Try
                    target.SoilNails.Clear()

                    If Me.SoilNails.Count > 0 Then
                        n = Me.SoilNails.Count - 1
                        For i = 0 To n

                            target.SoilNails.Add(New SlopeStability2.SoilNail)
                            Me.SoilNails(i).Copy(target.SoilNails(i))

                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    target.ControlPoints.Clear()

                    If Me.ControlPoints.Count > 0 Then
                        n = Me.ControlPoints.Count - 1
                        For i = 0 To n

                            ' Each new control point is built with fixed constructor arguments and
                            ' then filled by Copy from the source element at the same index.
                            target.ControlPoints.Add(New AnchorModule.SoilReinforcement(0, 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), 0, 0, 1))
                            Me.ControlPoints(i).Copy(Me.ControlPoints(i), target.ControlPoints(i))

                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    target.Surcharges2.Clear()

                    ' Each surcharge element is copied into a fresh SupportElement before it is
                    ' added, so the two lists hold distinct objects.
                    For Each element As SupportElements.SupportElement In Me.Surcharges2
                        Dim newElement As New SupportElements.SupportElement
                        element.CopyTo(newElement, False)
                        target.Surcharges2.Add(newElement)
                    Next

                Catch ex As Exception

                End Try


                Try
                    target.DistributedLoads.Clear()

                    For Each tunnel As TunnelData.TunnelModel In Me.DistributedLoads
                        ' Distributed loads are replaced by clones of the source items, made with
                        ' Clone(False).
                        target.DistributedLoads.Add(tunnel.Clone(False))
                    Next

                Catch ex As Exception

                End Try


                Try
                    ' A temporary NailFacing(0) is created only to call its Copy, which moves
                    ' Me.Nails into target.Nails.
                    Call New SlopeStability2.NailFacing(0).Copy(Me.Nails, target.Nails)

                Catch ex As Exception

                End Try


                Try
                    target.Surcharges.Clear()

                    If Surcharges.Count > 0 Then
                        n = Surcharges.Count - 1
                        For i = 0 To n

                            target.Surcharges.Add(New SurchargeCalculations.Surcharge)
                            Surcharges(i).Copy(target.Surcharges(i))

                        Next
                    End If

                Catch ex As Exception
                    ' The clear in the handler has its own Try, so a second failure cannot reach
                    ' the outer message box.
                    Try
                        target.Surcharges.Clear()
                    Catch ex2 As Exception

                    End Try
                End Try


                Try
                    target.LineLoads.Clear()

                    If Me.LineLoads.Count > 0 Then
                        n = Me.LineLoads.Count - 1
                        For i = 0 To n

                            target.LineLoads.Add(New Global.HelixPile.LineLoads.LineLoad)
                            Me.LineLoads(i).Copy(target.LineLoads(i), False)

                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    n = 0
                    Me.AnalysisSettings.Copy(target.AnalysisSettings)

                Catch ex As Exception

                End Try


                Try
                    ' The 2-D flags go element by element into a new array with the same bounds.
                    ' Example: bounds (1, 4) copy 2 × 5 = 10 flags. A Nothing source throws on
                    ' GetUpperBound, and the handler then sets the target to Nothing.
                    n2 = Me.ActiveStages.GetUpperBound(0)
                    n = Me.ActiveStages.GetUpperBound(1)
                    target.ActiveStages = New Boolean(n2, n) {}
                    For i = 0 To n2
                        For j = 0 To n
                            target.ActiveStages(i, j) = Me.ActiveStages(i, j)
                        Next
                    Next

                Catch ex As Exception
                    Try
                        target.ActiveStages = Nothing
                    Catch ex2 As Exception

                    End Try
                End Try


                ' SteelFlags use the same 2-D copy, and a Nothing source leaves the target
                ' Nothing.
                Try
                    n2 = Me.SteelFlags.GetUpperBound(0)
                    n = Me.SteelFlags.GetUpperBound(1)
                    target.SteelFlags = New Boolean(n2, n) {}
                    For i = 0 To n2
                        For j = 0 To n
                            target.SteelFlags(i, j) = Me.SteelFlags(i, j)
                        Next
                    Next

                Catch ex As Exception
                    Try
                        target.SteelFlags = Nothing
                    Catch ex2 As Exception

                    End Try
                End Try


                Try
                    target.MomentLoads.Clear()  'delete old moment loads
                    ' The target's moment loads are cleared first, so Copy fills an empty list.
                    MomentLoads2.MomentLoad.Copy(MomentLoads, target.MomentLoads)

                Catch ex As Exception

                End Try


                'Copy Slope Domain Searches
                Try
                    ' ReDim Preserve resizes target.Supports to the source's bound and keeps
                    ' existing entries. CopySlopeSearch then writes over each one, with
                    ' CopySearches passed on.
                    n2 = Me.Supports.GetUpperBound(0)
                    ReDim Preserve target.Supports(n2)

                    For i = 0 To n2
                        SlopeStability2.CopySlopeSearch(Me.Supports(i), target.Supports(i), CopySearches)
                    Next

                Catch ex As Exception

                End Try


                Try
                    target.Anchorages = StageOperations.StageSetting.CloneList(Me.Anchorages, CopySearches)

                Catch ex As Exception

                End Try


                Try
                    target.SoilChanges.Clear()

                    If Me.SoilChanges.Count > 0 Then
                        n2 = Me.SoilChanges.Count - 1
                        For i = 0 To n2

                            target.SoilChanges.Add(New SoilChangeFunctions.SoilChange)
                            Me.SoilChanges(i).Copy(target.SoilChanges(i))

                        Next
                    End If

                Catch ex As Exception
                    target.SoilChanges.Clear()
                End Try


                Try
                    target.Hinges.Clear()

                    If Me.Hinges.Count > 0 Then
                        n2 = Me.Hinges.Count - 1
                        For i = 0 To n2
                            target.Hinges(i) = Me.Hinges(i)
                        Next
                    End If

                Catch ex As Exception
                    target.Hinges.Clear()
                End Try


                Try
                    target.Anchors2.Clear()

                    If Me.Anchors2.Count > 0 Then
                        For i = 0 To Me.Anchors2.Count - 1

                            target.Anchors2.Add(New PrescribedLoads.PrescribedLoad)
                            Me.Anchors2(i).Copy_Prescribed(target.Anchors2(i))

                        Next
                    End If

                Catch ex As Exception

                End Try


                Try
                    target.Trains.Clear()

                    ' Each train is copied into a new TrackConfiguration and added. Its embankment
                    ' base points are then set against the target section, whose stages were
                    ' already copied above.
                    For i = 0 To Trains.Count - 1
                        Dim train As New RailwayModel.TrackConfiguration
                        Trains(i).CopyTo(train)
                        target.Trains.Add(train)
                        target.Trains(i).SetEmbankmentBasePTSallStages(target, project)
                    Next

                Catch ex As Exception

                End Try


                Try
                    target.SoilZones.Clear()

                    For Each zone As SoilModel.SoilZone In Me.SoilZones
                        target.SoilZones.Add(zone.Clone())
                    Next

                Catch ex As Exception

                End Try


                Try
                    target.DesignSections.Clear()

                    For Each region As ProfileModule2.Region2 In Me.DesignSections
                        target.DesignSections.Add(region.Clone())
                    Next

                Catch ex As Exception

                End Try


                ' Nstages is refreshed on the source from GetNumberOfStages before it is given to
                ' the target.
                Nstages = GetNumberOfStages()
                target.Nstages = Nstages
                target.FootingIndex = FootingIndex
                target.UpdateSuAtEveryStage = UpdateSuAtEveryStage


                Try
                    Me.Soils.Copy(target.Soils)

                Catch ex As Exception

                End Try


                Try
                    ' A new list is built here, so the target does not share the source's list
                    ' object.
                    target.SuProfileTags = New List(Of String)

                    For Each tag As String In SuProfileTags
                        target.SuProfileTags.Add(tag)
                    Next

                Catch ex As Exception

                End Try


                Try
                    target.StoneColumns = StoneColumnCalculator.StoneColumn.CloneList(Me.StoneColumns)

                Catch ex As Exception

                End Try


                Try
                    target.DesignOptions = Me.DesignOptions.Clone()

                Catch ex As Exception

                End Try


                Try
                    target.FemStageList = Me.FemStageList.Clone()

                Catch ex As Exception

                End Try


                ' Unlike the groups before it, this clone has no Try of its own, so a failure goes
                ' to the outer handler.
                target.ViewLayers = AlignmentModule.Alignment.CloneList(Me.ViewLayers, True)

            Catch ex As Exception
                ' Any failure that escapes the inner handlers is shown to the user with the full
                ' exception text under the application title.
                MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")
            End Try

            ' This line sits after the outer Try, so IsModified is copied even when an earlier
            ' step failed.
            target.IsModified = Me.IsModified

        End Sub


    End Class

End Module
