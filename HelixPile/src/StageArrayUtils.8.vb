Partial Module StageArrayUtils

    ''' <summary>
    ''' Adjusts a support only when WallDesign.TrimWall returns True for the project wall that the
    ''' support's wall maps to through MyWallIndex. The shift is DeadLoad, which is half of the
    ''' amount by which the section's t exceeds nqu.Value times ProjectInfo.x. Slave supports are
    ''' left unchanged whenever the start wall does not use the RT wall. Otherwise BaseOffset moves
    ''' by the shift at the start wall, and Lfree may move at a distinct end wall.
    ''' </summary>
    Public Sub CheckSupportCoordinatesForSoldierPileCut(ByRef support As SoilReinforcement.Support, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel)
        If WallDesign.TrimWall(project.Walls(section.Walls(support.WallIndex).MyWall.MyWallIndex), project.GeneralInfo) Then

            Dim DeadLoad As Double = 0

            ' Both sides are rounded to three decimals first, so a difference smaller than the
            ' rounding step produces no shift.
            If Math.Round(section.GetWallSection(support.WallIndex, project).t, 3) > Math.Round(section.GetWallSection(support.WallIndex, project).nqu.Value * section.ProjectInfo.x, 3) Then
                ' For example, t = 2.0, nqu = 1.5 and x = 1 give DeadLoad = (2.0 - 1.5) * 0.5 =
                ' 0.25.
                DeadLoad = (section.GetWallSection(support.WallIndex, project).t - section.GetWallSection(support.WallIndex, project).nqu.Value * section.ProjectInfo.x) * 0.5
                ' (Type > 3) = False means Type <= 3, so types up to 3 qualify, and type 17 is
                ' added explicitly.
                If (support.Type > 3) = False Or support.Type = 17 Then
                    ' Converted from degrees because Math.Cos expects radians.
                    Dim Angle As Double = support.Angle * Math.PI / 180  'rad
                    If Not section.UseRT_Wall(support.WallIndex) Then
                        ' The routine returns here, so a slave support also skips the end-wall
                        ' step below.
                        If support.IsSlave Then Exit Sub
                        If support.Type = 0 Then ' backfill side
                            ' Cos(Angle) / Abs(Cos(Angle)) is only the sign of the cosine, ±1. For
                            ' example, at 120° the cosine is negative, so a type 0 support gets
                            ' BaseOffset += +DeadLoad. A type 1 support at that angle gets
                            ' -DeadLoad.
                            support.BaseOffset += -DeadLoad * Math.Cos(Angle) / Math.Abs(Math.Cos(Angle))

                        Else
                            support.BaseOffset += DeadLoad * Math.Cos(Angle) / Math.Abs(Math.Cos(Angle))

                        End If
                    End If
                    ' The end-wall step needs the right wall in use, a support type of 0, 1 or 3,
                    ' and a WallIndexEnd that is non-negative and different from WallIndex.
                    If section.UseRightWall AndAlso (support.Type = 0 Or support.Type = 1 Or support.Type = 3) AndAlso ((support.WallIndexEnd < 0) = False And (support.WallIndexEnd = support.WallIndex) = False) Then
                        If Not section.UseRT_Wall(support.WallIndexEnd) Then
                            If support.Type = 0 Then 'backfill side
                                ' This still uses the start wall's DeadLoad and applies no angle
                                ' sign. Type 0 shortens Lfree, and the other types lengthen it.
                                support.Lfree += -DeadLoad

                            Else
                                support.Lfree += DeadLoad
                            End If
                            ' The end wall's own excess is added only when its bottom soil layer
                            ' index is 0 and it is not marked as embedded in rock.
                            If section.GetWallSection(support.WallIndexEnd, project).BottomSoilLayerIndex = 0 AndAlso section.GetWallSection(support.WallIndexEnd, project).IsREmbedInRock <> True Then
                                If Not support.IsSlave Then
                                    If Math.Round(section.GetWallSection(support.WallIndexEnd, project).t, 3) > Math.Round(section.GetWallSection(support.WallIndexEnd, project).nqu.Value * section.ProjectInfo.x, 3) Then

                                        ' DeadLoad is overwritten with the end wall's value. This
                                        ' value is always added, even for type 0, after the
                                        ' start-wall amount has already been applied.
                                        DeadLoad = (section.GetWallSection(support.WallIndexEnd, project).t - section.GetWallSection(support.WallIndexEnd, project).nqu.Value * section.ProjectInfo.x) * 0.5
                                        support.Lfree += DeadLoad

                                    End If

                                End If

                            End If

                        Else
                            DeadLoad = DeadLoad
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fits each surcharge that is not on a wall into the horizontal range of its wall zone. A
    ''' surcharge lying wholly outside that range is erased, and one that crosses a wall face is cut
    ''' at that face.
    ''' </summary>
    Public Sub Recheck_SurchargeXY(ByRef Surcharges As List(Of SurchargeCalculations.Surcharge), ByRef WH As ProjectInfoHelper.ProjectInfo2, ByRef System1 As StageListHelpers.StageSettings, ByRef [When] As SummaryTableBuilder.DesignSection, ByRef ProjectInfo As CountryLookup.ProjectModel)
        If Surcharges.Count = 0 Then Exit Sub
        Dim i As Integer
        ' The default range runs from the first left-surface point to the last right-surface point
        ' of System1.
        Dim ProjectRight As Double = System1.RightSurface(System1.RightSurface.GetUpperBound(0)).X
        Dim ProjectLeft As Double = System1.LeftSurface(0).X
        Dim SurchargeLeft As Double = ProjectLeft
        Dim SurchargeRight As Double = ProjectRight
        Dim SurchargeOffset As Double
        ' Walls are indexed 0 to GetNumberOfWalls, so LastWallIndex is the last wall. With a right
        ' wall, its stage 0 surface sets the right limit.
        If [When].UseRightWall And [When].GetNumberOfWalls > 0 Then
            Dim LastWallIndex As Integer = [When].GetNumberOfWalls
            ProjectRight = [When].Walls(LastWallIndex).Stages(0).RightSurface([When].Walls(LastWallIndex).Stages(0).RightSurface.GetUpperBound(0)).X
        End If
