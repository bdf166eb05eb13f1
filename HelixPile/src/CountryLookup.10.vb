Partial Module CountryLookup

    Partial Public Class ProjectModel


        ''' <summary>
        ''' Takes a node or connector out of the model and then walks every dependent collection in
        ''' a fixed order, so that each pass sees the removals made by the passes before it. Struts
        ''' are checked after walers, and ledgers after struts, so a ledger whose strut was just
        ''' dropped is dropped too. nodeIndex must still be the removed item's position, because
        ''' anchors compare their stored node index against it.
        ''' </summary>
        Public Sub DeletedNodeProject3D(ByRef nodeIndex As Integer, ByRef nodeTag As String, isConnector As Boolean)
            ' isConnector picks which list nodeIndex points into. The same flag reappears on
            ' points as IsVAR, which decides whether a tag resolves against Connectors or Nodes.
            If isConnector Then
                Me.Connectors.RemoveAt(nodeIndex)
            Else
                Me.Nodes.RemoveAt(nodeIndex)
            End If
            ' RemoveAt shifts every later node down by one, so each perimeter first drops the
            ' points carrying the deleted tag and then re-derives the indexes of its remaining
            ' points from both lists.
            For Each perimeter As Perimeters2.Perimeter In Me.Perimeters
                perimeter.RemoveNode(nodeTag)
                perimeter.PassIndexesToPoints(Me.Nodes, Me.Connectors)
            Next
            ' The wall segments attached to the tag are deleted first, with the perimeter's own
            ' position e and the model passed along. The start and end indexes of the surviving
            ' segments are then looked up again from their tags, because they may have shifted.
            For e As Integer = 0 To Me.WallPerimeters.Count - 1
                Me.WallPerimeters(e).DeleteWallSegmentsAttachedToNodeTag(nodeTag, e, Me)
                Me.ResetWallPerimeterSegmentStartEndNodeIndexes(Me.WallPerimeters(e))
            Next
            ' Nothing is removed in this pass. Each waler's start and end neighbour index is found
            ' again by tag, and a neighbour tag that no longer resolves (a negative index) is
            ' cleared to an empty tag with index -1. The node indexes of the waler's own end
            ' points are then refreshed from their tags.
            For e As Integer = Me.Walers.Count - 1 To 0 Step -1
                Dim wale As WalerAnalysis.Waler = Me.Walers(e)
                Dim wl1Index As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Me.Walers, wale.StartWalerTag)
                Dim wl2Index As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Me.Walers, wale.EndWalerTag)
                If wl1Index < 0 Then
                    wale.StartWalerTag = ""
                    wale.StartWalerIndex = -1
                Else
                    wale.StartWalerIndex = wl1Index
                End If
                If wl2Index < 0 Then
                    wale.EndWalerTag = ""
                    wale.EndWalerIndex = -1
                Else
                    wale.EndWalerIndex = wl2Index
                End If
                If wale.StartPT IsNot Nothing Then
                    Me.SetPerimeterPointInfoIndexFromTag(wale.StartPT)
                End If
                If wale.EndPT IsNot Nothing Then
                    Me.SetPerimeterPointInfoIndexFromTag(wale.EndPT)
                End If
            Next
            ' The pass runs backwards so that RemoveAt(e) leaves the indexes of the struts still
            ' to be visited unchanged. Continue For stops a strut that was already removed from
            ' being tested again, or removed a second time.
            For e As Integer = Me.Struts.Count - 1 To 0 Step -1
                With Me.Struts(e)
                    Dim tp As Integer = Me.Struts(e).GENERALTYPE
                    Select Case tp
                        ' A general type of 0 can hang on two walers, and the strut goes if either
                        ' waler it uses is no longer found by tag. A general type of 1 is checked
                        ' only against its first waler; any other type is kept.
                        Case 0
                            If .UseWaleN1 Then
                                If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .WL1_TAG) Is Nothing Then
                                    Me.Struts.RemoveAt(e)
                                    Continue For
                                End If
                            End If
                            If .UseWaleN2 Then
                                If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .WL2_TAG) Is Nothing Then
                                    Me.Struts.RemoveAt(e)
                                    Continue For
                                End If
                            End If
                        Case 1
                            If .UseWaleN1 Then
                                If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .WL1_TAG) Is Nothing Then
                                    Me.Struts.RemoveAt(e)
                                    Continue For
                                End If
                            End If
                    End Select
                End With
            Next
            ' Anchors are checked at both ends. A connection kind of 1 means the end is tied to a
            ' waler, found by tag. For the kind given by BinaryResources.GetInt(3), the anchor
            ' goes when that end's node index equals the deleted position.
            For e As Integer = Me.Anchors.Count - 1 To 0 Step -1
                With Me.Anchors(e)
                    Select Case .StartConnectionKind
                        Case 1
                            If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .StartWalerTag) Is Nothing Then
                                Me.Anchors.RemoveAt(e)
                                Continue For
                            End If
                        Case BinaryResources.GetInt(3)
                            If .StartNodeIndex = nodeIndex Then
                                Me.Anchors.RemoveAt(e)
                                Continue For
                            End If
                    End Select
                    ' The With block evaluated Me.Anchors(e) once, so the end checks still read
                    ' this anchor's fields. A start check that removed it has already moved on
                    ' with Continue For.
                    Select Case .EndConnectionKind
                        Case 1
                            If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .EndWalerTag) Is Nothing Then
                                Me.Anchors.RemoveAt(e)
                            End If
                        Case BinaryResources.GetInt(3)
                            If .EndNodeIndex = nodeIndex Then Me.Anchors.RemoveAt(e)
                    End Select
                End With
            Next
            ' A ledger needs both its strut and its waler, each found by tag. It is removed when
            ' either is missing, which includes struts dropped in the pass above.
            For e As Integer = Me.Ledgers.Count - 1 To 0 Step -1
                With Me.Ledgers(e)
                    If StrutHelpers.Strut.ReturnFromTag(Me.Struts, .STRUT_TAG) Is Nothing Then
                        Me.Ledgers.RemoveAt(e)
                    Else
                        If WalerAnalysis.Waler.ReturnFromTag(Me.Walers, .WALER_TAG) Is Nothing Then
                            Me.Ledgers.RemoveAt(e)
                        End If
                    End If
                End With
            Next

        End Sub

        ''' <summary>
        ''' Refreshes only the node indexes of each segment's end points, leaving the tags as they
        ''' are. This brings the indexes back in line after items are deleted from Nodes or
        ''' Connectors.
        ''' </summary>
        Public Sub ResetWallPerimeterSegmentStartEndNodeIndexes(ByRef wallPerimeter As WallModel.WallPerimeter)
            For Each wp As WallModel.WallSegment In wallPerimeter.SEGS
                With wp
                    Me.SetPerimeterPointInfoIndexFromTag(.StartPT)
                    Me.SetPerimeterPointInfoIndexFromTag(.EndPT)
                End With
            Next
        End Sub


        ''' <summary>
        ''' Removes the walers that sit on the deleted wall segment of the given perimeter. On that
        ''' perimeter, walers on later segments move down one place to follow the shortened segment
        ''' list. For example, deleting segment 2 turns a waler on segment 4 into one on segment 3,
        ''' while walers on segment 1 are untouched. The loop runs backwards so removals do not skip
        ''' entries.
        ''' </summary>
        Public Sub DeleteWaleSegmentsAttachedToWallSegment(ByRef perimeterIndex As Integer, ByRef segmentIndex As Integer)
            For i As Integer = (Me.Walers.Count - 1) To 0 Step -1
                If Me.Walers(i).WP_Index = perimeterIndex Then
                    If Me.Walers(i).WS_Index = segmentIndex Then
                        Me.Walers.RemoveAt(i)
                    ElseIf Me.Walers(i).WS_Index > segmentIndex Then
                        Me.Walers(i).WS_Index -= 1
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Tags are compared exactly, so case matters, unlike the wall item lookups below.
        ''' perimeterIndex is written only on a match and keeps its incoming value when nothing is
        ''' found.
        ''' </summary>
        Public Function GetWallSegmentByTag(ByRef tag As String, Optional ByRef perimeterIndex As Integer = -1) As WallModel.WallSegment
            If Me.WallPerimeters.Count = 0 Then Return Nothing
            For i As Integer = 0 To Me.WallPerimeters.Count - 1
                For j As Integer = 0 To Me.WallPerimeters(i).SEGS.Count - 1
                    If Me.WallPerimeters(i).SEGS(j).Tag = tag Then
                        perimeterIndex = i
                        Return Me.WallPerimeters(i).SEGS(j)
                    End If
                Next
            Next
            Return Nothing
        End Function

        Public Function GetSegmentDxByTag(ByVal tag As String) As DeepExLink.WallSegmentDx
            Return Me.DxLink.internalProject.CurrentModel.FindSegmentByTag(tag)
        End Function

        ''' <summary>
        ''' Searches only the items of one known segment, comparing tags without regard to case. It
        ''' returns Nothing when there are no perimeters or perimeterIndex is past the last one.
        ''' </summary>
        Public Function GetWallItemDXByTag(ByRef tag As String, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef perimeterIndex As Integer, ByRef segmentIndex As Integer, ByRef project As ProjectModel) As DeepExLink.WallItemDx
            If perimeters.Count = 0 Then Return Nothing
            If perimeterIndex > (perimeters.Count - 1) Then Return Nothing
            Dim wis As List(Of DeepExLink.WallItemDx) = New List(Of DeepExLink.WallItemDx)
            wis = perimeters(perimeterIndex).SEGS(segmentIndex).GetItemList(project)
            If wis.Count > 0 Then
                For i As Integer = 0 To wis.Count - 1
                    If tag.ToUpper = wis(i).Tag.ToUpper Then
                        Return wis(i)
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Gives the same case-insensitive match for a segment already in hand, and reports the
        ''' item's position in the segment's item list. itemIndex is left unchanged on a miss.
        ''' </summary>
        Public Function GetWallItemDXByTag(ByRef tag As String, ByRef segment As WallModel.WallSegment, ByRef project As ProjectModel, Optional ByRef itemIndex As Integer = -1) As DeepExLink.WallItemDx
            If segment Is Nothing Then Return Nothing
            Dim wis As List(Of DeepExLink.WallItemDx) = New List(Of DeepExLink.WallItemDx)
            wis = segment.GetItemList(project)
            If wis.Count > 0 Then
                For i As Integer = 0 To wis.Count - 1
                    If tag.ToUpper = wis(i).Tag.ToUpper Then
                        itemIndex = i
                        Return wis(i)
                    End If
                Next
            End If
            Return Nothing
        End Function


        ''' <summary>
        ''' Scans every segment of every perimeter, building each segment's item list against this
        ''' model, and returns the first item whose tag matches without regard to case. On a miss
        ''' both indexes are set to -1. The early return for an empty list leaves them as they were.
        ''' </summary>
        Public Function FindWallItemDXByTag(ByRef tag As String, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef perimeterIndex As Integer, ByRef segmentIndex As Integer) As DeepExLink.WallItemDx
            If perimeters.Count = 0 Then Return Nothing
            For i As Integer = 0 To perimeters.Count - 1
                For j As Integer = 0 To perimeters(i).SEGS.Count - 1
                    Dim wis As List(Of DeepExLink.WallItemDx) = New List(Of DeepExLink.WallItemDx)
                    wis = perimeters(i).SEGS(j).GetItemList(Me)
                    If wis.Count > 0 Then
                        For k As Integer = 0 To wis.Count - 1
                            If tag.ToUpper = wis(k).Tag.ToUpper Then
                                perimeterIndex = i
                                segmentIndex = j
                                Return wis(k)
                            End If
                        Next
                    End If
                Next
            Next
            perimeterIndex = -1
            segmentIndex = -1
            Return Nothing
        End Function

        ''' <summary>
        ''' Works like FindWallItemDXByTag but matches the item Name instead of its Tag, also
        ''' without regard to case and with the same -1 results on a miss.
        ''' </summary>
        Public Function FindWallItemDXByName(ByRef name As String, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef perimeterIndex As Integer, ByRef segmentIndex As Integer) As DeepExLink.WallItemDx
            If perimeters.Count = 0 Then Return Nothing
            For i As Integer = 0 To perimeters.Count - 1
                For j As Integer = 0 To perimeters(i).SEGS.Count - 1
                    Dim wis As List(Of DeepExLink.WallItemDx) = New List(Of DeepExLink.WallItemDx)
                    wis = perimeters(i).SEGS(j).GetItemList(Me)
                    If wis.Count > 0 Then
                        For k As Integer = 0 To wis.Count - 1
                            If name.ToUpper = wis(k).Name.ToUpper Then
                                perimeterIndex = i
                                segmentIndex = j
                                Return wis(k)
                            End If
                        Next
                    End If
                Next
            Next
            perimeterIndex = -1
            segmentIndex = -1
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the segment that owns the matching item rather than the item itself, and reports
        ''' only which perimeter it was found on. perimeterIndex keeps its value when there is no
        ''' match.
        ''' </summary>
        Public Function GetWallSegmentWithWallItemDXByTag(ByRef tag As String, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef perimeterIndex As Integer) As WallModel.WallSegment
            If perimeters.Count <= 0 Then Return Nothing
            For i As Integer = 0 To perimeters.Count - 1
                If perimeters(i).SEGS.Count <= 0 Then Continue For
                For j As Integer = 0 To perimeters(i).SEGS.Count - 1
                    Dim wis As List(Of DeepExLink.WallItemDx) = New List(Of DeepExLink.WallItemDx)
                    wis = perimeters(i).SEGS(j).GetItemList(Me)
                    If wis.Count > 0 Then
                        For k As Integer = 0 To wis.Count - 1
                            If tag.ToUpper = wis(k).Tag.ToUpper Then
                                perimeterIndex = i
                                Return perimeters(i).SEGS(j)
                            End If
                        Next
                    End If
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Hands out the current counter value and then advances it, so consecutive calls never
        ''' repeat a value. For example, a counter at 7 returns 7 and leaves 8. The three methods
        ''' below follow the same pattern on their own fields.
        ''' </summary>
        Public Function GetNextAvailablePerimeterIndex() As Integer
            Dim result As Integer = Me.NextPerimeterIndex
            Me.NextPerimeterIndex += 1
            Return result
        End Function

        Public Function GetNextAvailableFootingIndex() As Integer
            Dim result As Integer = Me.LevelIndex
            Me.LevelIndex += 1
            Return result
        End Function

        Public Function GetNextAvailableBearingPlateIndex() As Integer
            Dim result As Integer = Me.NextBearingPlateIndex
            Me.NextBearingPlateIndex += 1
            Return result
        End Function

        Public Function GetNextAvailableGeoSectionIndex() As Integer
            Dim result As Integer = Me.AnchorCount
            Me.AnchorCount += 1
            Return result
        End Function


        Public Function GetNextGeoSectionTag() As Integer
            Dim prefix As String = ""
            Dim tagText As String = prefix & Me.GetNextAvailableGeoSectionIndex
            GetNextGeoSectionTag = 0
        End Function

        ''' <summary>
        ''' Every boring from index 1 on that lacks a positive database id gets a fresh negative one
        ''' from the shared counter, which keeps it apart from stored positive ids. For example,
        ''' with the counter at 4, two such borings receive -5 and -6, and the counter ends at 6.
        ''' Index 0 is not visited.
        ''' </summary>
        Public Sub SetBoringCounters()
            For i As Integer = 1 To Me.Borings.Count - 1
                If Me.Borings(i).DataBaseID <= 0 Then
                    Me.BoringIdCounter += 1
                    Me.Borings(i).DataBaseID = 0 - Me.BoringIdCounter
                End If
            Next
        End Sub

        ''' <summary>
        ''' An SPT index on a boring, or a CPT index on a design section, that points past the last
        ''' record is reset to -1. For example, with three SPT records the last valid index is 2, so
        ''' an index of 3 becomes -1. Borings are visited from index 1, as in SetBoringCounters.
        ''' </summary>
        Public Sub ExamineSPTCPTrecordIndexes()
            Dim sptcount As Integer = Me.SptRecords.Count - 1
            Dim cptcount As Integer = Me.CptRecords.Count - 1
            For i As Integer = 1 To Me.Borings.Count - 1
                If Me.Borings(i).SPTindex > sptcount Then
                    Me.Borings(i).SPTindex = -1
                End If
            Next
            For Each section As SummaryTableBuilder.DesignSection In Me.DesignSections
                If section.CPTindex > cptcount Then
                    section.CPTindex = -1
                End If
            Next
        End Sub

        ''' <summary>
        ''' Replaces the linked project with a fresh one and clears both update flags.
        ''' InitializeFromFile relies on these cleared flags to decide what to rebuild.
        ''' </summary>
        Public Sub InitializeAsNew()
            Me.DxLink.internalProject = New DeepExLink.DeepExProject
            Me.DxLink.wallPerimetersUpdated = False
            Me.DxLink.wallTemplatesUpdated = False
        End Sub

        Public Sub InitializeFromProject()
            Me.DxLink.UpdateFromProject(Me)
            Me.DxLink.updateWallTemplates(Me)
        End Sub

        ''' <summary>
        ''' Loading from the save file is tried first, and only if that reports failure is the link
        ''' rebuilt from the given project. The wall templates are rebuilt only when the flag is
        ''' still False after loading.
        ''' </summary>
        Public Sub InitializeFromFile(ByRef project As ProjectModel)
            Me.InitializeAsNew()
            If Me.DxLink.UpdateFromSaveFile() = False Then
                Me.DxLink.UpdateFromProject(project)
            End If
            If Me.DxLink.wallTemplatesUpdated = False Then
                Me.DxLink.updateWallTemplates(Me)
            End If
        End Sub

        ''' <summary>
        ''' An export is tried only when a project path exists and the wall perimeters are flagged
        ''' as updated. The outcome is written to the console, and True is returned only when
        ''' ExportProjectToXML succeeds.
        ''' </summary>
        Public Function SaveNextToProject() As Boolean
            If Me.HasProjectPath Then
                If Me.DxLink.wallPerimetersUpdated Then
                    If Me.DxLink.ExportProjectToXML() = True Then
                        Console.WriteLine("upload to cloud successful")
                        Return True
                    Else
                        Console.WriteLine("Error uploading project to cloud")
                        Return False
                    End If
                End If
            Else
                Console.WriteLine("No Project Currently loaded")
            End If
        End Function

        Public Sub SetWallPerimeter3DInfoTags(ByVal checkExisting As Boolean)
            For Each wallPerimeter As WallModel.WallPerimeter In Me.WallPerimeters
                Me.SetWallPerimeter3DPointInfoTags(wallPerimeter, checkExisting)
            Next
        End Sub

        ''' <summary>
        ''' Here the node index is taken as correct and the tag is rewritten from it. With
        ''' checkExisting, a tag is rewritten only when it is empty or no longer resolves to the
        ''' stored index. Without it, every tag is rewritten. The same rule is used by the waler and
        ''' perimeter variants below.
        ''' </summary>
        Public Sub SetWallPerimeter3DPointInfoTags(ByRef wallPerimeter As WallModel.WallPerimeter, ByVal checkExisting As Boolean)
            If checkExisting Then
                For Each wallSegment As WallModel.WallSegment In wallPerimeter.SEGS
                    If wallSegment.StartPT.NodeTag = "" Then
                        Me.SetPerimeterPointInfoTagFromIndex(wallSegment.StartPT)
                    Else
                        If Not Me.PerimeterPointInfoTagMatchesIndex(wallSegment.StartPT) Then
                            Me.SetPerimeterPointInfoTagFromIndex(wallSegment.StartPT)
                        End If
                    End If

                    If wallSegment.EndPT.NodeTag = "" Then
                        Me.SetPerimeterPointInfoTagFromIndex(wallSegment.EndPT)
                    Else
                        If Not Me.PerimeterPointInfoTagMatchesIndex(wallSegment.EndPT) Then
                            Me.SetPerimeterPointInfoTagFromIndex(wallSegment.EndPT)
                        End If
                    End If
                Next
            Else
                For Each wallSegment As WallModel.WallSegment In wallPerimeter.SEGS
                    Me.SetPerimeterPointInfoTagFromIndex(wallSegment.StartPT)
                    Me.SetPerimeterPointInfoTagFromIndex(wallSegment.EndPT)
                Next
            End If
        End Sub
        Public Sub SetWaleSegments3DPointInfoTags(ByVal checkExisting As Boolean)
            For Each waler As WalerAnalysis.Waler In Me.Walers
                Me.SetWaleSegment3DPointInfoTags(waler, checkExisting)
            Next
        End Sub
        ''' <summary>
        ''' Applies the same tag-from-index rule to a waler's two end points.
        ''' </summary>
        Public Sub SetWaleSegment3DPointInfoTags(ByRef waler As WalerAnalysis.Waler, ByVal checkExisting As Boolean)

            If checkExisting Then
                If waler.StartPT.NodeTag = "" Then
                    Me.SetPerimeterPointInfoTagFromIndex(waler.StartPT)
                Else
                    If Not Me.PerimeterPointInfoTagMatchesIndex(waler.StartPT) Then
                        Me.SetPerimeterPointInfoTagFromIndex(waler.StartPT)
                    End If
                End If

                If waler.EndPT.NodeTag = "" Then
                    Me.SetPerimeterPointInfoTagFromIndex(waler.EndPT)
                Else
                    If Not Me.PerimeterPointInfoTagMatchesIndex(waler.EndPT) Then
                        Me.SetPerimeterPointInfoTagFromIndex(waler.EndPT)
                    End If
                End If
            Else
                Me.SetPerimeterPointInfoTagFromIndex(waler.StartPT)
                Me.SetPerimeterPointInfoTagFromIndex(waler.EndPT)
            End If

        End Sub
        Public Sub SetPerimeter3DInfoTags(ByVal checkExisting As Boolean)
            For Each perimeter As Perimeters2.Perimeter In Me.Perimeters
                Me.SetPerimeter3DPointInfoTags(perimeter, checkExisting)
            Next
        End Sub

        ''' <summary>
        ''' Applies the same tag-from-index rule to every point of a plain perimeter.
        ''' </summary>
        Public Sub SetPerimeter3DPointInfoTags(ByRef perimeter As Perimeters2.Perimeter, ByVal checkExisting As Boolean)
            If checkExisting Then
                For Each point As Perimeters2.PerimeterPoint In perimeter.Points
                    If point.NodeTag = "" Then
                        Me.SetPerimeterPointInfoTagFromIndex(point)
                    Else
                        If Not Me.PerimeterPointInfoTagMatchesIndex(point) Then
                            Me.SetPerimeterPointInfoTagFromIndex(point)
                        End If
                    End If
                Next
            Else
                For Each point As Perimeters2.PerimeterPoint In perimeter.Points
                    Me.SetPerimeterPointInfoTagFromIndex(point)
                Next
            End If

        End Sub
        ''' <summary>
        ''' IsVAR points take their tag from the Connectors list; all others take it from Nodes.
        ''' </summary>
        Public Sub SetPerimeterPointInfoTagFromIndex(ByRef point As Perimeters2.PerimeterPoint)
            If point.IsVAR Then
                point.NodeTag = GeometryHelpers.NodeWithLayers.ReturnNodeTagFromIndex(Me.Connectors, point.NodeIndex)
            Else
                point.NodeTag = NodeTools.Node.ReturnNodeTagFromIndex(Me.Nodes, point.NodeIndex)
            End If
        End Sub


        ''' <summary>
        ''' This is the opposite direction to SetPerimeterPointInfoTagFromIndex: the tag is taken as
        ''' correct and the index is looked it up, using the same IsVAR choice of list.
        ''' </summary>
        Public Sub SetPerimeterPointInfoIndexFromTag(ByRef point As Perimeters2.PerimeterPoint)
            If point.IsVAR Then
                point.NodeIndex = GeometryHelpers.NodeWithLayers.ReturnNodeIndexFromTag(Me.Connectors, point.NodeTag)
            Else
                point.NodeIndex = NodeTools.Node.ReturnNodeIndexFromTag(Me.Nodes, point.NodeTag)
            End If
        End Sub


        Public Sub SetPerimeter3DPointInfoNodeIndexes(ByRef perimeter As Perimeters2.Perimeter)
            For Each ptInfoX As Perimeters2.PerimeterPoint In perimeter.Points
                Me.SetPerimeterPointInfoIndexFromTag(ptInfoX)
            Next
        End Sub

        ''' <summary>
        ''' Resolves the point's tag in the list picked by IsVAR and reports whether that gives the
        ''' stored index. A tag that does not resolve matches only if the stored index equals
        ''' whatever the lookup returns for a miss.
        ''' </summary>
        Public Function PerimeterPointInfoTagMatchesIndex(ByRef point As Perimeters2.PerimeterPoint) As Boolean
            Dim nodeIdx As Integer = 0
            If point.IsVAR Then
                nodeIdx = GeometryHelpers.NodeWithLayers.ReturnNodeIndexFromTag(Me.Connectors, point.NodeTag)
            Else
                nodeIdx = NodeTools.Node.ReturnNodeIndexFromTag(Me.Nodes, point.NodeTag)
            End If
            If Not point.NodeIndex = nodeIdx Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Refreshes indexes from tags for plain perimeters, wall perimeters and walers, in that
        ''' order. This is the tag-driven counterpart of the Set…InfoTags methods.
        ''' </summary>
        Public Sub SetPointInfoIndexesFromTags()
            Me.SetPerimeter3DInfoIndexes()
            Me.SetWallPerimeters3DInfoIndexes()
            Me.SetWaleSegments3DInfoIndexes()
        End Sub
        Public Sub SetPerimeter3DInfoIndexes()
            For Each perimeter As Perimeters2.Perimeter In Me.Perimeters
                Me.SetPerimeter3DPointInfoNodeIndexes(perimeter)
            Next
        End Sub

        ''' <summary>
        ''' Builds a 3D point from whatever the point's tag resolves to now, naming it with that
        ''' index, and returns Nothing when the tag no longer resolves. A connector holds one Z
        ''' value per layer, and layerIndex is clamped into that array. For example, with three Z
        ''' values a layerIndex of 5 reads Z(2), and a layerIndex of -1 reads Z(0).
        ''' </summary>
        Public Function ReturnNode3DfromPerimeterPointInfo(ByRef point As Perimeters2.PerimeterPoint, Optional ByRef layerIndex As Integer = 0) As SlabReinforcement.SlabPoint
            Dim nodeIdx As Integer = 0
            If point.IsVAR Then
                nodeIdx = GeometryHelpers.NodeWithLayers.ReturnNodeIndexFromTag(Me.Connectors, point.NodeTag)
                If nodeIdx < 0 Then Return Nothing
                Dim nc As New SlabReinforcement.SlabPoint With {.X = Me.Connectors(nodeIdx).X, .Y = Me.Connectors(nodeIdx).Y}
                Dim sampleIndex As Integer = Math.Max(0, Math.Min(Me.Connectors(nodeIdx).Z.GetUpperBound(0), layerIndex))
                nc.Z = Me.Connectors(nodeIdx).Z(sampleIndex)
                nc.Name = nodeIdx
                Return nc
            Else
                nodeIdx = NodeTools.Node.ReturnNodeIndexFromTag(Me.Nodes, point.NodeTag)
                If nodeIdx < 0 Then Return Nothing
                Return New SlabReinforcement.SlabPoint With {.Name = nodeIdx, .X = Me.Nodes(nodeIdx).X, .Y = Me.Nodes(nodeIdx).Y, .Z = Me.Nodes(nodeIdx).Z}
            End If
        End Function

        Public Sub SetWallPerimeters3DInfoIndexes()
            For Each wallPerimeter As WallModel.WallPerimeter In Me.WallPerimeters
                Me.SetWallPerimeter3DInfoIndexes(wallPerimeter)
            Next

        End Sub

        ''' <summary>
        ''' Re-derives the node indexes of each segment's start and end points from their tags.
        ''' </summary>
        Public Sub SetWallPerimeter3DInfoIndexes(ByRef wallPerimeter As WallModel.WallPerimeter)

            For Each wallSegment As WallModel.WallSegment In wallPerimeter.SEGS
                Me.SetPerimeterPointInfoIndexFromTag(wallSegment.StartPT)
                Me.SetPerimeterPointInfoIndexFromTag(wallSegment.EndPT)
            Next
        End Sub

        Public Sub SetWaleSegments3DInfoIndexes()
            For Each waler As WalerAnalysis.Waler In Me.Walers
                Me.SetWaleSegment3DInfoIndexes(waler)
            Next
        End Sub

        Public Sub SetWaleSegment3DInfoIndexes(ByRef waler As WalerAnalysis.Waler)
            Me.SetPerimeterPointInfoIndexFromTag(waler.StartPT)
            Me.SetPerimeterPointInfoIndexFromTag(waler.EndPT)
        End Sub
        ''' <summary>
        ''' Reads the tag currently held at the point's stored index, from Nodes or, for IsVAR
        ''' points, from Connectors, without changing the point.
        ''' </summary>
        Public Function ReturnPointInfoTag(ByRef point As Perimeters2.PerimeterPoint) As String
            If Not point.IsVAR Then
                Return NodeTools.Node.ReturnNodeTagFromIndex(Me.Nodes, point.NodeIndex)
            End If
            Return GeometryHelpers.NodeWithLayers.ReturnNodeTagFromIndex(Me.Connectors, point.NodeIndex)
        End Function
        ''' <summary>
        ''' Reads the index that the point's tag resolves to now, without writing it back to the
        ''' point.
        ''' </summary>
        Public Function ReturnPointIndexFromTag(ByRef point As Perimeters2.PerimeterPoint) As Integer
            If Not point.IsVAR Then
                Return NodeTools.Node.ReturnNodeIndexFromTag(Me.Nodes, point.NodeTag)
            End If
            Return GeometryHelpers.NodeWithLayers.ReturnNodeIndexFromTag(Me.Connectors, point.NodeTag)
        End Function

        ''' <summary>
        ''' tag is an Object, so = follows Visual Basic's comparison rules for whatever type it
        ''' holds. The first perimeter that matches is returned, and Nothing is returned when the
        ''' list itself is Nothing.
        ''' </summary>
        Public Function ReturnWallPerimeterByTag(ByRef tag As Object) As WallModel.WallPerimeter
            If Me.WallPerimeters Is Nothing Then Return Nothing
            For Each wallPerimeter As WallModel.WallPerimeter In Me.WallPerimeters
                If tag = wallPerimeter.Tag Then
                    Return wallPerimeter
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Matches on Name under the same Object comparison and first-match rule as
        ''' ReturnWallPerimeterByTag.
        ''' </summary>
        Public Function ReturnWallPerimeterByName(ByRef name As Object) As WallModel.WallPerimeter
            If Me.WallPerimeters Is Nothing Then Return Nothing
            For Each wallPerimeter As WallModel.WallPerimeter In Me.WallPerimeters
                If name = wallPerimeter.Name Then
                    Return wallPerimeter
                End If
            Next
            Return Nothing
        End Function

    End Class

End Module
