Partial Module WalerAnalysis

    Partial Public Class Waler

#Region "Properties"

        ''' <summary>
        ''' Tag of the waler linked at this waler's start. The reconnect methods set it together
        ''' with StartWalerIndex, and it is reset to an empty string whenever that index is reset to
        ''' -1.
        ''' </summary>
        Public StartWalerTag As String
        ''' <summary>
        ''' Tag of the waler linked at this waler's end. It is kept in step with EndWalerIndex in
        ''' the same way as the start tag.
        ''' </summary>
        Public EndWalerTag As String
        Public Const AnalysisFull As Integer = 2
        ''' <summary>
        ''' When True, ReconnectToAttachedWalers leaves this waler's links unchanged. Other walers
        ''' with this flag set are never accepted as neighbours by that method.
        ''' </summary>
        Public ConnectToBracingLine As Boolean
        Public Const ConnectionNone As Integer = 0
        Public Const CheckShear As Integer = 2
        Public Const ConnectionFull As Integer = 3
        Public Const DefaultScale As Integer = 1
        ' Snap distance to a hydraulic module joint in the waler checks (feet); metric projects take 0.05 m
        ' (PerformCapacityHYDwaleChecks), so this is the same 0.05 m in feet.
        Public Const Toler As Double = 0.05 / 0.3048


#End Region


        ''' <summary>
        ''' Links this waler to neighbours that share a node id. A candidate qualifies if it has a
        ''' different Tag, the same WP_Index, the same rounded elevation and is not tied to a
        ''' bracing line. The position of the candidate in Walers becomes the link index. Nothing is
        ''' reset first, so an end with no match keeps its previous index and tag.
        ''' </summary>
        Public Sub ReconnectToAttachedWalers(ByRef Walers As List(Of Waler), ByVal iString As Integer)
            If Me.ConnectToBracingLine = True Then Exit Sub
            ' L is an offset of one, so the loop runs up to and including the last element of
            ' Walers.
            Dim L As Integer = 1
            Dim IsMatchingStart As Boolean
            Dim IsMatchingEnd As Boolean
            ' Starting at iString skips the walers in front of it. Because i is still the position
            ' in the full list, any stored index stays valid for the whole list.
            For i = iString To Walers.Count - L
                ' If this waler's own Tag is empty, no candidate is accepted and the method
                ' changes nothing.
                If Walers(i).Tag <> Me.Tag And Me.Tag <> "" AndAlso Walers(i).ConnectToBracingLine = False Then
                    ' The double negative is an equality test: only walers on the same wall
                    ' perimeter index are considered.
                    If Not Walers(i).WP_Index <> Me.WP_Index Then
                        ' Elevations are compared after rounding to a stored number of decimals.
                        ' Walers that differ only beyond that precision count as the same level,
                        ' and walers at different levels never link.
                        If Not Math.Round(Walers(i).Elevation, BinaryResources.GetInt(2)) <> Math.Round(Me.Elevation, BinaryResources.GetInt(2)) Then
                            ' The start node may equal either end of the candidate, because two
                            ' neighbouring walers can be drawn in opposite directions.
                            If Me.StartNodeId = Walers(i).StartNodeId Then
                                Me.StartWalerIndex = i
                                Me.StartWalerTag = Walers(i).Tag
                                IsMatchingStart = True

                            ElseIf Me.StartNodeId = Walers(i).EndNodeId Then
                                Me.StartWalerIndex = i
                                Me.StartWalerTag = Walers(i).Tag
                                IsMatchingStart = True
                            End If
                            ' The end is tested in the same pass as the start, so a single
                            ' neighbour can supply both links if it shares both node ids.
                            If Me.EndNodeId = Walers(i).StartNodeId Then
                                Me.EndWalerIndex = i
                                Me.EndWalerTag = Walers(i).Tag
                                IsMatchingEnd = True
                            ElseIf Me.EndNodeId = Walers(i).EndNodeId Then
                                Me.EndWalerIndex = i
                                Me.EndWalerTag = Walers(i).Tag
                                IsMatchingEnd = True
                            End If
                            ' The loop stops only once both ends have matched. Until then, a later
                            ' candidate that matches an end already found replaces the earlier
                            ' link for that end.
                            If IsMatchingStart = True And IsMatchingEnd = True Then Exit For
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Relinks this waler by plan geometry instead of by node id. Its own start node (entry 0)
        ''' and end node (entry 1) are compared with every node of each other waler at the same
        ''' rounded elevation. i is this waler's own position in SoilModel.Walers and is skipped.
        ''' WP_Index and bracing-line flags are not checked here.
        ''' </summary>
        Public Sub ReconnectToMatchingNodeWalers(ByRef SoilModel As CountryLookup.ProjectModel, ByRef i As Integer)
            ' The returned list is read at entries 0 and 1, so it must hold at least the start and
            ' end nodes.
            Dim _waler_start_nodes = GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, False, False, SoilModel)
            ' A waler linked to the same neighbour at both ends has both links cleared before the
            ' search. Two -1 links are left as they are. Links that differ are not reset, so an
            ' end that finds no match keeps its old value.
            If Me.StartWalerIndex = Me.EndWalerIndex Then
                If Me.StartWalerIndex >= 0 Then
                    Me.EndWalerIndex = -1
                    Me.StartWalerIndex = -1
                    Me.StartWalerTag = ""
                    Me.EndWalerTag = ""
                End If
            End If

            For iw = 0 To SoilModel.Walers.Count - 1
                ' Skips this waler itself, so it cannot link to its own nodes.
                If iw = i Then Continue For
                If Math.Round(SoilModel.Walers(iw).Elevation, BinaryResources.GetInt(2)) = Math.Round(Me.Elevation, BinaryResources.GetInt(2)) Then
                    ' All nodes returned for the candidate are tested, not only its two ends. This
                    ' lets this waler's end touch the candidate anywhere along its node list.
                    Dim _waler_nodes = SoilModel.Walers(iw).GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, False, False, SoilModel)
                    For n = 0 To _waler_nodes.Count - 1
                        ' Exit For leaves only the node loop. The outer loop keeps going, so the
                        ' last matching waler in list order decides the start link.
                        If GeometryHelpers.NodesMatchPlan(_waler_start_nodes(0), _waler_nodes(n), False) = True Then
                            Me.StartWalerIndex = iw
                            Me.StartWalerTag = SoilModel.Walers(iw).Tag
                            Exit For
                        End If
                    Next
                    ' The end node is searched separately, so the start and end links can point to
                    ' different walers found in the same pass.
                    For n = 0 To _waler_nodes.Count - 1
                        If GeometryHelpers.NodesMatchPlan(_waler_start_nodes(1), _waler_nodes(n), False) = True Then
                            Me.EndWalerIndex = iw
                            Me.EndWalerTag = SoilModel.Walers(iw).Tag
                            Exit For
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' Runs the per-waler consistency check on every waler and passes each waler's own
        ''' position. A Nothing or empty list is ignored.
        ''' </summary>
        Public Shared Sub CheckConnectionsToOtherWalers(ByRef Walers As List(Of Waler))
            If Not Walers Is Nothing Then
                If Walers.Count <> 0 Then
                    For i = 0 To Walers.Count - 1
                        ' Passing i lets the instance check detect links that point back to the
                        ' waler itself.
                        Walers(i).CheckConnectionsToOtherWalers(Walers, i)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Clears links that cannot be valid. When the two indices differ, each end is cleared
        ''' separately if it points to i or to a waler whose rounded elevation differs. Example:
        ''' Start=3 and End=3 clears both links, while Start=-1 and End=-1 is left unchanged. Any
        ''' non-negative index must be a valid position in Walers, or the elevation lookup fails.
        ''' </summary>
        Public Sub CheckConnectionsToOtherWalers(ByRef Walers As List(Of Waler), ByRef i As Integer)
            If Me.StartWalerIndex <> Me.EndWalerIndex Then
                ' A link back to the waler's own position is dropped.
                If Me.StartWalerIndex = i Then
                    Me.StartWalerIndex = -1
                    Me.StartWalerTag = ""
                ElseIf Me.StartWalerIndex >= 0 Then
                    ' A neighbour at another rounded elevation cannot be a valid link, so the
                    ' start link is removed.
                    If Math.Round(Walers(Me.StartWalerIndex).Elevation, BinaryResources.GetInt(2)) <> Math.Round(Me.Elevation, BinaryResources.GetInt(2)) Then
                        Me.StartWalerIndex = -1
                        Me.StartWalerTag = ""
                    End If
                End If
                ' Same self-link and elevation tests for the end link, done independently of the
                ' start.
                If Me.EndWalerIndex = i Then
                    Me.EndWalerIndex = -1
                    Me.EndWalerTag = ""
                ElseIf Me.EndWalerIndex >= 0 Then
                    If Math.Round(Walers(Me.EndWalerIndex).Elevation, BinaryResources.GetInt(2)) <> Math.Round(Me.Elevation, BinaryResources.GetInt(2)) Then
                        Me.EndWalerIndex = -1
                        Me.EndWalerTag = ""
                    End If
                End If
            Else
                ' Both ends on the same non-negative index is treated as no connection at all, and
                ' both tags are cleared with the indices.
                If Me.StartWalerIndex >= 0 Then
                    Me.StartWalerIndex = -1
                    Me.StartWalerTag = ""
                    Me.EndWalerIndex = -1
                    Me.EndWalerTag = ""
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the ordered list of support points along this waler for one stage. First comes an
        ''' optional start support, then the intermediate supports added by
        ''' PositionAllAStrutAnchorWalerExtendedArraysNew, then an optional end support. The list is
        ''' sorted by position (Length3). Each entry is mapped to a result station, and entries on
        ''' the same station are folded together. AmplifyResultsForShearDiffFEM3D uses the resulting
        ''' list.
        ''' </summary>
        Public Function SetWalerBeamFixitySetsFreeEnds(ByVal iStage As Integer,
                                                       ByRef Explain As Boolean,
                                                       ByRef Explanation As FormulaFormatting.FractionBuilder,
                                                       ByRef i As Integer,
                                                       ByRef iStartNodeIndex As Integer,
                                                       ByRef iEndNodeIndex As Integer,
                                                       ByRef SoilModel As CountryLookup.ProjectModel,
                                                       ByVal GenerateLoadsForBasicStage As Boolean,
                                                       ByRef iStartNodeIndex_NP As Integer,
                                                       ByRef iEndNodeIndex_NP As Integer,
                                                       ByRef dLoadEnd As Double,
                                                       ByVal iStartLoadArraysLimits As Integer,
                                                       ByVal iEndLoadArraysLimits As Integer,
                                                       Optional ByVal FreeEndsOnly As Boolean = False) As List(Of WalerFixity)
            Dim BeamFixitySets As New List(Of WalerFixity)
            Dim _i As Integer

            ' Explanatory text is written only when Explain is set.
            ' AmplifyResultsForShearDiffFEM3D passes False, so that path produces no text.
            If Explain Then
                Explanation.Add_SimpleText(TextDecoder.Decode("", 60083))
                Explanation.Add_SimpleText(TextDecoder.Decode("", 57988) & CStr(iStage))
                Explanation.Add_SimpleText(TextDecoder.Decode("", 58100))
            End If

            ' A non-negative start index means another waler is linked, so a ranked support is
            ' added. A particular stored marker value adds a support with Rank -1. Any other
            ' negative value adds nothing, which leaves the start free. The start entry keeps its
            ' default Length3.
            If iStartNodeIndex >= 0 Then
                BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3)})
            ElseIf iStartNodeIndex = BinaryResources.GetInt(705) Then
                BeamFixitySets.Add(New WalerFixity With {.Rank = -1})
            End If

            ' ReturnLength gives the base length. When result stations exist, the last station's
            ' position replaces it so that the end support falls exactly on the last station.
            Dim dLength As Double = ReturnLength(SoilModel, GenerateLoadsForBasicStage)
            If Me.Results.SpanLength IsNot Nothing Then
                dLength = Me.Results.SpanLength(Me.Results.SpanLength.GetUpperBound(0))
            End If
            ' The list is passed in, and the intermediate strut, anchor and waler supports are
            ' appended to it between the start and end entries.
            PositionAllAStrutAnchorWalerExtendedArraysNew(SoilModel, iStage, BeamFixitySets, i, SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, GenerateLoadsForBasicStage, dLength)

            ' The end follows the same rules as the start. Both end supports, when present, sit at
            ' dLength.
            If iEndNodeIndex = BinaryResources.GetInt(705) Then
                BeamFixitySets.Add(New WalerFixity With {.Length3 = dLength, .Rank = -1})
            End If
            If iEndNodeIndex >= 0 Then
                BeamFixitySets.Add(New WalerFixity With {.Length3 = dLength, .Rank = BinaryResources.GetInt(3)})
            End If

            ' Exchange sort on Length3. Each slot _a takes the smallest remaining position, and
            ' SwapValuesWith swaps the contents while each object stays in its slot. Example:
            ' positions 0, 5, 2, 8 become 0, 2, 5, 8 once slot 1 swaps with slot 2. Because the
            ' test is <=, entries at equal positions also swap.
            For _a = 0 To BeamFixitySets.Count - BinaryResources.GetInt(3)
                For _b = _a + 1 To BeamFixitySets.Count - 1
                    If BeamFixitySets(_b).Length3 <= BeamFixitySets(_a).Length3 Then
                        BeamFixitySets(_a).SwapValuesWith(BeamFixitySets(_b))
                    End If
                Next
            Next
            ' GroupId becomes the index of the result station at each support's position. Without
            ' result stations, GroupId keeps whatever value the entry already had.
            If Me.Results.SpanLength IsNot Nothing Then
                For _i = 0 To BeamFixitySets.Count - 1
                    BeamFixitySets(_i).GroupId = Find_iAtX(BeamFixitySets(_i).Length3)
                Next
            End If
            ' Entries that fall on the same station are merged into the earlier entry. Their
            ' MemberIndex is added to its Children and the entry is removed. Scanning _b downwards
            ' keeps RemoveAt from moving entries not yet visited. Example: GroupIds 0, 4, 4, 9
            ' with MemberIndex 2 and 5 on the two entries at 4 give 0, 4, 9, and the kept entry's
            ' Children holds 5. No merge happens when the earlier entry has a negative MemberIndex
            ' or already lists the child.
            If Me.Results.SpanLength IsNot Nothing AndAlso BeamFixitySets.Count > 1 Then
                For _a = 0 To BeamFixitySets.Count - BinaryResources.GetInt(3)
                    For _b = BeamFixitySets.Count - 1 To _a + 1 Step -1
                        If BeamFixitySets(_a).GroupId = BeamFixitySets(_b).GroupId AndAlso BeamFixitySets(_a).MemberIndex >= 0 AndAlso BeamFixitySets(_a).Children.Contains(BeamFixitySets(_b).MemberIndex) = False Then
                            BeamFixitySets(_a).Children.Add(BeamFixitySets(_b).MemberIndex)
                            BeamFixitySets.RemoveAt(_b)
                        End If
                    Next
                Next
            End If
            Return BeamFixitySets
        End Function

        ''' <summary>
        ''' Builds the support list in the same way as SetWalerBeamFixitySetsFreeEnds, but the end
        ''' supports come from the stored links. GenerateLoadsForBasicStage chooses between two sets
        ''' of rules. Outside basic-stage mode, an end gets a support only if it is linked. In
        ''' basic-stage mode, the alternate _NP indices and the linked walers' extensions can add
        ''' extra supports.
        ''' </summary>
        Public Function SetWalerBeamFixitySets(ByVal iStage As Integer,
                                               ByRef i As Integer,
                                               ByRef SoilModel As CountryLookup.ProjectModel,
                                               ByRef GenerateLoadsForBasicStage As Boolean,
                                               ByRef iStartNodeIndex_NP As Integer,
                                               ByRef iEndNodeIndex_NP As Integer,
                                               ByRef dLoadEnd As Double,
                                               ByVal iStartLoadArraysLimits As Integer,
                                               ByVal iEndLoadArraysLimits As Integer) As List(Of WalerFixity)
            Dim BeamFixitySets As New List(Of WalerFixity)
            ' Outside basic-stage mode, a start support exists only when StartWalerIndex is
            ' non-negative.
            If Not GenerateLoadsForBasicStage Then
                If Me.StartWalerIndex >= 0 Then
                    BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3)})
                End If
            ElseIf iStartNodeIndex_NP <> Me.StartWalerIndex And iStartNodeIndex_NP >= 0 Then
                BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(2), .MemberIndex = iStartNodeIndex_NP})
                ' If the linked start waler has extensions, a second support is added at dLoadEnd.
                ' AndAlso keeps a -1 index from being used to index Walers.
                If Me.StartWalerIndex >= 0 AndAlso SoilModel.Walers(Me.StartWalerIndex).HasExtensions(SoilModel.Walers) Then
                    BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = dLoadEnd})
                End If
            Else
                ' In basic-stage mode this branch adds a start support even when StartWalerIndex
                ' is -1.
                BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3)})
            End If

            Dim _i As Integer
            Dim dLength As Double = ReturnLength(SoilModel, GenerateLoadsForBasicStage)
            If Me.Results.SpanLength IsNot Nothing Then
                dLength = Me.Results.SpanLength(Me.Results.SpanLength.GetUpperBound(0))
            End If
            PositionAllAStrutAnchorWalerExtendedArraysNew(SoilModel, iStage, BeamFixitySets, i, SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, GenerateLoadsForBasicStage, dLength)

            ' End rules outside basic-stage mode mirror the start: a support at dLength only when
            ' an end link exists.
            If Not GenerateLoadsForBasicStage Then
                If Me.EndWalerIndex >= 0 Then
                    BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = dLength})
                End If
            Else
                ' When the stored end link differs from the alternate index, an end waler with
                ' extensions first adds a support at the station given by iEndLoadArraysLimits. If
                ' no stations exist, that support goes at dLength. A support at dLength is added
                ' in every case.
                If iEndNodeIndex_NP <> Me.EndWalerIndex And Me.EndWalerIndex >= 0 Then
                    If SoilModel.Walers(Me.EndWalerIndex).HasExtensions(SoilModel.Walers) Then
                        If Me.Results.SpanLength IsNot Nothing Then
                            BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = Me.Results.SpanLength(iEndLoadArraysLimits)})
                        Else
                            BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = dLength})
                        End If
                    End If
                    BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = dLength})
                Else
                    BeamFixitySets.Add(New WalerFixity With {.Rank = BinaryResources.GetInt(3), .Length3 = dLength})
                End If
                ' Drops the last support if it repeats the one before it in both GroupId and Rank.
                ' This uses GroupId values as they stand, since stations are only reassigned after
                ' the sort below.
                If BeamFixitySets.Count > 1 Then
                    Dim _last As Integer = BeamFixitySets.Count - 1
                    If BeamFixitySets(_last).GroupId = BeamFixitySets(_last - 1).GroupId AndAlso BeamFixitySets(_last).Rank = BeamFixitySets(_last - 1).Rank Then
                        BeamFixitySets.RemoveAt(_last)
                    End If
                End If
            End If

            ' Same ordering, station lookup and same-station merging as in
            ' SetWalerBeamFixitySetsFreeEnds, applied after the end supports are settled.
            For _a = 0 To BeamFixitySets.Count - BinaryResources.GetInt(3)
                For _b = _a + 1 To BeamFixitySets.Count - 1
                    If BeamFixitySets(_b).Length3 <= BeamFixitySets(_a).Length3 Then
                        BeamFixitySets(_a).SwapValuesWith(BeamFixitySets(_b))
                    End If
                Next
            Next
            If Me.Results.SpanLength IsNot Nothing Then
                For _i = 0 To BeamFixitySets.Count - 1
                    BeamFixitySets(_i).GroupId = Find_iAtX(BeamFixitySets(_i).Length3)
                Next
            End If
            If Me.Results.SpanLength IsNot Nothing AndAlso BeamFixitySets.Count > 1 Then
                For _a = 0 To BeamFixitySets.Count - BinaryResources.GetInt(3)
                    For _b = BeamFixitySets.Count - 1 To _a + 1 Step -1
                        If BeamFixitySets(_a).GroupId = BeamFixitySets(_b).GroupId AndAlso BeamFixitySets(_a).MemberIndex >= 0 AndAlso BeamFixitySets(_a).Children.Contains(BeamFixitySets(_b).MemberIndex) = False Then
                            BeamFixitySets(_a).Children.Add(BeamFixitySets(_b).MemberIndex)
                            BeamFixitySets.RemoveAt(_b)
                        End If
                    Next
                Next
            End If
            Return BeamFixitySets
        End Function

        ''' <summary>
        ''' Collects the segments of Perimeter, other than this waler's own segment, that run
        ''' parallel to the waler and touch its line. A segment is parallel when its direction
        ''' matches the waler's plan angle, either directly or through a second angle stored under
        ''' the name of the opposite direction. It is then kept if either of its vertices lies on
        ''' the line through the waler's start and end nodes.
        ''' </summary>
        Public Function GenerateParallelWallSegmentsWithinExtensions(ByRef SoilModel As CountryLookup.ProjectModel,
                                                                     ByRef iStage As Integer,
                                                                     ByRef i As Integer,
                                                                     ByRef Perimeter As WallModel.WallPerimeter) As List(Of WallModel.WallSegment)
            ' With no walers in the model this returns Nothing, not an empty list, so callers must
            ' check for both.
            If SoilModel.Walers.Count = 0 Then Return Nothing

            Dim ParallelSegments As New List(Of WallModel.WallSegment)
            Dim _angle As Double = GetHorizontalAngleRAD(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, False)
            Dim _waler_nodes = GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, True)
            For s = 0 To Perimeter.SEGS.Count - 1
                ' WS_Index is the segment this waler belongs to, so that segment is never reported
                ' as its own parallel.
                If s <> Me.WS_Index Then
                    Dim _seg_angle As Double = Perimeter.SEGS(s).GetAngleFromXrad(SoilModel.Nodes, SoilModel.Connectors)
                    Dim _seg_angle_opposite As Double = _seg_angle + BinaryResources.GetDouble(10)
                    Dim IsParallel As Boolean = False
                    ' Directions are compared through both cosine and sine, each rounded to a
                    ' stored precision. Angles that differ by a full turn therefore still match,
                    ' and matching both values rules out mirrored directions that share only one
                    ' of them.
                    If Math.Round(Math.Cos(_angle), BinaryResources.GetInt(15)) = Math.Round(Math.Cos(_seg_angle), BinaryResources.GetInt(15)) And Math.Round(Math.Sin(_angle), BinaryResources.GetInt(15)) = Math.Round(Math.Sin(_seg_angle), BinaryResources.GetInt(15)) Then
                        IsParallel = True
                    End If
                    If Not IsParallel AndAlso (Math.Round(Math.Cos(_angle), BinaryResources.GetInt(15)) = Math.Round(Math.Cos(_seg_angle_opposite), BinaryResources.GetInt(15)) And Math.Round(Math.Sin(_angle), BinaryResources.GetInt(15)) = Math.Round(Math.Sin(_seg_angle_opposite), BinaryResources.GetInt(15))) Then
                        IsParallel = True
                    End If
                    If IsParallel Then
                        Dim _start_vertex As NodeTools.Node = Perimeter.SEGS(s).GetStartVertexDX(SoilModel.Nodes, SoilModel.Connectors)
                        Dim _end_vertex As NodeTools.Node = Perimeter.SEGS(s).GetEndVertexDX(SoilModel.Nodes, SoilModel.Connectors)
                        ' Either vertex lying on the waler line, within the stored tolerance, is
                        ' enough. ElseIf keeps a segment from being added twice.
                        If GeometryHelpers.PointBelongsToLine(_waler_nodes(0), _waler_nodes(1), _start_vertex, BinaryResources.GetInt(2)) Then
                            ParallelSegments.Add(Perimeter.SEGS(s))
                        ElseIf GeometryHelpers.PointBelongsToLine(_waler_nodes(0), _waler_nodes(1), _end_vertex, BinaryResources.GetInt(2)) Then
                            ParallelSegments.Add(Perimeter.SEGS(s))
                        End If
                    End If
                End If
            Next
            Return ParallelSegments
        End Function

        ''' <summary>
        ''' Spreads a distributed load from a parallel wall segment onto this waler's result
        ''' stations for one stage. Each segment vertex is measured in plan from the waler's start
        ''' node and turned into a station index. A vertex at or beyond the waler's length maps to
        ''' the last station. The load is then added over the station range, and the pile point
        ''' loads within that range are placed.
        ''' </summary>
        Public Sub PassParallelWallSegmentDistributedLoad(ByRef iStage As Integer,
                                                          ByRef Segment As WallModel.WallSegment,
                                                          ByRef SoilModel As CountryLookup.ProjectModel,
                                                          ByRef dLoad As Double)
            GetHorizontalAngleRAD(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, False)
            Dim _waler_nodes = GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, True)
            ' The plan distance between the waler's two end nodes is used as its length. A vertex
            ' distance is tested against it to decide whether a station lookup is needed.
            Dim _waler_length As Double = GeometryHelpers.Node_DistancePlan(_waler_nodes(0), _waler_nodes(1))
            Dim _start_vertex As NodeTools.Node = Segment.GetStartVertexDX(SoilModel.Nodes, SoilModel.Connectors)
            Dim _end_vertex As NodeTools.Node = Segment.GetEndVertexDX(SoilModel.Nodes, SoilModel.Connectors)
            Dim _dist_start As Double = GeometryHelpers.Node_DistancePlan(_waler_nodes(0), _start_vertex)
            Dim _dist_end As Double = GeometryHelpers.Node_DistancePlan(_waler_nodes(0), _end_vertex)
            Dim _iStart As Integer
            Dim _iEnd As Integer
            ' Distances are plan distances without sign. Example: for a waler of length 10 and
            ' vertices at 2 and 14, the start maps to the station at 2 and the end to the last
            ' station. A negative lookup result is clamped to station 0.
            If _dist_start < _waler_length Then
                _iStart = Find_iAtL(_dist_start, Me.Results.SpanLength)
                _iStart = Math.Max(_iStart, 0)
            Else
                _iStart = Me.Results.SpanLength.GetUpperBound(0)
            End If
            If _dist_end < _waler_length Then
                _iEnd = Find_iAtL(_dist_end, Me.Results.SpanLength)
                _iEnd = Math.Max(_iEnd, 0)
            Else
                _iEnd = Me.Results.SpanLength.GetUpperBound(0)
            End If
            ' When both ends land on the same station, nothing is added. Otherwise, for stations 2
            ' to 5, WeightJ(2), WeightI and WeightJ of stations 3 and 4, and WeightI(5) each gain
            ' dLoad. The two boundary stations receive only one side each.
            If _iStart <> _iEnd Then
                Me.Results.RES(iStage).WeightJ(_iStart) += dLoad
                For _i = _iStart + 1 To _iEnd - 1
                    Me.Results.RES(iStage).WeightI(_i) += dLoad
                    Me.Results.RES(iStage).WeightJ(_i) += dLoad
                Next
                Me.Results.RES(iStage).WeightI(_iEnd) += dLoad
                ' The point loads use the same station range and start distance as the distributed
                ' load above.
                PlacePilePointLoadsWithinLimits(iStage, SoilModel, _dist_start, _iStart, _iEnd, Segment)
            End If
        End Sub

        ''' <summary>
        ''' Returns the walers attached to one segment of one perimeter. When OnlyActive is set,
        ''' only walers active at iStage are included. The result is an empty list, never Nothing,
        ''' when none match.
        ''' </summary>
        Public Shared Function ReturnMatchingWallSegment(ByRef iSegmentIndex As Integer,
                                                         ByRef iPerimeterIndex As Integer,
                                                         ByRef Walers As List(Of Waler),
                                                         ByVal OnlyActive As Boolean,
                                                         ByRef iStage As Integer) As List(Of Waler)
            Dim MatchingWalers As New List(Of Waler)
            If OnlyActive Then
                For Each _waler In Walers
                    If _waler.IsConnectedToWallSegment(iPerimeterIndex, iSegmentIndex) AndAlso _waler.ReturnIsActive(iStage) Then
                        MatchingWalers.Add(_waler)
                    End If
                Next
            Else
                For Each _waler In Walers
                    If _waler.IsConnectedToWallSegment(iPerimeterIndex, iSegmentIndex) Then
                        MatchingWalers.Add(_waler)
                    End If
                Next
            End If
            Return MatchingWalers
        End Function

        ''' <summary>
        ''' Like the simpler overload, but a waler is kept only if Node projects onto the line
        ''' segment between its start and end nodes. Walers with fewer than two nodes are skipped.
        ''' The projected point is computed into a local and then discarded.
        ''' </summary>
        Public Shared Function ReturnMatchingWallSegment(ByRef iSegmentIndex As Integer,
                                                         ByRef iPerimeterIndex As Integer,
                                                         ByRef Walers As List(Of Waler),
                                                         ByVal OnlyActive As Boolean,
                                                         ByRef iStage As Integer,
                                                         ByRef Segment As WallModel.WallSegment,
                                                         ByRef SoilModel As CountryLookup.ProjectModel,
                                                         ByRef Node As NodeTools.Node) As List(Of Waler)
            Dim MatchingWalers As New List(Of Waler)
            If OnlyActive Then
                For Each _waler In Walers
                    If _waler.IsConnectedToWallSegment(iPerimeterIndex, iSegmentIndex) AndAlso _waler.ReturnIsActive(iStage) Then
                        Dim _waler_nodes = _waler.GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, True)
                        If _waler_nodes.Count > 1 Then
                            Dim _projection As New NodeTools.Node(False)
                            If GeometryHelpers.FindProjectionPointToLineSegment(_waler_nodes(0), _waler_nodes(1), Node, _projection) Then
                                MatchingWalers.Add(_waler)
                            End If
                        End If
                    End If
                Next
            Else
                For Each _waler In Walers
                    If _waler.IsConnectedToWallSegment(iPerimeterIndex, iSegmentIndex) Then
                        Dim _waler_nodes = _waler.GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, True)
                        If _waler_nodes.Count > 1 Then
                            Dim _projection As New NodeTools.Node(False)
                            If GeometryHelpers.FindProjectionPointToLineSegment(_waler_nodes(0), _waler_nodes(1), Node, _projection) Then
                                MatchingWalers.Add(_waler)
                            End If
                        End If
                    End If
                Next
            End If
            Return MatchingWalers
        End Function

        ''' <summary>
        ''' Finds the point at dDistance from the waler's start node toward its end node. Limited is
        ''' passed on to the helper. The method returns Nothing when the helper cannot place the
        ''' point.
        ''' </summary>
        Public Function GetNodeAlongAxis(ByRef dDistance As Double, ByRef SoilModel As CountryLookup.ProjectModel, ByVal Limited As Boolean) As NodeTools.Node
            Dim _waler_nodes = GetStartEndNodes(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, SoilModel.Walers, True)
            Dim _node As New NodeTools.Node(False)
            If GeometryHelpers.Find_NodeBetweenNodes(_waler_nodes(0), _waler_nodes(1), dDistance, _node, Limited) Then
                Return _node
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Applies the shear-difference amplification to every waler in basic-stage mode, passing
        ''' each waler's own position.
        ''' </summary>
        Public Shared Sub AmplifyResultsForShearDiffFEM3D(ByRef SoilModel As CountryLookup.ProjectModel)
            For i = 0 To SoilModel.Walers.Count - 1
                SoilModel.Walers(i).AmplifyResultsForShearDiffFEM3D(SoilModel, i, True)
            Next
        End Sub
        ''' <summary>
        ''' Runs every stage from 0 to MaxNumberOfStages inclusive. A stage is processed only if the
        ''' FE model has computed it and this waler is active in it. A waler without results is
        ''' skipped.
        ''' </summary>
        Public Sub AmplifyResultsForShearDiffFEM3D(ByRef SoilModel As CountryLookup.ProjectModel, ByRef i As Integer, ByVal GenerateLoadsForBasicStage As Boolean)
            If Me.Results.RES Is Nothing Then Exit Sub
            For iStage = 0 To SoilModel.MaxNumberOfStages
                If SoilModel.FeModel.IsCalculated(iStage) = True Then
                    If Me.IsActive(iStage) = True Then
                        Me.AmplifyResultsForShearDiffFEM3D(SoilModel, iStage, i, GenerateLoadsForBasicStage)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Adjusts one stage's results so the jump at each support station agrees with that
        ''' support's reaction. First the start and end link indices are set, with a stored marker
        ''' value used when a connection is loaded from the previous waler. Then the support list is
        ''' built. Finally, between each pair of consecutive supports, the results are scaled by
        ''' factors derived from reaction divided by jump.
        ''' </summary>
        Public Sub AmplifyResultsForShearDiffFEM3D(
            ByRef SoilModel As CountryLookup.ProjectModel,
            ByRef iStage As Integer,
            ByRef i As Integer,
            ByVal GenerateLoadsForBasicStage As Boolean)

            Dim dLoadEnd As Double = BinaryResources.GetDouble(8)
            Dim iStartLoadArraysLimits As Integer = 0
            ' The station range covers the whole CoordX array, so the RES arrays for the stage
            ' must be at least that long.
            Dim iEndLoadArraysLimits As Integer = Me.Results.CoordX.GetUpperBound(0)
            Dim iStartNodeIndex As Integer
            Dim iEndNodeIndex As Integer
            Dim iStartNodeIndex_NP As Integer
            Dim iEndNodeIndex_NP As Integer

            iStartNodeIndex = Me.StartWalerIndex
            iEndNodeIndex = Me.EndWalerIndex
            iStartNodeIndex_NP = iStartNodeIndex
            iEndNodeIndex_NP = iEndNodeIndex

            ' Outside basic-stage mode, the marker replaces a link whenever its connection is
            ' loaded from the previous waler, and the _NP indices copy the result.
            If GenerateLoadsForBasicStage = False Then
                If Me.StartConnectionIsLoadedFromPreviousWaler = True Then
                    iStartNodeIndex = BinaryResources.GetInt(175)
                End If
                If Me.EndConnectionIsLoadedFromPreviousWaler = True Then
                    iEndNodeIndex = BinaryResources.GetInt(175)
                End If
                iStartNodeIndex_NP = iStartNodeIndex
                iEndNodeIndex_NP = iEndNodeIndex
            Else
                ' In basic-stage mode the _NP indices are looked up from the walers list. The
                ' marker is applied only when the looked-up index equals the stored link.
                iStartNodeIndex_NP = GetStartWalerIndex(SoilModel.Walers, True)
                iEndNodeIndex_NP = GetStartWalerIndex(SoilModel.Walers, True)
                If iStartNodeIndex_NP = Me.StartWalerIndex Then
                    If Me.StartConnectionIsLoadedFromPreviousWaler = True Then
                        iStartNodeIndex = BinaryResources.GetInt(175)
                    End If
                End If
                If iEndNodeIndex_NP = Me.EndWalerIndex Then
                    If Me.EndConnectionIsLoadedFromPreviousWaler = True Then
                        iEndNodeIndex = BinaryResources.GetInt(175)
                    End If
                End If
            End If

            ' calculate load effect
            Dim explanation As New FormulaFormatting.FractionBuilder
            Dim explain As Boolean = False
            Dim BeamFixitySetsFreeEnds As List(Of WalerFixity) = Me.SetWalerBeamFixitySetsFreeEnds(iStage,
                                                                                                  explain,
                                                                                                  explanation,
                                                                                                  i,
                                                                                                  iStartNodeIndex,
                                                                                                  iEndNodeIndex,
                                                                                                  SoilModel,
                                                                                                  GenerateLoadsForBasicStage,
                                                                                                  iStartNodeIndex_NP,
                                                                                                  iEndNodeIndex_NP,
                                                                                                  dLoadEnd,
                                                                                                  iStartLoadArraysLimits,
                                                                                                  iEndLoadArraysLimits,
                                                                                                  False)
            ' Reading the last station requires SpanLength to be filled before this method runs.
            Dim dFreeEndLength As Double = Me.Results.SpanLength(Me.Results.SpanLength.GetUpperBound(0))

            ' modify reactions
            Dim _angle As Double = GetHorizontalAngleRAD(SoilModel.Nodes, SoilModel.Connectors, SoilModel.WallPerimeters, False) + BinaryResources.GetDouble(12)
            ' One factor per station for the VI and VJ values. Every entry starts at the same
            ' stored fill value, and that value also serves as the "no change" factor in the tests
            ' below.
            Dim _VI(iEndLoadArraysLimits) As Double
            Dim _MJ(iEndLoadArraysLimits) As Double
            GeometryHelpers.ArraySetVal(_VI, BinaryResources.GetDouble(9))
            GeometryHelpers.ArraySetVal(_MJ, BinaryResources.GetDouble(9))
            Dim _i As Integer
            ' Each pass handles the stretch between support _a and support _a+1. The GroupIds give
            ' the stations at the two ends of the stretch.
            For _a = 0 To BeamFixitySetsFreeEnds.Count - BinaryResources.GetInt(3)
                Dim _iStart As Integer = BeamFixitySetsFreeEnds(_a).GroupId
                Dim _iEnd As Integer = BeamFixitySetsFreeEnds(_a + 1).GroupId
                Dim Modify_end_start As Double = BinaryResources.GetDouble(9)
                Dim Modify_end_end As Double = BinaryResources.GetDouble(9)
                ' GetReaction is given the waler's plan angle offset by a stored value, so the
                ' reactions are taken in that direction.
                Dim _ReactionByIStart As Double = BeamFixitySetsFreeEnds(_a).GetReaction(SoilModel, iStage, True, True, _angle)
                Dim _ReactionByIEnd As Double = BeamFixitySetsFreeEnds(_a + 1).GetReaction(SoilModel, iStage, True, True, _angle)

                ' Despite the name, this is the difference between the VI and VJ values at the
                ' station, i.e. the jump across the support.
                Dim _MI_Start As Double = Me.Results.RES(iStage).VI(_iStart) - Me.Results.RES(iStage).VJ(_iStart)
                Dim _MI_End As Double = Me.Results.RES(iStage).VI(_iEnd) - Me.Results.RES(iStage).VJ(_iEnd)
                ' A ratio is formed only when both the reaction and the jump are nonzero, which
                ' avoids dividing by zero. The start factor also skips station 0. Example: a
                ' reaction of 12 over a jump of -8 gives the factor 1.5.
                If _ReactionByIStart <> BinaryResources.GetDouble(8) And _iStart > 0 AndAlso _MI_Start <> BinaryResources.GetDouble(8) Then
                    Modify_end_start = Math.Abs(_ReactionByIStart / _MI_Start)
                End If
                If _ReactionByIEnd <> BinaryResources.GetDouble(8) And _iStart < iEndLoadArraysLimits AndAlso _MI_End <> BinaryResources.GetDouble(8) Then
                    Modify_end_end = Math.Abs(_ReactionByIEnd / _MI_End)
                End If
                ' The factors are raised to at least the fill value, so a ratio below it never
                ' weakens the results.
                Modify_end_end = Math.Max(Modify_end_end, BinaryResources.GetDouble(9))
                Modify_end_start = Math.Max(Modify_end_start, BinaryResources.GetDouble(9))
                ' Scaling happens only if at least one end factor differs from the fill value, so
                ' a stretch with no effective change is left untouched.
                If Modify_end_end <> BinaryResources.GetDouble(9) Or Modify_end_start <> BinaryResources.GetDouble(9) Then

                    Dim Modify_Vjj As Double = BinaryResources.GetDouble(9)
                    Me.Results.RES(iStage).MJ(_iStart) *= Modify_end_start
                    _MJ(_iStart) = Modify_end_start
                    For _i = _iStart + 1 To _iEnd - 1
                        ' The factor at each interior station comes from Find_VALinBetweenX, given
                        ' this station's position and the two end stations' positions and factors.
                        Modify_Vjj = GeometryHelpers.Find_VALinBetweenX(Me.Results.SpanLength(_i), Me.Results.SpanLength(_iStart), Modify_end_start, Me.Results.SpanLength(_iEnd), Modify_end_end)

                        Me.Results.RES(iStage).MI(_i) *= Modify_Vjj
                        Me.Results.RES(iStage).MJ(_i) *= Modify_Vjj
                        _VI(_iStart) = Modify_Vjj
                        _VI(_iStart) = Modify_Vjj
                    Next
                    ' The end station is scaled on its MI side only, and the start station on its
                    ' MJ side only, so that each boundary is scaled for this stretch alone.
                    Me.Results.RES(iStage).MI(_iEnd) *= Modify_end_end
                    _VI(_iStart) = Modify_end_end
                End If
            Next
            ' Finally, each station's VI and VJ are multiplied by the collected factors. Entries
            ' never set keep the fill value.
            For _i = 0 To iEndLoadArraysLimits
                Me.Results.RES(iStage).VI(_i) *= _VI(_i)
                Me.Results.RES(iStage).VJ(_i) *= _MJ(_i)
            Next
        End Sub

        ''' <summary>
        ''' Forwards the new stage index to every waler so that each can extend its own per-stage
        ''' data.
        ''' </summary>
        Public Shared Sub AddStage(ByRef NewStageIndex As Integer, ByRef Walers As List(Of Waler))
            For Each _waler In Walers
                _waler.AddStage(NewStageIndex)
            Next

        End Sub
        ''' <summary>
        ''' Forwards the deleted stage index to every waler so that each can remove that stage from
        ''' its own data.
        ''' </summary>
        Public Shared Sub Deletetage(ByRef iIndex As Integer, ByRef Walers As List(Of Waler))
            For Each _waler In Walers
                _waler.DeleteStage(iIndex)
            Next

        End Sub
    End Class

End Module
