' Works out where a waler runs in plan and what loads it picks up from neighbouring walls.
' GetStartEndNodes and its two variants build a two-node line from one of three sources: a wall
' segment, two plan nodes, or a connected bracing line. GetStartEndNodes then adjusts that line by
' extending it to other walers, trimming it against offset connected walers and offsetting it
' sideways. The angle, length and matching helpers work from that line. The load routines read and
' write the Results.RES arrays at the JPH_Index entry, so callers must have sized those arrays for
' that index first.
Partial Friend Module WalerAnalysis
    Partial Public Class Waler


        ''' <summary>
        ''' Returns the start and end node of this waler's plan line, with every adjustment applied
        ''' in this order: extension to other walers, trimming against connected walers, the
        ''' horizontal offset, then the wall offset. The list is empty when a bracing line is
        ''' expected but not found. ZoomFACT must be supplied whenever OffsetHorizontally is True,
        ''' because its members are read directly.
        ''' </summary>
        Public Function GetStartEndNodes(ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef g_Walers As List(Of Waler), Optional ExtendToObjects As Boolean = False, Optional OffsetHorizontally As Boolean = False, Optional ByRef ZoomFACT As CountryLookup.ProjectModel = Nothing) As List(Of NodeTools.Node)

            Dim Nodes As New List(Of NodeTools.Node)
            ' Without a bracing line, the ends come from a wall segment or from plan node ids.
            ' With one, they come from positions along that bracing line.
            If ConnectToBracingLine = False Then
                Dim Node1 As NodeTools.Node
                Dim Node2 As NodeTools.Node
                ' With UseWallSegment set, both ends are the vertices of segment WS_Index on
                ' perimeter WP_Index. Otherwise IsVar1/IsVar2 decide, for each end, whether its id
                ' points into g_BlueNodes or into g_ALLNODES.
                If UseWallSegment = True Then
                    Node1 = g_WallPerimeters(WP_Index).SEGS(WS_Index).GetStartVertexDX(g_ALLNODES, g_BlueNodes)
                    Node2 = g_WallPerimeters(WP_Index).SEGS(WS_Index).GetEndVertexDX(g_ALLNODES, g_BlueNodes)
                Else
                    ' A blue node gives only X and Y to a fresh node. A node from g_ALLNODES is
                    ' cloned, so the shared list is not changed when Z and the coordinates are
                    ' rewritten below.
                    If IsVar1() Then
                        Node1 = New NodeTools.Node(False)
                        Node1.X = g_BlueNodes(StartNodeId()).X
                        Node1.Y = g_BlueNodes(StartNodeId()).Y
                    Else
                        Node1 = g_ALLNODES(StartNodeId()).Clone(False)
                    End If
                    If IsVar2() Then
                        Node2 = New NodeTools.Node(False)
                        Node2.X = g_BlueNodes(EndNodeId()).X
                        Node2.Y = g_BlueNodes(EndNodeId()).Y
                    Else
                        Node2 = g_ALLNODES(EndNodeId()).Clone(False)
                    End If
                End If
                ' Both ends are placed at the waler's own elevation, whatever Z the source nodes
                ' had.
                Node1.Z = Elevation
                Node2.Z = Elevation
                ' The start is extended before the end. The end's ray is therefore cast from the
                ' start node after it may already have moved.
                If ExtendToObjects Then

                    ' A type of zero means no extension at this end. A null result from
                    ' ExtensionToWaler, meaning no target found or no intersection, leaves the
                    ' node where it was.
                    If ExtendWalerStartType > 0 Then
                        Dim NewNode1 As SlabReinforcement.SlabPoint = ExtensionToWaler(Node1, Node2, ExtendWalerStartType, ExtendStartToWalerTag, g_Walers, g_WallPerimeters, False, g_ALLNODES, g_BlueNodes)
                        If Not NewNode1 Is Nothing Then
                            Node1.X = NewNode1.X
                            Node1.Y = NewNode1.Y
                        End If
                    End If
                    ' ExtendStart is True here, so ExtensionToWaler casts its ray from Node1 in
                    ' the Node1-to-Node2 direction to reach the target waler.
                    If ExtendWalerEndType > 0 Then
                        Dim NewNode2 As SlabReinforcement.SlabPoint = ExtensionToWaler(Node1, Node2, ExtendWalerEndType, ExtendEndToWalerTag, g_Walers, g_WallPerimeters, True, g_ALLNODES, g_BlueNodes)
                        If Not NewNode2 Is Nothing Then
                            Node2.X = NewNode2.X
                            Node2.Y = NewNode2.Y
                        End If
                    End If

                End If
                ' When g_Walers is Nothing, as in GetHorizontalAngleRAD, the trimming against
                ' connected walers is skipped entirely.
                Dim WalerIndex As Integer = StartWalerIndex
                If Not g_Walers Is Nothing Then


                    ' If the connected start waler is itself offset from its wall, Node1 is moved
                    ' to where this waler's infinite line crosses that waler's line. That line
                    ' comes from the NoOffset variant without extensions, which keeps the call
                    ' from recursing back into GetStartEndNodes. Parallel lines give no
                    ' intersection, and Node1 then stays put.
                    If WalerIndex >= 0 AndAlso g_Walers(WalerIndex).OffsetFromWallType > 0 Then
                        Dim EndNodes As List(Of NodeTools.Node) = g_Walers(WalerIndex).GetStartEndNodesNoOffsetFromConnectedWalers(g_ALLNODES, g_BlueNodes, g_WallPerimeters, g_Walers, False)
                        Dim NewNod As New NodeTools.Node(False)
                        ' The intersection is between infinite lines, so Node1 can move outward
                        ' past the original end as well as inward.
                        If GeometryHelpers.LinesInfiniteIntersectWithNodeDef(EndNodes(0), EndNodes(1), Node1, Node2, NewNod) = True Then
                            Node1.X = NewNod.X
                            Node1.Y = NewNod.Y
                        End If
                    End If
                    ' The end is handled the same way through EndWalerIndex, but it updates Node2.
                    WalerIndex = EndWalerIndex
                    If WalerIndex >= 0 AndAlso g_Walers(WalerIndex).OffsetFromWallType > 0 Then
                        Dim EndNodes As List(Of NodeTools.Node) = g_Walers(WalerIndex).GetStartEndNodesNoOffsetFromConnectedWalers(g_ALLNODES, g_BlueNodes, g_WallPerimeters, g_Walers, False)
                        Dim NewNod As New NodeTools.Node(False)
                        If GeometryHelpers.LinesInfiniteIntersectWithNodeDef(EndNodes(0), EndNodes(1), Node1, Node2, NewNod) = True Then
                            Node2.X = NewNod.X
                            Node2.Y = NewNod.Y
                        End If
                    End If
                End If




                ' Both nodes are shifted by the plan width, taken from Return_MyPlanWidth and
                ' divided by a resource factor. The direction is the line angle in degrees minus a
                ' resource angle, so the whole line moves sideways and keeps its direction.
                If OffsetHorizontally Then
                    Dim ang = GeometryHelpers.FindAnglefromX(Node1, Node2)
                    Dim CompAng As Double = GeometryHelpers.DEG(ang) - BinaryResources.GetDouble(198)

                    ' OffSetNode works on the degree angle from DEG, whereas the wall offset
                    ' further down uses the radian form OffSetNodeRAD.
                    Dim PlanWidth As Double = Return_MyPlanWidth(ZoomFACT.DesignLoads, ZoomFACT.Connectors2, WL_Index, ZoomFACT, True) / BinaryResources.GetDouble(11)
                    Dim ZZ As Double = BinaryResources.GetDouble(8)
                    GeometryHelpers.OffSetNode(Node1, PlanWidth, CompAng, ZZ)
                    ZZ = BinaryResources.GetDouble(8)
                    GeometryHelpers.OffSetNode(Node2, PlanWidth, CompAng, ZZ)
                End If

                Nodes.Add(Node1)
                Nodes.Add(Node2)
            Else
                ' The tag lookup searches all perimeters. X_START.X and X_END.X are positions
                ' along the bracing line, which FindRealNodeCoordinates turns into plan nodes.
                Dim g_BracingLine As BracingModel.BracingLine = GetBracingLineByTag(ConnectedBracingLineTag, g_WallPerimeters)
                If Not g_BracingLine Is Nothing Then
                    Dim NewNode1 As NodeTools.Node = g_BracingLine.FindRealNodeCoordinates(X_START.X, False)
                    Dim NewNode2 As NodeTools.Node = g_BracingLine.FindRealNodeCoordinates(X_END.X, False)
                    Nodes.Add(NewNode1)
                    Nodes.Add(NewNode2)
                End If
            End If
            ' The Count check skips the offset when the bracing line was not found and the list is
            ' empty. Both nodes move by OffsetFromWall along the same rotated angle, which gives a
            ' parallel shift of the line.
            If Nodes.Count > 1 AndAlso OffsetFromWallType > 0 And OffsetFromWall > BinaryResources.GetDouble(8) Then
                Dim ang = GeometryHelpers.FindAnglefromX(Nodes(0), Nodes(1))
                Dim CompAng As Double = ang - BinaryResources.GetDouble(12)
                GeometryHelpers.OffSetNodeRAD(Nodes(0), OffsetFromWall, CompAng, BinaryResources.GetDouble(8))
                GeometryHelpers.OffSetNodeRAD(Nodes(1), OffsetFromWall, CompAng, BinaryResources.GetDouble(8))
            End If
            Return Nodes
        End Function

        ''' <summary>
        ''' A reduced form that takes one perimeter directly and applies no extension, trimming or
        ''' offset, so it returns the raw line of the waler at its elevation.
        ''' </summary>
        Public Function GetStartEndNodesAtWallPerimeter(ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef g_WallPerimeter As WallModel.WallPerimeter) As List(Of NodeTools.Node)

            Dim Nodes As New List(Of NodeTools.Node)
            ' Both nodes are created up front because the blue-node branches only write X and Y
            ' into them. The g_ALLNODES branches replace them with clones.
            Dim Node1 As New NodeTools.Node(False)
            Dim Node2 As New NodeTools.Node(False)
            ' WP_Index is not used here. Both the segment and the bracing line are looked up on
            ' the given g_WallPerimeter only.
            If ConnectToBracingLine = False Then

                If UseWallSegment = True Then
                    Node1 = g_WallPerimeter.SEGS(WS_Index).GetStartVertexDX(g_ALLNODES, g_BlueNodes)
                    Node2 = g_WallPerimeter.SEGS(WS_Index).GetEndVertexDX(g_ALLNODES, g_BlueNodes)
                Else
                    If IsVar1() Then

                        Node1.X = g_BlueNodes(StartNodeId()).X
                        Node1.Y = g_BlueNodes(StartNodeId()).Y
                    Else
                        Node1 = g_ALLNODES(StartNodeId()).Clone(False)
                    End If
                    If IsVar2() Then
                        Node2.X = g_BlueNodes(EndNodeId()).X
                        Node2.Y = g_BlueNodes(EndNodeId()).Y
                    Else
                        Node2 = g_ALLNODES(EndNodeId()).Clone(False)
                    End If
                End If
                Node1.Z = Elevation
                Node2.Z = Elevation
                Nodes.Add(Node1)
                Nodes.Add(Node2)
            Else
                ' If no bracing line with the tag is found, the list comes back empty.
                Dim g_BracingLine As BracingModel.BracingLine = GetBracingLineByTagOnWallPerimeter(ConnectedBracingLineTag, g_WallPerimeter)
                If Not g_BracingLine Is Nothing Then
                    Node1 = g_BracingLine.FindRealNodeCoordinates(X_START.X, False)
                    Node2 = g_BracingLine.FindRealNodeCoordinates(X_END.X, False)
                    Nodes.Add(Node1)
                    Nodes.Add(Node2)
                End If
            End If

            Return Nodes
        End Function
        ''' <summary>
        ''' Builds the line the same way as GetStartEndNodes, with optional extension to other
        ''' walers and the own wall offset. It does not trim against connected walers and applies no
        ''' horizontal offset. GetStartEndNodes calls it on connected walers, so it must not call
        ''' back into that trimming step.
        ''' </summary>
        Public Function GetStartEndNodesNoOffsetFromConnectedWalers(ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef g_Walers As List(Of Waler), ExtendToObjects As Boolean) As List(Of NodeTools.Node)
            Dim Nodes As New List(Of NodeTools.Node)
            If ConnectToBracingLine = False Then
                Dim Node1 As NodeTools.Node
                Dim Node2 As NodeTools.Node

                If UseWallSegment = True Then
                    ' The segment vertices are cloned here before Z and the coordinates are
                    ' overwritten.
                    Node1 = g_WallPerimeters(WP_Index).SEGS(WS_Index).GetStartVertexDX(g_ALLNODES, g_BlueNodes).Clone(False)
                    Node2 = g_WallPerimeters(WP_Index).SEGS(WS_Index).GetEndVertexDX(g_ALLNODES, g_BlueNodes).Clone(False)
                Else
                    Node1 = New NodeTools.Node(False)
                    Node2 = New NodeTools.Node(False)
                    If IsVar1() Then
                        Node1.X = g_BlueNodes(StartNodeId()).X
                        Node1.Y = g_BlueNodes(StartNodeId()).Y
                    Else
                        Node1 = g_ALLNODES(StartNodeId()).Clone(False)
                    End If
                    If IsVar2() Then
                        Node2.X = g_BlueNodes(EndNodeId()).X
                        Node2.Y = g_BlueNodes(EndNodeId()).Y
                    Else
                        Node2 = g_ALLNODES(EndNodeId()).Clone(False)
                    End If
                End If
                Node1.Z = Elevation
                Node2.Z = Elevation
                If ExtendToObjects Then

                    If ExtendWalerStartType > 0 Then
                        Dim NewNode1 As SlabReinforcement.SlabPoint = ExtensionToWaler(Node1, Node2, ExtendWalerStartType, ExtendStartToWalerTag, g_Walers, g_WallPerimeters, False, g_ALLNODES, g_BlueNodes)
                        If Not NewNode1 Is Nothing Then
                            Node1.X = NewNode1.X
                            Node1.Y = NewNode1.Y
                        End If
                    End If
                    If ExtendWalerEndType > 0 Then
                        Dim NewNode2 As SlabReinforcement.SlabPoint = ExtensionToWaler(Node1, Node2, ExtendWalerEndType, ExtendEndToWalerTag, g_Walers, g_WallPerimeters, True, g_ALLNODES, g_BlueNodes)
                        If Not NewNode2 Is Nothing Then
                            Node2.X = NewNode2.X
                            Node2.Y = NewNode2.Y
                        End If
                    End If
                End If

                Nodes.Add(Node1)
                Nodes.Add(Node2)
            Else
                Dim g_BracingLine As BracingModel.BracingLine = GetBracingLineByTag(ConnectedBracingLineTag, g_WallPerimeters)
                If Not g_BracingLine Is Nothing Then
                    Dim NewNode1 As NodeTools.Node = g_BracingLine.FindRealNodeCoordinates(X_START.X, False)
                    Dim NewNode2 As NodeTools.Node = g_BracingLine.FindRealNodeCoordinates(X_END.X, False)
                    Nodes.Add(NewNode1)
                    Nodes.Add(NewNode2)
                End If
            End If
            ' This offset runs without a count check. It relies on the branch above having added
            ' two nodes.
            If OffsetFromWallType > 0 And OffsetFromWall > BinaryResources.GetDouble(8) Then
                Dim ang = GeometryHelpers.FindAnglefromX(Nodes(0), Nodes(1))
                Dim CompAng As Double = ang - BinaryResources.GetDouble(12)
                GeometryHelpers.OffSetNodeRAD(Nodes(0), OffsetFromWall, CompAng, BinaryResources.GetDouble(8))
                GeometryHelpers.OffSetNodeRAD(Nodes(1), OffsetFromWall, CompAng, BinaryResources.GetDouble(8))
            End If
            Return Nodes
        End Function

        ''' <summary>
        ''' Finds where this waler, extended from Node1, meets the line of the waler named by
        ''' ExtendToTag. The intersection comes back as a SlabPoint, or as Nothing when the
        ''' extension cannot be made.
        ''' </summary>
        Public Function ExtensionToWaler(ByRef Node1 As NodeTools.Node, ByRef Node2 As NodeTools.Node, ByRef ExtendWalerType As Integer, ByRef ExtendToTag As String, ByRef g_Walers As List(Of Waler), ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef ExtendStart As Boolean, ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers)) As SlabReinforcement.SlabPoint
            ' A type of zero disables the extension even if a tag is set.
            If ExtendWalerType = 0 Then Return Nothing
            Dim W As Waler = ReturnFromTag(g_Walers, ExtendToTag)
            If W Is Nothing Then
                Return Nothing
            End If
            ' The target's line is taken with ExtendToObjects True, so it includes the target's
            ' own extensions, its trimming and its wall offset.
            Dim NewNodC As List(Of NodeTools.Node) = W.GetStartEndNodes(g_ALLNODES, g_BlueNodes, g_WallPerimeters, g_Walers, True)
            If NewNodC Is Nothing Then
                Return Nothing
            End If
            ' Fewer than the required number of end nodes, for example when the target's bracing
            ' line is missing, means there is no segment to intersect.
            If NewNodC.Count < BinaryResources.GetInt(3) Then Return Nothing
            Dim Ang As Double
            ' The ray always starts at Node1. For the end (ExtendStart True) it points towards
            ' Node2. For the start it points from Node2 through Node1, which pushes the start
            ' outward away from the end.
            If ExtendStart = True Then
                Ang = GeometryHelpers.FindAnglefromX(Node1, Node2)
            Else
                Ang = GeometryHelpers.FindAnglefromX(Node2, Node1)
            End If
            Dim NewNode1 As New NodeTools.Node(False)
            ' NewNodC(0) to NewNodC(1) is treated as a segment, not an infinite line, so a ray
            ' that misses the target's extent returns Nothing.
            If Not GeometryHelpers.VectorLineSegmentIntersect(Node1, Ang, NewNodC(0), NewNodC(1), NewNode1, True) = True Then
                Return Nothing
            End If
            ' Z is carried over, but both callers copy only X and Y, so their nodes keep the waler
            ' elevation.
            Return New SlabReinforcement.SlabPoint With {.X = NewNode1.X, .Y = NewNode1.Y, .Z = NewNode1.Z}
        End Function

        ''' <summary>
        ''' Chooses the waler at the start. With no start extension, or when IsStart is False, it is
        ''' the one at StartWalerIndex. Otherwise the extension target found by tag takes priority,
        ''' and StartWalerIndex is the fallback when the tag is not found. A negative index gives
        ''' Nothing.
        ''' </summary>
        Public Function GetStartWaler(ByRef g_Walers As List(Of Waler), IsStart As Boolean) As Waler
            If ExtendWalerStartType = 0 Then
                If StartWalerIndex < 0 Then
                    Return Nothing
                Else
                    Return g_Walers(StartWalerIndex)

                End If
            ElseIf IsStart = False Then
                If StartWalerIndex >= 0 Then
                    Return g_Walers(StartWalerIndex)
                Else
                    Return Nothing
                End If
            Else
                ' The tag lookup is tried only when the start is extended and IsStart is True.
                Dim W As Waler = ReturnFromTag(g_Walers, ExtendStartToWalerTag)
                If Not W Is Nothing Then
                    Return W
                Else
                    If StartWalerIndex >= 0 Then
                        Return g_Walers(StartWalerIndex)
                    Else
                        Return Nothing
                    End If
                End If
            End If

        End Function
        ''' <summary>
        ''' The end-side mirror of GetStartWaler, using ExtendWalerEndType, ExtendEndToWalerTag and
        ''' EndWalerIndex.
        ''' </summary>
        Public Function GetEndWaler(ByRef g_Walers As List(Of Waler), IsStart As Boolean) As Waler
            If ExtendWalerEndType = 0 Then
                If EndWalerIndex < 0 Then
                    Return Nothing
                Else
                    Return g_Walers(EndWalerIndex)

                End If
            ElseIf IsStart = False Then
                If EndWalerIndex >= 0 Then
                    Return g_Walers(EndWalerIndex)
                Else
                    Return Nothing
                End If
            Else
                Dim W As Waler = ReturnFromTag(g_Walers, ExtendEndToWalerTag)
                If Not W Is Nothing Then
                    Return W
                Else
                    If EndWalerIndex >= 0 Then
                        Return g_Walers(EndWalerIndex)
                    Else
                        Return Nothing
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' The index counterpart of GetStartWaler. Unlike GetStartWaler, there is no fallback to
        ''' StartWalerIndex when the tag lookup fails: the result of ReturnIndexFromTag is returned
        ''' as is.
        ''' </summary>
        Public Function GetStartWalerIndex(ByRef g_Walers As List(Of Waler), IsStart As Boolean) As Integer
            If ExtendWalerStartType = 0 Then
                Return StartWalerIndex
            ElseIf IsStart = False Then
                Return StartWalerIndex
            Else
                ' Whatever ReturnIndexFromTag returns for an unknown tag is passed straight on.
                ' HasExtensions treats a negative result as no extension.
                Return ReturnIndexFromTag(g_Walers, ExtendStartToWalerTag)
            End If

        End Function
        Public Function GetEndWalerIndex(ByRef g_Walers As List(Of Waler), IsStart As Boolean) As Integer
            If ExtendWalerEndType = 0 Then
                Return EndWalerIndex
            ElseIf IsStart = False Then
                Return EndWalerIndex
            Else
                Return ReturnIndexFromTag(g_Walers, ExtendEndToWalerTag)
            End If


        End Function
        ''' <summary>
        ''' True when either end resolves to a valid waler index that differs from the plain
        ''' connection index. For example, a StartWalerIndex of 2 with an extension tag resolving to
        ''' 5 gives True, while a tag resolving to 2 gives False.
        ''' </summary>
        Public Function HasExtensions(ByRef g_Walers As List(Of Waler)) As Boolean
            Dim W As Integer = GetStartWalerIndex(g_Walers, True)
            ' Both conditions are evaluated with the non-short-circuit And. This is harmless here
            ' because each only compares integers.
            If (W < 0) = False And (W = StartWalerIndex) = False Then
                Return True
            End If
            W = GetEndWalerIndex(g_Walers, True)
            If (W < 0) = False And (W = EndWalerIndex) = False Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' The start-only part of HasExtensions.
        ''' </summary>
        Public Function HasExtensionStart(ByRef g_Walers As List(Of Waler)) As Boolean
            Dim W As Integer = GetStartWalerIndex(g_Walers, True)
            If (W < 0) = False And (W = StartWalerIndex) = False Then
                Return True
            End If

            Return False
        End Function
        ''' <summary>
        ''' The end-only part of HasExtensions.
        ''' </summary>
        Public Function HasExtensionEnd(ByRef g_Walers As List(Of Waler)) As Boolean
            Dim W As Integer = GetEndWalerIndex(g_Walers, True)
            If (W < 0) = False And (W = EndWalerIndex) = False Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Gives the direction of the waler line in radians. The line is taken without walers and
        ''' without extension, so only the own wall offset applies. That offset is a parallel shift
        ''' and does not change the angle.
        ''' </summary>
        Public Function GetHorizontalAngleRAD(ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), Optional AddLoadingAngle As Boolean = False) As Double
            Dim Nodes As New List(Of NodeTools.Node)
            ' Passing Nothing for g_Walers skips the trimming against connected walers inside
            ' GetStartEndNodes.
            Nodes = GetStartEndNodes(g_ALLNODES, g_BlueNodes, g_WallPerimeters, Nothing, False)
            Dim ang = GeometryHelpers.FindAnglefromX(Nodes(0), Nodes(1))
            GetHorizontalAngleRAD = ang
            ' The optional loading angle is added first. The result is then brought back into
            ' range by adding a resource constant whenever it exceeds a resource limit.
            If AddLoadingAngle = True Then GetHorizontalAngleRAD += BinaryResources.GetDouble(10)
            If GetHorizontalAngleRAD > BinaryResources.GetDouble(397) Then GetHorizontalAngleRAD += BinaryResources.GetDouble(432)
            Return GetHorizontalAngleRAD

        End Function

        ''' <summary>
        ''' True only when both ends match in the same orientation, meaning the same node source
        ''' flag and the same id at the start and at the end. A waler running the other way over the
        ''' same nodes does not match.
        ''' </summary>
        Public Function WalesMatchPlanNodes(ByRef w1 As Waler) As Boolean
            If IsVar1() <> w1.IsVar1() Then Return False
            If StartNodeId() <> w1.StartNodeId() Then Return False
            If IsVar2() <> w1.IsVar2() Then Return False
            If EndNodeId() <> w1.EndNodeId() Then Return False
            Return True
        End Function
        ''' <summary>
        ''' For a waler on a bracing line, the node ids come from the given wall segment instead of
        ''' from the waler's own start id.
        ''' </summary>
        Public Function GetStartNodeIndex(ByRef s As WallModel.WallSegment) As Integer
            Dim NodeIndex As Integer = StartNodeId()
            If ConnectToBracingLine = True Then NodeIndex = s.StartNodeId()
            Return NodeIndex
        End Function
        Public Function GetStartNodeIndex(ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter)) As Integer
            Return GetStartNodeIndex(g_WallPerimeters(WP_Index).SEGS(WS_Index))
        End Function
        Public Function GetEndNodeIndex(ByRef s As WallModel.WallSegment) As Integer
            Dim NodeIndex As Integer = EndNodeId()
            If ConnectToBracingLine = True Then NodeIndex = s.EndNodeId()
            Return NodeIndex
        End Function
        Public Function GetEndNodeIndex(ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter)) As Integer
            Return GetEndNodeIndex(g_WallPerimeters(WP_Index).SEGS(WS_Index))
        End Function
        ''' <summary>
        ''' Returns, through NewNode, the point Length along the fully adjusted line from its start.
        ''' It returns False, leaving NewNode untouched, when Find_NodeBetweenNodes fails.
        ''' </summary>
        Public Function GetNodeAtLengthFromStart(ByRef Length As Double, ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef NewNode As NodeTools.Node, ByRef g_Walers As List(Of Waler), ByRef ExtendToObjects As Boolean) As Boolean
            Dim NewNod As NodeTools.Node
            Dim Nodes As New List(Of NodeTools.Node)
            Nodes = GetStartEndNodes(g_ALLNODES, g_BlueNodes, g_WallPerimeters, g_Walers, ExtendToObjects)
            ' NewNod is filled by Find_NodeBetweenNodes and then copied into the caller's node, so
            ' the caller's object keeps its identity.
            If GeometryHelpers.Find_NodeBetweenNodes(Nodes(0), Nodes(1), Length, NewNod, True) = False Then Return False
            GeometryHelpers.Copy_Node3D(NewNod, NewNode)
            Return True
        End Function


        ''' <summary>
        ''' True when either end of this waler sits on w1's start node, comparing the node source
        ''' flag as well as the id.
        ''' </summary>
        Public Function WalesMatchW2PlanNodesOnStart(ByRef w1 As Waler) As Boolean
            If IsVar1() = w1.IsVar1() AndAlso StartNodeId() = w1.StartNodeId() Then Return True
            If IsVar2() = w1.IsVar1() AndAlso EndNodeId() = w1.StartNodeId() Then Return True
            Return False
        End Function
        ''' <summary>
        ''' True when either end of this waler sits on w1's end node.
        ''' </summary>
        Public Function WalesMatchW2PlanNodesOnEnd(ByRef w1 As Waler) As Boolean
            If IsVar1() = w1.IsVar2() AndAlso StartNodeId() = w1.EndNodeId() Then Return True
            If IsVar2() = w1.IsVar2() AndAlso EndNodeId() = w1.EndNodeId() Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Simply delegates to WalesMatchW2PlanNodesOnEnd.
        ''' </summary>
        Public Function ConnectedWaleNextEndLookAtStart(ByRef w1 As Waler) As Boolean
            If WalesMatchW2PlanNodesOnEnd(w1) Then Return True
            Return False
        End Function
        ''' <summary>
        ''' These four checks each pair one end of this waler with one end of w1. Each compares both
        ''' the source flag and the node id.
        ''' </summary>
        Public Function WaleStartMatchesW2PlanNodesOnEnd(ByRef w1 As Waler) As Boolean
            If IsVar1() = w1.IsVar2() AndAlso StartNodeId() = w1.EndNodeId() Then Return True
            Return False
        End Function
        Public Function WaleStartMatchesW2PlanNodesOnStart(ByRef w1 As Waler) As Boolean
            If IsVar1() = w1.IsVar1() AndAlso StartNodeId() = w1.StartNodeId() Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Compares the end of this waler with w1's end, then with w1's start.
        ''' </summary>
        Public Function WaleEndMatchesW2PlanNodesOnEnd(ByRef w1 As Waler) As Boolean
            If IsVar2() = w1.IsVar2() AndAlso EndNodeId() = w1.EndNodeId() Then Return True
            Return False
        End Function
        Public Function WaleEndMatchesW2PlanNodesOnStart(ByRef w1 As Waler) As Boolean
            If IsVar2() = w1.IsVar1() AndAlso EndNodeId() = w1.StartNodeId() Then Return True
            Return False
        End Function


        ''' <summary>
        ''' Adds loads from other wall segments that meet this waler's line at an end. An end
        ''' qualifies only when its waler index equals the resource value GetInt(175). Each
        ''' qualifying end passes its node id as the junction TJPH_Index.
        ''' </summary>
        Public Sub CalculateLineLoadsDueToAdjacentWallSegments(ByRef JPH_Index As Integer, ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), Optional StartW As Integer = -1, Optional EndW As Integer = -1)
            Dim TJPH_Index As Integer
            ' Start and end are checked independently, so both ends can add load in one call.
            If StartWalerIndex = BinaryResources.GetInt(175) Then
                TJPH_Index = StartNodeId()
                CalculateLineLoadDueToAdjWallSegments(JPH_Index, TJPH_Index, g_WallPerimeters, g_ALLNODES, g_BlueNodes, StartW, EndW)
            End If

            If EndWalerIndex = BinaryResources.GetInt(175) Then
                TJPH_Index = EndNodeId()
                CalculateLineLoadDueToAdjWallSegments(JPH_Index, TJPH_Index, g_WallPerimeters, g_ALLNODES, g_BlueNodes, StartW, EndW)
            End If
        End Sub

        ''' <summary>
        ''' Walks every perimeter that is active for JPH_Index. It gathers the segments connected at
        ''' node TJPH_Index and loads each of them onto this waler.
        ''' </summary>
        Private Sub CalculateLineLoadDueToAdjWallSegments(ByRef JPH_Index As Integer, ByRef TJPH_Index As Integer, ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), Optional StartW As Integer = -1, Optional EndW As Integer = -1)
            Dim SegIndex As Integer
            For p As Integer = 0 To g_WallPerimeters.Count - 1
                ' JPH_Index is clamped to the last entry of IsActive. A perimeter with a shorter
                ' flag array therefore uses its final flag instead of failing.
                SegIndex = Math.Min(JPH_Index, g_WallPerimeters(p).IsActive.GetUpperBound(0))
                If g_WallPerimeters(p).IsActive(SegIndex) = True Then


                    Dim ListOfConnectedSegments As New List(Of Integer)
                    ' Segments are listed by index on perimeter p, which is why the skip below
                    ' compares p with WP_Index as well as C with WS_Index.
                    ListOfConnectedSegments = g_WallPerimeters(p).GenerateListOfConnectedWallSegments(TJPH_Index)
                    If ListOfConnectedSegments.Count > 0 Then
                        Dim C As Integer
                        For i As Integer = 0 To ListOfConnectedSegments.Count - 1
                            C = ListOfConnectedSegments.Item(i)
                            ' The segment at WS_Index on perimeter WP_Index is skipped so that this
                            ' waler's own wall is not loaded onto it.
                            If p <> WP_Index OrElse C <> WS_Index Then
                                CalculateLineLoadDueToAdjWallSegment(JPH_Index, TJPH_Index, g_WallPerimeters, g_WallPerimeters(p).SEGS(C), g_ALLNODES, g_BlueNodes, StartW, EndW)
                            End If
                        Next i
                    End If

                End If
            Next p
        End Sub

        ''' <summary>
        ''' Picks the result station that receives the adjacent load and adds the load to QL there.
        ''' </summary>
        Private Sub CalculateLineLoadDueToAdjWallSegment(ByRef JPH_Index As Integer, ByRef TJPH_Index As Integer, ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef s As WallModel.WallSegment, ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), Optional StartW As Integer = -1, Optional EndW As Integer = -1)

            ' The default station is 0, or StartW when it is given.
            Dim iQ As Integer = 0
            If StartW > -1 Then iQ = StartW

            ' When the junction is at this waler's end node, the end station is used instead: EndW
            ' if given, otherwise the last index of WeightJ. For example, with EndW equal to -1
            ' and WeightJ sized 0 to 20, iQ becomes 20.
            If EndNodeId() = TJPH_Index Then
                If EndW < 0 Then
                    iQ = Results.RES(JPH_Index).WeightJ.GetUpperBound(0)
                Else
                    iQ = EndW
                End If

            End If

            ' The load accumulates with +=, so several adjacent segments at the same junction add
            ' together at that station.
            Results.RES(JPH_Index).QL(iQ) += CalculateLineLoadDueToAdjWallSeg(JPH_Index, g_WallPerimeters, s, g_ALLNODES, g_BlueNodes, iQ)


        End Sub
        ''' <summary>
        ''' Returns the share of an adjacent segment's wall load that acts along this waler. The
        ''' segment plan length is multiplied by the larger of WeightI and WeightJ at station iQ,
        ''' then by the resource factor GetDouble(17), then by the absolute cosine of the angle
        ''' between the segment and the waler.
        ''' </summary>
        Public Function CalculateLineLoadDueToAdjWallSeg(ByRef JPH_Index As Integer, ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef s As WallModel.WallSegment, ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef iQ As Integer) As Double
            ' Taking the larger of the two weights makes the result independent of which end
            ' weight is bigger.
            Dim Wq As Double = Math.Max(Results.RES(JPH_Index).WeightJ(iQ), Results.RES(JPH_Index).WeightI(iQ))

            Dim Q As Double = s.ReturnSegmentPlanLength(g_ALLNODES, g_BlueNodes) * Wq * BinaryResources.GetDouble(17)
            Dim HorzAngl As Double = GetHorizontalAngleRAD(g_ALLNODES, g_BlueNodes, g_WallPerimeters, False)

            ' For example, a segment parallel to the waler gives a factor of 1. One at 60 degrees
            ' gives 0.5, and a perpendicular one gives 0, so it adds nothing. Abs makes the
            ' direction the segment was drawn in irrelevant.
            Dim ComponentFact As Double = Math.Abs(Math.Cos(s.GetAngleFromXrad(g_ALLNODES, g_BlueNodes) - HorzAngl))
            Return Q * ComponentFact
        End Function

        ''' <summary>
        ''' Replaces the distributed load on stations ilower to iupper with point loads at pile
        ''' positions. The load at each position comes from PlacePilePointLoadsWithAdjacentWalls. In
        ''' the fixed mode no positions are collected, so the routine returns without changing
        ''' anything.
        ''' </summary>
        Public Sub PlacePilePointLoads(ByRef JPH_Index As Integer, ByRef g_WallPerimeters As List(Of WallModel.WallPerimeter), ByRef g_ALLNODES As List(Of NodeTools.Node), ByRef g_BlueNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef ZoomFACT As CountryLookup.ProjectModel, ByRef AdjWallLoads As Double, ByRef ilower As Integer, ByRef iupper As Integer)

            Dim XPositions As New List(Of Double)
            ' The mode decides which wall item types GetPositionOfSingleWallItems looks for along
            ' this waler's own segment at its elevation. Free passes two types, while pinned
            ' passes an empty type list.
            Select Case LoadAnalysisMode
                Case FixityFree
                    Dim s As WallModel.WallSegment = g_WallPerimeters(WP_Index).SEGS(WS_Index)
                    Dim ItemTypes As New List(Of Integer) From {0, BinaryResources.GetInt(2)}
                    XPositions = s.GetPositionOfSingleWallItems(Elevation, ItemTypes, ZoomFACT)
                    If XPositions.Count = 0 Then Exit Sub
                Case FixityPinned
                    Dim s As WallModel.WallSegment = g_WallPerimeters(WP_Index).SEGS(WS_Index)
                    Dim ItemTypes As New List(Of Integer)
                    XPositions = s.GetPositionOfSingleWallItems(Elevation, ItemTypes, ZoomFACT)
                    If XPositions.Count = 0 Then Exit Sub
                Case FixityFixed
                    'None to find
            End Select
            ' This also covers the fixed case, where XPositions is still empty.
            If XPositions.Count = 0 Then Exit Sub


            XPositions.Sort()
            ' The positions are sorted first. A non-default AdjWallLoads value is then added to
            ' the list through ListAddVal before the loads are computed.
            If AdjWallLoads <> BinaryResources.GetDouble(8) Then GeometryHelpers.ListAddVal(XPositions, AdjWallLoads)
            'Intersect Pile positions with this

            Dim AdjWallLineLoads As New List(Of Double)
            ' Computes one load per position. The two lists are paired by index in the loop below.
            AdjWallLineLoads = PlacePilePointLoadsWithAdjacentWalls(JPH_Index, XPositions, g_WallPerimeters, g_ALLNODES, g_BlueNodes)
            Dim iAtX As Integer
            ' Both bounding stations are cleared before the point loads are written, so a position
            ' that lands on ilower or iupper keeps its point load.
            Results.RES(JPH_Index).QL(ilower) = BinaryResources.GetDouble(8)
            Results.RES(JPH_Index).QL(iupper) = BinaryResources.GetDouble(8)
            ' The loop runs to the shorter of the two lists, so unpaired entries are ignored. Each
            ' load overwrites QL at its station instead of adding to it.
            For i As Integer = 0 To Math.Min(XPositions.Count - 1, AdjWallLineLoads.Count - 1)
                iAtX = Find_iAtX(XPositions(i))
                Results.RES(JPH_Index).QL(iAtX) = AdjWallLineLoads(i)
            Next i

            ' Both weights are cleared across the whole range, bounds included, so only the point
            ' loads placed above remain for this span.
            For i As Integer = ilower To iupper
                Results.RES(JPH_Index).WeightI(i) = BinaryResources.GetDouble(8)
                Results.RES(JPH_Index).WeightJ(i) = BinaryResources.GetDouble(8)
            Next i
        End Sub

    End Class
End Module
