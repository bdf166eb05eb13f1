Option Compare Text

Partial Friend Module CountryLookup

    Partial Public Class ProjectModel
        ''' <summary>
        ''' Fills six arrays with identity maps, each sized from a model collection. The
        ''' collections, in parameter order, are Nodes, Connectors, Perimeters, TopoSurfaces,
        ''' WallPerimeters and Walers. Entry k holds k for k from 1, and entry 0 keeps its default
        ''' of 0. The Examine functions search such a map for an item's stored index and take the
        ''' matching position as the new index.
        ''' </summary>
        Public Sub Examine3D_PassOriginalIndexes(ByRef PerimeterFixOldIndex() As Integer, ByRef BracingLineFixOldIndex() As Integer, ByRef StrutFixOldIndex() As Integer, ByRef WaleFixOldIndex() As Integer, ByRef WaleSegmentFixOldIndex() As Integer, ByRef Anchor3DFixOldIndex() As Integer)
            Dim ub As Integer
            Dim i As Integer
            Try
                ' An empty collection gives an upper bound of -1, so ReDim makes an empty array. A
                ' Nothing collection throws inside the Try and leaves that parameter as it was.
                ub = Nodes.Count - 1
                ReDim PerimeterFixOldIndex(0 To ub)
                For i = 1 To ub
                    PerimeterFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try

            Try
                ub = Connectors.Count - 1
                ReDim BracingLineFixOldIndex(0 To ub)
                For i = 1 To ub
                    BracingLineFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try


            Try
                ub = Perimeters.Count - 1
                ReDim StrutFixOldIndex(0 To ub)
                For i = 1 To ub
                    StrutFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try
            Try
                ub = TopoSurfaces.Count - 1
                ReDim WaleFixOldIndex(0 To ub)
                For i = 1 To ub
                    WaleFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try
            Try
                ub = WallPerimeters.Count - 1
                ReDim WaleSegmentFixOldIndex(0 To ub)
                For i = 1 To ub
                    WaleSegmentFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try
            Try
                ub = Walers.Count - 1
                ReDim Anchor3DFixOldIndex(0 To ub)
                For i = 1 To ub
                    Anchor3DFixOldIndex(i) = i
                Next i
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Remaps a waler's references through the maps. For a waler on a wall segment, only
        ''' WP_Index is checked against WaleFix; otherwise its start and end node indexes are
        ''' remapped through BRacingLineFix.
        ''' </summary>
        Public Shared Function Examine_WaleSegment3D(ByRef BracingLines As List(Of NodeTools.Node), ByRef Perimeters As List(Of GeometryHelpers.NodeWithLayers), ByRef Walesegment3D As WalerAnalysis.Waler, ByRef BRacingLineFix() As Integer, ByRef PerimeterFix() As Integer, ByRef WaleFix() As Integer, ByRef WallPerimeterList As List(Of WallModel.WallPerimeter)) As Boolean
            Examine_WaleSegment3D = False

            Dim MappedStrutLines As Integer
            Dim i As Integer
            Try
                MappedStrutLines = BracingLines.Count - 1
            Catch ex As Exception

            End Try

            Try
                MappedStrutLines = Perimeters.Count - 1
            Catch ex As Exception

            End Try

            ' A WP_Index found in WaleFix returns True, and one not found returns False. Only an
            ' exception here falls through to the node remapping.
            If Walesegment3D.UseWallSegment Then
                Try
                    For i = 1 To WaleFix.GetUpperBound(0)
                        If Walesegment3D.WP_Index = WaleFix(i) Then
                            Walesegment3D.WP_Index = WaleFix(i)
                            Examine_WaleSegment3D = True
                            GoTo Exit_label
                        End If
                    Next i
                    Examine_WaleSegment3D = False
                Catch ex As Exception
                    GoTo continuefor
                End Try
                GoTo Exit_label
            End If
continuefor:
            Try
                Dim ReturnValue() As Integer
                Dim J As Integer
                Dim TotalItems As Integer = -1
                Try
                    ' Finding the stored node index at position J in the map makes J the new
                    ' index; with map {0, 4, 7}, node 7 becomes 2.
                    For J = 1 To BRacingLineFix.GetUpperBound(0)
                        If BRacingLineFix(J) = Walesegment3D.StartPT.NodeIndex Then
                            Walesegment3D.StartPT.NodeIndex = J
                            GoTo NextIndex
                        End If
                    Next J
                    TotalItems += 1
                    ReDim Preserve ReturnValue(0 To TotalItems)
                    ReturnValue(TotalItems) = i

                Catch ex As Exception

                End Try

