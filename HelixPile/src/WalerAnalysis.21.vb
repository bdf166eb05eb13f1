Partial Module WalerAnalysis
    Partial Public Class Waler


        ''' <summary>
        ''' Adds addaxialperbay to both end axial forces (PI and PJ) of every bay from StartSpace to
        ''' EndSpace inclusive, in the stage results row waleind. A second pass then raises any end
        ''' force left below XW up to XW. The ByRef arguments are only read.
        ''' </summary>
        Public Overloads Sub AdjustAxial(ByRef waleind As Integer, ByRef StartSpace As Integer, ByRef EndSpace As Integer, ByRef addaxialperbay As Double)
            Dim i As Integer
            For i = StartSpace To EndSpace
                Results.RES(waleind).PJ(i) += addaxialperbay
                Results.RES(waleind).PI(i) += addaxialperbay
            Next
            ' The floor is applied after every bay has been adjusted, so it bounds the sum rather
            ' than the original force. For example, PJ = -5 with addaxialperbay = 2 becomes -3 and
            ' is then compared with XW.
            For i = StartSpace To EndSpace
                Results.RES(waleind).PJ(i) = Math.Max(Results.RES(waleind).PJ(i), XW)
                Results.RES(waleind).PI(i) = Math.Max(Results.RES(waleind).PI(i), XW)
            Next
        End Sub

        ''' <summary>
        ''' The one-argument overloads pass the project's own GeneralInfo to the two-argument
        ''' overloads below, so both forms give the same result for a project.
        ''' </summary>
        Public Overloads Function Return_EI(ByRef Project As CountryLookup.ProjectModel) As Double

            Return Return_EI(Project.GeneralInfo, Project)

        End Function

        Public Overloads Function Return_E(ByRef Project As CountryLookup.ProjectModel) As Double

            Return Return_E(Project.GeneralInfo, Project)

        End Function

        Public Overloads Function Return_I(ByRef Project As CountryLookup.ProjectModel) As Double

            Return Return_I(Project.GeneralInfo, Project)

        End Function

        ''' <summary>
        ''' Picks where the stiffness comes from according to WalerSectionType and the waler's
        ''' section slot WL_Index. Concrete uses the Connectors2 entry, steel uses the DesignLoads
        ''' section through WaleSectionModule, and timber uses the Bearings entry together with the
        ''' project materials.
        ''' </summary>
        Public Overloads Function Return_EI(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double

            ' A section type matching none of the cases falls through, and the function then
            ' returns 0, the Double default. The same holds for Return_E, Return_EA and Return_I.
            Select Case WalerSectionType

                Case ag.CONCRETESECTION
                    Return Project.Connectors2(WL_Index).ReturnEI(GeneralInfo)
                Case ag.STEELSECTION
                    Return WaleSectionModule.WaleSection_EI(Project.DesignLoads(WL_Index), GeneralInfo, Project)
                Case ag.TIMBERSECTION
                    Return Project.Bearings(WL_Index).ReturnEI(GeneralInfo, Project.StructuralMaterials)
            End Select


        End Function

        Public Overloads Function Return_E(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double

            Select Case WalerSectionType

                Case ag.CONCRETESECTION
                    Return Project.Connectors2(WL_Index).ReturnE(GeneralInfo)
                Case ag.STEELSECTION
                    Return WaleSectionModule.WaleSection_E(Project.DesignLoads(WL_Index), GeneralInfo, Project)
                Case ag.TIMBERSECTION
                    Return Project.Bearings(WL_Index).ReturnE(GeneralInfo, Project.StructuralMaterials)

            End Select


        End Function

        Public Overloads Function Return_EA(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double

            Select Case WalerSectionType

                Case ag.CONCRETESECTION
                    ' Concrete axial stiffness is the main strut section's area times its E,
                    ' scaled by GeneralInfo.Ratio. It is read from the Hangers entry at WL_Index,
                    ' not from Connectors2 as the other concrete stiffnesses are.
                    Return Project.Hangers(WL_Index).MainStrutSection.BeamData.A * Project.Hangers(WL_Index).MainStrutSection.BeamData.E * GeneralInfo.Ratio
                Case ag.STEELSECTION
                    Return WaleSectionModule.WaleSection_EA(Project.DesignLoads(WL_Index), GeneralInfo, Project)
                Case ag.TIMBERSECTION
                    ' Timber axial stiffness is the bearing area times the E of the timber
                    ' material selected by TimbMatIndex, scaled by GeneralInfo.Ratio.
                    Return Project.Bearings(WL_Index).Area * Project.StructuralMaterials(Project.Bearings(WL_Index).TimbMatIndex).E * GeneralInfo.Ratio

            End Select


        End Function

        ''' <summary>
        ''' Bending inertia follows the same three-way choice of source. For timber, the section's
        ''' ReturnIxx value is scaled by GeneralInfo.Span to the fourth power.
        ''' </summary>
        Public Overloads Function Return_I(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel) As Double

            Select Case WalerSectionType

                Case ag.CONCRETESECTION
                    Return Project.Connectors2(WL_Index).ReturnI(GeneralInfo)
                Case ag.STEELSECTION
                    Return WaleSectionModule.WaleSection_I(Project.DesignLoads(WL_Index), GeneralInfo)
                Case ag.TIMBERSECTION
                    Return Project.Bearings(WL_Index).ReturnIxx() * GeneralInfo.Span ^ 4

            End Select


        End Function

        ''' <summary>
        ''' Removes every anchor and strut attached by tag to waler WaleIndex. It then drops struts
        ''' left without their strut connections, rebuilds the strut and anchor waler indexes from
        ''' tags, and regenerates the connections when ReDefine is set. Call it before the waler
        ''' itself is removed, because the tag is read from Project.Walers(WaleIndex).
        ''' </summary>
        Public Shared Sub DeleteItemsConnectedToWaleIndex(ByRef WaleIndex As Integer, ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef STRUTs As List(Of StrutHelpers.Strut), ByVal ReDefine As Boolean, ByRef Project As CountryLookup.ProjectModel)

            Dim WaleTag As String = Project.Walers(WaleIndex).Tag

            If Anchors IsNot Nothing Then

                ' The anchors are walked backwards, so deleting index v leaves the indexes still
                ' to be visited unchanged.
                For v = Anchors.Count - 1 To 0 Step -1

                    ' An anchor goes when its start uses the first waler and carries this tag
                    ' while not tied to the bracing line start. Otherwise it goes when its end
                    ' uses the second waler and carries this tag while not tied to the bracing
                    ' line end. At most one delete happens per anchor.
                    If Not Anchors(v).ConnectToBracingLineStart AndAlso (Anchors(v).UseWale1() And Anchors(v).StartWalerTag = WaleTag) Then
                        AnchorModule2.Delete_Anchor3D(Anchors, v, False)

                    ElseIf Not Anchors(v).ConnectToBracingLineEND AndAlso (Anchors(v).UseWale2() And Anchors(v).EndWalerTag = WaleTag) Then
                        AnchorModule2.Delete_Anchor3D(Anchors, v, False)

                    End If

                Next

            End If
' After each strut delete, control jumps back here. The scan then restarts from the current end of
' the list instead of assuming that only index i changed.
DOIT:       If STRUTs IsNot Nothing Then

                For i = STRUTs.Count - 1 To 0 Step -1

                    ' Struts with GENERALTYPE 0 or 1 are matched on their first waler tag. Only
                    ' GENERALTYPE 0 struts are also matched on their second waler tag.
                    If STRUTs(i).GENERALTYPE < 2 AndAlso (STRUTs(i).UseWaleN1 And STRUTs(i).WL1_TAG = WaleTag) Then

                        StrutHelpers.Delete_Strut3D(STRUTs, i, False, Project, ReDefine)
                        GoTo DOIT

                    ElseIf STRUTs(i).GENERALTYPE = 0 AndAlso (STRUTs(i).UseWaleN2 And STRUTs(i).WL2_TAG = WaleTag) Then
                        StrutHelpers.Delete_Strut3D(STRUTs, i, False, Project, ReDefine)

                        GoTo DOIT

                    End If


                Next
            End If

            ' Deleting struts can leave strut-to-strut struts pointing at tags that no longer
            ' exist, so those struts are pruned before any index is rebuilt.
            DeleteStrutsNotConnectedToStrutsAtEndOrStart(Project.Struts)
            ' The strut and anchor waler indexes are rebuilt from tags, because the deletions
            ' above shifted list positions.
            Project.SetStrut3DwalerIndexFromTags(Project.Struts)
            Project.SetAnchor3DWalerindexesFromTags(Project.Anchors, False)
            ' Regenerating all connections is optional. Callers that delete several walers can
            ' pass ReDefine = False and regenerate once afterwards.
            If ReDefine Then ConnectionLayout.ConnectionRegenerator.RegenAll(False, Project)

        End Sub

        ''' <summary>
        ''' Removes strut-to-strut struts whose connection tags no longer resolve. A type 3 strut is
        ''' checked on its end tag only. A type 2 strut is checked on its end tag and then its start
        ''' tag. A negative result from ReturnIndexFromTag is treated as a missing partner.
        ''' </summary>
        Public Shared Sub DeleteStrutsNotConnectedToStrutsAtEndOrStart(ByRef struts As List(Of StrutHelpers.Strut))
            If struts.Count = 0 Then Exit Sub
            For i = struts.Count - 1 To 0 Step -1
                ' The list is walked backwards, and each strut is tested once against the list as
                ' it stands at that moment. Other GENERALTYPE values are left untouched.
                Select Case struts(i).GENERALTYPE
                    Case 3  'Strut to strut start
                        If StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).EndConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        End If
                    Case 2
                        If StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).EndConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        ElseIf StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).StartConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        End If
                End Select

            Next i
        End Sub

        ''' <summary>
        ''' Same pruning as the overload above, but limited to struts whose GENERALTYPE equals
        ''' ConnTypeStrutsAtEnd. For example, passing 3 never removes a type 2 strut.
        ''' </summary>
        Public Shared Sub DeleteStrutsNotConnectedToStrutsAtEndOrStart(ByRef struts As List(Of StrutHelpers.Strut), ByRef ConnTypeStrutsAtEnd As Integer)
            If struts.Count = 0 Then Exit Sub
            For i = struts.Count - 1 To 0 Step -1
                If struts(i).GENERALTYPE <> ConnTypeStrutsAtEnd Then Continue For
                Select Case struts(i).GENERALTYPE
                    Case 3  'Strut to strut start
                        If StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).EndConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        End If
                    Case 2
                        If StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).EndConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        ElseIf StrutHelpers.Strut.ReturnIndexFromTag(struts, struts(i).StartConnectionItemTag) < 0 Then
                            struts.RemoveAt(i)
                        End If
                End Select

            Next i
        End Sub

        ''' <summary>
        ''' Removes waler WaleIndex from walerList and then repairs the start and end links of the
        ''' remaining walers. When SetAnchorsAfter is set, it also rebuilds the strut and anchor
        ''' indexes from tags.
        ''' </summary>
        Public Shared Sub Delete_WaleSegment3D(ByRef walerList As List(Of Waler), ByRef WaleIndex As Integer, ByVal ReDefine As Boolean, ByRef Project As CountryLookup.ProjectModel, Optional ByVal SetAnchorsAfter As Boolean = True)
            Dim max As Integer
            ' The Try catches a Nothing list. Its count is then taken as -1, so the method exits
            ' without doing anything.
            Try
                max = walerList.Count - 1
            Catch ex As Exception
                max = -1
            End Try

            If max < 0 Then Exit Sub
            If WaleIndex < 0 Then Exit Sub


            ' The tag is read before RemoveAt, because the link repair below needs the removed
            ' waler's identity after it has left the list.
            Dim WaleTag As String = walerList(WaleIndex).Tag
            walerList.RemoveAt(WaleIndex)
            SetWalersConnectedToWalerIndexFree(walerList, WaleIndex, WaleTag, Project)

            If SetAnchorsAfter Then Project.SetStrutAnchorIndexesFromTags()
        End Sub


        ''' <summary>
        ''' Repairs the start and end links of the remaining walers after one waler has been
        ''' removed. When the removed waler had a tag, the links are rebuilt from tags and any
        ''' extension to that tag is disconnected. Without a tag, the stored indexes are shifted
        ''' instead.
        ''' </summary>
        Public Shared Sub SetWalersConnectedToWalerIndexFree(ByRef walers As List(Of Waler), ByRef WaleIndex As Integer, ByRef WaleTagThatWasRemoved As String, ByRef Project As CountryLookup.ProjectModel)
            If walers Is Nothing Then Exit Sub
            If walers.Count = 0 Then Exit Sub

            If WaleTagThatWasRemoved <> "" Then
                Project.SetWaleSegmentIndexesFromTags(walers, False)
                Project.DisconnectExtendedWalersMatchedToWaleTag(walers, WaleTagThatWasRemoved)
            Else

                ' Index shift for a removed index of 2: links to 2 become -1 (free), links to 5
                ' become 4, and links to 1 are left as they are.
                For i = 0 To walers.Count - 1
                    If walers(i).StartWalerIndex = WaleIndex Then
                        walers(i).StartWalerIndex = -1
                    ElseIf walers(i).StartWalerIndex > WaleIndex Then
                        walers(i).StartWalerIndex -= 1
                    Else
                        'leave
                    End If
                    If walers(i).EndWalerIndex = WaleIndex Then
                        walers(i).EndWalerIndex = -1
                    ElseIf walers(i).EndWalerIndex > WaleIndex Then
                        walers(i).EndWalerIndex -= 1
                    Else
                        'leave
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Deletes the struts and then the anchors that the positioning routines report on this
        ''' waler for NodeIndex. Each deletion starts a fresh pass, because deleting one item shifts
        ''' the indexes of the items after it in the project lists.
        ''' </summary>
        Public Sub RemoveItemsAttachedToWaler(ByRef waleind As Integer,
                                                     ByRef SegmentArray As List(Of Waler),
                                                     ByRef NodeIndex As Integer,
                                                     ByRef HOLES As List(Of NodeTools.Node),
                                                     ByRef SLOTS As List(Of GeometryHelpers.NodeWithLayers),
                                                     ByRef WALLS As List(Of WallModel.WallPerimeter),
                                                     ByRef Project As CountryLookup.ProjectModel)
            Dim MyStrutValues() As Double
            Dim MyStrutFlags() As Integer
            Dim MyStrutTypes() As Integer
            Dim MyStrutIndexes() As Integer
            Dim ArrayBase As Integer = 0
            Dim stridx As Integer
            ' The waler length is computed once and used as the range limit for the anchor
            ' positioning on every pass.
            Dim SLength As Double = ReturnLength(HOLES, SLOTS, WALLS, Project.Walers, True)

            ' While (1) converts to True. The loop leaves only through Exit While, once a pass
            ' finds nothing to delete.
            While (1)
                MyStrutValues = Nothing
                MyStrutFlags = Nothing
                MyStrutTypes = Nothing
                MyStrutIndexes = Nothing
                ' The four arrays are reset to Nothing before each call, so a pass that finds no
                ' strut leaves MyStrutValues at Nothing and falls through to Exit While.
                PositionStrutArrays(Project.Struts, ArrayBase, MyStrutValues, MyStrutFlags, MyStrutTypes, NodeIndex, MyStrutIndexes, True, HOLES, SLOTS, WALLS, SegmentArray, True)
                Dim str As Integer
                If MyStrutValues IsNot Nothing Then
                    For str = 0 To MyStrutValues.GetUpperBound(0)
                        stridx = MyStrutIndexes(str)

                        ' Only the first reported strut is deleted. The GoTo then lands on
                        ' StartStruts at the end of the loop body, so the While repeats with
                        ' arrays built from the shortened list.
                        StrutHelpers.Delete_Strut3D(Project.Struts, stridx, False, Project, True)
                        GoTo StartStruts
                    Next str
                End If
                Exit While
