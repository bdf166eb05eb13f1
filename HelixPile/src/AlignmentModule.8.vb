' Builds candidate subway alignments between station candidates.
' GenerateAllAlignmentsFromCandidate takes each ordered pair of distinct candidates and each pair
' of their road references. It asks StationsConnectionCheck which end order connects them, and
' GetNodesFromRoads fetches the route points. Each non-empty route is stored as an AligmentBuilder
' in project.AlignmentBuilders, and SimplyfyData then removes duplicates. GenerateAlignments or
' genereateAligmentsForGivenStation read those builders back through connection sets into
' Alignment objects with Station entries, and pass each one to the radius analysis form.
' GeneratePointListFromGenStation does the same pairing for one candidate against a list, but
' returns only the raw point lists.
Imports DeepEx.GeometryOperations

Partial Module AlignmentModule
    Partial Public Class AligmentBuilder

        ''' <summary>
        ''' Pairs one candidate against every entry of candidates and returns a list of point lists,
        ''' one per accepted road pair. Nothing is written to the project. Entries may be empty
        ''' lists, because GetNodesFromRoads returns an empty list rather than Nothing when no route
        ''' is found.
        ''' </summary>
        Public Shared Function GeneratePointListFromGenStation(ByRef project As CountryLookup.ProjectModel, ByRef candidates As List(Of StationPlanning.StationCandidate), ByRef candidate As StationPlanning.StationCandidate)
            Dim ret As New List(Of NodeTools.Node)
            Dim rl As New List(Of Alignment)

            Dim ret2 As New List(Of List(Of SlabReinforcement.SlabPoint))
            Dim rl2 As New List(Of List(Of Integer))
            ' The same candidate passed as both an entry and the argument is not skipped, so it is
            ' also paired with itself.
            For Each an In candidates
                Dim al As New Alignment
                Dim riov As New List(Of AlignmentPoint)
                For j = 0 To an.RoadRefs.Count - 1
                    For j2 = 0 To candidate.RoadRefs.Count - 1
                        ' Nodes, Obstacles and Segments are indexed by the RoadRefs position, so
                        ' each must have at least RoadRefs.Count entries on both candidates. Only
                        ' results 1 and 3 produce a route; any other value skips the pair.
                        Select Case CInt(StationsConnectionCheck(an.Nodes(j), an.Obstacles(j), candidate.Nodes(j2), candidate.Obstacles(j2), an.RoadRefs(j), candidate.RoadRefs(j2), BinaryResources.GetDouble(476), BinaryResources.GetDouble(871), BinaryResources.GetDouble(12), BinaryResources.GetDouble(3052)))
                            Case 1
                                ' Result 1 passes the target candidate's ends in
                                ' Nodes-then-Obstacles order.
                                ret2.Add(GetNodesFromRoads(an.Nodes(j), an.Obstacles(j), candidate.Nodes(j2), candidate.Obstacles(j2), an.RoadRefs(j), candidate.RoadRefs(j2), project, an.Segments(j).PointOfRef, candidate.Segments(j2).PointOfRef))
                            Case 3
                                ' Result 3 swaps the target's ends to Obstacles-then-Nodes and
                                ' otherwise matches case 1.
                                ret2.Add(GetNodesFromRoads(an.Nodes(j), an.Obstacles(j), candidate.Obstacles(j2), candidate.Nodes(j2), an.RoadRefs(j), candidate.RoadRefs(j2), project, an.Segments(j).PointOfRef, candidate.Segments(j2).PointOfRef))

                        End Select
                    Next
                Next
                ' Second pass with this entry's ends reversed (Obstacles first), so both
                ' orientations of the source road are tried against the target.
                For j = 0 To an.RoadRefs.Count - 1
                    For j2 = 0 To candidate.RoadRefs.Count - 1
                        Select Case CInt(StationsConnectionCheck(an.Obstacles(j), an.Nodes(j), candidate.Nodes(j2), candidate.Obstacles(j2), an.RoadRefs(j), candidate.RoadRefs(j2), BinaryResources.GetDouble(476), BinaryResources.GetDouble(871), BinaryResources.GetDouble(12), BinaryResources.GetDouble(3052)))
                            Case 1
                                ret2.Add(GetNodesFromRoads(an.Obstacles(j), an.Nodes(j), candidate.Nodes(j2), candidate.Obstacles(j2), an.RoadRefs(j), candidate.RoadRefs(j2), project, an.Segments(j).PointOfRef, candidate.Segments(j2).PointOfRef))

                            Case 3
                                ret2.Add(GetNodesFromRoads(an.Obstacles(j), an.Nodes(j), candidate.Obstacles(j2), candidate.Nodes(j2), an.RoadRefs(j), candidate.RoadRefs(j2), project, an.Segments(j).PointOfRef, candidate.Segments(j2).PointOfRef))

                        End Select
                    Next
                Next
            Next
            ' Result order is: per entry, all first-pass pairs in j then j2 order, followed by all
            ' second-pass pairs.
            Return ret2

        End Function
        ''' <summary>
        ''' Fills project.AlignmentBuilders from every candidate pair when rebuild is True, then
        ''' turns the builders into alignments. With rebuild False the existing builder list is
        ''' reused as is, so it must have been built by an earlier call. stationIndex -1 builds
        ''' alignments for all station options; any other value builds them for that one station
        ''' only.
        ''' </summary>
        Public Shared Function GenerateAllAlignmentsFromCandidate(ByRef project As CountryLookup.ProjectModel, ByRef candidates As List(Of StationPlanning.StationCandidate), Optional stationIndex As Integer = -1, Optional rebuild As Boolean = True)
            Dim ret As New List(Of NodeTools.Node)
            Dim rl As New List(Of Alignment)
            Dim nw As New List(Of Alignment)

            Dim ret2 As New List(Of List(Of SlabReinforcement.SlabPoint))
            Dim rl2 As New List(Of List(Of Integer))
            ' Clearing first makes the builder list reflect only this candidate set; without it,
            ' stale builders would be deduplicated against and mixed into the new ones.
            If rebuild Then

                project.RoadProject.SelectedRoads.Clear()
                project.AlignmentBuilders.Clear()
                ' Ordered pairs are used, so both (0,1) and (1,0) are tried; for 3 candidates that
                ' is 6 pairs.
                For i = 0 To candidates.Count - 1
                    For i2 = 0 To candidates.Count - 1
                        ' A candidate is never connected to itself here.
                        If i = i2 Then Continue For
                        Dim fb = candidates(i)
                        Dim fb2 = candidates(i2)
                        Dim an As New Alignment
                        Dim riov As New List(Of AlignmentPoint)

                        ' First pass: the source road's ends go Obstacles-then-Nodes, recorded as
                        ' FirstConnectionType 1.
                        For j = 0 To fb.RoadRefs.Count - 1
                            For j2 = 0 To fb2.RoadRefs.Count - 1
                                ' The same four resource values are passed on every connection
                                ' check in this module.
                                Select Case CInt(StationsConnectionCheck(fb.Obstacles(j), fb.Nodes(j), fb2.Nodes(j2), fb2.Obstacles(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), BinaryResources.GetDouble(476), BinaryResources.GetDouble(871), BinaryResources.GetDouble(12), BinaryResources.GetDouble(3052)))

                                    Case 1
                                        Dim tattr As List(Of SlabReinforcement.SlabPoint) = GetNodesFromRoads(fb.Obstacles(j), fb.Nodes(j), fb2.Nodes(j2), fb2.Obstacles(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), project, fb.Segments(j).PointOfRef, fb2.Segments(j2).PointOfRef)

                                        ' Only non-empty routes become builders, because
                                        ' GetNodesFromRoads returns an empty list on failure.
                                        If tattr IsNot Nothing Then
                                            If tattr.Count > 0 Then
                                                Dim nw1 As New AligmentBuilder
                                                ' EndSide records which end order of the target was
                                                ' used: 0 for result 1 (Nodes first), 1 for result 3
                                                ' (Obstacles first).
                                                nw1.FirstConnectionType = 1
                                                nw1.EndSide = 0
                                                nw1.StartIndex = i
                                                nw1.EndIndex = i2
                                                ' Weight holds the source road-reference index j,
                                                ' and SecondPointIndex the target index j2.
                                                ' SimplyfyData compares both fields.
                                                nw1.Weight = j
                                                nw1.SecondPointIndex = j2
                                                nw1.ArcPoints2 = tattr
                                                project.AlignmentBuilders.Add(nw1)

                                            End If

                                        End If

                                    Case 3
                                        Dim tattr As List(Of SlabReinforcement.SlabPoint) = GetNodesFromRoads(fb.Obstacles(j), fb.Nodes(j), fb2.Obstacles(j2), fb2.Nodes(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), project, fb.Segments(j).PointOfRef, fb2.Segments(j2).PointOfRef)

                                        If tattr IsNot Nothing Then
                                            If tattr.Count > 0 Then
                                                Dim nw1 As New AligmentBuilder
                                                nw1.FirstConnectionType = 1
                                                nw1.EndSide = 1
                                                nw1.StartIndex = i
                                                nw1.EndIndex = i2
                                                nw1.Weight = j
                                                nw1.SecondPointIndex = j2
                                                nw1.ArcPoints2 = tattr
                                                project.AlignmentBuilders.Add(nw1)

                                            End If

                                        End If

                                End Select

                            Next
                        Next
                        ' Second pass with the source ends in Nodes-then-Obstacles order, recorded
                        ' as FirstConnectionType 0. Its builders follow all first-pass builders
                        ' for the same pair.
                        For j = 0 To fb.RoadRefs.Count - 1
                            For j2 = 0 To fb2.RoadRefs.Count - 1
                                Dim res As Integer = StationsConnectionCheck(fb.Nodes(j), fb.Obstacles(j), fb2.Nodes(j2), fb2.Obstacles(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), BinaryResources.GetDouble(476), BinaryResources.GetDouble(871), BinaryResources.GetDouble(12), BinaryResources.GetDouble(3052))
                                Select Case res

                                    Case 1
                                        Dim rb As New List(Of Integer)
                                        rb.Add(i)
                                        rb.Add(i2)
                                        rb.Add(res)
                                        rl2.Add(rb)
                                        Dim tattr As List(Of SlabReinforcement.SlabPoint) = GetNodesFromRoads(fb.Nodes(j), fb.Obstacles(j), fb2.Nodes(j2), fb2.Obstacles(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), project, fb.Segments(j).PointOfRef, fb2.Segments(j2).PointOfRef)

                                        If tattr IsNot Nothing Then
                                            If tattr.Count > 0 Then

                                                Dim nw1 As New AligmentBuilder
                                                ' Apart from FirstConnectionType 0, the fields are
                                                ' filled exactly as in the first pass.
                                                nw1.FirstConnectionType = 0
                                                nw1.EndSide = 0
                                                nw1.StartIndex = i
                                                nw1.EndIndex = i2
                                                nw1.Weight = j
                                                nw1.SecondPointIndex = j2
                                                nw1.ArcPoints2 = tattr
                                                project.AlignmentBuilders.Add(nw1)

                                            End If

                                        End If

                                    Case 3

                                        Dim tattr As List(Of SlabReinforcement.SlabPoint) = GetNodesFromRoads(fb.Nodes(j), fb.Obstacles(j), fb2.Obstacles(j2), fb2.Nodes(j2), fb.RoadRefs(j), fb2.RoadRefs(j2), project, fb.Segments(j).PointOfRef, fb2.Segments(j2).PointOfRef)

                                        If tattr IsNot Nothing Then
                                            If tattr.Count > 0 Then
                                                Dim nw1 As New AligmentBuilder
                                                nw1.FirstConnectionType = 0
                                                nw1.EndSide = 1
                                                nw1.StartIndex = i
                                                nw1.EndIndex = i2
                                                nw1.Weight = j
                                                nw1.SecondPointIndex = j2
                                                nw1.ArcPoints2 = tattr
                                                project.AlignmentBuilders.Add(nw1)

                                            End If

                                        End If

                                End Select

                            Next
                        Next

                    Next
                Next
                ' Deduplication keeps the first occurrence. A second-pass builder with the same
                ' indices and point count as a first-pass one is therefore dropped, and the
                ' FirstConnectionType 1 version survives.
                project.AlignmentBuilders = SimplyfyData(project.AlignmentBuilders)


            End If
            ' The interval and depth come from resources. The per-station path uses a different
            ' interval resource than the all-stations path.
            If stationIndex = -1 Then
                nw = GenerateAlignments(project, BinaryResources.GetDouble(88), BinaryResources.GetDouble(1034))
            Else
                nw = genereateAligmentsForGivenStation(project, stationIndex, BinaryResources.GetDouble(476), BinaryResources.GetDouble(1034))
            End If

            Return nw
        End Function


        ''' <summary>
        ''' Converts the four end points and two reference points into a call on the road project,
        ''' then copies the returned nodes' X, Y and Z into new SlabPoints. The result is never
        ''' Nothing: a Nothing or empty route yields an empty list, so callers test Count to detect
        ''' failure.
        ''' </summary>
        Public Shared Function GetNodesFromRoads(ByRef start1 As SlabReinforcement.SlabPoint, ByRef end1 As SlabReinforcement.SlabPoint, ByRef start2 As SlabReinforcement.SlabPoint, ByRef end2 As SlabReinforcement.SlabPoint, ByRef roads1 As List(Of Integer), ByRef roads2 As List(Of Integer), ByRef project As CountryLookup.ProjectModel, ByRef refPoint1 As SlabReinforcement.SlabPoint, ByRef refPoint2 As SlabReinforcement.SlabPoint)
            Dim r1 As NodeTools.Node = start1.ToNode
            Dim r2 As NodeTools.Node = end1.ToNode
            Dim r3 As NodeTools.Node = start2.ToNode
            Dim r4 As NodeTools.Node = end2.ToNode
            Dim ret As List(Of NodeTools.Node)
            Dim j As New List(Of SlabReinforcement.SlabPoint)
            ' Routing itself happens in the road project. The two road-reference lists and
            ' reference points are passed through unchanged.
            ret = project.RoadProject.checkAndReturnSubwayRoutesInside(roads1, roads2, r1, r2, r3, r4, refPoint1, refPoint2)
            If ret IsNot Nothing Then
                If ret.Count > 0 Then

                    For Each element In ret
                        Dim lm As New SlabReinforcement.SlabPoint
                        lm.X = element.X
                        lm.Y = element.Y
                        lm.Z = element.Z
                        j.Add(lm)
                    Next

                End If
            End If

            ' Each point is a fresh SlabPoint, so later edits to the returned list do not touch
            ' the nodes returned by the road project.
            Return j
        End Function

        ''' <summary>
        ''' Removes builders that repeat an earlier one's StartIndex, EndIndex, Weight,
        ''' SecondPointIndex and ArcPoints2 count, and keeps input order. Point coordinates,
        ''' FirstConnectionType and EndSide are not compared. For example, builders A(0→1, j 0, j2
        ''' 0, 5 points) and B with the same values but a different EndSide leave only A.
        ''' </summary>
        Public Shared Function SimplyfyData(ByRef builders As List(Of AligmentBuilder))
            Dim ret As New List(Of AligmentBuilder)
            Dim keep As New List(Of Boolean)
            For i = 0 To builders.Count - 1
                keep.Add(True)
            Next
            For i = 0 To builders.Count - 1
                For i2 = i + 1 To builders.Count - 1
                    ' Uses And, not AndAlso, so every comparison runs and every builder needs a
                    ' non-Nothing ArcPoints2. The pairwise scan costs quadratic time in the
                    ' builder count.
                    If builders(i2).StartIndex = builders(i).StartIndex And builders(i2).EndIndex = builders(i).EndIndex And builders(i2).ArcPoints2.Count = builders(i).ArcPoints2.Count And builders(i2).Weight = builders(i).Weight And builders(i2).SecondPointIndex = builders(i).SecondPointIndex Then
                        keep(i2) = False
                    End If
                Next
            Next
            ' A builder is kept only if no earlier builder matched it. Since the match is an
            ' equality on fields, it is transitive, and marking from already-dropped entries
            ' changes nothing.
            For i = 0 To keep.Count - 1
                If keep(i) Then
                    ret.Add(builders(i))
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' For each station option, joins the builders of each connection chain into one Alignment
        ''' with station entries. It then removes repeated XY points and runs the radius analysis
        ''' with the given interval. Alignments for which the analysis returns Nothing are left out.
        ''' </summary>
        Public Shared Function GenerateAlignments(ByRef project As CountryLookup.ProjectModel, Optional interval As Double = 100, Optional depth As Double = 22)
            Dim ret As New List(Of Alignment)
            Dim retr As New List(Of Alignment)

            ' Iterates every station option index, so the same chain can be produced more than
            ' once if it is found for several stations.
            For i = 0 To project.StationSettings.StationOptions.Count - 1
                ' arr(0) holds chains of indices into project.AlignmentBuilders, and arr(1) holds
                ' station-option indices grouped by chain position. arr must have at least two
                ' entries.
                Dim arr As List(Of List(Of List(Of Integer))) = FindPosibleConnectionsAndGenerateAlignments(project.AlignmentBuilders, i)
                Dim set1 = arr(0)
                Dim set2 = arr(1)
                If set1 IsNot Nothing Then
                    If set1.Count > 0 Then
                        For Each f In set1
                            Dim fw As New Alignment
                            For j = 0 To f.Count - 1
                                ' Adds every arc point except the last. ArcPoints2 needs at least
                                ' 3 points because of the Count - 3 read below.
                                For j2 = 0 To project.AlignmentBuilders(f(j)).ArcPoints2.Count - 2
                                    Dim k As New AlignmentPoint
                                    k.Shape = 0
                                    k.Point = project.AlignmentBuilders(f(j)).ArcPoints2(j2).Clone
                                    fw.Points.Add(k.Clone)

                                Next
                                ' Each station copies the settings of its option's first segment
                                ' and uses the depth argument.
                                For j2 = 0 To set2.Count - 1
                                    Dim newStation As New Station
                                    newStation.Depth = depth
                                    newStation.PointOfRef = project.StationSettings.StationOptions(set2(CInt(j))(CInt(j2))).Segments(0).PointOfRef
                                    newStation.width = project.StationSettings.StationOptions(set2(CInt(j))(CInt(j2))).Segments(0).width
                                    newStation.Length = project.StationSettings.StationOptions(set2(CInt(j))(CInt(j2))).Segments(0).Length
                                    newStation.Points = project.StationSettings.StationOptions(set2(CInt(j))(CInt(j2))).Segments(0).Points
                                    fw.Stations.Add(newStation)

                                Next
                                ' Appends the third-from-last and last points. With 5 points
                                ' p0..p4 this gives p0,p1,p2,p3,p2,p4, and the repeated p2 is
                                ' removed by the XY filter below.
                                Dim k1 As New AlignmentPoint
                                k1.Shape = 0
                                k1.Point = project.AlignmentBuilders(f(j)).ArcPoints2(project.AlignmentBuilders(f(j)).ArcPoints2.Count - 3).Clone
                                fw.Points.Add(k1.Clone)
                                k1.Point = project.AlignmentBuilders(f(j)).ArcPoints2(project.AlignmentBuilders(f(j)).ArcPoints2.Count - 1).Clone

                                fw.Points.Add(k1.Clone)
                            Next
                            If fw IsNot Nothing Then
                                ' A deep clone is stored, so the chains share no points with later
                                ' builds.
                                ret.Add(fw.Clone(True))
                            End If
                        Next

                    End If
                End If

            Next

            ' connect multiple points
            For Each element In ret
                Dim r9 As New List(Of AlignmentPoint)
                ' The first point seeds the list and is itself skipped by the check, so every
                ' alignment needs at least one point.
                r9.Add(element.Points(0))
                For Each point In element.Points
                    For Each existing In r9
                        ' Exact X and Y equality drops any later point at an XY already kept, even
                        ' if it is not adjacent. Z is ignored, so points differing only in Z are
                        ' merged.
                        If existing.Point.X = point.Point.X AndAlso existing.Point.Y = point.Point.Y Then GoTo 225
                    Next
                    r9.Add(point.Clone)