' After an erase, the loop restarts from index 0 because the later surcharges have moved down one
' index. Earlier surcharges are processed again, but clamping an already clamped range changes
' nothing.
line1:
        For i = 0 To Surcharges.Count - 1
            SurchargeLeft = ProjectLeft
            SurchargeRight = ProjectRight
            If Not Surcharges(i).IsOnWall Then
                If Surcharges(i).KeepBehindWall And Not [When].UseRightWall Then
                    ' The X-gap between GetX(0) and GetX(1) is taken before X2 is moved, and it is
                    ' then used to place X1.
                    SurchargeOffset = Surcharges(i).GetX(0) - Surcharges(i).GetX(1)
                    Surcharges(i).X2 = [When].Walls(0).MyWall.X - Surcharges(i).TopElevation
                    Surcharges(i).X1 = Surcharges(i).GetX(0) - SurchargeOffset
                End If
                Dim SClosestFace As Integer = 0
                If [When].GetNumberOfWalls > 0 Then

                    ' The zone is found at the surcharge's midpoint, and only the first wall
                    ' listed is used. The list must hold at least one entry.
                    Dim WA As List(Of Integer) = [When].ListOfWallsAtX(0.5 * (Surcharges(i).GetX(0) + Surcharges(i).GetX(1)), 0)

                    ' The limits narrow to that wall's stage 0 span, from its first left-surface X
                    ' to GetRightXLimit.
                    SurchargeLeft = [When].Walls(WA(0)).Stages(0).LeftSurface(0).X
                    SurchargeRight = [When].Walls(WA(0)).Stages(0).GetRightXLimit

                    SClosestFace = WA(0)

                End If
                ' A surface surcharge met while System1.fa is False ends the whole routine, so the
                ' remaining surcharges are left unchecked.
                If Surcharges(i).IsSurface Then
                    If Not System1.fa Then
                        Exit Sub
                    End If
                End If

                ' Both ends at or left of the limit means no part remains inside. For example,
                ' with a left limit of 10, a surcharge spanning 2 to 8 is erased, but one spanning
                ' 2 to 12 is kept and clamped.
                If Surcharges(i).GetX(1) <= SurchargeLeft And Surcharges(i).GetX(0) <= SurchargeLeft Then
                    SummaryTableBuilder.Erase_Surcharge(i, Surcharges)
                    GoTo line1
                End If
                If Surcharges(i).GetX(1) >= SurchargeRight And Surcharges(i).GetX(0) >= SurchargeRight Then
                    SummaryTableBuilder.Erase_Surcharge(i, Surcharges)
                    GoTo line1
                End If
                ' Each end is clamped separately. For example, limits of 0 to 50 turn X1 = -5 and
                ' X2 = 60 into 0 and 50.
                If Surcharges(i).X1 < SurchargeLeft Then Surcharges(i).X1 = SurchargeLeft
                If Surcharges(i).X2 < SurchargeLeft Then Surcharges(i).X2 = SurchargeLeft
                If Surcharges(i).X1 > SurchargeRight Then Surcharges(i).X1 = SurchargeRight
                If Surcharges(i).X2 > SurchargeRight Then Surcharges(i).X2 = SurchargeRight
                ' Walls(0) is used here even when there are no extra walls, so it must exist. A
                ' load starting left of the wall's X and reaching past it is cut at that face.
                If (Surcharges(i).X1 < [When].Walls(SClosestFace).MyWall.X) And (Surcharges(i).GetX(0) > [When].Walls(SClosestFace).MyWall.X) Then
                    Surcharges(i).X2 = [When].Walls(SClosestFace).MyWall.X
                End If
                ' This is the mirror cut at the wall's far face, X + WallWidth.
                If (Surcharges(i).X1 > [When].Walls(SClosestFace).MyWall.X + [When].Walls(SClosestFace).MyWall.WallWidth) And (Surcharges(i).GetX(0) < [When].Walls(SClosestFace).MyWall.X) Then
                    Surcharges(i).X1 = [When].Walls(SClosestFace).MyWall.X + [When].Walls(SClosestFace).MyWall.WallWidth
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Positions line loads relative to the walls and erases any load that lies outside the project
    ''' range or strictly inside a wall's width.
    ''' </summary>
    Public Sub Recheck_LineLoadXY(ByRef LineLoads As List(Of LineLoads.LineLoad), ByRef WH As ProjectInfoHelper.ProjectInfo2, ByRef System1 As StageListHelpers.StageSettings, ByRef [When] As SummaryTableBuilder.DesignSection)
        If LineLoads.Count = 0 Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Dim LastIndex As Integer = System1.RightSurface.GetUpperBound(0)
        Dim ProjectRight As Double = System1.RightSurface(LastIndex).X
        Dim ProjectLeft As Double = System1.LeftSurface(0).X
