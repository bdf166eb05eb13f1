Partial Module WallModel
    ' The timber wall type classes (Wall.WallTypeClassIndex): the timber pile wall (78, drawn in plan as a
    ' round pile) and the timber sheet pile class wall (172, drawn square), as the wall type codes number them.
    Public Const Pages4 As Integer = 78
    Public Const PagesN As Integer = 172
    ''' <summary>
    ''' Represents a Wall Perimeter made of wall segments
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class WallPerimeter
        ' The hidden strings read by id under the name strINGS (item names); the strings stand-in's
        ' MSG, so case-blind VB no longer takes the report module's strings node for it.
        Private Shared Function strINGS(id As Integer) As String
            Return HiddenStringNames.MSG(id)
        End Function
        ''' <summary>
        ''' The name of the Wall Perimeter
        ''' </summary>
        ''' <remarks></remarks>
        Public Name As String

        ''' <summary>
        ''' Indicates if this Wall Perimeter was manually activated or deactivated by the User
        ''' </summary>
        ''' <remarks></remarks>
        Public UserActive As Boolean
        ''' <summary>
        ''' Indicates if one or more wall segments that make up the wall perimeter are active for a particular stage
        ''' </summary>
        ''' <remarks>The wall perimeter is active if all required wall segments are active</remarks>
        Public IsActive As Boolean()
        ''' <summary>
        ''' If True, the elevation of each wall segment is set relative to the perimeter's base elevation.
        ''' The start and end elevations of each wall segment is called the start and end "setouts" respectively
        ''' </summary>
        ''' <remarks></remarks>
        Public UsePerimeterOnly As Boolean

        Public PER_Index As Integer


        Public Sub RemoveAllItemsAttached(ByRef PerimeterIndex As Integer, ByRef PROJECT As CountryLookup.ProjectModel)

            Try

                If SEGS Is Nothing Then Exit Sub
                If SEGS.Count = 0 Then Exit Sub


                For i = SEGS.Count - 1 To 0 Step -1
                    ' in reverse  order
                    RemoveItemsRelatedToSegmentIndex(i, PerimeterIndex, PROJECT)
                    ResetWalersForDeletedSegmentIndex(PROJECT.Walers, PerimeterIndex, i)
                Next
            Catch ex As Exception

            End Try
            PROJECT.UpdateWallPerimetersInModel()
        End Sub


        ''' <summary>
        ''' Removes a linking wall segments and any wall elements or items attached to that wall segment. If a Perimeter object is passed to the sub then the wall segment is also removed from that perimeter.
        ''' </summary>
        ''' <param name="WallSegmentIndex">The index of the wall segment</param>
        ''' <param name="WallPerimeterIndex">The index of the Wall Perimeter</param>
        ''' <param name="PROJECT"></param>
        ''' <remarks></remarks>
        Public Sub RemoveSegment3D(ByRef WallSegmentIndex As Integer, ByRef WallPerimeterIndex As Integer, ByRef PROJECT As CountryLookup.ProjectModel)
            Try
                Dim Count As Integer = SEGS.Count - 1
                SEGS.RemoveAt(WallSegmentIndex)
                RemoveItemsRelatedToSegmentIndex(WallSegmentIndex, WallPerimeterIndex, PROJECT)
                ResetWalersForDeletedSegmentIndex(PROJECT.Walers, WallPerimeterIndex, WallSegmentIndex)
                AnchorModule2.Anchor.RemoveAnchorsThatAreNotAttached(PROJECT.Anchors, PROJECT)
            Catch ex As Exception

            End Try
            ConnectionLayout.ConnectionRegenerator.RegenAll(False, PROJECT)
            PROJECT.UpdateWallPerimetersInModel()
        End Sub


        ''' <summary>
        ''' Removes a wall element from a wall segment and any wall elements or items attached to thatit, then draws the model
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RemoveSegment3D_wallelement(ByRef WALL_PER_index As Integer,
                                               ByRef WallSegment3DIndex As Integer,
                                               ByVal WAL_EL_INDEX As Integer,
                                               ByRef PROJECT As CountryLookup.ProjectModel)
            Try
                Dim Count As Integer = SEGS.Count - 1
                SEGS(WALL_PER_index).SEGS.RemoveAt(WAL_EL_INDEX)

            Catch ex As Exception

            End Try
            PROJECT.UpdateWallPerimetersInModel()

        End Sub

        Public Function IsDetected(ByRef CLIENT_X As Integer, ByRef CLIENT_Y As Integer, ByRef SHIFT As Boolean) As Boolean
            If SEGS IsNot Nothing Then
                REM detects wall segments and in order
                Dim prof As List(Of Integer) = DetectWallSegments3D(SEGS, CLIENT_X, CLIENT_Y, SHIFT)
                If prof Is Nothing Then Return False
                If prof.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function
        ''' <summary>
        ''' Returns the Tag of a bracing line in the wall perimeter's detected wall segment that is at an elevation determined by the elevation of the DEEPEX click point, if any
        ''' </summary>
        ''' <remarks></remarks>
        Public Function ReturnDetectedBraceLineTagAtElevation(ByRef DEPEX_E As Double,
                                                              ByRef DEPEX_Z As Double,
                                                              ByRef CLIENT_X As Integer,
                                                              ByRef CLIENT_Y As Integer,
                                                              ByRef SHIFT As Boolean,
                                                              ByRef X As Double, ByRef Y As Double, ByRef PROJECT As CountryLookup.ProjectModel) As String
            If SEGS IsNot Nothing Then
                REM detects wall segments and in order
                Dim prof As List(Of Integer) = DetectWallSegments3D(SEGS, CLIENT_X, CLIENT_Y, SHIFT)
                If prof Is Nothing Then Return Nothing
                If (prof.Count > 0) AndAlso (SEGS(prof(0)).BracingLines.Count > 0) Then
                    Dim DIS As Double = SEGS(prof(0)).DistanceFromStartAtProjection(X, Y, PROJECT.Nodes, PROJECT.Connectors)

                    For h = 0 To SEGS(prof(0)).BracingLines.Count - 1
                        Dim BR_L = SEGS(prof(0)).BracingLines(h)
                        Dim Z_VAL As Double = BR_L.GetElevationAtL(DIS, 0, 0)
                        If GeometryHelpers.VAL_IsWithinTolerance(Z_VAL, DEPEX_E, DEPEX_Z) Then
                            Return SEGS(prof(0)).BracingLines(h).Tag
                        End If
                    Next
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        '''Splits a wall segment. <paramref name="SegmentIndex"/> is used to get the new node index representing the start of the new wall segment. 
        '''The wall segment that was split becomes the new Start-half of the original split segment and a new untagged wall segment becomes the End-half
        ''' </summary>
        ''' <param name="SegmentIndex">The index of the wall segment that is split. </param>
        ''' <param name="DEPEX_E">The Elevation of the mouse click</param>
        ''' <param name="DEPEX_Z">The Z (plan) coordinate of the mouse click</param>
        ''' <param name="WALL_PersNODES"></param>
        ''' <param name="Z_PersNODES"></param>
        ''' <remarks></remarks>
        Public Sub SplitSegment(ByRef SegmentIndex As Integer, ByRef DEPEX_E As Double,
                       ByRef DEPEX_Z As Double,
                       ByRef WALL_PersNODES As List(Of NodeTools.Node), ByRef Z_PersNODES As List(Of GeometryHelpers.NodeWithLayers),
                       ByRef PerimeterIndex As Integer, ByRef WallPerimeters As List(Of WallPerimeter),
                       ByRef PROJECT As CountryLookup.ProjectModel)
            Dim S1 As New NodeTools.Node(False)
            Dim S2 As New NodeTools.Node(False)

            Dim SegIndex As Integer = SegmentIndex
            If SEGS(SegIndex).IsVar1 = False Then
                S1.X = WALL_PersNODES(SEGS(SegIndex).StartNodeId).X
                S1.Y = WALL_PersNODES(SEGS(SegIndex).StartNodeId).Y
            Else
                S1.X = Z_PersNODES(SEGS(SegIndex).StartNodeId).X
                S1.Y = Z_PersNODES(SEGS(SegIndex).StartNodeId).Y
            End If
            If SEGS(SegIndex).IsVar2 = False Then
                S2.X = WALL_PersNODES(SEGS(SegIndex).EndNodeId).X
                S2.Y = WALL_PersNODES(SEGS(SegIndex).EndNodeId).Y
            Else
                S2.X = Z_PersNODES(SEGS(SegIndex).EndNodeId).X
                S2.Y = Z_PersNODES(SEGS(SegIndex).EndNodeId).Y
            End If

            Dim N As New NodeTools.Node(True)

            REM find the projection
            GeometryHelpers.Projection_PointToLine(S1.X, S1.Y, S2.X, S2.Y, DEPEX_E, DEPEX_Z, N.X, N.Y)
            Dim DIS1 As Double = GeometryHelpers.Node_Distance(S1, N)
            Dim DIS2 As Double = GeometryHelpers.Node_Distance(S2, N)
            Dim NodeCount As Integer = WALL_PersNODES.Count - 1
            NodeCount += 1
            N.Name = strINGS(63107) & CStr(NodeCount)
            WALL_PersNODES.Add(N)

            Dim tag = SEGS(SegmentIndex).Tag
            SEGS.Insert(SegmentIndex, New WallSegment(tag))
            Dim Start_Index_of_second_half = SegmentIndex + 1
            SEGS(Start_Index_of_second_half).Copy(SEGS(SegmentIndex), True, tag, PROJECT, True)
            SEGS(Start_Index_of_second_half).Tag = GetNextAvailableSegmentTag()
            Dim NewWalerArray = New List(Of String)
            SEGS(Start_Index_of_second_half).ResetBracingLineTags(NewWalerArray, PROJECT)
            Dim wallSegCount = SEGS.Count - 1
            REM Sets up the end point coordinates of the wall segments
            REM Note that the end points are attached to the deepex point except if the deepex point is "AT. . .'
            SEGS(SegmentIndex).EndPT.NodeIndex = NodeCount
            SEGS(SegmentIndex).EndPT.NodeTag = N.TAG
            SEGS(SegmentIndex).EndPT.IsVAR = False

            SEGS(Start_Index_of_second_half).StartPT.NodeIndex = NodeCount
            SEGS(Start_Index_of_second_half).StartPT.IsVAR = False
            SEGS(Start_Index_of_second_half).StartPT.NodeTag = N.TAG
            SEGS(Start_Index_of_second_half).DetectionPath = New PathDetection.PathShape(0, 0, 0, 0)
            SEGS(Start_Index_of_second_half).Name = strINGS(61262) & CStr(wallSegCount)
            ReassignWalersConnectedByTagDueToSplit(NewWalerArray, DIS1, PROJECT.Walers, SEGS(Start_Index_of_second_half))
            If SEGS(SegmentIndex).BracingLines.Count > 0 Then
                'see if each bracing brace belongs to the start or end
                'after the node is added.

                For BL = 0 To SEGS(SegmentIndex).BracingLines.Count - 1
                    Dim Bracing_Line_save_Arary As New List(Of BracingModel.BracingLine)
                    Dim COLS As List(Of BracingModel.BracingLine) = SEGS(SegmentIndex).BracingLines(BL).SplitBracingLine(DIS1)
                    COLS(0).CopyTo(SEGS(SegmentIndex).BracingLines(BL), True)
                    COLS(1).CopyTo(SEGS(Start_Index_of_second_half).BracingLines(BL), True)
                Next
                SEGS(SegmentIndex).ResetBracingLineCoordinates(PROJECT)
                SEGS(Start_Index_of_second_half).ResetBracingLineCoordinates(PROJECT)
            End If

            SplitWalersBelongingToSegment(SegmentIndex, PROJECT.Walers, PerimeterIndex,
                                          DIS1, DIS2, NodeCount, Start_Index_of_second_half, WALL_PersNODES, Z_PersNODES, WallPerimeters, PROJECT)
            If UsePerimeterOnly = True Then
                If SEGS(Start_Index_of_second_half).EndPT.NodeIndex = PROJECT.Perimeters(PER_Index).NodeIndexAt(0) Then
                    PROJECT.Perimeters(PER_Index).AddNode(NodeCount, WALL_PersNODES(NodeCount).TAG, False)
                Else
                    Perimeter3D_InsertNode(PROJECT.Perimeters(PER_Index), SegmentIndex + 1, NodeCount, False, BinaryResources.GetDouble(8), WALL_PersNODES(NodeCount).TAG)
                End If
            End If
            Dim A(1) As WallSegment
            A(0) = SEGS(SegmentIndex)
            A(1) = SEGS(Start_Index_of_second_half)
            Dim TheseSegments As New List(Of WallSegment)(A)

            PROJECT.UpdateAllInModel(True)

        End Sub
        ''' <summary>
        ''' When a wall segment has been split, all waler segments that are attached to the wall segment that was split needs to be broken in 2 segments.
        ''' <paramref name="StartSegmentIndex"/>The index of wall segment that to which the waler items is attached
        ''' </summary>
        ''' <param name="NewNodeCount">The index of the new node that has been added to the wall near the start of the new wall segment</param>
        ''' <param name="SplitWallSegmentIndex">The index of the second half of the split segment</param>
        ''' <remarks></remarks>
        Private Sub SplitWalersBelongingToSegment(ByRef StartSegmentIndex As Integer, ByRef Walers As List(Of WalerAnalysis.Waler),
                                                  ByRef PerimeterIndex As Integer, ByRef X_offset As Double,
                                                  ByRef DIS2 As Double, ByRef NewNodeCount As Integer, ByVal SplitWallSegmentIndex As Integer,
                                                  ByRef perSegs As List(Of NodeTools.Node), ByRef Z_PersNODES As List(Of GeometryHelpers.NodeWithLayers),
                                                  ByRef WallPerimeters As List(Of WallPerimeter),
                                                  ByRef PROJECT As CountryLookup.ProjectModel)

            REM move the wale segment indexes up to account for the insertion of the new segment all wales in models having a wale segemnt index larger than the index of the wall segment that was split
            PushWaleWallSegmentIndexesUp(Walers, StartSegmentIndex, PerimeterIndex)

            REM now get all waler segments attached to the wall segment that was split. These wales needs to be broken in 2 in order
            REM to honour user Input to add a half waler at the cut-off point
            Dim Meshed_segmentsList As New ArrayList
            Meshed_segmentsList = GenerateWalerSegmentArray(Walers, PerimeterIndex, StartSegmentIndex)
            If Meshed_segmentsList.Count Then
                Dim WalerSegmentIndexN1, WalerSegARRAY_INDEX, WALERINDEX As Integer
                For WalerSegARRAY_INDEX = 0 To Meshed_segmentsList.Count - 1
                    WalerSegmentIndexN1 = CInt(Meshed_segmentsList(WalerSegARRAY_INDEX))
                    Dim WalerLength As Double = Walers(WalerSegmentIndexN1).ReturnLength(perSegs, Z_PersNODES, WallPerimeters, Walers, False)
                    Dim AuxilliaryOffSetsArray As Double() = Nothing
                    Dim WalerPlaneStrutLinksIndex_ARRAY As Integer() = Nothing
                    Dim PLANE_STRUT_INDEX_ARRAY As Integer() = Nothing
                    Dim TheseStrutsIndexes As Integer() = Nothing

                    Walers(WalerSegmentIndexN1).PositionStrutArrays(PROJECT.Struts, 0, AuxilliaryOffSetsArray, WalerPlaneStrutLinksIndex_ARRAY, PLANE_STRUT_INDEX_ARRAY, WalerSegmentIndexN1, TheseStrutsIndexes,
                                                         True,
                                                         perSegs, Z_PersNODES, WallPerimeters, Walers, False)
                    Walers(WalerSegmentIndexN1).PositionAnchorArrays(PROJECT.Anchors, 0, AuxilliaryOffSetsArray, WalerPlaneStrutLinksIndex_ARRAY, PLANE_STRUT_INDEX_ARRAY, WalerSegmentIndexN1, TheseStrutsIndexes,
                                                       WalerLength, True,
                                                       perSegs, Z_PersNODES, WallPerimeters, Walers, False)
                    AddWalerSegment(Walers, True, PROJECT)
                    WALERINDEX = Walers.Count - 1
                    Walers(WalerSegmentIndexN1).CopyTo(Walers(WALERINDEX), False, PROJECT)

                    Walers(WALERINDEX).Name = Walers(WALERINDEX).Name & strINGS(60491) & CStr(WALERINDEX)
                    Walers(WalerSegmentIndexN1).EndPT.NodeIndex = NewNodeCount
                    If Walers(WalerSegmentIndexN1).EndPT.IsVAR = False Then Walers(WalerSegmentIndexN1).EndPT.NodeTag = perSegs(NewNodeCount).TAG
                    Walers(WALERINDEX).WS_Index = SplitWallSegmentIndex
                    Walers(WALERINDEX).StartPT.NodeIndex = NewNodeCount
                    If Walers(WALERINDEX).StartPT.IsVAR = False Then Walers(WALERINDEX).StartPT.NodeTag = perSegs(NewNodeCount).TAG
                    If Walers(WalerSegmentIndexN1).EndWalerIndex >= 0 Then
                        For EW = 0 To WALERINDEX - 1
                            If EW <> WalerSegmentIndexN1 Then
                                If Walers(EW).StartWalerIndex = WalerSegmentIndexN1 Then
                                    If Walers(EW).StartNodeId = Walers(WALERINDEX).EndNodeId Then
                                        Walers(EW).StartWalerIndex = WALERINDEX
                                        Walers(EW).StartWalerTag = Walers(WALERINDEX).Tag
                                        Walers(WALERINDEX).EndWalerIndex = EW
                                        Walers(WALERINDEX).EndWalerTag = Walers(EW).Tag
                                    End If
                                End If
                                If Walers(EW).EndWalerIndex = WalerSegmentIndexN1 Then
                                    If Walers(EW).EndNodeId = (Walers(WALERINDEX).EndNodeId) Then
                                        Walers(EW).EndWalerIndex = WALERINDEX
                                        Walers(EW).EndWalerTag = Walers(WALERINDEX).Tag
                                    End If
                                End If
                            End If
                        Next
                    End If
                    Walers(WalerSegmentIndexN1).EndWalerIndex = WALERINDEX
                    Walers(WALERINDEX).StartWalerIndex = WalerSegmentIndexN1


                    If AuxilliaryOffSetsArray IsNot Nothing Then

                        For m = 0 To AuxilliaryOffSetsArray.GetUpperBound(0)
                            Dim PS_INDEX As Integer = TheseStrutsIndexes(m)
                            If AuxilliaryOffSetsArray(m) > X_offset Then
                                REM Because the split created en extension beyond the split point, we have to
                                REM pushing the end of the extension (outer end) to the half waler
                                Select Case WalerPlaneStrutLinksIndex_ARRAY(m)
                                    Case 2 REM perpendicular Anchor
                                        REM do nothing
                                    Case 0
                                        PROJECT.Struts(PS_INDEX).UserActive = True
                                        Select Case (PLANE_STRUT_INDEX_ARRAY(m))
                                            Case 0
                                                PROJECT.Struts(PS_INDEX).WL1_Index = WALERINDEX
                                                PROJECT.Struts(PS_INDEX).WL1_TAG = Walers(WALERINDEX).Tag
                                                PROJECT.Struts(PS_INDEX).StartNodeIndex = SEGS(SplitWallSegmentIndex).EndNodeId
                                                PROJECT.Struts(PS_INDEX).OFFset1 = WalerLength - AuxilliaryOffSetsArray(m)
                                            Case 1
                                                PROJECT.Struts(PS_INDEX).WL2_Index = WALERINDEX
                                                PROJECT.Struts(PS_INDEX).WL2_TAG = Walers(WALERINDEX).Tag
                                                PROJECT.Struts(PS_INDEX).EndNodeIndex = SEGS(SplitWallSegmentIndex).EndNodeId
                                                PROJECT.Struts(PS_INDEX).OFFset2 = WalerLength - AuxilliaryOffSetsArray(m)
                                        End Select

                                    Case 1
                                        PROJECT.Anchors(PS_INDEX).UserActive = True
                                        Select Case PLANE_STRUT_INDEX_ARRAY(m)
                                            Case 0
                                                PROJECT.Anchors(PS_INDEX).WS_Index1 = WALERINDEX
                                                PROJECT.Anchors(PS_INDEX).StartWalerTag = Walers(WALERINDEX).Tag
                                                PROJECT.Anchors(PS_INDEX).StartNodeIndex = SEGS(SplitWallSegmentIndex).EndNodeId
                                                PROJECT.Anchors(PS_INDEX).StartOffset = WalerLength - AuxilliaryOffSetsArray(m)
                                            Case 1
                                                PROJECT.Anchors(PS_INDEX).WS_Index2 = WALERINDEX
                                                PROJECT.Anchors(PS_INDEX).EndWalerTag = Walers(WALERINDEX).Tag
                                                PROJECT.Anchors(PS_INDEX).EndNodeIndex = SEGS(SplitWallSegmentIndex).EndNodeId
                                                PROJECT.Anchors(PS_INDEX).EndOffset = WalerLength - AuxilliaryOffSetsArray(m)
                                        End Select
                                End Select
                            Else
                                Select Case WalerPlaneStrutLinksIndex_ARRAY(m)
                                    Case 2 REM perpendicular Anchor
                                        REM do nothing
                                    Case 0
                                        PROJECT.Struts(PS_INDEX).UserActive = True
                                        Select Case (PLANE_STRUT_INDEX_ARRAY(m))
                                            Case 0
                                                PROJECT.Struts(PS_INDEX).WL1_Index = WalerSegmentIndexN1
                                                If WalerSegmentIndexN1 >= 0 Then PROJECT.Struts(PS_INDEX).WL1_TAG = Walers(WalerSegmentIndexN1).Tag
                                                PROJECT.Struts(PS_INDEX).StartNodeIndex = SEGS(StartSegmentIndex).StartNodeId
                                                PROJECT.Struts(PS_INDEX).OFFset1 = AuxilliaryOffSetsArray(m)
                                            Case 1
                                                PROJECT.Struts(PS_INDEX).WL2_Index = WalerSegmentIndexN1
                                                If WalerSegmentIndexN1 >= 0 Then PROJECT.Struts(PS_INDEX).WL2_TAG = Walers(WalerSegmentIndexN1).Tag
                                                PROJECT.Struts(PS_INDEX).EndNodeIndex = SEGS(StartSegmentIndex).StartNodeId
                                                PROJECT.Struts(PS_INDEX).OFFset2 = AuxilliaryOffSetsArray(m)
                                        End Select


                                    Case 1
                                        PROJECT.Anchors(PS_INDEX).UserActive = True
                                        Select Case PLANE_STRUT_INDEX_ARRAY(m)
                                            Case 0
                                                PROJECT.Anchors(PS_INDEX).WS_Index1 = WalerSegmentIndexN1
                                                If WalerSegmentIndexN1 >= 0 Then PROJECT.Anchors(PS_INDEX).StartWalerTag = Walers(WalerSegmentIndexN1).Tag
                                                PROJECT.Anchors(PS_INDEX).StartNodeIndex = SEGS(StartSegmentIndex).StartNodeId
                                                PROJECT.Anchors(PS_INDEX).StartOffset = AuxilliaryOffSetsArray(m)
                                            Case 1
                                                PROJECT.Anchors(PS_INDEX).WS_Index2 = WalerSegmentIndexN1
                                                If WalerSegmentIndexN1 >= 0 Then PROJECT.Anchors(PS_INDEX).EndWalerTag = Walers(WalerSegmentIndexN1).Tag
                                                PROJECT.Anchors(PS_INDEX).EndNodeIndex = SEGS(StartSegmentIndex).StartNodeId
                                                PROJECT.Anchors(PS_INDEX).EndOffset = AuxilliaryOffSetsArray(m)
                                        End Select

                                End Select


                            End If


                        Next
                    End If

                Next

            End If

        End Sub

        Private Sub ReassignWalersConnectedByTagDueToSplit(ByRef Names As List(Of String), ByRef SegmentChainage As Double, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Segment As WallSegment)
            REM this subroutine assigns the half waler connection to the bracing line based on the chainage of the split bracing line
            If Walers.Count Then
                For i = 0 To Walers.Count - 1

                    If Walers(i).ConnectToBracingLine = True Then
                        For j = 0 To Names.Count - 1
                            If Names(j).ToUpper = Walers(i).ConnectedBracingLineTag.ToUpper Then
                                If Walers(i).X_START.X >= SegmentChainage Then
                                    Walers(i).ConnectedBracingLineTag = Segment.BracingLines(j).Tag
                                    Walers(i).X_START.X -= SegmentChainage
                                    Walers(i).X_END.X -= SegmentChainage
                                End If
                            End If
                        Next
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns an Arraylist of all waler in Walers that belongs to the Segment number and Perimeter number
        ''' </summary>
        ''' <param name="Walers"></param>
        ''' <param name="SegIndex"></param>
        ''' <param name="PerimeterIndex"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GenerateWalerSegmentArray(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef PerimeterIndex As Integer, ByRef SegIndex As Integer) As ArrayList
            Dim Value As New ArrayList
            If Walers IsNot Nothing Then
                For i = 0 To Walers.Count - 1
                    If Walers(i).WP_Index = PerimeterIndex And Walers(i).ConnectToBracingLine = False AndAlso Walers(i).WS_Index = SegIndex Then
                        Value.Add(i)
                    End If
                Next
            End If
            Return Value
        End Function
        ''' <summary>
        ''' Adds 1 to the indexes of the waler segment that are higher than <paramref name="SegmentIndex"/>
        ''' <paramref name="Walers"></paramref> The List of Walers to amend
        '''<paramref name="SegmentIndex"></paramref> The WallSegment Index 
        '''<paramref name="PerimeterIndex"></paramref> The Wall Perimeter Index
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub PushWaleWallSegmentIndexesUp(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef SegmentIndex As Integer, ByRef PerimeterIndex As Integer)
            If Walers IsNot Nothing Then
                For i = 0 To Walers.Count - 1
                    If Walers(i).WP_Index = PerimeterIndex And Walers(i).ConnectToBracingLine = False Then
                        If Walers(i).WS_Index > SegmentIndex Then Walers(i).WS_Index += 1
                    End If
                Next
            End If
        End Sub

        Public Sub PushWaleAnchor3DSegmentIndexesUp(ByRef ps_index() As AnchorModule2.Anchor, ByRef SegmentIndex As Integer)
            If ps_index IsNot Nothing Then
                For i = 0 To ps_index.GetUpperBound(0)
                    If ps_index(i).UseWale1 Then
                        If ps_index(i).WS_Index1 > SegmentIndex Then ps_index(i).WS_Index1 += 1
                    End If
                    If ps_index(i).UseWale1 Then
                        If ps_index(i).WS_Index2 > SegmentIndex Then ps_index(i).WS_Index2 += 1
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Adds a new waler segment that has no information to <paramref name="Walers"/>
        ''' </summary>
        ''' <param name="CopyPrevious"></param>
        ''' <remarks></remarks>
        Public Sub AddWalerSegment(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef CopyPrevious As Boolean, ByRef PROJECT As CountryLookup.ProjectModel)
            Dim Trailer As Integer = -1
            REM NEW IS REINIT THE BRACE TO HOLD NOTHING
            Walers.Add(New WalerAnalysis.Waler(True, PROJECT))
            Trailer = Walers.Count - 1
            Walers(Trailer).Section = New PathDetection.PathShape(0, 0, 0, 0)
            Walers(Trailer).SP_Index = -1
            If Walers(Trailer).Name = "" Then Walers(Trailer).Name = strINGS(62908) & CStr(Trailer)

            REM copy previous is for post stage calculations and
            REM for block propping
            REM in those cases carry over what is common between waling stage
            If (Trailer > 0) And (CopyPrevious = True) Then
                Walers(Trailer - 1).CopyTo(Walers(Trailer), False, PROJECT)
            End If
        End Sub

        ''' <summary>
        ''' Adds a new waler segment to wall segment and initializes some parameters of the waler.
        ''' The waler is set active from <paramref name="FromStage"/> to <paramref name="ToStage"/>.
        ''' </summary>
        ''' <param name="Walers"></param>
        ''' <param name="CopyPrevious"></param>
        ''' <param name="SegmentIndex"></param>
        ''' <param name="PerimeterIndex"></param>
        ''' <param name="Z"></param>
        ''' <param name="FromStage"></param>
        ''' <param name="ToStage"></param>
        ''' <remarks></remarks>
        Public Sub AddWalerSegmentToWallSegmentIndex(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef CopyPrevious As Boolean,
                                                     ByRef PROJECT As CountryLookup.ProjectModel,
                                                     ByRef SegmentIndex As Integer,
                                                     ByRef PerimeterIndex As Integer, ByRef Z As Double,
                                                     ByRef FromStage As Integer, ByRef ToStage As Integer,
                                                     ByRef WalerSectionType As Integer,
                                                     ByRef WL_Index As Integer)


            AddWalerSegment(Walers, CopyPrevious, PROJECT)
            Dim NewWaler As WalerAnalysis.Waler = CountryLookup.Project3D.Walers(CountryLookup.Project3D.Walers.Count - 1)

            REM SegmentIndex is the wall segment index the waler is attached to
            REM The code below assign some properties from the wall segment linked to the selected wall segment number and the perimeter index that is currently set as the default wall perimeter number
            Dim wall3dseg = SEGS(SegmentIndex)
            With NewWaler
                .Name = "S_" & CStr(PerimeterIndex) & "-" & CStr(SegmentIndex) & "-" & "Wl" & "-" & CStr(Math.Round(Z, 3))
                .StartPT.NodeIndex = wall3dseg.StartNodeId
                .EndPT.NodeIndex = wall3dseg.EndNodeId
                .WS_Index = SegmentIndex
                .WP_Index = PerimeterIndex
                .WL_Index = WL_Index
                .SP_Index = 0
                .WalerSectionType = WalerSectionType
                .Elevation = Z
                .StartWalerIndex = -1
                .EndWalerIndex = -1
                .EndWalerTag = ""
                .StartWalerTag = ""
                .IsActive = New Boolean(ToStage) {}
                For i = FromStage To ToStage
                    .IsActive(i) = True
                Next
            End With

        End Sub
        ''' <summary>
        ''' Returns the activity of the wall perimeter at <paramref name="Stage"/>.
        ''' Stage numbers are from (0 to the upper Bound of the array)
        ''' 0 refer to stage "1"
        ''' </summary>
        ''' <param name="Stage"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsActiveGeneral(ByRef Stage As Integer) As Boolean
            Dim value As Boolean = True
            If UserActive = True Then
                If IsActive IsNot Nothing Then
                    value = IsActive(Math.Min(Stage, IsActive.GetUpperBound(0)))
                End If
            End If
            Return value
        End Function
        ''' <summary>
        ''' Deletes all model element connected to the node. If a waler3d is attached to the wall segment that is detached from this node, then it is removed
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub DeleteWallSegmentsAndItemsAttachedToNode(ByRef NodeIndex As Integer, ByRef WhichNEND As Boolean,
                                                        ByRef WALL_PersNODES As List(Of NodeTools.Node), ByRef Z_PersNODES As List(Of GeometryHelpers.NodeWithLayers),
                                                        ByRef PerimeterIndex As Integer,
                                                        ByRef PROJECT As CountryLookup.ProjectModel)

            Dim ATTACED_WALL_SEGMENTS_ARRAY As New ArrayList
            Dim REMREDundantLine As New ArrayList

            ATTACED_WALL_SEGMENTS_ARRAY = ReturnWallSegmentsConnectedToNodeIndx(NodeIndex, WhichNEND)
            ATTACED_WALL_SEGMENTS_ARRAY.Sort()
            For i = ATTACED_WALL_SEGMENTS_ARRAY.Count - 1 To 0 Step -1
                Dim SegIndex As Integer = CInt(ATTACED_WALL_SEGMENTS_ARRAY(i))
                RemoveSegment3D(SegIndex, PerimeterIndex, PROJECT)
            Next
        End Sub


        ''' <summary>
        ''' Removes all model items connected to the wall segment through the segment index including offstrut from / to the segment. Keep elements connected to the wall segment tagged. 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RemoveItemsRelatedToSegmentIndex(ByRef SegmentIndex As Integer, ByRef PerimeterIndex As Integer, ByRef PROJECT As CountryLookup.ProjectModel)
            If PROJECT.Walers Is Nothing Then Exit Sub

            Dim MeshedWalerList As New ArrayList
            Do
                MeshedWalerList = ReturnWalersConnectedToSegment(PROJECT.Walers, SegmentIndex, PerimeterIndex, PROJECT)
                MeshedWalerList.Sort()

                If MeshedWalerList.Count <= 0 Then Exit Do
                Dim WalerIndex As Integer
                For i = 0 To MeshedWalerList.Count - 1
                    WalerIndex = CInt(MeshedWalerList(i) - i)
                    REM First delete all SelectedPipeSegmentsArray attached to the segment
                    REM then push the waler index of perpendicular anchors by 1 because a waler index has been delted
                    REM then delete the waler
                    WalerAnalysis.Waler.DeleteItemsConnectedToWaleIndex(WalerIndex, PROJECT.Anchors, PROJECT.Struts, False, PROJECT)
                    WalerAnalysis.Waler.Delete_WaleSegment3D(PROJECT.Walers, WalerIndex, False, PROJECT, True)
                Next
                MeshedWalerList.Clear()
            Loop

        End Sub


        ''' <summary>
        ''' Returns an arraylist of walers connected to the wall segments represented by the index number: Selectedwall segment
        ''' </summary>
        ''' <param name="Walers"></param>
        ''' <param name="SegmentIndex"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReturnWalersConnectedToSegment(ByRef Walers As List(Of WalerAnalysis.Waler), ByRef SegmentIndex As Integer, ByRef PerimeterIndex As Integer, ByRef PROJECT As CountryLookup.ProjectModel) As ArrayList
            Dim ConnectedWalers As New ArrayList
            If Walers IsNot Nothing Then
                Dim PERINDEX As Integer
                For i = 0 To Walers.Count - 1
                    If Walers(i).GetWallPerimeterIndex(PERINDEX, PROJECT.WallPerimeters) = PerimeterIndex And PERINDEX = SegmentIndex Then
                        ConnectedWalers.Add(i)
                    End If
                Next
            End If
            Return ConnectedWalers
        End Function

        ''' <summary>
        ''' Returns an array list of wall segment index that is connected to the node with the index SelectedNodeindx
        ''' </summary>
        ''' <param name="SelectedNodeindx">the node index</param>
        ''' <param name="WhichNEND">true if SelectedNodeindx refers to  the N2 point of the segment</param>
        ''' <returns>Returns an arraylist of all wall segment indeX connected to  SelectedNodeindx</returns>
        ''' <remarks></remarks>
        Public Function ReturnWallSegmentsConnectedToNodeIndx(ByRef SelectedNodeindx As Integer, ByRef WhichNEND As Boolean) As ArrayList
            Dim A As New ArrayList
            If SEGS Is Nothing Then Return A
            For i = 0 To SEGS.Count - 1
                If SEGS(i).IsConnectedToNodeIndex(SelectedNodeindx, WhichNEND) Then
                    A.Add(i)
                End If
            Next
            Return A
        End Function
        Public Function ReturnWallSegmentsConnectedToNodeIndxList(ByRef SelectedNodeindx As Integer, ByRef WhichNEND As Boolean, Optional SegmentIndexToExlude As Integer = -1) As List(Of Integer)
            Dim A As New List(Of Integer)
            If SEGS Is Nothing Then Return A
            If SegmentIndexToExlude >= 0 Then
                For i = 0 To SEGS.Count - 1
                    If i <> SegmentIndexToExlude Then

                        If SEGS(i).IsConnectedToNodeIndex(SelectedNodeindx, WhichNEND) Then
                            A.Add(i)
                        End If
                    End If
                Next
            Else
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).IsConnectedToNodeIndex(SelectedNodeindx, WhichNEND) Then
                        A.Add(i)
                    End If
                Next
            End If
            Return A
        End Function

        Public Function ReturnWallSegmentsConnectedToStart(ByRef S As WallSegment, Optional ByVal VARTAG As String = "") As List(Of WallSegment)
            Dim A As New List(Of WallSegment)
            If SEGS Is Nothing Then Return A
            Dim INDEX As Integer = S.StartNodeId
            Dim ISVAR As Boolean = S.IsVar1
            If VARTAG = "" Then
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).IsConnectedToNodeIndex(INDEX, ISVAR) Then
                        A.Add(SEGS(i))
                    End If
                Next
            Else
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).Tag <> VARTAG Then
                        If SEGS(i).IsConnectedToNodeIndex(INDEX, ISVAR) Then
                            A.Add(SEGS(i))
                        End If
                    End If
                Next
            End If
            Return A
        End Function

        Public Function ReturnWallSegmentsConnectedToEnd(ByRef S As WallSegment, Optional ByVal VARTAG As String = "") As List(Of WallSegment)
            Dim A As New List(Of WallSegment)
            If SEGS Is Nothing Then Return A
            Dim INDEX As Integer = S.EndNodeId
            Dim ISVAR As Boolean = S.IsVar2
            If VARTAG = "" Then
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).IsConnectedToNodeIndex(INDEX, ISVAR) Then
                        A.Add(SEGS(i))
                    End If
                Next
            Else
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).Tag <> VARTAG Then
                        If SEGS(i).IsConnectedToNodeIndex(INDEX, ISVAR) Then
                            A.Add(SEGS(i))
                        End If
                    End If
                Next
            End If
            Return A
        End Function

    End Class
End Module
