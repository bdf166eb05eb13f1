Partial Module SummaryTableBuilder

    Partial Public Class DesignSection
        ''' <summary>
        ''' Builds a new design section for a breakwater or embankment from the project's first
        ''' design section and the template in BWproperties, and returns it. The copy is stripped of
        ''' loads, anchors, supports and extra stages, its ground is stretched to the left and right
        ''' crest limits, and stages are added. Each added stage then gets its surfaces reshaped
        ''' around the base points, its wall settings, its water or ditch line, and, once only, its
        ''' armor and toe soil zones. OUT_leftCrestSection and OUT_rightCrestSection are only read;
        ''' the ditch values are used as elevations when water lines are built.
        ''' </summary>
        Public Shared Function GenerateBreakwaterFromEmbankmentTemplate(ByRef myGlobe As CountryLookup.ProjectModel,
                                                                        ByRef OUT_leftCrestSection As Double,
                                                                        ByRef OUT_rightCrestSection As Double,
                                                                        ByRef BWproperties As EmbankmentTemplateModule.EmbankmentTemplate,
                                                                        Optional ByVal MakeInactiveStage As Boolean = False,
                                                                        Optional ByVal InsertDitch As Boolean = False,
                                                                        Optional ByVal OUT_DitchLeftX As Double = 0,
                                                                        Optional ByVal OUT_DitchRightX As Double = 0) As DesignSection

            Dim angle As Double = 0

            Dim OUT_BreakWater As New DesignSection
            ' The project's first design section is the template; only the copy made from it is
            ' changed, so the project's own section keeps its loads and stages.
            Dim origBW As DesignSection = myGlobe.DesignSections(0)

            origBW.Copy_DesignSection(OUT_BreakWater, True, True, True, True, False, False, True, False, False, False, False, False, False, myGlobe)

            ' Everything that is not ground geometry is cleared from the copy, so the result
            ' carries no loads, anchors, beams, trains or control points from the template.
            OUT_BreakWater.Anchorages.Clear()
            OUT_BreakWater.AngleFromY = GeometryHelpers.DEG(angle)

            ' Walls are removed from the highest index down to 1 so each RemoveAt leaves lower
            ' indices in place; Walls(0) is always kept because the rest of the method reads and
            ' writes it.
            If OUT_BreakWater.GetNumberOfWalls > 0 Then
                For q = OUT_BreakWater.GetNumberOfWalls To 1 Step -1
                    OUT_BreakWater.Walls.RemoveAt(q)
                Next
                OUT_BreakWater.UseRightWall = False
            End If

            OUT_BreakWater.Supports2.Clear()
            OUT_BreakWater.Beams.Clear()
            OUT_BreakWater.Anchors.Clear()
            OUT_BreakWater.LineLoads.Clear()
            OUT_BreakWater.Surcharges.Clear()
            OUT_BreakWater.MomentLoads.Clear()
            OUT_BreakWater.StoneColumns.Clear()
            OUT_BreakWater.ControlPoints.Clear()
            OUT_BreakWater.Anchors2.Clear()
            OUT_BreakWater.Walls(0).MyWall.X = 0
            OUT_BreakWater.Walls(0).MyWall.Y = 0
            OUT_BreakWater.AngleFromY = 0
            OUT_BreakWater.Trains.Clear()

            ' The crest limits become the section's horizontal extent, rounded to two decimals so
            ' they match the rounded boundary values built below.
            OUT_BreakWater.ProjectInfo.Left = OUT_leftCrestSection
            OUT_BreakWater.ProjectInfo.Right = OUT_rightCrestSection

            OUT_BreakWater.ProjectInfo.Left = System.Math.Round(OUT_BreakWater.ProjectInfo.Left, 2)
            OUT_BreakWater.ProjectInfo.Right = System.Math.Round(OUT_BreakWater.ProjectInfo.Right, 2)

            ' Soil zones are rebuilt from scratch further down (toe and armor zones), so any zones
            ' from the template are dropped here.
            OUT_BreakWater.SoilZones.Clear()

            OUT_BreakWater.Walls(0).GroundWater.Height = FlowBoundaryHelpers.WaterSetDensity(1, OUT_BreakWater.ProjectInfo)

            Dim boundaries As New List(Of Double)
            boundaries.Add(OUT_BreakWater.ProjectInfo.Left)
            ' In embankment-subgrade mode the template's stage 0 left and right surfaces are saved
            ' before the extra stages are removed and the surfaces reshaped. They are used near
            ' the end to restore stage 0 grades outside the structure.
            Dim extendGrades() As GraphDrawing2.DataPoint = Nothing
            Dim extendGradesList As New List(Of GraphDrawing2.DataPoint)
            If BWproperties.SubGradeElevationMode = modEnum.SubgradeElevationMode.UseEmbankmentSubgrade Then
                If OUT_BreakWater.Walls(0).Stages(0).LeftSurface IsNot Nothing Then
                    GeometryHelpers.Array_Copy(OUT_BreakWater.Walls(0).Stages(0).LeftSurface, extendGrades, 1.0)
                End If
                If OUT_BreakWater.Walls(0).Stages(0).RightSurface IsNot Nothing Then
                    GraphDrawing2.DpointArrayCopyToList(OUT_BreakWater.Walls(0).Stages(0).RightSurface, extendGradesList)
                End If
            End If

            ' wallIndex is fixed at 0, so this loop runs once and adds the wall face (0) and the
            ' face plus the section width of project wall 0. Example: Left -50, width 1.5, Right
            ' 80 gives boundaries [-50, 0, 1.5, 80].
            Dim wallIndex As Integer = 0
            For q = 0 To wallIndex
                Dim newSec As Double
                newSec = 0
                boundaries.Add(newSec)

                Dim secw As Double
                secw = myGlobe.Walls(0).GetSectionWidth
                boundaries.Add(newSec + secw)
            Next
            boundaries.Add(OUT_BreakWater.ProjectInfo.Right)

            ' All boundaries are rounded to two decimals so the X values written into the surfaces
            ' below compare exactly with the rounded crest limits.
            For j = 0 To boundaries.Count - 1
                boundaries(j) = System.Math.Round(boundaries(j), 2)
            Next

            ' Stages above index 0 are deleted from the top down so only the initial stage
            ' remains; new stages are appended later by AddStage.
            Dim n As Integer = OUT_BreakWater.GetNumberOfStages
            If n > 0 Then
                For q = n To 1 Step -1
                    OUT_BreakWater.Walls(0).Stages.RemoveAt(q)
                Next
            End If

            ' When the left crest lies further left than the first left-surface point, that first
            ' point is moved out to the crest along the slope of the first segment. Example:
            ' points (0,10) and (10,12) give slope 0.2; a crest at -20 gives Y = 10 - 0.2*(0 -
            ' -20) = 6, so the new first point is (-20,6).
            If OUT_leftCrestSection < OUT_BreakWater.Walls(0).Stages(0).LeftSurface(0).X Then
                For i = 0 To OUT_BreakWater.GetNumberOfStages
                    Dim mline As Double
                    Dim ydisp As Double
                    mline = (OUT_BreakWater.Walls(0).Stages(i).LeftSurface(1).Y - OUT_BreakWater.Walls(0).Stages(i).LeftSurface(0).Y) / (OUT_BreakWater.Walls(0).Stages(i).LeftSurface(1).X - OUT_BreakWater.Walls(0).Stages(i).LeftSurface(0).X)
                    ydisp = OUT_BreakWater.Walls(0).Stages(i).LeftSurface(0).Y - mline * (OUT_BreakWater.Walls(0).Stages(i).LeftSurface(0).X - OUT_leftCrestSection)
                    OUT_BreakWater.Walls(0).Stages(i).LeftSurface(0) = New GraphDrawing2.DataPoint With {.X = OUT_leftCrestSection, .Y = ydisp}
                Next
            End If

            ' The same extension on the right side uses the slope of the last segment of the right
            ' surface and replaces the last point with one at the right crest.
            If OUT_rightCrestSection > OUT_BreakWater.Walls(wallIndex).Stages(0).GetRightXLimit Then
                If BWproperties.UseBreakWater = False Then
                    For i = 0 To OUT_BreakWater.GetNumberOfStages
                        Dim endIndx As Integer = OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface.GetUpperBound(0)
                        Dim mline As Double
                        Dim ydisp As Double
                        mline = (OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx).Y - OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx - 1).Y) / (OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx).X - OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx - 1).X)
                        ydisp = OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(0).Y + mline * (OUT_rightCrestSection - OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx).X)
                        OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx) = New GraphDrawing2.DataPoint With {.X = OUT_rightCrestSection, .Y = ydisp}
                    Next
                Else
                    For i = 0 To OUT_BreakWater.GetNumberOfStages
                        Dim endIndx As Integer = OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface.GetUpperBound(0)
                        Dim mline As Double
                        Dim ydisp As Double
                        mline = (OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx).Y - OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx - 1).Y) / (OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx).X - OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx - 1).X)
                        ydisp = OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx - 1).Y + mline * (OUT_rightCrestSection - OUT_BreakWater.Walls(0).Stages(i).RightSurface(endIndx).X)
                        OUT_BreakWater.Walls(wallIndex).Stages(i).RightSurface(endIndx) = New GraphDrawing2.DataPoint With {.X = OUT_rightCrestSection, .Y = ydisp}
                        extendGradesList.Add(New GraphDrawing2.DataPoint With {.X = OUT_rightCrestSection, .Y = ydisp})
                    Next
                End If
            End If


            Dim bwIndx As Integer = 0

            ' Surface end X values are pinned to the boundaries: left surface from boundaries(0)
            ' to boundaries(1) (the wall face), and right surface from boundaries(3) (right limit)
            ' at index 0 to boundaries(2) (face plus section width) at its last index. bwIndx
            ' steps by 3 per wall.
            For qq = 0 To wallIndex
                With OUT_BreakWater.Walls(qq)
                    .MyWall.X = boundaries(bwIndx + 1)
                    .MyWall.MyWallIndex = 0
                    .MyWall.Y = CDbl(.MyWall.L = 30)

                    ' In wall-subgrade mode the surfaces are used as they are; each stage's fa
                    ' flag and wedge settings m and n are turned off.
                    If BWproperties.SubGradeElevationMode = modEnum.SubgradeElevationMode.UseWallSubgrade Then
                        For i = 0 To OUT_BreakWater.GetNumberOfStages
                            .Stages(i).LeftSurface(0).X = boundaries(bwIndx)
                            Dim lastindx As Integer = .Stages(i).LeftSurface.GetUpperBound(0)
                            .Stages(i).LeftSurface(lastindx).X = boundaries(bwIndx + 1)
                            .Stages(i).RightSurface(0).X = boundaries(bwIndx + 3)
                            Dim lastindxB As Integer = .Stages(i).RightSurface.GetUpperBound(0)
                            .Stages(i).RightSurface(lastindxB).X = boundaries(bwIndx + 2)

                            .Stages(i).fa = False
                            .Stages(i).WedgeSettingsData.m = False
                            .Stages(i).WedgeSettingsData.n = False
                        Next
                    Else
                        ' Both surfaces are made to hold at least two points, so index 0 and the
                        ' last index are different entries before their X values are set. ReDim
                        ' Preserve keeps the existing points; a one-point array (upper bound 0)
                        ' grows to upper bound 1.
                        For i = 0 To OUT_BreakWater.GetNumberOfStages
                            Dim lastindx As Integer = .Stages(i).LeftSurface.GetUpperBound(0)
                            lastindx = Math.Max(lastindx, 1)
                            Dim lastindxB As Integer = .Stages(i).RightSurface.GetUpperBound(0)
                            lastindxB = Math.Max(lastindxB, 1)
                            ReDim Preserve .Stages(i).LeftSurface(lastindx)
                            ReDim Preserve .Stages(i).RightSurface(lastindxB)
                            .Stages(i).LeftSurface(0).X = boundaries(bwIndx)
                            .Stages(i).LeftSurface(lastindx).X = boundaries(bwIndx + 1)
                            .Stages(i).RightSurface(0).X = boundaries(bwIndx + 3)
                            .Stages(i).RightSurface(lastindxB).X = boundaries(bwIndx + 2)

                            .Stages(i).fa = False
                            .Stages(i).WedgeSettingsData.m = False
                            .Stages(i).WedgeSettingsData.n = False
                        Next
                    End If
                End With
                bwIndx += 3
            Next

            ' Every stage's water is reset to Custom mode at elevation 0; ditch settings later
            ' overwrite this for the generated stages only.
            Dim tpel As Double = 0
            For ig = 0 To OUT_BreakWater.GetNumberOfWalls
                For idx = 0 To OUT_BreakWater.GetNumberOfStages
                    With OUT_BreakWater.Walls(ig).Stages(idx)
                        .WaterData.Mode = modEnum.enum_cSoil.[Custom]
                        .WaterData.Type = modEnum.enum_STRUCT.other
                        .WaterData.Z = tpel
                        .WaterData.PrimaryValue = tpel
                    End With
                Next
            Next

            ' In wall-subgrade mode every stage is levelled to the template's SubgradeElevation
            ' before the ground level is read below.
            If BWproperties.SubGradeElevationMode = modEnum.SubgradeElevationMode.UseWallSubgrade Then
                For i = 0 To wallIndex
                    For q = 0 To OUT_BreakWater.GetNumberOfStages
                        OUT_BreakWater.Walls(i).Stages(q).SetLevel(BWproperties.SubgradeElevation)
                    Next
                Next
            End If

            ' The wall top is set to the ground level at the first wall and stage, read after the
            ' surfaces were reshaped and levelled. This value also feeds the wall-bottom
            ' calculation below.
            Dim gl As Double = OUT_BreakWater.GetGroundLevel(0, 0)
            OUT_BreakWater.Walls(0).MyWall.Top = gl

            Dim myNumStages As Integer = 1
            If MakeInactiveStage Then
                myNumStages = 1
            End If
            ' Each AddStage call appends a stage after stage 0. The loop below visits stages 1 to
            ' myNumStages, so it depends on these stages existing first.
            If myNumStages > 0 Then
                For i = 1 To myNumStages
                    OUT_BreakWater.AddStage(myGlobe, "")
                Next
            End If

            OUT_BreakWater.UseCustomLineMode = False
            Dim LX() As Double = Nothing
            Dim LY() As Double = Nothing
            OUT_BreakWater.SetGroundSurfaceArray(0, LX, LY, False)

            OUT_BreakWater.SurfaceLines(0).GenerateFromXYvalues(LX, LY, False, 0, 0)

            ' A ditch exists only when its right value exceeds its left value; in that case the
            ' section is switched to a seepage problem and the driving-side flag is set.
            If OUT_DitchRightX > OUT_DitchLeftX Then
                OUT_BreakWater.UserDrivingSide = True
                OUT_BreakWater.ProblemType = enumProb.Seepage
            End If
            OUT_BreakWater.Supports(0).Type = modEnum.layEnum.StoneColumn

            Dim LXcopy() As Double = Nothing
            Dim LYcopy() As Double = Nothing
            GeometryHelpers.Array_Copy(LX, LXcopy)
            GeometryHelpers.Array_Copy(LY, LYcopy)

            ' TopSubgradeElevation and bottomOfWallElevation are passed to
            ' FindBreakwaterBasePoints. bottomOfWallElevation, plus 5, is also the X threshold
            ' that splits the base points into left and right groups below.
            Dim TopSubgradeElevation As Double = BWproperties.TOP_EL
            Dim bottomOfWallElevation As Double = 0

            Dim armorZonesDone As Boolean = False
            If BWproperties IsNot Nothing Then

                For t = 1 To myNumStages
                    If MakeInactiveStage = False OrElse t <> 0 Then

                        If BWproperties.UseWall Then
                            ' The wall bottom is the ground level minus the embedment, rounded to
                            ' one decimal, and the length is Top minus bottom rounded to a whole
                            ' number. Math.Round rounds midpoints to even. Example: ground 5,
                            ' embed 12.34, bottom -7.3, length Round(12.3) = 12.
                            Dim wallBottomElevation As Double = System.Math.Round(gl - BWproperties.WallEmbedBelowBase, 1)
                            If BWproperties.SPECIFY_TOP_EL Then
                                OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.TOP_EL
                            End If

                            OUT_BreakWater.Walls(0).MyWall.L = System.Math.Round(OUT_BreakWater.Walls(0).MyWall.Top - wallBottomElevation)

                            OUT_BreakWater.Walls(0).MyWall.MyWallIndex = BWproperties.WallSectionIndex

                            ' The right surface of this stage starts at the wall face plus the
                            ' width of the wall section chosen by WallSectionIndex, rounded to two
                            ' decimals.
                            OUT_BreakWater.Walls(0).Stages(t).RightSurface(0).X = System.Math.Round(OUT_BreakWater.Walls(0).MyWall.X + myGlobe.Walls(BWproperties.WallSectionIndex).GetSectionWidth, 2)
                        Else
                            ' Without a sheet wall the wall is given a fixed length of 10 below
                            ' TOP_EL, and the stage's fa flag is cleared.
                            OUT_BreakWater.Walls(0).MyWall.L = 10
                            OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.TOP_EL
                            OUT_BreakWater.Walls(0).Stages(t).fa = False
                        End If

                        If MakeInactiveStage Then
                            Dim myi = t
                            Dim breakwaterBasePts As New List(Of GraphDrawing2.DataPoint)
                            Dim fn As New List(Of String)
                            Dim bb1 As New List(Of GraphDrawing2.DataPoint)
                            ' FindBreakwaterBasePoints fills breakwaterBasePts and bb1 and returns
                            ' the list fn, which is passed on to the zone generators. The stage is
                            ' reshaped only when exactly three base points come back.
                            fn = OUT_BreakWater.FindBreakwaterBasePoints(t, breakwaterBasePts, bb1, myGlobe, BWproperties, TopSubgradeElevation, bottomOfWallElevation)
                            If breakwaterBasePts.Count = 3 Then

                                Dim extendPts As New List(Of GraphDrawing2.DataPoint)
                                Dim insertR_EdgeIndx As Integer = -1
                                ' The new left surface keeps the original left points lying
                                ' strictly left of bb1(0). It then takes bb1 points in order until
                                ' one passes the X threshold; insertR_EdgeIndx records the last
                                ' bb1 index taken (-1 if none).
                                For u = 0 To OUT_BreakWater.Walls(0).Stages(t).LeftSurface.GetUpperBound(0)
                                    If OUT_BreakWater.Walls(0).Stages(t).LeftSurface(u).X < bb1(0).X Then
                                        extendPts.Add(OUT_BreakWater.Walls(0).Stages(t).LeftSurface(u))
                                    End If
                                Next
                                For u = 0 To bb1.Count - 1
                                    If bb1(u).X > bottomOfWallElevation + 5.0 Then
                                        Exit For
                                    End If
                                    extendPts.Add(bb1(u))
                                    insertR_EdgeIndx = u
                                Next

                                Dim extendRgtPts As New List(Of GraphDrawing2.DataPoint)
                                ' myOuterCutBnkindx starts at the first bb1 index past the left
                                ' group. The right surface collects every bb1 point beyond the
                                ' threshold and then the original right points lying beyond the
                                ' last bb1 point.
                                Dim myOuterCutBnkindx As Integer = insertR_EdgeIndx + 1
                                For u = 0 To bb1.Count - 1
                                    If bb1(u).X > bottomOfWallElevation + 5.0 Then
                                        extendRgtPts.Add(bb1(u))
                                    End If
                                Next
                                Dim bb1indx As Integer = bb1.Count - 1

                                For u = 0 To OUT_BreakWater.Walls(0).Stages(t).RightSurface.GetUpperBound(0)
                                    If OUT_BreakWater.Walls(0).Stages(t).RightSurface(u).X > bb1(bb1indx).X Then
                                        extendRgtPts.Add(OUT_BreakWater.Walls(0).Stages(t).RightSurface(u))
                                    End If
                                Next

                                ' Without a retaining wall the outer cut-bank index moves back
                                ' one; the armor zone generator receives this index.
                                If BWproperties.UseRTwall = False Then
                                    myOuterCutBnkindx -= 1
                                End If

                                ' The stage's left and right surfaces are replaced wholesale by
                                ' the assembled point lists.
                                GraphDrawing2.DpointListCopyToArray(extendPts, OUT_BreakWater.Walls(0).Stages(t).LeftSurface)
                                GraphDrawing2.DpointListCopyToArray(extendRgtPts, OUT_BreakWater.Walls(0).Stages(t).RightSurface)

                                ' In breakwater mode every right-surface point is raised or
                                ' lowered to TOP_EL, giving a flat crest on that side.
                                If BWproperties.UseBreakWater Then
                                    For idx = 0 To OUT_BreakWater.Walls(0).Stages(t).RightSurface.GetUpperBound(0)
                                        OUT_BreakWater.Walls(0).Stages(t).RightSurface(idx).Y = BWproperties.TOP_EL
                                    Next
                                End If
                                ' Only on the first generated stage, base points 0 and 1 are
                                ' inserted into stage 0, so the initial ground shares those
                                ' vertices with the reshaped stage.
                                If t = 1 Then
                                    OUT_BreakWater.Walls(0).Stages(0).InsertPointIfUnique(breakwaterBasePts(0))
                                    OUT_BreakWater.Walls(0).Stages(0).InsertPointIfUnique(breakwaterBasePts(1))
                                End If
                                OUT_BreakWater.Walls(0).Stages(t).g = True
                                OUT_BreakWater.Supports(0).Type = modEnum.layEnum.CLAY
                                OUT_BreakWater.Walls(0).Stages(t).fa = BWproperties.UseRTwall

                                OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.TOP_EL
                                ' The automatic search window is set from the stage geometry.
                                ' XLmax lies 10 left of the left surface X. XLmin is XLmax minus
                                ' the drop from the left surface elevation to bb1(0).Y, rounded to
                                ' a whole number. Example: X 40, elevation 20, bb1(0).Y 8 gives
                                ' XLmax 30 and XLmin 18.
                                OUT_BreakWater.Supports(0).AUTO_Use = True
                                OUT_BreakWater.Supports(0).UseAvailableNailShearMethod = True
                                OUT_BreakWater.Supports(0).AUTO_XLmax = OUT_BreakWater.Walls(0).Stages(t).GetSurfaceELleftX - 10
                                OUT_BreakWater.Supports(0).AUTO_XLmin = System.Math.Round(OUT_BreakWater.Supports(0).AUTO_XLmax - (OUT_BreakWater.Walls(0).Stages(t).GetSurfaceELleft() - bb1(0).Y), 0)
                                OUT_BreakWater.Supports(0).AUTO_XRmin = System.Math.Round(OUT_BreakWater.Walls(0).Stages(t).RightSurface(1).X, 2)
                                OUT_BreakWater.Supports(0).AUTO_XRmax = OUT_BreakWater.Walls(0).Stages(t).GetRightXLimit

                                If BWproperties.UseRTwall Then
                                    ' A negative RT_WallIndex means a new wall definition is made.
                                    ' It is copied from the project's first wall data item, named
                                    ' with its 1-based position, sized from the template's L-wall
                                    ' dimensions and appended, and the wall points at the new last
                                    ' index.
                                    If BWproperties.RT_WallIndex < 0 Then
                                        Dim rtWall As New WallStressCalculator.WallData
                                        WallStressCalculator.Copy_RT_Wall(myGlobe.WallDataItems(0), rtWall)
                                        rtWall.Name = "" & (myGlobe.WallDataItems.Count + 1)

                                        rtWall.SetTypicalLwall(BWproperties.Wall_Height, BWproperties.Wall_BaseThick, BWproperties.WALL_BaseLength, BWproperties.WALL_Thick)

                                        myGlobe.WallDataItems.Add(rtWall)
                                        OUT_BreakWater.Walls(0).MyWall.UseRT_Wall = True
                                        OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.WallTopEL
                                        OUT_BreakWater.Walls(0).MyWall.L = BWproperties.Wall_Height
                                        OUT_BreakWater.Walls(0).MyWall.MyRT_WallIndex = myGlobe.WallDataItems.Count - 1
                                        WallStressCalculator.Copy_RT_Wall(rtWall, OUT_BreakWater.Walls(0).TieRods)
                                        WallStressCalculator.Set_RT_WallPath(OUT_BreakWater.Walls(0).TieRods, OUT_BreakWater.Walls(0).MyWall, OUT_BreakWater.ProjectInfo, myGlobe)
                                    Else
                                        ' An existing wall definition is used; its index is capped
                                        ' at the last item, so RT_WallIndex 7 with three items
                                        ' selects index 2.
                                        Dim rtWall As New WallStressCalculator.WallData
                                        Dim indx As Integer = Math.Min(myGlobe.WallDataItems.Count - 1, BWproperties.RT_WallIndex)
                                        WallStressCalculator.Copy_RT_Wall(myGlobe.WallDataItems(indx), OUT_BreakWater.Walls(0).TieRods)

                                        OUT_BreakWater.Walls(0).MyWall.UseRT_Wall = True
                                        OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.WallTopEL
                                        OUT_BreakWater.Walls(0).MyWall.L = rtWall.WallHeight
                                        OUT_BreakWater.Walls(0).MyWall.MyRT_WallIndex = indx
                                        WallStressCalculator.Set_RT_WallPath(OUT_BreakWater.Walls(0).TieRods, OUT_BreakWater.Walls(0).MyWall, OUT_BreakWater.ProjectInfo, myGlobe)
                                    End If
                                End If

                                ' Any wall type makes the stage's fa flag true. With no wall at
                                ' all, the wall length shrinks to 0.01.
                                If (BWproperties.UseRTwall = True) Or (BWproperties.UseWall) Then
                                    OUT_BreakWater.Walls(0).Stages(t).fa = True
                                Else
                                    OUT_BreakWater.Walls(0).Stages(t).fa = False
                                    OUT_BreakWater.Walls(0).MyWall.L = 0.01
                                End If

                                ' With a ditch, the stage water first takes the ditch values as
                                ' its Z and PrimaryValue. The branches below then raise these to
                                ' base-point elevations, or replace them with a custom water line.
                                If InsertDitch Then

                                    OUT_BreakWater.Walls(0).Stages(t).WaterData.UseWaterLine = False
                                    OUT_BreakWater.Walls(0).Stages(t).WaterData.Z = OUT_DitchLeftX
                                    OUT_BreakWater.Walls(0).Stages(t).WaterData.PrimaryValue = OUT_DitchRightX

                                    ' With a sheet wall, Square water mode is used. Depending on
                                    ' which ditch value is larger, the right value is raised to at
                                    ' least base point 2's elevation or the left value to at least
                                    ' base point 1's.
                                    If BWproperties.UseWall Then
                                        OUT_BreakWater.Walls(0).Stages(t).WaterData.Type = modEnum.enum_STRUCT.other
                                        OUT_BreakWater.Walls(0).Stages(t).WaterData.Mode = modEnum.enum_cSoil.Square

                                        If OUT_DitchLeftX > OUT_DitchRightX Then
                                            OUT_BreakWater.Walls(0).Stages(t).WaterData.PrimaryValue = Math.Max(OUT_BreakWater.Walls(0).Stages(t).WaterData.PrimaryValue, breakwaterBasePts(2).Y)
                                        Else
                                            OUT_BreakWater.Walls(0).Stages(t).WaterData.Z = Math.Max(OUT_BreakWater.Walls(0).Stages(t).WaterData.Z, breakwaterBasePts(1).Y)
                                        End If
                                    ElseIf OUT_DitchLeftX > OUT_DitchRightX Then
                                        If ((OUT_DitchLeftX > breakwaterBasePts(0).Y) = False) And ((OUT_DitchLeftX < breakwaterBasePts(1).Y) = False) Then
                                            Dim myCutBnk As New SurfaceLineModule.SurfaceLine

                                            myCutBnk.Points = New GraphDrawing2.DataPoint(14) {}
                                            myCutBnk.Points(0).X = OUT_BreakWater.Walls(0).Stages(t).LeftSurface(0).X
                                            myCutBnk.Points(0).Y = OUT_DitchLeftX
                                            myCutBnk.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(OUT_DitchLeftX, breakwaterBasePts(0), breakwaterBasePts(1))
                                            myCutBnk.Points(1).Y = OUT_DitchLeftX

                                            ' If the right value lies between the elevations of
                                            ' base points 2 and 3, the right crossing is placed on
                                            ' that slope. Otherwise the right part sits at base
                                            ' point 2's X and at the higher of the right value and
                                            ' base point 2's elevation.
                                            If ((OUT_DitchRightX > breakwaterBasePts(3).Y) = False) And ((OUT_DitchRightX < breakwaterBasePts(2).Y) = False) Then
                                                myCutBnk.Points(3).X = GeometryHelpers.Find_xVALinBetweenY(OUT_DitchRightX, breakwaterBasePts(3), breakwaterBasePts(2))
                                                myCutBnk.Points(3).Y = OUT_DitchRightX
                                                myCutBnk.Points(2).X = OUT_BreakWater.Walls(0).Stages(t).GetRightXLimit
                                                myCutBnk.Points(2).Y = OUT_DitchRightX
                                            Else
                                                myCutBnk.Points(3).X = breakwaterBasePts(2).X
                                                myCutBnk.Points(3).Y = System.Math.Max(OUT_DitchRightX, breakwaterBasePts(2).Y)
                                                myCutBnk.Points(2).X = OUT_BreakWater.Walls(0).Stages(t).GetRightXLimit
                                                myCutBnk.Points(2).Y = System.Math.Max(OUT_DitchRightX, breakwaterBasePts(2).Y)
                                            End If
                                            myCutBnk.MyName = "WATER"
                                            ' The finished line is copied into the stage's custom
                                            ' water surface, and UseWaterLine switches the stage
                                            ' from level water to this line.
                                            myCutBnk.Copy(OUT_BreakWater.Walls(0).Stages(t).WaterData.CustomSurface)
                                            OUT_BreakWater.Walls(0).Stages(t).WaterData.UseWaterLine = True
                                            OUT_BreakWater.Walls(0).Stages(t).WaterData.Type = modEnum.enum_STRUCT.other

                                        End If
                                    ElseIf ((OUT_DitchRightX > breakwaterBasePts(3).Y) = False) And ((OUT_DitchRightX < breakwaterBasePts(2).Y) = False) Then
                                        Dim myCutBnk As New SurfaceLineModule.SurfaceLine

                                        myCutBnk.Points = New GraphDrawing2.DataPoint(14) {}
                                        myCutBnk.Points(0).X = OUT_BreakWater.Walls(0).Stages(t).LeftSurface(0).X
                                        If ((OUT_DitchLeftX > breakwaterBasePts(0).Y) = False) And ((OUT_DitchLeftX < breakwaterBasePts(1).Y) = False) Then
                                            myCutBnk.Points(0).Y = OUT_DitchLeftX
                                            myCutBnk.Points(1).Y = OUT_DitchLeftX
                                            myCutBnk.Points(1).X = GeometryHelpers.Find_xVALinBetweenY(OUT_DitchLeftX, breakwaterBasePts(0), breakwaterBasePts(1))
                                        Else
                                            myCutBnk.Points(0).Y = System.Math.Max(OUT_DitchLeftX, breakwaterBasePts(1).Y)
                                            myCutBnk.Points(1).X = breakwaterBasePts(1).X
                                            myCutBnk.Points(1).Y = System.Math.Max(OUT_DitchLeftX, breakwaterBasePts(1).Y)
                                        End If

                                        myCutBnk.Points(3).X = breakwaterBasePts(2).X
                                        myCutBnk.Points(3).X = GeometryHelpers.Find_xVALinBetweenY(OUT_DitchRightX, breakwaterBasePts(3), breakwaterBasePts(2))
                                        myCutBnk.Points(3).Y = OUT_DitchRightX
                                        myCutBnk.Points(2).X = OUT_BreakWater.Walls(0).Stages(t).GetRightXLimit
                                        myCutBnk.Points(2).Y = OUT_DitchRightX
                                        myCutBnk.MyName = "WATER"
                                        myCutBnk.Copy(OUT_BreakWater.Walls(0).Stages(t).WaterData.CustomSurface)
                                        OUT_BreakWater.Walls(0).Stages(t).WaterData.UseWaterLine = True
                                        OUT_BreakWater.Walls(0).Stages(t).WaterData.Type = modEnum.enum_STRUCT.other

                                    End If
                                End If

                                ' Toe and armor zones are generated for the first qualifying stage
                                ' only; the flag keeps later stages from adding duplicate zones.
                                If Not armorZonesDone Then
                                    armorZonesDone = True

                                    Dim soilToeZone As SoilModel.SoilZone = Nothing
                                    Dim soilToeZoneRight As SoilModel.SoilZone = Nothing
                                    ' A toe zone is added only with a cap wall. A right toe zone
                                    ' is added only for a non-breakwater section that has a
                                    ' subgrade layer. A generator returning Nothing adds nothing.
                                    If BWproperties.UseCapWall Then
                                        soilToeZone = OUT_BreakWater.GenerateBreakWaterToeSoilZone(fn, bb1, t, BWproperties, t, myGlobe)
                                        If soilToeZone IsNot Nothing Then
                                            OUT_BreakWater.SoilZones.Add(soilToeZone)
                                        End If
                                    End If
                                    If (Not BWproperties.UseBreakWater) AndAlso BWproperties.UseSubgradeLayer Then
                                        soilToeZoneRight = OUT_BreakWater.GenerateBreakWaterToeSoilZoneRight(fn, bb1, t, BWproperties, t, myGlobe)
                                        If soilToeZoneRight IsNot Nothing Then
                                            OUT_BreakWater.SoilZones.Add(soilToeZoneRight)
                                        End If
                                    End If


                                    ' The armor generator receives clones of the template's armor
                                    ' layers, with the filter layer appended last only when it is
                                    ' enabled and thicker than zero.
                                    Dim armorLayList As New List(Of EmbankmentTemplateModule.ArmorLayer)
                                    For Each alay As EmbankmentTemplateModule.ArmorLayer In BWproperties.ArmorLayers
                                        armorLayList.Add(alay.Clone)
                                    Next
                                    If BWproperties.UseFilterLayer Then
                                        If BWproperties.FilterLayer.Thickness > 0.0# Then
                                            armorLayList.Add(BWproperties.FilterLayer.Clone)
                                        End If
                                    End If
                                    If armorLayList.Count > 0 Then

                                        ' The toe zones are passed in, possibly Nothing, along
                                        ' with the left edge and outer cut-bank indices worked out
                                        ' above.
                                        Dim zones As List(Of SoilModel.SoilZone) = OUT_BreakWater.GenerateBreakWaterArmorSoilZones(fn, bb1, myi, BWproperties, t, myGlobe, insertR_EdgeIndx, myOuterCutBnkindx, soilToeZone, armorLayList, soilToeZoneRight)

                                        If zones IsNot Nothing Then
                                            If zones.Count > 0 Then
                                                ' Without a retaining wall, each zone loses the
                                                ' first pair found, scanning backwards, where point
                                                ' j matches the right-surface start at TOP_EL and
                                                ' point j+1 matches the left surface point at
                                                ' TOP_EL. The scan starts at Count-3, so the zone's
                                                ' last two points are never tested as a pair.
                                                If BWproperties.UseRTwall = False Then

                                                    Dim flpt As New GraphDrawing2.DataPoint With {.X = OUT_BreakWater.Walls(0).Stages(t).GetSurfaceELleftX, .Y = BWproperties.TOP_EL}
                                                    Dim orpt As New GraphDrawing2.DataPoint With {.X = OUT_BreakWater.Walls(0).Stages(t).RightSurface(0).X, .Y = BWproperties.TOP_EL}

                                                    For Each azz In zones
                                                        For j = azz.Points.Count - 3 To 0 Step -1
                                                            If GeometryHelpers.PointsMatch(azz.Points(j + 1), flpt, 16) And GeometryHelpers.PointsMatch(azz.Points(j), orpt, 16) Then
                                                                azz.Points.RemoveAt(j + 1)
                                                                azz.Points.RemoveAt(j)
                                                                Exit For
                                                            End If
                                                        Next
                                                    Next

                                                End If
                                                OUT_BreakWater.SoilZones.AddRange(zones)
                                            End If
                                        End If

                                    End If
                                End If
                            End If

                        End If
                    End If
                Next


                ' In embankment-subgrade mode stage 0 gets its template grades back outside the
                ' structure. The saved right grade is cut to begin at stage 1's right-surface
                ' start, and the saved left grade supplies the last left elevation.
                If BWproperties.SubGradeElevationMode = modEnum.SubgradeElevationMode.UseEmbankmentSubgrade Then

                    If extendGradesList IsNot Nothing Then
                        Dim ExtendbnkLine As Double = 0
                        Dim ExtendbnkLinePosition As Double = OUT_BreakWater.Walls(0).Stages(1).RightSurface(0).X
                        Dim Findindx As Integer = 0
                        ' Scanning from the end, the last grade point at or left of the cut X is
                        ' replaced by the point at the cut, and all earlier points are removed.
                        ' Example: X values [0,5,10,20] cut at 8 become [8,10,20], with the
                        ' elevation found at 8. If no elevation is found at the cut, the list is
                        ' copied unchanged.
                        If GeometryHelpers.Find_VALatX(extendGradesList, ExtendbnkLinePosition, ExtendbnkLine, Findindx) Then
                            For i = extendGradesList.Count - 1 To 0 Step -1
                                If extendGradesList(i).X <= ExtendbnkLinePosition Then
                                    extendGradesList(i) = New GraphDrawing2.DataPoint With {.X = ExtendbnkLinePosition, .Y = ExtendbnkLine}
                                    If i <= 0 Then
                                        Exit For
                                    End If
                                    For j = i - 1 To 0 Step -1
                                        extendGradesList.RemoveAt(j)
                                    Next

                                    Exit For
                                End If
                            Next
                        End If

                        GraphDrawing2.DpointListCopyToArray(extendGradesList, OUT_BreakWater.Walls(0).Stages(0).RightSurface)

                    End If

                    If extendGrades IsNot Nothing Then
                        Dim indx As Integer = OUT_BreakWater.Walls(0).Stages(0).LeftSurface.GetUpperBound(0)

                        OUT_BreakWater.Walls(0).Stages(0).LeftSurface(indx).Y = extendGrades(extendGrades.GetUpperBound(0)).Y
                    End If

                End If
            End If

            ' A surcharge stage is appended when there is no retaining wall and a surcharge type
            ' is set. The load spans from the second-to-last left point to right point 1, each
            ' moved inward by 10, or by 30 when UnitSystem is above 1.
            If (BWproperties.UseRTwall = False) AndAlso (BWproperties.SurchargeType > 0) Then
                OUT_BreakWater.AddStage(myGlobe, "")

                Dim lastStageIndx As Integer = OUT_BreakWater.GetNumberOfStages
                Dim offset As Double = 10
                If OUT_BreakWater.ProjectInfo.UnitSystem > 1 Then
                    offset = 30
                End If

                Dim indx As Integer = OUT_BreakWater.Walls(0).Stages(lastStageIndx).LeftSurface.GetUpperBound(0) - 1
                Dim ptL As GraphDrawing2.DataPoint = OUT_BreakWater.Walls(0).Stages(lastStageIndx).LeftSurface(indx)
                ptL.X += offset

                Dim ptR As GraphDrawing2.DataPoint = OUT_BreakWater.Walls(0).Stages(lastStageIndx).RightSurface(1)
                ptR.X += -offset

                ' Type 1 adds a surface surcharge of qSur between the two points. Type 3 adds a
                ' train load over the width ptR.X - ptL.X with NoTracks tracks (e.g. 50 and 80
                ' give 30). Other types leave the new stage without a load.
                Select Case BWproperties.SurchargeType
                    Case 1
                        CalculationModule.DefaultHandler.AddNewSurfaceSurcharge(OUT_BreakWater.Surcharges, ptL.X, ptL.Y, ptR.X, ptR.Y, BWproperties.qSur, 0, OUT_BreakWater, lastStageIndx)
                    Case 3
                        CalculationModule.DefaultHandler.AddNewTrainLoad(OUT_BreakWater, lastStageIndx, 0, myGlobe, ptR.X - ptL.X, BWproperties.NoTracks)
                End Select


            End If
            ' Wave pressures are switched on for the first support, including on the surface, with
            ' a surface adjustment factor of 0.5.
            OUT_BreakWater.Supports(0).UseWavePressures = True
            OUT_BreakWater.Supports(0).UseWavePressuresOnSurface = True
            OUT_BreakWater.Supports(0).WaveSurfaceAdjustmentFactor = 0.5

            OUT_BreakWater.BreakWaterDS_SetFEMmethods()

            ' Consecutive duplicate points are removed from every zone before the stage geometry
            ' is cleaned against the zones, so the cleanup works on zones without repeated
            ' vertices.
            For Each zone In OUT_BreakWater.SoilZones
                zone.RemoveDuplicateConsecutivePoints()
            Next

            OUT_BreakWater.CleanStageGeometryForSoilZones(0, myGlobe, 15)

            ' The section's top extent and its geometry top are both raised by 85.
            OUT_BreakWater.ProjectInfo.Top += 85
            OUT_BreakWater.Geometry.Top += 85

            ' Without a retaining wall, the wall is finally reset to length 10 from TOP_EL,
            ' replacing the earlier length choices. Every stage gets the matching active window,
            ' TOP_EL down to TOP_EL - 10, with fa and fb set.
            If Not BWproperties.UseRTwall Then
                OUT_BreakWater.Walls(0).MyWall.L = 10.0#
                OUT_BreakWater.Walls(0).MyWall.Top = BWproperties.TOP_EL
                For Each stg As StageListHelpers.StageSettings In OUT_BreakWater.Walls(0).Stages
                    stg.WallTopActive = BWproperties.TOP_EL
                    stg.WallBottomActive = BWproperties.TOP_EL - 10.0#
                    stg.fa = True
                    stg.fb = True
                Next
            End If

            Return OUT_BreakWater
        End Function
    End Class

End Module

' Codes the breakwater builder writes into the project; values from the embankment builder's
' literals (SummaryTableBuilder.65) and CalculationModule.12's subgrade modes.
Module modEnum
    ''' <summary>
    ''' Chooses how stage 0 grades are set: UseEmbankmentSubgrade restores the template's own
    ''' surfaces outside the structure, while UseWallSubgrade levels every stage to
    ''' SubgradeElevation.
    ''' </summary>
    Public Enum SubgradeElevationMode
        UseEmbankmentSubgrade = 0
        UseWallSubgrade = 1
    End Enum

    ' WaterData.Mode
    Public Enum enum_cSoil
        ''' <summary>
        ''' Custom is the mode every stage's water is reset to; Square is used for a ditch when a
        ''' sheet wall is present.
        ''' </summary>
        [Custom] = 0
        Square = 3
    End Enum

    ' WaterData.Type
    Public Enum enum_STRUCT
        other = 2
    End Enum

    ' Supports(0).Type
    Public Enum layEnum
        StoneColumn = 3
        CLAY = 3
    End Enum

    ' ProjectModel.ProblemType
    Public Enum enumProb
        Seepage = 2
    End Enum
End Module
