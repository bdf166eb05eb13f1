Partial Module SlopeStability2
    ''' <summary>
    ''' Deletes interior points of the X/Y arrays that fall strictly inside the horizontal span of
    ''' any wall lying wholly within the arrays' X range, then resizes ZUniverse to the new length;
    ''' the first and last points are never removed.
    ''' </summary>
    Public Function RemoveWall_PointsWithinWalls(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                                 ByRef ZUniverse() As Double, ByRef MyMesh As SlopeSearchSettings,
                                                 ByVal XtSoilProfile As Double, ByVal YtSoilProfile As Double,
                                                 ByVal Angle As Double, ByVal ln As Integer, ByRef XSection As SummaryTableBuilder.DesignSection,
                                                 ByVal analysis_2D As Boolean, ByRef Truss As Boolean,
                                                 ByRef AddpointsForCustomSoilLayers As Boolean, ByRef wc_X As Double,
                                                 ByRef wc_Y As Double) As Boolean

        Dim v As Integer
        Dim blx As Double, brx As Double
        Dim WallsInSidePoint() As Boolean, NumberOfWalls As Integer
        Dim n As Integer, Ind As Integer

        ' The first and last X values are used as the left and right extent, both for the wall
        ' test below and as the points the scan never reaches.
        blx = XUniverse(0)
        n = XUniverse.GetUpperBound(0)
        brx = XUniverse(n)
        ' GetNumberOfWalls is used as the highest wall index: both loops run from 0 to it
        ' inclusive, and WallsInSidePoint is sized to match.
        NumberOfWalls = XSection.GetNumberOfWalls()
        '========================================================================================
        ReDim WallsInSidePoint(NumberOfWalls)
        'START REMOVING POINTS WITHIN WALL : Find the Walls within the points
        For Ind = 0 To NumberOfWalls
            ' Walls whose WallType code is 18 are never flagged, so points inside them stay.
            If XSection.Walls(Ind).MyWall.WallType <> 18 Then
                ' In VB "A < B = False" parses as "(A < B) = False", so a wall is flagged when X
                ' >= blx and X + WallWidth <= brx, i.e. the whole wall lies within the array's
                ' range. Example: with blx = 0 and brx = 100, a wall at X = 40 with width 2 is
                ' flagged, while a wall at X = -5 is not.
                If XSection.Walls(Ind).MyWall.X < blx = False And XSection.Walls(Ind).MyWall.X + XSection.Walls(Ind).MyWall.WallWidth > brx = False Then WallsInSidePoint(Ind) = True
            End If
        Next Ind
        'Remove the points inside
        For Ind = 0 To NumberOfWalls
' Re-entry point after each removal: the upper bound is recomputed for the shortened arrays, and
' the scan of the same wall starts again from the top.
RecheckWall:
            n = XUniverse.GetUpperBound(0)
            If WallsInSidePoint(Ind) = True Then
                ' Scanning from n - 1 down to 1 leaves index 0 and index n untouched, so the range
                ' ends used above always survive.
                v = n - 1
                Do While v >= 1

                    ' Strict comparisons keep points lying exactly on a wall face; only points
                    ' between X and X + WallWidth are dropped. Example: for a wall at X = 40 with
                    ' width 2, x = 41 is removed, while x = 40 and x = 42 remain.
                    If XUniverse(v) > XSection.Walls(Ind).MyWall.X = True And XUniverse(v) < XSection.Walls(Ind).MyWall.X + XSection.Walls(Ind).MyWall.WallWidth = True Then
                        ' X and Y are shortened together so they stay paired by index; ZUniverse
                        ' is not touched here and is only resized at the end.
                        GeometryHelpers.Array_RemoveItem(XUniverse, v) : GeometryHelpers.Array_RemoveItem(YUniverse, v)  'Remove the point
                        GoTo RecheckWall
                    End If
                    v = v - 1 'Go to the next point
                Loop
            End If
        Next Ind
        'END REMOVING POINTS WITHIN WALL
        '========================================================================================
        'Redimension
        n = XUniverse.GetUpperBound(0)
        ' ReDim Preserve gives ZUniverse the same upper bound as XUniverse, keeping its leading
        ' values and dropping the tail.
        ReDim Preserve ZUniverse(n)
    End Function

    ''' <summary>
    ''' Inserts into the X/Y arrays the crossings with the left wall's RightSurface and BottomPoints
    ''' for stage StageNo, plus the right wall's BottomPoints when UseRightWall is set, each through
    ''' InsertSurface_PointsPT, and then matches ZUniverse's length to XUniverse.
    ''' </summary>
    Public Function InsertSurface_Points(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                         ByRef ZUniverse() As Double, ByRef MyMesh As SlopeSearchSettings,
                                         ByVal XtSoilProfile As Double, ByVal YtSoilProfile As Double,
                                         ByVal Angle As Double, ByVal ln As Integer, ByRef XSection As SummaryTableBuilder.DesignSection,
                                         ByVal analysis_2D As Boolean, ByRef Truss As Boolean,
                                         ByRef AddpointsForCustomSoilLayers As Boolean, ByRef wc_X As Double,
                                         ByRef wc_Y As Double, ByRef StageNo As Double) As Boolean
        'To insert point on the Surface
        Dim Xmin As Double, Xmax As Double, Tpp As Integer, ReturnValue As Boolean
        Xmin = XUniverse(0)
        Tpp = XUniverse.GetUpperBound(0)
        Xmax = XUniverse(Tpp)
        ' The calls run in sequence, so points inserted by the first polyline are already part of
        ' the arrays the second one is intersected with.
        Call InsertSurface_PointsPT(XUniverse, YUniverse, ZUniverse, MyMesh, XtSoilProfile, YtSoilProfile, Angle, ln, XSection, analysis_2D, Truss, AddpointsForCustomSoilLayers, wc_X, wc_Y,
                                    XSection.Walls(0).Stages(StageNo).RightSurface, False, False) 'We are looking at the surface in the left
        'To insert point on the bottom
        Call InsertSurface_PointsPT(XUniverse, YUniverse, ZUniverse, MyMesh, XtSoilProfile, YtSoilProfile, Angle, ln, XSection, analysis_2D, Truss, AddpointsForCustomSoilLayers, wc_X, wc_Y,
                                    XSection.Walls(0).Stages(StageNo).BottomPoints, False, False) 'We are looking at bottom in the left

        ' Walls(1) is read only in this branch, so a section without a right wall needs only
        ' Walls(0).
        If XSection.UseRightWall = True Then
            'Insert points on the right wall
            Call InsertSurface_PointsPT(XUniverse, YUniverse, ZUniverse, MyMesh, XtSoilProfile, YtSoilProfile, Angle, ln, XSection, analysis_2D, Truss, AddpointsForCustomSoilLayers, wc_X, wc_Y,
                                        XSection.Walls(1).Stages(StageNo).BottomPoints, False, False) 'We are looking at bottom in the right
        End If

        Tpp = XUniverse.GetUpperBound(0)
        'Dimension ZUniverse to overcome error
        ReDim Preserve ZUniverse(Tpp)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Treats SurfacePoints as an open polyline and feeds each consecutive pair of points to
    ''' InsertPointsForLine; returns True when at least one segment added a point.
    ''' </summary>
    Public Function InsertSurface_PointsPT(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                           ByRef ZUniverse() As Double, ByRef MyMesh As SlopeSearchSettings,
                                           ByVal XtSoilProfile As Double, ByVal YtSoilProfile As Double,
                                           ByVal Angle As Double, ByVal ln As Integer, ByRef XSection As SummaryTableBuilder.DesignSection,
                                           ByVal analysis_2D As Boolean, ByRef Truss As Boolean,
                                           ByRef AddpointsForCustomSoilLayers As Boolean, ByRef wc_X As Double,
                                           ByRef wc_Y As Double, ByRef SurfacePoints() As GraphDrawing2.DataPoint,
                                           ByVal IsRightSide As Boolean, ByVal IsInverted As Boolean) As Boolean
        'To insert the crossings of a wall surface (a polyline of points) into the universe, segment by segment
        Dim i As Integer, ReturnValue As Boolean
        ' Nothing or a single point gives no segment, so False is returned and every array,
        ' ZUniverse included, is left as it was.
        If SurfacePoints Is Nothing Then Return False
        If SurfacePoints.GetUpperBound(0) < 1 Then Return False
        ' No closing segment from the last point back to the first is added, unlike in
        ' InsertPointsForSoilZone.
        For i = 0 To SurfacePoints.GetUpperBound(0) - 1
            If InsertPointsForLine(XUniverse, YUniverse, SurfacePoints(i), SurfacePoints(i + 1)) Then ReturnValue = True
        Next i
        ReDim Preserve ZUniverse(XUniverse.GetUpperBound(0))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Runs the insert steps in a fixed order: active soil zones, active stone columns, then custom
    ''' soil lines for a 2D analysis or boring layer elevations otherwise, then the stage's water
    ''' line, and finally tie-rod nodes for each active wall with UseRT_Wall. Returns True if any
    ''' step inserted a point. Several steps reset ZUniverse to zeros, so Z values present before
    ''' the call are not kept.
    ''' </summary>
    Public Function InsertPointsForSoilZonesCustomLinesEtc(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                                           ByRef ZUniverse() As Double, ByRef xsect As SummaryTableBuilder.DesignSection,
                                                           ByRef PhaseNo As Integer, ByVal analysis_2D As Boolean,
                                                           ByRef borings As BoringHelpers.Boring) As Boolean

        Dim ReturnValue As Boolean

        ' Nested single-line Ifs: each step runs only for a non-empty list.
        If xsect.SoilZones.Count > 0 Then If InsertPointsForSoilZones(XUniverse, YUniverse, ZUniverse, xsect.SoilZones, PhaseNo) Then ReturnValue = True
        If xsect.StoneColumns.Count > 0 Then If InsertPointsForStoneColumns(XUniverse, YUniverse, ZUniverse, xsect.StoneColumns, PhaseNo) Then ReturnValue = True


        ' Custom soil lines and boring layers exclude each other, so only one source of layer
        ' boundaries is used per call.
        If analysis_2D Then
            If InsertPointsForCustomSoilLines(XUniverse, YUniverse, ZUniverse, xsect.SurfaceLines, PhaseNo) Then ReturnValue = True
        Else
            If InsertPointsForBoring(XUniverse, YUniverse, ZUniverse, borings, xsect.ProjectInfo) Then ReturnValue = True
        End If

        ' The water line is read from wall 0's stage only, and InsertPointsForSurfaceLineWater
        ' redimensions the same ZUniverse without Preserve.
        If xsect.Walls(0).Stages(PhaseNo).WaterData.UseWaterLine Then
            If InsertPointsForSurfaceLineWater(XUniverse, YUniverse, ZUniverse, xsect.Walls(0).Stages(PhaseNo).WaterData.CustomSurface) Then ReturnValue = True
        End If
        ' Inclusive upper bound, as in RemoveWall_PointsWithinWalls; walls inactive in PhaseNo
        ' contribute no tie-rod points.
        For i = 0 To xsect.GetNumberOfWalls
            If xsect.Walls(i).Stages(PhaseNo).IsActive Then
                If xsect.Walls(i).MyWall.UseRT_Wall Then
                    If InsertPointForRTwal(XUniverse, YUniverse, xsect.Walls(i).TieRods, ZUniverse) Then ReturnValue = True
                End If
            End If
        Next i

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Inserts the boundary crossings of every soil zone active in PhaseNo, then resizes ZUniverse
    ''' to XUniverse's length and sets every entry to zero.
    ''' </summary>
    Public Function InsertPointsForSoilZones(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                             ByRef ZUniverse() As Double, ByRef SoilZones As List(Of SoilModel.SoilZone),
                                             ByRef PhaseNo As Integer) As Boolean

        Dim ReturnValue As Boolean, NumberOfPoints As Integer

        For Each SolZon In SoilZones
            If SolZon.GetActiveState(PhaseNo) Then
                If InsertPointsForSoilZone(XUniverse, YUniverse, SolZon) Then ReturnValue = True
            End If
        Next
        NumberOfPoints = XUniverse.GetUpperBound(0)
        ReDim Preserve ZUniverse(NumberOfPoints)
        ' Every entry is zeroed, not only the new ones, so Z values that existed before the call
        ' are discarded.
        For i = 0 To NumberOfPoints
            ZUniverse(i) = 0
        Next i
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Treats the zone's Points as a closed polygon: each edge is intersected with the X/Y
    ''' polyline, and a closing edge from the last point back to the first is added when those
    ''' points differ.
    ''' </summary>
    Public Function InsertPointsForSoilZone(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                            ByRef SoilZone As SoilModel.SoilZone) As Boolean

        Dim n As Integer, i As Integer, ReturnValue As Boolean

        ' Fewer than two points give no edge.
        If SoilZone.Points.Count <= 1 Then Return False
        n = SoilZone.Points.Count - 1
        For i = 0 To n - 1
            If InsertPointsForLine(XUniverse, YUniverse, SoilZone.Points(i), SoilZone.Points(i + 1)) Then ReturnValue = True
        Next i
        ' Precedence again reads "(P0.X = Pn.X) = False", so the closing edge is added when either
        ' coordinate differs. Example: the triangle (0,0), (10,0), (5,5) gets edges 0-1 and 1-2
        ' plus the closing edge 0-2, while a list ending with a repeat of (0,0) gets no extra
        ' edge.
        If SoilZone.Points(0).X = SoilZone.Points(n).X = False Or SoilZone.Points(0).Y = SoilZone.Points(n).Y = False Then
            If InsertPointsForLine(XUniverse, YUniverse, SoilZone.Points(0), SoilZone.Points(n)) Then ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Works as InsertPointsForSoilZones does, but over each stone column's Zone polygon; ZUniverse
    ''' ends with XUniverse's length and all zeros.
    ''' </summary>
    Public Function InsertPointsForStoneColumns(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                                ByRef ZUniverse() As Double, ByRef StoneColumns As List(Of StoneColumnCalculator.StoneColumn),
                                                ByRef PhaseNo As Integer) As Boolean

        Dim ReturnValue As Boolean, NumberOfPoints As Integer

        For Each SC In StoneColumns
            If SC.Zone.GetActiveState(PhaseNo) Then
                If InsertPointsForSoilZone(XUniverse, YUniverse, SC.Zone) Then ReturnValue = True
            End If
        Next
        NumberOfPoints = XUniverse.GetUpperBound(0)
        ReDim Preserve ZUniverse(NumberOfPoints)
        For i = 0 To NumberOfPoints
            ZUniverse(i) = 0
        Next i
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Intersects segment P1-P2 with the polyline formed by XUniverse/YUniverse and inserts each
    ''' crossing as a new vertex, keeping X and Y paired. Returns True only when at least one point
    ''' was actually inserted. When the caller passes IntersectionIndexes, that list receives the
    ''' indexes reported by the intersection helper, which InsertPointForRTwal relies on.
    ''' </summary>
    Public Function InsertPointsForLine(ByRef XUniverse() As Double, ByRef YUniverse() As Double, ByRef P1 As GraphDrawing2.DataPoint,
                                        ByRef P2 As GraphDrawing2.DataPoint, Optional ByRef IntersectionIndexes As List(Of Integer) = Nothing) As Boolean
        Dim Xleft As Double, UpIndex As Integer
        Dim IntersecPointX As List(Of Double), IntersecPointY As List(Of Double), ReturnValue As Boolean


        ' A zero-length segment cannot give a crossing.
        If (P1.X = P2.X And P1.Y = P2.Y) Then Return False
        ' These early exits take XUniverse(0) and XUniverse(UpIndex) as the left and right ends,
        ' so a segment lying wholly at or beyond either end is skipped without calling the helper.
        If Math.Max(P1.X, P2.X) <= XUniverse(0) Then Return False 'No intersections
        Xleft = Math.Min(P1.X, P2.X)
        UpIndex = XUniverse.GetUpperBound(0)
        ' A single point forms no polyline segment.
        If UpIndex = 0 Then Return False 'Since there is only one point

        If XUniverse(UpIndex) <= Xleft Then Return False
        IntersecPointX = New List(Of Double)
        IntersecPointY = New List(Of Double)


        ' Optional ByRef list: a list supplied by the caller is emptied and refilled; otherwise a
        ' local list is made so the helper always has one to fill.
        If IntersectionIndexes Is Nothing Then
            IntersectionIndexes = New List(Of Integer)
        Else
            IntersectionIndexes.Clear()
        End If
        ' On a True result the helper has filled crossing coordinates and indexes in parallel, and
        ' index k is used as the slot between XUniverse(k - 1) and XUniverse(k). Crossings are
        ' inserted from last to first so each insertion shifts only later elements and the indexes
        ' still to be used stay valid. Only a crossing whose X, rounded to 15 decimals, lies
        ' strictly between its neighbours is inserted, so no duplicate X appears. Example: for X =
        ' 0, 10, 20, a crossing at 15 with index 2 gives 0, 10, 15, 20, while a crossing at
        ' exactly 10 is skipped.
        If GeometryHelpers.Path_Segment_Intersect_ArrayList(XUniverse, YUniverse, P1.X, P1.Y, P2.X, P2.Y, IntersecPointX, IntersecPointY, IntersectionIndexes) = True Then
            'Itroduce the points
            For v = IntersectionIndexes.Count - 1 To 0 Step -1
                'Eliminate points that have slightly same X coordinate
                If Math.Round(IntersecPointX(v), 15) > Math.Round(XUniverse(IntersectionIndexes(v) - 1), 15) And
                    Math.Round(IntersecPointX(v), 15) < Math.Round(XUniverse(IntersectionIndexes(v)), 15) Then
                    ' X and Y receive the new point at the same index, so the pair stays aligned.
                    Call GeometryHelpers.Array_InsertPoint(XUniverse, IntersecPointX(v), IntersectionIndexes(v))
                    Call GeometryHelpers.Array_InsertPoint(YUniverse, IntersecPointY(v), IntersectionIndexes(v))
                    ReturnValue = True
                End If
            Next v
            ' IntersectionIndexes still holds every reported index, including those of crossings
            ' that were skipped.
            Return ReturnValue
        Else
            Return False 'No intersection
        End If
    End Function

    ''' <summary>
    ''' Inserts the crossings of each custom soil line as an open polyline, then redimensions
    ''' ZUniverse without Preserve, so it ends with XUniverse's length and every entry zero.
    ''' </summary>
    Public Function InsertPointsForCustomSoilLines(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                           ByRef ZUniverse() As Double, ByRef CustomSoilLayerLines As List(Of SurfaceLineModule.SurfaceLine),
                                           ByRef PhaseNo As Integer) As Boolean

        Dim ReturnValue As Boolean, NumberOfPoints As Integer


        For Each surface In CustomSoilLayerLines
            If InsertPointsForSurfaceLine(XUniverse, YUniverse, surface) Then ReturnValue = True
        Next surface
        NumberOfPoints = XUniverse.GetUpperBound(0)

        ReDim ZUniverse(NumberOfPoints)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Feeds consecutive point pairs of one surface line to InsertPointsForLine with no closing
    ''' segment; Nothing, missing Points or fewer than two points return False.
    ''' </summary>
    Public Function InsertPointsForSurfaceLine(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                               ByRef SurfaceLine As SurfaceLineModule.SurfaceLine) As Boolean
        Dim i As Integer, ReturnValue As Boolean

        If SurfaceLine Is Nothing Then Return False
        If SurfaceLine.Points Is Nothing Then Return False
        If SurfaceLine.Points.GetUpperBound(0) < 1 Then Return False
        For i = 0 To SurfaceLine.Points.GetUpperBound(0) - 1
            If InsertPointsForLine(XUniverse, YUniverse, SurfaceLine.Points(i), SurfaceLine.Points(i + 1)) Then ReturnValue = True
        Next i
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Inserts the water line's crossings as InsertPointsForSurfaceLine does, then redimensions
    ''' WaterTableZUniverse without Preserve to XUniverse's length, clearing it to zeros even when
    ''' nothing was inserted.
    ''' </summary>
    Public Function InsertPointsForSurfaceLineWater(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                                    ByRef WaterTableZUniverse() As Double,
                                                    ByRef SurfaceWaterLine As SurfaceLineModule.SurfaceLine) As Boolean
        Dim i As Integer, ReturnValue As Boolean
        If SurfaceWaterLine Is Nothing Then Return False
        If SurfaceWaterLine.Points Is Nothing Then Return False
        If SurfaceWaterLine.Points.GetUpperBound(0) < 1 Then Return False
        For i = 0 To SurfaceWaterLine.Points.GetUpperBound(0) - 1
            If InsertPointsForLine(XUniverse, YUniverse, SurfaceWaterLine.Points(i), SurfaceWaterLine.Points(i + 1)) Then ReturnValue = True
        Next i
        i = XUniverse.GetUpperBound(0)
        ReDim WaterTableZUniverse(i)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' For each in-situ layer from index 3 onward, inserts the crossings of a horizontal line at
    ''' the layer's elevation EL, extended past the project's Left/Right range. ZUniverse is not
    ''' changed. Returns True if any line inserted a point.
    ''' </summary>
    Public Function InsertPointsForBoring(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                          ByRef ZUniverse() As Double, ByRef InSituSoil As BoringHelpers.Boring,
                                          ByRef XT As ProjectInfoHelper.ProjectInfo2) As Boolean
        'This subroutine  to ensure that all layers fatty or stiff clay (or any other combination of layers) come underneath
        'This subroutine makes no sense if we are working on custom soil layers
        '=====================================================================================
        Dim HorizontalEnd As Double
        Dim pt1 As GraphDrawing2.DataPoint, pt2 As GraphDrawing2.DataPoint, PointsOrdered As Boolean

        ' Layers at indexes 0 to 2 never get a line, so with three or fewer layers there is
        ' nothing to insert.
        If InSituSoil.Layers.Count <= 3 Then
            Return False
        End If
        ' Example: Left = 0 and Right = 50 give HorizontalEnd = 50, so the line runs from -50·f to
        ' 50 + 50·f, where f is the factor read from BinaryResources; both points then take each
        ' layer's elevation as Y.
        HorizontalEnd = XT.Right - XT.Left
        pt1.X = XT.Left - HorizontalEnd * BinaryResources.GetDouble(88)
        pt2.X = XT.Right + HorizontalEnd * BinaryResources.GetDouble(88)
        For i = 3 To InSituSoil.Layers.Count - 1
            pt1.Y = InSituSoil.Layers(i).EL : pt2.Y = pt1.Y
            If InsertPointsForLine(XUniverse, YUniverse, pt1, pt2) Then
                PointsOrdered = True
            End If

        Next i
        '=====================================================================================
        Return PointsOrdered
    End Function

    ''' <summary>
    ''' For each tie-rod node, inserts the point where a tiny vertical segment through the node
    ''' crosses the X/Y polyline and drops a neighbour that lies too close to it. It then thins
    ''' points between the nodes' minimum and maximum X, and finally resizes ZUniverse and zeroes
    ''' it. Returns True when any node produced an insertion.
    ''' </summary>
    Public Function InsertPointForRTwal(ByRef XUniverse() As Double, ByRef YUniverse() As Double,
                                        ByRef RTwall As WallStressCalculator.WallData, ByRef ZUniverse() As Double) As Boolean
        Dim i3 As Integer
        Dim i As Integer
        Dim RightEnd As Double, LeftEnd As Double
        Dim pt1 As GraphDrawing2.DataPoint, pt2 As GraphDrawing2.DataPoint, INterSecPointIndx As List(Of Integer)
        Dim MaxDistance As Double, UpIn As Integer, m As Double, ReturnValue As Boolean

        UpIn = RTwall.NodeX.GetUpperBound(0)
        ' Spacing thresholds: with a single node (UpIn = 0), MaxDistance stays 30 and m = 30;
        ' otherwise MaxDistance is the average X spacing and m is a third of it. Example: X from 0
        ' to 100 with upper bound 50 gives MaxDistance 2 and m ≈ 0.667.
        MaxDistance = 30 : m = MaxDistance
        LeftEnd = GeometryHelpers.Array_FindMin(RTwall.NodeX) : RightEnd = GeometryHelpers.Array_FindMax(RTwall.NodeX)
        If UpIn > 0 Then
            MaxDistance = (XUniverse(XUniverse.GetUpperBound(0)) - XUniverse(0)) / XUniverse.GetUpperBound(0)
            m = MaxDistance / 3
        End If

        For i = 0 To UpIn
            ' The segment spans 0.0005 above and below the node at the node's X, so a crossing
            ' exists only where the polyline passes within that band, and the inserted point has X
            ' = NodeX.
            pt1 = Nothing : pt1.X = RTwall.NodeX(i) : pt1.Y = RTwall.NodeY(i) + 0.0005
            pt2 = Nothing : pt2.X = RTwall.NodeX(i) : pt2.Y = RTwall.NodeY(i) - 0.0005
            ' A fresh list for each node is filled by InsertPointsForLine with the crossing
            ' indexes, and only the first entry is used.
            INterSecPointIndx = New List(Of Integer)
            If InsertPointsForLine(XUniverse, YUniverse, pt1, pt2, INterSecPointIndx) Then
                If INterSecPointIndx.Count > 0 Then
                    i3 = INterSecPointIndx(0)
                    ' i3 > 1 keeps index 0 from ever being removed as the left neighbour.
                    If i3 > 1 Then
                        ' The left neighbour is tested first; the right neighbour is tested only
                        ' when the left one was kept and i3 < UpIn - 3.
                        If XUniverse(i3) - XUniverse(i3 - 1) < m Then
                            ' After i3 - 1 is removed, the inserted point moves down to index i3 -
                            ' 1.
                            Call GeometryHelpers.Array_RemoveItem(XUniverse, i3 - 1)
                            Call GeometryHelpers.Array_RemoveItem(YUniverse, i3 - 1)
                        ElseIf i3 < UpIn - 3 Then
                            If XUniverse(i3 + 1) - XUniverse(i3) < m Then
                                Call GeometryHelpers.Array_RemoveItem(XUniverse, i3 + 1)
                                Call GeometryHelpers.Array_RemoveItem(YUniverse, i3 + 1)
                            End If
                        End If
                    End If
                End If
                ReturnValue = True
            End If

        Next i
        '==============================================================================================
        'Remove Unwanted points
        UpIn = XUniverse.GetUpperBound(0)
        ' The second pass uses a quarter of MaxDistance, which is 7.5 for a single node.
        m = MaxDistance / 4
        ' Walking backward means a removal shifts only points already visited; index 0 and the
        ' last index are never removed.
        For v = UpIn - 1 To 1 Step -1
            ' Parsed as X(v) <= RightEnd and X(v - 1) >= LeftEnd, so only gaps with both ends
            ' inside the nodes' X range are considered. Example: with LeftEnd = 10, RightEnd = 12
            ' and m = 0.5, a point at 10.5 following one at 10.2 is removed because the gap 0.3 <
            ' 0.5.
            If XUniverse(v) > RightEnd = False And XUniverse(v - 1) < LeftEnd = False Then
                If XUniverse(v) - XUniverse(v - 1) < m Then
                    Call GeometryHelpers.Array_RemoveItem(XUniverse, v)
                    Call GeometryHelpers.Array_RemoveItem(YUniverse, v)
                End If
            End If
        Next v


        ' ZUniverse ends with XUniverse's length and every entry zero, discarding earlier Z
        ' values.
        UpIn = XUniverse.GetUpperBound(0)
        ReDim Preserve ZUniverse(UpIn)
        For i = 0 To UpIn
            ZUniverse(i) = 0
        Next i
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Draws the critical slip curve in red when MyZone.DrawCurve is set. Model coordinates map to
    ''' pixels as x = Xbase + (X - Xmin)·XScale and y = Ybase + (Ymax - Y)·YScale, so Y is flipped
    ''' to grow upward. Example: Ymax = 100, Y = 90, YScale = 5 and Ybase = 20 give pixel row 70.
    ''' </summary>
    Public Sub Draw_SlipSurface(ByRef g As Graphics, ByRef CriticalSlipArc As SlopeSurfaceData, ByRef MyZone As GraphDrawing2.GraphSettings, ByVal Xbase As Double, ByVal Ybase As Double)
        'This Subroutine draw sliding surface
        Dim SPen As Pen, v As Integer, Ng As Integer
        Dim SFont As Font, sBrush As SolidBrush
        Dim Myx As Double, Myy As Double, csx1 As Integer, csy1 As Integer
        Dim csx2 As Integer, csy2 As Integer


        SPen = New Pen(System.Drawing.Color.Red)
        SPen.Width = BinaryResources.GetFloat(2)
        Ng = CriticalSlipArc.Abscissas.GetUpperBound(0)
        SFont = New Font(AppState.CommonFont.FontFamily.Name, BinaryResources.GetFloat(5), FontStyle.Regular)
        sBrush = New SolidBrush(System.Drawing.Color.Black)
        sBrush = New SolidBrush(System.Drawing.Color.Black)

        With MyZone
            Myx = .XScale : Myy = .YScale
            ' Draw a line
            If .DrawCurve Then
                ' Opening vertical stroke at the first abscissa, from Ordinates(0) to
                ' Elevations(0); each Double result is rounded on assignment to Integer.
                csy2 = Ybase + (.Ymax - CriticalSlipArc.Elevations(0)) * Myy
                csx2 = Xbase + (CriticalSlipArc.Abscissas(0) - .Xmin) * Myx
                csy1 = Ybase + (.Ymax - CriticalSlipArc.Ordinates(0)) * Myy
                csx1 = Xbase + (CriticalSlipArc.Abscissas(0) - .Xmin) * Myx
                g.DrawLine(SPen, csx1, csy1, csx2, csy2)
                ' csx1/csy1 carry the previous point, so each pass draws one segment of the
                ' polyline through Ordinates.
                For v = 1 To Ng
                    csy2 = Ybase + (.Ymax - CriticalSlipArc.Ordinates(v)) * Myy
                    csx2 = Xbase + (CriticalSlipArc.Abscissas(v) - .Xmin) * Myx

                    g.DrawLine(SPen, csx1, csy1, csx2, csy2)
                    csx1 = csx2
                    csy1 = csy2
                Next v
                ' Closing vertical stroke at the last abscissa, from the value mapped from
                ' ShearStresses at that index to the last ordinate point.
                csy1 = Ybase + (.Ymax - CriticalSlipArc.ShearStresses(CriticalSlipArc.Abscissas.GetUpperBound(0))) * Myy
                g.DrawLine(SPen, csx1, csy1, csx1, csy2)
            End If
            '===========================================================================
        End With
    End Sub

    ''' <summary>
    ''' Shades the grid of slip points by factor of safety, taken from each selected point's Offset.
    ''' A band width FoSStep and a range g5 to g6 are derived from the selected values, and the band
    ''' count fixes the colour scale. Each grid cell's selected corners are then passed to
    ''' Draw_GridShade once per band.
    ''' </summary>
    Public Sub Draw_SlopePointsFSShades(ByRef g As Graphics, ByRef ZParameter As WallAnalysis.RetainingWall,
                                        ByRef FoSArr(,) As SlipPoint, ByRef gridGraph As GraphDrawing2.GraphSettings, ByVal MyOffset As ProjectInfoHelper.ProjectInfo2,
                                        ByVal Xb As Integer, ByVal Yb As Integer, ByRef FM_MySlopeStab As SummaryTableBuilder.DesignSection)
        ' Draws the slope stability points identifying the FoS

        Dim i As Integer, KO As Integer
        Dim pj As Integer, pi As Integer
        Dim NI As Integer, NJ As Integer
        Dim blx As Double, brx As Double
        Dim Dim1() As Integer, Dim2() As Integer
        Dim NumberOfAttempts As Integer, rb As Integer, TpYMAX As Integer
        Dim g5 As Double, g6 As Double, FoSStep As Double, ColorScale As Double
        Dim F_Min As Double, F_Max As Double
        Dim GridPointsX() As Double, GridPointsY() As Double, GridPointsFoS() As Double
        Dim CColor As System.Drawing.Color

        ' NI and NJ are upper bounds; cells span pi to pi + 1 and pj to pj + 1, so the cell loops
        ' stop one short.
        NI = FoSArr.GetUpperBound(0)
        NJ = FoSArr.GetUpperBound(1)
        FoSStep = 0.6
        ColorScale = BinaryResources.GetDouble(85)
        Dim SoilColumnThickness As Double = ZParameter.L / ZParameter.Nd
        rb = FM_MySlopeStab.Geometry.UnitSystem

        '============================================================================================
        'Miniumum and maxiumum FoS
        g6 = BinaryResources.GetDouble(717)
        ' g5 and g6 start from values read from BinaryResources and are then pushed outward by
        ' every selected point's Offset.
        g5 = BinaryResources.GetDouble(252)
        '============================================================================================
        For pi = 0 To NI
            For pj = 0 To NJ
                If FoSArr(pi, pj).IsSelected = True Then
                    If FoSArr(pi, pj).Offset > g6 Then g6 = FoSArr(pi, pj).Offset
                    If FoSArr(pi, pj).Offset < g5 Then g5 = FoSArr(pi, pj).Offset
                End If
            Next pj
        Next pi
        ' The band width is at most 0.6 and otherwise a 23rd of the range. The ends are snapped to
        ' multiples of it with one extra band on each side, then g5 is capped at 2.5 and g6 raised
        ' to at least 55. Example: Offsets 2 and 25 give a step of 0.6, g5 = 3·0.6 - 0.6 = 1.2 and
        ' g6 = 41·0.6 + 0.6 = 25.2, which is then raised to 55.
        FoSStep = System.Math.Min(0.6, (g6 - g5) / 23)
        g5 = Int(g5 / FoSStep) * FoSStep - FoSStep
        g6 = Int(g6 / FoSStep) * FoSStep + FoSStep
        g5 = System.Math.Min(g5, 2.5) : g6 = System.Math.Max(g6, 55)

        ' Counts the bands from g5 to g6; with g5 = 1.2, g6 = 55 and step 0.6 that is about 90.
        TpYMAX = 0
        For blx = g5 To g6 Step FoSStep
            TpYMAX = TpYMAX + 1 'This parameter helps identify the total number of color values allowed
        Next blx
        ' Keeps the total colour span within 660: if ColorScale times 90 bands exceeds 660,
        ' ColorScale becomes 660 / 91 ≈ 7.25.
        If ColorScale * TpYMAX > 660 Then ColorScale = 660 / (TpYMAX + 1)
        ReDim Dim1(14), Dim2(14)
        F_Min = 4 : F_Max = 2.5
        For pj = 0 To NJ - 1
            For pi = 0 To NI - 1
                If FoSArr(pi, pj).IsSelected = True Then
                    F_Min = System.Math.Min(F_Min, FoSArr(pi, pj).Offset)
                    F_Max = System.Math.Max(F_Max, FoSArr(pi, pj).Offset)
                End If
            Next pi
        Next pj
        If F_Max < F_Min Then
            F_Max = F_Min + 2.5
        ElseIf F_Max = F_Min Then
            F_Max = F_Min + 2.5
        End If
        F_Max = System.Math.Max(F_Max, 55)
        F_Min = System.Math.Min(F_Min, 2.5)
        For pj = 0 To NJ - 1 ' Cells
            For pi = 0 To NI - 1
                NumberOfAttempts = -1
                ' Corner slots: 0 = (pi,pj), 1 = (pi,pj+1), 2 = (pi+1,pj), 3 = (pi+1,pj+1);
                ' NumberOfAttempts is the last filled index and is reset to -1 for each cell.
                Dim1(0) = pi : Dim2(0) = pj
                Dim1(1) = pi : Dim2(1) = pj + 1
                Dim1(3) = pi + 1 : Dim2(3) = pj + 1
                Dim1(2) = pi + 1 : Dim2(2) = pj
                ' Selected corners from slots 0 to 2 are written into the GridPoints arrays from
                ' index 0, overwriting the previous cell's entries.
                For KO = 0 To 2
                    If FoSArr(Dim1(KO), Dim2(KO)).IsSelected = True Then
                        NumberOfAttempts = NumberOfAttempts + 1
                        ReDim Preserve GridPointsX(NumberOfAttempts), GridPointsY(NumberOfAttempts), GridPointsFoS(NumberOfAttempts)

                        GridPointsX(NumberOfAttempts) = FoSArr(Dim1(KO), Dim2(KO)).X
                        GridPointsY(NumberOfAttempts) = FoSArr(Dim1(KO), Dim2(KO)).Y
                        GridPointsFoS(NumberOfAttempts) = FoSArr(Dim1(KO), Dim2(KO)).Offset
                    End If

                Next KO
                If NumberOfAttempts >= 3 Then
                    ' Band i covers g5 + i·step up to one step higher, and its colour argument
                    ' CInt(660 - (1 + i)·ColorScale)/660 falls as i rises. Example: with
                    ' ColorScale 7.25, i = 0 gives 653/660 ≈ 0.989.
                    For i = 0 To TpYMAX
                        blx = g5 + i * FoSStep
                        brx = blx + FoSStep
                        CColor = UnitConversions.interpolatedColor(CInt(660 - (1 + i) * ColorScale) / 660)
                        Call FlowBoundaryHelpers.Draw_GridShade(g, blx, brx, GridPointsX, GridPointsY, GridPointsFoS, Xb, Yb, gridGraph, CColor)
                    Next i
                End If


            Next pi
        Next pj
    End Sub


End Module