225:
                Next
                element.Points.Clear()
                element.Points = r9
                ' My.Forms returns the form's default instance, creating it on first use. The
                ' analysis result replaces the alignment in the output.
                Dim tr As Alignment = My.Forms.FRM_RadiusAnalysis.CalculateAllAnglesCalled(interval, element)
                If tr IsNot Nothing Then
                    retr.Add(tr.Clone(True))
                End If


            Next

            Return retr
        End Function
        ''' <summary>
        ''' Per-station variant. Each builder in a chain becomes its own Alignment rather than being
        ''' joined with the others. Arc points are taken from index 1 onward, with no XY filtering.
        ''' </summary>
        Public Shared Function genereateAligmentsForGivenStation(ByRef project As CountryLookup.ProjectModel, ByRef stationIndex As Integer, Optional interval As Double = 100, Optional depth As Double = 22)
            Dim ret As New List(Of Alignment)
            Dim retr As New List(Of Alignment)

            ' set1 and set2 are parallel: set2(j) lists the station options for chain set1(j), so
            ' set2 needs at least as many entries as set1.
            Dim arr As List(Of List(Of List(Of Integer))) = FindPosibleConnectionsAndGenerateAlignments2(project.AlignmentBuilders, stationIndex)
            Dim set1 = arr(0)
            Dim set2 = arr(1)
            If set1 IsNot Nothing Then
                If set1.Count > 0 Then
                    For j = 0 To set1.Count - 1
                        Dim f = set1(j)
                        ' Every alignment built from chain j gets the same full station list from
                        ' f2.
                        Dim f2 = set2(j)
                        For j1 = 0 To f.Count - 1
                            Dim fw As New Alignment
                            ' Index 0 is skipped; for 4 arc points p0..p3 this gives p1,p2,p3.
                            For j2 = 1 To project.AlignmentBuilders(f(j1)).ArcPoints2.Count - 1

                                Dim k As New AlignmentPoint
                                k.Shape = 0
                                k.Point = project.AlignmentBuilders(f(j1)).ArcPoints2(j2).Clone
                                fw.Points.Add(k.Clone)

                            Next
                            ' The stations copy the first segment of each option and use the depth
                            ' argument, as in GenerateAlignments.
                            For j2 = 0 To f2.Count - 1
                                Dim newStation As New Station
                                newStation.Depth = depth
                                newStation.PointOfRef = project.StationSettings.StationOptions(f2(CInt(j2))).Segments(0).PointOfRef
                                newStation.width = project.StationSettings.StationOptions(f2(CInt(j2))).Segments(0).width
                                newStation.Length = project.StationSettings.StationOptions(f2(CInt(j2))).Segments(0).Length
                                newStation.Points = project.StationSettings.StationOptions(f2(CInt(j2))).Segments(0).Points
                                fw.Stations.Add(newStation)

                            Next


                            If fw IsNot Nothing Then
                                retr.Add(fw.Clone(True))
                            End If
                        Next
                    Next

                End If
            End If


            ' Alignments are analysed after cloning. Those for which the analysis returns Nothing
            ' are dropped from the result.
            For Each element In retr
                Dim r9 As New List(Of AlignmentPoint)
                Dim tr As Alignment = My.Forms.FRM_RadiusAnalysis.CalculateAllAnglesCalled(interval, element)
                If tr IsNot Nothing Then
                    ret.Add(tr.Clone(True))
                End If


            Next

            Return ret
        End Function

        ''' <summary>
        ''' Returns True only when testPoint lies strictly inside the axis-aligned box spanned by
        ''' the two line ends; collinearity is not tested. With ends (0,0) and (10,4): (5,2) and
        ''' (5,0.1) give True, while (5,4) gives False because its Y equals an end. A segment with
        ''' equal X or equal Y at both ends always gives False.
        ''' </summary>
        Public Function CheckIsInsideLine(ByRef lineStart As SlabReinforcement.SlabPoint, ByRef lineEnd As SlabReinforcement.SlabPoint, ByRef testPoint As SlabReinforcement.SlabPoint)
            CheckIsInsideLine = False
            ' And binds tighter than Or, so each axis test reads as (end below and start above) or
            ' (end above and start below).
            If (lineEnd.X < testPoint.X And lineStart.X > testPoint.X Or lineEnd.X > testPoint.X And lineStart.X < testPoint.X) AndAlso (lineEnd.Y < testPoint.Y And lineStart.Y > testPoint.Y Or lineEnd.Y > testPoint.Y And lineStart.Y < testPoint.Y) Then
                CheckIsInsideLine = True

            End If
        End Function
    End Class
End Module
