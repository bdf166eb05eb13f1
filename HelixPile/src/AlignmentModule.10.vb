Imports System.Math

Partial Module AlignmentModule
    Partial Public Class AligmentBuilder
        ''' <summary>
        ''' Builds candidate subway lines that follow the base alignment, then lets the user choose
        ''' which of them are added to b.Alignments. It first densifies a and makes up to two offset
        ''' copies. Next it finds the nearest station options to each copy's ends and routes between
        ''' them over the road network with getnextpoint. Routes are kept only if they end within
        ''' the maximum station spacing. e is the search radius around line ends, d and f feed the
        ''' routing and radius steps, and l sets the depth.
        ''' </summary>
        Public Shared Sub CreateSubwayAlignmentsNearAligment2(ByRef a As Alignment, ByRef b As CountryLookup.ProjectModel, Optional c As Double = 0, Optional d As Double = 100, Optional e As Double = 200, Optional f As Double = 200, Optional g As Double = 500, Optional h As Double = 1500, Optional i As Boolean = False, Optional j As Double = -1, Optional k As Integer = 0, Optional l As Double = 30)
            Dim m As Alignment = a.Clone(True)
            m.Points.Clear()
            Dim n As New List(Of AlignmentPoint)
            ' A point with Shape 1 is turned into arc points only when it has a predecessor and a
            ' Shape 1 successor; o stops at Count-3, so o-1 and o+1 are always valid. Every other
            ' point is copied unchanged.
            For o = 0 To a.Points.Count - 1
                If a.Points(o).Shape = 1 Then
                    If o < a.Points.Count - 2 And o > 0 Then
                        If a.Points(o + 1).Shape = 1 Then
                            Dim arcs As List(Of SlabReinforcement.SlabPoint) = Alignment.ArcPoints(a.Points(o - 1).Point, a.Points(o + 1).Point, a.Points(o).Point, 1, BinaryResources.GetInt(42))
                            ' All arc points except the last are added. o is then advanced so the
                            ' following point is not copied on its own.
                            For p = 0 To arcs.Count - 2
                                m.AddPoint(arcs(p), 0)
                            Next
                            o = o + 1
                        Else
                            m.AddPoint(a.Points(o).Point, 0)
                        End If
                    Else
                        m.AddPoint(a.Points(o).Point, 0)
                    End If
                Else
                    m.AddPoint(a.Points(o).Point, 0)
                End If
            Next
            ' Because a is passed ByRef, the caller's alignment is replaced by the densified
            ' clone.
            a = m.Clone(True)
            For i0 = 0 To b.Alignments.Count - 1
                If b.Alignments(i0).Name = "" Then
                Else : End If

            Next
            Dim alignments As New List(Of Alignment)

            Dim minPoint2 As New SlabReinforcement.SlabPoint
            Dim maxPoint2 As New SlabReinforcement.SlabPoint
            Dim AllPointsAreOutput As New List(Of Integer)
            ' w is the largest allowed gap between stations and x the smallest. w later decides
            ' whether a route ended close enough to its target station.
            Dim w As Double = b.StationSettings.MaxDistanceBetweenStations
            Dim x As Double = b.StationSettings.MinDistanceBetweenStations
            Dim stationpoints As New List(Of StationPlanning.StationCandidate)
            Dim st1 As New List(Of StationPlanning.StationCandidate)
            Dim st2 As New List(Of StationPlanning.StationCandidate)
            Dim p1 As New List(Of SlabReinforcement.SlabPoint)
            Dim p2 As New List(Of SlabReinforcement.SlabPoint)
            Dim po1 As New List(Of List(Of Double))
            Dim po2 As New List(Of List(Of Double))

            ' p1 collects one start point per candidate alignment, so its count sets how many
            ' alignments the station search below covers. p2 does the same for end points.
            p1.Add(a.Points(0).Point)
            p2.Add(a.Points(a.Points.Count - 1).Point)

            alignments.Add(a.Clone(True))
            ' Side points are taken from the line between the first and last points. Two shifted
            ' copies of the alignment are added only when the call returns the expected number of
            ' points.
            Dim parlels As List(Of SlabReinforcement.SlabPoint) = get_parallel_points(a.Points(0).Point, a.Points(a.Points.Count - 1).Point, x / BinaryResources.GetDouble(11))
            If parlels.Count = BinaryResources.GetInt(15) Then
                p1.Add(parlels(0))
                p1.Add(parlels(1))
                p2.Add(parlels(2))
                p2.Add(parlels(BinaryResources.GetInt(2)))
                alignments.Add(a.Clone(True))
                alignments.Add(a.Clone(True))
                Dim x1 As New List(Of Double)
                Dim x2 As New List(Of Double)
                ' Each copy is shifted by the vector from the original start point to one side
                ' point. For example, with the start at (0,0) and the side point at (0,50), every
                ' point of copy 1 moves up by 50; alignments(0) stays unshifted.
                Dim x_ = parlels(0).X - p1(0).X
                Dim y_ = parlels(0).Y - p1(0).Y
                Dim x1_ = parlels(1).X - p1(0).X
                Dim y1_ = parlels(1).Y - p1(0).Y

                x1.Add(x_)
                x1.Add(x1_)
                x2.Add(y_)
                x2.Add(y1_)

                For alignmentno = 1 To alignments.Count - 1
                    For no = 0 To alignments(alignmentno).Points.Count - 1
                        alignments(alignmentno).Points(no).Point.X = alignments(alignmentno).Points(no).Point.X + x1(alignmentno - 1)
                        alignments(alignmentno).Points(no).Point.Y = alignments(alignmentno).Points(no).Point.Y + x2(alignmentno - 1)
                    Next

                Next

            End If

            ' For each candidate alignment, lists the station options whose first segment's
            ' reference point lies within e of the alignment's start (listpoints) or end
            ' (listpoints2). Each entry is a pair of option index and distance.
            For no1 = 0 To p1.Count - 1
                minPoint2 = alignments(no1).Points(0).Point
                maxPoint2 = alignments(no1).Points(alignments(no1).Points.Count - 1).Point
                Dim listpoints As New List(Of List(Of Double))
                Dim listpoints2 As New List(Of List(Of Double))
                For no = 0 To b.StationSettings.StationOptions.Count - 1
                    Dim p5 = b.StationSettings.StationOptions(no).Segments(0).PointOfRef
                    If GeometryHelpers.Node_Distance(minPoint2, p5) <= e Then
                        Dim d1 = GeometryHelpers.Node_Distance(minPoint2, p5)
                        Dim x1 = New List(Of Double)
                        x1.Add(no)
                        x1.Add(d1)
                        listpoints.Add(x1)

                    End If
                    If GeometryHelpers.Node_Distance(maxPoint2, p5) <= e Then
                        Dim d1 = GeometryHelpers.Node_Distance(maxPoint2, p5)
                        Dim x1 = New List(Of Double)
                        x1.Add(no)
                        x1.Add(d1)
                        listpoints2.Add(x1)
                    End If
                Next
                ' Exchange sort on the distance entry, in ascending order, so element 0 is the
                ' nearest option. For example, distances 120, 40, 90 end up as 40, 90, 120.
                For no = 0 To listpoints.Count - 1
                    For no2 = no To listpoints.Count - 1
                        If listpoints(no)(1) > listpoints(no2)(1) Then
                            Dim x1 = New List(Of Double)
                            x1.Add(listpoints(no)(0))
                            x1.Add(listpoints(no)(1))
                            listpoints(no) = listpoints(no2)
                            listpoints(no2) = x1
                        End If
                    Next
                Next
                For no = 0 To listpoints2.Count - 1
                    For no2 = no To listpoints2.Count - 1
                        If listpoints2(no)(1) > listpoints2(no2)(1) Then
                            Dim x1 = New List(Of Double)
                            x1.Add(listpoints2(no)(0))
                            x1.Add(listpoints2(no)(1))
                            listpoints2(no) = listpoints2(no2)
                            listpoints2(no2) = x1
                        End If
                    Next
                Next
                ' A start and end station are recorded only when both ends found one, so st1, st2,
                ' po1 and po2 always grow together.
                If listpoints.Count > 0 And listpoints2.Count > 0 Then

                    po1.Add(listpoints(0))
                    po2.Add(listpoints2(0))
                    st1.Add(b.StationSettings.StationOptions(CInt(listpoints(0)(0))))
                    st2.Add(b.StationSettings.StationOptions(CInt(listpoints2(0)(0))))
                End If
            Next

            Dim removeInts As New List(Of Integer)
            Dim removeinduvidualPoints As New List(Of Double)
            Dim removeintervalPoints As New List(Of Alignment)
            ' With no station pair, nothing is built and b.Alignments is left unchanged.
            If st1.Count < 1 Or st2.Count < 1 Then

            Else
                ' For each recorded pair, routing is repeated until outerTries reaches its limit.
                ' Distinct routes found in these passes are gathered in alig2.
                For no22 = 0 To po1.Count - 1
                    Dim alig2 = New List(Of Alignment)
                    Dim stationtrans2 As New List(Of Integer)
                    Dim stationsareprepared As Integer = 0
                    Dim stationspreparedinteger As New List(Of Integer)
                    Dim error2, error3 As Boolean
                    error2 = True
                    error3 = True
                    Dim outerTries As Integer = 1
                    While error3
                        outerTries = outerTries + 1
                        If outerTries >= BinaryResources.GetInt(76) Then error3 = False
                        Dim lines2 = New List(Of Integer)
                        Dim points2 = New List(Of AlignmentPoint)

                        Dim myintervalsPoints As New List(Of AlignmentPoint)

                        Dim a3 As Alignment = alignments(no22).Clone(True)
                        a3.Points.Clear()
                        Dim last2 = st2(no22).Segments(0).PointOfRef
                        Dim newpoints2 As New List(Of SlabReinforcement.SlabPoint)
                        Dim stationtransfer As New List(Of Integer)
                        Dim staionBeforeDoAny As Boolean
                        staionBeforeDoAny = False
                        newpoints2.Add(st1(no22).Segments(0).PointOfRef)

                        ' getnextpoint extends newpoints2 from the start station toward the end
                        ' station over the road network. Its return value says whether to call
                        ' again; the inner loop stops when it returns False or after a fixed
                        ' number of calls.
                        error2 = getnextpoint(b.RoadProject.OutputRoads, newpoints2, st2(no22).Segments(0).PointOfRef, lines2, stationspreparedinteger, stationtransfer, stationtrans2, stationsareprepared, alignments(no22), error2, staionBeforeDoAny, e, d, True)
                        Dim innerTries As Integer = 0
                        While error2
                            innerTries = innerTries + 1
                            error2 = getnextpoint(b.RoadProject.OutputRoads, newpoints2, st2(no22).Segments(0).PointOfRef, lines2, stationspreparedinteger, stationtransfer, stationtrans2, stationsareprepared, alignments(no22), error2, staionBeforeDoAny, e, d, True)
                            If innerTries >= BinaryResources.GetInt(41) Then error2 = False

                        End While
                        stationtrans2.Add(stationsareprepared)
                        ' A route is kept only if it has more than two points and its last point
                        ' lies within w of the end station.
                        If newpoints2.Count > 2 And GeometryHelpers.Node_Distance(newpoints2(newpoints2.Count - 1), st2(no22).Segments(0).PointOfRef) <= w = True Then
                            For no = 0 To newpoints2.Count - 1
                                Dim p4 As New AlignmentPoint
                                p4.Point.X = newpoints2(no).X
                                p4.Point.Y = newpoints2(no).Y
                                points2.Add(p4)

                            Next
                            a3.Points = points2

                            ' When staionBeforeDoAny stays False, the route is compared with the
                            ' routes already kept. It counts as present when its X at its final
                            ' index equals the X at that index of an earlier route with at least
                            ' as many points; only routes not present are added.
                            If staionBeforeDoAny <> True Then
                                Dim areyousurenewpoints As Boolean = False
                                For no = 0 To alig2.Count - 1
                                    If points2.Count <= alig2(no).Points.Count Then
                                        For no2 = 0 To points2.Count - 1
                                            If points2(no2).Point.X = alig2(no).Points(no2).Point.X = True Then
                                                If no2 = points2.Count - 1 Then areyousurenewpoints = True
                                            End If
                                        Next
                                    End If
                                Next
                                If areyousurenewpoints <> True Then
                                    alig2.Add(a3.Clone(True))
                                End If
                            End If

                        End If

                    End While
                    ' createeveryaligment returns the kept routes plus trimmed copies limited to
                    ' their stretches near this base alignment. The distance it uses is d divided
                    ' by a resource value.
                    Dim bs As List(Of Alignment) = createeveryaligment(alig2, alignments(no22), d / BinaryResources.GetDouble(92))
                    If bs IsNot Nothing Then
                        For no = 0 To bs.Count - 1
                            If bs(no).Points.Count > 1 Then
                                ' Each returned route that ends within w of the end station is
                                ' turned into a stationed line. distance_s_n is stored beside it,
                                ' and removeInts records which station pair (no22) it came from,
                                ' index for index.
                                If GeometryHelpers.Node_Distance(bs(no).Points(bs(no).Points.Count - 1).Point, st2(no22).Segments(0).PointOfRef) <= w = True Then
                                    Dim distance_s_n As Double = BinaryResources.GetDouble(8)
                                    Dim alig2_ = CreateSubwayAligmentStations(st1(no22), st2(no22), po1(no22)(0), po2(no22)(0), bs(no), b, distance_s_n, c, d / BinaryResources.GetDouble(92), e, f, g, h, True, no)
                                    removeintervalPoints.Add(alig2_)
                                    removeinduvidualPoints.Add(distance_s_n)

                                    removeInts.Add(no22)
                                End If

                            End If
                        Next

                    End If

                Next
                Dim AllPointsAreOutput2 As New List(Of Boolean)
                Dim stationtrans As New List(Of Integer)
                Dim stationstransNode As New List(Of String)
                Dim printtheroad As New List(Of Alignment)
                ' Every result point is placed at depth -l; for example, l = 30 gives Z = -30.
                For i88 = 0 To removeintervalPoints.Count - 1
                    For i99 = 0 To removeintervalPoints(i88).Points.Count - 1
                        removeintervalPoints(i88).Points(i99).Point.Z = -l
                    Next
                Next
                ' optimizeSubwayLine sets r8 for each line. The lists built here stay parallel by
                ' index with printtheroad, and the selection below depends on that.
                For i88 = 0 To removeintervalPoints.Count - 1
                    Dim r8 As Boolean = False
                    optimizeSubwayLine(removeintervalPoints(i88), r8, f)
                    printtheroad.Add(removeintervalPoints(i88).Clone(True))
                    stationtrans.Add(removeintervalPoints(i88).Stations.Count)
                    stationstransNode.Add(removeintervalPoints(i88).Name)
                    If r8 Then
                        AllPointsAreOutput2.Add(True)
                    Else
                        AllPointsAreOutput2.Add(False)
                    End If

                Next
                ' The dialog receives the parallel lists, and its FRM_checked flags pick which
                ' lines are cloned into b.Alignments.
                Dim bb As New HelixPile.FRM_SubwayOptimizationGeneratedLines(removeinduvidualPoints, stationtrans, stationstransNode, AllPointsAreOutput2)
                For i2 = 0 To bb.FRM_checked.Count - 1
                    If bb.FRM_checked(i2) Then
                        b.Alignments.Add(printtheroad(i2).Clone(True))
                        ' The colour follows the source pair index: 0 gives orange, 1 and 2 give
                        ' yellow, and any other index keeps the colour carried by the clone.
                        Select Case removeInts(i2)
                            Case 0
                                b.Alignments(b.Alignments.Count - 1).MyColor = Color.Orange
                            Case 1
                                b.Alignments(b.Alignments.Count - 1).MyColor = Color.Yellow
                            Case 2
                                b.Alignments(b.Alignments.Count - 1).MyColor = Color.Yellow
                        End Select

                        ' Name and TAG both take the name the line had after optimizeSubwayLine
                        ' ran.
                        b.Alignments(b.Alignments.Count - 1).Name = stationstransNode(i2)
                        b.Alignments(b.Alignments.Count - 1).TAG = stationstransNode(i2)
                    End If
                Next

                For i2 = 0 To b.Alignments.Count - 1
                    If b.Alignments(i2).Name.Contains("") Then

                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Walks the interior points and keeps only those whose angle lies outside an open
        ''' interval. The angle is measured at the point, between the last kept point and the next
        ''' point, and reduced modulo a resource value. The first and last points are always kept,
        ''' and the thinned list goes to a2. The radius analysis is run on a with radius c; this
        ''' method never sets b itself, so b changes only through that call.
        ''' </summary>
        Public Shared Sub optimizeSubwayLine(ByRef a As Alignment, ByRef b As Boolean, Optional c As Double = 200)
            Dim p4 As New List(Of AlignmentPoint)
            p4.Add(a.Points(0).Clone())
            Dim a2 = a.Clone(True)
            For i = 1 To a.Points.Count - 2
                Dim pi = GeometryHelpers.FindAngle_From3Points(a.Points(i).Point, p4(p4.Count - 1).Point, a.Points(i + 1).Point) Mod BinaryResources.GetDouble(397)
                If pi > BinaryResources.GetDouble(3053) And pi < BinaryResources.GetDouble(3054) Then
                Else : p4.Add(a.Points(i).Clone())
                End If
            Next
            p4.Add(a.Points(a.Points.Count - 1).Clone())
            a2.Points = p4
            FRM_RadiusAnalysis.CalculateForInduvidualPoints(a, c, b, BinaryResources.GetDouble(324), BinaryResources.GetDouble(1642))
        End Sub
        ''' <summary>
        ''' For each route in a, collects the indices of points within c of the base alignment b. A
        ''' point counts if it is within c of a segment's ProjectPointToLine image or of either end
        ''' of that segment. The route's last index is appended if missing. The result starts with
        ''' clones of every input route, followed by a trimmed copy of each.
        ''' </summary>
        Public Shared Function createeveryaligment(ByRef a As List(Of Alignment), ByRef b As Alignment, Optional c As Double = 100)
            Dim a2 As New List(Of Alignment)
            Dim alllists As New List(Of List(Of Integer))
            Dim alllistb As New List(Of Integer())
            For i = 0 To a.Count - 1
                alllists.Add(New List(Of Integer))
                For i2 = 0 To a(i).Points.Count - 1
                    ' An index is added only once, even if several segments of b are near it, so
                    ' each list stays ascending without repeats.
                    For i1 = 1 To b.Points.Count - 1
                        Dim p2 = ProjectPointToLine(b.Points(i1 - 1).Point, b.Points(i1).Point, a(i).Points(i2).Point)
                        If GeometryHelpers.Node_Distance(p2, a(i).Points(i2).Point) <= c = True Or GeometryHelpers.Node_Distance(b.Points(i1 - 1).Point, a(i).Points(i2).Point) <= c = True Or GeometryHelpers.Node_Distance(b.Points(i1).Point, a(i).Points(i2).Point) <= c = True Then
                            Dim sameInt As Boolean = True
                            For i3 = 0 To alllists(i).Count - 1
                                If alllists(i)(i3) = i2 Then
                                    sameInt = False
                                End If
                            Next
                            If sameInt Then
                                alllists(i).Add(i2)

                            End If
                        End If
                    Next
                Next
                If alllists.Count > 0 Then
                    If alllists(i).Count > 0 Then
                        If alllists(i)(alllists(i).Count - 1) <> a(i).Points.Count - 1 Then
                            alllists(i).Add(a(i).Points.Count - 1)
                        End If
                    End If
                End If

            Next
            For i = 0 To a.Count - 1
                a2.Add(a(i).Clone(True))
            Next
            ' A point is kept when its index is the first in the list, or when both of its list
            ' neighbours are adjacent indices; the final list entry is never kept itself. ar
            ' records the largest gap to the previous index. For example, indices 0,1,2,5,6,9 keep
            ' 0 and 1, skip 2, 5 and 6, and give ar = 3.
            For i = 0 To alllists.Count - 1
                Dim ar As Integer = 0
                Dim kj77 As New List(Of AlignmentPoint)
                For i2 = 0 To alllists(i).Count - 2
                    If i2 > 0 Then
                        Dim integerd = Abs(alllists(i)(i2) - alllists(i)(i2 - 1))
                        Dim integerd2 = Abs(alllists(i)(i2) - alllists(i)(i2 + 1))
                        If integerd >= ar Then
                            ar = integerd
                        End If
                        If integerd > 1 Or integerd2 > 1 Then
                            Continue For
                        End If
                    End If

                    Dim p4 As New AlignmentPoint
                    Dim p5 As New SlabReinforcement.SlabPoint
                    p5 = a(i).Points(alllists(i)(i2)).Point.Clone
                    p4.Point = p5
                    kj77.Add(p4)
                Next
                ' The trimmed copy is added only when the largest gap stays below a resource
                ' limit. With fewer than two list entries, the copy has no points.
                If ar < BinaryResources.GetInt(26) Then
                    Dim area1 = a(i).Clone(True)
                    area1.Points = kj77
                    a2.Add(area1)
                End If

            Next

            Return a2
        End Function
        ''' <summary>
        ''' Returns True as soon as one segment of b passes two tests for the first and last points
        ''' of road segment a, using X and Y only. First, each end must lie closer to both segment
        ''' endpoints than the segment is long. Second, each end must be no farther than c from its
        ''' ProjectPointToLine image on that segment. Otherwise it returns False, including when b
        ''' has fewer than two points.
        ''' </summary>
        Public Shared Function ManageExceptionsForAligment(ByRef a As RoadNetwork.RoadSegment, ByRef b As Alignment, Optional c As Double = 200) As Object
            For i22 = 1 To b.Points.Count - 1
                Dim p4 As New SlabReinforcement.SlabPoint
                p4.X = a.Points(0).X
                p4.Y = a.Points(0).Y
                Dim p5 As New SlabReinforcement.SlabPoint
                p5.X = a.Points(a.Points.Count - 1).X
                p5.Y = a.Points(a.Points.Count - 1).Y

                Dim p2 = ProjectPointToLine(b.Points(i22 - 1).Point, b.Points(i22).Point, p4)
                Dim p3 = ProjectPointToLine(b.Points(i22 - 1).Point, b.Points(i22).Point, p5)

                Dim d5 = Math.Abs(GeometryHelpers.Node_Distance(p4, p2))
                Dim d7 = Math.Abs(GeometryHelpers.Node_Distance(p5, p3))
                Dim d6 = GeometryHelpers.Node_Distance(b.Points(i22).Point, p4)
                Dim d63 = GeometryHelpers.Node_Distance(b.Points(i22 - 1).Point, p4)
                Dim d62 = GeometryHelpers.Node_Distance(b.Points(i22).Point, b.Points(i22 - 1).Point)
                Dim dy3 = GeometryHelpers.Node_Distance(b.Points(i22).Point, p5)
                Dim dy2 = GeometryHelpers.Node_Distance(b.Points(i22 - 1).Point, p5)
                ' Example: the segment (0,0)-(100,0) has length 100. An end at (20,30) is about 36
                ' from (0,0) and 85 from (100,0), so it passes the first test. An end at (150,0)
                ' is 150 from (0,0), so it fails.
                If d6 < d62 And d63 < d62 And dy3 < d62 And dy2 < d62 Then
                    If d5 <= c = True And d7 <= c = True Then
                        Return True
                    End If
                End If

            Next
            Return False
        End Function

    End Class
End Module