' After each erase, control returns here so that j is recomputed for the shorter list and the scan
' restarts from the first load.
line1:
        Try
            j = LineLoads.Count - 1
        Catch ex As Exception
            Exit Sub
        End Try
        ' No extra walls means only Walls(0) exists, and every test is made against that wall.
        If [When].GetNumberOfWalls = 0 Then
            For i = 0 To j
                ' A keep-behind load is placed KeepBackX to the left of the wall's X and is not
                ' range-checked.
                If LineLoads(i).KeepBehindWall And Not LineLoads(i).IsOnWall Then LineLoads(i).XPosition = [When].Walls(0).MyWall.X - LineLoads(i).KeepBackX : Continue For
                If LineLoads(i).IsOnWall Then
                    ' An on-wall load snaps to the wall's X unless the wall is type 18, and it is
                    ' never erased.
                    If Not ([When].Walls(0).MyWall.WallType = 18) Then LineLoads(i).XPosition = [When].Walls(0).MyWall.X
                    Continue For
                End If
                If LineLoads(i).XPosition < ProjectLeft Or LineLoads(i).XPosition > ProjectRight Then SummaryTableBuilder.Erase_LineLoad(i, LineLoads) : GoTo line1
                ' The comparisons are strict, so a load sitting exactly on either wall face
                ' survives.
                If LineLoads(i).XPosition > [When].Walls(0).MyWall.X And LineLoads(i).XPosition < ([When].Walls(0).MyWall.X + [When].Walls(0).MyWall.WallWidth) Then SummaryTableBuilder.Erase_LineLoad(i, LineLoads) : GoTo line1
            Next i
            Exit Sub
        End If
        ' With several walls, the right limit comes from the last right-surface point of Walls(1)
        ' stage 0.
        ProjectRight = [When].Walls(1).Stages(0).RightSurface([When].Walls(1).Stages(0).RightSurface.GetUpperBound(0)).X
        For i = 0 To j

            Dim WallAffect As Integer = 0
            ' A WallIndex of 0 or less makes Walls(0) the reference for keep-behind loads.
            If LineLoads(i).WallIndex > 0 Then WallAffect = LineLoads(i).WallIndex
            If LineLoads(i).KeepBehindWall And Not (LineLoads(i).WallIndex < 0) Then LineLoads(i).XPosition = [When].Walls(WallAffect).MyWall.X - LineLoads(i).KeepBackX : Continue For
            If LineLoads(i).IsOnWall Then
                ' WallIndex is used as is here, so an on-wall load must carry a valid index.
                If Not ([When].Walls(LineLoads(i).WallIndex).MyWall.WallType = 18) Then LineLoads(i).XPosition = [When].Walls(LineLoads(i).WallIndex).MyWall.X
                Continue For
            End If
            If LineLoads(i).XPosition < ProjectLeft Or LineLoads(i).XPosition > ProjectRight Then SummaryTableBuilder.Erase_LineLoad(i, LineLoads) : GoTo line1
            ' Every wall from 0 to GetNumberOfWalls is tested, and a load inside any of their
            ' widths is erased.
            For Q As Integer = 0 To [When].GetNumberOfWalls
                If LineLoads(i).XPosition > [When].Walls(Q).MyWall.X And LineLoads(i).XPosition < ([When].Walls(Q).MyWall.X + [When].Walls(Q).MyWall.WallWidth) Then SummaryTableBuilder.Erase_LineLoad(i, LineLoads) : GoTo line1
            Next Q

        Next i

    End Sub

    ''' <summary>
    ''' Re-levels surface line loads, surcharges and footings first, then resets the per-stage water
    ''' levels of every wall.
    ''' </summary>
    Public Sub Recheck_LoadsWaterAndOthers(ByRef [When] As SummaryTableBuilder.DesignSection, ByRef Water As Integer, ByRef ProjectInfo As CountryLookup.ProjectModel)
        Dim i As Integer

        ' Each adjustment block has its own Try. An exception stops only the rest of that block,
        ' and the later steps still run.
        Try
            If Not [When].LineLoads.Count = 0 Then
                ' First LineLoad Mover 
                For Each ll As LineLoads.LineLoad In [When].LineLoads
                    If ll.IsSurface Then
                        SummaryTableBuilder.AdjustSurfaceLineLoad(ll, [When], ProjectInfo)
                    End If
                Next ll
            End If
        Catch ex As Exception
        End Try
        Try
            If Not [When].Surcharges.Count = 0 Then
                For i = 0 To [When].Surcharges.Count - 1
                    If [When].Surcharges(i).IsSurface Then
                        SummaryTableBuilder.AdjustSurfaceSurcharge([When].Surcharges(i), [When])

                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Dim j As Integer
        Try
            For i = 0 To ProjectInfo.Footings.Count - 1
                If ProjectInfo.Footings(i).IsSurface Then
                    ProjectInfo.Footings(i).AdjustFootingLevel([When])

                End If
            Next
        Catch ex As Exception
        End Try
        ' at this stage , I presume abscissas have been already corrected
        Dim L As Integer
        ' With a toe berm, every wall takes wall 0's water Z for each stage, with PrimaryValue
        ' equal to Z. The routine then returns without setting ground water.
        If [When].HasToeBerm Then
            For L = 0 To [When].GetNumberOfStages
                For j = 0 To [When].GetNumberOfWalls
                    If j = 0 Then
                        [When].Walls(j).Stages(L).WaterData.PrimaryValue = [When].Walls(j).Stages(L).WaterData.Z
                    Else
                        [When].Walls(j).Stages(L).WaterData.Z = [When].Walls(0).Stages(L).WaterData.Z
                        [When].Walls(j).Stages(L).WaterData.PrimaryValue = [When].Walls(j).Stages(L).WaterData.Z
                    End If
                Next
            Next
            Exit Sub
        End If
        'This Sub deal with the case when there is a model change ( U/D values change of a wall)

        Try
            ' A Water value of 0 sets wall 0's ground water for stages 0 to GetNumberOfStages.
            If Water = 0 Then FlowBoundaryHelpers.Set_GroundWaterEL([When].Walls(0).GroundWater, 0, [When].GetNumberOfStages, [When], 0)
        Catch ex As Exception

        End Try
        If [When].GetNumberOfWalls > 0 Then
            For j = 1 To [When].GetNumberOfWalls
                Dim z As Double()
                Try
                    ' Each wall's PrimaryValue per stage is saved here and restored after the Z
                    ' updates. Set_GroundWaterEL therefore changes only Z for walls 1 and up.
                    ReDim z([When].GetNumberOfStages)
                    For L = 0 To [When].GetNumberOfStages
                        z(L) = [When].Water(j, L).PrimaryValue
                    Next

                    If Water > 0 Then
                        FlowBoundaryHelpers.Set_GroundWaterEL([When].Walls(j).GroundWater, 0, [When].GetNumberOfStages, [When], Water)
                    End If
                    For L = 0 To [When].GetNumberOfStages
                        If Not [When].Walls(j).Stages(L).UseDifferentCenterWaterEL Then
                            ' Unless a stage has its own center level, a wall's Z follows the
                            ' previous wall's PrimaryValue. For example, if wall 1 has a
                            ' PrimaryValue of 5 at stage 2, wall 2 gets Z = 5 at stage 2.
                            [When].Water(j, L).Z = [When].Water(j - 1, L).PrimaryValue
                        End If
                    Next
                    For L = 0 To [When].GetNumberOfStages
                        [When].Water(j, L).PrimaryValue = z(L)
                    Next
                Catch ex As Exception

                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Fills S with default stage settings. Only stage 0 is built normally, and stages 0 to 3 are
    ''' built when UnitConversions.DataFileFound is set. S must already hold those indices, because
    ''' they are assigned rather than added.
    ''' </summary>
    Public Sub SetUpDefaultStages_DeepEX(ByRef S As List(Of StageListHelpers.StageSettings), ByRef LastStageIndex As Integer, ByRef System3 As SummaryTableBuilder.DesignSection, ByRef ProjectInfo As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim j As Integer = 0
        LastStageIndex = 0
        If UnitConversions.DataFileFound Then j = 3 : LastStageIndex = j
        For i = 0 To j
            S(i) = New StageListHelpers.StageSettings
            ' ReDim 14 gives 15 points per surface, but only the first four are set here.
            ReDim S(i).LeftSurface(14)
            ReDim S(i).RightSurface(14)
            S(i).Name = "Stage" + CStr(i)
            S(i).LeftSurface(0).X = System3.ProjectInfo.Left
            S(i).LeftSurface(0).Y = ProjectInfo.Borings(System3.BoringIndex).EL(1)
            ' The left surface runs from the project's left edge to the wall's X in thirds,
            ' rounded to two decimals. For example, edge 0 and wall 30 give points at 0, 10, 20
            ' and 30.
            S(i).LeftSurface(1).X = Math.Round(((System3.Walls(0).MyWall.X - S(i).LeftSurface(0).X) / 3) + S(i).LeftSurface(0).X, 2)
            S(i).LeftSurface(2).X = Math.Round(((System3.Walls(0).MyWall.X - S(i).LeftSurface(0).X) * 2 / 3) + S(i).LeftSurface(0).X, 2)
            S(i).LeftSurface(3).X = System3.Walls(0).MyWall.X
            S(i).LeftSurface(1).Y = System3.Walls(0).MyWall.Top
            S(i).LeftSurface(2).Y = System3.Walls(0).MyWall.Top
            S(i).LeftSurface(3).Y = System3.Walls(0).MyWall.Top
            ' The right surface starts at the wall's X plus the section width and ends at the
            ' project's right edge, with the middle two points at thirds of that span.
            S(i).RightSurface(0).X = System3.Walls(0).MyWall.X + ProjectInfo.Walls(System3.Walls(0).MyWall.MyWallIndex).GetSectionWidth
            S(i).RightSurface(3).X = System3.ProjectInfo.Right
            S(i).RightSurface(1).X = S(i).RightSurface(0).X + Math.Round((S(i).RightSurface(3).X - S(i).RightSurface(0).X) / 3, 2)
            S(i).RightSurface(2).X = S(i).RightSurface(0).X + Math.Round((S(i).RightSurface(3).X - S(i).RightSurface(0).X) * (2 / 3), 2)
            ' Each later stage lowers the right surface by 21. Stage 2, for example, sits at Top -
            ' 42.
            S(i).RightSurface(0).Y = System3.Walls(0).MyWall.Top - 21 * i
            S(i).RightSurface(1).Y = System3.Walls(0).MyWall.Top - 21 * i
            S(i).RightSurface(2).Y = System3.Walls(0).MyWall.Top - 21 * i
            S(i).RightSurface(3).Y = System3.Walls(0).MyWall.Top - 21 * i
            S(i).ck = False

        Next
        If UnitConversions.DataFileFound Then
            ' With a data file, stage 2's left surface is reshaped: point 2 moves to X = 200 and
            ' up by 85, and points 0 and 1 take that height.
            i = 2
            If i <= LastStageIndex Then
                S(i).LeftSurface(2).X = 200
                S(i).LeftSurface(2).Y = S(i).LeftSurface(2).Y + 85
                S(i).LeftSurface(1).Y = S(i).LeftSurface(2).Y
                S(i).LeftSurface(0).Y = S(i).LeftSurface(2).Y

                i = 3
                If i <= LastStageIndex Then
                    S(i).LeftSurface(0).Y = S(i).LeftSurface(0).Y
                    S(i).LeftSurface(1).Y = S(i).LeftSurface(1).Y
                    S(i).RightSurface(2).Y = S(i).RightSurface(2).Y
                    S(i).RightSurface(3).Y = S(i).RightSurface(3).Y

                    i = 15
                    If i <= LastStageIndex Then
                        S(i).LeftSurface(0).Y = S(i).LeftSurface(0).Y + 96
                        S(i).LeftSurface(1).Y = S(i).LeftSurface(1).Y + 96
                        S(i).RightSurface(2).Y = S(i).RightSurface(2).Y - 85
                        S(i).RightSurface(3).Y = S(i).RightSurface(3).Y - 85

                    End If
                End If
            End If
        End If
        ' Each built stage gets a single enabled soil code entry and an empty surface line list.
        ' SetDefaultStageMethods then receives the stage's index.
        For i = 0 To LastStageIndex
            S(i).MultCode.Clear()
            S(i).MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True})
            S(i).SurfaceLineList.Clear()
            S(i).SetDefaultStageMethods(System3, i, 0)
        Next
        System3.STAT_Use = False
        System3.STAT_nITER = 65
        System3.STAT_Confidence = 0.99
        System3.STAT_AutoSTRconfidence = False
        If UnitConversions.DataFileFound Then
            ' The project top is derived from stage 0's first left point after all stage edits,
            ' then copied to Geometry and ProjectInfo so the three agree.
            ProjectInfo.GeneralInfo.Top = S(0).LeftSurface(0).Y + 97
            System3.Geometry.Top = ProjectInfo.GeneralInfo.Top
            System3.ProjectInfo.Top = ProjectInfo.GeneralInfo.Top

        End If
    End Sub


End Module
