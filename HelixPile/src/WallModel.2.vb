Option Strict Off
Option Explicit On
Imports System.Xml
Imports GeometryLibNet
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double


Partial Module WallModel
    Partial Class WallPerimeter
        ' WallSegment.ToeType (0 toe in, 1 toe out); a segment built from a perimeter takes 1, as the
        ' project's perimeter-to-segments routine (CountryLookup) sets it
        Private Enum cToeType
            normal = 1
        End Enum

        ''' <summary>
        ''' Index into the design section array for this perimeter; segments without UseCustomDS
        ''' take their design section from it when stages, activations and wall sections are
        ''' resolved.
        ''' </summary>
        Public DS_Index As Integer
        ''' <summary>
        ''' Wall position inside the design section at DS_Index; ResetExcavationStagesFromDS treats
        ''' 0 and 1 as the two walls when the section uses a right wall.
        ''' </summary>
        Public W_Index As Integer


        'This is called when a node is deleted so the corresponding wall
        'segments are deleted
        Public Sub ResetWalersForDeletedSegmentIndex(ByRef WL As List(Of WalerAnalysis.Waler), ByRef PER_Index As Integer, ByRef WS_INDEX As Integer)

            ' A Nothing list means there are no walers to renumber.
            If WL Is Nothing Then Exit Sub

            ' Walers on other perimeters keep their indexes, because their segment lists were not
            ' changed by the deletion.
            For j = 0 To WL.Count - 1
                'check if the wall segment is in one wall perimeter
                If WL(j).IsConnectedToWallPerimeter(PER_Index) Then
                    'segment is part of this wall perimeter
                    If WL(j).WS_Index > WS_INDEX Then
                        ' Walers past the removed segment move down one place to follow the
                        ' shifted list; for example, after deleting segment 2, a waler at 4 moves
                        ' to 3 and one at 2 is left as is.
                        WL(j).WS_Index -= 1
                    End If
                End If
            Next


        End Sub

        ''' <summary>
        ''' Removes everything tied to a deleted node, then renumbers the remaining node references
        ''' across perimeters, anchors, struts and walers so they keep pointing at the same nodes
        ''' after the node list shrinks.
        ''' </summary>
        Public Sub DeleteWallPerimeterItemsConnectedToNode(ByRef NodeIndex As Integer, ByRef UseEXC As Boolean, ByRef WP As List(Of WallModel.WallPerimeter), ByRef P3 As CountryLookup.ProjectModel)

            ' P3 is still used below when WP is Nothing, so anchors, struts and walers are
            ' readjusted either way.
            If WP IsNot Nothing Then
                ' The perimeter's own position J is passed on so waler segments attached to its
                ' removed wall segments can be found.
                For J = 0 To WP.Count - 1
                    'check if the wall segment is in one wall perimeter

                    If WP(J).IsConnectedToNode(NodeIndex, UseEXC) Then
                        'segment is part of this wall perimeter
                        'Delete all wall segments attached to this node in this WALL PERIMETER
                        WP(J).DeleteWallSegmentsAndItemsAttachedToNode(NodeIndex, UseEXC, P3.Nodes, P3.Connectors, J, P3)
                    End If

                Next
                ' Renumbering runs as a second pass over every perimeter, after all deletions, so
                ' the deletion tests above still compare against the old node numbering.
                For j = 0 To WP.Count - 1
                    WP(j).ResetSegmentNodeIndexes(NodeIndex, UseEXC)
                Next
            End If

            ' An anchor instance is built only to reach the readjust routine, which works on the
            ' project's lists it is given.
            Dim st As New AnchorModule2.Anchor(False, P3)
            st.ReadjustForDeletedNode(NodeIndex, UseEXC, P3.Walers, P3.Anchors)
            StrutHelpers.Strut.ReadjustForDeletedNode(NodeIndex, UseEXC, P3.Walers, P3.Struts)
            ' As with the anchor, a blank waler instance serves only to call the node reset over
            ' P3.Walers.
            Dim W As New WalerAnalysis.Waler(False, Nothing)
            W.ResetWalerNodesForDeletedNodes(NodeIndex, UseEXC, P3.Walers)

        End Sub

        ''' <summary>
        ''' True as soon as any segment reports the node; with no segments, or no match, the
        ''' function ends with its default value False.
        ''' </summary>
        Public Function IsConnectedToNode(ByVal WallIndex As Integer, ByRef UseEXC As Boolean) As Boolean
            'This function checks of this segement is defined by these nodes.
            If SEGS IsNot Nothing Then
                For J = 0 To SEGS.Count - 1
                    If SEGS(J).IsConnectedToNodeIndex(WallIndex, UseEXC) Then
                        Return True
                    End If
                Next
            End If

        End Function

        ''' <summary>
        ''' Each segment shifts its own start and end node indexes; the deleted index and UseEXC are
        ''' passed through unchanged.
        ''' </summary>
        Public Sub ResetSegmentNodeIndexes(ByRef NodeIndex As Integer, ByRef UseEXC As Boolean)

            If SEGS IsNot Nothing Then
                For j = 0 To SEGS.Count - 1
                    Me.SEGS(j).ResetNodesForDeletedNode(NodeIndex, UseEXC)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Matching is by node tag text rather than index, so a segment is removed when either end
        ''' carries NTag.
        ''' </summary>
        Public Sub DeleteWallSegmentsAttachedToNodeTag(ByRef NTag As String, ByRef PER_Index As Integer, ByRef P3 As CountryLookup.ProjectModel)

            ' The loop runs backwards so RemoveAt only shifts entries that have already been
            ' checked.
            For i = Me.SEGS.Count - 1 To 0 Step -1
                If Me.SEGS(i).StartPT.NodeTag = NTag Then
                    Me.SEGS.RemoveAt(i)
                    ' Wale segments tied to this perimeter and the removed position are cleared
                    ' through the project model straight after each removal.
                    P3.DeleteWaleSegmentsAttachedToWallSegment(PER_Index, i)
                ElseIf Me.SEGS(i).EndPT.NodeTag = NTag Then
                    Me.SEGS.RemoveAt(i)
                    P3.DeleteWaleSegmentsAttachedToWallSegment(PER_Index, i)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Gathers, across every wall perimeter in the project, the segments whose two end nodes
        ''' match the two given plan points, in either order.
        ''' </summary>
        Public Shared Function ListOfWallSegmentsWithMatchingNodesPlan(ByRef PL1 As SlabReinforcement.SlabPoint, ByRef PL2 As SlabReinforcement.SlabPoint, ByRef P3 As CountryLookup.ProjectModel) As List(Of WallModel.WallSegment)
            'this funciton returns a list of all wall perimter segments with matching pts to the input planes
            Dim ls As New List(Of WallModel.WallSegment)

            For Each WP In P3.WallPerimeters
                ls.AddRange(WP.ReturnListOfWallSegmentsWithMatchingNodesPlan(PL1, PL2, P3))
            Next

            Return ls

        End Function

        ''' <summary>
        ''' Resolves each segment's end points to 3D points through the project's nodes and
        ''' connectors, then compares them to the plan points.
        ''' </summary>
        Public Function ReturnListOfWallSegmentsWithMatchingNodesPlan(ByRef PL1 As SlabReinforcement.SlabPoint, ByRef PL2 As SlabReinforcement.SlabPoint, ByRef P3 As CountryLookup.ProjectModel) As List(Of WallModel.WallSegment)
            'this funciton returns a list of all wall perimter segments with matching pts to the input planes
            Dim ls As New List(Of WallModel.WallSegment)

            For Each WS In Me.SEGS
                Dim pt1 As SlabReinforcement.SlabPoint = WS.GetStartVertexNode3D(P3.Nodes, P3.Connectors)
                Dim pt2 As SlabReinforcement.SlabPoint = WS.GetEndVertexNode3D(P3.Nodes, P3.Connectors)
                ' The plain And evaluates both comparisons; the 2 is passed straight to
                ' NodeMatchesToPlan as its second argument.
                If pt1.NodeMatchesToPlan(PL1, 2) And pt2.NodeMatchesToPlan(PL2, 2) Then
                    ls.Add(WS)
                ElseIf pt2.NodeMatchesToPlan(PL1, 2) And pt1.NodeMatchesToPlan(PL2, 2) Then
                    ls.Add(WS)
                End If

            Next

            Return ls

        End Function

        ''' <summary>
        ''' Refreshes stage activations in order: each perimeter and its walers first, then anchors
        ''' and struts that hang on a waler copy activations from it, so they pick up the values
        ''' just set.
        ''' </summary>
        Public Shared Sub RefreshStagesForConnectedItems(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef WL As List(Of WalerAnalysis.Waler), ByRef Z1 As List(Of AnchorModule2.Anchor), ByRef W_Nail1 As List(Of StrutHelpers.Strut),
                                        ByRef EXC1 As List(Of SurfaceModel.Surface3D), ByRef RakerCalc1 As List(Of Perimeters2.Perimeter), ByRef WP As List(Of WallModel.WallPerimeter))

            If WP IsNot Nothing Then
                For i = 0 To WP.Count - 1
                    ' The loop position i is passed as the perimeter index, which walers compare
                    ' with their WP_Index.
                    WP(i).RefreshStagesForConnectedItems(DS, WL, Z1, W_Nail1, EXC1, RakerCalc1, i)
                Next
            End If

            If Z1 IsNot Nothing Then
                For i = 0 To Z1.Count - 1
                    ' WL is indexed directly by the anchor's WS_Index1 here, so the waler list
                    ' must exist and hold that index whenever UseWale1 is set.
                    If Z1(i).UseWale1() Then
                        'I need to adjust the nails on the walers
                        Z1(i).ResetActivationsFromWaler(WL(Z1(i).WS_Index1))
                    End If
                Next
            End If
            ' Struts follow the same pattern as anchors, using WL1_Index to pick their waler.
            If W_Nail1 IsNot Nothing Then
                For i = 0 To W_Nail1.Count - 1
                    'Check if the nail tie point is the waler index
                    If W_Nail1(i).UseWaleN1 Then
                        'Adjust the activations for the waler
                        W_Nail1(i).ResetActivationsFromWaler(WL(W_Nail1(i).WL1_Index))
                    End If
                Next
            End If


        End Sub

        ''' <summary>
        ''' Builds the set of design sections that touch this perimeter, sizes IsActive to the
        ''' largest stage count among them, optionally rewrites the linked excavation surface, and
        ''' then pushes the activations onto this perimeter's walers.
        ''' </summary>
        Public Sub RefreshStagesForConnectedItems(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef WL As List(Of WalerAnalysis.Waler), ByRef Z1 As List(Of AnchorModule2.Anchor), ByRef W_Nail1 As List(Of StrutHelpers.Strut),
                                        ByRef EXC1 As List(Of SurfaceModel.Surface3D), ByRef RakerCalc1 As List(Of Perimeters2.Perimeter), ByRef WP_Index As Integer)


            'this function resets activations running down the waler
            'Check if this is connected to a waler
            'then check the activations of the walers
            'releveant waler positions with design sections
            Dim DS_L1 As New ArrayList
            Dim NumberOfActivations As Integer
            ' ExcStage is never assigned here, so it stays 0 and ResetActivations marks every
            ' stage from 0 upward as active.
            Dim ExcStage As Integer

            ' The list starts with the perimeter's own section and custom segment sections, then
            ' the waler segments add theirs.
            SetDesignSectionArray(DS_L1)
            SetWaleSegmentDesignSectionArray(DS_L1, WL, WP_Index)

            ' The same section can be added several times, once per segment or waler that uses it,
            ' so duplicates are removed before the stage count is taken.
            GeometryHelpers.ArrayList_RemoveDuplicates(DS_L1)

            ' For example, if the list holds sections 0 and 2 with 5 and 7 stages,
            ' NumberOfActivations becomes 7.
            NumberOfActivations = ReturnMaxStagesFromDS(DS, DS_L1)

            Me.UserActive = True
            ResetActivations(NumberOfActivations, ExcStage)

            If Me.UsePerimeterOnly Then
                'I need to find each stage and every exc related to this perimeter
                Dim EXC_Index = Me.ReturnRelatedExcavationSurfaceIndex(EXC1)
                ' -1 means no excavation surface of type 1 points at this perimeter, so no stage
                ' levels are rewritten.
                If EXC_Index >= 0 Then
                    'there is an associated excavation
                    Me.ResetExcavationStagesFromDS(DS(Me.DS_Index), EXC1(EXC_Index))
                End If
            End If


            'Now I neet to reset the perimeter corners all stages of same type
            If WL IsNot Nothing Then
                For i = 0 To WL.Count - 1
                    ' Only walers whose WP_Index equals this perimeter's position receive
                    ' activations, and they get the same stage count used for IsActive.
                    If WL(i).WP_Index = WP_Index Then WL(i).SetActivationsFromDesignSections(DS, Me, NumberOfActivations)
                Next
            End If


        End Sub

        ''' <summary>
        ''' Appends design section indexes to DS_L1 without checking for repeats; the caller removes
        ''' duplicates afterwards.
        ''' </summary>
        Private Sub SetDesignSectionArray(ByRef DS_L1 As ArrayList)

            'this function checks the design seciton associated with this wall perimeter
            'and the desing seciton associated with each wall perimeter
            DS_L1.Add(Me.DS_Index)
            If SEGS IsNot Nothing Then
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).UseCustomDS Then
                        DS_L1.Add(SEGS(i).DSindex)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Takes the earliest active stage over the perimeter's wall and every segment wall with a
        ''' custom design section, using Math.Min across them.
        ''' </summary>
        Private Function ReturnStartActivationStage(ByRef DS() As SummaryTableBuilder.DesignSection) As Integer

            Dim _Value As Integer
            _Value = ReturnMinActivationStageForWall(DS(Me.DS_Index).Walls(Me.W_Index))
            If SEGS IsNot Nothing Then
                'checking if this is the first activation for all DS
                For i = 0 To SEGS.Count - 1
                    If SEGS(i).UseCustomDS Then
                        _Value = Math.Min(_Value, ReturnMinActivationStageForWall(DS(SEGS(i).DSindex).Walls(SEGS(i).WallIndex)))
                    End If
                Next
            End If

            Return _Value

        End Function

        ''' <summary>
        ''' Returns the first stage index whose fa flag is set; a wall with no Stages gives 0, and a
        ''' wall whose stages all have fa False gives 720 unchanged.
        ''' </summary>
        Private Function ReturnMinActivationStageForWall(ByRef Wall As StageHelpers.WallModel) As Integer
            Dim _Value As Integer = 720

            If Wall.Stages IsNot Nothing Then
                For i = 0 To Wall.Stages.Count - 1
                    If Wall.Stages(i).fa Then _Value = Math.Min(_Value, i)
                Next
            Else
                Return 0
            End If

            Return _Value

        End Function

        ''' <summary>
        ''' Each waler decides for itself whether it belongs to WP_Index and adds its segment design
        ''' sections to DS_L1.
        ''' </summary>
        Private Sub SetWaleSegmentDesignSectionArray(ByRef DS_L1 As ArrayList, ByRef WL As List(Of WalerAnalysis.Waler), ByRef WP_Index As Integer)
            If WL IsNot Nothing Then
                For i = 0 To WL.Count - 1
                    WL(i).SetWaleSegmentDesignSectionArray(DS_L1, WP_Index)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The function name serves as the running maximum, starting from 0, so an empty list
        ''' returns 0.
        ''' </summary>
        Private Function ReturnMaxStagesFromDS(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef DS_L1 As ArrayList) As Integer

            If DS_L1.Count > 0 Then
                For i = 0 To DS_L1.Count - 1
                    Dim DS_INDEX = CInt(DS_L1(i))
                    ' Every value in DS_L1 must be a valid index into DS, since it is used without
                    ' a bounds check.
                    Dim NumberOfActivations = DS(DS_INDEX).GetNumberOfStages()
                    ReturnMaxStagesFromDS = Math.Max(ReturnMaxStagesFromDS, NumberOfActivations)
                Next
            End If

        End Function

        ''' <summary>
        ''' ReDim without Preserve clears the array, giving NumberOfActivations + 1 False entries,
        ''' and only the range ExcStage to NumberOfActivations is then set True.
        ''' </summary>
        Public Sub ResetActivations(ByRef NumberOfActivations As Integer, ByRef ExcStage As Integer)
            ReDim Me.IsActive(NumberOfActivations)

            ' If ExcStage exceeds the stage count, every entry stays False.
            If ExcStage <= NumberOfActivations Then
                For e = ExcStage To NumberOfActivations
                    Me.IsActive(e) = True
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the first surface with Type 1 whose PerimeterIndex equals this perimeter's
        ''' PER_Index, or -1 when the list is Nothing or nothing matches.
        ''' </summary>
        Private Function ReturnRelatedExcavationSurfaceIndex(ByRef EXC1 As List(Of SurfaceModel.Surface3D)) As Integer
            If EXC1 IsNot Nothing Then
                For i = 0 To EXC1.Count - 1
                    'so that the excavation stages are adjusted properly with wall design sections
                    If EXC1(i).Type = 1 AndAlso EXC1(i).PerimeterIndex = Me.PER_Index Then
                        Return i
                    End If
                Next
            End If

            Return -1

        End Function

        ''' <summary>
        ''' Sets one user level per stage on the excavation surface from the design section's wall
        ''' stages; both arrays are resized to NumberOfStages + 1 entries.
        ''' </summary>
        Private Sub ResetExcavationStagesFromDS(ByRef DS As SummaryTableBuilder.DesignSection, ByRef EX_srf As SurfaceModel.Surface3D)

            Dim NumberOfStages As Integer = DS.GetNumberOfStages
            ReDim EX_srf.Zuser(NumberOfStages)
            ' IsActive is only resized here, so every entry on the surface is left False.
            ReDim EX_srf.IsActive(NumberOfStages)

            For E = 0 To NumberOfStages
                ' With a right wall, W_Index picks wall 0 or wall 1; any other W_Index leaves
                ' Zuser at 0 for every stage.
                If DS.UseRightWall Then
                    If Me.W_Index = 0 Then
                        ' The level is the lower of the right surface's first Y and the left
                        ' surface's last Y; for example, Y values of -3.0 and -4.5 give -4.5.
                        EX_srf.Zuser(E) = Math.Min(DS.Walls(0).Stages(E).RightSurface(0).Y, DS.Walls(0).Stages(E).LeftSurface(DS.Walls(0).Stages(E).LeftSurface.GetUpperBound(0)).Y)
                    ElseIf Me.W_Index = 1 Then
                        EX_srf.Zuser(E) = Math.Min(DS.Walls(1).Stages(E).RightSurface(0).Y, DS.Walls(1).Stages(E).LeftSurface(DS.Walls(1).Stages(E).LeftSurface.GetUpperBound(0)).Y)
                    End If

                Else
                    ' Without a right wall only wall 0 is read, whatever W_Index holds.
                    EX_srf.Zuser(E) = Math.Min(DS.Walls(0).Stages(E).RightSurface(0).Y, DS.Walls(0).Stages(E).LeftSurface(DS.Walls(0).Stages(E).LeftSurface.GetUpperBound(0)).Y)
                End If
            Next


        End Sub


        ''' <summary>
        ''' Resets every segment from its wall section; the last segment is handled after the loop
        ''' so an empty list, where n is -1, skips both steps.
        ''' </summary>
        Public Sub ResetWallPerimeterIndividualItems3D(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef BCS As List(Of NodeTools.Node), ByRef RK As List(Of GeometryHelpers.NodeWithLayers), ByRef WN As ProjectInfoHelper.ProjectInfo2, ByRef P3 As CountryLookup.ProjectModel)

            Dim n As Integer = Me.SEGS.Count - 1

            ' With 3 segments n is 2, so the loop covers segments 0 and 1 and segment 2 is done
            ' below.
            For i = 0 To n - 1
                Me.ResetSegmentItems(Me.SEGS(i), DS, BCS, RK, WN, P3)
            Next
            If n >= 0 Then
                'This is assigning the active area to the last segment
                Me.ResetSegmentItems(Me.SEGS(n), DS, BCS, RK, WN, P3)
            End If


        End Sub

        ''' <summary>
        ''' Resolves which wall section in P3.Walls this segment follows, then lets the segment copy
        ''' its items from that wall.
        ''' </summary>
        Public Sub ResetSegmentItems(ByRef WS As WallModel.WallSegment, ByRef DS() As SummaryTableBuilder.DesignSection, ByRef BCS As List(Of NodeTools.Node), ByRef RK As List(Of GeometryHelpers.NodeWithLayers), ByRef WN As ProjectInfoHelper.ProjectInfo2, ByRef P3 As CountryLookup.ProjectModel, Optional UpdateLiveDataAlso As Boolean = True, Optional RunHighRiseStress As Boolean = False)

            Dim WS_INDEX As Integer

            ' An unlinked segment uses its own stored WallSectionIndex and ignores both the
            ' perimeter's and its own design section settings.
            If WS.DoNotLinkToDesignSection Then
                WS_INDEX = WS.WallSectionIndex
            Else

                Dim DS_Index As Integer = Me.DS_Index
                Dim W_Index As Integer = Me.W_Index
                ' A segment with a custom design section overrides the perimeter's section and
                ' wall position for this lookup only.
                If WS.UseCustomDS Then
                    DS_Index = WS.DSindex
                    W_Index = WS.WallIndex
                End If

                ' MyWallIndex maps the wall position inside the design section to an index into
                ' P3.Walls.
                WS_INDEX = DS(DS_Index).MyWallIndex(W_Index)
            End If

            WS.ResetItemsFromDSwall(P3.Walls(WS_INDEX), BCS, RK, WN, UpdateLiveDataAlso, RunHighRiseStress, WS_INDEX)

        End Sub

        ''' <summary>
        ''' Gives the same wall section index as ResetSegmentItems when the segment is unlinked or
        ''' uses a custom design section; in the other case it returns the segment's stored
        ''' WallSectionIndex.
        ''' </summary>
        Public Function ReturnWallSegmentWallSectionIndex(ByRef WallSEG As WallModel.WallSegment, ByRef DS() As SummaryTableBuilder.DesignSection) As Integer


            Dim WS_INDEX As Integer = WallSEG.WallSectionIndex

            If WallSEG.DoNotLinkToDesignSection Then Return WS_INDEX

            DS(Me.DS_Index).MyWallIndex(Me.W_Index)
            If WallSEG.UseCustomDS Then
                WS_INDEX = DS(WallSEG.DSindex).MyWallIndex(WallSEG.WallIndex)
            End If

            Return WS_INDEX

        End Function

        Public Function WallSegIsConnectedToNode(ByRef WallSeg As WallModel.WallSegment, ByRef NodeIndex As Integer) As Boolean

            ' Or evaluates both node lookups; either end equal to NodeIndex counts as connected.
            If WallSeg.StartNodeId() = NodeIndex Or WallSeg.EndNodeId() = NodeIndex Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns positions within SEGS, not node or wall indexes, and an empty list when no
        ''' segment touches the node.
        ''' </summary>
        Public Function GenerateListOfConnectedWallSegments(ByRef NodeIndex As Integer) As List(Of Integer)
            'check if any of the perimiter wall segments is connected to the node
            'if this perimeter is connected to the node then return the list of wall segments which are connected
            'this wall perimter is connected to the node
            Dim ls As New List(Of Integer)
            If Me.SEGS.Count > 0 Then
                For j = 0 To SEGS.Count - 1

                    If Me.WallSegIsConnectedToNode(SEGS(j), NodeIndex) Then
                        ls.Add(j)
                    End If
                Next
            End If
            Return ls

        End Function

        ''' <summary>
        ''' Recomputes every segment's bracing line coordinates from the project model; an empty
        ''' perimeter returns at once.
        ''' </summary>
        Public Sub ResetBracingLines(ByRef P3 As CountryLookup.ProjectModel)

            'the following Is designed to reset the 3d coordinates so we can obtain the new X and
            'Y rotation
            If Me.SEGS.Count = 0 Then Exit Sub

            For i = 0 To SEGS.Count - 1
                SEGS(i).ResetBracingLineCoordinates(P3)
            Next

        End Sub

        ''' <summary>
        ''' Rebuilds the segments from a perimeter's points: an open perimeter with N points yields
        ''' N - 1 segments, and a closed one adds a last segment back to the first point.
        ''' </summary>
        Public Sub SetFromPerimeter(ByRef PER As Perimeters2.Perimeter, ByRef PER_Index As Integer, ByRef DS_Index As Integer, ByRef W_Index As Integer,
                                ByRef ActStages As Integer, ByRef ExcStage As Integer, ByRef P3 As CountryLookup.ProjectModel)

            ' A perimeter still carrying the default tag or an empty tag gets the next free tag
            ' from the project first.
            If Me.Tag = "WallPerimeters" Or Me.Tag = "" Then Me.SetFromNextAvailableTag(P3)
            Me.UsePerimeterOnly = True

            Me.DS_Index = DS_Index
            Me.W_Index = W_Index
            Me.PER_Index = PER_Index
            Me.UserActive = True
            ' IsActive gets ActStages + 1 entries, all False after ReDim, and only stages from
            ' ExcStage onward are switched on.
            ReDim Me.IsActive(ActStages)
            For e = ExcStage To Me.IsActive.GetUpperBound(0)
                Me.IsActive(e) = True
            Next

            Try
                ' For 4 points EndIndex is 3, so the loop builds segments 0 to 2 joining points
                ' 0-1, 1-2 and 2-3.
                Dim EndIndex As Integer = PER.Points.Count - 1
                ' Existing segments are discarded, so anything set on them before is lost.
                Me.SEGS.Clear()
                'For a wall perimeters we have a wall segment for each aprt of the perimeter
                Dim j As Integer
                For j = 0 To EndIndex - 1
                    Me.AddNewSegment()
                    Me.SEGS(j).Name = "Seg " & j
                    Me.SEGS(j).StartPT.NodeIndex = PER.NodeIndexAt(j)
                    Me.SEGS(j).StartPT.IsVAR = PER.IsVAR(j)
                    Me.SEGS(j).StartPT.NodeTag = PER.Points(j).NodeTag
                    Me.SEGS(j).EndPT.NodeIndex = PER.NodeIndexAt(j + 1)
                    Me.SEGS(j).EndPT.IsVAR = PER.IsVAR(j + 1)
                    Me.SEGS(j).EndPT.NodeTag = PER.Points(j + 1).NodeTag
                    ' Each segment built here gets toe type 1 from the enum.
                    Me.SEGS(j).ToeType = cToeType.normal

                Next
                'I also need to add an additional point from the last to the first node

                If Not P3.Perimeters(PER_Index).IsOpen Then
                    ' Whether to close is read from P3.Perimeters at PER_Index, not from PER; with
                    ' 4 points the closing segment 3 runs from point 3 to point 0.
                    j = EndIndex
                    Me.AddNewSegment()
                    Me.SEGS(j).Name = "Seg " & j
                    Me.SEGS(j).StartPT.NodeIndex = PER.NodeIndexAt(EndIndex)
                    Me.SEGS(j).StartPT.IsVAR = PER.IsVAR(EndIndex)
                    Me.SEGS(j).StartPT.NodeTag = PER.Points(j).NodeTag
                    Me.SEGS(j).EndPT.NodeIndex = PER.NodeIndexAt(0)
                    Me.SEGS(j).EndPT.IsVAR = PER.IsVAR(0)
                    Me.SEGS(j).EndPT.NodeTag = PER.Points(0).NodeTag
                    Me.SEGS(j).ToeType = cToeType.normal
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Builds segments only for the point range Start to Finsh, optionally closing it with one
        ''' extra segment between the two range ends.
        ''' </summary>
        Public Sub SetFromPerimeter(ByRef PER As Perimeters2.Perimeter, ByRef PER_Index As Integer, ByRef DS_Index As Integer, ByRef W_Index As Integer, ByRef ActStages As Integer, ByRef ExcStage As Integer,
                                ByRef P3 As CountryLookup.ProjectModel, ByRef Start As Integer, ByRef Finsh As Integer, ByVal CloseIt As Boolean)

            ' Here the default tag checked is "WallSegment", unlike the full-perimeter overload.
            If Me.Tag = "WallSegment" Or Me.Tag = "" Then Me.SetFromNextAvailableTag(P3)
            Me.UsePerimeterOnly = True
            Me.DS_Index = DS_Index
            Me.W_Index = W_Index
            Me.PER_Index = PER_Index
            Me.UserActive = True
            ' Activation setup matches the other overload: ActStages + 1 entries, True from
            ' ExcStage onward.
            ReDim Me.IsActive(ActStages)
            For e = ExcStage To Me.IsActive.GetUpperBound(0)
                Me.IsActive(e) = True
            Next

            Try
                Dim EndIndex As Integer = PER.Points.Count - 1
                ' An out-of-range Start or Finsh leaves the method before SEGS is cleared, so the
                ' old segments remain.
                If Finsh > EndIndex Or Start > EndIndex Then Exit Sub
                Me.SEGS.Clear()

                ' For example, Start 1 and Finsh 4 give three segments, 1-2, 2-3 and 3-4, named by
                ' their perimeter index j as "Seg 1" to "Seg 3".
                For j = Start To Finsh - 1
                    Me.AddNewSegment()
                    ' Segments are addressed by their position in SEGS rather than by j, because j
                    ' starts at Start and not at 0.
                    Dim CounterIndex As Integer = Me.SEGS.Count - 1 'This value is the current counting index
                    Me.SEGS(CounterIndex).Name = "Seg " & j
                    Me.SEGS(CounterIndex).StartPT.NodeIndex = PER.NodeIndexAt(j)
                    Me.SEGS(CounterIndex).StartPT.IsVAR = PER.IsVAR(j)
                    Me.SEGS(CounterIndex).StartPT.NodeTag = PER.Points(j).NodeTag
                    Me.SEGS(CounterIndex).EndPT.NodeIndex = PER.NodeIndexAt(j + 1)
                    Me.SEGS(CounterIndex).EndPT.IsVAR = PER.IsVAR(j + 1)
                    Me.SEGS(CounterIndex).EndPT.NodeTag = PER.Points(j + 1).NodeTag
                    Me.SEGS(CounterIndex).ToeType = cToeType.normal

                Next
                'I also need to add an additional point from the last to the first node

                If CloseIt Then
                    ' The extra segment is added before the node check, so when both range ends
                    ' share a node it keeps whatever AddNewSegment gave it.
                    Me.AddNewSegment()
                    ' Closing segments are named by their position in SEGS, not by a perimeter
                    ' point index.
                    If PER.NodeIndexAt(Start) <> PER.NodeIndexAt(Finsh) Then
                        ' The closing segment normally runs from Finsh back to Start; when Finsh
                        ' is 0 or Start is the last point it runs from Start to Finsh instead.
                        If Finsh <> 0 And Start <> EndIndex Then
                            Dim It As Integer = Me.SEGS.Count - 1 'This value is the current counting index
                            Me.SEGS(It).Name = "Seg " & It
                            Me.SEGS(It).StartPT.NodeIndex = PER.NodeIndexAt(Finsh)
                            Me.SEGS(It).StartPT.IsVAR = PER.IsVAR(Finsh)
                            Me.SEGS(It).StartPT.NodeTag = PER.Points(Finsh).NodeTag
                            Me.SEGS(It).EndPT.NodeIndex = PER.NodeIndexAt(Start)
                            Me.SEGS(It).EndPT.IsVAR = PER.IsVAR(Start)
                            Me.SEGS(It).EndPT.NodeTag = PER.Points(Start).NodeTag
                            Me.SEGS(It).ToeType = cToeType.normal
                        Else
                            Dim IND2 As Integer = Me.SEGS.Count - 1 'This value is the current counting index
                            Me.SEGS(IND2).Name = "Seg " & IND2
                            Me.SEGS(IND2).StartPT.NodeIndex = PER.NodeIndexAt(Start)
                            Me.SEGS(IND2).StartPT.IsVAR = PER.IsVAR(Start)
                            Me.SEGS(IND2).StartPT.NodeTag = PER.Points(Start).NodeTag
                            Me.SEGS(IND2).EndPT.NodeIndex = PER.NodeIndexAt(Finsh)
                            Me.SEGS(IND2).EndPT.IsVAR = PER.IsVAR(Finsh)
                            Me.SEGS(IND2).EndPT.NodeTag = PER.Points(Finsh).NodeTag
                            Me.SEGS(IND2).ToeType = cToeType.normal
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Writes each perimeter as a WALLPERIMETERITEM element numbered from 1; the COUNT
        ''' attribute takes the ID argument as given.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef WP As List(Of WallModel.WallPerimeter), ByRef P3 As CountryLookup.ProjectModel)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("COUNT", ID)
            Dim _Index As Integer
            If WP IsNot Nothing Then
                For Each WS As WallModel.WallPerimeter In WP
                    _Index += 1
                    ' The 1-based position is converted to a string for the ID parameter.
                    WS.WriteToXML(wn, "WALLPERIMETERITEM", _Index, P3)
                Next
            End If
            wn.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears the target list and then adds one perimeter per WALLPERIMETERITEM child in
        ''' document order, so list positions follow the write order; other element names are
        ''' skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef Nds As XmlNodeList, ByRef WS As List(Of WallModel.WallPerimeter), ByRef P3 As CountryLookup.ProjectModel)
            WS.Clear()
            For Each nd As XmlNode In Nds
                Select Case nd.LocalName
                    Case "WALLPERIMETERITEM"
                        ' A blank perimeter is built and then filled entirely from the element's
                        ' children by ReadXML.
                        Dim NEW_WP As New WallModel.WallPerimeter(False, Nothing)
                        NEW_WP.ReadXML(nd.ChildNodes, P3)
                        WS.Add(NEW_WP)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Writes name, tag, segments, design section and wall indexes, activation flags and
        ''' perimeter link as child elements, with numbers and booleans turned to text by CStr.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef P3 As CountryLookup.ProjectModel)


            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Name", Me.Name)
            wn.WriteElementString("Tag", Me.Tag)
            ' Segments are written as their own nested list before the index fields.
            Call WallModel.WallSegment.WriteXMLlist(wn, "WallPerimSegments", "WallPerimSegmentsCount", Me.SEGS, P3)
            wn.WriteElementString("DesignSectionIndex", CStr(Me.DS_Index))
            wn.WriteElementString("WallIndex", CStr(Me.W_Index))
            wn.WriteElementString("UserActive", CStr(Me.UserActive))
            ' The activation array goes through the shared boolean array writer, one ActivationIs
            ' entry per stage.
            Call XmlStore.WriteBooleanArrayToXM(wn, "IsActive", Me.IsActive, "ActivationIs")
            wn.WriteElementString("UsePerimeterOnly", CStr(Me.UsePerimeterOnly))
            wn.WriteElementString("PerimeterIndex", CStr(Me.PER_Index))
            wn.WriteElementString("CounterNextSegmentIndex", CStr(Me.CounterNextSegmentIndex))
            wn.WriteElementString("PerimeterTag", Me.PerimeterTag)

            wn.WriteEndElement()

        End Sub


    End Class


End Module
