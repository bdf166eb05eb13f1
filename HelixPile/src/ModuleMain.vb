Imports Microsoft.Office.Interop
Imports System.Windows
Imports ZedGraph
Imports System.Math
Imports Microsoft
Imports System.Runtime.InteropServices
Imports DevExpress


Partial Module CountryLookup
Partial Public Class ProjectModel

    ''' <summary>
    ''' Wall-edge lengths stored as a plain array on the project; nothing in this class reads or
    ''' writes it.
    ''' </summary>
    Public EdgeLengths() As Double

    ''' <summary>
    ''' Wall sections, indexed directly by a segment's WallSectionIndex or indirectly through a
    ''' design section's MyWallIndex in ReturnWallSectionFromWallSegment, so reordering this array
    ''' breaks those stored indexes.
    ''' </summary>
    Public Walls() As WallDesign.Wall
    ''' <summary>
    ''' Tieback slots; CopyItemToProject copies them into another project with
    ''' Calculations.TiebackCopyArray rather than replacing the target array.
    ''' </summary>
    Public Slots() As Calculations.Tieback
    ''' <summary>
    ''' Design sections, walked from the lower bound given by GetInt(1) up to GetUpperBound; a
    ''' Nothing array makes the name-list methods throw.
    ''' </summary>
    Public DesignSections() As SummaryTableBuilder.DesignSection

    ''' <summary>
    ''' Integer keys for BinaryResources lookups: ConfirmReplaceOption, UnitScaleMetric,
    ''' EdgeClearanceMin, EdgeClearanceFactor and BaseLengthOffset are passed to GetInt or GetDouble
    ''' below, so editing one of these values changes which stored number is read, not a length or
    ''' option itself.
    ''' </summary>
    Public Const DefaultCapacity As Integer = 10
    Public Const ConfirmReplaceOption As Integer = 17
    Public Const FootingMinDepth As Integer = 52
    Public Const UnitScaleMetric As Integer = 85
    Public Const EdgeClearanceMin As Integer = 88
    Public Const EdgeClearanceFactor As Integer = 101
    Public Const ItemKindCode As Integer = 160
    Public Const LedgerLimit As Integer = 166
    Public Const BaseLengthOffset As Integer = 195
    Public Const FoundationCode As Integer = 199
    Public Const DefaultDialogCode As Integer = 223
    Public Const DefaultLayerCode As Integer = 224
    Public Const SleeveLimit As Integer = 225
    Public Const DesignMode As Integer = 229
    Public Const ArrayUtils As Integer = 235
    Public Const TiebackLimit As Integer = 241
    Public Const ConstantProvider As Integer = 5
    Public Const StringHelper As Integer = 6


    ''' <summary>
    ''' Returns the index of the first waler section whose Type equals SectionType and whose stored
    ''' depth and breadth equal the scaled inputs, or -1 when the list is Nothing, too short or has
    ''' no match. Both sides are rounded to Info.Alignment decimals before comparing, so with
    ''' Alignment 2, 10.004 and 10.001 both become 10.00 and match. None of the ByRef arguments are
    ''' changed.
    ''' </summary>
    Public Function ReturnWalerMatching(ByRef WaleSections As List(Of WaleSectionModule.WaleSection), ByRef SectionType As Integer, ByRef Breadth As Double, ByRef Depth As Double, ByRef Info As ProjectInfoHelper.ProjectInfo2) As Integer
        If WaleSections Is Nothing Then Return -1
        ' Guards the loop below: when the list is shorter than the loop bounds need, -1 is
        ' returned at once.
        If WaleSections.Count - BinaryResources.GetInt(0) < BinaryResources.GetInt(1) Then Return -1
        Dim ii As Integer
        For ii = BinaryResources.GetInt(1) To WaleSections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If WaleSections(ii).Type = SectionType Then
                Select Case WaleSections(ii).Type
                    ' Type 0 sections keep their size in BM, compared as D for depth and bf for
                    ' breadth.
                    Case 0
                        If Math.Round(Depth * Info.Scale, Info.Alignment) = Math.Round(WaleSections(ii).BM.D, Info.Alignment) Then
                            If Math.Round(Breadth * Info.Scale, Info.Alignment) = Math.Round(WaleSections(ii).BM.bf, Info.Alignment) Then
                                Return ii
                            End If
                        End If
                    ' The other recognised type keeps its size in SL as Height and FlangeWidth; a
                    ' section of any other type never matches even when its Type equals
                    ' SectionType.
                    Case BinaryResources.GetInt(0)
                        If Math.Round(Depth * Info.Scale, Info.Alignment) = Math.Round(WaleSections(ii).SL.Height, Info.Alignment) Then
                            If Math.Round(Breadth * Info.Scale, Info.Alignment) = Math.Round(WaleSections(ii).SL.FlangeWidth, Info.Alignment) Then
                                Return ii
                            End If
                        End If
                End Select
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Resolves which wall section a segment uses by one of three routes. A segment flagged
    ''' DoNotLinkToDesignSection indexes Walls directly. A segment with UseCustomDS goes through its
    ''' own design section and wall index. Otherwise the wall perimeter at WPindex supplies both
    ''' indexes. Any out-of-range index throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ReturnWallSectionFromWallSegment(ByRef MyWallSegment As WallModel.WallSegment, ByRef WPindex As Integer) As WallDesign.Wall
        If MyWallSegment.DoNotLinkToDesignSection Then Return Walls(MyWallSegment.WallSectionIndex)
        If MyWallSegment.UseCustomDS Then
            Dim ds As Integer = DesignSections(MyWallSegment.DSindex).MyWall(MyWallSegment.WallIndex).MyWallIndex
            Return Walls(ds)
        Else
            Dim myWP As WallModel.WallPerimeter = WallPerimeters(WPindex)
            ' The perimeter's W_Index is raised to at least the stored lower bound with Math.Max,
            ' so an unset negative index still selects a wall slot instead of failing.
            Dim i As Integer = DesignSections(WallPerimeters(WPindex).DS_Index).MyWall(Math.Max(WallPerimeters(WPindex).W_Index, BinaryResources.GetInt(1))).MyWallIndex

            Return Walls(i)
        End If


    End Function

    ''' <summary>
    ''' Each waler is handed this project and its own position in Walers, so it can reconnect to
    ''' walers on matching nodes. An empty list is skipped because Walers is checked for Nothing
    ''' first.
    ''' </summary>
    Sub ReconnecAllMatchingNodeWalers()
        If Walers Is Nothing Then Exit Sub
        For c = BinaryResources.GetInt(1) To Walers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Walers(c).ReconnectToMatchingNodeWalers(Me, c)
        Next
    End Sub
    ''' <summary>
    ''' Design section names in array order, one entry per section, for pick lists.
    ''' </summary>
    Public Function ListOfDesignSectionNames() As List(Of String)
        ListOfDesignSectionNames = New List(Of String)
        For i = BinaryResources.GetInt(1) To DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            ListOfDesignSectionNames.Add(DesignSections(i).Name)
        Next
    End Function

    ''' <summary>
    ''' Offset of a wall item from its wall's reference line, returned boxed as Object. The wall is
    ''' looked up by the item's SectionTag. Types 0, 2, 3 and 8 divide Width by the stored divisor,
    ''' type 4 divides S. A missing wall or any other type keeps the stored default.
    ''' </summary>
    Function WallItemOffset(ByRef i As DeepExLink.WallItemDx) As Object
        Dim w As WallDesign.Wall = WallDesign.Wall.ReturnFromTag(Walls, i.SectionTag)
        WallItemOffset = BinaryResources.GetDouble(8)
        If w Is Nothing Then Exit Function
        Select Case w.WallType
            Case 0, 2, 3
                WallItemOffset = w.Width / BinaryResources.GetDouble(11)
            Case 4
                WallItemOffset = w.S / BinaryResources.GetDouble(11)
            Case 8
                WallItemOffset = w.Width / BinaryResources.GetDouble(11)
        End Select

    End Function

    ''' <summary>
    ''' Like ListOfDesignSectionNames but prefixes each name with its array index and "-i", e.g.
    ''' section 3 named North gives "3-iNorth", so the index can be parsed back from the chosen
    ''' text.
    ''' </summary>
    Function GenerateListOfDesignSectionsNames() As List(Of String)
        GenerateListOfDesignSectionsNames = New List(Of String)
        Dim i As Integer = -1
        For i = BinaryResources.GetInt(1) To DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            GenerateListOfDesignSectionsNames.Add(CStr(i) & "-i" & DesignSections(i).Name)

        Next
    End Function

    ''' <summary>
    ''' Lowest elevation the project reaches, rounded. It starts from the first layer of the first
    ''' boring and is lowered to every node Z, the lowest Z of each connector, each wall segment's
    ''' start and end vertex Z minus the wall length below that end, the bottom layer of each
    ''' boring, and the lowest user Z of qualifying topo surfaces. E.g. nodes at -5, a segment
    ''' starting at 0 with 12 below it and a boring bottom at -15 give -15.
    ''' </summary>
    Public Function ReturnProjectBottom(ByVal CompensateFOrSurchargeEmbedment As Boolean) As Double
        ' Requires at least one boring with layers; an empty Borings or Layers list throws here.
        ReturnProjectBottom = Borings(BinaryResources.GetInt(0)).Layers(BinaryResources.GetInt(0)).EL
        For Each h In Nodes
            ReturnProjectBottom = Math.Min(ReturnProjectBottom, h.Z)
        Next
        For Each MyStrut In Connectors
            ReturnProjectBottom = Math.Min(ReturnProjectBottom, GeometryHelpers.Array_FindMin(MyStrut.Z))
        Next

        For Each MyWP In WallPerimeters
            For Each sg In MyWP.SEGS
                ' Start and end are handled separately because the wall length below a segment can
                ' differ at each end (ReturnBaseWallLength vs ReturnBaseWallLengthEND).
                ReturnProjectBottom = Min(ReturnProjectBottom, sg.GetStartVertexDX(Nodes, Connectors, BinaryResources.GetInt(1) <> 0, Me).Z - sg.ReturnBaseWallLength(MyWP, DesignSections))
                ReturnProjectBottom = Min(ReturnProjectBottom, sg.GetEndVertexDX(Nodes, Connectors, BinaryResources.GetInt(1) <> 0).Z - sg.ReturnBaseWallLengthEND(MyWP, DesignSections))
            Next
        Next
        For i = BinaryResources.GetInt(0) To Borings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' Borings with too few layers are skipped so their bottom layer is never indexed.
            If Borings(i).Layers.Count > BinaryResources.GetInt(0) Then
                ReturnProjectBottom = Math.Min(ReturnProjectBottom, Borings(i).Layers(Borings(i).Layers.Count - BinaryResources.GetInt(0)).EL)
            End If
        Next
        Dim hmax As Double = BinaryResources.GetDouble(8)
        For Each an In TopoSurfaces
            If an.UsePerimeter = True And an.Type = BinaryResources.GetInt(0) Then
                If an.UserZ = True Then
                    hmax = Math.Max(hmax, an.Zuser(BinaryResources.GetInt(1)) - GeometryHelpers.Array_FindMin(an.Zuser))
                    ReturnProjectBottom = Math.Min(ReturnProjectBottom, GeometryHelpers.Array_FindMin(an.Zuser))
                End If
            End If
        Next

        ' The extra depth below the model is read from the resources, with a separate value used
        ' when UnitSystem is above the stored threshold; it is subtracted only when the caller
        ' asks for surcharge embedment to be compensated.
        Dim f As Double = BinaryResources.GetDouble(BaseLengthOffset)
        If Me.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then f = BinaryResources.GetDouble(UnitScaleMetric)
        If CompensateFOrSurchargeEmbedment Then
            ReturnProjectBottom += -f
        End If

        ReturnProjectBottom = Math.Round(ReturnProjectBottom, BinaryResources.GetInt(1))
    End Function

    ''' <summary>
    ''' Sets the finite-element model's plan limits to the nodes' bounding box widened on every side
    ''' by one clearance. The clearance is the larger of a stored minimum and a stored factor times
    ''' the tallest relief of perimeter topo surfaces with user Z. E.g. nodes spanning X 0 to 40
    ''' with a clearance of 15 give Xmin -15 and Xmax 55. With no nodes the limits are left
    ''' unchanged.
    ''' </summary>
    Public Sub AdjustFEMBoundariesForNodes()
        If Me.Nodes.Count = 0 Then Exit Sub
        Dim AvgP, MinP, MaxP As NodeTools.Node
        AvgP = Nodes(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
        MinP = Nodes(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
        MaxP = Nodes(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
        For i = BinaryResources.GetInt(0) To Me.Nodes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            AvgP.X += Me.Nodes(i).X
            AvgP.Y += Me.Nodes(i).Y
            MinP.X = Math.Min(MinP.X, Me.Nodes(i).X)
            MinP.Y = Math.Min(MinP.Y, Me.Nodes(i).Y)
            MaxP.X = Math.Max(MaxP.X, Me.Nodes(i).X)
            MaxP.Y = Math.Max(MaxP.Y, Me.Nodes(i).Y)
        Next
        AvgP.X = AvgP.X / Me.Nodes.Count
        AvgP.Y = AvgP.Y / Me.Nodes.Count
        ' Relief of a surface is its first user Z minus its lowest user Z; only surfaces that use
        ' a perimeter, match the stored type and have UserZ set take part.
        Dim hmax As Double = BinaryResources.GetDouble(8)
        For Each an In TopoSurfaces
            If an.UsePerimeter = True And an.Type = BinaryResources.GetInt(0) Then
                If an.UserZ = True Then
                    hmax = Math.Max(hmax, an.Zuser(BinaryResources.GetInt(1)) - GeometryHelpers.Array_FindMin(an.Zuser))
                End If
            End If
        Next
        Dim f As Double = BinaryResources.GetDouble(EdgeClearanceMin)
        If Me.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then f = BinaryResources.GetDouble(359)
        ' Rounding the clearance before adding it keeps the four limits consistent with the
        ' rounding applied to them below.
        f = Math.Round(Math.Max(f, BinaryResources.GetDouble(EdgeClearanceFactor) * hmax), BinaryResources.GetInt(1))
        Me.ModelProperties.Xmax = Math.Round(MaxP.X + f, BinaryResources.GetInt(1))
        Me.ModelProperties.Xmin = Math.Round(MinP.X - f, BinaryResources.GetInt(1))
        Me.ModelProperties.Ymax = Math.Round(MaxP.Y + f, BinaryResources.GetInt(1))
        Me.ModelProperties.Ymin = Math.Round(MinP.Y - f, BinaryResources.GetInt(1))


    End Sub
    ''' <summary>
    ''' Merges nodes that share a plan position, in up to two passes switched on by stored booleans,
    ''' each confirmed in a dialog, then rounds every node's X and Y and rebuilds the strut, anchor
    ''' and waler drawing nodes. Pass one moves matched nodes onto their group's lead node. Pass two
    ''' re-points wall and 3D perimeters to the lead node and deletes the matched nodes by tag.
    ''' </summary>
    Public Sub MergeMatchingNodes()
        Dim blnRemovePerimeterRelatedNodesWithoutLinks As Boolean = BinaryResources.GetInt(0) <> 0
        If blnRemovePerimeterRelatedNodesWithoutLinks Then
            Dim MatchingNodesList As New List(Of PairItemModule.PairItemSelection)
            For i = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim nquser As NodeTools.Node = Nodes(i)
                ' The two Boolean flags choose which kind of match FindMatchingPlanNodeIndexList
                ' reports; the second pass passes them in reverse order.
                Dim ListOfMatchingNodes As List(Of Integer) = nquser.FindMatchingPlanNodeIndexList(Nodes, i, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
                If ListOfMatchingNodes IsNot Nothing Then
                    ' Only nodes with more matches than the stored threshold form a group, whose
                    ' ItemId is the lead node and whose Selections are the nodes to fold into it.
                    If ListOfMatchingNodes.Count > BinaryResources.GetInt(1) Then
                        Dim MatchingNode As New PairItemModule.PairItemSelection
                        MatchingNode.ItemId = i
                        MatchingNode.Selections = New List(Of Integer)
                        MatchingNode.Selections.AddRange(ListOfMatchingNodes)
                        MatchingNodesList.Add(MatchingNode)
                    End If
                End If
            Next
            If MatchingNodesList.Count > BinaryResources.GetInt(1) Then

                Dim s As String = CStr(MatchingNodesList.Count) & " nodes will be deleted if no geometry is attached, and matching nodes will be joined. OK?"
                Dim blnProceed As Boolean = BinaryResources.GetInt(1) <> 0
                ' The dialog result is compared with the value stored under ConfirmReplaceOption;
                ' nothing is changed unless blnProceed ends up True.
                If MsgBox(s, BinaryResources.GetInt(15), UnitConversions.AppTitle & " Warning") = BinaryResources.GetInt(ConfirmReplaceOption) Then blnProceed = BinaryResources.GetInt(0) <> 0
                If blnProceed Then
                    For i = BinaryResources.GetInt(1) To MatchingNodesList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If MatchingNodesList(i).ItemId >= BinaryResources.GetInt(1) Then
                            For j = BinaryResources.GetInt(1) To MatchingNodesList(i).Selections.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                Dim NodeRemoveIndex As Integer = MatchingNodesList(i).Selections(j)
                                ' Only plan coordinates are copied, so a merged node keeps its own
                                ' Z.
                                Nodes(NodeRemoveIndex).X = Nodes(MatchingNodesList(i).ItemId).X
                                Nodes(NodeRemoveIndex).Y = Nodes(MatchingNodesList(i).ItemId).Y
                                For k = BinaryResources.GetInt(1) To MatchingNodesList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                    If k <> i Then
                                        If MatchingNodesList(k).ItemId = NodeRemoveIndex Then
                                            ' A node that has just been moved is stopped from
                                            ' leading its own group later, which would move nodes
                                            ' onto a position that has already changed; -1 marks a
                                            ' group as spent and fails the ItemId test above.
                                            MatchingNodesList(k).ItemId = -1
                                            Exit For
                                        End If
                                    End If
                                Next
                            Next
                            MatchingNodesList(i).ItemId = -1
                        End If
                    Next
                End If
            End If
        End If

        Dim blnRemoveOther3DPerimeterRelatedNodes = BinaryResources.GetInt(0) <> 0
        If blnRemoveOther3DPerimeterRelatedNodes Then

            Dim MatchingNodesList2 As New List(Of PairItemModule.PairItemSelection)
            For i = BinaryResources.GetInt(1) To Nodes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim nquser As NodeTools.Node = Nodes(i)
                Dim ListOfMatchingNodes As List(Of Integer) = nquser.FindMatchingPlanNodeIndexList(Nodes, i, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                If ListOfMatchingNodes IsNot Nothing Then
                    If ListOfMatchingNodes.Count > BinaryResources.GetInt(1) Then
                        Dim MatchingNode As New PairItemModule.PairItemSelection
                        MatchingNode.ItemId = i
                        MatchingNode.Selections = New List(Of Integer)
                        MatchingNode.Selections.AddRange(ListOfMatchingNodes)
                        MatchingNodesList2.Add(MatchingNode)
                    End If
                End If
            Next
            If MatchingNodesList2.Count > BinaryResources.GetInt(1) Then

                Dim s As String = CStr(MatchingNodesList2.Count) & " nodes will be deleted if no geometry is attached. OK?"
                Dim blnProceed As Boolean = BinaryResources.GetInt(1) <> 0
                If MsgBox(s, BinaryResources.GetInt(15), UnitConversions.AppTitle & " Warning") = BinaryResources.GetInt(ConfirmReplaceOption) Then blnProceed = BinaryResources.GetInt(0) <> 0
                If blnProceed Then
                    For i = BinaryResources.GetInt(1) To MatchingNodesList2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If MatchingNodesList2(i).ItemId >= BinaryResources.GetInt(1) Then
                            For Each j As Integer In MatchingNodesList2(i).Selections
                                For k = BinaryResources.GetInt(1) To MatchingNodesList2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                    If k <> i Then
                                        If MatchingNodesList2(k).ItemId = j Then
                                            MatchingNodesList2(k).ItemId = -1
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' Wall perimeters are re-pointed before the node tags are
                                ' collected and deleted, so no segment or perimeter is left
                                ' referring to a node that is about to go.
                                WallPerimeterRematchNodes(j, MatchingNodesList2(i).ItemId)
                                Perimeter3DrematchNodes(j, MatchingNodesList2(i).ItemId)
                            Next
                            MatchingNodesList2(i).ItemId = -1
                        End If
                    Next
                    Dim sListOfDeleteTags As New List(Of String)
                    For i = BinaryResources.GetInt(1) To MatchingNodesList2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If MatchingNodesList2(i).ItemId >= BinaryResources.GetInt(1) Then
                            For Each j As Integer In MatchingNodesList2(i).Selections
                                ' Tags are gathered without duplicates, so a node listed in
                                ' several groups is passed to DeleteNodesByTags once.
                                If sListOfDeleteTags.Contains(Nodes(j).TAG) = False Then sListOfDeleteTags.Add(Nodes(j).TAG)
                            Next
                        End If
                    Next
                    If sListOfDeleteTags.Count > BinaryResources.GetInt(1) Then
                        NodeTools.Node.DeleteNodesByTags(Nodes, sListOfDeleteTags)
                    End If
                End If

            End If
        End If
        ' The rounding precision comes from the resources and is applied to every node, merged or
        ' not.
        Dim n As Integer = BinaryResources.GetInt(15)
        For Each nquser In Nodes
            With nquser
                .X = Math.Round(.X, n)
                .Y = Math.Round(.Y, n)
            End With
        Next

        ' Done last so the drawing nodes reflect the final merged and rounded node positions.
        ResetStrutAnchorWalerDrawNodes()


    End Sub


    ''' <summary>
    ''' Each anchor recomputes its start and end nodes from the current design sections, nodes,
    ''' walers and wall perimeters, so this is run after any of those change.
    ''' </summary>
    Sub SetAnchor3Dcoordinates()
        For Each MyAnchor In Anchors
            MyAnchor.GetStartEndNodes(DesignSections, Nodes, BinaryResources.GetInt(1), Walers, WallPerimeters, BinaryResources.GetInt(0) <> 0, Me)
        Next
    End Sub
    ''' <summary>
    ''' Applies the node swap a→b to every wall perimeter, passing each one's index, which segment
    ''' removal needs.
    ''' </summary>
    Public Sub WallPerimeterRematchNodes(ByRef a As Integer, ByRef b As Integer)
        For i = BinaryResources.GetInt(1) To WallPerimeters.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            WallPerimeterRematchNodes(a, b, WallPerimeters(i), i)
        Next
    End Sub
    ''' <summary>
    ''' Re-points every variable (IsVAR) segment end that refers to node a so it refers to node b,
    ''' updating the tag as well so index and tag agree. Segments whose two ends now reference the
    ''' same node are then removed. E.g. a segment from node 7 to node 9, with 9 merged into 7,
    ''' becomes 7 to 7 and is dropped.
    ''' </summary>
    Public Sub WallPerimeterRematchNodes(ByRef a As Integer, ByRef b As Integer, ByRef WPfixer As WallModel.WallPerimeter, ByRef i As Integer)
        Dim RemoveSegmentsList As New List(Of Integer)
        Dim iSeg As Integer = -1
        For Each s In WPfixer.SEGS
            iSeg += BinaryResources.GetInt(0)
            If (If(s.StartPT.IsVAR, 1, 0) = BinaryResources.GetInt(1)) And s.StartPT.NodeIndex = a Then

                s.StartPT.NodeIndex = b
                s.StartPT.NodeTag = Nodes(b).TAG
                If Not RemoveSegmentsList.Contains(iSeg) Then RemoveSegmentsList.Add(iSeg)

            End If
            If (If(s.EndPT.IsVAR, 1, 0) = BinaryResources.GetInt(1)) And s.EndPT.NodeIndex = a Then

                s.EndPT.NodeIndex = b
                s.EndPT.NodeTag = Nodes(b).TAG
                If Not RemoveSegmentsList.Contains(iSeg) Then RemoveSegmentsList.Add(iSeg)

            End If
        Next
        ' Walks from the last segment backwards so that removing one does not shift the indexes
        ' still to be visited.
        iSeg = WPfixer.SEGS.Count - BinaryResources.GetInt(0)
        Do Until iSeg < BinaryResources.GetInt(1)
            If WPfixer.SEGS(iSeg).StartPT.NodeIndex = WPfixer.SEGS(iSeg).EndPT.NodeIndex Then
                WPfixer.RemoveSegment3D(iSeg, i, Me)
            End If
            iSeg += -1
        Loop
    End Sub
    ''' <summary>
    ''' Each 3D perimeter swaps node a for b itself, using Nodes to look up the new node.
    ''' </summary>
    Public Sub Perimeter3DrematchNodes(ByRef a As Integer, ByRef b As Integer)
        For Each pt In Perimeters
            pt.rematchNodes(a, b, Nodes)
        Next
    End Sub
    ''' <summary>
    ''' For each perimeter flagged ReadjustForMatchingNodesEND, finds the wall perimeters built only
    ''' from it and removes, scanning from the last segment, the first segment that runs from the
    ''' perimeter's first point to its last point. At most one segment is removed per wall
    ''' perimeter.
    ''' </summary>
    Public Sub Perimeter3DclearMatchingStartEndNodes()
        If Perimeters.Count = 0 Then Exit Sub

        Dim n As Integer = -1
        For Each myg In Perimeters
            ' n counts positions by hand because For Each gives no index, and it must equal
            ' PER_Index for a wall perimeter to be affected.
            n += BinaryResources.GetInt(0)
            If myg.Points.Count > BinaryResources.GetInt(1) Then
                Dim pm1 As Perimeters2.PerimeterPoint = myg.Points(BinaryResources.GetInt(1)).clone
                Dim pm2 As Perimeters2.PerimeterPoint = myg.Points(myg.Points.Count - BinaryResources.GetInt(0)).clone
                If myg.ReadjustForMatchingNodesEND Then
                    Dim j As Integer = -1
                    For Each k In WallPerimeters
                        ' j tracks the wall perimeter's position, which RemoveSegment3D needs.
                        j = j + BinaryResources.GetInt(0)
                        If k.UsePerimeterOnly And k.PER_Index = n Then
                            For i = k.SEGS.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                                If k.SEGS(i).EndPT.Matches(pm2) And k.SEGS(i).StartPT.Matches(pm1) Then
                                    k.RemoveSegment3D(i, j, Me)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies one kind of project data, chosen by ItmD less a stored offset, from this project into
    ''' MyProject. Most branches replace the target list with a clone list. Several codes share a
    ''' branch, codes 24 and 38 copy several lists together, and codes listed with no body, or not
    ''' listed, copy nothing.
    ''' </summary>
    Public Sub CopyItemToProject(ByRef MyProject As ProjectModel, ByRef ItmD As Integer, Optional ByVal d As List(Of Integer) = Nothing)

        Select Case ItmD - BinaryResources.GetInt(0)

            Case 0
                ' With a list d, only design sections that pass the number check in
                ' CopyDesignSectionsToProject3d_IfNumbersMatch are copied; without it all are.
                If d Is Nothing Then
                    CopyDesignSectionsToProject3d(MyProject)
                Else
                    CopyDesignSectionsToProject3d_IfNumbersMatch(MyProject, d)
                End If

            Case 1, 9
                CopyWallSectionsToProject3D(MyProject)
            Case 2, 7
                CopyStrutSectionsToProject3D(MyProject)
            Case 3, 6
                Calculations.TiebackCopyArray(Slots, MyProject.Slots)
            Case 5
                BoringHelpers.Boring.CopyList(Borings, MyProject.Borings, BinaryResources.GetInt(0) <> 0)
            Case 15
                MyProject.Pipes = SectionGeometry2.CrossSectionLine.CloneList(Pipes, BinaryResources.GetInt(0) <> 0)
            Case 10
                EarthPressure.SoilLayer2.CopyArray(Sleeves, MyProject.Sleeves, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
            Case 13
                MyProject.Stiffeners = TimberSectionLibrary.TimberSection.CloneList(Stiffeners)
                MyProject.Bearings = TimberSectionLibrary.TimberSection.CloneList(Bearings)
            Case 11
                MyProject.Hangers = StrutModel.Strut.CloneList(Hangers)
            Case 12
                MyProject.Connectors2 = BeamJackModule.JackBeam.CloneList(Connectors2)
            Case 19
                MyProject.Nodes = NodeTools.Node.CloneList(Nodes)
            Case 20
                MyProject.Connectors = GeometryHelpers.NodeWithLayers.CloneList(Connectors)
            Case 21
                MyProject.Perimeters = Perimeters2.Perimeter.CloneList(Perimeters)
            Case 22
                MyProject.TopoSurfaces = SurfaceModel.Surface3D.CloneList(TopoSurfaces)
            Case 23
                ' WallPerimeter and Waler clone lists are given this project, unlike the other
                ' clone calls.
                MyProject.WallPerimeters = WallModel.WallPerimeter.CloneList(WallPerimeters, Me)
            Case 24
                MyProject.Anchors = AnchorModule2.Anchor.CloneList(Anchors)
                MyProject.Struts = StrutHelpers.Strut.CloneList(Struts)
                MyProject.Walers = WalerAnalysis.Waler.CloneList(Walers, Me)
            Case 25
                MyProject.SecondaryPerimeters = SurfaceModel.Surface3D.CloneList(SecondaryPerimeters)
            Case 27, 36
                MyProject.Anchors = AnchorModule2.Anchor.CloneList(Anchors)
            Case 28
                MyProject.FoundationElements = BuildingModel.Building.CloneList(FoundationElements)
            Case 30
                ' The target keeps its own ItemLineGroups list object: it is emptied and refilled
                ' with clones instead of being replaced.
                MyProject.ItemLineGroups.Clear()
                For Each itm In ItemLineGroups
                    MyProject.ItemLineGroups.Add(itm.Clone(BinaryResources.GetInt(0) <> 0))
                Next
            Case 31
                MyProject.Footings = FootingModule.Footing.CloneList(Footings)
            Case 33
                MyProject.Struts = StrutHelpers.Strut.CloneList(Struts)
            Case 35
                MyProject.Walers = WalerAnalysis.Waler.CloneList(Walers, Me)
            Case 37
                MyProject.Ledgers = ConnectionLayout.SteelConnection.CloneList(Ledgers)
            Case 38
                MyProject.Nodes = NodeTools.Node.CloneList(Nodes)
                MyProject.Connectors = GeometryHelpers.NodeWithLayers.CloneList(Connectors)
                MyProject.TopoSurfaces = SurfaceModel.Surface3D.CloneList(TopoSurfaces)
                MyProject.WallPerimeters = WallModel.WallPerimeter.CloneList(WallPerimeters, Me)
                MyProject.Walers = WalerAnalysis.Waler.CloneList(Walers, Me)
                MyProject.Anchors = AnchorModule2.Anchor.CloneList(Anchors)
                MyProject.Struts = StrutHelpers.Strut.CloneList(Struts)
                MyProject.Ledgers = ConnectionLayout.SteelConnection.CloneList(Ledgers)
            Case 39
                MyProject.Excavations.Clear()
                MyProject.Excavations = SupportGroupUtils.SupportGroup.CloneList(Excavations)
            Case 40
                MyProject.Pads.Clear()
                MyProject.Pads = SoilModel.Boring.CloneList(Pads)
            Case 41
                MyProject.BasementWalls.Clear()
                MyProject.BasementWalls = BasementWallModule.BasementWall.CloneList(BasementWalls)
            ' Recognised codes that copy nothing, kept apart from Case Else.
            Case 4, 8, 14, 16, 17, 18, 26, 29, 32, 34

            Case Else

        End Select
    End Sub


End Class
End Module
