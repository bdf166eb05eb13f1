Imports DeepExLink

Partial Module BuildingModel
    Partial Public Class Building
        'Building Properties
        'Default Gravity Parameters
        'Default Column Locations
        'Default Footing Parameters
        'Components of the Building
        'Others

        Public Sub CreateDefaultBasicBuilding(ByRef originX As Double, ByRef originY As Double, ByRef gradeLevel As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ' The origin and grade elevation are stored as given, before any unit-dependent
            ' values, so they are set for every unit system.
            X0 = originX
            Y0 = originY
            GradeEL = gradeLevel
            Dim densityFactor As Double
            Dim loadFactor As Double
            Select Case projectInfo.UnitSystem
                Case 1
                    Xwidth = 195
                    Ywidth = 359
                    nFloors = 2
                    nBasement = 1
                    nXcol = 15
                    nYcol = 16
                    ' Storey heights come from the floor counts: 2 floors times 21 gives a Height
                    ' of 42, and 1 basement gives a BasementHeight of 21.
                    Height = nFloors * 21
                    BasementHeight = nBasement * 21
                    FloorTBase = 11
                    FloorT = 17
                    FloorTB = 17
                    DeadLoad = 69
                    BasementDeadLoad = 69
                    LiveLoad = 69
                    BasementLiveLoad = 69
                    FootT = 9
                    FootingWidthX = 60
                    FootBy = 60
                    GradeBeam.Area = 9
                    GradeBeam.CentroidX = 9
                    GradeBeam.CentroidY = 9
                    GradeBeam.Radius = 9
                    GradeBeam.IsCircular = False
                    ColumnSection.Area = 9
                    ColumnSection.CentroidX = 9
                    ColumnSection.CentroidY = 9
                    ColumnSection.Radius = 9
                    ColumnSection.IsCircular = False
                    ColDENS = 286
                    Me.BeamSection.Area = 9
                    Me.BeamSection.CentroidX = 9
                    Me.BeamSection.CentroidY = 9
                    Me.BeamSection.Radius = 9
                    Me.BeamSection.IsCircular = False
                    BeamDENS = 286
                    BasementWall.DENS = 286
                    InteriorWall.DENS = 434
                    ExteriorWall.DENS = 286
                Case Is >= 2
                    ' Each factor is the ratio of material table entry 1 to the entry just below
                    ' the unit system. For unit system 2 both indices are 1, so both factors are 1
                    ' and the loads stay at 101. For unit system 3 the ratio compares entries 1
                    ' and 2.
                    densityFactor = UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(projectInfo.UnitSystem - 1).Gravity
                    loadFactor = UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(projectInfo.UnitSystem - 1).SectionModulus
                    Xwidth = 85
                    Ywidth = 96
                    nFloors = 2
                    nBasement = 1
                    nXcol = 15
                    nYcol = 16
                    Height = nFloors * 2
                    BasementHeight = nBasement * 2
                    FloorTBase = 17
                    FloorT = 16
                    FloorTB = 16
                    ' Loads are scaled by the section-modulus ratio and rounded to two decimals.
                    ' For example, a factor of 0.5 gives 50.5.
                    DeadLoad = Math.Round(101 * loadFactor, 2)
                    BasementDeadLoad = Math.Round(101 * loadFactor, 2)
                    LiveLoad = Math.Round(101 * loadFactor, 2)
                    BasementLiveLoad = Math.Round(101 * loadFactor, 2)
                    FootT = 5
                    FootingWidthX = 83
                    FootBy = 83
                    GradeBeam.Area = 1010
                    GradeBeam.CentroidX = 5
                    GradeBeam.CentroidY = 5
                    GradeBeam.Radius = 5
                    GradeBeam.IsCircular = False
                    ColumnSection.Area = 1010
                    ColumnSection.CentroidX = 5
                    ColumnSection.CentroidY = 5
                    ColumnSection.Radius = 5
                    ColumnSection.IsCircular = False
                    ' ColDENS is scaled by the density factor without rounding. The wall densities
                    ' below are rounded to two decimals, and BeamDENS is set unscaled.
                    ColDENS = 288 * densityFactor
                    Me.BeamSection.Area = 1010
                    Me.BeamSection.CentroidX = 5
                    Me.BeamSection.CentroidY = 5
                    Me.BeamSection.Radius = 5
                    Me.BeamSection.IsCircular = False
                    BeamDENS = 288
                    BasementWall.DENS = Math.Round(288 * densityFactor, 2)
                    InteriorWall.DENS = Math.Round(85 * densityFactor, 2)
                    ExteriorWall.DENS = Math.Round(288 * densityFactor, 2)
            End Select
            ' The settings from here to the end run after the Select, so they apply whichever
            ' unit-system branch ran, including when neither did.
            HasBasementWalls = True
            HasExteriorWalls = True
            HasInteriorWalls = True
            BasementWall.PERcentOpen = 8
            InteriorWall.PERcentOpen = 288
            ExteriorWall.PERcentOpen = 359
            BasementWall.MyColor = Color.Crimson
            InteriorWall.MyColor = Color.Orange
            ExteriorWall.MyColor = Color.SkyBlue
            BasementWall.Thickness = 9
            InteriorWall.Thickness = 17
            ExteriorWall.Thickness = 9
            ' The default name is built from character codes. Because ShowName is true, the Draw2D
            ' routines draw it.
            Name = ChrW(26979) & ChrW(20894) & ChrW(26465) & ChrW(32047)
            ShowName = True
        End Sub

        ''' <summary>
        ''' Rotates every drawable part of the building about (centerX, centerY), using one angle
        ''' derived from rotation. Footings, floors, walls, beams and columns each sit in their own
        ''' Try with an empty Catch. A failure in one group, such as GetUpperBound on an array that
        ''' was never allocated, skips the rest of that group only, and the later groups still
        ''' rotate.
        ''' </summary>
        Public Sub Rotate_BuildingItems(ByRef centerX As Double, ByRef centerY As Double, ByRef rotation As Double)
            Dim level As Integer
            Dim row As Integer
            Dim col As Integer
            Dim upperRow As Integer
            Dim upperCol As Integer
            Dim upperLevel As Integer
            ' The angle passed to the rotation helpers is rotation times 10 divided by 90. For
            ' example, a rotation of 90 gives 10 and a rotation of 45 gives 5.
            Dim angle As Double = rotation * 10 / 90
            Try
                upperRow = Foot.GetUpperBound(0)
                upperCol = Foot.GetUpperBound(1)
                For row = 0 To upperRow
                    For col = 0 To upperCol
                        ' Each footing first copies the building's THETA, so its own orientation
                        ' follows the building. Its centre point is then rotated.
                        Foot(row, col).THETA = Me.THETA
                        Rotate_Coordinates(Foot(row, col).CenterX, Foot(row, col).CenterY, centerX, centerY, angle)
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                ' Floors are walked by level, then row, then column across all three dimensions.
                ' Each floor's coordinate arrays are rotated as a whole by Rotate_CoordinatesMult.
                upperRow = Floors.GetUpperBound(0)
                upperCol = Floors.GetUpperBound(1)
                upperLevel = Floors.GetUpperBound(2)
                For level = 0 To upperLevel
                    For row = 0 To upperRow
                        For col = 0 To upperCol
                            Rotate_CoordinatesMult(Floors(row, col, level).XCoords, Floors(row, col, level).YCoords, centerX, centerY, angle)
                        Next
                    Next
                Next
            Catch ex As Exception
            End Try
            Try
                ' Both endpoints of each wall are rotated, so the wall keeps its length and turns
                ' with the building.
                upperRow = Walls.GetUpperBound(0)
                For row = 0 To upperRow
                    Rotate_Coordinates(Walls(row).StartX, Walls(row).StartY, centerX, centerY, angle)
                    Rotate_Coordinates(Walls(row).EndX, Walls(row).EndY, centerX, centerY, angle)
                Next
            Catch ex As Exception
            End Try
            Try
                upperRow = Beams.GetUpperBound(0)
                For row = 0 To upperRow
                    Rotate_Coordinates(Beams(row).StartX, Beams(row).StartY, centerX, centerY, angle)
                    Rotate_Coordinates(Beams(row).EndX, Beams(row).EndY, centerX, centerY, angle)
                Next
            Catch ex As Exception
            End Try
            Try
                ' For each column, the bottom point and the top point are rotated separately, at
                ' every level.
                upperRow = Columns.GetUpperBound(0)
                upperCol = Columns.GetUpperBound(1)
                upperLevel = Columns.GetUpperBound(2)
                For level = 0 To upperLevel
                    For row = 0 To upperRow
                        For col = 0 To upperCol
                            Rotate_Coordinates(Columns(row, col, level).BottomX, Columns(row, col, level).BottomY, centerX, centerY, angle)
                            Rotate_Coordinates(Columns(row, col, level).TopX, Columns(row, col, level).TopY, centerX, centerY, angle)
                        Next
                    Next
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Draws a 2D elevation along one column line for the given stage. For an active building
        ''' the order is walls, columns, floors, beams, then footings or a base slab, and finally
        ''' the name. Later drawing paints over earlier drawing. An inactive building gets only the
        ''' deactivated outline and the name.
        ''' </summary>
        Public Sub Draw2D(ByRef stage As Integer, ByRef gr As Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef mode As Integer, ByRef columnLine As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef loadScale As Double, ByRef designSection As SummaryTableBuilder.DesignSection)
            Dim footWidth, slabStartX, slabEndX, slabTop, footLength As Double
            Dim row, level, upperRow, floorLine, upperLevel, lastRow, levelBound As Integer
            If IsActive(stage) Then
                upperRow = Columns.GetUpperBound(0)
                floorLine = Math.Min(columnLine, columnLine - 1)
                floorLine = Math.Max(floorLine, 0)
                upperLevel = Floors.GetUpperBound(2)
                ' Walls, floors and beams visit rows 0 to upperRow minus 1, one row fewer than the
                ' column loop. The Floors row index is therefore bounded by the Columns row count.
                lastRow = upperRow - 1
                For row = 0 To lastRow
                    levelBound = upperLevel
                    For level = 0 To levelBound
                        ' A wall is drawn only when the floor reports a wall in slot 0 for this
                        ' stage. WallIndex(0) then picks the matching entry in Walls.
                        If Floors(row, floorLine, level).HasWall(0, stage) Then
                            Try
                                Walls(Floors(row, floorLine, level).WallIndex(0)).Draw(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
                levelBound = Columns.GetUpperBound(2)
                For row = 0 To upperRow
                    For level = 0 To levelBound
                        ' Columns are drawn for every row on the column line itself. A column
                        ' drawing error is the only failure in this method that shows a message
                        ' box. Failures in the other groups are silently skipped.
                        If Columns(row, columnLine, level).IsActive(stage) Then
                            Try
                                Columns(row, columnLine, level).Draw_Column2D(stage, settings, gr, settings.XScale, settings.YScale, offsetX, offsetY, True)
                            Catch ex As Exception
                                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, ChrW(-21750) & ChrW(-25048) & ChrW(-21334))
                            End Try
                        End If
                    Next
                Next
                ' levelBound is set from the Floors level count here and reused by the beam loop
                ' below.
                levelBound = Floors.GetUpperBound(2)
                lastRow = upperRow - 1
                For row = 0 To lastRow
                    For level = 0 To levelBound
                        Try
                            If Floors(row, floorLine, level).IsActive(stage) Then
                                Try
                                    Floors(row, floorLine, level).Draw_Floor2D(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True)
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
                lastRow = upperRow - 1
                For row = 0 To lastRow
                    For level = 0 To levelBound
                        ' Beams are found through the floor's slot-0 beam flag and index, in the
                        ' same way as walls.
                        If Floors(row, floorLine, level).HasBeam(0, stage) Then
                            Try
                                Beams(Floors(row, floorLine, level).BeamIndex(0)).Draw_BuildingBeam2D(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
                ' Without a base slab, each active footing on the column line is drawn
                ' individually. With a base slab, one rectangle stands in for the whole
                ' foundation.
                If Not UseBaseSlab Then
                    upperRow = Foot.GetUpperBound(0)
                    For row = 0 To upperRow
                        Try
                            If Foot(row, columnLine).IsActive(stage) Then
                                Foot(row, columnLine).Draw(gr, settings, stage, offsetX, offsetY, projectInfo, False, footWidth, footLength, False, designSection)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    Try
                        upperRow = Foot.GetUpperBound(0)
                        ' The slab spans from the first footing centre to the last footing centre
                        ' on the column line. Min and Max make the span correct whichever end has
                        ' the larger X.
                        slabStartX = Math.Min(Foot(0, columnLine).CenterX, Foot(upperRow, columnLine).CenterX)
                        slabEndX = Math.Max(Foot(0, columnLine).CenterX, Foot(upperRow, columnLine).CenterX)
                        slabTop = BaseArea.Z(stage) + FloorTBase
                        Dim rectLeft As Integer = CInt(offsetX + (slabStartX - settings.Xmin) * settings.XScale)
                        ' Screen Y grows downward, so the top edge is measured down from
                        ' settings.Ymax. The slab top sits FloorTBase above the stage's base
                        ' elevation, and the first footing's thickness is also subtracted.
                        Dim rectTop As Integer = CInt(offsetY + (settings.Ymax - slabTop - Foot(0, 0).Thickness) * settings.YScale)
                        Dim rectHeight As Integer = CInt(FloorTBase * settings.YScale)
                        Dim rectWidth As Integer = CInt((slabEndX - slabStartX) * settings.XScale)
                        gr.FillRectangle(Brushes.Gray, rectLeft, rectTop, rectWidth, rectHeight)
                        gr.DrawRectangle(Pens.Black, rectLeft, rectTop, rectWidth, rectHeight)
                        ' The scale maps the stage's base load value to twice the slab height in
                        ' pixels. For example, a 10-pixel slab with a load of 5 gives a scale of
                        ' 4.
                        Dim pressureScale As Double = (2 * rectHeight) / BaseArea.LoadValues(stage)
                        UniformSurchargeTools.UniformSurcharge_Draw(stage, gr, BaseArea, Foot(0, columnLine).CenterY, offsetX, offsetY, settings, projectInfo, pressureScale, UnitConversions.TitleFont, loadScale, Foot(0, columnLine).CenterX, True)
                    Catch ex As Exception
                    End Try
                End If
                ' The name is drawn at a fixed position argument of 8 in this view.
                If ShowName Then Draw_Name2D(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, False, 8)
            End If
            If Not IsActive(stage) Then
                Draw_BuildingDeactivated(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True)
                If ShowName Then Draw_Name2D(stage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, False, 8)
            End If
        End Sub

        ''' <summary>
        ''' Draws a section cut along a line through (sectionX, sectionY) at sectionAngle. Only
        ''' items near the line, or crossing it, are drawn. Each stage lookup is clamped to the
        ''' item's own stage count, so a stage beyond an item's last stage uses that item's last
        ''' stage.
        ''' </summary>
        Public Sub Draw2D_AtRotatedSection(ByRef stage As Integer, ByRef gr As Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef offsetX As Integer, ByRef offsetY As Integer, ByRef mode As Integer, ByRef columnLine As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef sectionX As Double, ByRef sectionY As Double, ByRef sectionAngle As Double, ByRef range As Double)
            ' The stage is clamped to the building's last defined stage. For example, stage 7 with
            ' an upper bound of 4 uses stage 4.
            Dim activeStage As Integer = System.Math.Min(stage, IsActive.GetUpperBound(0))
            Dim upperRow As Integer
            Dim floorLine As Integer
            Dim crossX, crossY, namePosition As Double
            Dim zoneSize As Double
            Dim sectX() As Double
            Dim sectY() As Double
            If IsActive(activeStage) Then
                ' zoneSize is both the length and the width of the zone used for nearness tests.
                ' For example, a range of 110 gives 10.
                zoneSize = range / 11
                upperRow = Columns.GetUpperBound(0)
                floorLine = System.Math.Max(System.Math.Min(columnLine, columnLine - 1), 0)
                Dim upperLevel As Integer = Floors.GetUpperBound(2)
                Dim lineX(1) As Double, lineY(1) As Double
                ' The section line runs 86 units either side of the section point along the angle
                ' given to ToRadians. It is used both for the perimeter cut and for the wall
                ' crossing tests.
                lineX(0) = (sectionX - 86 * Math.Cos(ToRadians(sectionAngle)))
                lineX(1) = (sectionX + 86 * Math.Cos(ToRadians(sectionAngle)))
                lineY(0) = (sectionY - 86 * Math.Sin(ToRadians(sectionAngle)))
                lineY(1) = (sectionY + 86 * Math.Sin(ToRadians(sectionAngle)))
                Dim perimeter As List(Of Vertex) = GeneratePerimeterNodes(False)
                ' The first perimeter vertex is appended again, which closes the outline so that
                ' the edge from the last vertex back to the first is also tested against the
                ' section line.
                perimeter.Add(perimeter(0).Clone)

                If Path_Segment_Intersect_List(perimeter, lineX(0), lineY(0), lineX(1), lineY(1), sectX, sectY) Then
                    ' The crossing points are moved into the section's own axes only when there is
                    ' a rotation. With an angle of 0 they are used as they are.
                    If sectionAngle <> 0 Then
                        TransformCoordinatesXref(sectX, sectY, sectionX, sectionY, sectionAngle, False)
                    End If
                    ' The name position is 8.5 times the sum of the first two crossing X values.
                    ' For example, crossings at 2 and 4 give 51. If the line misses the perimeter,
                    ' namePosition keeps its default of 0.
                    namePosition = 8.5 * (sectX(1) + sectX(0))
                End If
                For Each currentWall As Wall2 In Walls
                    Try
                        ' A wall is drawn if its start point is inside the zone around the section
                        ' point. Otherwise it is drawn if its segment crosses the section line.
                        ' crossX and crossY receive the crossing point but are not used further.
                        If PointIsWithinZone(sectionX, sectionY, sectionAngle, zoneSize, zoneSize, currentWall.StartX, currentWall.StartY) Then
                            currentWall.Draw_Rotated(activeStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, sectionX, sectionY, sectionAngle)
                        ElseIf LineSegmentsIntesect(lineX(0), lineY(0), lineX(1), lineY(1), currentWall.StartX, currentWall.StartY, currentWall.EndX, currentWall.EndY, crossX, crossY) Then
                            currentWall.Draw_Rotated(activeStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, sectionX, sectionY, sectionAngle)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                For Each currentColumn As Column In Columns
                    ' Each column clamps the stage to its own IsActive bound. Only the column's
                    ' top point is tested against the zone.
                    Dim columnStage As Integer = System.Math.Min(stage, currentColumn.IsActive.GetUpperBound(0))
                    If currentColumn.IsActive(columnStage) Then
                        Try
                            If PointIsWithinZone(sectionX, sectionY, sectionAngle, zoneSize, zoneSize, currentColumn.TopX, currentColumn.TopY) Then
                                currentColumn.Draw_Column2D_RotatedAxis(columnStage, settings, gr, settings.XScale, settings.YScale, offsetX, offsetY, True, sectionAngle, sectionX, sectionY)
                            End If
                        Catch ex As Exception
                            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Drawing Column Rotated Error")
                        End Try
                    End If
                Next
                For Each currentFloor As Floor In Floors
                    Dim floorStage As Integer = System.Math.Min(stage, currentFloor.IsActive.GetUpperBound(0))
                    If currentFloor.IsActive(floorStage) Then
                        ' Every active floor is drawn with no zone test. The rotated floor drawing
                        ' itself handles the section.
                        currentFloor.Draw_Floor2D_RotatedAxis(floorStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, sectionX, sectionY, sectionAngle)
                    End If
                    ' The beam check runs even when the floor is inactive, using the floor's
                    ' clamped stage. The beam itself is then drawn with the building's clamped
                    ' stage.
                    If currentFloor.HasBeam(0, floorStage) Then
                        Try
                            If PointIsWithinZone(sectionX, sectionY, sectionAngle, zoneSize, zoneSize, Beams(currentFloor.BeamIndex(0)).StartX, Beams(currentFloor.BeamIndex(0)).StartY) Then
                                Beams(currentFloor.BeamIndex(0)).Draw_BuildingBeam2D_RotatedAxis(activeStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, sectionAngle)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                If Not UseBaseSlab Then
                    ' Footings are drawn only when active at their own clamped stage and when
                    ' their centre falls inside the zone.
                    For Each currentFooting As FootingModule.Footing In Foot
                        Try
                            Dim footingStage As Integer = System.Math.Min(stage, currentFooting.IsActive.GetUpperBound(0))
                            If currentFooting.IsActive(footingStage) Then
                                If PointIsWithinZone(sectionX, sectionY, sectionAngle, zoneSize, zoneSize, currentFooting.CenterX, currentFooting.CenterY) Then
                                    currentFooting.DrawOnRotatedAxis(gr, settings.XScale, settings.YScale, settings, activeStage, offsetX, offsetY, projectInfo, False, True, sectionAngle, sectionX, sectionY)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    Try
                        ' The perimeter intersection is computed again here, which overwrites
                        ' sectX and sectY. The slab therefore spans the outermost crossing points
                        ' of the cut, taken from the minimum and maximum X.
                        If Path_Segment_Intersect_List(perimeter, lineX(0), lineY(0), lineX(1), lineY(1), sectX, sectY) Then
                            If sectionAngle <> 0 Then
                                TransformCoordinatesXref(sectX, sectY, sectionX, sectionY, sectionAngle, False)
                            End If
                            Dim minX, maxX As Double
                            minX = Array_FindMin(sectX)
                            maxX = Array_FindMax(sectX)
                            Dim slabBase As Double = BaseArea.Z(activeStage)
                            Dim rectLeft As Integer = CInt(offsetX + (minX - settings.Xmin) * settings.XScale)
                            ' The slab's top edge is FloorTBase above the stage's base elevation,
                            ' converted to screen Y from settings.Ymax. Unlike Draw2D, no footing
                            ' thickness is added.
                            Dim rectTop As Integer = CInt(offsetY + (settings.Ymax - slabBase - FloorTBase) * settings.YScale)
                            Dim rectWidth As Integer
                            Dim rectHeight As Integer = CInt(FloorTBase * settings.YScale)
                            rectWidth = CInt(Math.Abs(maxX - minX) * settings.XScale)
                            gr.FillRectangle(Brushes.Gray, rectLeft, rectTop, rectWidth, rectHeight)
                            gr.DrawRectangle(Pens.Black, rectLeft, rectTop, rectWidth, rectHeight)
                            ' The load drawing is scaled in the same way as in Draw2D, with twice
                            ' the slab pixel height per unit of the stage's load. It is drawn only
                            ' between minX and maxX.
                            Dim pressureScale As Double = (2 * rectHeight) / BaseArea.LoadValues(activeStage)
                            UniformSurchargeTools.UniformSurcharge_Draw_SpecifiedX1X2(activeStage, gr, BaseArea, Foot(0, columnLine).CenterY, offsetX, offsetY, settings, projectInfo, pressureScale, UnitConversions.TitleFont, minX, maxX)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' An inactive building shows only its deactivated outline in the section.
            If Not IsActive(activeStage) Then
                Draw_BuildingDeactivated(activeStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True)
            End If
            ' Unlike Draw2D, the name is drawn after both branches, whether or not the building is
            ' active. It is placed at namePosition, which is 0 when the section line missed the
            ' perimeter.
            If ShowName Then Draw_Name2D(activeStage, gr, settings, settings.XScale, settings.YScale, offsetX, offsetY, True, True, namePosition)
        End Sub
    End Class
End Module
