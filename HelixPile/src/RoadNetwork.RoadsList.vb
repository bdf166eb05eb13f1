' Plans alignments between stations: generateStationConnections compares every pair of station
' candidate segments by direction and, through addIndex, records in Stations the pairs for which
' RoadProject's route search finds a chain of intersections. getaligment then takes the stations
' near a start point and near an end point, grows paths through those records, joins a start path
' with an end path on a shared route, and turns each joined list of intersection indices into an
' alignment added to the project. StationNode, StationConnection and RouteCandidate are the three
' levels of that record: candidate, segment, route.
Partial Friend Module RoadNetwork
    Public Class Alignment
        ''' <summary>
        ''' Built up by addIndex and never cleared, so a second call to getaligment adds to the
        ''' stations of the first.
        ''' </summary>
        Public Stations As New List(Of StationNode)
        ''' <summary>
        ''' Connects stations near sNode1 with stations near eNode1 and appends one alignment to
        ''' g1.Alignments for each route found. A candidate counts as near when its first segment's
        ''' PointOfRef lies closer than dCentroid to sNode1 or dCentroid1 to eNode1, so every
        ''' candidate needs at least one segment.
        ''' </summary>
        Public Sub getaligment(ByRef g1 As CountryLookup.ProjectModel, ByRef Candidates As List(Of StationPlanning.StationCandidate), ByRef sNode1 As SlabReinforcement.SlabPoint, ByRef eNode1 As SlabReinforcement.SlabPoint, Optional ByVal dCentroid As Double = 200, Optional ByVal dCentroid1 As Double = 200, Optional ByVal dCentroid2 As Double = 200, Optional ByVal maxTrans As Double = 500, Optional ByVal maxTrans2 As Double = 1500)
            Dim temp1, temp2 As New List(Of Integer)
            Dim Otup1, Otup2, Otup3 As New List(Of List(Of Integer))


            generateStationConnections(g1, Candidates, BinaryResources.GetDouble(231))
            For i = 0 To Candidates.Count - 1
                Dim isNearby As Boolean = GetDistanceIsLowEnough(Candidates(i).Segments(0).PointOfRef, sNode1, dCentroid)
                If isNearby = True Then
                    temp1.Add(i)
                End If
                isNearby = GetDistanceIsLowEnough(Candidates(i).Segments(0).PointOfRef, eNode1, dCentroid1)
                If isNearby = True Then
                    temp2.Add(i)

                End If
            Next

            ' Paths hold positions in Stations, not StationIds: each start path begins with a
            ' station i whose StationId is a nearby candidate index, and no second path ending in
            ' the same i is created.
            For i = 0 To Stations.Count - 1
                For Each Ele3 In temp1
                    If Stations(i).StationId = Ele3 Then
                        Dim eq As Boolean = False
                        If Otup1.Count > 0 Then
                            For j = 0 To Otup1.Count - 1
                                If Otup1(j)(Otup1(j).Count - 1) = i Then
                                    eq = True
                                End If
                            Next
                        End If
                        If eq = False Then
                            Dim j87 As New List(Of Integer)
                            j87.Add(i)
                            Otup1.Add(j87)
                        End If
                    End If
                Next Ele3
                For Each Ele3 In temp2
                    If Stations(i).StationId = Ele3 Then

                        Dim eq As Boolean = False
                        If Otup2.Count > 0 Then
                            For j = 0 To Otup2.Count - 1
                                If Otup2(j)(Otup2(j).Count - 1) = i Then
                                    eq = True
                                End If
                            Next
                        End If
                        If eq = False Then
                            Dim j87 As New List(Of Integer)
                            j87.Add(i)
                            Otup2.Add(j87)
                        End If

                    End If
                Next Ele3
            Next i

            Dim maxIt = 0

            ' The paths grow for at most GetInt(16) + 1 rounds.
            While 1 = 1


                Dim startOtup1new, startOtup2new As New List(Of List(Of Integer))
                ' startOtup1new and startOtup2new are the same list objects as Otup1 and Otup2, so
                ' additions made during a round are visible in it at once, and the Count checks
                ' after the round always keep them.
                startOtup1new = Otup1
                startOtup2new = Otup2
                For i = 0 To Stations.Count - 1
                    For j = 0 To Otup1.Count - 1

                        Dim tempvalue1 As Integer
                        tempvalue1 = Otup1(j)(Otup1(j).Count - 1)


                        If Stations(tempvalue1).Connections.Count > 0 Then
                            For d = 0 To Stations(tempvalue1).Connections.Count - 1
                                ' ToIndex of a route holds the target candidate index that
                                ' addIndex stored, which is what StationId is compared with.
                                Dim e = Stations(tempvalue1).Connections(d).Routes.Count
                                If e > 0 Then
                                    For g = 0 To e - 1
                                        If Stations(tempvalue1).Connections(d).Routes(g).ToIndex = Stations(i).StationId Then
                                            Dim BooleanOK As Boolean = False
                                            If startOtup1new.Count > 0 Then
                                                If startOtup1new(j).Count - 1 > 0 Then
                                                    For Each Elem In startOtup1new(j)
                                                        If i = Elem Then
                                                            BooleanOK = True
                                                        End If
                                                    Next
                                                End If
                                            End If
                                            If BooleanOK = True Then
                                                startOtup1new(j).Add(i)
                                            End If

                                        End If
                                    Next
                                End If
                            Next
                        End If


                    Next

                    For u = 0 To Otup2.Count - 1
                        Dim tempList As New List(Of Integer)
                        ' tempList is the path object itself, so Add changes that end path in
                        ' place, and the same object is then appended to Otup2 once more.
                        tempList = Otup2(u)
                        Dim tempvalue2 = Otup2(u)(Otup2(u).Count - 1)

                        If Stations(tempvalue2).Connections.Count > 0 Then
                            For d = 0 To Stations(tempvalue2).Connections.Count - 1
                                Dim e = Stations(tempvalue2).Connections(d).Routes.Count

                                If e > 0 Then
                                    For g = 0 To e - 1
                                        If Stations(tempvalue2).Connections(d).Routes(g).ToIndex = Stations(i).StationId Then
                                            Dim BooleanOK As Boolean = False
                                            If startOtup2new.Count > 0 Then
                                                For Each Elem In startOtup2new(u)
                                                    If i = Elem Then
                                                        BooleanOK = True
                                                    End If
                                                Next
                                            End If
                                            If BooleanOK = True Then

                                                tempList.Add(i)
                                                startOtup2new.Add(tempList)
                                                tempList = Otup2(u)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If


                    Next
                Next i


                If startOtup1new.Count >= Otup1.Count Then
                    Otup1 = startOtup1new
                End If
                If startOtup2new.Count >= Otup2.Count Then
                    Otup2 = startOtup2new
                End If

                maxIt += 1
                If maxIt > BinaryResources.GetInt(16) Then
                    Exit While
                End If
            End While
            ' Pairs every start path with every end path and looks for a route from a station of
            ' the end path to a station of the start path. The joined route holds the start path's
            ' hop routes up to that station, then the matching route's indices, then the end
            ' path's hop routes with each hop's indices reversed; GoTo NextStartList then moves to
            ' the next start path, so each start path gives at most one route.
            For Each i In Otup1
                For Each j In Otup2
                    For e = 0 To i.Count - 1
                        For f = 0 To j.Count - 1
                            For g = 0 To Stations(j(f)).Connections.Count - 1
                                For h = 0 To Stations(j(f)).Connections(g).Routes.Count - 1
                                    If Stations(i(e)).StationId = Stations(j(f)).Connections(g).Routes(g).ToIndex Then
                                        Dim routePath As New List(Of Integer)
                                        If e > 0 Then
                                            For o = 0 To e - 1
                                                For k = 0 To Stations(i(o)).Connections.Count - 1
                                                    For l = 0 To Stations(i(o)).Connections(k).Routes.Count - 1
                                                        ' A hop from i(o) to i(o + 1) adds the indices of
                                                        ' every route between those two stations, so
                                                        ' parallel routes add all of theirs.
                                                        If Stations(i(o)).Connections(k).Routes(l).ToIndex = Stations(i(o + 1)).StationId Then
                                                            For Each e7 In Stations(i(o)).Connections(k).Routes(l).RouteIndices
                                                                routePath.Add(e7)
                                                            Next
                                                        End If
                                                    Next
                                                Next
                                            Next
                                        End If
                                        For Each e7 In Stations(j(f)).Connections(g).Routes(g).RouteIndices
                                            routePath.Add(e7)
                                        Next
                                        If f > 0 Then
                                            For t = 0 To f - 1
                                                For k = 0 To Stations(j(t)).Connections.Count - 1
                                                    For l = 0 To Stations(j(t)).Connections(k).Routes.Count - 1
                                                        If Stations(j(t)).Connections(k).Routes(l).ToIndex = Stations(j(t + 1)).StationId Then
                                                            For i2 = 0 To Stations(j(t)).Connections(k).Routes(l).RouteIndices.Count - 1
                                                                Dim e9 = Stations(j(t)).Connections(k).Routes(l).RouteIndices(Stations(j(t)).Connections(k).Routes(l).RouteIndices.Count - 1 - i2)
                                                                routePath.Add(e9)
                                                            Next
                                                        End If
                                                    Next
                                                Next

                                            Next
                                        End If


                                        Otup3.Add(routePath)
                                        GoTo NextStartList
                                    End If
                                Next
                            Next
                        Next
                    Next
                Next