NextIndex:

                Try
                    For J = 1 To BRacingLineFix.GetUpperBound(0)
                        If BRacingLineFix(J) = Walesegment3D.EndPT.NodeIndex Then
                            Walesegment3D.EndPT.NodeIndex = J
                            GoTo continueLines
                        End If
                    Next J
                    TotalItems += 1
                    ReDim Preserve ReturnValue(0 To TotalItems)
                    ReturnValue(TotalItems) = i
                Catch ex As Exception

                End Try

continueLines:
                ' Each end that is not found adds one to TotalItems, which starts at -1. The
                ' result is False only when both ends are missing, and True when at least one is
                ' found.
                If TotalItems >= 1 Then
                    Examine_WaleSegment3D = False
                Else
                    Examine_WaleSegment3D = True
                End If
            Catch ex As Exception
                Examine_WaleSegment3D = False
            End Try
Exit_label:
        End Function

        ''' <summary>
        ''' With UseTagsMapping, only struts that already carry a waler tag at either end are
        ''' refreshed; otherwise every strut is.
        ''' </summary>
        Public Sub SetStrut3DWaleTagsFromIndexes(ByRef Strut3Ds As List(Of StrutHelpers.Strut), ByVal UseTagsMapping As Boolean)
            If UseTagsMapping Then
                For Each Item In Strut3Ds
                    If Item.WL1_TAG <> "" Or Item.WL2_TAG <> "" Then
                        SetStrut3DWaleTagsFromIndexes(Item)
                    End If
                Next
            Else
                For Each Item In Strut3Ds
                    SetStrut3DWaleTagsFromIndexes(Item)
                Next
            End If

        End Sub
        Public Sub SetStrut3DWaleTagsFromIndexes(ByRef Item As StrutHelpers.Strut)
            Try
                ' GENERALTYPE below 2 or equal to 15 keeps a first-end waler tag, and other types
                ' clear it. An index outside Walers throws and clears the tag. When UseWaleN1 is
                ' False, the existing tag is left alone.
                If Item.GENERALTYPE < 2 Or Item.GENERALTYPE = 15 Then
                    If Item.UseWaleN1 Then
                        Item.WL1_TAG = Walers(Item.WL1_Index).Tag
                    End If
                Else
                    Item.WL1_TAG = ""
                End If
            Catch ex As Exception
                Item.WL1_TAG = ""
            End Try
            Try
                ' Only GENERALTYPE 0 keeps a second-end waler tag; every other type has it
                ' cleared.
                If Item.GENERALTYPE = 0 Then
                    If Item.UseWaleN2 Then
                        Item.WL2_TAG = Walers(Item.WL2_Index).Tag
                    End If
                Else
                    Item.WL2_TAG = ""
                End If
            Catch ex As Exception
                Item.WL2_TAG = ""
            End Try


        End Sub

        ''' <summary>
        ''' Every strut is resolved, with no tag filter.
        ''' </summary>
        Public Sub SetStrut3DwalerIndexFromTags(ByRef Strut3Ds As List(Of StrutHelpers.Strut))
            For Each Item In Strut3Ds
                SetStrut3DwalerIndexFromTags(Item)
            Next
        End Sub
        ''' <summary>
        ''' Reverse of the tag refresh: waler indexes are looked up from the stored tags. The first
        ''' end covers GENERALTYPE below 2, and the second only type 0. A failure on the first end
        ''' sets its index to -1, while a failure on the second leaves the index unchanged.
        ''' </summary>
        Public Sub SetStrut3DwalerIndexFromTags(ByRef Item As StrutHelpers.Strut)
            Try
                If Item.GENERALTYPE < 2 Then
                    If Item.UseWaleN1 Then
                        Dim tmpindex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Item.WL1_TAG)
                        Item.WL1_Index = tmpindex
                    End If
                End If

            Catch ex As Exception
                Item.WL1_Index = -1
            End Try

            Try

                If Item.GENERALTYPE = 0 Then
                    If Item.UseWaleN2 Then
                        Dim tmpindex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Item.WL2_TAG)
                        Item.WL2_Index = tmpindex
                    End If
                End If
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Runs the single-strut check over every strut in Struts.
        ''' </summary>
        Public Sub CheckStrutsTagsForDifferentWalerIndex()
            For Each Item In Struts
                CheckStrutTagsForDifferentWalerIndex(Item)
            Next
        End Sub
        ''' <summary>
        '''କ୍ରସ ଚେକ୍ କରେ ଯେ ବ୍ରେସ୍‌ର ଇଣ୍ଡେକ୍ସ ଦ୍ଵାରା ପାଓ୍ଵା ୱାଲାର ଟ୍ୟାଗ ଏବଂ ୱାଲ ଟେବଲରେ ବ୍ରେସ୍‌ରେ ଥିବା ଟ୍ୟାଗ ସମାନ ଅଟେ ନା ନାହିଁ। ଯଦି ସେମାନେ ସମାନ ନୁହନ୍ତି, ତେବେ ୱାଲାର ଟ୍ୟାଗ ଚେକ୍ କରାଯାଏ।
        ''' </summary>
        ''' <param name="Item"></param>
        ''' <remarks></remarks>
        Public Sub CheckStrutTagsForDifferentWalerIndex(ByRef Item As StrutHelpers.Strut)
            ' Type 2 is skipped entirely, and type 3 only for the second end. When a stored index
            ' and the index found from its tag disagree, the index wins and the tag is rewritten
            ' from Walers at that index. An index below 1 leaves the tag as it is.
            If Item.GENERALTYPE = 2 Then
                Exit Sub
            End If
            Try
                If Item.UseWaleN1 Then
                    Dim WaleNumber As Integer = Item.WL1_Index
                    Dim GetWaleIndex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Item.WL1_TAG)
                    If WaleNumber <> GetWaleIndex Then
                        If Not WaleNumber < 1 Then
                            Item.WL1_TAG = Walers(WaleNumber).Tag
                        End If

                    End If
                End If
            Catch ex As Exception

            End Try
            Try

                If Item.GENERALTYPE = 3 Then
                    Exit Sub
                End If
                If Item.UseWaleN2 Then
                    Dim WaleNumber As Integer = Item.WL2_Index
                    Dim GetWaleIndex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Item.WL2_TAG)
                    If WaleNumber <> GetWaleIndex Then
                        If Not WaleNumber < 1 Then
                            Item.WL2_TAG = Walers(WaleNumber).Tag
                        End If

                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Refreshes tags from indexes for struts, wale segments and anchors, each limited to items
        ''' that already have a waler tag. SetStrutAnchorIndexesFromTags goes the other way.
        ''' </summary>
        Public Sub SetStrutAnchor3DTagsFromIndexes()

            SetStrut3DWaleTagsFromIndexes(Struts, True)
            SetWaleSegmentConnectedTagsFromIndexes(Walers, True)
            SetAnchor3DtagsFromIndexes(Anchors, True)
        End Sub
        Public Sub SetStrutAnchorIndexesFromTags()
            ' Strut indexes are restored for every strut, and anchor indexes only where a tag is
            ' set; wale segments are not included.
            SetStrut3DwalerIndexFromTags(Struts)
            SetAnchor3DWalerindexesFromTags(Anchors, True)
        End Sub
        ''' <summary>
        ''' Same filtering as the strut version: the mapping flag limits the refresh to segments
        ''' with a start or end waler tag.
        ''' </summary>
        Public Sub SetWaleSegmentConnectedTagsFromIndexes(ByRef WaleSegment3D As List(Of WalerAnalysis.Waler), ByVal UseTagsMapping As Boolean)
            If UseTagsMapping Then
                For Each Item In WaleSegment3D
                    If Item.StartWalerTag <> "" Or Item.EndWalerTag <> "" Then
                        SetWaleSegmentConnectedTagsFromIndexes(Item)
                    End If
                Next
            Else
                For Each Item In WaleSegment3D
                    SetWaleSegmentConnectedTagsFromIndexes(Item)
                Next
            End If

        End Sub
        Public Sub SetWaleSegmentConnectedTagsFromIndexes(ByRef WaleSegment3D As WalerAnalysis.Waler)
            ' An index below 1 counts as no connection and clears the tag. An index past the end
            ' of Walers throws, which clears the tag and also resets the index to -1.
            If WaleSegment3D.StartWalerIndex < 1 Then
                WaleSegment3D.StartWalerTag = ""
            Else
                Try
                    WaleSegment3D.StartWalerTag = Walers(WaleSegment3D.StartWalerIndex).Tag
                Catch ex As Exception
                    WaleSegment3D.StartWalerIndex = -1
                    WaleSegment3D.StartWalerTag = ""
                End Try
            End If
            If WaleSegment3D.EndWalerIndex < 1 Then
                WaleSegment3D.EndWalerTag = ""
            Else
                Try
                    WaleSegment3D.EndWalerTag = Walers(WaleSegment3D.EndWalerIndex).Tag
                Catch ex As Exception
                    WaleSegment3D.EndWalerIndex = -1
                    WaleSegment3D.EndWalerTag = ""
                End Try
            End If

        End Sub
        ''' <summary>
        ''' Same filtering as the tag direction; each selected segment's start and end indexes are
        ''' restored from its tags.
        ''' </summary>
        Public Sub SetWaleSegmentIndexesFromTags(ByRef WaleSegment3D As List(Of WalerAnalysis.Waler), ByVal UseTagsMapping As Boolean)
            If UseTagsMapping Then
                For Each Item In WaleSegment3D
                    If Item.StartWalerTag <> "" Or Item.EndWalerTag <> "" Then
                        SetWaleSegmentIndexesFromTags(Item)
                    End If
                Next
            Else
                For Each Item In WaleSegment3D
                    SetWaleSegmentIndexesFromTags(Item)
                Next
            End If

        End Sub
        ''' <summary>
        ''' extended walers wich are connected to this reference wale will be disconnected
        ''' </summary>
        ''' <param name="Extended_Walers"></param>
        ''' <param name="WaleTag"></param>
        Public Sub DisconnectExtendedWalersMatchedToWaleTag(ByRef Extended_Walers As List(Of WalerAnalysis.Waler), ByRef WaleTag As String)
            ' Only ends whose type is above 1 are examined. A match drops that end back to type 1
            ' and clears its tag, while types 0 and 1 stay as they are.
            If Extended_Walers.Count = 0 Then
                Exit Sub
            End If
            For Each Item In Extended_Walers
                If Item.ExtendWalerStartType > 1 Then
                    ' Option Compare Text at the top of this file makes this tag match
                    ' case-insensitive.
                    If Item.ExtendStartToWalerTag = WaleTag Then
                        Item.ExtendWalerStartType = 1
                        Item.ExtendStartToWalerTag = ""
                    End If
                End If
                If Item.ExtendWalerEndType > 1 Then
                    If Item.ExtendEndToWalerTag = WaleTag Then
                        Item.ExtendWalerEndType = 1
                        Item.ExtendEndToWalerTag = ""
                    End If
                End If
            Next
        End Sub
        Public Sub SetWaleSegmentIndexesFromTags(ByRef WaleSegment3D As WalerAnalysis.Waler)
            ' A tag that resolves to 1 or more sets the index. Otherwise the tag is cleared, and
            ' an index of 1 or more is reset to -1, while 0 or a negative index is kept.
            Dim tempIndex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, WaleSegment3D.StartWalerTag)
            If tempIndex >= 1 Then
                WaleSegment3D.StartWalerIndex = tempIndex
            Else
                If WaleSegment3D.StartWalerIndex >= 1 Then
                    WaleSegment3D.StartWalerIndex = -1
                End If
                WaleSegment3D.StartWalerTag = ""
            End If
            tempIndex = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, WaleSegment3D.EndWalerTag)
            If tempIndex >= 1 Then
                WaleSegment3D.EndWalerIndex = tempIndex
            Else
                If WaleSegment3D.EndWalerIndex >= 1 Then
                    WaleSegment3D.EndWalerIndex = -1
                End If
                WaleSegment3D.EndWalerTag = ""
            End If

        End Sub
        ''' <summary>
        ''' Untagged anchors first get a tag from SetTag with Project3D.AnchorCount, in both modes.
        ''' With UseTagsMapping, only anchors already holding a waler tag at either end then refresh
        ''' those tags.
        ''' </summary>
        Public Sub SetAnchor3DtagsFromIndexes(ByRef Anchor3Ds As List(Of AnchorModule2.Anchor), ByVal UseTagsMapping As Boolean)
            If UseTagsMapping Then
                For Each Item In Anchor3Ds
                    If Item.Tag = "" Then
                        Item.SetTag(Project3D.AnchorCount)
                    End If
                    If Item.StartWalerTag <> "" Or Item.EndWalerTag <> "" Then
                        SetAnchor3DtagsFromIndexes(Item)
                    End If
                Next
            Else
                For Each Item In Anchor3Ds
                    If Item.Tag = "" Then
                        Item.SetTag(Project3D.AnchorCount)
                    End If
                    SetAnchor3DtagsFromIndexes(Item)
                Next
            End If

        End Sub
        Public Sub SetAnchor3DtagsFromIndexes(ByRef Anchor3D As AnchorModule2.Anchor)
            ' Connection kind 0 takes the tag from Walers at WS_Index1, and an out-of-range index
            ' clears it. A bracing-line connection leaves the tag untouched, and any other kind
            ' clears it. The end follows the same rules with WS_Index2.
            If Anchor3D.StartConnectionKind = 0 Then
                If Anchor3D.ConnectToBracingLineStart Then

                Else
                    Try
                        Anchor3D.StartWalerTag = Walers(Anchor3D.WS_Index1).Tag
                    Catch ex As Exception
                        Anchor3D.StartWalerTag = ""
                    End Try

                End If
            Else
                Anchor3D.StartWalerTag = ""
            End If
            If Anchor3D.EndConnectionKind = 0 Then
                If Anchor3D.ConnectToBracingLineEND Then

                Else
                    Try
                        Anchor3D.EndWalerTag = Walers(Anchor3D.WS_Index2).Tag
                    Catch ex As Exception
                        Anchor3D.EndWalerTag = ""
                    End Try
                End If
            Else
                Anchor3D.EndWalerTag = ""
                Exit Sub
            End If

        End Sub
        ''' <summary>
        ''' Walerindex For Contibouse Anchor 3Ds
        ''' </summary>
        ''' <param name="Anchor3Ds"></param>
        ''' <param name="UseTagsMapping"></param>
        ''' <remarks></remarks>
        Public Sub SetAnchor3DWalerindexesFromTags(ByRef Anchor3Ds As List(Of AnchorModule2.Anchor), ByVal UseTagsMapping As Boolean)
            ' Same filtering as the tag version: with UseTagsMapping, only anchors with a start or
            ' end waler tag are resolved.
            If UseTagsMapping Then
                For Each Item In Anchor3Ds
                    If Item.StartWalerTag <> "" Or Item.EndWalerTag <> "" Then
                        SetAnchor3DWalerindexesFromTags(Item)
                    End If
                Next
            Else
                For Each Item In Anchor3Ds
                    SetAnchor3DWalerindexesFromTags(Item)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Walerindex For one Anchor3D
        ''' </summary>
        ''' <param name="Anchor3D"></param>
        ''' <remarks></remarks>
        Public Sub SetAnchor3DWalerindexesFromTags(ByRef Anchor3D As AnchorModule2.Anchor)
            'Start Waler
            If Anchor3D.StartConnectionKind = 0 Then
                ' For kind 0, the index is looked up from the tag even for a bracing-line
                ' connection; any other kind sets -1.
                Dim tempindex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Anchor3D.StartWalerTag)
                Anchor3D.WS_Index1 = tempindex
            Else
                Anchor3D.WS_Index1 = -1
            End If
            'End Waler
            If Anchor3D.EndConnectionKind = 0 Then
                Dim tempindex As Integer = WalerAnalysis.Waler.ReturnIndexFromTag(Walers, Anchor3D.EndWalerTag)
                Anchor3D.WS_Index2 = tempindex
            Else
                Anchor3D.WS_Index2 = -1
            End If

        End Sub


        ''' <summary>
        ''' Fills PerimeterTag only for surfaces that use a perimeter, have no tag yet, and have an
        ''' index in 1 to Count - 1. Existing tags and all indexes are left unchanged.
        ''' </summary>
        Public Sub SetMissingSurfaceTagsAndIndexes(ByRef SurfaceZs As List(Of SurfaceModel.Surface3D))
            For Each Item In SurfaceZs
                If Item.PerimeterTag = "" And (Item.UsePerimeter And Item.PerimeterIndex >= 1 And Item.PerimeterIndex <= (Perimeters.Count - 1)) Then
                    Item.PerimeterTag = Perimeters(Item.PerimeterIndex).TAG
                End If
            Next
        End Sub
        Public Sub SetSurfaceIndexesFromTags(ByRef SurfaceZs As List(Of SurfaceModel.Surface3D))
            For Each Item In SurfaceZs
                ' Every surface's index is overwritten from its tag, including surfaces whose tag
                ' is empty.
                Item.PerimeterIndex = Perimeters2.Perimeter.ReturnIndexFromTag(Perimeters, Item.PerimeterTag)
            Next
        End Sub
        ''' <summary>
        ''' Re-resolves perimeter indexes from tags for secondary perimeters, topo surfaces and wall
        ''' perimeters; Examine3D_Items calls it after deleting perimeters.
        ''' </summary>
        Public Sub SetItemPerimeterIndexesFromTags()
            SetSurfaceIndexesFromTags(SecondaryPerimeters)
            SetSurfaceIndexesFromTags(TopoSurfaces)
            SetWallPerimeterIndexesFromTags()
        End Sub
        Public Sub SetWallPerimeterTagFromIndex()
            For Each Item In WallPerimeters
                ' Same rule as for surfaces: only wall perimeters that use a perimeter, have an
                ' empty tag and have an index in 1 to Count - 1 get a tag.
                If Item.UsePerimeterOnly Then
                    If Item.PerimeterTag = "" And (Item.PER_Index <= Perimeters.Count - 1 And Item.PER_Index >= 1) Then
                        Item.PerimeterTag = Perimeters(Item.PER_Index).TAG
                    End If
                End If
            Next
        End Sub
        Public Sub SetWallPerimeterIndexesFromTags()
            For Each Item In WallPerimeters
                Item.PER_Index = Perimeters2.Perimeter.ReturnIndexFromTag(Perimeters, Item.PerimeterTag)
            Next
        End Sub
        ''' <summary>
        ''' To set passed original indexes
        ''' </summary>
        ''' <param name="BracingLines"></param>
        ''' <param name="Perimeters"></param>
        ''' <param name="Perimeter"></param>
        ''' <param name="BRacingLineFix"></param>
        ''' <param name="PerimeterFix"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Examine_Perimeter3D(ByRef BracingLines As List(Of NodeTools.Node), ByRef Perimeters As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeter As Perimeters2.Perimeter, ByRef BRacingLineFix() As Integer, ByRef PerimeterFix() As Integer) As Boolean
            Examine_Perimeter3D = False

            Dim MappedStrutLines As Integer
            Dim i As Integer
            Try
                MappedStrutLines = BracingLines.Count - 1
            Catch ex As Exception

            End Try

            Try
                MappedStrutLines = Perimeters.Count - 1
            Catch ex As Exception

            End Try

            Try
                Dim ReturnValue() As Integer
                Dim TotalItems As Integer = -1

                ' Points for which IsVAR is False are remapped through BRacingLineFix, and the
                ' others through PerimeterFix. Finding the stored node index at position k makes k
                ' the new index. Point 0 is never remapped.
                For i = 1 To Perimeter.Points.Count - 1
                    Dim ReturnValue1 As Integer
                    If Not Perimeter.IsVAR(i) Then
                        Try
                            For ReturnValue1 = 1 To BRacingLineFix.GetUpperBound(0)
                                If BRacingLineFix(ReturnValue1) = Perimeter.NodeIndexAt(i) Then
                                    Perimeter.Points(i).NodeIndex = ReturnValue1
                                    GoTo NextIndex1
                                End If
                            Next ReturnValue1
                            TotalItems += 1
                            ReDim Preserve ReturnValue(0 To TotalItems)
                            ReturnValue(TotalItems) = i
                        Catch ex As Exception

                        End Try

                    Else
                        Try
                            For ReturnValue1 = 1 To PerimeterFix.GetUpperBound(0)
                                If PerimeterFix(ReturnValue1) = Perimeter.NodeIndexAt(i) Then
                                    Perimeter.Points(i).NodeIndex = ReturnValue1
                                    GoTo NextIndex1
                                End If
                            Next ReturnValue1
                            TotalItems += 1
                            ReDim Preserve ReturnValue(0 To TotalItems)
                            ReturnValue(TotalItems) = i
                        Catch ex As Exception

                        End Try
                    End If

NextIndex1:

                Next

                ' Missed points are counted from -1, so removal needs two or more misses, and even
                ' then only the last missed point is removed. The function returns True whenever
                ' no exception escapes.
                If TotalItems >= 1 Then Perimeter.Points.RemoveAt(ReturnValue(TotalItems))
                Examine_Perimeter3D = True
            Catch ex As Exception
                Examine_Perimeter3D = False
            End Try
        End Function
    End Class

End Module
