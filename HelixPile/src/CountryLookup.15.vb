Partial Friend Module CountryLookup

    Partial Public Class ProjectModel

#Region "Sub procedures for visibility windows of various elements"
        ''' <param name="a">The stage to be considered based Stageindex (current stage)</param>
        ''' <param name="b">The view limits of the current view</param>
        Public Function SubwayLineNetworkIsVisible(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As AlignmentModule.Alignment) As Boolean
            If c.Stations.Count = 0 And c.Points.Count = 0 Then Return False
            ' Pairs are tested for i up to Count - 2, so a line of only two points gives one pair
            ' here.
            If (c.Points.Count > 1) Then 'first focus on the line designer if there is and then 
                For i As Integer = 0 To c.Points.Count - 2 Step 1
                    If (IsWithinDrawing(b, c.Points(i).Point, c.Points(i + 1).Point) = True) Then Return True
                Next
            End If
            If c.Stations.Count > 0 Then
                For Each _SubwayStation As AlignmentModule.Station In c.Stations
                    If _SubwayStation.Points.Count > 1 Then
                        ' The same pair range applies to each station's points.
                        For i As Integer = 0 To _SubwayStation.Points.Count - 2 Step 1
                            If (IsWithinDrawing(b, _SubwayStation.Points(i).Point, _SubwayStation.Points(i + 1).Point) = True) Then Return True
                        Next
                    End If
                Next
            End If
            Return False
        End Function