StartStruts:
            End While
StartAnchors:
            While (1)
                MyStrutValues = Nothing
                MyStrutFlags = Nothing
                MyStrutTypes = Nothing
                MyStrutIndexes = Nothing
                ' The anchor positioning is given the waler length and the project's waler list.
                ' The struts were positioned against SegmentArray instead.
                PositionAnchorArrays(Project.Anchors, ArrayBase, MyStrutValues, MyStrutFlags, MyStrutTypes, NodeIndex, MyStrutIndexes, SLength, True, HOLES, SLOTS, WALLS, Project.Walers, True)

                If MyStrutValues IsNot Nothing Then
                    For str As Integer = 0 To MyStrutValues.GetUpperBound(0)
                        stridx = MyStrutIndexes(str)

                        ' The anchor is deleted with its third argument True, unlike the strut
                        ' deletes above. The GoTo to StartAnchors re-enters the loop from the top.
                        AnchorModule2.Delete_Anchor3D(Project.Anchors, stridx, True)
                        GoTo StartAnchors
                    Next
                    ' Walers in SegmentArray whose start or end extension names this waler's tag
                    ' lose that link. The tag is emptied and the extension type is reset to 0.
                    For Each w As Waler In SegmentArray
                        If w.ExtendEndToWalerTag = Me.Tag Then
                            w.ExtendEndToWalerTag = ""
                            w.ExtendWalerEndType = 0
                        End If
                        If w.ExtendStartToWalerTag = Me.Tag Then
                            w.ExtendStartToWalerTag = ""
                            w.ExtendWalerStartType = 0
                        End If
                    Next
                End If
                Exit While
            End While

        End Sub

        ''' <summary>
        ''' For each waler in SegmentArray with an end on node nind, on the side chosen by Connn2Y,
        ''' removes its struts and anchors that fall outside the waler. The waler segments in the
        ''' model are then refreshed once at the end.
        ''' </summary>
        Public Sub RemoveInadequateItemsWalersConnectedToNode(ByRef nind As Integer, ByRef SegmentArray As List(Of Waler), ByRef Connn2Y As Boolean, ByRef HOLES As List(Of NodeTools.Node), ByRef SLOTS As List(Of GeometryHelpers.NodeWithLayers), ByRef WALLS As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
            If SegmentArray Is Nothing Then Exit Sub

            For i = 0 To SegmentArray.Count - 1


                ' Each waler's own position i is passed as waleind, so RemoveInadequateItems
                ' positions items against that segment.
                If SegmentArray(i).IsConnectedToNode(nind, Connn2Y) Then
                    SegmentArray(i).RemoveInadequateItems(i, HOLES, SLOTS, WALLS, Project)
                End If

            Next
            Project.UpdateWaleSegmentsInModel()
        End Sub

        ''' <summary>
        ''' Deletes the struts and anchors positioned on waler waleind whose station lies below XW
        ''' or beyond the waler length SLength. Both kinds are collected in one set of arrays, and
        ''' MyStrutFlags tells them apart: 0 for a strut, 1 for an anchor.
        ''' </summary>
        Public Sub RemoveInadequateItems(ByRef waleind As Integer, ByRef HOLES As List(Of NodeTools.Node), ByRef SLOTS As List(Of GeometryHelpers.NodeWithLayers), ByRef WALLS As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
            Dim MyStrutValues() As Double
            Dim MyStrutFlags() As Integer
            Dim MyStrutTypes() As Integer
            Dim MyStrutIndexes() As Integer
            Dim ArrayBase As Integer = 0
            Dim stridx As Integer
            Dim SLength As Double = ReturnLength(HOLES, SLOTS, WALLS, Project.Walers, True)

            ' Each deletion restarts the pass, because the deleted item shifts the project list.
            ' The loop ends only when a full pass deletes nothing.
            While (1)
                MyStrutValues = Nothing
                MyStrutFlags = Nothing
                MyStrutTypes = Nothing
                MyStrutIndexes = Nothing
                PositionStrutArrays(Project.Struts, ArrayBase, MyStrutValues, MyStrutFlags, MyStrutTypes, waleind, MyStrutIndexes, True, HOLES, SLOTS, WALLS, Project.Walers, True)
                ' The anchor call receives the arrays the strut call has just filled, so that the
                ' struts and anchors form one combined list for the test below.
                PositionAnchorArrays(Project.Anchors, ArrayBase, MyStrutValues, MyStrutFlags, MyStrutTypes, waleind, MyStrutIndexes, SLength, True, HOLES, SLOTS, WALLS, Project.Walers, True)

                If MyStrutValues IsNot Nothing Then
                    For str As Integer = 0 To MyStrutValues.GetUpperBound(0)
                        ' Example: with SLength = 12, an item at station 12.5 is deleted, while an
                        ' item at 6 stays.
                        If MyStrutValues(str) < XW Or MyStrutValues(str) > SLength Then
                            stridx = MyStrutIndexes(str)

                            Select Case MyStrutFlags(str)
                                Case 0
                                    StrutHelpers.Delete_Strut3D(Project.Struts, stridx, False, Project, True)
                                    ' StartStruts leads to Continue While, and StartAnchors sits
                                    ' at the end of the loop body. Either jump therefore starts a
                                    ' new pass.
                                    GoTo StartStruts
                                Case 1

                                    AnchorModule2.Delete_Anchor3D(Project.Anchors, stridx, True)
                                    GoTo StartAnchors
                            End Select


                        End If
                    Next str
                End If
                Exit While
StartStruts:
                Continue While
StartAnchors:
            End While

        End Sub

        ''' <summary>
        ''' True when the start node matches num with IsVar1 equal to Connn2Y, or when the end node
        ''' matches num with IsVar2 equal to Connn2Y. Otherwise the function reaches its end and
        ''' returns False, the Boolean default.
        ''' </summary>
        Public Function IsConnectedToNode(ByRef num As Integer, ByRef Connn2Y As Boolean) As Boolean
            If StartNodeId() = num And IsVar1() = Connn2Y Then Return True
            If EndNodeId() = num And IsVar2() = Connn2Y Then Return True
        End Function

        ''' <summary>
        ''' Both the wall perimeter index and the wall segment index must match; otherwise the
        ''' result is the default False. The next function checks only the perimeter.
        ''' </summary>
        Public Function IsConnectedToWallSegment(ByRef WallSegIndex As Integer, ByRef WP_Index As Integer) As Boolean
            If Me.WP_Index = WP_Index And Me.WS_Index = WallSegIndex Then
                IsConnectedToWallSegment = True
            End If
        End Function
        Public Function IsConnectedToWallPerimeter(ByRef WP_Index As Integer) As Boolean
            If Me.WP_Index = WP_Index Then
                IsConnectedToWallPerimeter = True
            End If
        End Function


        ''' <summary>
        ''' After node NodeIndex has been deleted from the node list chosen by IsY, every waler in
        ''' walerSegments shifts down its node references that lie above it.
        ''' </summary>
        Public Sub ResetWalerNodesForDeletedNodes(ByRef NodeIndex As Integer, ByRef IsY As Boolean, ByRef walerSegments As List(Of Waler))
            If walerSegments Is Nothing Then Exit Sub

            For i = 0 To walerSegments.Count - 1
                walerSegments(i).ResetWalerNodesForDeletedNode(NodeIndex, IsY)
            Next

        End Sub

        ''' <summary>
        ''' Only the ends whose IsVar flag matches IsY are adjusted, so that references into the
        ''' other node list stay intact. For example, when node 4 is deleted, an end at node 6
        ''' becomes 5, while ends at 4 or below are left as they are.
        ''' </summary>
        Public Sub ResetWalerNodesForDeletedNode(ByRef NodeIndex As Integer, ByRef IsY As Boolean)
            If IsVar1() = IsY Then
                If StartNodeId() > NodeIndex Then
                    StartPT.NodeIndex -= 1
                End If
            End If
            If IsVar2() = IsY Then
                If EndNodeId() > NodeIndex Then
                    EndPT.NodeIndex -= 1
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the array positions of segments whose start or end node equals nodeIndex. When
        ''' the array is Nothing, the list has already been created, so the caller receives an empty
        ''' list rather than Nothing.
        ''' </summary>
        Public Function ListConnectedToNodeIndex(ByRef WaleSegments() As Waler, ByRef nodeIndex As Integer) As List(Of Integer)
            ListConnectedToNodeIndex = New List(Of Integer)
            If WaleSegments Is Nothing Then Exit Function
            For i = 0 To WaleSegments.GetUpperBound(0)

                If WaleSegments(i).StartNodeId() = nodeIndex Or WaleSegments(i).EndNodeId() = nodeIndex Then
                    ListConnectedToNodeIndex.Add(i)
                End If

            Next
        End Function

        Public Function ListConnectedToNodeIndex(ByRef WaleSegments() As Waler, ByRef nodeIndex As Integer, ByRef WalerSectionType As Integer) As List(Of Integer)
            ListConnectedToNodeIndex = New List(Of Integer)
            If WaleSegments Is Nothing Then Exit Function
            For i = 0 To WaleSegments.GetUpperBound(0)

                If WaleSegments(i).StartNodeId() = nodeIndex Or WaleSegments(i).EndNodeId() = nodeIndex Then
                    ' Inside this overload, the parameter WalerSectionType shadows the member of
                    ' the same name. The comparison therefore tests each segment's own section
                    ' type against the argument.
                    If WaleSegments(i).WalerSectionType = WalerSectionType Then
                        ListConnectedToNodeIndex.Add(i)
                    End If
                End If

            Next
        End Function

        ' The governing stress checks of stage smi (the largest of its points, with the points
        ' where the moment and the shear checks govern), and of the waler over its active stages.
        Private Sub SetMaximumStressChecks(ByVal smi As Integer)
            ' Example: with StressCheckM = {0.4, 0.9, 0.9}, StressCheckMaxM becomes 0.9 and
            ' iSTRmaxM becomes 1. The strict comparison keeps the first of equal values.
            With Results.RES(smi)
                .StressCheckMax = 0 : .StressCheckMaxM = 0 : .StressCheckMaxV = 0
                ' When a stage has no checks, its three maxima stay 0.
                If .StressCheck Is Nothing Then Exit Sub
                For k As Integer = 0 To .StressCheck.GetUpperBound(0)
                    .StressCheckMax = Math.Max(.StressCheckMax, .StressCheck(k))
                    ' iSTRmaxM and iSTRmaxV are written only when a point beats the running
                    ' maximum. If no point's check exceeds 0, they keep whatever value they held
                    ' before.
                    If .StressCheckM IsNot Nothing AndAlso .StressCheckM(k) > .StressCheckMaxM Then .StressCheckMaxM = .StressCheckM(k) : .iSTRmaxM = k
                    If .StressCheckV IsNot Nothing AndAlso .StressCheckV(k) > .StressCheckMaxV Then .StressCheckMaxV = .StressCheckV(k) : .iSTRmaxV = k
                Next
            End With
        End Sub
        ' After a stage's checks only the reports of its governing points (moment and shear, as
        ' SetMaximumStressChecks marks them) are kept; the other points' reports are cleared, so the
        ' results the project saves hold the governing checks.
        Private Sub ClearXMLresults(ByRef R As WalerBeamStageResults)
            ' This must run after SetMaximumStressChecks(smi), because it reads the governing
            ' indexes that call sets. Each other point's report is replaced by a new, empty
            ' builder.
            For k As Integer = 0 To R.MyXML.GetUpperBound(0)
                If k <> R.iSTRmaxM AndAlso k <> R.iSTRmaxV Then R.MyXML(k) = New FormulaFormatting.FractionBuilder
            Next
        End Sub
        ''' <summary>
        ''' Gathers the maxima over the waler's active stages. The loop runs up to the shorter of
        ''' IsActive and Results.RES, so a stage without a results row is skipped.
        ''' </summary>
        Private Sub SetMaximumStressChecks()
            Results.StressCheckMax = 0 : Results.StressCheckMaxM = 0 : Results.StressCheckMaxV = 0
            If Results.RES Is Nothing Then Exit Sub
            For smi As Integer = 0 To Math.Min(IsActive.GetUpperBound(0), Results.RES.GetUpperBound(0))
                If Not IsActive(smi) Then Continue For
                ' iSTRmax records the stage with the largest overall check. The moment and shear
                ' maxima are kept separately and can come from different stages.
                If Results.RES(smi).StressCheckMax > Results.StressCheckMax Then Results.StressCheckMax = Results.RES(smi).StressCheckMax : Results.iSTRmax = smi
                Results.StressCheckMaxM = Math.Max(Results.StressCheckMaxM, Results.RES(smi).StressCheckMaxM)
                Results.StressCheckMaxV = Math.Max(Results.StressCheckMaxV, Results.RES(smi).StressCheckMaxV)
            Next
        End Sub

        ''' <summary>
        ''' Entry point for one waler's capacity checks. Only a steel waler gets its DesignLoads
        ''' section as the main section; the other types pass Nothing. After all the per-stage
        ''' checks, the waler-wide maxima are gathered.
        ''' </summary>
        Public Overloads Sub PerformCapacityChecks(ByRef waleind As Integer,
                                                ByRef GeneralInfo As SummaryTableBuilder.DesignSection,
                                                ByRef Project As CountryLookup.ProjectModel, ByVal DoWaleDesign As Boolean,
                                                Optional RunWaleIndexes As List(Of Boolean) = Nothing)
            If WalerSectionType = ag.STEELSECTION Then
                PerformCapacityChecks(waleind, GeneralInfo, Project.DesignLoads(WL_Index), Project, DoWaleDesign, RunWaleIndexes)
            Else
                PerformCapacityChecks(waleind, GeneralInfo, Nothing, Project, DoWaleDesign, RunWaleIndexes)
            End If
            SetMaximumStressChecks()

        End Sub

        ''' <summary>
        ''' Runs the checks of each active stage for the waler's section type. It records that
        ''' stage's maxima and then trims its reports. The order is required: ClearXMLresults
        ''' depends on the governing indexes set just before it.
        ''' </summary>
        Public Overloads Sub PerformCapacityChecks(ByRef waleind As Integer, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef MainSection As WaleSectionModule.WaleSection, ByRef Project As CountryLookup.ProjectModel, ByVal DoWaleDesign As Boolean, Optional RunWaleIndexes As List(Of Boolean) = Nothing)
            Dim fs As Double = XZ
            Dim smi As Integer 'Steel material Index, for corresponding '.i' in RES array
            Dim q2 As Integer
            ' When there is no RunWaleIndexes list, every active stage is checked.
            If RunWaleIndexes Is Nothing Then
                For smi = 0 To IsActive.GetUpperBound(0)
                    If IsActive(smi) Then
                        Select Case WalerSectionType
                            Case ag.CONCRETESECTION
                                PerformCapacityHYDwaleChecks(waleind, GeneralInfo, Project.Connectors2(WL_Index), smi, Project, DoWaleDesign)
                            Case ag.STEELSECTION
                                ' MainSection is read only in the steel case, so passing Nothing
                                ' for the other section types does not touch it. A Type other than
                                ' 0 sends the steel section through the concrete checks, using its
                                ' concrete code.
                                If MainSection.Type = 0 Then
                                    PerformCapacityChecks(waleind, GeneralInfo, MainSection, smi, Project, DoWaleDesign)
                                Else
                                    fs = GetFS_Structural(smi, GeneralInfo)
                                    PerformCapacityCheckConcrete(smi, MainSection, Project.Concrete, Project.RebarSteel, GeneralInfo, SlabDesign.MaterialCodes(GeneralInfo.ConcCodeIndex), fs)
                                End If
                            Case ag.TIMBERSECTION
                                PerformCapacityChecksTimber(waleind, GeneralInfo, Project.Bearings(WL_Index), smi, Project, DoWaleDesign)
                        End Select
                        SetMaximumStressChecks(smi)
                        ClearXMLresults(Results.RES(smi))
                    End If
                Next
            Else
                q2 = RunWaleIndexes.Count - 1
                For smi = 0 To IsActive.GetUpperBound(0)
                    ' A stage beyond the end of the list reuses the last flag. For example, with
                    ' {True, False}, stage 0 runs and stages 1, 2 and 3 are skipped. The list must
                    ' hold at least one flag, or q becomes -1.
                    Dim q As Integer = Math.Min(q2, smi)
                    If IsActive(smi) And RunWaleIndexes(q) Then
                        Select Case WalerSectionType
                            Case ag.CONCRETESECTION
                                PerformCapacityHYDwaleChecks(waleind, GeneralInfo, Project.Connectors2(WL_Index), smi, Project, DoWaleDesign)
                            Case ag.STEELSECTION
                                If MainSection.Type = 0 Then
                                    PerformCapacityChecks(waleind, GeneralInfo, MainSection, smi, Project, DoWaleDesign)
                                Else
                                    fs = GetFS_Structural(smi, GeneralInfo)
                                    PerformCapacityCheckConcrete(smi, MainSection, Project.Concrete, Project.RebarSteel, GeneralInfo, SlabDesign.MaterialCodes(GeneralInfo.ConcCodeIndex), fs)
                                End If
                            Case ag.TIMBERSECTION
                                PerformCapacityChecksTimber(waleind, GeneralInfo, Project.Bearings(WL_Index), smi, Project, DoWaleDesign)
                        End Select
                        SetMaximumStressChecks(smi)
                        ClearXMLresults(Results.RES(smi))
                    End If
                Next
            End If

        End Sub


        ''' <summary>
        ''' Steel beam checks at each result point of stage MywalerIndex. This index selects both
        ''' the results row and the design stage given to the unbraced-length generator.
        ''' </summary>
        Public Overloads Sub PerformCapacityChecks(ByRef waleind As Integer, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef msec As WaleSectionModule.WaleSection, ByRef MywalerIndex As Integer, ByRef Project As CountryLookup.ProjectModel, ByVal FullBeamView As Boolean)

            Dim MYBMC As New SteelDesignChecks.BeamChecker 'Section function object for steel beam functions
            Dim UnbracedIndex As Integer = -1

            Dim LB() As Double
            Dim Lb2() As Integer
            Dim LbJ() As Integer
            Dim LbNum() As Integer
            Dim LbMin() As Integer

            Dim UNBrace() As Double
            Dim XBrace() As Double
            Dim YBrace() As Double

            Dim SLength() As Double

            ' The arguments map onto GenerateUnbracedLengthsAndIndexes in order. UNBrace, SLength
            ' and YBrace receive Lb, Lx and Ly, and XBrace receives the minor moments, which that
            ' routine sets to 0.
            GenerateUnbracedLengthsAndIndexes(LB, Lb2, LbJ, LbNum, LbMin, UnbracedIndex, MywalerIndex, waleind, UNBrace, SLength, Project, FullBeamView, YBrace, XBrace)

            Dim MCont As New SteelBeamXml.BeamCheckData

            MCont.Kx = XZ
            MCont.Ky = XZ
            MCont.FlexuralCapacity = XZ
            MCont.ShearCapacity = XZ
            MCont.Eccentricity = XZ

            Dim nB As Double = XZ
            Dim nW As Double = XZ

            ' For a multiple-beam section, nW divides the demand by the beam count, and nB
            ' multiplies the single-beam result back up. For a single beam, both keep their
            ' starting value XZ.
            If msec.UseMultipleBeams Then
                nB = msec.nBeams
                nW = XZ / msec.nBeams
            End If
            ' The beam's E and Fy are taken from the selected steel material before any check is
            ' made. Fy is the first entry of Ft.
            msec.BM.E = Project.Steel(msec.SteelMatIndex).E
            msec.BM.Fy = Project.Steel(msec.SteelMatIndex).Ft(0)


            MCont.PhiFactor = DoF - msec.Beta
            MCont.IsSwayFrame = True 'So if it is not locally unbraced the allowable for compression will be reduced with length

            Dim FS As Double = GetFS_Structural(MywalerIndex, GeneralInfo)
            ' A service-level steel code replaces the structural factor with XZ, so the capacities
            ' below are then not reduced by it.
            If SteelCodes.CodeRecords(GeneralInfo.MySteelCode).IsService Then FS = XZ

            ' Because nW carries FS, the axial force and moment passed to the checker already
            ' include the factor. The capacity is then divided by FS to report an allowable value.
            nW *= FS
            Dim MYMCAP As Double
            Dim MyV As Double
            Dim LBC As Double
            ' The loop bound comes from Results.CoordX. The unbraced-length arrays are sized from
            ' Results.SpanLength, so the two arrays must have the same number of points.
            Dim ns As Integer = Results.CoordX.GetUpperBound(0)
            For jtop = 0 To ns
                MCont.Lb = UNBrace(jtop)
                MCont.Lx = SLength(jtop)
                MCont.Ly = YBrace(jtop)

                Results.RES(MywalerIndex).Lux(jtop) = SLength(jtop)
                Results.RES(MywalerIndex).Luy(jtop) = MCont.Ly
                Results.RES(MywalerIndex).Lub(jtop) = MCont.Lb
                Results.RES(MywalerIndex).FS(jtop) = FS

                Results.RES(MywalerIndex).MyXML(jtop).Add_SimpleText("Waler: " & Name)

                Results.RES(MywalerIndex).MyXML(jtop).Add_SimpleText("Waler Index: " & jtop & " Strut Index: " & MywalerIndex)
                Results.RES(MywalerIndex).MyXML(jtop).Add_SimpleText("UnBraced Length (Strong Axis): " & Math.Round(Results.CoordX(jtop), 2) & Project.GeneralInfo.Panel)
                Results.RES(MywalerIndex).MyXML(jtop).Add_SimpleText("UnBraced Length (Weak Axis): " & Math.Round(Results.CoordY(jtop), 2) & Project.GeneralInfo.Panel)
                MyV = Math.Max(Math.Abs(Results.RES(MywalerIndex).VI(jtop)), Math.Abs(Results.RES(MywalerIndex).VJ(jtop)))
                MyV = Math.Max(Math.Abs(Results.RES(MywalerIndex).VI(jtop)), Math.Abs(Results.RES(MywalerIndex).VJ(jtop)))
                ' The checker receives the axial force PJ and the moment MI, both scaled by nW,
                ' together with the minor moment XBrace(jtop) and the larger end shear. It fills
                ' MCont with the stress check and the utilization, and writes its report into the
                ' point's builder.
                MyMcap = MYBMC.Mall_SteelBeam(msec.BM, SteelCodes.CodeRecords(GeneralInfo.MySteelCode), MCont, nW * Results.RES(MywalerIndex).PJ(jtop), GeneralInfo.ProjectInfo.UnitSystem, nW * Results.RES(MywalerIndex).MI(jtop), XBrace(jtop), False, msec.SteelMatIndex, Results.RES(MywalerIndex).MyXML(jtop), MyV, GeneralInfo.ProjectInfo, LBC, Nothing)
                MyMcap = MyMcap * nB 'Convert Stress to Moment
                Results.RES(MywalerIndex).McapL(jtop) = MyMcap / FS
                Results.RES(MywalerIndex).McapR(jtop) = MyMcap / FS
                Results.RES(MywalerIndex).StressCheck(jtop) = MCont.StressCheck
                ' The moment check and the overall check take the same value, so
                ' SetMaximumStressChecks(smi) finds the same maximum for both.
                Results.RES(MywalerIndex).StressCheckM(jtop) = MCont.StressCheck
                Results.RES(MywalerIndex).VcapL(jtop) = MCont.Utilization * nB / FS
                Results.RES(MywalerIndex).VcapR(jtop) = MCont.Utilization * nB / FS
                ' The shear check is the larger end shear over VcapL when Utilization exceeds XW;
                ' otherwise it is set to XW.
                If MCont.Utilization > XW Then
                    MCont.StressCheckV = Math.Max(Math.Abs(Results.RES(MywalerIndex).VI(jtop)), Math.Abs(Results.RES(MywalerIndex).VJ(jtop))) / Results.RES(MywalerIndex).VcapL(jtop)
                Else
                    MCont.StressCheckV = XW
                End If


                Results.RES(MywalerIndex).StressCheckV(jtop) = MCont.StressCheckV


            Next


        End Sub

        ''' <summary>
        ''' Structural factor of safety of the waler at a stage: the wall's structural factor of the
        ''' design section (its own or its user soil code's), as the section's other members use.
        ''' </summary>
        Public Function GetFS_Structural(ByVal stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection) As Double
            Return section.ReturnWallFS_STR(stageIndex)
        End Function

    End Class

End Module

Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Unbraced lengths of the waler at each result point (Results.SpanLength, the station along
        ''' the waler) in a stage. The waler is braced where the struts, anchors and extended walers of
        ''' the stage meet it (their stations in XBAS, with NSTR, SEQUENZA and ELSTR as
        ''' PositionAllAStrutAnchorWalerExtendedArrays fills them); ORDER lists them by station and
        ''' BraceCount counts them. A point's unbraced length runs between the braces (or waler ends)
        ''' on either side of it; with FullLength the whole waler length is taken. The braces hold the
        ''' waler in both axes, so Lb, Lx and Ly are the same length; no load is applied across the
        ''' weak axis in the plan analysis, so its moment is 0.
        ''' </summary>
        Public Sub GenerateUnbracedLengthsAndIndexes(ByRef XBAS() As Double, ByRef NSTR() As Integer, ByRef SEQUENZA() As Integer, ByRef ELSTR() As Integer, ByRef ORDER() As Integer,
                                                     ByRef BraceCount As Integer, ByRef DesignStage As Integer, ByRef WalerIndex As Integer,
                                                     ByRef Lb() As Double, ByRef Lx() As Double, ByRef Project As CountryLookup.ProjectModel, ByVal FullLength As Boolean,
                                                     ByRef Ly() As Double, ByRef MinorMoment() As Double)
            ' The brace arrays start empty, so the positioning call fills them for this stage
            ' only.
            XBAS = Nothing : NSTR = Nothing : SEQUENZA = Nothing : ELSTR = Nothing
            Dim L As Double = ReturnLength(Project.Nodes, Project.Connectors, Project.WallPerimeters, Project.Walers, True)
            PositionAllAStrutAnchorWalerExtendedArrays(Project, DesignStage, XBAS, NSTR, SEQUENZA, WalerIndex, ELSTR, Project.Nodes, Project.Connectors, Project.WallPerimeters, Project.Walers, True, L)

            ' No braces gives BraceCount = 0, and ReDim ORDER(-1) then makes an empty array.
            BraceCount = If(XBAS Is Nothing, 0, XBAS.Length)
            ReDim ORDER(BraceCount - 1)
            For i As Integer = 0 To BraceCount - 1
                ORDER(i) = i
            Next
            If BraceCount > 1 Then
                ' The stations are sorted on a copy, so XBAS keeps its original order while ORDER
                ' receives the brace indexes in ascending station order. For example, XBAS = {7,
                ' 3} gives ORDER = {1, 0}.
                Dim keys() As Double = CType(XBAS.Clone(), Double())
                Array.Sort(keys, ORDER)
            End If

            Dim n As Integer = -1
            If Results.SpanLength IsNot Nothing Then n = Results.SpanLength.GetUpperBound(0)
            ' The length is stretched to the last result station, so a point past the computed
            ' length still lies inside the outer span.
            If n >= 0 Then L = Math.Max(L, Results.SpanLength(n))
            ' With no result points, n is -1, and all four arrays are created empty.
            ReDim Lb(n), Lx(n), Ly(n), MinorMoment(n)
            For k As Integer = 0 To n
                Dim x As Double = Results.SpanLength(k)
                Dim before As Double = 0
                Dim after As Double = L
                If Not FullLength Then
                    For j As Integer = 0 To BraceCount - 1
                        Dim p As Double = XBAS(j)
                        ' before becomes the nearest brace at or behind x, and after the nearest
                        ' brace at or ahead of x. A brace at station 0 leaves before at 0.
                        If p <= x AndAlso p > before Then before = p
                        If p >= x AndAlso p < after Then after = p
                    Next
                    ' a point at a brace takes the longer of the two spans beside it
                    If after - before < 0.000001 Then
                        ' Worked example: with L = 10 and braces at 3 and 7, a point at 3 finds
                        ' spans of 3 behind and 4 ahead. before then becomes -1 and after becomes
                        ' 3, so Lb = 4.
                        Dim prevB As Double = 0, nextB As Double = L
                        For j As Integer = 0 To BraceCount - 1
                            If XBAS(j) < x AndAlso XBAS(j) > prevB Then prevB = XBAS(j)
                            If XBAS(j) > x AndAlso XBAS(j) < nextB Then nextB = XBAS(j)
                        Next
                        before = x - Math.Max(x - prevB, nextB - x)
                        after = x
                    End If
                End If
                ' A point at 5 with braces at 3 and 7 gives Lb = 7 - 3 = 4, and a point at 1 gives
                ' 3 - 0 = 3. With FullLength, every point gets the whole length L, for example 10.
                Lb(k) = after - before
                Lx(k) = Lb(k)
                Ly(k) = Lb(k)
                MinorMoment(k) = 0
            Next
        End Sub
    End Class
End Module

Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Capacity checks of a timber waler at each result point of stage MywalerIndex, as the steel
        ''' waler's PerformCapacityChecks does them: the unbraced lengths at the point, the moment and
        ''' axial force (times the structural factor of safety) checked by the timber post analysis
        ''' of the design section's timber code (as the timber struts are checked).
        ''' </summary>
        Public Sub PerformCapacityChecksTimber(ByRef waleind As Integer, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef timber As TimberSectionLibrary.TimberSection, ByRef MywalerIndex As Integer, ByRef Project As CountryLookup.ProjectModel, ByVal FullBeamView As Boolean)
            Dim LB() As Double, Lb2() As Integer, LbJ() As Integer, LbNum() As Integer, LbMin() As Integer
            Dim UnbracedIndex As Integer = -1
            Dim UNBrace() As Double, SLength() As Double, YBrace() As Double, XBrace() As Double
            ' The unbraced-length arrays are filled the same way as for the steel checks. XBrace
            ' receives the minor moments.
            GenerateUnbracedLengthsAndIndexes(LB, Lb2, LbJ, LbNum, LbMin, UnbracedIndex, MywalerIndex, waleind, UNBrace, SLength, Project, FullBeamView, YBrace, XBrace)

            Dim FS As Double = GetFS_Structural(MywalerIndex, GeneralInfo)
            ' The timber code is selected by GeneralInfo.ConcCodeUlt. A service-level code
            ' replaces FS with XZ.
            Dim code As TimberDesignModule.TimberDesignCode = TimberDesignModule.TimberDesignCodes(GeneralInfo.ConcCodeUlt)
            If code.IsService Then FS = XZ
            Dim calculator As New TimberDesignModule.DesignCalculator
            With Results.RES(MywalerIndex)
                For k As Integer = 0 To Results.CoordX.GetUpperBound(0)
                    Dim check As New SteelBeamXml.BeamCheckData
                    check.Kx = XZ : check.Ky = XZ
                    check.FlexuralCapacity = XZ : check.ShearCapacity = XZ : check.Eccentricity = XZ
                    check.Lb = UNBrace(k) : check.Lx = SLength(k) : check.Ly = YBrace(k)
                    .Lux(k) = check.Lx : .Luy(k) = check.Ly : .Lub(k) = check.Lb : .FS(k) = FS
                    .MyXML(k).Add_SimpleText("Waler: " & Name)
                    Dim load As BeamLoadFunctions.BeamLoad
                    ' Each demand is the larger magnitude of the two ends, times FS. For example,
                    ' MI = -12 and MJ = 8 with FS = 1.5 give 18.
                    load.MomentX = Math.Max(Math.Abs(.MI(k)), Math.Abs(.MJ(k))) * FS
                    load.AxialForce = Math.Max(Math.Abs(.PI(k)), Math.Abs(.PJ(k))) * FS
                    load.ShearX = Math.Max(Math.Abs(.VI(k)), Math.Abs(.VJ(k))) * FS
                    ' The weak-axis moment is the generator's minor moment, which is 0 at every
                    ' point.
                    load.MomentY = XBrace(k)
                    ' AnalyzePost fills the check data from the section, the loads and the timber
                    ' material selected by TimbMatIndex. Its report goes into the point's builder.
                    ' The overall stress check is copied into the moment check.
                    calculator.AnalyzePost(timber, load, check, GeneralInfo.ProjectInfo, Project.StructuralMaterials(timber.TimbMatIndex), code, False, False, .MyXML(k))
                    .StressCheck(k) = check.StressCheck
                    .StressCheckM(k) = check.StressCheck
                    .StressCheckV(k) = check.StressCheckV
                Next
            End With
        End Sub

        ''' <summary>
        ''' Capacity checks of a concrete waler (its slab section SL, with the section's concrete and
        ''' rebar) at each result point of stage smi: the rectangular section's moment capacity under
        ''' the point's axial force and the slab shear capacity, against the demand times FS.
        ''' </summary>
        Public Sub PerformCapacityCheckConcrete(ByRef smi As Integer, ByRef msec As WaleSectionModule.WaleSection, ByRef Concretes() As MaterialRoutines.Material, ByRef Rebars() As MaterialRoutines.Material, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef FS As Double)
            ' The slab section's strengths are set from the chosen concrete and rebar materials
            ' before any point is checked.
            msec.SL.ConcreteDesignStrength = Concretes(msec.ConcMatIndex).Fc
            msec.SL.DesignSteelYield = Rebars(msec.RebarMatIndex).Fb
            Dim units As Integer = GeneralInfo.ProjectInfo.UnitSystem
            With Results.RES(smi)
                For k As Integer = 0 To Results.CoordX.GetUpperBound(0)
                    ' The moment keeps the sign of the end with the larger magnitude, because that
                    ' sign is passed as a flag to the moment capacity. For example, MI = -30 and
                    ' MJ = 20 give M = -30, and the flag is False.
                    Dim M As Double = If(Math.Abs(.MI(k)) >= Math.Abs(.MJ(k)), .MI(k), .MJ(k))
                    Dim P As Double = Math.Max(Math.Abs(.PI(k)), Math.Abs(.PJ(k)))
                    Dim V As Double = Math.Max(Math.Abs(.VI(k)), Math.Abs(.VJ(k)))
                    ' The moment capacity is evaluated under the axial force times FS. The shear
                    ' capacity below is evaluated with the factored moment Mu.
                    Dim Mcap As Double = SlabDesign.Mu_RectConc(msec.SL, P * FS, M >= 0, units, Code.AllowBending)
                    Dim Mu As Double = Math.Abs(M) * FS
                    Dim Vcap As Double = SlabDesign.Vconc_Cap_Slab(msec.SL, Mu, GeneralInfo.ProjectInfo)
                    .FS(k) = FS
                    .McapL(k) = Mcap / FS : .McapR(k) = Mcap / FS
                    .VcapL(k) = Vcap / FS : .VcapR(k) = Vcap / FS
                    ' Each check is demand over capacity once the capacity exceeds XW; otherwise
                    ' it is XW. For example, FS = 1.5, M = -30, V = 10, Mcap = 90 and Vcap = 50
                    ' give Mu = 45, a moment check of 0.5 and a shear check of 15 / 50 = 0.3.
                    .StressCheckM(k) = If(Mcap > XW, Mu / Mcap, XW)
                    .StressCheckV(k) = If(Vcap > XW, V * FS / Vcap, XW)
                    ' The overall check is the larger of the two, 0.5 in the example above. The
                    ' reported allowable capacities are the raw capacities divided by FS.
                    .StressCheck(k) = Math.Max(.StressCheckM(k), .StressCheckV(k))
                    .MyXML(k).Add_SimpleText("Waler: " & Name & "  Mu = " & Math.Round(Mu, 2) & "  Mcap = " & Math.Round(Mcap, 2) & "  Vcap = " & Math.Round(Vcap, 2))
                Next
            End With
        End Sub
    End Class
End Module
