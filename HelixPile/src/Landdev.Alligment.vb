' Rebuilds an alignment's point list from the stations along it, and walks a road network to chain
' road segments into a path, with helpers for projection, angle tolerance and circle-crossing
' tests. Each station gives two midpoints of its four corner points through ReturnPtIN_PTOUT.
' recreateAligment orders those midpoints into one continuous sequence, matches them to alignment
' segments, drops alignment points that sit close to them and merges near neighbours.
' getpointsfromroad seeds a path with the main station's reference point and a target midpoint of
' the minor station, then calls getnextpoint, which greedily picks an unused road whose end meets
' the path's current end and either appends its points or backtracks. These methods share state
' only through ByRef lists of points and road indexes, which getnextpoint reads as exclusion sets
' and also appends to.
Partial Friend Module AlignmentModule
    Partial Public Class AligmentBuilder

        ''' <summary>
        ''' Takes two midpoints per station and orders them so that consecutive pairs join end to
        ''' end. It inserts each midpoint after the alignment segment it lies beside and drops
        ''' alignment points that lie within breaklineminlength of two consecutive midpoints. It
        ''' then discards candidates too close to an already kept point, using a threshold scaled
        ''' from breaklineminlength.
        ''' </summary>
        Public Shared Sub recreateAligment(ByRef aa As CountryLookup.ProjectModel, ByRef _alligment As Alignment, ByRef breaklineminlength As Double)
            Dim pointsbound As New List(Of SlabReinforcement.SlabPoint)
            'creating the paths and checking their orientation and adjusting them by changing their orientation
            Dim LineNodeStorage As New List(Of Integer)
            Dim LineNodeStorageIN As New List(Of Integer)
            Dim poitstoremovePathmain As New List(Of AlignmentPoint)
            Dim poitstoremovePathminor As New List(Of AlignmentPoint)
            Dim newAligment As Alignment = _alligment.Clone(True)
            Dim pointsifneedstobecreated As New List(Of Boolean)
            newAligment.Points.Clear()
            For Each stationitem In _alligment.Stations
                ' ReturnPtIN_PTOUT appends rather than clears, so after this loop pointsbound
                ' holds two midpoints per station in station order; three stations give six points
                ' at indexes 0 to 5. Each station needs at least four points.
                ReturnPtIN_PTOUT(stationitem.Points, pointsbound)
            Next
            Dim outputPathIN As New List(Of SlabReinforcement.SlabPoint)
            ' Orients the first pair: if midpoint 0 is nearer midpoint 1 than midpoint 1 is to
            ' midpoint 2, the pair keeps its order, otherwise it is reversed. This needs at least
            ' three midpoints, so at least two stations.
            If GeometryHelpers.Node_Distance(pointsbound(0), pointsbound(1)) < GeometryHelpers.Node_Distance(pointsbound(1), pointsbound(2)) Then
                outputPathIN.Add(pointsbound(0))
                outputPathIN.Add(pointsbound(1))
            Else
                outputPathIN.Add((pointsbound(1)).Clone)
                outputPathIN.Add((pointsbound(0)).Clone)
            End If
            'now clone based on the left right points
            For i As Integer = 2 To pointsbound.Count - 2 Step 1
                ' In the enclosing loop, the i = i + 1 in each branch together with Step 1
                ' advances i by two per pass, so i visits 2, 4, 6 and so on, and the bound Count -
                ' 2 keeps i + 1 in range. Of each pair, the point nearer the last point already
                ' placed goes first, which keeps the path continuous; six midpoints run the loop
                ' for i = 2 and i = 4.
                If GeometryHelpers.Node_Distance(outputPathIN((outputPathIN.Count - 1)), pointsbound(i)) < GeometryHelpers.Node_Distance(outputPathIN((outputPathIN.Count - 1)), pointsbound(i + 1)) Then
                    outputPathIN.Add((pointsbound(i)).Clone)
                    outputPathIN.Add((pointsbound(i + 1)).Clone)
                    i = i + 1
                Else
                    outputPathIN.Add((pointsbound(i + 1)).Clone)
                    outputPathIN.Add((pointsbound(i)).Clone)
                    i = i + 1
                End If
            Next
            pointsbound = outputPathIN
            ' Records which midpoints lie beside which alignment segment. Midpoint k counts for
            ' the segment from point i - 1 to point i when it is closer to both ends than the ends
            ' are to each other. With ends (0,0) and (10,0), a midpoint at (5,3) is about 5.83
            ' from each end, which is under 10, so segment start i - 1 and k are stored at the
            ' same index of the two lists. One midpoint may be recorded for several segments.
            For i As Integer = 1 To _alligment.Points.Count - 1 Step 1
                For k As Integer = 0 To pointsbound.Count - 1 Step 1
                    Dim pa As SlabReinforcement.SlabPoint = (_alligment.Points((i - 1))).Point
                    Dim pb As SlabReinforcement.SlabPoint = (_alligment.Points(i)).Point
                    Dim pc As SlabReinforcement.SlabPoint = pointsbound(k)
                    If GeometryHelpers.Node_Distance(pc, pa) < GeometryHelpers.Node_Distance(pb, pa) And GeometryHelpers.Node_Distance(pc, pb) < GeometryHelpers.Node_Distance(pb, pa) Then
                        LineNodeStorage.Add(i - 1)
                        LineNodeStorageIN.Add(k)
                    End If
                Next
            Next
            If LineNodeStorageIN.Count < LineNodeStorage.Count Then
                LineNodeStorageIN.Add(LineNodeStorage.Item(LineNodeStorage.Count - 2))
                LineNodeStorageIN.Add(LineNodeStorage.Item(LineNodeStorage.Count - 1))
            End If
            'now based on the left right bound
            For _point = 0 To _alligment.Points.Count - 1 Step 1
                ' The flag added here is always the last entry, so it matches index _point. It
                ' turns False when the alignment point lies within breaklineminlength of both
                ' points of any consecutive pair of path midpoints, and such points are not copied
                ' below.
                pointsifneedstobecreated.Add(True)
                For i As Integer = 1 To pointsbound.Count - 1 Step 1
                    Dim p1 As SlabReinforcement.SlabPoint = pointsbound(i)
                    Dim p2 As SlabReinforcement.SlabPoint = pointsbound(i - 1)
                    Dim pC As SlabReinforcement.SlabPoint = (_alligment.Points(_point)).Point
                    If Math.Abs(GeometryHelpers.Node_Distance(pC, p1)) < breaklineminlength And Math.Abs(GeometryHelpers.Node_Distance(pC, p2)) < breaklineminlength Then
                        pointsifneedstobecreated((pointsifneedstobecreated.Count - 1)) = False
                    End If
                Next
            Next
            ' Builds the merged sequence: each kept alignment point is followed by every midpoint
            ' recorded for the segment that starts at it, in recording order. Midpoints therefore
            ' land between the two alignment points they were matched to, and they are inserted
            ' even when that starting alignment point was dropped.
            For i As Integer = 0 To _alligment.Points.Count - 1 Step 1
                If pointsifneedstobecreated(i) Then
                    poitstoremovePathmain.Add(_alligment.Points(i).Clone)
                End If
                For k As Integer = 0 To LineNodeStorage.Count - 1 Step 1
                    If LineNodeStorage.Item(k) = i Then
                        ' Each midpoint enters as a new AlignmentPoint with Shape 0 and only its
                        ' point set.
                        Dim nodeapoint As New AlignmentPoint
                        nodeapoint.Shape = 0
                        nodeapoint.Point = pointsbound(LineNodeStorageIN(k))
                        poitstoremovePathmain.Add(nodeapoint.Clone)
                    End If
                Next
            Next
            'Eliminating points that are very close
            For i As Integer = 0 To poitstoremovePathmain.Count - 1 Step 1
                ' Compares each candidate with the points already kept and keeps it only when none
                ' lies within breaklineminlength scaled by the ratio of two stored constants. The
                ' first candidate is always kept because the kept list is still empty; when two
                ' points are close, the earlier one stays.
                Dim anotherloop As Boolean = CBool(True)
                For k As Integer = 0 To poitstoremovePathminor.Count - 1 Step 1
                    If (i <> k) Then
                        If (GeometryHelpers.Node_Distance(poitstoremovePathmain(i).Point, poitstoremovePathminor(k).Point) < BinaryResources.GetDouble(690) * breaklineminlength / BinaryResources.GetDouble(85)) Then
                            anotherloop = CBool(False)
                        End If
                    End If
                Next
                If anotherloop Then
                    poitstoremovePathminor.Add(poitstoremovePathmain(i))
                End If
            Next
            Dim pointstoremoveIN2 As New List(Of Integer)
            Dim pointstoremove2 As New List(Of AlignmentPoint)
            Dim lineOUT2 As New List(Of List(Of Integer))
            For i As Integer = 1 To _alligment.Stations.Count - 1 Step 1
                Dim PointsOUT As New List(Of SlabReinforcement.SlabPoint)
                For k As Integer = 0 To PointsOUT.Count - 1 Step 1
                    Dim Stationpoint As New AlignmentPoint
                    Stationpoint.Point.X = PointsOUT(k).X
                    Stationpoint.Point.Y = PointsOUT(k).Y
                    pointstoremove2.Add(Stationpoint)
                Next
            Next
            ' Replaces the caller's alignment point list, through the ByRef parameter, with
            ' pointstoremove2 as built by the station loop above.
            _alligment.Points = pointstoremove2
        End Sub
        ''' <summary>
        ''' Seeds a path with the main station's reference point and runs one step of the road
        ''' search in getnextpoint. It takes as target whichever of the minor station's two
        ''' midpoints is nearer the main station's first midpoint. The returned list holds the
        ''' reference point, any road points the step appended and, last, the target point. Road
        ''' indexes that the search marks are reported back through vertIN.
        ''' </summary>
        Public Shared Function getpointsfromroad(ByRef aa As CountryLookup.ProjectModel, ByRef PathMain As Station, ByRef PathMinor As Station, ByRef vertIN As List(Of Integer), ByRef lineout As List(Of List(Of Integer)), ByRef _alligment As Alignment) As Object

            Dim vert As New List(Of SlabReinforcement.SlabPoint)
            Dim newStart As New SlabReinforcement.SlabPoint
            Dim vert2 As New List(Of SlabReinforcement.SlabPoint)
            Dim vert3 As New List(Of SlabReinforcement.SlabPoint)
            ReturnPtIN_PTOUT(PathMain.Points, vert2)
            ReturnPtIN_PTOUT(PathMinor.Points, vert3)
            ' Example: if the minor midpoints are 4 and 9 away from the main first midpoint, the
            ' first becomes newStart; on a tie the second is used.
            Dim _endCenter As Double = GeometryHelpers.Node_Distance(vert3(0), vert2(0))
            Dim _endEnds As Double = GeometryHelpers.Node_Distance(vert3(1), vert2(0))
            If _endCenter < _endEnds Then
                newStart = vert3(0)
            Else
                newStart = vert3(1)
            End If
            vert.Add(PathMain.PointOfRef)
            Dim LineNodeStorage As New List(Of Integer)
            Dim vertIn2 As New List(Of Integer)
            ' lastpoint refers to the same list as vert, so road points appended by getnextpoint
            ' also appear in vert, unless getnextpoint backtracks and replaces lastpoint with a
            ' new list.
            Dim lastpoint As List(Of SlabReinforcement.SlabPoint) = vert
            Dim mustcontinue As Boolean = True
            Dim OPENINGNEEDSFIXING As Boolean = False
            Dim NODEPREVIOUSTAATION As New List(Of Integer)
            Dim nodesout As New List(Of Integer)
            ' The search uses the project's first alignment and one stored constant as both
            ' maximum and minimum distance. The local lists collect the search's stored end
            ' indexes, the roads it visits and the roads it accepts outright.
            getnextpoint(aa.RoadProject.Roads, lastpoint, newStart, vertIn2, vertIN, NODEPREVIOUSTAATION, nodesout, Nothing, aa.Alignments(0), mustcontinue, OPENINGNEEDSFIXING, BinaryResources.GetDouble(88), BinaryResources.GetDouble(88), True)
            Dim pointsifneedstobecreated As New List(Of Boolean)
            For I As Integer = 0 To lastpoint.Count - 1 Step 1
                pointsifneedstobecreated.Add(CBool(True))
            Next
            ' Marks every later point that repeats an earlier point's X and Y. The comparison is
            ' exact equality on doubles, so nearly equal points are not flagged; for points A, B,
            ' A the third flag becomes False.
            For I As Integer = 0 To lastpoint.Count - 1 Step 1
                Dim num As Integer = I + 1
                For k As Integer = num To lastpoint.Count - 1 Step 1
                    If (lastpoint(I).X = lastpoint(k).X) And (lastpoint(I).Y = lastpoint(k).Y) Then
                        pointsifneedstobecreated(k) = False
                    End If
                Next
            Next
            vert.Add(newStart)
            'now create the points back
            Return vert
        End Function
        ''' <summary>
        ''' Makes one greedy step from the last point of vert toward startPoint. It skips roads
        ''' listed in lineout, vertIN or vertIN2, and, when enableOpeningcheck is set, roads whose
        ''' RoadType equals RoadTypeAlt. A road qualifies when one of its ends lies within
        ''' mindistance of the current end. The step then either accepts a road at once, appends the
        ''' best road's points, or cuts vert back to an earlier stored end. The Boolean result,
        ''' returned as Object and also written to mustcontinue, tells the caller whether another
        ''' step may follow.
        ''' </summary>
        Public Shared Function getnextpoint(ByRef _road As List(Of RoadNetwork.RoadSegment), ByRef vert As List(Of SlabReinforcement.SlabPoint), ByRef startPoint As SlabReinforcement.SlabPoint, ByRef linenodestorage As List(Of Integer), ByRef vertIN As List(Of Integer), ByRef vertIN2 As List(Of Integer), ByRef lineout As List(Of Integer), Optional ByRef LastNodeOut As Integer = Nothing, Optional ByRef _alligment As Alignment = Nothing, Optional ByRef mustcontinue As Boolean = True, Optional ByRef lastopenatcorrect As Boolean = True, Optional maxdist As Double = 100, Optional mindistance As Double = 100, Optional enableOpeningcheck As Boolean = True) As Object
            Dim foundnearpoint As Boolean = False
            Dim needsfixing As Boolean = False
            ' insertnextline holds the best distance to the target found so far. Starting it at a
            ' stored constant lets the first qualifying road pass the comparison below whatever
            ' its distance.
            Dim insertnextline As Double = BinaryResources.GetDouble(3)
            Dim found As Integer = -1
            mustcontinue = False
            For roadindex As Integer = 0 To _road.Count - 1 Step 1
                Dim goforit As Boolean = True
                If lineout.Count > 0 Then
                    For k As Integer = 0 To lineout.Count - 1 Step 1
                        If lineout(k) = roadindex Then
                            goforit = False
                        End If
                    Next
                End If
                If vertIN.Count > 0 Then
                    For k As Integer = 0 To vertIN.Count - 1 Step 1
                        If vertIN(k) = roadindex Then
                            goforit = False
                        End If
                    Next
                End If
                If vertIN2.Count > 0 Then
                    For k As Integer = 0 To vertIN2.Count - 1 Step 1
                        If vertIN2(k) = roadindex Then
                            goforit = False
                        End If
                    Next
                End If
                If enableOpeningcheck Then
                    If _road(roadindex).RoadType = _road(roadindex).RoadTypeAlt Then
                        goforit = False
                    End If
                End If
                If goforit Then

                    Dim node41 As NodeTools.Node = _road(roadindex).Points(0)
                    Dim node42 As NodeTools.Node = _road(roadindex).Points((_road(roadindex).Points.Count - 1))
                    Dim pointnow1 As NodeTools.Node = vert((vert.Count - 1)).ToNode
                    Dim pointnow2 As NodeTools.Node = startPoint.ToNode
                    Dim distance As Double = GeometryHelpers.Node_Distance(pointnow1, node41)
                    Dim distancenode42 As Double = GeometryHelpers.Node_Distance(pointnow2, node42)
                    Dim distancepointnow1node42 As Double = GeometryHelpers.Node_Distance(pointnow1, node42)
                    Dim distancepointnow2node41 As Double = GeometryHelpers.Node_Distance(pointnow2, node41)
                    ' Case where the road's first point meets the current end. The road is
                    ' considered only when its last point is nearer the target than its first
                    ' point, so it leads toward startPoint: a first point 50 from the target and a
                    ' last point 20 from it pass, the reverse does not.
                    If distance <= mindistance Then
                        'will add the node42 to the vert list then add the startPoint
                        If GeometryHelpers.Node_Distance(pointnow2, node41) > distancenode42 Then
                            ' And binds tighter than Or, so this reads as either (the road's last
                            ' point beats the best distance so far and the road has at least two
                            ' points) or insertnextline still holds its starting value.
                            If distancenode42 < insertnextline And _road(roadindex).Points.Count > 1 Or insertnextline = BinaryResources.GetDouble(3) Then
                                If vert.Count > 2 Then
                                    Dim anglefrom1 As New Double
                                    ' Once vert has at least three points, the road must also pass
                                    ' a turn check. The angle is taken at the road's first point
                                    ' between the second-to-last path point and the road's second
                                    ' point, and acceptible_angle must accept it within a stored
                                    ' tolerance.
                                    anglefrom1 = GeometryHelpers.FindAngle_From3Points(_road(roadindex).Points(0), vert(vert.Count - 2).ToNode, _road(roadindex).Points(1))
                                    If acceptible_angle(anglefrom1, BinaryResources.GetDouble(111)) Then
                                        foundnearpoint = True
                                        found = roadindex
                                        insertnextline = distancenode42
                                        ' A road whose last point comes within maxdist of the
                                        ' target ends the step at once: it is added to lineout and
                                        ' False is returned, without its points being appended to
                                        ' vert.
                                        If distancenode42 < maxdist Then
                                            needsfixing = True
                                            mustcontinue = False
                                            lineout.Add(roadindex)
                                            Return mustcontinue
                                        End If
                                    End If
                                Else
                                    foundnearpoint = True
                                    found = roadindex
                                    insertnextline = distancenode42
                                    If distancenode42 < maxdist Then
                                        needsfixing = True
                                        mustcontinue = False
                                        lineout.Add(roadindex)
                                        Return mustcontinue
                                    End If
                                End If
                            End If
                        End If
                    ElseIf distancepointnow1node42 <= mindistance Then
                        ' Case where the road's last point meets the current end; the angle test
                        ' below uses the road's last and second-to-last points, the end that
                        ' touches the path.
                        If GeometryHelpers.Node_Distance(pointnow2, node41) > distancepointnow2node41 AndAlso (distancenode42 < insertnextline And _road(roadindex).Points.Count > 1 Or insertnextline = BinaryResources.GetDouble(3)) Then
                            If vert.Count > 2 Then
                                Dim anglefrom1 As New Double
                                anglefrom1 = GeometryHelpers.FindAngle_From3Points(_road(roadindex).Points(_road(roadindex).Points.Count - 1), vert(vert.Count - 2).ToNode, _road(roadindex).Points(_road(roadindex).Points.Count - 2))
                                If acceptible_angle(anglefrom1, BinaryResources.GetDouble(111)) Then
                                    foundnearpoint = True
                                    found = roadindex
                                    insertnextline = distancenode42
                                    If distancenode42 < maxdist Then
                                        needsfixing = True
                                        mustcontinue = False
                                        lineout.Add(roadindex)
                                        Return mustcontinue
                                    End If
                                End If
                            Else
                                foundnearpoint = True
                                found = roadindex
                                insertnextline = distancenode42
                                If distancenode42 < maxdist Then
                                    needsfixing = True
                                    mustcontinue = False
                                    lineout.Add(roadindex)
                                    Return mustcontinue
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Reached only when no road triggered the early return. found is then the last road
            ' that improved the best distance to the target.
            If found > -1 Then
                LastNodeOut = found
                ' Recording found in vertIN2 excludes it from later steps.
                vertIN2.Add(found)

                ' The road also goes into vertIN when ManageExceptionsForAligment returns True for
                ' it against _alligment.
                Dim lastopenatcorrectvariable As Object = ManageExceptionsForAligment(_road(found), _alligment, BinaryResources.GetDouble(88))
                If lastopenatcorrectvariable = True Then
                    vertIN.Add(found)
                End If

            End If
            'resinding start points
            If foundnearpoint = False Then
                ' No road qualified, so the step backtracks. With several stored end indexes, the
                ' last one is dropped and vert is cut back to the points up to and including the
                ' new last index. For example, stored ends {3, 7, 12} leave vert holding indexes 0
                ' to 7, and mustcontinue becomes True. linenodestorage itself is left unchanged.
                ' With one stored end the search stops; with none, mustcontinue stays False as set
                ' at the start.
                If linenodestorage.Count > 0 Then
                    Dim newVertin As New List(Of Integer)
                    If linenodestorage.Count = 1 Then
                        mustcontinue = False
                    Else
                        For i As Integer = 0 To linenodestorage.Count - 2 Step 1
                            newVertin.Add(linenodestorage(i))
                        Next
                        Dim newpoints As New List(Of SlabReinforcement.SlabPoint)
                        For i As Integer = 0 To newVertin(newVertin.Count - 1) Step 1
                            If i <= (vert.Count - 1) Then
                                newpoints.Add(vert(i))
                            End If
                        Next
                        ' vert is ByRef, so the caller's variable now refers to the shortened
                        ' list, not the original one.
                        vert = newpoints
                        mustcontinue = True
                    End If
                End If
            Else
                ' Appends the chosen road's points in stored order, skipping index 0. The index of
                ' the new last point is then stored in linenodestorage as a mark for later
                ' backtracking.
                For I As Integer = 1 To _road(found).Points.Count - 1 Step 1
                    Dim newPoint As New SlabReinforcement.SlabPoint
                    newPoint.X = _road(found).Points(I).X
                    newPoint.Y = _road(found).Points(I).Y
                    vert.Add(newPoint)
                    mustcontinue = False
                Next
                linenodestorage.Add((vert.Count - 1))
                ' needsfixing is set only on the paths that return early, so here it is False and
                ' the step ends with mustcontinue True, overriding the False set inside the loop.
                If needsfixing = False Then
                    mustcontinue = True
                End If
            End If
            Return mustcontinue
        End Function
        ''' <summary>
        ''' Reduces angle with Mod by a stored period and accepts it when it lies strictly within
        ''' acceptableangle on either side of a stored reference angle. VB Mod keeps the dividend's
        ''' sign, so a negative angle stays negative after reduction. The result is a Boolean boxed
        ''' as Object, and angle is not changed.
        ''' </summary>
        Public Shared Function acceptible_angle(ByRef angle As Double, Optional acceptableangle As Double = (Math.PI / 8)) As Object 'if between the angle of acceptable angle
            Dim newangle As Double = (angle Mod BinaryResources.GetDouble(397))
            If ((newangle > (BinaryResources.GetDouble(10) - acceptableangle)) And (newangle < (BinaryResources.GetDouble(10) + acceptableangle))) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Averages the station's point coordinates by summing X and Y and dividing each sum by one
        ''' less than the point count. A station with a single point divides by zero and gives
        ''' infinite or NaN coordinates.
        ''' </summary>
        Public Function getcenterpoint(ByRef _alignment As Station) As Object
            Dim x As Double
            Dim y As Double
            For i As Integer = 0 To _alignment.Points.Count - 1 Step 1
                x += _alignment.Points(i).Point.X
                y += _alignment.Points(i).Point.Y
            Next
            x = (x / (_alignment.Points.Count - 1))
            y = (y / (_alignment.Points.Count - 1))
            Dim pointnew As New SlabReinforcement.SlabPoint
            pointnew.X = x
            pointnew.Y = y
            Return pointnew
        End Function
        Public Shared Sub ReturnPtIN_PTOUT(ByRef pointsbound As List(Of AlignmentPoint), ByRef OutPutPath As List(Of SlabReinforcement.SlabPoint))

            Dim pointleftmid As New SlabReinforcement.SlabPoint
            Dim pointrightmid As New SlabReinforcement.SlabPoint
            pointleftmid.X = (pointsbound(2).Point.X + pointsbound(1).Point.X) / 2
            pointleftmid.Y = (pointsbound(2).Point.Y + pointsbound(1).Point.Y) / 2
            pointrightmid.X = (pointsbound(0).Point.X + pointsbound(3).Point.X) / 2
            pointrightmid.Y = (pointsbound(0).Point.Y + pointsbound(3).Point.Y) / 2
            OutPutPath.Add(pointleftmid)
            OutPutPath.Add(pointrightmid)
        End Sub
        Public Function calculatecosts(ByRef aa As CountryLookup.ProjectModel, ByRef lineout As List(Of List(Of Integer)), ByRef _alligmentFrom As Alignment) As Object
            aa.StationSettings.Clone()
            For Each line In lineout
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Reduces both angles and the tolerance with Mod by a stored period. Because angleA and
        ''' angleB are ByRef, the caller's variables are overwritten with the reduced values. The
        ''' angles match when their plain difference is within accangle, or when the smaller one
        ''' plus a stored offset differs from the larger by at most accangle.
        ''' </summary>
        Public Shared Function AnglesWithinSelected(ByRef angleA As Double, ByRef angleB As Double, Optional accangle As Double = (Math.PI / 8)) As Boolean
            angleA = (angleA Mod BinaryResources.GetDouble(397))
            angleB = (angleB Mod BinaryResources.GetDouble(397))
            Dim dif2IN As Double

            If (angleA < angleB) Then
                dif2IN = (Math.Abs(((angleA + BinaryResources.GetDouble(10)) _
                                - angleB)))
            Else
                dif2IN = (Math.Abs(((angleB + BinaryResources.GetDouble(10)) _
                                - angleA)))
            End If
            accangle = (accangle Mod BinaryResources.GetDouble(397))
            If (Math.Abs((angleA - angleB)) <= accangle) Then
                Return True
            ElseIf (dif2IN <= accangle) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Also overwrites both ByRef arguments with their reduced values. When the absolute
        ''' difference exceeds a stored reference value, it is replaced by the period minus that
        ''' difference. The result is then reduced by the reference value, so it runs from zero up
        ''' to, but not including, that value.
        ''' </summary>
        Public Shared Function AnglesDif(ByRef angleA As Double, ByRef angleB As Double) As Double
            angleA = (angleA Mod BinaryResources.GetDouble(397))
            angleB = (angleB Mod BinaryResources.GetDouble(397))
            Dim dif2IN As Double = Math.Abs(angleA - angleB)
            If (dif2IN > BinaryResources.GetDouble(10)) Then
                dif2IN = (BinaryResources.GetDouble(397) _
                            - dif2IN)
            End If
            Return Math.Abs((dif2IN Mod BinaryResources.GetDouble(10)))
        End Function
        ''' <summary>
        ''' Tests whether pointC lies beside the segment from pointA to pointB. It fails when pointC
        ''' is farther than accDistanceMax from either end, or when its perpendicular distance to
        ''' the line falls outside accdistanceMin to accDistanceMax. Otherwise it passes only when
        ''' pointC is nearer each end than the ends are to each other. With A (0,0), B (10,0) and
        ''' the default limits, C (5,2) is 2 off the line and about 5.39 from each end, so True; C
        ''' (12,1) is about 12.04 from A, beyond the length 10, so False.
        ''' </summary>
        Public Shared Function GetAligmentsNearAligment(ByRef aa As CountryLookup.ProjectModel, ByRef pointA As SlabReinforcement.SlabPoint, ByVal pointB As SlabReinforcement.SlabPoint, ByRef pointC As SlabReinforcement.SlabPoint, Optional accdistanceMin As Double = 0, Optional accDistanceMax As Double = 100, Optional maxnmindist As Double = 100) As Object
            Dim pa As SlabReinforcement.SlabPoint = ProjectPointToLine(pointA, pointB, pointC)
            Dim dist As Double = Math.Abs((GeometryHelpers.Node_Distance(pointC, pa)))
            If (GeometryHelpers.Node_Distance(pointC, pointA) > accDistanceMax) = True Or (GeometryHelpers.Node_Distance(pointC, pointB) > accDistanceMax) = True Then
                Return False
            ElseIf (dist <= accDistanceMax) = True And (dist >= accdistanceMin) = True Then
                Dim dist1 As Double = GeometryHelpers.Node_Distance(pointC, pointA)
                Dim dist2 As Double = GeometryHelpers.Node_Distance(pointC, pointB)
                Dim distlength As Double = GeometryHelpers.Node_Distance(pointA, pointB)
                If (dist1 < distlength And dist2 < distlength) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Projects onto the infinite line through the two points, not clamped to the segment: for
        ''' the line (0,0) to (10,0), point (3,4) gives (3,0) and point (15,2) gives (15,0). When
        ''' both line points coincide, length is 0 and the Double divisions give NaN coordinates.
        ''' </summary>
        Public Shared Function ProjectPointToLine(ByRef linePoint1 As SlabReinforcement.SlabPoint, ByRef linePoint2 As SlabReinforcement.SlabPoint, ByRef POINT As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint
            ' Vector from linePoint1 to linePoint2
            Dim dx As Double = linePoint2.X - linePoint1.X
            Dim dy As Double = linePoint2.Y - linePoint1.Y

            ' Line length
            Dim length As Double = Math.Sqrt(dx ^ 2 + dy ^ 2)
            ' Normalize the direction vector
            dx /= length
            dy /= length
            ' Vector from linePoint1 to the point P
            Dim px As Double = POINT.X - linePoint1.X
            Dim py As Double = POINT.Y - linePoint1.Y
            ' Project the vector (px, py) onto the line direction
            Dim projectionLength As Double = px * dx + py * dy
            ' Calculate the projected point coordinates
            Dim projectedX As Double = linePoint1.X + projectionLength * dx
            Dim projectedY As Double = linePoint1.Y + projectionLength * dy
            ' Return the projected point
            Return New SlabReinforcement.SlabPoint With {
                .X = projectedX,
                .Y = projectedY
    }
        End Function
        Public Function createStationFromoOPTION() As Object
            Return Nothing
        End Function
        ''' <summary>
        ''' Treats each building as a circle centred on AveLocation, carrying its Radius in Z.
        ''' Returns True at the first circle whose centre lies within its radius of the infinite
        ''' line through start and _end, which is not limited to the part between them. Example:
        ''' start (0,0), end (10,0) and a centre at (5,3) with radius 4 give a distance of 3, so
        ''' True. An empty list returns False.
        ''' </summary>
        Public Shared Function LineIntersectsPolygon(ByVal start As SlabReinforcement.SlabPoint, ByVal _end As SlabReinforcement.SlabPoint, ByVal vertices As List(Of BuildingDamageAnalysis.Building)) As Boolean
            Dim nodesCircle As New List(Of SlabReinforcement.SlabPoint)
            For i As Integer = 0 To vertices.Count - 1 Step 1
                Dim nodenew As New SlabReinforcement.SlabPoint
                nodenew.X = vertices(i).AveLocation.X
                nodenew.Y = vertices(i).AveLocation.Y
                nodenew.Z = vertices(i).Radius
                nodesCircle.Add(nodenew.Clone)
            Next
            For i As Integer = 0 To vertices.Count - 1 Step 1
                Dim pointcenter As SlabReinforcement.SlabPoint = ProjectPointToLine(start, _end, nodesCircle(i))

                Dim distancemidpointnode41 As Double = GeometryHelpers.Node_Distance(pointcenter, nodesCircle(i))

                Dim distanceAbs As Double = Math.Abs(distancemidpointnode41)
                ' The line passes through the circle when the centre is within its radius of the line.
                If (distanceAbs <= nodesCircle(i).Z) Then
                    Return True

                End If
            Next
            Return False

        End Function
    End Class
End Module
