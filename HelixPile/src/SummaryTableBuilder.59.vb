Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection
        ''' <summary>
        ''' Builds the armor, core and backfill soil zones for a breakwater section and returns them
        ''' in creation order. Layers are processed in list order, and each one offsets a running
        ''' boundary by its thickness. Side -1 and side 0/2 layers work down from ToeBerm, while
        ''' side 0/2 and side 1 layers also work from WaterZone. The zone is built between the old
        ''' and new boundaries, and the new boundary then replaces the running one, so the next
        ''' layer stacks beneath it. The function returns Nothing, not an empty list, when a
        ''' required marker name is absent.
        ''' </summary>
        Private Function GenerateBreakWaterArmorSoilZones(ByRef ArmorNames As List(Of String), ByRef SubPT As List(Of GraphDrawing2.DataPoint),
            ByRef LastPileIndex As Integer, ByRef bw As EmbankmentTemplateModule.EmbankmentTemplate, ByRef soil_index_in_bwsoil As Integer,
            ByRef sm As CountryLookup.ProjectModel, ByRef Start_Point_L As Integer, ByRef End_Point_L As Integer,
            ByRef SoilBeforeWall As SoilModel.SoilZone, ByRef Layers As List(Of EmbankmentTemplateModule.ArmorLayer), ByRef WaterSideSoil As SoilModel.SoilZone) As List(Of SoilModel.SoilZone)
            Dim FindIndex As Integer = -1 'to store the index of the "wall" between the soil zone before the offset line and the soilzone after the offset line
            Dim FindIndexWaterWater As Integer = -1 'stores a refence to a soil zone layer
            If SoilBeforeWall IsNot Nothing Then 'then we only have a wall is there is a soil before
                ' The position found in ArmorNames is used directly as an index into SubPT below,
                ' so the two lists are expected to line up entry for entry.
                FindIndex = ArmorNames.IndexOf(TextDecoder.Decode("", 62970))
                ' Callers must handle a Nothing result here, because no zones at all are produced
                ' when the marker name is missing.
                If FindIndex < 0 Then Return Nothing
                ' This index stays -1 when the name is absent. It is only acted on when it is
                ' greater than zero, so a match at position 0 also disables the full-extent
                ' capstone prefix.
                FindIndexWaterWater = ArmorNames.IndexOf(TextDecoder.Decode("", 62694))
            End If
            Dim ToeBerm As New List(Of GraphDrawing2.DataPoint)
            Dim WaterZone As New List(Of GraphDrawing2.DataPoint)
            Dim loc_i As Integer = 0
            'store the points from the toe of the boundary surface.
            loc_i = FindIndex
            ' ToeBerm is the inclusive slice of SubPT from FindIndex to Start_Point_L. For
            ' example, FindIndex 2 and Start_Point_L 5 give 4 points. This is the top surface that
            ' the landside layers are offset from.
            For i = loc_i To Start_Point_L
                ToeBerm.Add(New GraphDrawing2.DataPoint With {.X = SubPT(i).X, .Y = SubPT(i).Y})
            Next
            loc_i = End_Point_L
            ' WaterZone is the slice from End_Point_L to the last point of SubPT, which is the
            ' waterside surface that the rip rap and capstone lower boundaries are offset from.
            For i = loc_i To SubPT.Count - 1
                WaterZone.Add(New GraphDrawing2.DataPoint With {.X = SubPT(i).X, .Y = SubPT(i).Y})
            Next
            'Find the last index of the WaterPath which is the last point in the list
            Dim End_Point_Water_L = SubPT.Count - 1
            Dim UpperWaterZone As New List(Of GraphDrawing2.DataPoint)
            ' UpperWaterZone always starts at the first SubPT point and ends at the last one. Any
            ' ground points from the previous pile stage are placed between them.
            UpperWaterZone.Add(New GraphDrawing2.DataPoint With {.X = SubPT(0).X, .Y = SubPT(0).Y})
            'get the top waterzone
            Dim i_last As Integer = SubPT.Count - 1
            If LastPileIndex > 0 Then
                ' The ground surface is read from stage LastPileIndex - 1 through the two arrays,
                ' which SetGroundSurfaceArray fills by reference. With LastPileIndex 0 or less,
                ' the line is just the two SubPT endpoints.
                Dim n As Integer = LastPileIndex - 1
                Dim xPileG() As Double = Nothing
                Dim yPileG() As Double = Nothing
                SetGroundSurfaceArray(n, xPileG, yPileG, False)
                For i = 0 To xPileG.GetUpperBound(0)
                    ' Both comparisons are strict after rounding, so a ground point that rounds
                    ' onto either end X is dropped rather than duplicating an endpoint. Points are
                    ' taken in array order, so the arrays must already run left to right.
                    If Math.Round(xPileG(i), BinaryResources.GetInt(2)) > Math.Round(UpperWaterZone(0).X, BinaryResources.GetInt(2)) And Math.Round(xPileG(i), BinaryResources.GetInt(2)) < Math.Round(SubPT(i_last).X, BinaryResources.GetInt(2)) Then
                        UpperWaterZone.Add(New GraphDrawing2.DataPoint With {.X = xPileG(i), .Y = yPileG(i)})
                    End If
                Next
            End If
            'we add the last point because we ahve removed the ground points and now set it to the last
            UpperWaterZone.Add(New GraphDrawing2.DataPoint With {.X = SubPT(i_last).X, .Y = SubPT(i_last).Y})
            'store a copy of the toeberm and waterzone pathlists
            Dim ToeBermCopy As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(ToeBerm)
            ' These copies keep the untouched starting geometry. ToeBerm and WaterZone are
            ' overwritten after every layer, but the copies are still needed later for the toe
            ' elevation, the waterside intersection test and the right-hand elevation limit.
            Dim WaterZoneCopy As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(WaterZone)
            ' The toe elevation is measured down from the first toe-berm point. For example, a
            ' first point at Y 5.0 with TOE_BERM_HEIGHT 2.0 gives ToeBermElev 3.0.
            Dim ToeBermElev As Double = ToeBermCopy(0).Y - bw.TOE_BERM_HEIGHT
            Dim SoilSRoubbleMound As New List(Of GraphDrawing2.DataPoint)
            Dim NEWSOIL As New GraphDrawing2.DataPoint
            ' Without a soil zone before the wall, this cut line stays empty, so every cut against
            ' it below is skipped, and NEWSOIL keeps the default DataPoint values.
            If SoilBeforeWall IsNot Nothing Then
                SoilSRoubbleMound.Add(New GraphDrawing2.DataPoint With {.X = ToeBermCopy(0).X, .Y = ToeBermCopy(0).Y})
                ' The second point is the foot of the berm slope. For example, a start at (10, 5)
                ' with height 2 and slope 1.5 gives (13, 3). The third point continues
                ' horizontally at the toe elevation, giving a three-point line used to trim the
                ' landside layers.
                SoilSRoubbleMound.Add(New GraphDrawing2.DataPoint With {.X = ToeBermCopy(0).X + bw.TOE_BERM_HEIGHT * bw.TOE_BERM_SLOPE, .Y = ToeBermElev})
                SoilSRoubbleMound.Add(New GraphDrawing2.DataPoint With {.X = ToeBermCopy(0).X + bw.TOE_BERM_HEIGHT + BinaryResources.GetDouble(86), .Y = ToeBermElev})
                ' NEWSOIL keeps the slope foot so that the capstone zones can later be closed with
                ' a vertical edge down to this point.
                NEWSOIL = New GraphDrawing2.DataPoint With {.X = SoilSRoubbleMound(1).X, .Y = SoilSRoubbleMound(1).Y}
            End If
            Dim WaterZonePath As New List(Of GraphDrawing2.DataPoint)
            ' WaterZonePath is a three-point cut line. It runs horizontally from the first
            ' waterside X at the waterside soil's first elevation, then follows the first two
            ' points of WaterSideSoil, which must therefore have at least two points.
            If WaterSideSoil IsNot Nothing Then
                WaterZonePath.Add(New GraphDrawing2.DataPoint With {.X = WaterZoneCopy(0).X, .Y = WaterSideSoil.Points(0).Y})
                WaterZonePath.Add(New GraphDrawing2.DataPoint With {.X = WaterSideSoil.Points(0).X, .Y = WaterSideSoil.Points(0).Y})
                WaterZonePath.Add(New GraphDrawing2.DataPoint With {.X = WaterSideSoil.Points(1).X, .Y = WaterSideSoil.Points(1).Y})
            End If
            ' PileZoneNum advances for every side -1, 0 or 2 layer above the thickness threshold,
            ' even if its offset later fails. It is used in zone names and in the tests that treat
            ' the first such layer differently from later ones.
            Dim PileZoneNum As Integer = 0 'keeps track of the actual pile number we are on
            Dim PileZoneIndx As Integer = 0 'keeps track of the actual pile number we are on
            Dim ListSoilsZones As New List(Of SoilModel.SoilZone)
            Dim YLEV As Double 'temporary variable 
            Dim xPIT As Double 'temporary variable 
            'let's first generate upper armor zones (the roububle mound on the landside of the breakwater)
            'NOTE: we have to process armorzones form the toe of the boundary surface moving up or in the negative y direction
            For Each Layer In Layers
                ' Layers at or below the threshold thickness create no zone and leave both running
                ' boundaries unchanged. Side values other than -1, 0, 1 and 2 are likewise
                ' ignored.
                If Layer.Thickness > BinaryResources.GetDouble(8) Then
                    Select Case Layer.Side
                        Case -1 '"Water Side"
                            PileZoneNum += 1

                            'we have to duplicate the path for every new waterzone path
                            Dim WaterPath1 As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(ToeBerm)
                            ' The negative thickness offsets the path outward. A Nothing result
                            ' skips the layer after the counter has already been advanced, so the
                            ' next zone name's number skips one.
                            Dim OutsidePath1 As List(Of GraphDrawing2.DataPoint) = GeometryHelpers.Offset_Path_DPoint(WaterPath1, -1 * Layer.Thickness, True) 'offset path outside
                            If OutsidePath1 IsNot Nothing Then
                                'we have to add a point because of movement outwards of the zones
                                Dim jj As Integer = OutsidePath1.Count - 1
                                ' The offset path's last point is moved back to the X of
                                ' SubPT(Start_Point_L) at its own elevation, so the lower boundary
                                ' ends on the same vertical as the top boundary.
                                OutsidePath1(jj) = New GraphDrawing2.DataPoint With {.X = SubPT(Start_Point_L).X, .Y = OutsidePath1(OutsidePath1.Count - 1).Y}

                                Dim NewSoil1 As New SoilModel.SoilZone

                                'we nee to use the "watersidetransitionZone line"
                                If SoilSRoubbleMound.Count > 1 Then OutsidePath1 = GeometryHelpers.AdjustPointPathForCutLine(OutsidePath1, SoilSRoubbleMound, True)
                                ' The zone name is a decoded prefix followed by the layer counter.
                                NewSoil1.Name = TextDecoder.Decode("", 63118) & PileZoneNum
                                ' The unshifted top path and its trimmed offset are joined into
                                ' one outline for the zone.
                                Dim BSArmorPath As List(Of GraphDrawing2.DataPoint) = BreakwaterZoneJoinTopBottomLines(WaterPath1, OutsidePath1)

                                If PileZoneNum = 1 Then
                                    ' This applies only to the first layer. If its offset starts
                                    ' at or above the toe elevation and lies right of the slope
                                    ' foot after rounding, the slope foot is appended so the
                                    ' outline reaches the toe berm.
                                    If SoilSRoubbleMound.Count > 1 AndAlso OutsidePath1(0).Y >= ToeBermElev And Math.Round(OutsidePath1(0).X, BinaryResources.GetInt(16)) > Math.Round(SoilSRoubbleMound(1).X, BinaryResources.GetInt(16)) Then
                                        BSArmorPath.Add(New GraphDrawing2.DataPoint With {.X = SoilSRoubbleMound(1).X, .Y = ToeBermElev})
                                    End If
                                End If
                                'determine the index in the soil material variable for this newsoil1 zone
                                Dim mysoilIndex As Integer = BreakwaterGenerateArmorTypeIndex(sm, Layer.SOIL_TAG, Layer.ArmorType)
                                ' The outline, pile stage index, breakwater soil index and the
                                ' material index looked up from the layer's tag and armor type are
                                ' all handed to the zone.
                                NewSoil1.SetFromDpointPath(BSArmorPath, LastPileIndex, soil_index_in_bwsoil, mysoilIndex)
                                ListSoilsZones.Add(NewSoil1)
                                ' The offset becomes the new top for the next landside layer.
                                ' WaterZone is left untouched by this case.
                                ToeBerm = GraphDrawing2.DpointListCopy(OutsidePath1)
                            End If
                        Case 0, 2  ' its the "capstone" which is the total cornice part of the breakwater
                            PileZoneNum += 1
                            ' The capstone top starts as a copy of the current landside boundary,
                            ' so earlier landside layers have already moved it down.
                            Dim CapStonePathtop As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(ToeBerm)
                            ' For a full-extent layer, the SubPT points 0 to FindIndexWaterWater
                            ' are put in front, and then a point at the soil zone's Xmax and the
                            ' toe elevation is added. For example, index 3 inserts 4 points and
                            ' puts the new point at position 4. FindIndexWaterWater can only
                            ' exceed zero when SoilBeforeWall was given, and SetMinMaxXY is called
                            ' first so that Xmax is current.
                            If Layer.ExtendFull AndAlso FindIndexWaterWater > 0 Then
                                For i = 0 To FindIndexWaterWater
                                    CapStonePathtop.Insert(i, New GraphDrawing2.DataPoint With {.X = SubPT(i).X, .Y = SubPT(i).Y})
                                Next
                                SoilBeforeWall.SetMinMaxXY()
                                CapStonePathtop.Insert(FindIndexWaterWater + 1, New GraphDrawing2.DataPoint With {.X = SoilBeforeWall.Xmax, .Y = ToeBermElev})
                            End If
                            'find offset block path
                            Dim CapStonePathbot As List(Of GraphDrawing2.DataPoint) = GeometryHelpers.Offset_Path_DPoint(CapStonePathtop, -Layer.Thickness, True)
                            If WaterZone IsNot Nothing Then
                                If WaterZone.Count > 0 Then
                                    ' The first waterside point is dropped when it coincides with
                                    ' the end of the capstone bottom, so the joined outline has no
                                    ' repeated vertex.
                                    If GeometryHelpers.PointsMatch(WaterZone(0), CapStonePathbot(CapStonePathbot.Count - 1), BinaryResources.GetInt(16)) Then WaterZone.RemoveAt(0)
                                    Dim LowerWaterzoneMinusRipRap As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(WaterZone)
                                    ' Only for a full-extent layer after the first: if the path
                                    ' still ends above the last SubPT point, it is extended to
                                    ' that point. If the final segment crosses the original
                                    ' waterside path, the end point is appended directly.
                                    ' Otherwise the path runs level to the X found on the last
                                    ' SubPT segment at that elevation; for example, ending at Y 4
                                    ' and finding X 22 adds (22, 4) before the end point.
                                    If Layer.ExtendFull And PileZoneNum > 1 Then
                                        Dim lowerlastindex As Integer = LowerWaterzoneMinusRipRap.Count - 1
                                        If lowerlastindex >= 1 Then
                                            If Math.Round(LowerWaterzoneMinusRipRap(lowerlastindex).Y, BinaryResources.GetInt(2)) > Math.Round(SubPT(End_Point_Water_L).Y, BinaryResources.GetInt(2)) Then
                                                Dim LastpointArray As New List(Of GraphDrawing2.DataPoint)
                                                If GeometryHelpers.Path_Segment_Intersect_List_Dpoints(WaterZoneCopy, LowerWaterzoneMinusRipRap(lowerlastindex - 1), LowerWaterzoneMinusRipRap(lowerlastindex), LastpointArray) Then
                                                    LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = SubPT(End_Point_Water_L).X, .Y = SubPT(End_Point_Water_L).Y})
                                                Else
                                                    YLEV = LowerWaterzoneMinusRipRap(lowerlastindex).Y
                                                    xPIT = GeometryHelpers.Find_xVALinBetweenY(YLEV, SubPT(End_Point_Water_L - 1), SubPT(End_Point_Water_L))
                                                    LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = xPIT, .Y = LowerWaterzoneMinusRipRap(lowerlastindex).Y})
                                                    LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = SubPT(End_Point_Water_L).X, .Y = SubPT(End_Point_Water_L).Y})
                                                End If
                                            End If
                                        End If
                                    End If
                                    'the following segment extension is for the slope sids
                                    If WaterZonePath.Count > 0 Then
                                        ' A layer that is not full-extent is simply trimmed by the
                                        ' waterside cut line.
                                        If Layer.ExtendFull = False Then
                                            LowerWaterzoneMinusRipRap = GeometryHelpers.AdjustPointPathForCutLine(LowerWaterzoneMinusRipRap, WaterZonePath, False)
                                        ElseIf PileZoneNum > 1 Then
                                            LowerWaterzoneMinusRipRap = GeometryHelpers.AdjustPointPathForCutLine(LowerWaterzoneMinusRipRap, WaterZonePath, False)
                                            LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = WaterZonePath(1).X, .Y = WaterZonePath(1).Y})
                                            Dim jjj As Integer = WaterSideSoil.Points.Count - 1
                                            LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = WaterSideSoil.Points(jjj).X, .Y = WaterSideSoil.Points(jjj).Y})
                                            Dim pointnumber As Integer = SubPT.Count - 1
                                            For p = 1 To pointnumber
                                                If Math.Round(SubPT(p).X, BinaryResources.GetInt(2)) > Math.Round(LowerWaterzoneMinusRipRap(LowerWaterzoneMinusRipRap.Count - 1).X, BinaryResources.GetInt(2)) Then
                                                    LowerWaterzoneMinusRipRap.Add(New GraphDrawing2.DataPoint With {.X = SubPT(p).X, .Y = SubPT(p).Y})
                                                End If
                                            Next
                                        End If
                                    End If
                                    'Check for intersection with a cut of line off the crownwall
                                    Dim LowerArmorPath As List(Of GraphDrawing2.DataPoint) = GeometryHelpers.Offset_Path_DPoint(LowerWaterzoneMinusRipRap, -Layer.Thickness, True)
                                    ' The offset lower boundary is cut by the same waterside line.
                                    ' If its end sits at the same rounded elevation as the
                                    ' waterside soil's first point but left of it, that point is
                                    ' appended so the boundary reaches the corner.
                                    If WaterZonePath.Count > 0 And Layer.ExtendFull = False Then
                                        LowerArmorPath = GeometryHelpers.AdjustPointPathForCutLine(LowerArmorPath, WaterZonePath, False)
                                        'Check for common points to reduce unneccessary errors
                                        If (Math.Round(WaterZonePath(1).Y, BinaryResources.GetInt(15)) = Math.Round(LowerArmorPath(LowerArmorPath.Count - 1).Y, BinaryResources.GetInt(15))) AndAlso Math.Round(WaterZonePath(1).X, BinaryResources.GetInt(2)) > Math.Round(LowerArmorPath(LowerArmorPath.Count - 1).X, BinaryResources.GetInt(2)) Then
                                            LowerArmorPath.Add(New GraphDrawing2.DataPoint With {.X = WaterZonePath(1).X, .Y = WaterZonePath(1).Y})
                                        End If
                                    End If
                                    If CapStonePathbot IsNot Nothing Then
                                        Dim NewSoil2 As New SoilModel.SoilZone
                                        If GeometryHelpers.PointsMatch(LowerArmorPath(0), CapStonePathbot(CapStonePathbot.Count - 1), BinaryResources.GetInt(16)) Then LowerArmorPath.RemoveAt(0)
                                        ' The capstone bottom's end is moved onto the
                                        ' Start_Point_L vertical, as for the water side layers.
                                        CapStonePathbot(CapStonePathbot.Count - 1) = New GraphDrawing2.DataPoint With {.X = SubPT(Start_Point_L).X, .Y = CapStonePathbot(CapStonePathbot.Count - 1).Y}
                                        ' A partial layer is trimmed by the toe-berm cut line. A
                                        ' full-extent layer is instead intersected with, and then
                                        ' snapped onto, the upper ground line, so its bottom
                                        ' follows the ground.
                                        If Layer.ExtendFull = False Then
                                            If SoilSRoubbleMound.Count > 1 Then CapStonePathbot = GeometryHelpers.AdjustPointPathForCutLine(CapStonePathbot, SoilSRoubbleMound, True)
                                        Else
                                            CapStonePathbot = GeometryHelpers.AdjustPathWithIntersections(CapStonePathbot, UpperWaterZone, True)
                                            CapStonePathbot = GeometryHelpers.AdjustPathPointsToBaseline(CapStonePathbot, UpperWaterZone)
                                        End If

                                        NewSoil2.Name = TextDecoder.Decode("", 59787) & PileZoneNum
                                        'the defined Armor layer
                                        Dim BSArmorPath As List(Of GraphDrawing2.DataPoint) = JointDpointPaths(CapStonePathtop, LowerWaterzoneMinusRipRap)
                                        If GeometryHelpers.PointsMatch(LowerWaterzoneMinusRipRap(0), CapStonePathtop(CapStonePathtop.Count - 1), BinaryResources.GetInt(16)) Then LowerWaterzoneMinusRipRap.RemoveAt(0)
                                        ' The joined top outline can repeat a vertex where the
                                        ' capstone top meets the waterside path, so consecutive
                                        ' duplicates are removed before closing the zone.
                                        GeometryHelpers.RemoveDuplicateConsecutiveDPoints(BSArmorPath)
                                        ' The lower waterside boundary is clipped against the
                                        ' ground line so the zone does not run below it.
                                        LowerArmorPath = GeometryHelpers.AdjustPathWithIntersections(LowerArmorPath, UpperWaterZone, False)
                                        If Layer.ExtendFull = False Then
                                            ' For partial layers with a right-hand limit, a level
                                            ' cut line is built at LimitELright. It runs from the
                                            ' original waterside start to a fixed distance past
                                            ' the point where that elevation meets the original
                                            ' waterside path. Both top and bottom are cut by it,
                                            ' and a NaN intersection leaves them uncut.
                                            If Layer.LimitElevationOnRight = True Then
                                                Dim Les As New List(Of GraphDrawing2.DataPoint)
                                                Dim nxi As Double = WaveAnalysisModule.WaveAnalysisSettings.FindIntersectionFromRight(WaterZoneCopy, Layer.LimitELright)
                                                If Double.IsNaN(nxi) = False Then
                                                    Les.Add(New GraphDrawing2.DataPoint With {.X = WaterZoneCopy(0).X, .Y = Layer.LimitELright})
                                                    Les.Add(New GraphDrawing2.DataPoint With {.X = nxi + BinaryResources.GetDouble(241), .Y = Layer.LimitELright})
                                                    BSArmorPath = GeometryHelpers.AdjustPointPathForCutLine(BSArmorPath, Les, False)
                                                    LowerArmorPath = GeometryHelpers.AdjustPointPathForCutLine(LowerArmorPath, Les, False)
                                                End If
                                            End If
                                        End If

                                        ' The closed outline is built in two joins: the top with
                                        ' the lower waterside boundary, and then that result with
                                        ' the capstone bottom.
                                        Dim BreakWaterBarmorpath As List(Of GraphDrawing2.DataPoint) = BreakwaterZoneJoinTopBottomLines(BSArmorPath, LowerArmorPath)
                                        BreakWaterBarmorpath = BreakwaterZoneJoinTopBottomLines(BreakWaterBarmorpath, CapStonePathbot)
                                        ' This closes a partial layer with a vertical edge. If the
                                        ' outline ends exactly at the toe elevation, right of the
                                        ' slope foot, while the top starts above it, the slope
                                        ' foot is appended. For example, with ToeBermElev 3, an
                                        ' end at (15, 3), NEWSOIL (13, 3) and a top starting at Y
                                        ' 5, the point (13, 3) is added.
                                        If Layer.ExtendFull = False Then
                                            Dim LastIndex As Integer = BreakWaterBarmorpath.Count - 1
                                            If Math.Round(BreakWaterBarmorpath(LastIndex).Y, BinaryResources.GetInt(15)) = Math.Round(ToeBermElev, BinaryResources.GetInt(15)) Then
                                                If Math.Round(BreakWaterBarmorpath(LastIndex).X, BinaryResources.GetInt(15)) > Math.Round(NEWSOIL.X, BinaryResources.GetInt(15)) Then
                                                    If Math.Round(BSArmorPath(0).Y, BinaryResources.GetInt(15)) > Math.Round(ToeBermElev, BinaryResources.GetInt(15)) Then
                                                        BreakWaterBarmorpath.Add(New GraphDrawing2.DataPoint With {.X = NEWSOIL.X, .Y = NEWSOIL.Y})
                                                    End If
                                                End If
                                            End If
                                        End If
                                        'determine the index in the soil material variable for this newsoil1 zone
                                        Dim SoilIndex1 As Integer = BreakwaterGenerateArmorTypeIndex(sm, Layer.SOIL_TAG, Layer.ArmorType)
                                        NewSoil2.SetFromDpointPath(BreakWaterBarmorpath, LastPileIndex, soil_index_in_bwsoil, SoilIndex1)
                                        ListSoilsZones.Add(NewSoil2)
                                        ' Both running boundaries move. Later landside layers
                                        ' stack under the capstone bottom, and later rip rap
                                        ' stacks under the new lower waterside path.
                                        ToeBerm = GraphDrawing2.DpointListCopy(CapStonePathbot)
                                        WaterZone = GraphDrawing2.DpointListCopy(LowerArmorPath)
                                    End If
                                    Continue For
                                End If
                                'end of if WaterZone.Count > 0 then
                                If CapStonePathbot Is Nothing Then
                                    Continue For
                                End If
                                ' This branch is reached only when WaterZone exists but is empty,
                                ' so the zone is bounded by the capstone top and bottom alone.
                                Dim NewSoil4 As New SoilModel.SoilZone
                                Dim upperlastindex1 As Integer = CapStonePathbot.Count - 1
                                CapStonePathbot(upperlastindex1) = New GraphDrawing2.DataPoint With {.X = SubPT(Start_Point_L).X, .Y = CapStonePathbot(CapStonePathbot.Count - 1).Y}
                                If Layer.ExtendFull = False Then
                                    ' This cut runs when the toe-berm line has any points. Since
                                    ' that line is either empty or has three points, this behaves
                                    ' the same as the Count > 1 test above.
                                    If SoilSRoubbleMound.Count > 0 Then CapStonePathbot = GeometryHelpers.AdjustPointPathForCutLine(CapStonePathbot, SoilSRoubbleMound, True)
                                Else
                                    CapStonePathbot = GeometryHelpers.AdjustPathWithIntersections(CapStonePathbot, UpperWaterZone, True)
                                    CapStonePathbot = GeometryHelpers.AdjustPathPointsToBaseline(CapStonePathbot, UpperWaterZone)
                                End If
                                NewSoil4.Name = TextDecoder.Decode("", 59787) & PileZoneNum

                                ' A de-duplicated copy is used so that CapStonePathtop itself is
                                ' left as built.
                                Dim CapStonePathtop1 As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(CapStonePathtop)
                                GeometryHelpers.RemoveDuplicateConsecutiveDPoints(CapStonePathtop1)
                                'the defined Armor layer
                                Dim BreakWaterBarmorpath1 As List(Of GraphDrawing2.DataPoint) = BreakwaterZoneJoinTopBottomLines(CapStonePathtop1, CapStonePathbot)
                                If Layer.ExtendFull = False Then
                                    Dim LastIndex As Integer = BreakWaterBarmorpath1.Count - 1
                                    'PUT A VERTICAL POINT FOR THE ONLY Vertical LINE POSSIBLE
                                    If Math.Round(BreakWaterBarmorpath1(LastIndex).Y, BinaryResources.GetInt(15)) = Math.Round(ToeBermElev, BinaryResources.GetInt(15)) Then
                                        If Math.Round(BreakWaterBarmorpath1(LastIndex).X, BinaryResources.GetInt(15)) > Math.Round(NEWSOIL.X, BinaryResources.GetInt(15)) Then
                                            If Math.Round(CapStonePathtop1(0).Y, BinaryResources.GetInt(15)) > Math.Round(ToeBermElev, BinaryResources.GetInt(15)) Then
                                                BreakWaterBarmorpath1.Add(New GraphDrawing2.DataPoint With {.X = NEWSOIL.X, .Y = NEWSOIL.Y})
                                            End If
                                        End If
                                    End If
                                End If
                                Dim SoilIndex4 As Integer = BreakwaterGenerateArmorTypeIndex(sm, Layer.SOIL_TAG, Layer.ArmorType)
                                NewSoil4.SetFromDpointPath(BreakWaterBarmorpath1, LastPileIndex, soil_index_in_bwsoil, SoilIndex4)
                                ' After the outline is set, the zone is corrected for crossings of
                                ' its offset line using the layer thickness.
                                NewSoil4.FixOffsetLineCrossing(Layer.Thickness)
                                ListSoilsZones.Add(NewSoil4)
                                ' Only the landside boundary is updated, because no waterside path
                                ' was involved.
                                ToeBerm = GraphDrawing2.DpointListCopy(CapStonePathbot)
                            End If
                            Continue For
                        Case 1 ' "Rip Rap"
                            ' PileZoneIndx counts rip rap layers, while the zone name below uses
                            ' PileZoneNum, which rip rap does not advance.
                            PileZoneIndx += 1
                            Dim UpperWaterArmorPath1 As List(Of GraphDrawing2.DataPoint) = GraphDrawing2.DpointListCopy(WaterZone)
                            ' The rip rap lies under the current waterside boundary. A failed
                            ' offset skips the layer without changing WaterZone.
                            Dim LowerWaterArmorPath1 As List(Of GraphDrawing2.DataPoint) = GeometryHelpers.Offset_Path_DPoint(UpperWaterArmorPath1, -1 * Layer.Thickness, True)
                            If LowerWaterArmorPath1 Is Nothing Then Continue For
                            If WaterZonePath.Count > 0 Then
                                If Layer.ExtendFull = False Then UpperWaterArmorPath1 = GeometryHelpers.AdjustPointPathForCutLine(UpperWaterArmorPath1, WaterZonePath, False)
                            End If
                            Dim NewSoil14 As New SoilModel.SoilZone
                            ' The offset's first point is moved onto the End_Point_L vertical so
                            ' the rip rap starts where the waterside slice starts.
                            LowerWaterArmorPath1(0) = New GraphDrawing2.DataPoint With {.X = SubPT(End_Point_L).X, .Y = LowerWaterArmorPath1(0).Y}
                            ' The lower boundary is trimmed to the upper ground line.
                            LowerWaterArmorPath1 = GeometryHelpers.AdjustPointPathForCutLine(LowerWaterArmorPath1, UpperWaterZone, False)
                            ' With a right-hand limit, the lower boundary is cut by a level line
                            ' at LimitELright. The line starts at the X of the original toe berm's
                            ' last point and runs a fixed distance from it.
                            If Layer.LimitElevationOnRight = True Then
                                Dim xnewpath = New List(Of GraphDrawing2.DataPoint)
                                loc_i = ToeBermCopy.Count - 1
                                xnewpath.Add(New GraphDrawing2.DataPoint With {.X = ToeBermCopy(loc_i).X, .Y = Layer.LimitELright})
                                xnewpath.Add(New GraphDrawing2.DataPoint With {.X = ToeBermCopy(loc_i).X + BinaryResources.GetDouble(86), .Y = Layer.LimitELright})

                                LowerWaterArmorPath1 = GeometryHelpers.AdjustPointPathForCutLine(LowerWaterArmorPath1, xnewpath, False)

                            End If
                            If WaterZonePath.Count > 0 Then
                                If Layer.ExtendFull = False Then LowerWaterArmorPath1 = GeometryHelpers.AdjustPointPathForCutLine(LowerWaterArmorPath1, WaterZonePath, False)
                            End If
                            NewSoil14.Name = TextDecoder.Decode("", 58729) & PileZoneNum
                            'the defined Armor layer
                            Dim BSArmorPath As List(Of GraphDrawing2.DataPoint) = BreakwaterZoneJoinTopBottomLines(UpperWaterArmorPath1, LowerWaterArmorPath1)
                            Dim SoilIndex14 As Integer = BreakwaterGenerateArmorTypeIndex(sm, Layer.SOIL_TAG, Layer.ArmorType)
                            NewSoil14.SetFromDpointPath(BSArmorPath, LastPileIndex, soil_index_in_bwsoil, SoilIndex14)
                            ListSoilsZones.Add(NewSoil14)
                            ' Only the waterside boundary advances, so the next rip rap layer sits
                            ' beneath this one.
                            WaterZone = GraphDrawing2.DpointListCopy(LowerWaterArmorPath1)
                            Continue For
                    End Select
                End If
            Next Layer
            ' Without a breakwater, one core zone fills the space between what remains of the
            ' boundaries and the ground or filter line. With a breakwater, the wall stages are
            ' tidied and backfill zones are generated instead.
            If bw.UseBreakWater = False Then
                If WaterZone IsNot Nothing Then
                    If WaterZone.Count > 0 Then
                        ' The first waterside point is dropped when it matches the last landside
                        ' point, to avoid a repeated vertex where the two paths are joined.
                        If GeometryHelpers.PointsMatch(ToeBerm(ToeBerm.Count - 1), WaterZone(0), BinaryResources.GetInt(2)) Then WaterZone.RemoveAt(0)
                    End If
                End If
                ' The innermost landside boundary followed by the innermost waterside boundary
                ' forms the top of the core.
                Dim BreakWaterZone As List(Of GraphDrawing2.DataPoint) = JointDpointPaths(ToeBerm, WaterZone)
                ' This requires at least one zone already in the list. The last zone is renamed in
                ' place and used as the filter. Its leading run of points with non-decreasing X is
                ' found. For example, X values 0, 2, 5, 4 give for_i 2 and xlimit 2.
                If bw.UseFilterLayer = True And bw.FilterLayer.Thickness > BinaryResources.GetDouble(8) Then
                    Dim NewSoil16 As SoilModel.SoilZone = ListSoilsZones(ListSoilsZones.Count - 1)
                    NewSoil16.Name = TextDecoder.Decode("", 63186)
                    Dim for_i As Integer = -1
                    Dim xx As Double = NewSoil16.Points(0).X
                    For i = 1 To NewSoil16.Points.Count - 1
                        If Not (NewSoil16.Points(i).X >= xx) Then
                            Exit For
                        End If
                        for_i = i
                        xx = NewSoil16.Points(i).X
                    Next
                    Dim filterPath As New List(Of GraphDrawing2.DataPoint)
                    Dim j As Integer = 0
                    filterPath.Add(New GraphDrawing2.DataPoint With {.X = NewSoil16.Points(j).X, .Y = NewSoil16.Points(j).Y})
                    Dim xlimit As Double = NewSoil16.Points(for_i - 1).X
                    ' The filter's bottom is its first point plus the ground points strictly
                    ' between that point's X and xlimit, so the core stops at the filter rather
                    ' than reaching the full ground line.
                    For i = 0 To UpperWaterZone.Count - 1
                        If UpperWaterZone(i).X > NewSoil16.Points(j).X And UpperWaterZone(i).X < xlimit Then
                            filterPath.Add(New GraphDrawing2.DataPoint With {.X = UpperWaterZone(i).X, .Y = UpperWaterZone(i).Y})
                        End If
                    Next

                    BreakWaterZone = BreakwaterZoneJoinTopBottomLines(BreakWaterZone, filterPath)
                Else
                    BreakWaterZone = BreakwaterZoneJoinTopBottomLines(BreakWaterZone, UpperWaterZone)
                End If

                ' The core material comes from the breakwater core tag with a fixed armor type
                ' from BinaryResources.
                Dim SoilIndexCore As Integer = BreakwaterGenerateArmorTypeIndex(sm, bw.SOIL_TAG_CORE, BinaryResources.GetInt(16))
                Dim NewSoil2 As New SoilModel.SoilZone
                NewSoil2.Name = TextDecoder.Decode("", 59575)
                NewSoil2.SetFromDpointPath(BreakWaterZone, LastPileIndex, soil_index_in_bwsoil, SoilIndexCore)

                ' The core always gets a custom mesh, with one density constant for UnitSystem 1
                ' and another for any other value.
                NewSoil2.UseCustomFEmesh = True
                NewSoil2.MeshDensity = BinaryResources.GetDouble(239)
                If sm.GeneralInfo.UnitSystem = 1 Then NewSoil2.MeshDensity = BinaryResources.GetDouble(92)
                ListSoilsZones.Add(NewSoil2)

            Else
                'the defined Armor layer
                Dim SoilIndexCore As Integer = BreakwaterGenerateArmorTypeIndex(sm, bw.SOIL_TAG_CORE, BinaryResources.GetInt(16))
                ' crestwidth is the wall's Top minus its L. For example, Top 6 and L 2 give 4.
                ' With an RT wall, the height recorded at MyRT_WallIndex is subtracted instead.
                Dim crestwidth As Double = Me.Walls(0).MyWall.Top - Me.Walls(0).MyWall.L
                If Me.Walls(0).MyWall.UseRT_Wall = True Then
                    crestwidth = Me.Walls(0).MyWall.Top - sm.WallDataItems(Me.Walls(0).MyWall.MyRT_WallIndex).WallHeight
                End If

                ' The stage surfaces are shortened with ReDim Preserve, which changes Me.Walls(0)
                ' for every later user. A left surface above the size threshold loses its last
                ' point when that point repeats the previous X, so a final vertical segment is
                ' removed.
                If Me.Walls(0).Stages(0).LeftSurface.GetUpperBound(0) > BinaryResources.GetInt(3) Then
                    Dim j As Integer = Me.Walls(0).Stages(0).LeftSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(0).LeftSurface(j).X = Me.Walls(0).Stages(0).LeftSurface(j - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(0).LeftSurface(j - 1)
                    End If
                End If
                ' The right surface is checked twice with <=, so up to two trailing points that do
                ' not move right are removed.
                If Me.Walls(0).Stages(0).RightSurface.GetUpperBound(0) > BinaryResources.GetInt(3) Then
                    Dim jk As Integer = Me.Walls(0).Stages(0).RightSurface.GetUpperBound(0)
                    jk = Me.Walls(0).Stages(0).RightSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(0).RightSurface(jk).X <= Me.Walls(0).Stages(0).RightSurface(jk - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(0).RightSurface(jk - 1)
                    End If

                    jk = Me.Walls(0).Stages(0).RightSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(0).RightSurface(jk).X <= Me.Walls(0).Stages(0).RightSurface(jk - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(0).RightSurface(jk - 1)
                    End If
                End If
                ' The last stage is trimmed in the same way, but its first right-surface check
                ' uses equality only. When LastPileIndex is 0, stage 0 goes through both sets of
                ' checks.
                If Me.Walls(0).Stages(LastPileIndex).LeftSurface.GetUpperBound(0) > BinaryResources.GetInt(3) Then
                    Dim j As Integer = Me.Walls(0).Stages(LastPileIndex).LeftSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(LastPileIndex).LeftSurface(j).X = Me.Walls(0).Stages(LastPileIndex).LeftSurface(j - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(LastPileIndex).LeftSurface(j - 1)
                    End If
                End If

                If Me.Walls(0).Stages(LastPileIndex).RightSurface.GetUpperBound(0) > BinaryResources.GetInt(3) Then
                    Dim jk As Integer = Me.Walls(0).Stages(LastPileIndex).RightSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(LastPileIndex).RightSurface(jk).X = Me.Walls(0).Stages(LastPileIndex).RightSurface(jk - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(LastPileIndex).RightSurface(jk - 1)
                    End If
                    jk = Me.Walls(0).Stages(LastPileIndex).RightSurface.GetUpperBound(0)
                    If Me.Walls(0).Stages(LastPileIndex).RightSurface(jk).X <= Me.Walls(0).Stages(LastPileIndex).RightSurface(jk - 1).X Then
                        ReDim Preserve Me.Walls(0).Stages(LastPileIndex).RightSurface(jk - 1)
                    End If
                End If
                'This allows up to round off all the coordinates
                For Each myArmorSoil In ListSoilsZones
                    GeometryHelpers.RoundCoordinatesDpoint(myArmorSoil.Points, BinaryResources.GetInt(2))
                Next
                'If there is a zone behind the structure then the first soil zone is tthe soilbeforewall which in this case becomes the core
                Dim fullListSoilzones As New List(Of SoilModel.SoilZone)
                If SoilBeforeWall IsNot Nothing Then
                    ' SoilBeforeWall is rounded in place, so the caller's object is changed too.
                    GeometryHelpers.RoundCoordinatesDpoint(SoilBeforeWall.Points, BinaryResources.GetInt(2))
                    fullListSoilzones.Add(SoilBeforeWall)
                End If
                ' The generated zones come after the optional soil zone. This combined list is
                ' only passed to the backfill step and is not returned.
                fullListSoilzones.AddRange(ListSoilsZones)
                'we round the coordinates of X and Y. this does not apply to beinitationds
                Me.Walls(0).Stages(0).RoundCoordinates(BinaryResources.GetInt(2))
                Me.Walls(0).Stages(LastPileIndex).RoundCoordinates(BinaryResources.GetInt(2))
                ' The first and last stage, the indexes, the core material, all existing zones,
                ' the RT wall flag, a decoded name, crestwidth and a constant are passed on. Any
                ' zones returned are appended after the armor zones.
                Dim Mybackfilllist As List(Of SoilModel.SoilZone) = CreateBackfillZones(Me.Walls(0).Stages(0), Me.Walls(0).Stages(LastPileIndex), LastPileIndex,
                            soil_index_in_bwsoil, SoilIndexCore, fullListSoilzones, bw.UseRTwall, ProjectInfo, TextDecoder.Decode("", 59198), crestwidth, BinaryResources.GetDouble(16))
                If Mybackfilllist IsNot Nothing Then ListSoilsZones.AddRange(Mybackfilllist)
            End If
            ' In the no-breakwater branch, the core zone is the last entry. In the breakwater
            ' branch, the backfill zones, if any, come last.
            Return ListSoilsZones
        End Function
    End Class


End Module