NextStartList:
            Next

            ' Duplicates are removed from each route, keeping first occurrences in order: [4, 7,
            ' 4, 9] becomes [4, 7, 9].
            Dim uniqueRoutes As New List(Of List(Of Integer))
            For Each rs In Otup3

                Dim uniqueIndices As New List(Of Integer)
                For i = 0 To rs.Count - 1
                    Dim adder As Boolean = True
                    If uniqueIndices.Count > 0 Then
                        For j = 0 To uniqueIndices.Count - 1
                            If uniqueIndices(j) = rs(i) Then
                                adder = False
                            End If
                        Next
                    End If
                    If adder = True Then
                        uniqueIndices.Add(rs(i))

                    End If
                Next
                uniqueRoutes.Add(uniqueIndices)
            Next
            For Each rs In uniqueRoutes

                ' Route entries are intersection indices, which getNodesFromIntersections2 turns
                ' into thinned center points; a route giving Nothing adds no alignment.
                Dim routeNodes As List(Of SlabReinforcement.SlabPoint) = g1.RoadProject.getNodesFromIntersections2(rs)

                If routeNodes IsNot Nothing Then
                    Dim aservices As New AlignmentModule.Alignment
                    For Each eg In routeNodes
                        Dim hj As New AlignmentModule.AlignmentPoint
                        hj.Point = eg
                        aservices.Points.Add(hj)
                    Next eg
                    g1.Alignments.Add(aservices)
                End If
            Next

        End Sub
        ''' <summary>
        ''' True when the planar distance is strictly less than MaxDIstance.
        ''' </summary>
        Public Function GetDistanceIsLowEnough(ByRef startv As SlabReinforcement.SlabPoint, ByRef end2 As SlabReinforcement.SlabPoint, Optional ByVal MaxDIstance As Double = 200)
            If Math.Sqrt((startv.X - end2.X) ^ 2 + (startv.Y - end2.Y) ^ 2) < MaxDIstance Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Compares every segment of every candidate with every segment of each other candidate, in
        ''' both orders. A segment's direction is the angle from its obstacle to its node, so
        ''' Obstacles and Nodes need an entry for every segment; a positive compatibility code hands
        ''' the pair to addIndex with candidate indices i and j, segment indices k and h, and both
        ''' road reference lists.
        ''' </summary>
        Public Sub generateStationConnections(ByRef ek As CountryLookup.ProjectModel, ByRef Candidates As List(Of StationPlanning.StationCandidate), Optional ByVal angleRange As Double = Math.PI / 8) 'generates the list of possible station connections that might be transporting elements
            For i = 0 To Candidates.Count - 1
                Dim candidate As StationPlanning.StationCandidate = Candidates(i)
                For j = 0 To Candidates.Count - 1
                    Dim teg2 As StationPlanning.StationCandidate = Candidates(j)
                    If i <> j Then
                        For k = 0 To candidate.Segments.Count - 1
                            Dim ecp As AlignmentModule.Station = candidate.Segments(k)
                            For h = 0 To teg2.Segments.Count - 1
                                Dim ecp2 As AlignmentModule.Station = teg2.Segments(h)
                                Dim Angle1 As Double = GeometryHelpers.FindAnglefromX(candidate.Obstacles(k), candidate.Nodes(k))
                                Dim Angle2 As Double = GeometryHelpers.FindAnglefromX(teg2.Obstacles(h), teg2.Nodes(h))
                                Dim compatibility As Integer = AnglesAreCompatibleInsideRoad(Angle1, Angle2, ecp.PointOfRef, ecp2.PointOfRef, angleRange)
                                If compatibility > 0 Then
                                    addIndex(ek.RoadProject, compatibility, i, j, k, h, ecp.PointOfRef, ecp2.PointOfRef, candidate.RoadRefs(k), teg2.RoadRefs(h))
                                End If
                            Next
                        Next
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Records a route from candidate f's segment stationIndex to candidate g's segment
        ''' stationIndex2 in Stations, with Angle as the compatibility code and the straight
        ''' distance from P2 to P3 as its cost. Routes come from the list form of
        ''' getroutesfromstationtostatiojn, and whenever it returns Nothing the method leaves
        ''' through BreakFor without further changes.
        ''' </summary>
        Public Sub addIndex(ByRef Project As RoadProject, ByRef Angle As Integer, ByRef f As Integer, ByRef g As Integer, ByRef stationIndex As Integer, ByRef stationIndex2 As Integer, ByRef P2 As SlabReinforcement.SlabPoint, ByRef P3 As SlabReinforcement.SlabPoint, ByRef StationRoadIndex As List(Of Integer), ByRef Station2RoadIndex As List(Of Integer))

            Dim dist = Math.Sqrt((P2.X - P3.X) ^ 2 + (P2.Y - P3.Y) ^ 2)
            Dim newOtup1 As Boolean = False
            Dim index31, index32 As Integer
            index31 = -1
            index32 = -1
            ' index31 marks the station owning a connection with TargetId stationIndex, and
            ' index32 that connection, set only when it already holds routes. A route with the
            ' same code is replaced when the new one is shorter, searched with up to GetInt(15)
            ' iterations.
            For i = 0 To Stations.Count - 1
                If Stations(i).StationId = f Then
                    newOtup1 = True
                    For j = 0 To Stations(i).Connections.Count - 1
                        If Stations(i).Connections(j).TargetId = stationIndex Then
                            index31 = i
                            For k = 0 To Stations(i).Connections(j).Routes.Count - 1
                                index32 = j
                                If Stations(i).Connections(j).Routes(k).FromIndex = Angle Then
                                    Dim indexlist As List(Of Integer)
                                    indexlist = Project.getroutesfromstationtostatiojn(StationRoadIndex, Station2RoadIndex, P2, P3, BinaryResources.GetInt(15))
                                    If indexlist Is Nothing Then GoTo BreakFor
                                    If indexlist.Count > 0 Then
                                        Stations(i).Connections(j).Routes(k).GetValues(Angle, dist, g, stationIndex2, indexlist)
                                    End If

                                End If
                            Next
                        End If
                    Next
                End If
            Next
            ' adds new to otup
            If newOtup1 = False And index31 = -1 And index32 = -1 Then
                ' A candidate with no StationNode gets a new station, connection and route, and
                ' only when a route is found; this and the branches below search with 2
                ' iterations.
                Dim indexlist As List(Of Integer)
                indexlist = Project.getroutesfromstationtostatiojn(StationRoadIndex, Station2RoadIndex, P2, P3, 2)
                If indexlist Is Nothing Then GoTo BreakFor
                If indexlist.Count > 0 Then
                    Dim TempOtupFirst As New StationNode
                    TempOtupFirst.StationId = f
                    Dim TempOtupSecond As New StationConnection
                    TempOtupSecond.TargetId = stationIndex
                    Dim TempOtupThird As New RouteCandidate(Angle, dist, g, stationIndex2, indexlist)
                    TempOtupSecond.Routes.Add(TempOtupThird)
                    TempOtupFirst.Connections.Add(TempOtupSecond)
                    Stations.Add(TempOtupFirst)
                End If

            End If

            ' A matching connection without routes gets a second connection with the same TargetId
            ' appended, holding the route when one is found.
            If index31 > -1 And index32 = -1 Then
                Dim tempOtupsecond As New StationConnection
                tempOtupsecond.TargetId = stationIndex
                Dim indexlist As List(Of Integer)
                indexlist = Project.getroutesfromstationtostatiojn(StationRoadIndex, Station2RoadIndex, P2, P3, 2)
                If indexlist Is Nothing Then GoTo BreakFor
                If indexlist.Count > 0 Then
                    Dim TempOtupThird As New RouteCandidate(Angle, dist, g, stationIndex2, indexlist)
                    tempOtupsecond.Routes.Add(TempOtupThird)
                End If
                Stations(index31).Connections.Add(tempOtupsecond)
                index32 = -1
            End If

            ' A matching connection that has routes also runs this branch after any replacement
            ' above: the new route is added unless one with the same ToIndex is already there.
            If index32 > -1 Then
                Dim TempOtupThird As New RouteCandidate
                Dim indexlist As List(Of Integer)
                indexlist = Project.getroutesfromstationtostatiojn(StationRoadIndex, Station2RoadIndex, P2, P3, 2)
                If indexlist Is Nothing Then GoTo BreakFor
                If indexlist.Count > 0 Then
                    TempOtupThird = New RouteCandidate(Angle, dist, g, stationIndex2, indexlist)
                End If
                Dim AddOrNot As Boolean = True
                For ik = 0 To Stations(index31).Connections(index32).Routes.Count - 1
                    If Stations(index31).Connections(index32).Routes(ik).ToIndex = TempOtupThird.ToIndex Then
                        AddOrNot = False
                    End If
                Next
                If AddOrNot = False Then GoTo BreakFor
                Stations(index31).Connections(index32).Routes.Add(TempOtupThird)
            End If
BreakFor:
        End Sub
        ''' <summary>
        ''' Returns 1 when the two segment directions agree within AngleRange, 2 when Angle1 agrees
        ''' with Angle2 shifted by GetDouble(10), and 0 otherwise; in both cases Angle1 must also
        ''' agree with the direction from StartNode to EndNode or with that direction shifted by
        ''' GetDouble(10). The code becomes the FromIndex of the routes addIndex stores.
        ''' </summary>
        Public Function AnglesAreCompatibleInsideRoad(ByRef Angle1 As Double, ByRef Angle2 As Double, ByRef StartNode As SlabReinforcement.SlabPoint, ByRef EndNode As SlabReinforcement.SlabPoint, Optional ByVal AngleRange As Double = Math.PI / 8) As Integer

            Dim compatibility As Integer = 0
            Dim LineAngle = GeometryHelpers.FindAnglefromX(StartNode, EndNode)
            Dim LineAngleDegrees = GeometryHelpers.FindAnglefromX(StartNode, EndNode) + BinaryResources.GetDouble(10)
            Dim anglesMatch = AnglesWithinSelected(Angle1, Angle2, AngleRange)
            If anglesMatch = True Then
                If anglesMatch = True Then
                    If AnglesWithinSelected(Angle1, LineAngle, AngleRange) = True Then
                        compatibility = 1

                    ElseIf AnglesWithinSelected(Angle1, LineAngleDegrees, AngleRange) = True Then
                        compatibility = 1

                    End If
                End If
            ElseIf AnglesWithinSelected(Angle1, Angle2 + BinaryResources.GetDouble(10), AngleRange) = True Then
                If AnglesWithinSelected(Angle1, LineAngle, AngleRange) = True Then
                    compatibility = 2

                ElseIf AnglesWithinSelected(Angle1, LineAngleDegrees, AngleRange) = True Then
                    compatibility = 2
                End If
            End If


            Return compatibility
        End Function
        ''' <summary>
        ''' Reduces all three values with Mod by GetDouble(397) and compares the absolute difference
        ''' with AngleRange; Mod keeps the dividend's sign. Angle1 and Angle2 are ByRef, so a
        ''' variable passed in comes back reduced, as Angle1 and LineAngle in
        ''' AnglesAreCompatibleInsideRoad do, while a sum such as Angle2 + GetDouble(10) is passed
        ''' as a temporary.
        ''' </summary>
        Public Function AnglesWithinSelected(ByRef Angle1 As Double, ByRef Angle2 As Double, Optional ByVal AngleRange As Double = Math.PI / 8) As Boolean
            Angle1 = Angle1 Mod BinaryResources.GetDouble(397)
            Angle2 = Angle2 Mod BinaryResources.GetDouble(397)
            AngleRange = AngleRange Mod BinaryResources.GetDouble(397)
            If Math.Abs(Angle1 - Angle2) <= AngleRange Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' One entry per source candidate, identified by its candidate index in StationId.
    ''' </summary>
    Public Class StationNode
        Public StationId As Integer
        Public Connections As New List(Of StationConnection)
    End Class
    ''' <summary>
    ''' TargetId holds the source candidate's segment index that addIndex receives as stationIndex.
    ''' </summary>
    Public Class StationConnection
        Public TargetId As Integer
        Public Routes As New List(Of RouteCandidate)
    End Class
    ''' <summary>
    ''' FromIndex is the compatibility code, ToIndex the target candidate index, Index3 its segment
    ''' index, Cost the straight distance between the two reference points, and RouteIndices the
    ''' intersection indices of the route.
    ''' </summary>
    Public Class RouteCandidate
        Public FromIndex As Integer = -1
        Public ToIndex As Integer
        Public Index3 As Integer
        Public RoutePoints As New List(Of SlabReinforcement.SlabPoint)
        Public RouteIndices As New List(Of Integer)
        Public Cost As Double = BinaryResources.GetDouble(3)
        Public IsValid As Boolean
        Public Sub New()
        End Sub
        ''' <summary>
        ''' indices is stored, not copied.
        ''' </summary>
        Public Sub New(ByRef fromIdx As Integer, ByRef distance As Double, ByRef toIdx As Integer, ByRef thirdIdx As Integer, ByRef indices As List(Of Integer))
            Me.Cost = distance
            Me.Index3 = thirdIdx
            Me.ToIndex = toIdx
            Me.RouteIndices = indices
            Me.FromIndex = fromIdx
        End Sub
        ''' <summary>
        ''' Replaces cost, target and route only when the code matches and distance is strictly
        ''' smaller; FromIndex itself never changes here.
        ''' </summary>
        Public Sub GetValues(ByRef fromIdx As Integer, ByRef distance As Double, ByRef toIdx As Integer, ByRef thirdIdx As Integer, ByRef indices As List(Of Integer))
            If Me.FromIndex = fromIdx And distance < Me.Cost Then
                Me.Cost = distance
                Me.Index3 = thirdIdx
                Me.ToIndex = toIdx
                Me.RouteIndices = indices
            End If
        End Sub
    End Class

End Module
