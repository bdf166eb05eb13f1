' Hit-tests alignments and their stations against a plan location, and computes stations and
' elevations along an alignment's plan path. The shared detection functions walk every alignment,
' or only the listed visible ones. They set each tested shape's IsEnabled to whether it contains
' the location and set the caller's changed flag when any flag flips. The instance methods measure
' stations as cumulative plan distance along the list from GenereratePathPointList and interpolate
' elevations from the points' StationX and Z, or from vertical profiles. They can also build a
' denser 3D path by inserting nodes at profile and construction-section stations. Elevation and
' station lookups read StationX, so SetStationXatPoints has to run first whenever Points change.
Partial Module AlignmentModule

    Partial Public Class Alignment

        ''' <summary>
        ''' Tests each alignment's SecondaryBoundary at (xLoc, yLoc). Hits are enabled and their
        ''' index is collected, and every miss is disabled. changed is only ever set to True, never
        ''' cleared, so the caller must reset it before the call. Returns Nothing for a null or
        ''' empty list and an empty list when nothing is hit. Example: three alignments where only
        ''' index 1 is hit and was disabled returns {1} and sets changed to True.
        ''' </summary>
        Public Shared Function ListOfDetectedItems2D(ByRef xLoc As Integer, ByRef yLoc As Integer, ByRef Alignments As List(Of Alignment), ByRef changed As Boolean) As List(Of Integer)

            If Alignments Is Nothing Then Return Nothing
            If Alignments.Count = 0 Then Return Nothing

            Dim Indexes As New List(Of Integer)

            For i As Integer = 0 To Alignments.Count - 1

                If Alignments(i).SecondaryBoundary.IsDetected(xLoc, yLoc) Then

                    If Not Alignments(i).SecondaryBoundary.IsEnabled Then
                        changed = True
                    End If

                    Alignments(i).SecondaryBoundary.IsEnabled = True
                    Indexes.Add(i)
                Else
                    If Alignments(i).SecondaryBoundary.IsEnabled Then
                        changed = True
                    End If
                    Alignments(i).SecondaryBoundary.IsEnabled = False
                End If

            Next

            Return Indexes


        End Function


        ''' <summary>
        ''' Same hit-test as ListOfDetectedItems2D but on the Detection shape, and only for the
        ''' indexes in VisibleIndexes. Alignments not listed keep their IsEnabled state untouched.
        ''' Every listed index must be a valid position in Alignments, and a repeated index is
        ''' tested and returned twice.
        ''' </summary>
        Public Shared Function ListOfDetectedItemsFromVisible(ByRef xLoc As Integer, ByRef yLoc As Integer, ByRef Alignments As List(Of Alignment), ByRef changed As Boolean, ByRef VisibleIndexes As List(Of Integer)) As List(Of Integer)

            If Alignments Is Nothing Then Return Nothing
            If Alignments.Count = 0 Then Return Nothing
            If VisibleIndexes Is Nothing Then Return Nothing
            If VisibleIndexes.Count = 0 Then Return Nothing

            Dim Indexes As New List(Of Integer)

            For Each i As Integer In VisibleIndexes

                If Alignments(i).Detection.IsDetected(xLoc, yLoc) Then

                    If Not Alignments(i).Detection.IsEnabled Then
                        changed = True
                    End If

                    Alignments(i).Detection.IsEnabled = True
                    Indexes.Add(i)
                Else
                    If Alignments(i).Detection.IsEnabled Then
                        changed = True
                    End If
                    Alignments(i).Detection.IsEnabled = False
                End If

            Next

            Return Indexes


        End Function


        ''' <summary>
        ''' Hit-tests every station's ShapeMaterial of every alignment. Each hit becomes a
        ''' PairItemSelection with ItemId as the alignment index and StartValue as the station
        ''' index. With justTheFirstOne the function returns at the first hit, so stations not yet
        ''' visited keep their previous IsEnabled state.
        ''' </summary>
        Public Shared Function ReturnDetectedStationIndex(ByRef xLoc As Integer, ByRef yLoc As Integer, ByRef Alignments As List(Of Alignment), ByRef changed As Boolean, ByRef justTheFirstOne As Boolean) As List(Of PairItemModule.PairItemSelection)

            If Alignments Is Nothing Then Return Nothing
            If Alignments.Count = 0 Then Return Nothing

            Dim Indexes As New List(Of PairItemModule.PairItemSelection)

            For i As Integer = 0 To Alignments.Count - 1

                ' Alignments without stations are skipped. Stations itself must not be Nothing,
                ' since Count is read on it.
                If Not Alignments(i).Stations.Count > 0 Then Continue For

                For j As Integer = 0 To Alignments(i).Stations.Count - 1


                    If Alignments(i).Stations(j).ShapeMaterial.IsDetected(xLoc, yLoc) Then

                        If Not Alignments(i).Stations(j).ShapeMaterial.IsEnabled Then
                            changed = True
                        End If

                        Alignments(i).Stations(j).ShapeMaterial.IsEnabled = True
                        Indexes.Add(New PairItemModule.PairItemSelection With {.ItemId = i, .StartValue = j})
                        If justTheFirstOne Then
                            Return Indexes
                        End If

                    Else
                        If Alignments(i).Stations(j).ShapeMaterial.IsEnabled Then
                            changed = True
                        End If
                        Alignments(i).Stations(j).ShapeMaterial.IsEnabled = False
                    End If

                Next

            Next

            Return Indexes


        End Function

        ''' <summary>
        ''' Station hit-test limited to the alignments listed in VisibleIndexes. It has the same
        ''' early return under justTheFirstOne and the same rule that each listed index must exist
        ''' in Alignments.
        ''' </summary>
        Public Shared Function ReturnDetectedStationIndexFromVisible(ByRef xLoc As Integer, ByRef yLoc As Integer, ByRef Alignments As List(Of Alignment), ByRef changed As Boolean, ByRef justTheFirstOne As Boolean, ByRef VisibleIndexes As List(Of Integer)) As List(Of PairItemModule.PairItemSelection)

            If Alignments Is Nothing Then Return Nothing
            If Alignments.Count = 0 Then Return Nothing
            If VisibleIndexes Is Nothing Then Return Nothing
            If VisibleIndexes.Count = 0 Then Return Nothing


            Dim Indexes As New List(Of PairItemModule.PairItemSelection)

            For Each i As Integer In VisibleIndexes

                If Not Alignments(i).Stations.Count > 0 Then Continue For

                For j As Integer = 0 To Alignments(i).Stations.Count - 1


                    If Alignments(i).Stations(j).ShapeMaterial.IsDetected(xLoc, yLoc) Then

                        If Not Alignments(i).Stations(j).ShapeMaterial.IsEnabled Then
                            changed = True
                        End If

                        Alignments(i).Stations(j).ShapeMaterial.IsEnabled = True
                        Indexes.Add(New PairItemModule.PairItemSelection With {.ItemId = i, .StartValue = j})
                        If justTheFirstOne Then
                            Return Indexes
                        End If

                    Else
                        If Alignments(i).Stations(j).ShapeMaterial.IsEnabled Then
                            changed = True
                        End If
                        Alignments(i).Stations(j).ShapeMaterial.IsEnabled = False
                    End If

                Next

            Next

            Return Indexes


        End Function


        ''' <summary>
        ''' X must be a valid index into Points.
        ''' </summary>
        Public Function Shape(ByRef X As Integer) As Integer

            Return Me.Points(X).Shape

        End Function

        ''' <summary>
        ''' Assigns each point its station as cumulative plan length along the path list. For point
        ''' i, the path vertices after the previous match are searched for one whose X and Y equal
        ''' the point's, after rounding both to BinaryResources.GetInt(15) digits. When one is
        ''' found, StationX becomes the previous point's StationX plus the plan lengths of the path
        ''' segments between the two matches. Example: the previous point matched vertex 2 at
        ''' station 10 and this point matches vertex 5 over segments of 3, 4 and 5, giving 22. A
        ''' point with no match keeps its old StationX, and the search for the next point resumes
        ''' from the last match.
        ''' </summary>
        Public Sub SetStationXatPoints()

            If Me.Points.Count = 0 Then Exit Sub

            ' The first point anchors the path at station 0.
            Me.Points(0).StationX = 0.0
            If Not Me.Points.Count = 1 Then

                Dim PathPointList As List(Of SlabReinforcement.SlabPoint) = Me.GenereratePathPointList

                Dim nextNode As Integer = 0
                ' The search only moves forward from the last matched vertex, so a path that
                ' passes the same plan location twice assigns it to the later point in order.
                Dim CounterLimit As Integer = PathPointList.Count - 1
                For i As Integer = 1 To Me.Points.Count - 1
                    Dim localStartIndex As Integer = nextNode
                    Dim localCounterStartIndex As Integer = localStartIndex + 1
                    For j As Integer = localCounterStartIndex To CounterLimit
                        If Math.Round(Me.Points(i).Point.X, BinaryResources.GetInt(15)) = Math.Round(PathPointList(j).X, BinaryResources.GetInt(15)) AndAlso Math.Round(Me.Points(i).Point.Y, BinaryResources.GetInt(15)) = Math.Round(PathPointList(j).Y, BinaryResources.GetInt(15)) Then
                            nextNode = j
                            Me.Points(i).StationX = Me.Points(i - 1).StationX

                            For k As Integer = localStartIndex To j - 1
                                Me.Points(i).StationX += GeometryHelpers.Node_DistancePlan(PathPointList(k), PathPointList(k + 1))
                            Next

                            Exit For
                        End If
                    Next
                Next

            End If

        End Sub

        ''' <summary>
        ''' Overwrites every point's Z with the elevation at its own StationX. The result therefore
        ''' depends on UseVerticalProfiles and on StationX already being set.
        ''' </summary>
        Public Sub SetElevationsFromStations()

            For Each aPoint As AlignmentPoint In Me.Points
                aPoint.Point.Z = Me.GetElevationAtStationX(aPoint.StationX)
            Next

        End Sub
        ''' <summary>
        ''' Regenerates the path list on every call. Loops should use the overload that takes a
        ''' prebuilt list. Example: if the vertex at aIndex lies 40 along the path and the
        ''' projection is 2.5 past it, the result is 42.5.
        ''' </summary>
        Public Function GetNodeStationAtProjection(ByRef aNode As SlabReinforcement.SlabPoint) As Double

            Dim PathPointList As List(Of SlabReinforcement.SlabPoint) = Me.GenereratePathPointList
            Dim aIndex As Integer = -1
            Dim ProjNode As SlabReinforcement.SlabPoint = GeometryHelpers.ProjectionPointAtPath(PathPointList, aNode.X, aNode.Y, aIndex)
            ' Station is the path length up to vertex aIndex plus the plan distance from that
            ' vertex to the projection of aNode. The fallback value is returned when the node gets no projection
            ' onto the path.
            If (ProjNode Is Nothing = False) AndAlso aIndex >= 0 Then
                Return GeometryHelpers.PathDistanceToNode(PathPointList, aIndex) + GeometryHelpers.Node_DistancePlan(PathPointList(aIndex), ProjNode)
            Else
                Return BinaryResources.GetDouble(3)

            End If

        End Function
        ''' <summary>
        ''' Same computation on a caller-supplied path list, so repeated lookups avoid rebuilding
        ''' the path.
        ''' </summary>
        Public Function GetNodeStationAtProjection(ByRef aNode As SlabReinforcement.SlabPoint, ByRef PathPointList As List(Of SlabReinforcement.SlabPoint)) As Double

            Dim aIndex As Integer = -1
            Dim ProjNode As SlabReinforcement.SlabPoint = GeometryHelpers.ProjectionPointAtPath(PathPointList, aNode.X, aNode.Y, aIndex)
            If (ProjNode Is Nothing = False) AndAlso aIndex >= 0 Then
                Return GeometryHelpers.PathDistanceToNode(PathPointList, aIndex) + GeometryHelpers.Node_DistancePlan(PathPointList(aIndex), ProjNode)
            Else
                Return BinaryResources.GetDouble(3)

            End If

        End Function

        ''' <summary>
        ''' Shared variant that works on any path list. A node that matches the last path vertex in
        ''' plan is forced onto the end of the final segment, so its station is the full path
        ''' length. The list must not be empty. With a single vertex aIndex becomes -1 and the
        ''' fallback value from BinaryResources.GetDouble(3) is returned.
        ''' </summary>
        Public Shared Function GetNodeStationAtProjectionGeneral(ByRef aNode As SlabReinforcement.SlabPoint, ByRef PathPointList As List(Of SlabReinforcement.SlabPoint)) As Double

            Dim aIndex As Integer = -1
            Dim ProjNode As SlabReinforcement.SlabPoint = GeometryHelpers.ProjectionPointAtPath(PathPointList, aNode.X, aNode.Y, aIndex)
            If GeometryHelpers.NodesMatchPlan(aNode, PathPointList(PathPointList.Count - 1), True) Then
                aIndex = PathPointList.Count - 2
                ProjNode = PathPointList(PathPointList.Count - 1).Clone()
            End If
            If (ProjNode Is Nothing = False) AndAlso aIndex >= 0 Then
                Return GeometryHelpers.PathDistanceToNode(PathPointList, aIndex) + GeometryHelpers.Node_DistancePlan(PathPointList(aIndex), ProjNode)
            Else
                Return BinaryResources.GetDouble(3)

            End If

        End Function
        ''' <summary>
        ''' Copies the node's X, Y and Z into a SlabPoint and delegates to the list overload.
        ''' </summary>
        Public Function GetNodeStationAtProjection(ByRef Node As NodeTools.Node, ByRef PathPointList As List(Of SlabReinforcement.SlabPoint)) As Double

            Dim NewNode As New SlabReinforcement.SlabPoint With {.X = Node.X, .Y = Node.Y, .Z = Node.Z}
            Return Me.GetNodeStationAtProjection(NewNode, PathPointList)

        End Function

        ''' <summary>
        ''' Projects the node onto the path to get its station, then returns the elevation there.
        ''' </summary>
        Public Function GetElevationAtStationX_ProjectionNode(ByRef aNode As SlabReinforcement.SlabPoint) As Double
            Dim sta_x As Double = Me.GetNodeStationAtProjection(aNode)
            Return Me.GetElevationAtStationX(sta_x)

        End Function
        ''' <summary>
        ''' Without vertical profiles, elevation comes from interpolating the points. With profiles,
        ''' the loop returns on its first profile. That profile's first point at the station gives
        ''' Z, and if the profile returns Nothing the point-based value is used. An empty
        ''' VerticalProfiles collection gives 0.0.
        ''' </summary>
        Public Function GetElevationAtStationX(ByRef aSTATION As Double) As Double

            If Me.UseVerticalProfiles = False Then Return Me.GetElevationWithoutVerticalProfiles(aSTATION)

            ' Computed before the loop so it can serve as the fallback when a profile has no point
            ' at this station.
            Dim VerticalElevation As Double = Me.GetElevationWithoutVerticalProfiles(aSTATION)

            For Each aV As VerticalAlignments.VerticalAlignment In Me.VerticalProfiles
                Dim aPT As List(Of VerticalAlignments.VerticalAlignmentPT) = aV.GetElevationPTAtX(aSTATION)
                If aPT Is Nothing Then Return VerticalElevation
                Return aPT(0).POS.Z
            Next

            Return 0.0

        End Function


        ''' <summary>
        ''' Clamps outside the point range: a station at or before the first point returns the first
        ''' Z, and one at or after the last returns the last Z. Inside the range it interpolates
        ''' with Find_VALinBetweenX between the bracketing pair. A single point always returns its
        ''' own Z.
        ''' </summary>
        Public Function GetElevationWithoutVerticalProfiles(ByRef aSTATION As Double) As Double
            If Me.Points Is Nothing Then Return 0.0
            If Me.Points.Count = 1 Then Return Me.Points(0).Point.Z
            If aSTATION <= Me.Points(0).StationX Then Return Me.Points(0).Point.Z

            Dim last_point_index As Integer = Me.Points.Count - 1
            If aSTATION >= Me.Points(last_point_index).StationX Then Return Me.Points(last_point_index).Point.Z

            For i As Integer = 0 To last_point_index - 1
                ' Both bounds are inclusive and the first matching pair wins. Example: with
                ' stations 0, 50 and 80, station 50 resolves on the 0–50 pair.
                If (Not aSTATION < Me.Points(i).StationX) And ((Not aSTATION > Me.Points(i + 1).StationX)) Then Return GeometryHelpers.Find_VALinBetweenX(aSTATION, Me.Points(i).StationX, Me.Points(i).Point.Z, Me.Points(i + 1).StationX, Me.Points(i + 1).Point.Z)
            Next

        End Function
        ''' <summary>
        ''' Builds the centerline as 3D points. Plan vertices get cumulative plan stations and a Z
        ''' from GetElevationAtStationX. Extra nodes are inserted at vertical profile line ends and
        ''' at construction-section stations. Z is recomputed after each batch because inserted
        ''' nodes only carry values interpolated between their neighbours. Returns Nothing when the
        ''' plan path is empty.
        ''' </summary>
        Public Function GenerateFullPathPointListWithElevations(ByRef RIGHTOFFSETOFPATH As Double) As List(Of SlabReinforcement.SlabPoint)

            Dim RenderPathPointList As New List(Of SlabReinforcement.SlabPoint)
            Dim RenderPathStations As New List(Of Double)

            ' Replaces the list created above with the generated plan path.
            RenderPathPointList = Me.GenereratePathPointList

            If RenderPathPointList.Count = 0 Then Return Nothing

            'ADD STATIONS TO RENDER PATH POINT LIST 
            RenderPathStations.Add(0.0)


            ' Each station is the previous one plus the plan length of the segment. Example:
            ' vertices (0,0), (3,4) and (3,10) give stations 0, 5 and 11.
            For i As Integer = 1 To RenderPathPointList.Count - 1

                RenderPathStations.Add(RenderPathStations(i - 1) + GeometryHelpers.Node_DistancePlan(RenderPathPointList(i - 1), RenderPathPointList(i)))

            Next

            ' Each entry is replaced by a new point rather than having its Z changed in place.
            For i As Integer = 0 To RenderPathStations.Count - 1


                'ADD PATH ELEVATION POINTS
                RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


            Next

            'HANDLE WITH VERTICAL PROFILES

            If Me.UseVerticalProfiles = True Then
                For Each aVertical As VerticalAlignments.VerticalAlignment In Me.VerticalProfiles
                    For Each aPI As VerticalAlignments.VerticalAlignmentLine In aVertical.Lines
                        ' InsertStationPointIfApplicable keeps the station and point lists
                        ' parallel and ascending. It ignores stations at or beyond either end and
                        ' exact duplicates.
                        Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aPI.StartPoint.Station)
                        Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aPI.EndPoint.Station)
                    Next
                Next

                'INTERPOLATE FOR VERTICAL PIs
                For i As Integer = 0 To RenderPathStations.Count - 1


                    'ADD PATH ELEVATION POINTS
                    RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


                Next
            End If


            'HANDLE WITH CONSTRUCTION SECTIONS STATIONS DEFINITION
            For Each aConstSection As ConstructionSection In Me.ConstructionSections

                ' Only sections with STATION_DEF equal to 1 add nodes, at STATION1 and STATION2.
                If aConstSection.STATION_DEF = 1 Then

                    Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aConstSection.STATION1)

                    Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aConstSection.STATION2)
                End If

            Next

            'INTERPOLATE FOR CONSTRUCTION SECTIONS STATIONS DEFINITION
            For i As Integer = 0 To RenderPathStations.Count - 1


                'ADD PATH ELEVATION POINTS
                RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


            Next

            'SET RIGHT OFFSET
            If Not RIGHTOFFSETOFPATH = 0.0 Then RenderPathPointList = GeometryHelpers.Offset_NodePathXYplane(RenderPathPointList, RIGHTOFFSETOFPATH, True)

            ' With a nonzero RIGHTOFFSETOFPATH, the points returned are the elevated path shifted
            ' sideways in the XY plane by Offset_NodePathXYplane. With zero, the elevated
            ' centerline itself is returned.
            Return RenderPathPointList

        End Function

        ''' <summary>
        ''' Densifying variant. Vertical profile lines with TYPE_GENERAL other than 0 are sampled at
        ''' roughly ResInterval spacing. Lines with TYPE_GENERAL 0 get nodes only at their ends,
        ''' unless exactOffset is set, in which case they are sampled as well. Construction sections
        ''' and the offset are handled as in the first overload.
        ''' </summary>
        Public Function GenerateFullPathPointListWithElevations(ByRef RIGHTOFFSETOFPATH As Double, ByVal ResInterval As Double, Optional exactOffset As Boolean = False) As List(Of SlabReinforcement.SlabPoint)

            Dim RenderPathPointList As New List(Of SlabReinforcement.SlabPoint)
            Dim RenderPathStations As New List(Of Double)

            RenderPathPointList = Me.GenereratePathPointList

            If RenderPathPointList.Count = 0 Then Return Nothing

            'ADD STATIONS TO RENDER PATH POINT LIST 
            RenderPathStations.Add(0.0)


            For i As Integer = 1 To RenderPathPointList.Count - 1

                RenderPathStations.Add(RenderPathStations(i - 1) + GeometryHelpers.Node_DistancePlan(RenderPathPointList(i - 1), RenderPathPointList(i)))

            Next

            For i As Integer = 0 To RenderPathStations.Count - 1


                'ADD PATH ELEVATION POINTS
                RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


            Next

            'HANDLE WITH VERTICAL PROFILES

            If Me.UseVerticalProfiles = True Then
                For Each aVertical As VerticalAlignments.VerticalAlignment In Me.VerticalProfiles
                    For Each aPI As VerticalAlignments.VerticalAlignmentLine In aVertical.Lines
                        If aPI.TYPE_GENERAL = 0 Then
                            If Not exactOffset Then
                                Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aPI.StartPoint.Station)
                                Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aPI.EndPoint.Station)
                            Else
                                ' CInt rounds to the nearest integer, with halves going to the
                                ' even value, and the count is raised to at least 1. Example: a
                                ' line from 100 to 125 with ResInterval 10 gives 2.5, which rounds
                                ' to 2, so samples fall at 100, 112.5 and 125. ResInterval must be
                                ' positive, because zero makes the quotient infinite and CInt then
                                ' throws.
                                Dim numOfSegments As Integer = CInt((aPI.EndPoint.Station - aPI.StartPoint.Station) / ResInterval)
                                numOfSegments = Math.Max(numOfSegments, 1)
                                For i As Integer = 0 To numOfSegments
                                    Dim aSTATION As Double = aPI.StartPoint.Station + i * (aPI.EndPoint.Station - aPI.StartPoint.Station) / numOfSegments
                                    ' The last sample uses the exact end station, so accumulated
                                    ' rounding cannot shift it and the duplicate check in
                                    ' InsertStationPointIfApplicable still recognises it.
                                    If i = numOfSegments Then
                                        aSTATION = aPI.EndPoint.Station
                                    End If
                                    Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aSTATION)
                                Next
                            End If
                        Else
                            ' Lines with TYPE_GENERAL other than 0 are always sampled at the
                            ' interval, whatever exactOffset is.
                            Dim numOfSegments As Integer = CInt((aPI.EndPoint.Station - aPI.StartPoint.Station) / ResInterval)
                            numOfSegments = Math.Max(numOfSegments, 1)
                            For i As Integer = 0 To numOfSegments
                                Dim aSTATION As Double = aPI.StartPoint.Station + i * (aPI.EndPoint.Station - aPI.StartPoint.Station) / numOfSegments
                                If i = numOfSegments Then
                                    aSTATION = aPI.EndPoint.Station
                                End If
                                Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aSTATION)
                            Next
                        End If
                    Next
                Next

                'INTERPOLATE FOR VERTICAL PIs
                For i As Integer = 0 To RenderPathStations.Count - 1


                    'ADD PATH ELEVATION POINTS
                    RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


                Next
            End If


            'HANDLE WITH CONSTRUCTION SECTIONS STATIONS DEFINITION
            For Each aConstSection As ConstructionSection In Me.ConstructionSections

                ' As in the first overload, only sections with STATION_DEF equal to 1 contribute
                ' STATION1 and STATION2.
                If aConstSection.STATION_DEF = 1 Then

                    Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aConstSection.STATION1)

                    Me.InsertStationPointIfApplicable(RenderPathStations, RenderPathPointList, aConstSection.STATION2)
                End If

            Next

            'INTERPOLATE FOR CONSTRUCTION SECTIONS STATIONS DEFINITION
            For i As Integer = 0 To RenderPathStations.Count - 1


                'ADD PATH ELEVATION POINTS
                RenderPathPointList(i) = New SlabReinforcement.SlabPoint With {.X = RenderPathPointList(i).X, .Y = RenderPathPointList(i).Y, .Z = Me.GetElevationAtStationX(RenderPathStations(i))}


            Next


            'SET RIGHT OFFSET
            If Not RIGHTOFFSETOFPATH = 0.0 Then RenderPathPointList = GeometryHelpers.Offset_NodePathXYplane(RenderPathPointList, RIGHTOFFSETOFPATH, True)

            ' The offset, when nonzero, is applied after all elevations are final, so the offset
            ' path carries the densified Z values.
            Return RenderPathPointList

        End Function


        ''' <summary>
        ''' Requires STATIONLIST to be ascending and index-aligned with PATHPOINTLIST. It finds the
        ''' segment containing ASTATION and builds a node ASTATION minus the segment's start station
        ''' along it with Find_NodeBetweenNodes3D. The node and its station are inserted at the same
        ''' position in both lists, and POINT_INDEX receives that position. Returns False, leaving
        ''' POINT_INDEX unassigned, when the station list is empty, the station lies at or outside
        ''' the ends, or the exact Double value is already present.
        ''' </summary>
        Public Function InsertStationPointIfApplicable(ByRef STATIONLIST As List(Of Double), ByRef PATHPOINTLIST As List(Of SlabReinforcement.SlabPoint), ByRef ASTATION As Double, Optional ByRef POINT_INDEX As Integer = -1) As Boolean

            If STATIONLIST Is Nothing Then Return False
            If STATIONLIST.Count = 0 Then Return False

            Dim start_sta As Double = STATIONLIST(0), end_sta As Double = STATIONLIST(STATIONLIST.Count - 1)

            If ASTATION <= start_sta Then Return False
            If ASTATION >= end_sta Then Return False
            If STATIONLIST.Contains(ASTATION) Then Return False

            Dim index As Integer = 0

            For i As Integer = 0 To STATIONLIST.Count - 1
                If STATIONLIST(i) > ASTATION Then
                    ' ASTATION is strictly between the end stations, so a larger station always
                    ' exists and i is at least 1, keeping index in range. Example: with stations
                    ' 0, 5 and 11 and ASTATION 8, index is 1, dis is 3, and 8 is inserted at
                    ' position 2.
                    index = i - 1
                    Exit For
                End If
            Next

            'INSERT PROPER NODE
            Dim aNode As New SlabReinforcement.SlabPoint
            Dim dis As Double = ASTATION - STATIONLIST(index)
            GeometryHelpers.Find_NodeBetweenNodes3D(PATHPOINTLIST(index), PATHPOINTLIST(index + 1), dis, aNode, False)
            index += 1
            PATHPOINTLIST.Insert(index, aNode)
            STATIONLIST.Insert(index, ASTATION)

            'RETURN LOCATION VAR
            POINT_INDEX = index


            Return True

        End Function

        ''' <summary>
        ''' Same clamp-and-interpolate lookup as GetElevationWithoutVerticalProfiles, but on each
        ''' point's Chainage instead of Z. It returns 0.0 when there are fewer than two points.
        ''' </summary>
        Public Function GetQuickGroundElevation(ByRef aSTATION As Double) As Double

            If Me.Points.Count > 1 Then
                If aSTATION <= Me.Points(0).StationX Then Return Me.Points(0).Chainage
                Dim last_index As Integer = Me.Points.Count - 1
                If aSTATION >= Me.Points(last_index).StationX Then Return Me.Points(last_index).Chainage
                For i As Integer = 0 To last_index - 1
                    If (Not aSTATION < Me.Points(i).StationX) And ((Not aSTATION > Me.Points(i + 1).StationX)) Then Return GeometryHelpers.Find_VALinBetweenX(aSTATION, Me.Points(i).StationX, Me.Points(i).Chainage, Me.Points(i + 1).StationX, Me.Points(i + 1).Chainage)
                Next
            End If

            Return 0.0

        End Function

        ''' <summary>
        ''' Finds the station of a Station object and stores it in Station.Offset, possibly moving
        ''' PointOfRef. The default is the projection of PointOfRef. For GENERAL_SHAPE_TYPE 2, the
        ''' station is taken at the intersection of the station outline with the path that lies
        ''' nearest the path start. For type 1 it is taken at the averaged outline position. Other
        ''' types keep the plain projection.
        ''' </summary>
        Public Function GetSetStationXpos(ByRef Station As Station) As Double


            'FIND STATION
            Dim result As Double = Me.GetNodeStationAtProjection(Station.PointOfRef)
            Station.Offset = result
            ' The full zero-offset path is used so intersections are tested against every inserted
            ' vertex, not just the plan vertices.
            Dim PathPointList As List(Of SlabReinforcement.SlabPoint) = Me.GenerateFullPathPointListWithElevations(0.0)

            Dim StationNodes As List(Of SlabReinforcement.SlabPoint) = Station.GenerateNodes()

            Select Case Station.GENERAL_SHAPE_TYPE

                Case 2

                    If StationNodes Is Nothing = False Then

                        Dim InterSectionNodesCollection As New List(Of SlabReinforcement.SlabPoint)
                        For i As Integer = 0 To StationNodes.Count - 2
                            For j As Integer = 0 To PathPointList.Count - 2
                                Dim IntersectionNode As New SlabReinforcement.SlabPoint
                                If GeometryHelpers.LineSegmentsIntesect(StationNodes(i), StationNodes(i + 1), PathPointList(j), PathPointList(j + 1), IntersectionNode) = True Then
                                    InterSectionNodesCollection.Add(IntersectionNode.Clone())
                                End If
                            Next
                        Next

                        ' When the outline never crosses the path, the initial projection stays in
                        ' Offset and is returned at the end.
                        If InterSectionNodesCollection Is Nothing = False AndAlso InterSectionNodesCollection.Count > 0 Then
                            Dim MinStation As Double = Me.GetNodeStationAtProjection(InterSectionNodesCollection(0))
                            Dim minIndex As Integer = 0

                            If InterSectionNodesCollection.Count > 1 Then
                                For i As Integer = 1 To InterSectionNodesCollection.Count - 1
                                    Dim currentStation As Double = Me.GetNodeStationAtProjection(InterSectionNodesCollection(i))
                                    If currentStation < MinStation Then
                                        minIndex = i
                                        MinStation = currentStation
                                    End If
                                Next
                            End If


                            Station.PointOfRef = InterSectionNodesCollection(minIndex).Clone()
                            Station.Offset = MinStation
                            Return MinStation
                        End If
                    End If

                Case 1

                    ' StationNodes must be non-empty here. The last node is excluded from the
                    ' average. Example: nodes (0,0), (4,0), (4,2), (0,2) and (0,0) average the
                    ' first four to (2,1).
                    Dim nodeAVG As SlabReinforcement.SlabPoint = StationNodes(0).Clone()

                    Dim count As Integer = 1
                    For i As Integer = 1 To StationNodes.Count - 2
                        count += 1
                        nodeAVG.X += StationNodes(i).X
                        nodeAVG.Y += StationNodes(i).Y
                    Next


                    nodeAVG.X *= (1.0 / count) '(n + 1) NODES
                    nodeAVG.Y *= (1.0 / count) '(n + 1) NODES


                    ' The original reference Z is kept, so only the plan position moves before
                    ' re-projecting.
                    nodeAVG.Z = Station.PointOfRef.Z
                    Station.PointOfRef = nodeAVG.Clone()
                    result = Me.GetNodeStationAtProjection(Station.PointOfRef)
                    Station.Offset = result

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Adds a new alignment point at aSTATION. It returns False when GetNodeAtStationX finds no
        ''' node, when the node exactly matches an existing point, or when the station is not
        ''' strictly between two existing stations. Example: with stations 0, 50 and 80, station 60
        ''' is inserted at index 2. StationX values of the later points are left unchanged.
        ''' </summary>
        Public Function InsertNodeAtStationX(ByRef aSTATION As Double) As Boolean

            'GET NODE
            Dim aNode As SlabReinforcement.SlabPoint = Me.GetNodeAtStationX(aSTATION)
            If aNode Is Nothing Then Return False


            'CHECK FOR MATCHING STATION
            If Me.GetMatchingExactNodePointIndex(aNode) >= 0 Then Return False

            'FIND RELEVANT STATIONS
            For i As Integer = 1 To Me.Points.Count - 1


                'CHECK IF STATION WITHIN THESE POINTS
                If aSTATION > Me.Points(i - 1).StationX And aSTATION < Me.Points(i).StationX Then

                    'INSERT NODE & STATION
                    Dim PP As New AlignmentPoint
                    PP.Point = aNode.Clone
                    ' The new point takes its Shape from the following point, the end of the
                    ' segment being split, and its Chainage is interpolated between the two
                    ' neighbours.
                    PP.Shape = Me.Points(i).Shape

                    PP.StationX = aSTATION

                    PP.Chainage = GeometryHelpers.Find_VALinBetweenX(aSTATION, Me.Points(i - 1).StationX, Me.Points(i - 1).Chainage, Me.Points(i).StationX, Me.Points(i).Chainage)

                    Me.Points.Insert(i, PP)

                    Return True

                End If

            Next

            Return False

        End Function

    End Class


End Module