#End Region

        ''' <summary>
        ''' This provides the items related to the Utility Networks which are within the ViewLimits 
        ''' </summary>
        ''' <param name="a">Strage index</param>
        ''' <param name="b">View imits</param>
        ''' <param name="c">The list of Utility Networks</param>
        Public Function GenerateUtilityNetworksVisibleItems(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As List(Of ItemLineModel.ConstructionItem)) As List(Of Group)
            Dim _UtilityNetworkItemsVisible As Group
            Dim _list As New List(Of Group)
            ' A missing or empty list gives an empty list here, not Nothing.
            If c Is Nothing Then Return _list
            If c.Count = 0 Then Return _list
            For i As Integer = 0 To c.Count - 1 Step 1
                _UtilityNetworkItemsVisible = Me.GenerateUtilityNetworkVisibleItems(a, b, c(i), i) 'an item network may a few items related to that network, such as cross sections, relocate blocks, lines, etc
                If _UtilityNetworkItemsVisible IsNot Nothing Then _list.Add(_UtilityNetworkItemsVisible)
            Next
            Return _list
        End Function

        ''' <summary>
        ''' This provides the items related to the Utility Networks which are within the ViewLimits 
        ''' </summary>
        ''' <param name="a">Strage index</param>
        ''' <param name="b">View imits</param>
        ''' <param name="c">The particular Utility Network</param>
        ''' <param name="d">The index of the Utility Network in the list</param>
        Public Function GenerateUtilityNetworkVisibleItems(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As ItemLineModel.ConstructionItem, ByRef d As Integer) As Group
            If c.Items Is Nothing Then Return Nothing
            If c.Items.Count = 0 Then Return Nothing
            Dim _return As New Group
            For i As Integer = 0 To c.Items.Count - 1 Step 1
                Dim _t As Entry = Me.GenerateItemSegmentDetectItems(a, b, i, c.Items(i))
                If _t IsNot Nothing Then _return.Items.Add(_t)
            Next
            ' A network with no visible items gives Nothing, so the caller adds only networks that
            ' have something to draw. GroupId is the network's index in the list passed in.
            If _return.Items.Count > 0 Then
                _return.GroupId = d
                Return _return
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' This funcion provides the visible detect items for a single item of the network
        ''' </summary>
        ''' <param name="a">This is the stage index</param>
        ''' <param name="b">View imits</param>
        ''' <param name="c">This is the index of the network to which the Item belongs </param>
        ''' <param name="d">This is the particular Item</param>
        Public Function GenerateItemSegmentDetectItems(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As Integer, ByRef d As ItemLineModel.ItemLineSegment) As Entry
            Dim _return As New Entry
            Dim i As Integer
            Dim _is_within_ As Boolean
            ' Pairs (i, i+1) are tested for i up to Count - 2. Five items give the pairs (0,1),
            ' (1,2), (2,3) and (3,4), and fewer than two items give none.
            For i = 0 To d.Items.Count - 2 Step 1
                ' Both ends of a pair must be active at the stage; otherwise the pair is left out
                ' even if it lies in the window.
                If (d.Items(i).IsActive(a) And d.Items(i + 1).IsActive(a)) Then
                    If IsWithinDrawing(b, d.Items(i).N1, d.Items(i + 1).N1) Then 'must generate boundary strings to detct intersections and include the intersection point if is within the limits
                        ' Neighbouring pairs share an index, so the Contains checks keep each item
                        ' index once. Pairs (2,3) and (3,4) give 2, 3, 4.
                        If Not _return.Items.Contains(i) Then _return.Items.Add(i)
                        If Not _return.Items.Contains((i + 1)) Then _return.Items.Add((i + 1))
                    Else
                        ' Any exception while reading the blocks or perimeter of either item
                        ' leaves this pair out, and the scan moves on to the next pair.
                        Try
                            ' Items without blocks, without a detect-line perimeter, or with an
                            ' empty perimeter are skipped by these empty branches.
                            If d.Items(i).TunnelSections Is Nothing Then
                            ElseIf d.Items(i).TunnelSections(0).Outline.Plan Is Nothing Then

                            ElseIf d.Items(i).TunnelSections(0).Outline.Plan.Points.Count = 0 Then

                            Else 'now check if the left most most detect line is within the window
                                _is_within_ = False
                                Dim _PG As New List(Of SlabReinforcement.SlabPoint)
                                ' The left-most points of this item's and the next item's
                                ' detect-line perimeter form one long edge of the band the pair
                                ' covers. If that edge crosses the window, the pair is kept.
                                _PG.Add(d.Items(i).TunnelSections(0).Outline.Plan.Points(d.Items(i).TunnelSections(0).Outline.Plan.MinXIndex))
                                _PG.Add(d.Items((i + 1)).TunnelSections(0).Outline.Plan.Points(d.Items((i + 1)).TunnelSections(0).Outline.Plan.MinXIndex))
                                If IsWithinDrawing(b, _PG(0), _PG(1)) Then _is_within_ = True
                                If Not _is_within_ Then
                                    ' Points are added as right of i+1 and then right of i. _PG
                                    ' therefore runs left i, left i+1, right i+1, right i, which
                                    ' forms a quadrilateral whose sides do not cross.
                                    _PG.Add(d.Items((i + 1)).TunnelSections(0).Outline.Plan.Points(d.Items((i + 1)).TunnelSections(0).Outline.Plan.EndIndex))
                                    _PG.Add(d.Items(i).TunnelSections(0).Outline.Plan.Points(d.Items(i).TunnelSections(0).Outline.Plan.EndIndex))
                                    If IsWithinDrawing(b, _PG(3), _PG(2)) Then _is_within_ = True
                                    If Not _is_within_ Then
                                        ' When neither long edge touches the window, the band may
                                        ' still cover the whole window. Testing whether the window
                                        ' centre lies inside the quadrilateral catches that case.
                                        ' For a window of 0..100 by 0..50 the centre is (50, 25).
                                        Dim _cx As Double = 0.5 * (b.Xmax + b.Xmin)
                                        Dim _cy As Double = 0.5 * (b.Ymax + b.Ymin)
                                        If GeometryHelpers.PointInPolygon(_PG, _cx, _cy) Then _is_within_ = True
                                    End If
                                End If
                                If _is_within_ Then
                                    If Not _return.Items.Contains(i) Then _return.Items.Add(i)
                                    If Not _return.Items.Contains((i + 1)) Then _return.Items.Add((i + 1))
                                End If
                            End If
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            Next
            If _return.Items.Count > 0 Then
                ' EntryId receives the index passed in by GenerateUtilityNetworkVisibleItems,
                ' which is the item's position in its network's Items list.
                _return.EntryId = c
                Return _return
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' This funtion provides the list of all the Wall Perimeters and their IDs which are within the Drawing Limits 
        ''' </summary>
        ''' <param name="a">The Stage Index value</param>
        ''' <param name="b">The current View limits of the moidelview</param>
        ''' <returns>A list of integers containing the IDs of the wall Perimeters</returns>
        Public Function GenerateListOfWallPerimetersViewLimits(ByVal a As Integer, ByRef b As GraphDrawing2.GraphSettings) As List(Of Integer)
            Dim _return As New List(Of Integer)
            For j As Integer = 0 To Me.WallPerimeters.Count - 1
                If Me.WallPerimeter3DIsVisible(a, b, Me.WallPerimeters(j)) Then _return.Add(j)
            Next
            Return _return
        End Function

        ''' <summary>
        ''' This function checks if a given vewLimits intersects the a given polygon which is described by a list of integers 
        ''' </summary>
        ''' <param name="a">The Stage Index value</param>
        ''' <param name="b">The current viewLimits</param>
        ''' <param name="c">A given Wall Perimeter</param>
        ''' <returns>TRUE if the item intersects the viewLimits and false of not</returns>
        Public Function WallPerimeter3DIsVisible(ByVal a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As WallModel.WallPerimeter) As Boolean
            For Each item As WallModel.WallSegment In c.SEGS
                Dim _R1 As NodeTools.Node = item.GetStartVertexDX(Me.Nodes, Me.Connectors)
                Dim _R2 As NodeTools.Node = item.GetEndVertexDX(Me.Nodes, Me.Connectors)
                ' An exception from testing one segment is swallowed so the remaining segments are
                ' still checked; the perimeter is visible as soon as one segment is.
                Try
                    If Me.IsWithinDrawing(b, _R1, _R2) = True Then Return True
                Catch ex As System.Exception
                End Try
            Next
            Return False
        End Function

        ''' <summary>
        ''' This provides the Anchor items which are visible within the limits of the view 
        ''' </summary>
        Public Function GenerateListOfAnchors3DwithinViewLimits(ByVal a As Integer, ByRef b As GraphDrawing2.GraphSettings) As List(Of Integer)
            ' The elevation is the lowest level returned by Return_3D_LowestLevel for the current
            ' level index; the overload below does the filtering.
            Dim _ELEV As Double = Return_3D_LowestLevel(a, Me.Walers, Me.CurrentLevelIndex, Me)
            Return Me.GenerateListOfAnchors3DwithinViewLimits(a, b, _ELEV)
        End Function

        ' Start connection kind of an anchor set in the ground rather than on a waler or node: the kind
        ' the tunnel's rock bolts take (ItemLineModel sets 4). No file names it: guess.
        Private Const geoAnchorage As Integer = 4

        ''' <summary>
        ''' This provides the Anchor items which are visible within the limits of the view 
        ''' </summary>
        ''' <param name="a">Stageindex</param>
        ''' <param name="b">The viewlimits</param>
        ''' <param name="c">The elevation within</param>
        Public Function GenerateListOfAnchors3DwithinViewLimits(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As Double) As List(Of Integer)
            Dim _Tolerance As Double = Me.BaseElevation
            Dim _return As New List(Of Integer)
            Dim _COTAS As New List(Of Integer)
            _COTAS.Add(geoAnchorage)
            For i As Integer = 0 To Me.Anchors.Count - 1
                Dim _supportElement As AnchorModule2.Anchor = Me.Anchors(i)
                ' Anchors whose start connection kind is geoAnchorage pass regardless of
                ' elevation. BaseElevation is passed as the tolerance of the elevation check.
                If _supportElement.IsWithinElevation(c, _Tolerance) = True Or (_COTAS.Contains(_supportElement.StartConnectionKind)) Then 'issues with pile caps; however have added the condition of the connection kind because is an anchor
                    ' The stage index is clamped to the last entry of IsActive, so stages past the
                    ' array reuse the last stage's state. With IsActive(0 To 4) and stage 7,
                    ' IsActive(4) is read.
                    Dim _I As Integer = Math.Min(_supportElement.IsActive.GetUpperBound(0), a)
                    If _supportElement.IsActive(_I) = True Then
                        Dim _n As Integer
                        ' An upper bound of at least 1 means two or more stored draw nodes; the
                        ' first and last are then used as the anchor's plan ends.
                        If _supportElement.DrawNodes.GetUpperBound(0) >= 1 Then
                            If _supportElement.DrawNodes(0) IsNot Nothing Then
                                _n = _supportElement.DrawNodes.GetUpperBound(0)
                                If IsWithinDrawing(b, _supportElement.DrawNodes(0), _supportElement.DrawNodes(_n)) Then _return.Add(i)
                            Else
                                ' When the first stored draw node is missing, the ends are
                                ' recomputed from the design sections, nodes, walers and wall
                                ' perimeters instead.
                                Dim _detectedNodes As List(Of NodeTools.Node) = _supportElement.GetStartEndNodes(Me.DesignSections, Me.Nodes, 0, Me.Walers, Me.WallPerimeters, False, Me)
                                If _detectedNodes IsNot Nothing Then
                                    If _detectedNodes.Count > 1 Then
                                        _n = _detectedNodes.Count - 1
                                        If IsWithinDrawing(b, _detectedNodes(0), _detectedNodes(_n)) Then _return.Add(i)
                                    End If
                                End If
                            End If
                        Else
                            Dim _detectedNodes As List(Of NodeTools.Node) = _supportElement.GetStartEndNodes(Me.DesignSections, Me.Nodes, 0, Me.Walers, Me.WallPerimeters, False, Me)
                            If _detectedNodes IsNot Nothing Then
                                If _detectedNodes.Count > 1 Then
                                    _n = _detectedNodes.Count - 1
                                    If IsWithinDrawing(b, _detectedNodes(0), _detectedNodes(_n)) Then _return.Add(i)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Return _return
        End Function

        ''' <summary>
        ''' This provides the Struts items which are visible within the limits of the view 
        ''' </summary>
        Public Function GenerateListOfStruts3DwithinViewLimits(ByVal a As Integer, ByRef b As GraphDrawing2.GraphSettings) As List(Of Integer)
            ' The elevation is obtained the same way as for anchors before the elevation overload
            ' is called.
            Dim _ELEV As Double = Return_3D_LowestLevel(a, Me.Walers, Me.CurrentLevelIndex, Me)
            Return Me.GenerateListOfStruts3DwithinViewLimits(a, b, _ELEV)
        End Function

        ''' <summary>
        ''' This provides the Struts items which are visible within the limits of the view 
        ''' </summary>
        ''' <param name="a">Stage Index</param>
        ''' <param name="b">The viewlimits</param>
        ''' <param name="c">The elevation within</param>
        Public Function GenerateListOfStruts3DwithinViewLimits(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As Double) As List(Of Integer)
            Dim _Tolerance As Double = Me.BaseElevation
            Dim _return As New List(Of Integer)
            Dim CStruts As Double ' the end directions SetStartAndEndNodes hands back
            For i As Integer = 0 To Me.Struts.Count - 1
                Dim _STRUT As StrutHelpers.Strut = Me.Struts(i)
                If _STRUT.IsWithinElevation(Me.Walers, c, _Tolerance, Me.Struts) Then
                    ' A stage beyond the IsActive array reads its last entry, as for anchors.
                    Dim _I As Integer = Math.Min(_STRUT.IsActive.GetUpperBound(0), a)
                    If _STRUT.IsActive(_I) = True Then
                        Dim _PStart As New NodeTools.Node(False)
                        Dim _PEnd As New NodeTools.Node(False)
                        ' Stored plan nodes are used only when there are at least three, and then
                        ' only the first two are taken as the strut ends. Otherwise the ends are
                        ' computed into _PStart and _PEnd.
                        If _STRUT.PlanNodes.Count >= 3 Then
                            _PStart = _STRUT.PlanNodes(0).Clone(True)
                            _PEnd = _STRUT.PlanNodes(1).Clone(True)
                        Else
                            _STRUT.SetStartAndEndNodes(_PStart, _PEnd, Me.Nodes, CStruts, CStruts, Me.WallPerimeters, Me.Walers, False, Me, False, False)
                        End If
                        If IsWithinDrawing(b, _PStart, _PEnd) Then _return.Add(i)
                    End If
                End If
            Next
            Return _return
        End Function

        ''' <summary>
        ''' This function returns the visibility of the waler segment or the visibility of the whole waler segment
        ''' </summary>
        Public Function GenerateListOfWaleSegments3DwithinViewLimits(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As Double) As List(Of Integer)
            Dim _Tolerance As Double = Me.BaseElevation
            Dim _return As New List(Of Integer)
            For i As Integer = 0 To Me.Walers.Count - 1
                Dim _SEG As WalerAnalysis.Waler = Me.Walers(i)
                ' BaseElevation is the tolerance here too; a waler is considered only when its
                ' Elevation lies within it of the given elevation.
                If GeometryHelpers.VAL_IsWithinTolerance(_SEG.Elevation, c, _Tolerance) Then ' the waler segment intersects the current elevation
                    Dim _I As Integer = Math.Min(_SEG.IsActive.GetUpperBound(0), a)
                    If _SEG.IsActive(_I) = True Then
                        Dim _DETECTED_NODES As List(Of NodeTools.Node) = _SEG.GetStartEndNodes(Me.Nodes, Me.Connectors, Me.WallPerimeters, Me.Walers, True)
                        If _DETECTED_NODES IsNot Nothing Then
                            If _DETECTED_NODES.Count > 1 Then
                                ' Only the first two detected nodes are tested, even when more are
                                ' returned.
                                If IsWithinDrawing(b, _DETECTED_NODES(0), _DETECTED_NODES(1)) Then _return.Add(i)
                            End If
                        End If
                    End If
                End If
            Next
            Return _return
        End Function

        ''' <summary>
        ''' This function detects the stations which are withing the current view limits
        ''' </summary>
        ''' <param name="vl">The view limits to be checked</param>
        ''' <param name="ss">The subway Station</param>
        Public Function GenerateListOfVisibleCandidateStations(ByRef vl As GraphDrawing2.GraphSettings, ByRef ss As StationPlanning.StationSettings) As List(Of Integer)
            ' Nothing is returned only when both lists are empty; otherwise a list is returned,
            ' which may be empty. Only StationOptions are scanned.
            If ss.StationOptions.Count = 0 And ss.StartStations.Count = 0 Then Return Nothing
            Dim _return As New List(Of Integer)

            If ss.StationOptions.Count > 0 Then
                For i As Integer = 0 To ss.StationOptions.Count - 1
                    If ss.StationOptions(i).Nodes.Count > 0 Then
                        Dim _MidPoint As SlabReinforcement.SlabPoint = GeometryHelpers.FindMidPoint(ss.StationOptions(i).Nodes(0), ss.StationOptions(i).Obstacles(0))
                        ' The option is tested with the segment from the first centre-line point
                        ' to the first draw-limit point, so ArchPointsDrawLimit must then hold at
                        ' least one point.
                        If Me.IsWithinDrawing(vl, ss.StationOptions(i).Nodes(0), ss.StationOptions(i).Obstacles(0)) Then _return.Add(i)
                    End If
                Next
            End If
            Return _return
        End Function

        Public Function GenerateSupportElementGroupsVisible(ByRef ViewLIMITS As GraphDrawing2.GraphSettings, ByRef List As List(Of SupportGroupUtils.SupportGroup), ByRef StageIndex As Integer) As List(Of Integer)
            Dim _return As List(Of Integer)
            ' Returns Nothing rather than an empty list when the input is missing or empty or when
            ' no group is in view, so callers must check for Nothing.
            If List Is Nothing Then Return Nothing
            If List.Count = 0 Then Return Nothing
            For i As Integer = 0 To List.Count - 1
                If List(i).IsWithinViewLimits(ViewLIMITS) Then
                    If _return Is Nothing Then _return = New List(Of Integer)
                    _return.Add(i)
                End If
            Next
            Return _return
        End Function

        ''' <summary>
        ''' This provides a boolean 
        ''' </summary>
        ''' <param name="a">View Limits</param>
        ''' <param name="b">Input irst point</param>
        ''' <param name="c">Input second point </param>
        Public Function IsWithinDrawing(ByRef A As GraphDrawing2.GraphSettings, ByRef B As NodeTools.Node, ByRef C As NodeTools.Node) As Boolean
            ' A segment is visible when either end lies in the window or it crosses one of the
            ' window's four edges. For a window of 0..10 on both axes, the segment (-5, 5) to (15,
            ' 5) has no end inside but crosses the left edge, so it is visible.
            Dim _intx, _inty As Double
            If Me.PointIsWithin(A, B) = True Then Return True
            If Me.PointIsWithin(A, C) = True Then Return True
            ' When both ends lie beyond the same side, the segment cannot reach the window, so the
            ' four intersection tests are skipped.
            If B.X < A.Xmin And C.X < A.Xmin Then Return False
            If B.X > A.Xmax And C.X > A.Xmax Then Return False
            If B.Y < A.Ymin And C.Y < A.Ymin Then Return False
            If B.Y > A.Ymax And C.Y > A.Ymax Then Return False
            ' Edges are tested top, left, bottom, right. Only the yes or no result is used; the
            ' intersection point written to _intx and _inty is not read.
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymax, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymin, A.Xmin, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymin, A.Xmax, A.Ymin, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmax, A.Ymin, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            Return False
        End Function

        Public Function IsWithinDrawing(ByRef A As GraphDrawing2.GraphSettings, ByRef B As SlabReinforcement.SlabPoint, ByRef C As SlabReinforcement.SlabPoint) As Boolean
            Dim _intx, _inty As Double
            If Me.PointIsWithin(A, B) = True Then Return True
            If Me.PointIsWithin(A, C) = True Then Return True
            If B.X < A.Xmin And C.X < A.Xmin Then Return False
            If B.X > A.Xmax And C.X > A.Xmax Then Return False
            If B.Y < A.Ymin And C.Y < A.Ymin Then Return False
            If B.Y > A.Ymax And C.Y > A.Ymax Then Return False
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymax, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymin, A.Xmin, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmin, A.Ymin, A.Xmax, A.Ymin, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.X, B.Y, C.X, C.Y, A.Xmax, A.Ymin, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            Return False
        End Function

        Public Function IsWithinDrawing(ByRef A As GraphDrawing2.GraphSettings, ByRef B As HelixPile.sNodeCl, ByRef C As HelixPile.sNodeCl) As Boolean
            Dim _intx, _inty As Double
            If Me.PointIsWithin(A, B) = True Then Return True
            If Me.PointIsWithin(A, C) = True Then Return True
            If B.x < A.Xmin And C.x < A.Xmin Then Return False
            If B.x > A.Xmax And C.x > A.Xmax Then Return False
            If B.y < A.Ymin And C.y < A.Ymin Then Return False
            If B.y > A.Ymax And C.y > A.Ymax Then Return False
            If GeometryHelpers.LineSegmentsIntesect(B.x, B.y, C.x, C.y, A.Xmin, A.Ymax, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.x, B.y, C.x, C.y, A.Xmin, A.Ymin, A.Xmin, A.Ymax, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.x, B.y, C.x, C.y, A.Xmin, A.Ymin, A.Xmax, A.Ymin, _intx, _inty) Then Return True
            If GeometryHelpers.LineSegmentsIntesect(B.x, B.y, C.x, C.y, A.Xmax, A.Ymin, A.Xmax, A.Ymax, _intx, _inty) Then Return True
            Return False
        End Function

        ''' <param name="a">The current view limits of the visible window </param>
        Public Function PointIsWithin(ByRef A As GraphDrawing2.GraphSettings, ByRef B As NodeTools.Node) As Boolean
            ' Bounds are inclusive, so a point lying exactly on a window edge counts as within.
            If B.X > A.Xmax Then Return False
            If B.X < A.Xmin Then Return False
            If B.Y > A.Ymax Then Return False
            If B.Y < A.Ymin Then Return False
            Return True
        End Function

        Public Function PointIsWithin(ByRef A As GraphDrawing2.GraphSettings, ByRef B As SlabReinforcement.SlabPoint) As Boolean
            ' Only this overload accepts a missing point, and it treats it as outside. The Node
            ' and sNodeCl overloads read X and Y directly.
            If B Is Nothing Then Return False
            If B.X > A.Xmax Then Return False
            If B.X < A.Xmin Then Return False
            If B.Y > A.Ymax Then Return False
            If B.Y < A.Ymin Then Return False
            Return True
        End Function

        Public Function PointIsWithin(ByRef A As GraphDrawing2.GraphSettings, ByRef B As HelixPile.sNodeCl) As Boolean
            If B.x > A.Xmax Then Return False
            If B.x < A.Xmin Then Return False
            If B.y > A.Ymax Then Return False
            If B.y < A.Ymin Then Return False
            Return True
        End Function

        ''' <summary>
        ''' This provides the Steel Connection items which are visible within the limits of the view 
        ''' </summary>
        Public Function GenerateListOfSteelConnection3DwithinViewLimits(ByRef a As Integer, ByRef b As GraphDrawing2.GraphSettings, ByRef c As Double) As List(Of Integer)
            Dim _Tolerance As Double = Me.BaseElevation
            Dim _return As New List(Of Integer)
            For i As Integer = 0 To Me.Ledgers.Count - 1
                Dim _Steelconnection As ConnectionLayout.SteelConnection = Me.Ledgers(i)
                If GeometryHelpers.VAL_IsWithinTolerance(_Steelconnection.SectionModulus, c, _Tolerance) = True Then
                    ' The connection is considered only when its waler is among the walers listed
                    ' in StructureIndices and that waler is active at the stage.
                    Dim _waler As WalerAnalysis.Waler = Me.WalerTagVisibleFromVisibleList(_Steelconnection.WALER_TAG)
                    If _waler IsNot Nothing Then
                        If _waler.IsActiveGeneral(a) Then
                            ' A connection of strut tag type 0 whose strut tag matches no strut is
                            ' skipped by this empty branch.
                            If (_Steelconnection.STRUT_TAG_TYPE = 0 AndAlso StrutHelpers.Strut.ReturnFromTag(Me.Struts, _Steelconnection.STRUT_TAG) Is Nothing) Then
                            Else
                                ' Visibility is judged from a single point: the first stiffener's
                                ' N1, or failing that, the first point of the first weld path. The
                                ' weld test also runs when stiffeners exist but their first point
                                ' lies outside the window.
                                If _Steelconnection.Stiffeners IsNot Nothing AndAlso _Steelconnection.Stiffeners.Count > 0 AndAlso Me.PointIsWithin(b, _Steelconnection.Stiffeners(0).N1) Then
                                    _return.Add(i)
                                ElseIf _Steelconnection.StrutWelds IsNot Nothing AndAlso _Steelconnection.StrutWelds.Count > 0 Then
                                    If _Steelconnection.StrutWelds(0).Path IsNot Nothing AndAlso _Steelconnection.StrutWelds(0).Path.Count > 0 Then
                                        If Me.PointIsWithin(b, _Steelconnection.StrutWelds(0).Path(0)) Then _return.Add(i)
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            Next
            Return _return
        End Function

        Public Function WalerTagVisibleFromVisibleList(ByRef a As String) As WalerAnalysis.Waler
            ' StructureIndices holds positions in Walers. The first waler with a matching tag is
            ' returned, and Nothing when the list is missing, empty or has no match.
            If Me.StructureIndices Is Nothing Then Return Nothing
            If Me.StructureIndices.Count = 0 Then Return Nothing
            For Each ii As Integer In Me.StructureIndices
                If Me.Walers(ii).Tag = a Then Return Me.Walers(ii)
            Next
            Return Nothing
        End Function

    End Class

End Module
