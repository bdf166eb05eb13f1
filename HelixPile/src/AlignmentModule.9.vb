' Builds chains of connections through a graph of AligmentBuilder entries and turns station
' geometry into trimmed alignments stored on a project. Each AligmentBuilder carries StartIndex
' and EndIndex node numbers, and a chain is a list of positions into the caller's connections
' list. The two chain searches seed chains at a start node, grow them over repeated passes while a
' pass still adds something, then filter them by flag. The three subway routines pick stations
' near a start point and ask GenerateAllAlignmentsFromCandidate for alignments; two of them cut
' each alignment down to the points nearest the start and end points, and the older one joins one
' cut alignment to both points. get_parallel_points places offset points beside a segment's two
' ends.
Partial Module AlignmentModule

    Partial Public Class AligmentBuilder

        ''' <summary>
        ''' Returns a List(Of List(Of Integer)) typed as Object, so callers must cast it. Each inner
        ''' list holds positions in connections, not node numbers. Chains are grown in place: the
        ''' lists in activeAlignments are the same List objects stored in alignments, so an append
        ''' during growth changes both.
        ''' </summary>
        Public Shared Function FindPosibleConnectionsAndGenerateAlignments(ByRef connections As List(Of AligmentBuilder), ByRef startNode As Integer) As Object
            Dim alignments As New List(Of List(Of Integer))
            Dim isCandidate As New List(Of Boolean)
            Dim result As New List(Of List(Of Integer))
            ' keepSearching controls the growth loop below. Each pass resets it, and only a
            ' successful extension sets it back, so the loop ends after a pass that extends
            ' nothing.
            Dim keepSearching As Boolean = CBool(BinaryResources.GetInt(0))
            Dim nodeChains As New List(Of List(Of Integer))
            Dim activeAlignments As List(Of List(Of Integer))
            Dim activeFlags As List(Of Boolean)
            Dim activeNodes As List(Of List(Of Integer))

            ' Seeding creates one chain per connection that leaves startNode. Its node list holds
            ' that connection's StartIndex and EndIndex, and every seed gets the same initial
            ' flag.
            For i As Integer = BinaryResources.GetInt(1) To connections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If connections(i).StartIndex = startNode Then
                    Dim chain As New List(Of Integer)
                    chain.Add(i)
                    alignments.Add(chain)
                    isCandidate.Add(CBool(BinaryResources.GetInt(0)))
                    Dim nodes As New List(Of Integer)
                    nodes.Add(connections(i).StartIndex)
                    nodes.Add(connections(i).EndIndex)
                    nodeChains.Add(nodes)
                End If
            Next

            ' Compares each seed with every later seed by the EndIndex of its first connection.
            ' When two seeds reach the same node, the later one's flag is overwritten with the
            ' GetInt(1) value, and this decides whether the filter below keeps it.
            For i As Integer = BinaryResources.GetInt(1) To isCandidate.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If isCandidate.Count > i Then
                    For j As Integer = i + BinaryResources.GetInt(0) To isCandidate.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' alignments(i) and alignments(j) index the seed lists built above. The
                        ' isCandidate.Count guard keeps i inside the seed range.
                        If connections(alignments(i)(BinaryResources.GetInt(1))).EndIndex = connections(alignments(j)(BinaryResources.GetInt(1))).EndIndex Then
                            isCandidate(j) = CBool(BinaryResources.GetInt(1))
                        End If
                    Next
                End If
            Next

            ' The active lists receive only the seeds whose flag is True. They are kept in
            ' parallel, so position j in activeAlignments, activeFlags and activeNodes always
            ' describes the same chain.
            activeAlignments = New List(Of List(Of Integer))
            activeFlags = New List(Of Boolean)
            activeNodes = New List(Of List(Of Integer))
            For i As Integer = BinaryResources.GetInt(1) To isCandidate.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If isCandidate(i) Then
                    activeAlignments.Add(alignments(i))
                    activeFlags.Add(isCandidate(i))
                    activeNodes.Add(nodeChains(i))
                End If
            Next

            ' Growth runs only when the number of surviving seeds exceeds GetInt(1). Otherwise the
            ' seeds pass unchanged to the final filter.
            If activeFlags.Count > BinaryResources.GetInt(1) Then
                While keepSearching
                    keepSearching = CBool(BinaryResources.GetInt(1))
                    For i As Integer = BinaryResources.GetInt(1) To connections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        For j As Integer = BinaryResources.GetInt(1) To activeAlignments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            ' A connection extends chain j when it starts at the EndIndex of the
                            ' chain's last connection and its FirstConnectionType equals that
                            ' connection's EndSide. The equality is turned into 1 or 0 and
                            ' compared with GetInt(1).
                            If connections(i).StartIndex = connections(activeAlignments(j)(activeAlignments(j).Count - BinaryResources.GetInt(0))).EndIndex And If(connections(i).FirstConnectionType = connections(activeAlignments(j)(activeAlignments(j).Count - BinaryResources.GetInt(0))).EndSide, 1, 0) = BinaryResources.GetInt(1) Then
                                Dim isNew As Boolean = CBool(BinaryResources.GetInt(0))
                                ' Scans the chain's node list up to Count minus GetInt(3),
                                ' checking whether the candidate connection's start or end node is
                                ' already there. A match switches isNew to the GetInt(1) value, so
                                ' that range decides which of the chain's nodes can block an
                                ' extension.
                                For k As Integer = BinaryResources.GetInt(1) To activeNodes(j).Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                                    If activeNodes(j)(k) = connections(i).StartIndex Or activeNodes(j)(k) = connections(i).EndIndex Then
                                        isNew = CBool(BinaryResources.GetInt(1))
                                    End If
                                Next
                                ' An accepted extension appends the connection position and its
                                ' EndIndex node, and it resets the chain's flag. The same pass
                                ' then checks later connections against this new last connection,
                                ' so one pass can add several links to a chain.
                                If isNew Then
                                    keepSearching = CBool(BinaryResources.GetInt(0))
                                    activeAlignments(j).Add(i)
                                    activeFlags(j) = CBool(BinaryResources.GetInt(0))
                                    activeNodes(j).Add(connections(i).EndIndex)
                                End If
                            End If
                        Next
                    Next
                End While
            End If

            ' Walks pairs of flagged chains i and j, and the If(j = i, ...) test gates whether the
            ' pair is looked at. Inside, the flag of j is set from nested loops over the node list
            ' of chain i.
            For i As Integer = BinaryResources.GetInt(1) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                For j As Integer = i + BinaryResources.GetInt(0) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If If(j = i, 1, 0) = BinaryResources.GetInt(1) And activeFlags(i) And activeFlags(j) Then
                        activeFlags(j) = CBool(BinaryResources.GetInt(1))
                        For Each nodeA As Integer In activeNodes(i)
                            For Each nodeB As Integer In activeNodes(i)
                                If nodeA <> nodeB Then
                                    activeFlags(j) = CBool(BinaryResources.GetInt(0))
                                End If
                            Next
                        Next
                    End If
                Next
            Next

            ' The output keeps chains whose flag is True and whose node list is longer than
            ' GetInt(0).
            For i As Integer = BinaryResources.GetInt(1) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If activeFlags(i) And activeNodes(i).Count > BinaryResources.GetInt(0) Then
                    result.Add(activeAlignments(i))
                End If
            Next
            ' The returned lists are the same List objects that were grown above.
            Return result
        End Function

        ''' <summary>
        ''' A variant that walks both ways from startNode and keeps the chains of each length step
        ''' in separate lists. It returns a list of two items: the kept connection chains, then the
        ''' whole node-list collection of the final step. That second item is not filtered, so its
        ''' positions line up with the final active lists, not with the first item.
        ''' </summary>
        Public Shared Function FindPosibleConnectionsAndGenerateAlignments2(ByRef connections As List(Of AligmentBuilder), ByRef startNode As Integer) As Object
            Dim result As New List(Of List(Of List(Of Integer)))
            Dim alignments As New List(Of List(Of Integer))
            Dim isCandidate As New List(Of Boolean)
            Dim connectedAlignments As New List(Of List(Of Integer))
            Dim keepSearching As Boolean = CBool(BinaryResources.GetInt(0))
            Dim nodeChains As New List(Of List(Of Integer))
            Dim directions As New List(Of Integer)
            Dim activeAlignments As List(Of List(Of Integer))
            Dim activeFlags As List(Of Boolean)
            Dim activeNodes As List(Of List(Of Integer))
            Dim activeDirections As List(Of Integer)

            ' Forward seeds use connections that leave startNode. Their node list is start then
            ' end, and their direction is GetInt(1).
            For i As Integer = BinaryResources.GetInt(1) To connections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If connections(i).StartIndex = startNode Then
                    Dim chain As New List(Of Integer)
                    chain.Add(i)
                    alignments.Add(chain)
                    isCandidate.Add(CBool(BinaryResources.GetInt(0)))
                    Dim nodes As New List(Of Integer)
                    nodes.Add(connections(i).StartIndex)
                    nodes.Add(connections(i).EndIndex)
                    nodeChains.Add(nodes)
                    directions.Add(BinaryResources.GetInt(1))
                End If
            Next

            ' Backward seeds use connections that arrive at startNode. Their node list is end then
            ' start, so startNode comes first in both kinds, and their direction is GetInt(0). A
            ' connection that both starts and ends at startNode is seeded twice. Unlike the first
            ' search, seeds are not checked here for a shared end node.
            For i As Integer = BinaryResources.GetInt(1) To connections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If connections(i).EndIndex = startNode Then
                    Dim chain As New List(Of Integer)
                    chain.Add(i)
                    alignments.Add(chain)
                    isCandidate.Add(CBool(BinaryResources.GetInt(0)))
                    Dim nodes As New List(Of Integer)
                    nodes.Add(connections(i).EndIndex)
                    nodes.Add(connections(i).StartIndex)
                    nodeChains.Add(nodes)
                    directions.Add(BinaryResources.GetInt(0))
                End If
            Next

            activeAlignments = New List(Of List(Of Integer))
            activeFlags = New List(Of Boolean)
            activeNodes = New List(Of List(Of Integer))
            activeDirections = New List(Of Integer)
            ' Copies the seeds whose flag is True into the parallel active lists, which now also
            ' carry a direction for each chain.
            For i As Integer = BinaryResources.GetInt(1) To isCandidate.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If isCandidate(i) Then
                    activeAlignments.Add(alignments(i))
                    activeFlags.Add(isCandidate(i))
                    activeNodes.Add(nodeChains(i))
                    activeDirections.Add(directions(i))
                End If
            Next

            ' Growth runs only when more than GetInt(1) seeds are active.
            If activeFlags.Count > BinaryResources.GetInt(1) Then
                ' chainLength is the node count a chain must have to be extended in the current
                ' pass. Chains of any other length are skipped, which keeps each pass to a single
                ' growth step.
                Dim chainLength As Integer = BinaryResources.GetInt(3)
                Dim nextAlignments As New List(Of List(Of Integer))
                Dim nextFlags As New List(Of Boolean)
                Dim nextNodes As New List(Of List(Of Integer))
                Dim nextDirections As New List(Of Integer)
                ' After each pass the new chains become the active set and chainLength moves on by
                ' GetInt(0). Chains that were not extended are not carried into the next set.
                While keepSearching
                    keepSearching = CBool(BinaryResources.GetInt(1))
                    For i As Integer = BinaryResources.GetInt(1) To connections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        For j As Integer = BinaryResources.GetInt(1) To activeAlignments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            ' Once chainLength reaches GetInt(22), this jumps straight back to the
                            ' While test. That skips the swap of lists and the chainLength step
                            ' below, so it caps how long chains can grow.
                            If chainLength >= BinaryResources.GetInt(22) Then
                                Continue While
                            End If
                            ' Only chains whose node count equals the current step are extended.
                            If activeNodes(j).Count = chainLength Then
                                ' Direction is tested against the literal 0 here and against
                                ' GetInt(0) in the ElseIf below. A chain matching 0 is extended at
                                ' the EndIndex of its last connection, and the new chain gets
                                ' direction GetInt(1).
                                If activeDirections(j) = 0 Then
                                    If connections(i).StartIndex = connections(activeAlignments(j)(activeAlignments(j).Count - BinaryResources.GetInt(0))).EndIndex Then
                                        Dim isNew As Boolean = CBool(BinaryResources.GetInt(0))
                                        For k As Integer = BinaryResources.GetInt(1) To activeNodes(j).Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                                            If activeNodes(j)(k) = connections(i).StartIndex Or activeNodes(j)(k) = connections(i).EndIndex Then
                                                isNew = CBool(BinaryResources.GetInt(1))
                                            End If
                                        Next
                                        If isNew Then
                                            keepSearching = CBool(BinaryResources.GetInt(0))
                                            Dim newAlignment As New List(Of Integer)
                                            Dim newNodes As New List(Of Integer)
                                            ' The extension is built as a copy of the old chain's
                                            ' position list and node list plus one new entry, so
                                            ' the old chain stays unchanged in the active lists.
                                            For m As Integer = BinaryResources.GetInt(1) To activeAlignments(j).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                                newAlignment.Add(activeAlignments(j)(m))
                                            Next
                                            newAlignment.Add(i)
                                            For m As Integer = BinaryResources.GetInt(1) To activeNodes(j).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                                newNodes.Add(activeNodes(j)(m))
                                            Next
                                            newNodes.Add(connections(i).EndIndex)
                                            nextAlignments.Add(newAlignment)
                                            nextFlags.Add(CBool(BinaryResources.GetInt(0)))
                                            nextNodes.Add(newNodes)
                                            nextDirections.Add(BinaryResources.GetInt(1))
                                        End If
                                    End If
                                ElseIf activeDirections(j) = BinaryResources.GetInt(0) Then
                                    ' This branch walks backward: a connection fits when its
                                    ' EndIndex equals the StartIndex of the chain's last
                                    ' connection. The new chain adds that connection's StartIndex
                                    ' as its node and gets direction GetInt(0).
                                    If connections(i).EndIndex = connections(activeAlignments(j)(activeAlignments(j).Count - BinaryResources.GetInt(0))).StartIndex Then
                                        Dim isNew As Boolean = CBool(BinaryResources.GetInt(0))
                                        For k As Integer = BinaryResources.GetInt(1) To activeNodes(j).Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                                            If activeNodes(j)(k) = connections(i).EndIndex Or activeNodes(j)(k) = connections(i).StartIndex Then
                                                isNew = CBool(BinaryResources.GetInt(1))
                                            End If
                                        Next
                                        If isNew Then
                                            keepSearching = CBool(BinaryResources.GetInt(0))
                                            Dim newAlignment As New List(Of Integer)
                                            Dim newNodes As New List(Of Integer)
                                            For m As Integer = BinaryResources.GetInt(1) To activeAlignments(j).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                                newAlignment.Add(activeAlignments(j)(m))
                                            Next
                                            newAlignment.Add(i)
                                            For m As Integer = BinaryResources.GetInt(1) To activeNodes(j).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                                newNodes.Add(activeNodes(j)(m))
                                            Next
                                            newNodes.Add(connections(i).StartIndex)
                                            nextAlignments.Add(newAlignment)
                                            nextFlags.Add(CBool(BinaryResources.GetInt(0)))
                                            nextNodes.Add(newNodes)
                                            nextDirections.Add(BinaryResources.GetInt(0))
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' Replaces the active set with the chains built in this pass.
                    activeAlignments = nextAlignments
                    activeFlags = nextFlags
                    activeNodes = nextNodes
                    activeDirections = nextDirections
                    chainLength += BinaryResources.GetInt(0)
                End While
            End If

            ' This pass over flagged pairs uses the same If(j = i, ...) gate as the first search,
            ' but j starts at i. It only runs for i below Count minus GetInt(0).
            For i As Integer = BinaryResources.GetInt(1) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If i < activeFlags.Count - BinaryResources.GetInt(0) Then
                    For j As Integer = i To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If If(j = i, 1, 0) = BinaryResources.GetInt(1) And activeFlags(i) And activeFlags(j) Then
                            activeFlags(j) = CBool(BinaryResources.GetInt(1))
                            For Each nodeA As Integer In activeNodes(i)
                                For Each nodeB As Integer In activeNodes(i)
                                    If nodeA <> nodeB Then
                                        activeFlags(j) = CBool(BinaryResources.GetInt(0))
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
            Next

            ' Chains flagged True with direction GetInt(0) get their connection list rebuilt from
            ' the tail, so the walk order is reversed. For example, positions [4, 9, 2] read from
            ' the back become [2, 9, 4]. The node lists are not reversed.
            For i As Integer = BinaryResources.GetInt(1) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If activeFlags(i) And activeDirections(i) = BinaryResources.GetInt(0) Then
                    Dim reversed As New List(Of Integer)
                    For k As Integer = BinaryResources.GetInt(1) To activeAlignments(i).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        reversed.Add(activeAlignments(i)(activeAlignments(i).Count - BinaryResources.GetInt(0) - k))
                    Next
                    activeAlignments(i) = reversed
                End If
            Next

            ' connectedAlignments keeps the flagged chains whose node list is longer than
            ' GetInt(0).
            For i As Integer = BinaryResources.GetInt(1) To activeFlags.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If activeFlags(i) And activeNodes(i).Count > BinaryResources.GetInt(0) Then
                    connectedAlignments.Add(activeAlignments(i))
                End If
            Next
            ' Position 0 of the result holds the filtered chains, and position 1 holds activeNodes
            ' as is.
            result.Add(connectedAlignments)
            result.Add(activeNodes)
            Return result
        End Function

        ''' <summary>
        ''' Picks the station options near startPoint and asks each for alignments. Every alignment
        ''' whose closest point to endPoint lies within endTolerance is cut to the stretch between
        ''' its points nearest startPoint and endPoint, and the cut copy is added to
        ''' project.Alignments. stationSpacing is not read in this routine.
        ''' </summary>
        Public Shared Sub GenerateNodesForSubwayOptimization(ByRef project As CountryLookup.ProjectModel, ByRef startPoint As SlabReinforcement.SlabPoint, ByRef endPoint As SlabReinforcement.SlabPoint, Optional stationSpacing As Double = 190, Optional searchRadius As Double = 200, Optional endTolerance As Double = 200)
            Dim alignments As New List(Of Alignment)
            Dim startDistance As Double = BinaryResources.GetDouble(3)
            Dim endDistance As Double = BinaryResources.GetDouble(3)
            Dim isFirst As Boolean = CBool(BinaryResources.GetInt(0))
            Dim nearbyStations As New List(Of Integer)
            Dim usedStations As New List(Of Integer)
            Dim usedAlignments As New List(Of Integer)

            ' A station counts as nearby when the PointOfRef of its segment at GetInt(1) exists
            ' and lies within searchRadius of startPoint. The distance is the root of the X and Y
            ' differences, each raised to GetDouble(11).
            For i As Integer = BinaryResources.GetInt(1) To project.StationSettings.StationOptions.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If project.StationSettings.StationOptions(i).Segments(BinaryResources.GetInt(1)).PointOfRef IsNot Nothing Then
                    Dim refPoint As SlabReinforcement.SlabPoint = project.StationSettings.StationOptions(i).Segments(BinaryResources.GetInt(1)).PointOfRef
                    If Math.Sqrt(Math.Pow(startPoint.X - refPoint.X, BinaryResources.GetDouble(11)) + Math.Pow(startPoint.Y - refPoint.Y, BinaryResources.GetDouble(11))) <= searchRadius Then
                        nearbyStations.Add(i)
                    End If
                End If
            Next

            For i As Integer = BinaryResources.GetInt(1) To nearbyStations.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' isFirst is passed with its start value only on the first call and then switched
                ' to the GetInt(1) value. The result is cast to List(Of Alignment), and each call
                ' replaces the previous station's list.
                alignments = CType(GenerateAllAlignmentsFromCandidate(project, project.StationSettings.StationOptions, nearbyStations(i), isFirst), List(Of Alignment))
                isFirst = CBool(BinaryResources.GetInt(1))
                ' Stations whose alignment count is not above GetInt(1) add nothing.
                If alignments.Count > BinaryResources.GetInt(1) Then
                    usedStations.Add(i)
                    Dim endIndexes As New List(Of Integer)
                    Dim startIndexes As New List(Of Integer)
                    Dim withinTolerance As New List(Of Boolean)
                    ' For each alignment, finds one point index nearest endPoint and one nearest
                    ' startPoint. The two best distances are reset to the GetDouble(3) sentinel
                    ' for every alignment.
                    For j As Integer = BinaryResources.GetInt(1) To alignments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        usedAlignments.Add(j)
                        startDistance = BinaryResources.GetDouble(3)
                        endDistance = BinaryResources.GetDouble(3)
                        Dim points As List(Of AlignmentPoint) = alignments(j).Points
                        ' A -1 placeholder is added for each alignment, and the point scan below
                        ' overwrites it. This keeps endIndexes, startIndexes and withinTolerance
                        ' at the same length and in the same order as alignments.
                        endIndexes.Add(-1)
                        startIndexes.Add(-1)
                        For k As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Dim location As SlabReinforcement.SlabPoint = points(k).Point
                            Dim distance As Double = Math.Sqrt(Math.Pow(endPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(endPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                            ' The best end index is replaced while the sentinel is still present,
                            ' or when the distance comparison, encoded as 1 or 0, equals
                            ' GetInt(1). The start search below follows the same rule.
                            If endDistance = BinaryResources.GetDouble(3) Or If(Not (distance <= endDistance), 1, 0) = BinaryResources.GetInt(1) Then
                                endIndexes(endIndexes.Count - BinaryResources.GetInt(0)) = k
                                endDistance = distance
                            End If
                            distance = Math.Sqrt(Math.Pow(startPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(startPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                            If startDistance = BinaryResources.GetDouble(3) Or If(Not (distance <= startDistance), 1, 0) = BinaryResources.GetInt(1) Then
                                startIndexes(startIndexes.Count - BinaryResources.GetInt(0)) = k
                                startDistance = distance
                            End If
                        Next
                        ' The stored flag comes from GetInt(0) when the closest end distance is
                        ' within endTolerance, and from GetInt(1) otherwise. Only alignments whose
                        ' flag is True are cut and stored.
                        If endDistance <= endTolerance Then
                            withinTolerance.Add(CBool(BinaryResources.GetInt(0)))
                        Else
                            withinTolerance.Add(CBool(BinaryResources.GetInt(1)))
                        End If
                    Next
                    ' The slice always runs from the smaller index to the larger one, both
                    ' included, so points keep the alignment's own order whichever end is nearer
                    ' the start. For example, start index 7 and end index 3 copy points 3 to 7.
                    For j As Integer = BinaryResources.GetInt(1) To endIndexes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If withinTolerance(j) Then
                            Dim trimmed As New Alignment
                            ' When both indexes are equal, neither branch runs, and an Alignment
                            ' with no points is still added below.
                            If startIndexes(j) < endIndexes(j) Then
                                For k As Integer = startIndexes(j) To endIndexes(j) Step BinaryResources.GetInt(0)
                                    trimmed.Points.Add(alignments(j).Points(k))
                                Next
                            ElseIf startIndexes(j) > endIndexes(j) Then
                                For k As Integer = endIndexes(j) To startIndexes(j) Step BinaryResources.GetInt(0)
                                    trimmed.Points.Add(alignments(j).Points(k))
                                Next
                            End If
                            ' A Clone of the cut alignment is what gets stored in
                            ' project.Alignments.
                            project.Alignments.Add(trimmed.Clone(CBool(BinaryResources.GetInt(0))))
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same procedure as GenerateNodesForSubwayOptimization, but it searches the given
        ''' candidates list instead of the project's station options. The nearby check calls
        ''' GeometryHelpers.Node_Distance, while the point scans keep the inline distance formula.
        ''' </summary>
        Public Shared Sub GenerateNodesForSubwayAligment(ByRef project As CountryLookup.ProjectModel, ByRef candidates As List(Of StationPlanning.StationCandidate), ByRef startPoint As SlabReinforcement.SlabPoint, ByRef endPoint As SlabReinforcement.SlabPoint, Optional stationSpacing As Double = 190, Optional searchRadius As Double = 200, Optional endTolerance As Double = 200)
            Dim alignments As New List(Of Alignment)
            Dim startDistance As Double = BinaryResources.GetDouble(3)
            Dim endDistance As Double = BinaryResources.GetDouble(3)
            Dim isFirst As Boolean = CBool(BinaryResources.GetInt(0))
            Dim nearbyStations As New List(Of Integer)
            Dim usedStations As New List(Of Integer)
            Dim usedAlignments As New List(Of Integer)

            ' Candidates without a PointOfRef on their segment at GetInt(1) are skipped.
            For i As Integer = BinaryResources.GetInt(1) To candidates.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If candidates(i).Segments(BinaryResources.GetInt(1)).PointOfRef IsNot Nothing Then
                    Dim refPoint As SlabReinforcement.SlabPoint = candidates(i).Segments(BinaryResources.GetInt(1)).PointOfRef
                    ' A candidate is nearby when its distance to startPoint is within
                    ' searchRadius.
                    If GeometryHelpers.Node_Distance(startPoint, refPoint) <= searchRadius Then
                        nearbyStations.Add(i)
                    End If
                End If
            Next

            For i As Integer = BinaryResources.GetInt(1) To nearbyStations.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' The candidate list is passed to GenerateAllAlignmentsFromCandidate along with
                ' the position of the nearby candidate. As above, only the first call gets the
                ' initial isFirst value.
                alignments = CType(GenerateAllAlignmentsFromCandidate(project, candidates, nearbyStations(i), isFirst), List(Of Alignment))
                isFirst = CBool(BinaryResources.GetInt(1))
                If alignments.Count > BinaryResources.GetInt(1) Then
                    usedStations.Add(i)
                    Dim endIndexes As New List(Of Integer)
                    Dim startIndexes As New List(Of Integer)
                    Dim withinTolerance As New List(Of Boolean)
                    For j As Integer = BinaryResources.GetInt(1) To alignments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        usedAlignments.Add(j)
                        startDistance = BinaryResources.GetDouble(3)
                        endDistance = BinaryResources.GetDouble(3)
                        Dim points As List(Of AlignmentPoint) = alignments(j).Points
                        endIndexes.Add(-1)
                        startIndexes.Add(-1)
                        ' Nearest-point scan for endPoint and startPoint, with the same sentinel
                        ' and replacement rule as the routine above.
                        For k As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Dim location As SlabReinforcement.SlabPoint = points(k).Point
                            Dim distance As Double = Math.Sqrt(Math.Pow(endPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(endPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                            If endDistance = BinaryResources.GetDouble(3) Or If(Not (distance <= endDistance), 1, 0) = BinaryResources.GetInt(1) Then
                                endIndexes(endIndexes.Count - BinaryResources.GetInt(0)) = k
                                endDistance = distance
                            End If
                            distance = Math.Sqrt(Math.Pow(startPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(startPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                            If startDistance = BinaryResources.GetDouble(3) Or If(Not (distance <= startDistance), 1, 0) = BinaryResources.GetInt(1) Then
                                startIndexes(startIndexes.Count - BinaryResources.GetInt(0)) = k
                                startDistance = distance
                            End If
                        Next
                        If endDistance <= endTolerance Then
                            withinTolerance.Add(CBool(BinaryResources.GetInt(0)))
                        Else
                            withinTolerance.Add(CBool(BinaryResources.GetInt(1)))
                        End If
                    Next
                    ' Cuts and stores every alignment whose tolerance flag is True, with the slice
                    ' taken from the lower index to the higher one.
                    For j As Integer = BinaryResources.GetInt(1) To endIndexes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If withinTolerance(j) Then
                            Dim trimmed As New Alignment
                            If startIndexes(j) < endIndexes(j) Then
                                For k As Integer = startIndexes(j) To endIndexes(j) Step BinaryResources.GetInt(0)
                                    trimmed.Points.Add(alignments(j).Points(k))
                                Next
                            ElseIf startIndexes(j) > endIndexes(j) Then
                                For k As Integer = endIndexes(j) To startIndexes(j) Step BinaryResources.GetInt(0)
                                    trimmed.Points.Add(alignments(j).Points(k))
                                Next
                            End If
                            ' As above, an empty Alignment is added when the start and end indexes
                            ' are equal.
                            project.Alignments.Add(trimmed.Clone(CBool(BinaryResources.GetInt(0))))
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Picks one station, the one whose reference point is nearest startPoint, and builds a
        ''' single alignment from it. The new alignment takes the stretch of the alignment nearest
        ''' endPoint, with marker points for startPoint and endPoint at the two ends. searchRadius
        ''' and stationSpacing are not read in this routine.
        ''' </summary>
        Public Shared Sub GenerateNodesForSubwayOptimizationOld(ByRef project As CountryLookup.ProjectModel, ByRef startPoint As SlabReinforcement.SlabPoint, ByRef endPoint As SlabReinforcement.SlabPoint, Optional stationSpacing As Double = 190, Optional searchRadius As Double = 400)
            Dim startIndex As Integer = -1
            Dim bestAlignment As Integer = -1
            Dim endIndex As Integer = -1
            Dim alignments As New List(Of Alignment)
            Dim startDistance As Double = BinaryResources.GetDouble(3)
            Dim endDistance As Double = BinaryResources.GetDouble(3)
            Dim result As New Alignment
            Dim isFirst As Boolean = CBool(BinaryResources.GetInt(0))

            ' startIndex first holds the position of the nearest station. The strict less-than
            ' means a tie keeps the earlier station.
            For i As Integer = BinaryResources.GetInt(1) To project.StationSettings.StationOptions.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim refPoint As SlabReinforcement.SlabPoint = project.StationSettings.StationOptions(i).Segments(BinaryResources.GetInt(1)).PointOfRef
                Dim distance As Double = Math.Sqrt(Math.Pow(startPoint.X - refPoint.X, BinaryResources.GetDouble(11)) + Math.Pow(startPoint.Y - refPoint.Y, BinaryResources.GetDouble(11)))
                If startDistance = BinaryResources.GetDouble(3) Or distance < startDistance Then
                    startIndex = i
                    startDistance = distance
                End If
            Next

            ' The chosen station position is passed on, and startIndex is then reused below as a
            ' point index.
            alignments = CType(GenerateAllAlignmentsFromCandidate(project, project.StationSettings.StationOptions, startIndex, isFirst), List(Of Alignment))
            isFirst = CBool(BinaryResources.GetInt(1))
            ' Only startDistance is reset here. endDistance still holds its initial sentinel
            ' because nothing has written it yet.
            startDistance = BinaryResources.GetDouble(3)

            ' Searches every point of every alignment. bestAlignment and endIndex come from the
            ' single point nearest endPoint, and startIndex is the position of the point nearest
            ' startPoint.
            For i As Integer = BinaryResources.GetInt(1) To alignments.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim points As List(Of AlignmentPoint) = alignments(i).Points
                For k As Integer = BinaryResources.GetInt(1) To points.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim location As SlabReinforcement.SlabPoint = points(k).Point
                    Dim distance As Double = Math.Sqrt(Math.Pow(endPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(endPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                    ' The strict less-than keeps the first point found among equal distances.
                    If endDistance = BinaryResources.GetDouble(3) Or distance < endDistance Then
                        bestAlignment = i
                        endDistance = distance
                        endIndex = k
                    End If
                    distance = Math.Sqrt(Math.Pow(startPoint.X - location.X, BinaryResources.GetDouble(11)) + Math.Pow(startPoint.Y - location.Y, BinaryResources.GetDouble(11)))
                    If startDistance = BinaryResources.GetDouble(3) Or distance < startDistance Then
                        startIndex = k
                        startDistance = distance
                    End If
                Next
            Next

            ' With startIndex 2 and endIndex 5, the result is the startPoint marker, points 2 to 5
            ' of the best alignment, then the endPoint marker, six points in all.
            If startIndex < endIndex Then
                Dim startMarker As New AlignmentPoint
                Dim endMarker As New AlignmentPoint
                startMarker.Point = startPoint.Clone()
                result.Points.Add(startMarker.Clone())
                For k As Integer = startIndex To endIndex Step BinaryResources.GetInt(0)
                    result.Points.Add(alignments(bestAlignment).Points(k))
                Next
                endMarker.Point = endPoint.Clone()
                result.Points.Add(endMarker.Clone())
            ElseIf startIndex > endIndex Then
                Dim startMarker As New AlignmentPoint
                Dim endMarker As New AlignmentPoint
                ' In the reversed case the endPoint marker comes first, then the slice in the
                ' alignment's own order, then the startPoint marker. When the two indexes are
                ' equal, the result has no points but is still added.
                endMarker.Point = endPoint.Clone()
                result.Points.Add(endMarker.Clone())
                For k As Integer = endIndex To startIndex Step BinaryResources.GetInt(0)
                    result.Points.Add(alignments(bestAlignment).Points(k))
                Next
                startMarker.Point = startPoint.Clone()
                result.Points.Add(startMarker.Clone())
            End If
            ' The alignment is added directly, without the Clone used by the newer routines.
            project.Alignments.Add(result)
        End Sub

        ''' <summary>
        ''' Returns four points as Object, in the order start-left, start-right, end-left,
        ''' end-right. Each starts as a Clone of startPoint or endPoint, then is shifted by offset
        ''' along the line perpendicular to the segment through that end.
        ''' </summary>
        Public Shared Function get_parallel_points(ByRef startPoint As SlabReinforcement.SlabPoint, ByRef endPoint As SlabReinforcement.SlabPoint, ByRef offset As Double) As Object
            Dim points As New List(Of SlabReinforcement.SlabPoint)
            Dim startLeft As SlabReinforcement.SlabPoint = startPoint.Clone()
            Dim startRight As SlabReinforcement.SlabPoint = startPoint.Clone()
            Dim endLeft As SlabReinforcement.SlabPoint = endPoint.Clone()
            Dim endRight As SlabReinforcement.SlabPoint = endPoint.Clone()

            ' The Y difference is checked against GetDouble(8) before it is used as a divisor
            ' below. When it matches, the points are moved only in X, by plus and minus offset.
            If endPoint.Y - startPoint.Y = BinaryResources.GetDouble(8) Then
                startLeft.X += offset
                endLeft.X += offset
                startRight.X -= offset
                endRight.X -= offset
                points.Add(startLeft)
                points.Add(startRight)
                points.Add(endLeft)
                points.Add(endRight)
            Else
                ' slope is the negative reciprocal of the segment's slope, so it is the slope of
                ' the perpendicular. For example, start (0,0) and end (10,10) give -1, with
                ' startIntercept 0 and endIntercept 20.
                Dim slope As Double = (startPoint.X - endPoint.X) / (endPoint.Y - startPoint.Y)
                ' Each intercept fixes the perpendicular line through its own end, so the start
                ' points and end points lie on separate parallel lines.
                Dim startIntercept As Double = startPoint.Y - startPoint.X * slope
                Dim endIntercept As Double = endPoint.Y - endPoint.X * slope
                ' Depending on slope against GetDouble(9), the X branch moves X by offset and
                ' recomputes Y, while the other branch moves Y and recomputes X. So offset is a
                ' change along one axis, not a distance along the perpendicular. With the example
                ' above and offset 5, the X branch gives start-left (5,-5) and end-left (15,5).
                If slope < BinaryResources.GetDouble(9) Then
                    startLeft.X += offset
                    startLeft.Y = startLeft.X * slope + startIntercept
                    startRight.X -= offset
                    startRight.Y = startRight.X * slope + startIntercept
                    endLeft.X += offset
                    endLeft.Y = endLeft.X * slope + endIntercept
                    endRight.X -= offset
                    endRight.Y = endRight.X * slope + endIntercept
                Else
                    ' With the same example and offset 5, this branch gives start-left (-5,5),
                    ' start-right (5,-5), end-left (5,15) and end-right (15,5). The division by
                    ' slope here needs slope to be non-zero.
                    startLeft.Y += offset
                    startLeft.X = (startLeft.Y - startIntercept) / slope
                    startRight.Y -= offset
                    startRight.X = (startRight.Y - startIntercept) / slope
                    endLeft.Y += offset
                    endLeft.X = (endLeft.Y - endIntercept) / slope
                    endRight.Y -= offset
                    endRight.X = (endRight.Y - endIntercept) / slope
                End If
                ' The order of the four points matches the order used in the branch above, so
                ' callers can read them by position in either case.
                points.Add(startLeft)
                points.Add(startRight)
                points.Add(endLeft)
                points.Add(endRight)
            End If
            ' Callers must cast the result to List(Of SlabReinforcement.SlabPoint).
            Return points
        End Function

    End Class

End Module
