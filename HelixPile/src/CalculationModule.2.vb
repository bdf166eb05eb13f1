Partial Module CalculationModule
    Partial Public Class CommandHandler

        ''' <summary>
        ''' Creates a second wall to the right of wall 0 and builds its stages from the stages in
        ''' Pnts. The ground between the two walls becomes the new wall's left surface, and its
        ''' right surface copies the width of wall 0's left span. RightPnts is cleared and refilled.
        ''' Each of the four steps has its own Try, so a failure in one step still lets the later
        ''' steps run.
        ''' </summary>
        Public Sub ADD_RIGHTWALL(ByRef Pnts As List(Of StageListHelpers.StageSettings), ByRef RightPnts As List(Of StageListHelpers.StageSettings), ByRef C As ProjectInfoHelper.ProjectInfo2, ByRef X As SummaryTableBuilder.DesignSection, ByRef Y As CountryLookup.ProjectModel)
            Dim UseSprings As Boolean = X.UseSprings
            Dim UseConventional As Boolean = X.UseConventional
            Dim d As Integer, isec As Integer, pc As Integer, pc2 As Integer
            Dim dsp As Double, k As Integer, iLim As Integer

            Try
                X.UseRightWall = True

                With X
                    ' isec has not been assigned yet and is zero, so this block always runs and
                    ' always works on walls 0 and 1.
                    If isec >= 0 Then
                        ' Copies wall 0's tie-rod data to wall 1, source first and target second.
                        ' Then wall 0's wall properties go into the new wall's slot, and the lines
                        ' below reposition and rename it.
                        WallStressCalculator.Copy_RT_Wall(.Walls(0).TieRods, .Walls(1).TieRods)
                        .Walls(isec).MyWall.Copy(.MyWall(isec + 1), False)
                        ' A stage with no left surface gets a flat two-point line at wall 0's top,
                        ' from the project's left limit to the wall's X. A missing right surface
                        ' runs from the wall's right face (X plus section width) to the project's
                        ' right limit. Example: Left 0, wall X 10, width 0.5, Right 30 and top 5
                        ' give (0,5)-(10,5) on the left and (10.5,5)-(30,5) on the right.
                        If Pnts(0).LeftSurface Is Nothing Then
                            ReDim Pnts(0).LeftSurface(1)
                            Pnts(0).LeftSurface(0).X = .ProjectInfo.Left
                            Pnts(0).LeftSurface(0).Y = .MyWall(0).Top
                            Pnts(0).LeftSurface(1).X = .MyWall(0).X
                            Pnts(0).LeftSurface(1).Y = .MyWall(0).Top
                        End If
                        If Pnts(0).RightSurface Is Nothing Then
                            ReDim Pnts(0).RightSurface(1)
                            Pnts(0).RightSurface(0).X = .MyWall(0).X + .GetWallSection(0, Y).WallWidth()
                            Pnts(0).RightSurface(0).Y = .MyWall(0).Top
                            Pnts(0).RightSurface(1).X = .ProjectInfo.Right
                            Pnts(0).RightSurface(1).Y = .MyWall(0).Top
                        End If

                        ' The same defaults go to every later stage, and all of them use wall 0's
                        ' top and X rather than the stage's own values.
                        If Pnts.Count - 1 > 0 Then
                            For k = 1 To Pnts.Count - 1 Step 1
                                If Pnts(k).LeftSurface Is Nothing Then
                                    ReDim Pnts(k).LeftSurface(1)
                                    Pnts(k).LeftSurface(0).X = .ProjectInfo.Left
                                    Pnts(k).LeftSurface(0).Y = .MyWall(0).Top
                                    Pnts(k).LeftSurface(1).X = .MyWall(0).X
                                    Pnts(k).LeftSurface(1).Y = .MyWall(0).Top
                                End If
                                If Pnts(k).RightSurface Is Nothing Then
                                    ReDim Pnts(k).RightSurface(1)
                                    Pnts(k).RightSurface(0).X = .MyWall(0).X + .GetWallSection(0, Y).WallWidth()
                                    Pnts(k).RightSurface(0).Y = .MyWall(0).Top
                                    Pnts(k).RightSurface(1).X = .ProjectInfo.Right
                                    Pnts(k).RightSurface(1).Y = .MyWall(0).Top
                                End If
                            Next k
                        End If


                        ' The new wall stands at the last point of stage 0's right surface, the
                        ' far end of the ground right of wall 0. Its length and Nd are taken from
                        ' wall 0.
                        iLim = Pnts(0).RightSurface.GetUpperBound(0)
                        .MyWall(isec + 1).X = Pnts(0).RightSurface(iLim).X
                        .MyWall(isec + 1).L = .Walls(isec).MyWall.L
                        .MyWall(isec + 1).Name = "W2"
                        .MyWall(isec + 1).Nd = .Walls(isec).MyWall.Nd
                        ' A failure while setting the wall path is ignored, so the stage rebuild
                        ' below still runs.
                        Try
                            WallStressCalculator.Set_RT_WallPath(.Walls(1).TieRods, .Walls(1).MyWall, .ProjectInfo, Y)
                        Catch ex As Exception
                        End Try
                    End If
                End With
            Catch ex As Exception
                ' Errors in the placement step are reported to the user in a message box, and the
                ' later steps still run.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3328)))
            End Try

            Try
                ' isec is reused here as the last stage index of the source list.
                isec = Pnts.Count - 1
                RightPnts.Clear()
                For d = 0 To isec Step 1
                    RightPnts.Add(New StageListHelpers.StageSettings())
                    ' Each new stage starts as a copy of the matching source stage. Its left
                    ' surface is then overwritten point by point with the source's right surface,
                    ' so both walls see the same ground between them.
                    Pnts(d).Copy(RightPnts(d), True, True, True, True)
                    iLim = Pnts(d).RightSurface.GetUpperBound(0)
                    ReDim Preserve RightPnts(d).LeftSurface(iLim)
                    For pc2 = 0 To iLim Step 1
                        RightPnts(d).LeftSurface(pc2).X = Pnts(d).RightSurface(pc2).X
                        RightPnts(d).LeftSurface(pc2).Y = Pnts(d).RightSurface(pc2).Y
                    Next pc2

                    ' dsp is the span from wall 0's left boundary to wall 0, and the new wall's
                    ' right surface gets the same span. Example: wall 0 at X 20 with its left
                    ' boundary at 0 gives dsp 20. A new wall at X 40 with width 1 then gets a
                    ' right surface from 41 to 60.
                    dsp = X.Walls(0).MyWall.X - Pnts(d).LeftSurface(0).X

                    ' ReDim Preserve keeps two points, so any extra points copied from the
                    ' source's right surface are dropped.
                    ReDim Preserve RightPnts(d).RightSurface(1)
                    RightPnts(d).RightSurface(0).X = X.Walls(1).MyWall.X + X.Walls(1).MyWall.WallWidth()
                    RightPnts(d).RightSurface(1).X = X.Walls(1).MyWall.X + dsp
                    RightPnts(d).RightSurface(0).Y = X.Walls(1).MyWall.Top
                    RightPnts(d).RightSurface(1).Y = X.Walls(1).MyWall.Top

                    ' Each pressure record is taken through Clone rather than assigned directly
                    ' from the source stage.
                    RightPnts(d).PressureRecord = Pnts(d).PressureRecord.Clone
                    RightPnts(d).UpperPressure = Pnts(d).UpperPressure.Clone
                    RightPnts(d).UPRESSL = Pnts(d).UPRESSL.Clone
                    RightPnts(d).LowerPressure = Pnts(d).LowerPressure.Clone
                Next d
                ' The section's right limits, drawing geometry and ground profile all move to the
                ' end of the new wall's stage 0 right surface.
                X.ProjectInfo.Right = RightPnts(0).RightSurface(1).X
                X.Geometry.Right = RightPnts(0).RightSurface(1).X
                X.GroundProfile.Xmax = RightPnts(0).RightSurface(1).X
            Catch ex As Exception
            End Try


            Try
                ' Extends surface lines and water lines to the new right limit. It reads wall 1's
                ' stage 0 right surface, so it must run after the stage lists are rebuilt above.
                Call AddPointsFor2ndWall(X)
            Catch ex As Exception

            End Try

            Try
                ' GetNumberOfStages is used as the last stage index, so the loop covers every
                ' stage inclusively.
                isec = X.GetNumberOfStages()

                ' Water settings are copied stage by stage from wall 0 to wall 1, except that Z
                ' and PrimaryValue are crossed. The new wall's Z takes wall 0's PrimaryValue, and
                ' its PrimaryValue takes wall 0's Z.
                X.Walls(1).GroundWater.Height = X.Walls(0).GroundWater.Height
                For pc = 0 To isec Step 1
                    X.Walls(1).Stages(pc).WaterData.SecondaryValue = X.Walls(0).Stages(pc).WaterData.SecondaryValue
                    X.Walls(1).Stages(pc).WaterData.Type = X.Walls(0).Stages(pc).WaterData.Type
                    X.Walls(1).Stages(pc).WaterData.Mode = X.Walls(0).Stages(pc).WaterData.Mode
                    X.Walls(1).Stages(pc).WaterData.Z = X.Walls(0).Stages(pc).WaterData.PrimaryValue
                    X.Walls(1).Stages(pc).WaterData.PrimaryValue = X.Walls(0).Stages(pc).WaterData.Z
                    X.Walls(1).Stages(pc).WaterData.UseLining = X.Walls(0).Stages(pc).WaterData.UseLining
                    X.Walls(1).Stages(pc).WaterData.UseWaterLine = X.Walls(0).Stages(pc).WaterData.UseWaterLine

                    Try

                        ' A new SurfaceLine is assigned before the copy, so the new stage has its
                        ' own object even when the copy throws. The loop then goes on with the
                        ' remaining fields.
                        X.Walls(1).Stages(pc).WaterData.CustomSurface = New SurfaceLineModule.SurfaceLine
                        X.Walls(1).Stages(pc).WaterData.CustomSurface.Copy(X.Walls(0).Stages(pc).WaterData.CustomSurface, X.Walls(1).Stages(pc).WaterData.CustomSurface)
                    Catch ex As Exception

                    End Try
                    X.Walls(1).Stages(pc).WaterData.ConstantHead = X.Walls(0).Stages(pc).WaterData.ConstantHead
                    X.Walls(1).Stages(pc).WaterData.UsePorePressureLines = X.Walls(0).Stages(pc).WaterData.UsePorePressureLines
                    X.Walls(1).Stages(pc).WaterData.UpdatePressures = X.Walls(0).Stages(pc).WaterData.UpdatePressures
                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Appends a wall after the current last wall, using the same steps as ADD_RIGHTWALL but
        ''' for any wall count. LM1 is the current last wall index and U the new one.
        ''' SetNumberOfWalls must run first so that Walls(U) exists before its stage list is taken.
        ''' </summary>
        Public Sub ADD_WALL_TO_RIGHT(ByRef X As SummaryTableBuilder.DesignSection, ByRef Y As CountryLookup.ProjectModel)
            Dim UseSprings As Boolean = X.UseSprings
            Dim UseConventional As Boolean = X.UseConventional
            Dim LM1 As Integer = X.GetNumberOfWalls()
            Dim U As Integer = LM1 + 1
            X.SetNumberOfWalls(U)
            ' RightPnts and Pnts are the stage lists of the new wall and of the previous last
            ' wall. RightPnts is cleared and refilled below.
            Dim RightPnts As List(Of StageListHelpers.StageSettings) = X.Walls(U).Stages
            Dim Pnts As List(Of StageListHelpers.StageSettings) = X.Walls(LM1).Stages
            Dim Lm As Integer, dsp As Double, iLim As Integer
            Dim Hm As Integer
            Dim isec As Integer, pc2 As Integer

            Try
                X.UseRightWall = True

                Lm = LM1
                If Lm >= 0 Then
                    WallStressCalculator.Copy_RT_Wall(X.Walls(LM1).TieRods, X.Walls(U).TieRods)
                    X.Walls(Lm).MyWall.Copy(X.MyWall(Lm + 1), False)
                    ' Pnts(0).RightSurface must already exist, because no default surfaces are
                    ' filled in here. If it is missing, GetUpperBound throws and the step ends in
                    ' the message box.
                    iLim = Pnts(0).RightSurface.GetUpperBound(0)
                    X.MyWall(Lm + 1).X = Pnts(0).RightSurface(iLim).X
                    X.MyWall(Lm + 1).L = X.Walls(Lm).MyWall.L
                    ' Names follow the one-based wall count. Example: with two walls, LM1 is 1 and
                    ' U is 2, so the new wall is named W3.
                    X.MyWall(Lm + 1).Name = "W" + CStr(U + 1)
                    X.MyWall(Lm + 1).Nd = X.Walls(Lm).MyWall.Nd

                    Try
                        WallStressCalculator.Set_RT_WallPath(X.Walls(U).TieRods, X.Walls(U).MyWall, X.ProjectInfo, Y)
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3328)))
            End Try

            Try
                Hm = Pnts.Count - 1
                RightPnts.Clear()
                For isec = 0 To Hm Step 1
                    RightPnts.Add(New StageListHelpers.StageSettings())
                    ' As in ADD_RIGHTWALL, the new stage copies the source stage, and its left
                    ' surface becomes the source's right surface.
                    Pnts(isec).Copy(RightPnts(isec), True, True, True, True)
                    iLim = Pnts(isec).RightSurface.GetUpperBound(0)
                    ReDim Preserve RightPnts(isec).LeftSurface(iLim)
                    For pc2 = 0 To iLim Step 1
                        RightPnts(isec).LeftSurface(pc2).X = Pnts(isec).RightSurface(pc2).X
                        RightPnts(isec).LeftSurface(pc2).Y = Pnts(isec).RightSurface(pc2).Y
                    Next pc2

                    ' dsp copies the previous last wall's left span onto the new wall's right
                    ' side.
                    dsp = X.Walls(LM1).MyWall.X - Pnts(isec).LeftSurface(0).X

                    ReDim Preserve RightPnts(isec).RightSurface(1)
                    RightPnts(isec).RightSurface(0).X = X.Walls(U).MyWall.X + X.Walls(U).MyWall.WallWidth()
                    RightPnts(isec).RightSurface(1).X = X.Walls(U).MyWall.X + dsp
                    RightPnts(isec).RightSurface(0).Y = X.Walls(U).MyWall.Top
                    RightPnts(isec).RightSurface(1).Y = X.Walls(U).MyWall.Top

                    RightPnts(isec).PressureRecord = Pnts(isec).PressureRecord.Clone
                    RightPnts(isec).UpperPressure = Pnts(isec).UpperPressure.Clone
                    RightPnts(isec).UPRESSL = Pnts(isec).UPRESSL.Clone
                    RightPnts(isec).LowerPressure = Pnts(isec).LowerPressure.Clone
                Next isec
                ' The section's right limits follow the new last wall's stage 0 right surface.
                X.ProjectInfo.Right = RightPnts(0).RightSurface(1).X
                X.Geometry.Right = RightPnts(0).RightSurface(1).X
                X.GroundProfile.Xmax = RightPnts(0).RightSurface(1).X
            Catch ex As Exception
            End Try


            Try
                isec = X.GetNumberOfStages()

                X.Walls(U).GroundWater.Height = X.Walls(LM1).GroundWater.Height
                ' Hm is reused as the stage counter, and the water copy crosses Z and PrimaryValue
                ' as in ADD_RIGHTWALL.
                For Hm = 0 To isec Step 1
                    X.Walls(U).Stages(Hm).WaterData.SecondaryValue = X.Walls(LM1).Stages(Hm).WaterData.SecondaryValue
                    X.Walls(U).Stages(Hm).WaterData.Type = X.Walls(LM1).Stages(Hm).WaterData.Type
                    X.Walls(U).Stages(Hm).WaterData.Mode = X.Walls(LM1).Stages(Hm).WaterData.Mode
                    X.Walls(U).Stages(Hm).WaterData.Z = X.Walls(LM1).Stages(Hm).WaterData.PrimaryValue
                    X.Walls(U).Stages(Hm).WaterData.PrimaryValue = X.Walls(LM1).Stages(Hm).WaterData.Z
                    X.Walls(U).Stages(Hm).WaterData.UseLining = X.Walls(LM1).Stages(Hm).WaterData.UseLining
                    X.Walls(U).Stages(Hm).WaterData.UseWaterLine = X.Walls(LM1).Stages(Hm).WaterData.UseWaterLine

                    Try
                        X.Walls(U).Stages(Hm).WaterData.CustomSurface = New SurfaceLineModule.SurfaceLine
                        X.Walls(U).Stages(Hm).WaterData.CustomSurface.Copy(X.Walls(0).Stages(Hm).WaterData.CustomSurface, X.Walls(U).Stages(Hm).WaterData.CustomSurface)
                    Catch ex As Exception

                    End Try
                    X.Walls(U).Stages(Hm).WaterData.ConstantHead = X.Walls(LM1).Stages(Hm).WaterData.ConstantHead
                    X.Walls(U).Stages(Hm).WaterData.UsePorePressureLines = X.Walls(LM1).Stages(Hm).WaterData.UsePorePressureLines
                    X.Walls(U).Stages(Hm).WaterData.UpdatePressures = X.Walls(LM1).Stages(Hm).WaterData.UpdatePressures
                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Extends surface lines and wall 0's custom water lines to U, the X of the last point of
        ''' wall 1's stage 0 right surface. A line that ends left of U gains one point at U with the
        ''' Y of its current last point, and lines already reaching U are unchanged. Example: a line
        ''' ending at (45, 3) with U 60 gains (60, 3).
        ''' </summary>
        Public Shared Sub AddPointsFor2ndWall(ByRef X As SummaryTableBuilder.DesignSection)
            Dim d As Integer, U As Double, isec As Integer, LM1 As Integer

            If X.UseCustomLineMode = True AndAlso Not X.SurfaceLines Is Nothing Then

                ' U is set only inside this branch. When custom line mode is off or SurfaceLines
                ' is Nothing, U keeps its initial value of zero for the water-line loop below.
                U = X.Walls(1).Stages(0).RightSurface(X.Walls(1).Stages(0).RightSurface.GetUpperBound(0)).X
                For d = 0 To X.SurfaceLines.Count - 1 Step 1
                    ' Surface lines with no point array are skipped.
                    If Not X.SurfaceLines(d).Points Is Nothing Then
                        LM1 = X.SurfaceLines(d).Points.GetUpperBound(0)
                        If X.SurfaceLines(d).Points(LM1).X < U Then
                            ReDim Preserve X.SurfaceLines(d).Points(LM1 + 1)
                            X.SurfaceLines(d).Points(LM1 + 1).X = U
                            X.SurfaceLines(d).Points(LM1 + 1).Y = X.SurfaceLines(d).Points(LM1).Y
                        End If
                    End If
                Next
            End If

            isec = X.GetNumberOfStages()
            For d = 0 To isec Step 1 'go one by one from top to bottom stages
                ' Only stages that use a water line and have a custom surface are extended. That
                ' surface's Points must be set, because GetUpperBound is called on it directly.
                If X.Walls(0).Stages(d).WaterData.UseWaterLine = True AndAlso X.Walls(0).Stages(d).WaterData.CustomSurface IsNot Nothing Then
                    LM1 = X.Walls(0).Stages(d).WaterData.CustomSurface.Points.GetUpperBound(0)
                    If X.Walls(0).Stages(d).WaterData.CustomSurface.Points(LM1).X < U Then
                        ReDim Preserve X.Walls(0).Stages(d).WaterData.CustomSurface.Points(LM1 + 1)
                        X.Walls(0).Stages(d).WaterData.CustomSurface.Points(LM1 + 1).X = U
                        X.Walls(0).Stages(d).WaterData.CustomSurface.Points(LM1 + 1).Y = X.Walls(0).Stages(d).WaterData.CustomSurface.Points(LM1).Y
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Inserts a clone of wall 0 at index 0, to its left. Every stored wall index is raised by
        ''' one so that supports and loads stay on their walls.
        ''' </summary>
        Public Sub ADD_WALL_TO_LEFTSIDE(ByRef X As SummaryTableBuilder.DesignSection)
            Dim P As New StageHelpers.WallModel(), L As Integer, cY As Double
            Dim mL As Double, free As Double

            P = X.Walls(0).Clone()
            ' free is wall 0's left boundary minus the gap from wall 0's X to its right surface,
            ' so the new wall's right side starts where the old left ground began. mL then extends
            ' left by wall 0's left span. Example: left boundary 0, wall X 10 and right surface
            ' from 10.5 give free -0.5 and mL -10.5.
            free = X.Walls(0).Stages(0).LeftSurface(0).X - (X.Walls(0).Stages(0).RightSurface(0).X - X.Walls(0).MyWall.X)
            mL = free - (X.Walls(0).MyWall.X - X.Walls(0).Stages(0).LeftSurface(0).X)

            P.MyWall.X = free : P.MyWall.Y = X.Walls(0).Stages(0).LeftSurface(0).Y

            For L = 0 To X.GetNumberOfStages() Step 1

                ' In each stage the new wall's right surface is wall 0's left surface. Its left
                ' surface is a flat line from mL to free at the Y of wall 0's first left-surface
                ' point.
                StageArrayUtils.Copy_Surface(X.Walls(0).Stages(L).LeftSurface, P.Stages(L).RightSurface)

                cY = X.Walls(0).Stages(L).LeftSurface(0).Y
                ReDim P.Stages(L).LeftSurface(1)
                P.Stages(L).LeftSurface(0).X = mL
                P.Stages(L).LeftSurface(1).X = free
                P.Stages(L).LeftSurface(0).Y = cY : P.Stages(L).LeftSurface(1).Y = cY
            Next


            ' Supports and Anchors are shifted without a check. Surcharges, line loads and support
            ' end indices shift only when they are 0 or more, so -1 keeps meaning no wall.
            For Each ii As SoilReinforcement.Support In X.Supports2
                ii.WallIndex += 1
                If ii.WallIndexEnd >= 0 Then ii.WallIndexEnd += 1
            Next

            If Not X.Surcharges Is Nothing Then
                For Each ii As SurchargeCalculations.Surcharge In X.Surcharges
                    If ii.WallIndex >= 0 Then ii.WallIndex += 1
                Next
            End If
            If X.LineLoads Is Nothing = False Then
                For Each ii As LineLoads.LineLoad In X.LineLoads
                    If ii.WallIndex >= 0 Then ii.WallIndex += 1
                Next
            End If
            For Each ii As BeamDrawing.WallElement In X.Anchors
                ii.WallIndex += 1
            Next
            If X.Anchors2 Is Nothing = False Then
                For Each ii As PrescribedLoads.PrescribedLoad In X.Anchors2
                    ii.WallIndex += 1
                Next
            End If

            ' The insert happens after the shifts, so the new wall takes index 0 and every old
            ' wall moves up by one.
            X.Walls.Insert(0, P)

            X.UseRightWall = True
            ' The left limits move to the new wall's left boundary, and the right limit is
            ' unchanged.
            X.ProjectInfo.Left = mL
            X.Geometry.Left = mL

        End Sub

        ''' <summary>
        ''' Removes wall WallNo and renumbers references to the walls that follow it. f is used as
        ''' the last wall index, so WallNo may range from 0 to f. A section whose last index is 0 is
        ''' left unchanged.
        ''' </summary>
        Public Sub DELETE_WALL(ByRef WallNo As Integer, ByRef X As SummaryTableBuilder.DesignSection, ByRef Hm As Integer, ByRef Y As CountryLookup.ProjectModel)
            Dim f As Integer = X.GetNumberOfWalls()
            Dim da As Double
            If Not f = 0 AndAlso Not (WallNo < 0 Or WallNo > f) Then
                da = X.ProjectInfo.Right
                ' Deleting the last wall pulls the right limit back to the right end of the wall
                ' that becomes last. Otherwise the current right limit is kept and written back at
                ' the end.
                If WallNo = f Then da = X.Walls(f - 1).Stages(0).GetRightXLimit()
                ' f is re-read as the new last index, and the loops below use this value.
                X.Walls.RemoveAt(WallNo) : f = X.GetNumberOfWalls() : X.RemoveWallItems(WallNo, Hm, Y)


                ' With only wall 0 left, UseRightWall is cleared and the method returns before any
                ' renumbering or limit updates.
                If f = 0 Then
                    X.UseRightWall = False : Exit Sub
                End If

                ' References at or above WallNo, including those on the removed wall itself, move
                ' down by one. Any end index below -1 is reset to -1.
                For Each ii As SoilReinforcement.Support In X.Supports2
                    If ii.WallIndex >= WallNo Then ii.WallIndex -= 1
                    If ii.WallIndexEnd >= WallNo Then ii.WallIndexEnd -= 1
                    If ii.WallIndexEnd < -1 Then ii.WallIndexEnd = -1
                Next

                ' Line loads and surcharges are renumbered only when IsOnWall is set.
                For Each ii As LineLoads.LineLoad In X.LineLoads
                    If (ii.WallIndex < WallNo) = False And ii.IsOnWall = True Then ii.WallIndex -= 1
                Next
                For Each ii As SurchargeCalculations.Surcharge In X.Surcharges
                    If ii.IsOnWall = True And (ii.WallIndex < WallNo) = False Then ii.WallIndex -= 1
                Next

                For Each ii As PrescribedLoads.PrescribedLoad In X.Anchors2
                    If ii.WallIndex >= WallNo Then ii.WallIndex -= 1
                Next

                For Each ii As MomentLoads2.MomentLoad In X.MomentLoads
                    If ii.WallIndex >= WallNo Then ii.WallIndex -= 1
                Next

                ' Each remaining wall from index 1 on is rechecked against the wall to its left.
                ' Its stage surfaces are then passed to the previous wall's stages so that
                ' neighbouring walls share their ground again.
                For X1 As Integer = 1 To f Step 1
                    SummaryTableBuilder.Recheck_StagePoints_OneWall(X.Walls(X1).Stages, X.Walls(X1).MyWall, X.MyWall(X1 - 1), Nothing, Y.Walls, X.Walls(X1).TieRods)
                    StageArrayUtils.CopyStageSurfaceLeftSideToRight(X.Walls(X1).Stages, X.Walls(X1 - 1).Stages)
                Next

                ' After removing any wall but the first, left-side water of the wall now at WallNo
                ' goes to the one before it. The test WallNo <= f fails when the last wall was
                ' removed. Stage surfaces are then passed on wall by wall.
                If WallNo > 0 Then
                    If WallNo <= f Then StageArrayUtils.PassLeftZSideWaterToRightZexc(X.Walls(WallNo).Stages, X.Walls(WallNo - 1).Stages)
                    For X1 As Integer = 0 To f Step 1
                        X.PassStageSurfaceToNextWall(X1)
                    Next
                End If

                ' Stages are rechecked and calculated results reset before the limits are
                ' rewritten. The left limit follows the first wall's stage 0 left surface.
                StageArrayUtils.Recheck_Stages(X.ProjectInfo, X, Y)
                SummaryTableBuilder.ResetCalculatedDesignSection(X, False)
                X.ProjectInfo.Left = X.Walls(0).Stages(0).LeftSurface(0).X
                X.Geometry.Left = X.ProjectInfo.Left
                X.GroundProfile.Xmin = X.ProjectInfo.Left

                ' The right limit saved at the start goes back to the project, the geometry and
                ' the ground profile.
                X.ProjectInfo.Right = da : X.Geometry.Right = da : X.GroundProfile.Xmax = da
            End If
        End Sub

    End Class
End Module
