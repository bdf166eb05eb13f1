' Turns parsed voice commands into edits of retaining-wall design sections. It lowers or raises
' ground surfaces, sets surface levels, adds stages and walls, and opens a small wall editor. A
' list of commands fans out to the single-command handler, which reads each command's order
' numbers in sequence and sends each one to a handler. Handlers work on the sections array and on
' the section and stage indexes passed ByRef, so a change made by one handler carries into the
' next. Each surface edit is followed by StageArrayUtils.Recheck_StagesAndItems on the wall it
' touched.
Partial Module CalculationModule
    ''' <summary>
    ''' Module-wide handler instance; AddStageDS on an array uses it to add the stage to each single
    ''' section.
    ''' </summary>
    Public DefaultHandler As New CommandHandler()

    Partial Public Class CommandHandler
        ''' <summary>
        ''' Shared flag set once from a resource integer; Visual Basic turns any nonzero value into
        ''' True.
        ''' </summary>
        Public Shared IsEnabled As Boolean = BinaryResources.GetInt(1)

        ''' <summary>
        ''' Runs one parsed command and may hold several actions. The parent section is found before
        ''' any action runs, so the link check at the end uses that parent even if a handler moves
        ''' sectionIndex.
        ''' </summary>
        Public Sub HandleVoiceCommandResult(ByRef project As CountryLookup.ProjectModel, ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, Optional interactive As Boolean = True)
            ' A command with no order numbers does nothing, and the link check is skipped too.
            If command.OrderNumbers.Count = 0 Then Return
            Dim parentIndex As Integer = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)
            ' Order numbers run in the order they were parsed. An entry of -1 is skipped, and a
            ' code with no Case below passes with no action.
            For i = BinaryResources.GetInt(1) To command.OrderNumbers.Count - BinaryResources.GetInt(0)
                Select Case command.OrderNumbers(i)
                    Case -1
                        Continue For
                    Case 6
                        HandleCreateCommand(command, sections, sectionIndex, stageIndex, project)
                    Case 0
                        HandleExcavations(command, sections, sectionIndex, stageIndex, project)
                    Case 2
                        HandeBackfill(command, sections, sectionIndex, stageIndex, project)
                    Case 1
                        HandleAddCommand(project, command, sections, sectionIndex, stageIndex, interactive)
                    Case 3
                        HandleSetSlope(command, sections, sectionIndex, stageIndex, interactive)
                    Case 4
                        ' The water-level handler gets just the current section and a resource
                        ' integer, not the whole array.
                        HandleSetWaterLevel(command, sections(sectionIndex), stageIndex, BinaryResources.GetInt(0))
                    Case 5
                        HandleEditItem(command, sections, sectionIndex, stageIndex)
                    Case 7
                        HandleCalculationMethods(command, sections, sectionIndex, stageIndex)
                    Case 8
                        HandlePerformCommands(command, sections, sectionIndex, stageIndex, project)
                    Case 9
                        HandleOptimize(command, sections, sectionIndex, project)
                    Case 11
                        HandleChangeCommands(command, sections, sectionIndex, stageIndex, project)
                End Select
            Next
            ' Links from the parent are re-examined only when the array's upper bound is above the
            ' resource threshold.
            If sections.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then SummaryTableBuilder.ExamineAllLinks(parentIndex, sections)
        End Sub
        ''' <summary>
        ''' Entry point for a batch of commands. Every command is applied to the same ByRef section
        ''' and stage indexes, one after another.
        ''' </summary>
        Public Sub HandleVoiceCommandResult(ByRef project As CountryLookup.ProjectModel, ByRef commands As List(Of VoiceCommands.ReasonData), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, Optional interactive As Boolean = True)
            ' Batches whose count is not above the resource threshold are dropped whole.
            If commands.Count <= BinaryResources.GetInt(1) Then Return
            For i = BinaryResources.GetInt(1) To commands.Count - BinaryResources.GetInt(0)
                ' Entries that are Nothing are skipped, so a batch with gaps still runs the rest.
                If Not commands(i) Is Nothing Then HandleVoiceCommandResult(project, commands(i), sections, sectionIndex, stageIndex, interactive)
            Next
        End Sub

        ''' <summary>
        ''' Lowers a ground surface by a depth. It picks the side from the command's support code,
        ''' or else works the side out from the wall setup, and then sets water levels for that
        ''' side.
        ''' </summary>
        Public Sub HandleExcavations(ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim depth As Double = BinaryResources.GetDouble(9)
            ' A number spoken in the command replaces the resource default depth.
            If command.HasValidNumber Then depth = command.ReturnFirstValidNumber

            Dim side As Integer = BinaryResources.GetInt(3327) ' I did not have a predifined way of handing same levels
            ' With no support code, side keeps the resource sentinel, which falls to Case Else
            ' below.
            If command.SupportCodes.Count > BinaryResources.GetInt(1) Then side = command.SupportCodes(BinaryResources.GetInt(1))
            Select Case side
                Case 0
                    ExcavateLeft(sections(sectionIndex), depth, stageIndex, project)
                    ' The third argument tells the water-level routine which side was dug: -1
                    ' here, resource integers for the center and right cases.
                    SetWaterLevelsIfNotDredge(sections(sectionIndex), stageIndex, -1)
                Case 2

                    ExcavateCenter(sections(sectionIndex), depth, stageIndex, project)
                    SetWaterLevelsIfNotDredge(sections(sectionIndex), stageIndex, BinaryResources.GetInt(1))
                Case 1

                    ExcavateRight(sections(sectionIndex), depth, stageIndex, project)
                    SetWaterLevelsIfNotDredge(sections(sectionIndex), stageIndex, BinaryResources.GetInt(0))
                Case Else
                    ' Under this condition the depth is replaced by a resource default, with a
                    ' second default chosen when the project's UnitSystem is above a resource
                    ' threshold.
                    If command.SupportCodes.Count = BinaryResources.GetInt(1) And command.HasValidNumber = BinaryResources.GetInt(1) Then
                        depth = BinaryResources.GetDouble(85)
                        If sections(sectionIndex).ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then depth = BinaryResources.GetDouble(315)
                    End If
                    ' A single wall is dug on the side DrivingSideBasic reports. With a right wall
                    ' present, the shared center ground between the two walls is dug instead.
                    If sections(sectionIndex).UseRightWall = False Then
                        Dim drivingSide = SoilSpringSetup.DrivingSideBasic(sections(sectionIndex), BinaryResources.GetInt(1), stageIndex)
                        Select Case drivingSide
                            Case 1
                                ExcavateLeft(sections(sectionIndex), depth, stageIndex, project)
                            Case 0
                                ' A driving side of 0 digs the right surface only when the command
                                ' carried no support codes; otherwise nothing is excavated.
                                If command.SupportCodes.Count = 0 Then ExcavateRight(sections(sectionIndex), depth, stageIndex, project)
                            Case -1
                                ExcavateRight(sections(sectionIndex), depth, stageIndex, project)
                        End Select

                        ' The driving side is asked for again after digging, because lowering a
                        ' surface can change it. The water-level side passed on is derived from
                        ' that new value.
                        Dim finalSide = SoilSpringSetup.DrivingSideBasic(sections(sectionIndex), BinaryResources.GetInt(1), stageIndex)
                        SetWaterLevelsIfNotDredge(sections(sectionIndex), stageIndex, BinaryResources.GetInt(1) - finalSide)
                    Else
                        ExcavateCenter(sections(sectionIndex), depth, stageIndex, project)
                        SetWaterLevelsIfNotDredge(sections(sectionIndex), stageIndex, BinaryResources.GetInt(1))
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Backfill reuses the excavation routines with a scaled depth and follows the same side
        ''' rules. Unlike excavation, it never sets water levels.
        ''' </summary>
        Public Sub HandeBackfill(ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim depth As Double = BinaryResources.GetDouble(9)
            If command.HasValidNumber Then depth = command.ReturnFirstValidNumber
            ' The depth is multiplied by a resource factor before dispatch, so that factor decides
            ' which way and how far ExcavateLeft/Right/Center move the surface.
            depth *= BinaryResources.GetDouble(3)

            Dim side As Integer = BinaryResources.GetInt(3327) ' I did not have a predifined way of handing same levels
            If command.SupportCodes.Count > BinaryResources.GetInt(1) Then side = command.SupportCodes(BinaryResources.GetInt(1))

            Select Case side
                Case 0
                    ExcavateLeft(sections(sectionIndex), depth, stageIndex, project)
                Case 2
                    ExcavateCenter(sections(sectionIndex), depth, stageIndex, project)
                Case 1
                    ExcavateRight(sections(sectionIndex), depth, stageIndex, project)
                Case Else


                    ' With one wall, a driving side of -1 fills the right surface and one equal to
                    ' resource integer 0 fills the left. Any other value leaves the surfaces
                    ' unchanged.
                    If sections(sectionIndex).UseRightWall = False Then
                        Dim drivingSide = SoilSpringSetup.DrivingSideBasic(sections(sectionIndex), BinaryResources.GetInt(1), stageIndex)
                        Select Case drivingSide
                            Case -1
                                ExcavateRight(sections(sectionIndex), depth, stageIndex, project)
                            Case BinaryResources.GetInt(0)
                                ExcavateLeft(sections(sectionIndex), depth, stageIndex, project)
                        End Select
                    Else
                        ExcavateCenter(sections(sectionIndex), depth, stageIndex, project)
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Shared method that sets the left ground of wall GetInt(1). A level surface is rebuilt
        ''' whole through SetLevelSurface; a sloped one has only its last point moved.
        ''' </summary>
        Public Shared Sub SetSurfaceLevelLeft(ByRef section As SummaryTableBuilder.DesignSection, ByRef level As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim lastIndex = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            If SummaryTableBuilder.CheckSurfaceIsLevel(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).LeftSurface) Then
                section.SetLevelSurface(level, -1, BinaryResources.GetInt(1), stageIndex, stageIndex, project)
            Else
                ' Only the last point changes, so the slope between the earlier points and this
                ' one shifts.
                section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).LeftSurface(lastIndex).Y = level 'SurfaceLevel
            End If

            ' Recheck runs in both branches, so stages and items are brought in line with the new
            ' ground whichever path was taken.
            StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
        End Sub
        ''' <summary>
        ''' Sets the ground between wall GetInt(1) and, when present, the right wall GetInt(0),
        ''' keeping the two walls' shared ground the same.
        ''' </summary>
        Public Sub SetSurfaceLevelCenter(ByRef section As SummaryTableBuilder.DesignSection, ByRef level As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim pointIndex As Integer
            Dim oldLevel As Double
            If SummaryTableBuilder.CheckSurfaceIsLevel(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface) Then
                section.SetLevelSurface(level, BinaryResources.GetInt(0), BinaryResources.GetInt(1), stageIndex, stageIndex, project)
                ' With a right wall, that wall's left surface is set to the same level, so both
                ' walls see the same center ground.
                If section.UseRightWall Then section.SetLevelSurface(level, -1, BinaryResources.GetInt(0), stageIndex, stageIndex, project)
            Else
                ' pointIndex is never assigned, so it stays at the Integer default 0 and the first
                ' point's elevation is the reference.
                oldLevel = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(pointIndex).Y
                ' The whole surface is shifted by the difference. For example, a first point at 5
                ' and a level of 3 give a shift of -2 for every point, keeping the slope.
                SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface, level - oldLevel)
                section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(pointIndex).Y = level 'SurfaceLevel
                If section.UseRightWall Then
                    ' After the shift, the right wall's left surface is rebuilt from wall
                    ' GetInt(1)'s right surface.
                    MatchCenterPointsForTwoWalls(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex), section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex))
                    Dim lastIndex = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' These two lines clamp the last point between Top - L and Top of wall
                    ' GetInt(0). With Top 10 and L 12, a point at 11 becomes 10 and a point at -5
                    ' becomes -2.
                    section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y = Math.Min(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(lastIndex).Y, section.Walls(BinaryResources.GetInt(0)).MyWall.Top)
                    section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y = Math.Max(section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y, section.Walls(BinaryResources.GetInt(0)).MyWall.Top - section.Walls(BinaryResources.GetInt(0)).MyWall.L)
                End If
            End If
            StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
        End Sub
        ''' <summary>
        ''' Copies one stage's right-surface points into another stage's left surface. The target
        ''' array is reallocated to the source's upper bound first, so its old points are discarded
        ''' and the lengths always match.
        ''' </summary>
        Public Sub MatchCenterPointsForTwoWalls(ByRef source As StageListHelpers.StageSettings, ByRef target As StageListHelpers.StageSettings)
            Dim lastIndex = source.RightSurface.GetUpperBound(BinaryResources.GetInt(1))
            ' ReDim without Preserve throws the target's old contents away before the copy.
            ReDim target.LeftSurface(lastIndex)
            For i = BinaryResources.GetInt(1) To lastIndex
                target.LeftSurface(i).X = source.RightSurface(i).X
                target.LeftSurface(i).Y = source.RightSurface(i).Y
            Next
        End Sub
        ''' <summary>
        ''' Sets the right ground of a section with one wall or with the wall count equal to
        ''' resource integer 0. It edits wall GetInt(1) or wall GetInt(0) respectively, and any
        ''' other count changes nothing.
        ''' </summary>
        Public Sub SetSurfaceLevelRight(ByRef section As SummaryTableBuilder.DesignSection, ByRef level As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim pointIndex As Integer
            ' The wall count selects which wall's right surface is edited and is also the wall
            ' argument passed to Recheck at the end.
            Dim wallCount = section.GetNumberOfWalls
            Select Case wallCount
                Case 0
                    pointIndex = BinaryResources.GetInt(1)
                    Dim firstPoint = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(pointIndex)
                    ' A level surface is reset whole through SetLevelSurface; otherwise only the
                    ' point at resource index GetInt(1) is moved.
                    If SummaryTableBuilder.CheckSurfaceIsLevel(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface) Then
                        section.SetLevelSurface(level, BinaryResources.GetInt(0), BinaryResources.GetInt(1), stageIndex, stageIndex, project)
                    Else
                        section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(pointIndex).Y = level 'SurfaceLevel
                    End If
                Case BinaryResources.GetInt(0)
                    pointIndex = BinaryResources.GetInt(1)
                    Dim firstPoint = section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).RightSurface(pointIndex)
                    If SummaryTableBuilder.CheckSurfaceIsLevel(section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).RightSurface) Then
                        section.SetLevelSurface(level, BinaryResources.GetInt(0), BinaryResources.GetInt(0), stageIndex, stageIndex, project)
                    Else
                        section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).RightSurface(pointIndex).Y = level
                    End If
            End Select

            ' Recheck runs even when wallCount matched no case and no surface was edited.
            StageArrayUtils.Recheck_StagesAndItems(section, wallCount, project)
        End Sub
        ''' <summary>
        ''' Digs the left ground of wall GetInt(1) by moving its surface by -depth, then rechecks
        ''' that wall.
        ''' </summary>
        Public Sub ExcavateLeft(ByRef section As SummaryTableBuilder.DesignSection, ByRef depth As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).LeftSurface, -depth)
            StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
        End Sub
        ''' <summary>
        ''' Digs the right ground. When a right wall exists, the right wall's own right surface is
        ''' the outside ground and is the one lowered.
        ''' </summary>
        Public Sub ExcavateRight(ByRef section As SummaryTableBuilder.DesignSection, ByRef depth As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            If section.UseRightWall Then
                SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).RightSurface, -depth)
                StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(0), project)
            Else
                SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface, -depth)
                StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
            End If
        End Sub
        ''' <summary>
        ''' Digs the ground between the walls. With two walls, the right wall's left surface is set
        ''' to match wall GetInt(1)'s lowered right surface.
        ''' </summary>
        Public Sub ExcavateCenter(ByRef section As SummaryTableBuilder.DesignSection, ByRef depth As Double, ByRef stageIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim lastIndex As Integer

            If section.UseRightWall Then
                SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface, -depth)
                ' Points are copied in place without resizing, unlike
                ' MatchCenterPointsForTwoWalls. The right wall's left surface must therefore
                ' already hold at least as many points.
                For i = BinaryResources.GetInt(1) To section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                    section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(i).X = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(i).X
                    section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(i).Y = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(i).Y
                Next

                lastIndex = section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
                ' The same Top/Top - L clamp as in SetSurfaceLevelCenter keeps the right wall's
                ' last point within its own wall height.
                section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y = Math.Min(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface(lastIndex).Y, section.Walls(BinaryResources.GetInt(0)).MyWall.Top)
                section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y = Math.Max(section.Walls(BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y, section.Walls(BinaryResources.GetInt(0)).MyWall.Top - section.Walls(BinaryResources.GetInt(0)).MyWall.L)
                ' Both walls are rechecked because the surface edit touched both.
                StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
                StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(0), project)
            Else
                SummaryTableBuilder.MoveSurfaceEL(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).RightSurface, -depth)
                StageArrayUtils.Recheck_StagesAndItems(section, BinaryResources.GetInt(1), project)
            End If
        End Sub
        ''' <summary>
        ''' Sets the right ground of a chosen wall. When a wall follows it, the next wall's left
        ''' ground is set too, keeping the ground shared between neighbours the same.
        ''' </summary>
        Public Sub SetSurfaceLevelRight(ByRef section As SummaryTableBuilder.DesignSection, ByRef level As Double, ByRef stageIndex As Integer, ByRef wallIndex As Integer, ByRef project As CountryLookup.ProjectModel, Optional setLevel As Boolean = True)
            Dim wallCount = section.GetNumberOfWalls
            ' setLevel True rebuilds the surfaces as level. False moves only one point on each
            ' side and keeps the rest of the profile.
            If setLevel Then
                section.SetLevelSurface(level, BinaryResources.GetInt(0), wallIndex, stageIndex, stageIndex, project)
                ' The neighbour is the wall at wallIndex plus resource integer 0; it is used only
                ' while wallIndex is below the wall count.
                If wallIndex < wallCount Then section.SetLevelSurface(level, -1, wallIndex + BinaryResources.GetInt(0), stageIndex, stageIndex, project)
            Else
                section.Walls(wallIndex).Stages(stageIndex).RightSurface(BinaryResources.GetInt(1)).Y = level
                If wallIndex < wallCount Then
                    ' The neighbour's point index is the upper bound of this wall's left surface,
                    ' not the neighbour's own array.
                    Dim lastIndex = section.Walls(wallIndex).Stages(stageIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    section.Walls(wallIndex + BinaryResources.GetInt(0)).Stages(stageIndex).LeftSurface(lastIndex).Y = level
                End If
            End If
            ' Only wallIndex is rechecked, even when the neighbouring wall was edited as well.
            StageArrayUtils.Recheck_StagesAndItems(section, wallIndex, project)
        End Sub


        ''' <summary>
        ''' Runs an add command. The checks go in a fixed priority and only the first match runs:
        ''' support items, then gravity wall, stage, general surcharge, right wall. A command with
        ''' none of these does nothing.
        ''' </summary>
        Public Sub HandleAddCommand(ByRef project As CountryLookup.ProjectModel, ByRef command As VoiceCommands.ReasonData, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef stageIndex As Integer, Optional interactive As Boolean = True)
            If command.HasSupportItems Then
                HandleSupportAdd(project, command, sections, sectionIndex, stageIndex, interactive, BinaryResources.GetInt(1), -1)
            ElseIf command.HasGravityWall Then
                HandleAddGravityWall(project, command, sections, sectionIndex, stageIndex)
            ElseIf command.HasStage Then
                HandleAddStage(sections, sectionIndex, project)
            ElseIf command.HasGeneralSurcharge Then
                HandleAddSurchargeItems(project, command, sections, sectionIndex, stageIndex, interactive)
            ElseIf command.HasRightWall Then
                HandleAddRightWall(project, sections, sectionIndex, interactive)
            End If
        End Sub
        ''' <summary>
        ''' Adding a stage always goes through the array overload, so children of the section are
        ''' kept in step.
        ''' </summary>
        Public Sub HandleAddStage(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            AddStageDS(sections, sectionIndex, project)
        End Sub

        ''' <summary>
        ''' Adds one stage to a single section. Calculated results are cleared first because they no
        ''' longer match the stage list.
        ''' </summary>
        Public Sub AddStageDS(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)
            SummaryTableBuilder.ResetCalculatedDesignSection(section, BinaryResources.GetInt(1))
            ' Nstages is synced from the real stage count both before and after AddStage, so a
            ' stale value never survives.
            section.Nstages = section.GetNumberOfStages
            section.AddStage(project, "")
            section.Nstages = section.GetNumberOfStages
            ' The new stage count becomes the current stage.
            section.CurrentStage = section.Nstages
        End Sub
        ''' <summary>
        ''' Adds a stage to a parent section and to every child found for the given index. Each
        ''' child is first recopied from the parent and then given its own stage, so parent and
        ''' children end with matching stage lists.
        ''' </summary>
        Public Sub AddStageDS(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef project As CountryLookup.ProjectModel)
            Dim childIndexes As Integer()
            SummaryTableBuilder.FindAllChildrenIndexes(childIndexes, sectionIndex, project)
            Dim parentIndex = MOD_DesignSection.GetMyDSparent(sections, sectionIndex)
            ' FindAllChildrenIndexes may leave childIndexes as Nothing, in which case only the
            ' parent gets a stage.
            If Not childIndexes Is Nothing Then
                Dim childIndex As Integer
                For i = BinaryResources.GetInt(1) To childIndexes.GetUpperBound(BinaryResources.GetInt(1))
                    Try
                        childIndex = childIndexes(i)
                        ' Records whether the child had results before the copy, so that state is
                        ' passed into Copy_DesignSection.
                        Dim CheckIfwasActive As Boolean = BinaryResources.GetInt(0)
                        If sections(childIndex).HasResults Then CheckIfwasActive = BinaryResources.GetInt(1)

                        ' The copy happens before the parent gains its stage. The child then adds
                        ' its own stage, which brings both to the same new count.
                        sections(parentIndex).Copy_DesignSection(sections(childIndex), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), sections(childIndex).HasResults, CheckIfwasActive, BinaryResources.GetInt(0), project)
                        ' Any exception for one child is caught and dropped, so the remaining
                        ' children and the parent are still processed.
                        DefaultHandler.AddStageDS(sections(childIndex), project)
                    Catch ex As Exception
                    End Try
                Next
            End If
            ' The parent gets its stage only after every child has been copied from it.
            DefaultHandler.AddStageDS(sections(parentIndex), project)
            ' Stage names are examined on the parent first and then on each child, after all the
            ' stage counts have changed.
            sections(parentIndex).ExamineStageNames()
            If Not childIndexes Is Nothing Then
                Dim childIndex As Integer
                For i = BinaryResources.GetInt(1) To childIndexes.GetUpperBound(BinaryResources.GetInt(1))
                    childIndex = childIndexes(i)
                    sections(childIndex).ExamineStageNames()
                Next
            End If
        End Sub


        ''' <summary>
        ''' Adds a right wall only if the section has none, so a repeated command cannot add a
        ''' second one.
        ''' </summary>
        Public Sub HandleAddRightWall(ByRef project As CountryLookup.ProjectModel, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, Optional editWall As Boolean = True)
            If sections(sectionIndex).UseRightWall = False Then
                ADD_RIGHTWALL(sections(sectionIndex), project)
                ' With editWall set, the editor opens on wall index GetInt(0), the slot that
                ' ExcavateRight treats as the right wall.
                If editWall Then LaunchEditWallForm(project, sectionIndex, sections, BinaryResources.GetInt(0), BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
        End Sub

        ''' <summary>
        ''' Opens the wall editor: name, top, X and bottom (Y) of the design section's wall. OK writes
        ''' them back and resets the section's results. The last two numbers are not read (guess:
        ''' the editor's page and option).
        ''' </summary>
        Public Sub LaunchEditWallForm(ByRef project As CountryLookup.ProjectModel, ByRef sectionIndex As Integer, ByRef sections() As SummaryTableBuilder.DesignSection, ByVal wallIndex As Integer, ByVal side As Integer, ByVal stageIndex As Integer, ByVal page As Integer)
            ' The index is clamped into range, so a value past the end picks the last wall. For
            ' example, 5 with two walls becomes 1.
            wallIndex = Math.Max(0, Math.Min(wallIndex, sections(sectionIndex).Walls.Count - 1))
            Dim wall As WallAnalysis.RetainingWall = sections(sectionIndex).Walls(wallIndex).MyWall
            ' The dialog is built entirely in code. The two-column TableLayoutPanel places each
            ' label/control pair on its own row.
            Dim frm As New System.Windows.Forms.Form With {.Text = wall.Name, .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog, .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent, .AutoSize = True, .MaximizeBox = False, .MinimizeBox = False}
            Dim grid As New System.Windows.Forms.TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = System.Windows.Forms.DockStyle.Fill}
            Dim txtName As New System.Windows.Forms.TextBox With {.Text = wall.Name, .Width = 160}
            Dim boxes(2) As System.Windows.Forms.NumericUpDown
            Dim values() As Double = {wall.Top, wall.X, wall.Y}
            Dim labels() As String = {"Top", "X", "Y"}
            grid.Controls.Add(New System.Windows.Forms.Label With {.Text = "Name", .AutoSize = True})
            grid.Controls.Add(txtName)
            For i As Integer = 0 To 2
                ' Values are clamped to ±100000 before CDec, because NumericUpDown throws
                ' ArgumentOutOfRangeException when Value is outside Minimum/Maximum. For example,
                ' 250000 shows as 100000 and is saved back that way on OK.
                boxes(i) = New System.Windows.Forms.NumericUpDown With {.Minimum = -100000D, .Maximum = 100000D, .DecimalPlaces = 3, .Width = 160, .Value = CDec(Math.Max(-100000, Math.Min(100000, values(i))))}
                grid.Controls.Add(New System.Windows.Forms.Label With {.Text = labels(i), .AutoSize = True})
                grid.Controls.Add(boxes(i))
            Next
            Dim ok As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
            Dim cancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel}
            grid.Controls.Add(ok)
            grid.Controls.Add(cancel)
            frm.Controls.Add(grid)
            frm.AcceptButton = ok
            frm.CancelButton = cancel
            ' Cancel or closing the window leaves the wall and the results untouched.
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                wall.Name = txtName.Text
                wall.Top = CDbl(boxes(0).Value)
                wall.X = CDbl(boxes(1).Value)
                wall.Y = CDbl(boxes(2).Value)
                ' Results are reset across the whole sections array, not just the edited section.
                SummaryTableBuilder.ResetCalculatedDesignSection(sections)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frm.Dispose()
        End Sub


        ''' <summary>
        ''' Thin wrapper over the section's own AddRightWall. The UseRightWall check is made by
        ''' HandleAddRightWall, not here.
        ''' </summary>
        Public Sub ADD_RIGHTWALL(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)
            section.AddRightWall(project)
        End Sub

    End Class
End Module
