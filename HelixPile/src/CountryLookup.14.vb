Imports ObbeNiaMark2.Dtm

Partial Friend Module CountryLookup

    Partial Public Class ProjectModel

        ' Indexes of the borings inside the plan view's zoomed limits (GenerateBoringsVisible), drawn by DrawPlanBorings.
        Public VisibleBorings As New List(Of Integer)
        ' Indexes of the 3D anchors inside the plan view's limits (GenerateListOfAnchors3DwithinViewLimits), drawn by DrawPlan_3DAnchors.
        Public VisibleAnchors As New List(Of Integer)
        ' Item lists that ItemDelete removes from (its item types 14, 15 and 16). No file fills them or
        ' names their items' class beyond the bridge model, so the structural items stay untyped.
        Friend Bridges As New List(Of BridgeModel)
        Public StructuralItems3D As New List(Of Object)
        Public StructuralItems2D As New List(Of Object)
        ' Masonry sections (the support form's section type 8); no masonry section class stands in any file,
        ' and nothing fills the list: its items are read for their Name.
        Public MasonrySectionList As New List(Of Object)
        ' Metric range (MPa) of a concrete strength that CheckPileSectionsForStrengthConsistencyMetric accepts,
        ' as it accepts steel at 200000 / 400 MPa. Guess: the names read as 3.50 and 70 MPa.
        Private Const DefaultConcreteStrength_Fc_350 As Double = 3.5
        Private Const label_9_9_1_Fc_70 As Double = 70.0

        ''' <summary>
        ''' Shared, so it works only through the model passed as X, and it reads only
        ''' TopoSurfaces(0), which must exist once the list is set. If that surface has no point
        ''' set, every node's Chainage takes the surface's single Z. Otherwise a DTM is built from
        ''' the points, and each node's Chainage becomes the elevation interpolated at its plan X
        ''' and Y. A node that falls in no triangle keeps the Chainage it already had.
        ''' </summary>
        Public Shared Sub SetTopoElevationsOnAlignmentNodeList(ByRef nodeItems As List(Of AlignmentModule.AlignmentPoint), ByRef X As ProjectModel)
            If X.TopoSurfaces IsNot Nothing Then
                If X.TopoSurfaces(0).TopoPoints Is Nothing Then
                    For Each node As AlignmentModule.AlignmentPoint In nodeItems
                        node.Chainage = X.TopoSurfaces(0).Z
                    Next
                ElseIf X.TopoSurfaces(0).TopoPoints.Points Is Nothing Then
                    For Each node As AlignmentModule.AlignmentPoint In nodeItems
                        node.Chainage = X.TopoSurfaces(0).Z
                    Next
                Else
                    ' The steps must run in this order, Initialize, then import, then Triangulate,
                    ' because the triangle search below needs the finished triangulation.
                    Dim dtm As New sDtm()
                    dtm.Initialize()
                    dtm.importFromTopoPoints(X.TopoSurfaces(0).TopoPoints.Points)
                    dtm.Triangulate()

                    If nodeItems.Count > 0 Then
                        For Each node As AlignmentModule.AlignmentPoint In nodeItems
                            Dim nodeV As New sDtmVertexL()
                            nodeV.x = node.Point.X
                            nodeV.y = node.Point.Y
                            ' Only the plan position is set on the probe vertex. The search is
                            ' bounded by the DTM's own VertexSearchRange, and a Nothing or empty
                            ' result leaves the node unchanged.
                            Dim triangleL As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(nodeV, True, dtm.VertexSearchRange)
                            If triangleL IsNot Nothing Then
                                If triangleL.Count > 0 Then
                                    ' When the point lies on a shared edge and more than one
                                    ' triangle comes back, the first triangle's id decides the
                                    ' elevation.
                                    Dim newZ As Double = dtm.InterpolatePointElevationInTriangle(nodeV.x, nodeV.y, triangleL(0).id)
                                    node.Chainage = newZ
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' The list gets a new Node built with the True constructor from only X, Y, Z and Name, not
        ''' newNd itself. Any other property of the argument is not carried over, and later edits to
        ''' newNd do not reach the stored node.
        ''' </summary>
        Public Sub AddNode(ByRef newNd As NodeTools.Node)
            Nodes.Add(New NodeTools.Node(True) With {.X = newNd.X, .Y = newNd.Y, .Z = newNd.Z, .Name = newNd.Name})
        End Sub
        ''' <summary>
        ''' Same as the Node overload, for a slab point: the four values go into a fresh project
        ''' node.
        ''' </summary>
        Public Sub AddNode(ByRef newNd As SlabReinforcement.SlabPoint)
            Nodes.Add(New NodeTools.Node(True) With {.X = newNd.X, .Y = newNd.Y, .Z = newNd.Z, .Name = newNd.Name})
        End Sub
        ''' <summary>
        ''' Returns the largest upper bound, not the largest length, found across the per-stage
        ''' arrays of connectors, wall perimeters, anchors, struts, slabs and topo surfaces, and
        ''' also the item line groups' own count. For example, an IsActive array holding stages 0..4
        ''' contributes 4. An empty model returns 0.
        ''' </summary>
        Function MaxNumberOfStages() As Integer
            Dim i As Integer

            Dim MaxL1 As Integer = 0

            ' Each collection has its own Try, so a Nothing list or array stops only that
            ' collection's loop. The maximum found before the throw is kept, and the other
            ' collections are still scanned.
            Try
                For i = 0 To Connectors.Count - 1
                    MaxL1 = Math.Max(MaxL1, Connectors(i).Z.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try

            Try
                For i = 0 To WallPerimeters.Count - 1
                    MaxL1 = Math.Max(MaxL1, WallPerimeters(i).IsActive.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try

            Try
                For i = 0 To Anchors.Count - 1
                    MaxL1 = Math.Max(MaxL1, Anchors(i).IsActive.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try

            Try
                For i = 0 To Struts.Count - 1
                    MaxL1 = Math.Max(MaxL1, Struts(i).IsActive.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try
            Try
                ' DesignSectionLinks holds the slabs, so it is walked as SlabHelpers.Slab items.
                For Each slabItem As SlabHelpers.Slab In DesignSectionLinks
                    MaxL1 = Math.Max(MaxL1, slabItem.IsActive.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try
            Try
                For i = 0 To TopoSurfaces.Count - 1
                    MaxL1 = Math.Max(MaxL1, TopoSurfaces(i).IsActive.GetUpperBound(0))
                Next
            Catch ex As Exception

            End Try
            Try
                MaxL1 = Math.Max(ItemLineModel.ConstructionItem.ReturnMaxNumberOfStages(ItemLineGroups), MaxL1)
            Catch ex As Exception

            End Try
            Return MaxL1
        End Function
        ''' <summary>
        ''' Deletes one item by type code and then brings dependent indexes back in line. Original
        ''' index arrays are captured first. The chosen collection is changed next, and
        ''' Examine3D_Items then reconciles against those originals whenever passFrom is still True.
        ''' That holds for every code except 2, perimeters. A code with no Case, such as 9, removes
        ''' nothing but still runs the reconcile. Each phase swallows its exceptions, so an
        ''' out-of-range index simply leaves that phase undone.
        ''' </summary>
        Public Sub ItemDelete(ByRef itemTypeIndex As Integer, ByRef itemIndex As Integer)
            Dim passFrom As Boolean

            passFrom = True
            Dim origIndexWP() As Integer
            Dim origIndexWS() As Integer
            Dim origIndexStr() As Integer
            Dim origIndexSteelCon() As Integer
            Dim origOrdering() As Integer
            Dim origIndexSlabs() As Integer

            ' This snapshot has to come before any RemoveAt, because removal shifts the positions
            ' that Examine3D_Items compares against.
            Examine3D_PassOriginalIndexes(origIndexWP, origIndexWS,
                                         origIndexStr, origOrdering,
                origIndexSteelCon, origIndexSlabs)
            Try
                Select Case itemTypeIndex

                    Case 0 'project nodes
                        ' The node's TAG is read while the node is still in the list. The last
                        ' argument is True for project nodes and False for connectors (case 1);
                        ' both then refresh nodes before everything else.
                        DeletedNodeProject3D(itemIndex, Nodes(itemIndex).TAG, True)
                        passFrom = True

                        UpdateNodesInModel()
                        UpdateAllInModel()
                    Case 1
                        DeletedNodeProject3D(itemIndex, Connectors(itemIndex).TAG, False)
                        passFrom = True

                        UpdateNodesInModel()
                        UpdateAllInModel()
                    Case 2
                        ' Perimeters are not reconciled through Examine3D_Items. Item perimeter
                        ' indexes are rebuilt from tags instead, and wall perimeters are shifted
                        ' in the last block of this method.
                        Perimeters2.Perimeter.Delete_Perimeter(Perimeters, itemIndex)
                        passFrom = False
                        SetItemPerimeterIndexesFromTags()
                        RESET_3D_LEVELS()
                    Case 3
                        ' Types 3 and 10 to 16 are plain removals, and no dependent item is
                        ' touched here.
                        TopoSurfaces.RemoveAt(itemIndex)
                    Case 4
                        Try
                            ' Items tied to segment indexes 1 through SEGS.Count - 1 are removed
                            ' before the perimeter itself, and then ledgers left without a strut
                            ' or waler are dropped. This part has its own Try, so the perimeter is
                            ' still deleted if it throws.
                            For segIndx As Integer = 1 To WallPerimeters(itemIndex).SEGS.Count - 1
                                WallPerimeters(itemIndex).RemoveItemsRelatedToSegmentIndex(segIndx, itemIndex, Me)
                            Next
                            RemoveNonConnectedSteelConnections()
                        Catch ex As Exception

                        End Try
                        Delete_WallPerimeter3D(WallPerimeters, itemIndex)
                        ' Walers on later perimeters follow the RemoveAt. Deleting perimeter 2
                        ' turns a WP_Index of 5 into 4, while a waler with WP_Index 2 keeps that
                        ' value.
                        For Each wls As WalerAnalysis.Waler In Walers
                            If wls.WP_Index > itemIndex Then wls.WP_Index -= 1
                        Next
                        UpdateWallPerimetersInModel()
                        RESET_3D_LEVELS()
                    Case 5
                        ' Anchors and struts hanging on the wale go first, then the wale segment,
                        ' then any ledger that lost its strut or waler.
                        WalerAnalysis.Waler.DeleteItemsConnectedToWaleIndex(itemIndex, Anchors, Struts, True, Me)
                        WalerAnalysis.Waler.Delete_WaleSegment3D(Walers, itemIndex, True, Me)
                        RemoveNonConnectedSteelConnections()

                        passFrom = True
                        UpdateWaleSegmentsInModel()
                        RESET_3D_LEVELS()
                    Case 6
                        AnchorModule2.Delete_Anchor3D(Anchors, itemIndex)
                        UpdateSupportsInModel(True)
                        RESET_3D_LEVELS()
                    Case 7
                        StrutHelpers.Delete_Strut3D(Struts, itemIndex, True, Me)
                        UpdateSupportsInModel(True)
                        RESET_3D_LEVELS()
                    Case 8
                        SlabHelpers.Delete_Slab3D(DesignSectionLinks, itemIndex)
                        UpdateSupportsInModel(True)
                        RESET_3D_LEVELS()
                    Case 10
                        BasementWalls.RemoveAt(itemIndex)
                    Case 11
                        SecondaryPerimeters.RemoveAt(itemIndex)
                    Case 12
                        Excavations.RemoveAt(itemIndex)
                    Case 13
                        Pads.RemoveAt(itemIndex)
                    Case 14
                        Bridges.RemoveAt(itemIndex)
                    Case 15
                        StructuralItems3D.RemoveAt(itemIndex)
                    Case 16
                        StructuralItems2D.RemoveAt(itemIndex)
                End Select
            Catch ex As Exception

            End Try
            Try
                If passFrom Then
                    Examine3D_Items(Nodes, Connectors, origIndexWP, origIndexWS, origIndexStr,
                       origIndexSteelCon, origOrdering, origIndexSlabs,
                    Perimeters, TopoSurfaces, Struts, WallPerimeters, Walers, True, True)
                End If
            Catch ex As Exception

            End Try

            Try
                Select Case itemTypeIndex
                    ' After a perimeter is deleted, wall perimeters that point past it shift down
                    ' by one. Any with a PER_Index below zero is then removed, walking backwards
                    ' so that each RemoveAt leaves the indexes still to be visited unchanged.
                    Case 2

                        For Each wls As WallModel.WallPerimeter In WallPerimeters
                            If wls.PER_Index > itemIndex Then wls.PER_Index -= 1
                        Next

                        For i As Integer = WallPerimeters.Count - 1 To 0 Step -1
                            If WallPerimeters(i).PER_Index < 0 Then WallPerimeters.RemoveAt(i)
                        Next
                End Select
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' A ledger is kept only while its strut-side tag resolves and its WALER_TAG resolves among
        ''' Walers. The strut-side tag is looked up in Struts when STRUT_TAG_TYPE is 0 and in Walers
        ''' when it is 1; any other type skips that lookup. Continue For adds each index at most
        ''' once, in ascending order.
        ''' </summary>
        Public Sub RemoveNonConnectedSteelConnections()
            If Ledgers.Count = 0 Then Exit Sub
            Dim selectionIndexes As New List(Of Integer)
            For i As Integer = 0 To Ledgers.Count - 1
                Dim currItm As ConnectionLayout.SteelConnection = Ledgers(i)
                Select Case currItm.STRUT_TAG_TYPE
                    Case 0
                        If StrutHelpers.Strut.ReturnFromTag(Struts, currItm.STRUT_TAG) Is Nothing Then
                            selectionIndexes.Add(i)
                            Continue For
                        End If
                    Case 1
                        If WalerAnalysis.Waler.ReturnFromTag(Walers, currItm.STRUT_TAG) Is Nothing Then
                            selectionIndexes.Add(i)
                            Continue For
                        End If
                End Select
                If WalerAnalysis.Waler.ReturnFromTag(Walers, currItm.WALER_TAG) Is Nothing Then
                    selectionIndexes.Add(i)
                    Continue For
                End If
            Next
            If selectionIndexes.Count > 0 Then
                ' Removal runs from the highest collected index down, so earlier removals never
                ' shift an index still waiting.
                For i As Integer = selectionIndexes.Count - 1 To 0 Step -1
                    Ledgers.RemoveAt(selectionIndexes(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes splays (GENERALTYPE 2) whose end tag matches the removed strut, and
        ''' strut-to-strut members (type 3) whose start or end tag matches. Only direct references
        ''' are removed; a strut that pointed at one of these removed struts is not followed. The
        ''' backwards walk keeps RemoveAt from skipping the next strut.
        ''' </summary>
        Public Sub RemoveNonConnectedStrutSplaysAndStrutsToStruts(ByRef removedStrutTAG As String)

            For i As Integer = Struts.Count - 1 To 0 Step -1
                Select Case Struts(i).GENERALTYPE
                    Case 2 'splay
                        If Struts(i).EndConnectionItemTag = removedStrutTAG Then
                            Struts.RemoveAt(i)
                            Continue For
                        End If
                    Case 3 'strut to strut
                        If Struts(i).EndConnectionItemTag = removedStrutTAG Then
                            Struts.RemoveAt(i)
                        ElseIf Struts(i).StartConnectionItemTag = removedStrutTAG Then
                            Struts.RemoveAt(i)
                        End If
                End Select

            Next
        End Sub

        ''' <summary>
        ''' Each tag generator advances its counter before formatting. A counter at 4 therefore
        ''' yields "EMB_5", and a generated number is never handed out twice unless the counter is
        ''' lowered elsewhere.
        ''' </summary>
        Public Function GetNextEmbankmentTemplateTag() As String
            EmbankmentTemplateTAG_counter += 1
            Return "EMB_" & CStr(EmbankmentTemplateTAG_counter)
        End Function
        Public Function GetNextSubwayLineTemplateTag() As String
            SubwayLineTemplateTAG_counter += 1
            Return "SWY_" & CStr(SubwayLineTemplateTAG_counter)
        End Function
        ''' <summary>
        ''' The counter here is the RowIndex field, so any other code that changes RowIndex also
        ''' changes which utility number comes next.
        ''' </summary>
        Public Function GetNextUtilityQuickTemplateTag() As String
            RowIndex += 1
            Return "UTL_" & CStr(RowIndex)
        End Function
        Public Function GetNextBasementWallTemplateTag() As String
            BasementWallTemplateTAG_counter += 1
            Return "BSM-WALL_" & CStr(BasementWallTemplateTAG_counter)
        End Function

        ''' <summary>
        ''' ViewIndex serves as the counter, with the same sharing as RowIndex above.
        ''' </summary>
        Public Function GetNextSupportElement3DTag() As String
            ViewIndex += 1
            Return "SUPPORT3D_" & CStr(ViewIndex)
        End Function
        Public Function GetNextTunnelBoltTag() As String
            TunnelBoltTAG_counter += 1
            Return "TUNBOLT_" & CStr(TunnelBoltTAG_counter)
        End Function
        ''' <summary>
        ''' Ranks borings by plan distance only (X, Y) and returns at most maxBoringCount indexes,
        ''' nearest first. Index 0 of Borings is never a candidate, so a list with one or no entries
        ''' gives an empty result. For example, borings 1, 2 and 3 at distances 5, 2 and 9 with a
        ''' limit of 2: the first pass swaps to 2, 1, 3, nothing else moves, and truncation returns
        ''' 2, 1.
        ''' </summary>
        Public Function GetBoringListClosest(ByRef X As Double, ByRef Y As Double, Optional ByRef maxBoringCount As Integer = 3) As List(Of Integer)
            Dim indexes_out As New List(Of Integer)
            Dim distances_out As New List(Of Double)

            For i As Integer = 1 To Borings.Count - 1
                distances_out.Add(Math.Sqrt((X - Borings(i).X) ^ 2 + (Y - Borings(i).Y) ^ 2))
                indexes_out.Add(i)
            Next

            ' This exchange sort swaps the index list and the distance list together, so the two
            ' stay paired throughout.
            For i As Integer = 0 To indexes_out.Count - 2
                For j As Integer = i + 1 To indexes_out.Count - 1
                    If distances_out(j) < distances_out(i) Then

                        GeometryHelpers.SwapValues(indexes_out(i), indexes_out(j))
                        GeometryHelpers.SwapValues(distances_out(i), distances_out(j))

                    End If
                Next
            Next
            If indexes_out.Count > maxBoringCount Then
                indexes_out.RemoveRange(maxBoringCount, indexes_out.Count - maxBoringCount)
            End If
            Return indexes_out

        End Function

        ''' <summary>
        ''' Takes the single nearest boring and works on a clone, so the surface adjustment never
        ''' alters the boring stored in Borings. Only when fem3DIndex is above 1 is the clone
        ''' shifted to the surface elevation at X, Y. The result is Nothing when there is no boring
        ''' beyond index 0.
        ''' </summary>
        Public Function GetBoringAtFEM3D(ByRef X As Double, ByRef Y As Double, ByRef fem3DIndex As Integer) As BoringHelpers.Boring
            Dim indexes_out As New List(Of Integer)

            indexes_out = GetBoringListClosest(X, Y, 1)

            If indexes_out Is Nothing OrElse indexes_out.Count <= 0 Then
                GetBoringAtFEM3D = Nothing
            Else
                Dim newBoring As BoringHelpers.Boring = Borings(indexes_out(0)).Clone(True, True)
                If fem3DIndex > 1 Then
                    Dim zSurf As Double = GetSurfaceElevation(X, Y, fem3DIndex)
                    newBoring.AdjustBoringForSurfaceElevation(zSurf)
                End If
                GetBoringAtFEM3D = newBoring
            End If

        End Function
        ''' <summary>
        ''' Returns True when any section or material is outside the metric ranges and defaults were
        ''' applied. A beam whose E lies outside 190000..210000, for example 150000, is first set to
        ''' 200000 and 400, and that alone sets changesMade. Any such flag resets the defaults and
        ''' then overwrites every beam again with Steel(1).
        ''' </summary>
        Function CheckPileSectionsForStrengthConsistencyMetric(ByRef newFEM_Stage_index As Integer) As Boolean
            Dim EsteelLB_MPa As Double = 200000.0
            Dim steelFy_LB_MPa As Double = 400
            Dim changesMade As Boolean = False
            Dim frobj As Object
            Dim stsec As BeamElement
            For Each frobj In NonHelicalSections
                If frobj IsNot Nothing Then
                    If TypeOf frobj Is BeamElement Then
                        stsec = frobj
                        If stsec.Beam.E < 0.95 * EsteelLB_MPa _
                Or stsec.Beam.E > 1.05 * EsteelLB_MPa Then
                            stsec.Beam.E = EsteelLB_MPa
                            stsec.Beam.Fy = steelFy_LB_MPa
                            stsec.ParametrizationConcreteSection()
                            changesMade = True
                        End If
                    End If
                End If
            Next
            For Each concM As MaterialRoutines.Material In Concrete
                ' The accepted concrete Fc band is 3.325 to 73.5, that is 0.95 times the lower
                ' constant and 1.05 times the upper one. The first value outside it is enough, so
                ' the loop exits there.
                If concM.Fc < 0.95 * DefaultConcreteStrength_Fc_350 _
           Or concM.Fc > 1.05 * label_9_9_1_Fc_70 Then
                    changesMade = True : Exit For
                End If
            Next
            For Each concM As MaterialRoutines.Material In StructuralMaterials
                If concM.Fb < 0.95 _
           Or concM.Fb > 1.05 * label_9_9_1_Fc_70 Then
                    changesMade = True : Exit For
                End If
            Next
            If changesMade Then
                ' Material set 2 is loaded into the model first, so Steel(1) below already holds
                ' the new default steel.
                MaterialRoutines.SetDefaultMaterials(2, Me)

                For Each frobj In NonHelicalSections
                    If frobj IsNot Nothing Then
                        If TypeOf frobj Is BeamElement Then
                            stsec = frobj
                            stsec.Beam.E = Steel(1).E
                            stsec.Beam.Fy = Steel(1).Fb
                            stsec.ParametrizationConcreteSection()
                        End If
                    End If
                Next
                ' Every section is reparametrized against the new materials. A non-beam section
                ' takes part only if its type exposes a public ParametrizationConcreteSection,
                ' which is called through reflection with no arguments.
                For Each frobj In NonHelicalSections
                    If frobj IsNot Nothing Then
                        If TypeOf frobj Is BeamElement Then
                            stsec = frobj
                            stsec.ParametrizationConcreteSection()
                        ElseIf frobj.GetType.GetMethod("ParametrizationConcreteSection") IsNot Nothing Then
                            frobj.GetType.GetMethod("ParametrizationConcreteSection").Invoke(frobj, Nothing)
                        End If
                    End If
                Next
            End If
            Return changesMade
        End Function
        ''' <summary>
        ''' Only the Struts list is walked. Each strut recomputes its draw nodes and waler angles
        ''' from the current nodes, wall perimeters and walers.
        ''' </summary>
        Public Sub ResetStrutAnchorWalerDrawNodes()

            For Each Str As StrutHelpers.Strut In Struts
                Str.SetDrawNodesAndWalerAngles(Nodes, WallPerimeters, Walers, True, Me, True, True)
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds every per-category list of visible indexes for one stage and zoom window. The
        ''' cut elevation zt is the stage's entry in ElevationList, clamped to its last entry: stage
        ''' 7 with four elevations uses ElevationList(3). It falls back to the lowest 3D level when
        ''' the list is empty or the stage is negative. That zt feeds the wale, steel-connection and
        ''' anchor filters.
        ''' </summary>
        Public Sub GenerateListOf3DviewItemsLimits(ByVal FEM_STAGE As Integer, ByRef zoomedLimits As GraphDrawing2.GraphSettings)

            Dim MaxFEM_Stage As Integer = Math.Min(FEM_STAGE,
                                                   ElevationList.Count - 1)
            Dim zt As Double
            If MaxFEM_Stage >= 0 Then
                zt = ElevationList(MaxFEM_Stage)
            Else
                zt = Return_3D_LowestLevel(FEM_STAGE, Walers, Anchors)
            End If

            IndexListA = GenerateListOfStruts3DwithinViewLimits(FEM_STAGE, zoomedLimits)


            StructureIndices = GenerateListOfWaleSegments3DwithinViewLimits(FEM_STAGE, zoomedLimits, zt)
            IndexListD = GenerateListOfSteelConnection3DwithinViewLimits(FEM_STAGE, zoomedLimits, zt)

            Anchors3DvisibleIndexes = GenerateListOfAnchors3DwithinViewLimits(FEM_STAGE, zoomedLimits, zt)

            Flags = GenerateListOfWallPerimetersViewLimits(FEM_STAGE, zoomedLimits)

            UtilityLines3DvisibleIndexes = GenerateUtilityNetworksVisibleItems(FEM_STAGE, zoomedLimits, ItemLineGroups)

            ' The same filter runs over DamageProfiles and then over Alignments, so each result
            ' indexes the list it was given.
            SubwayLinesPart1_3DvisibleIndexes =
                       GenerateSubwayLinesNetworkVisibleItems(FEM_STAGE, zoomedLimits, DamageProfiles)

            SubwayLinesPart2_3DvisibleIndexes =
                GenerateSubwayLinesNetworkVisibleItems(FEM_STAGE, zoomedLimits, Alignments)


            Boring3DvisibleIndexes = GenerateBoringsVisible(zoomedLimits, Borings)

            ' Settlement and candidate-station lists are rebuilt only under their switches;
            ' otherwise they keep whatever they held before.
            If Settlements.SettlementCollection.DrawMode > 0 Then
                Settlements.ScaleOffsets.ActiveIndices = GenerateSettlementPTSvisible(FEM_STAGE, zoomedLimits, Settlements.ScaleOffsets)
            End If

            If StationPlanning.StationSettings.UseDefaults Then
                Candidate3DvisibleIndexes = GenerateListOfVisibleCandidateStations(zoomedLimits, StationSettings)
            End If
        End Sub
        ''' <summary>
        ''' Returns Nothing, not an empty list, when data is missing, so callers must handle
        ''' Nothing. Otherwise it returns the indexes of points from one stage whose plan position
        ''' is inside the limits. The stage is clamped to the last one stored: stage 5 with three
        ''' stages reads stage 2.
        ''' </summary>
        Public Function GenerateSettlementPTSvisible(ByRef FEM_STAGE As Integer,
                                                     ByRef zoomedLimits As GraphDrawing2.GraphSettings,
                                                     ByRef SdtmProps As Settlements.SettlementCollection) As List(Of Integer)
            If SdtmProps Is Nothing Then Return Nothing
            If SdtmProps.Settlements Is Nothing Then Return Nothing
            If SdtmProps.Settlements.Count = 0 Then Return Nothing

            Dim ActiveStage As Integer
            ActiveStage = Math.Min(SdtmProps.Settlements.Count - 1, FEM_STAGE)
            If ActiveStage < 0 Then Return Nothing

            Dim valueItem_3D As Settlements.StageSettlement = SdtmProps.Settlements(ActiveStage)
            If valueItem_3D Is Nothing Then Return Nothing
            If valueItem_3D.Points Is Nothing Then Return Nothing

            Dim SegPt3 As New List(Of Integer)
            For j As Integer = 0 To valueItem_3D.Points.Count - 1
                ' The point is wrapped as a SlabPoint with only X and Y set, because PointIsWithin
                ' takes that type.
                If PointIsWithin(zoomedLimits, New SlabReinforcement.SlabPoint With {.X = valueItem_3D.Points(j).x, .Y = valueItem_3D.Points(j).y}) Then
                    SegPt3.Add(j)
                End If
            Next
            Return SegPt3
        End Function
        ''' <summary>
        ''' The Borings parameter hides the field of the same name. As in GetBoringListClosest,
        ''' index 0 is never tested.
        ''' </summary>
        Public Function GenerateBoringsVisible(ByRef zoomedLimits As GraphDrawing2.GraphSettings,
                                               ByRef Borings As List(Of BoringHelpers.Boring)) As List(Of Integer)
            Dim VisibleItems As New List(Of Integer)
            For i As Integer = 1 To Borings.Count - 1
                If PointIsWithin(zoomedLimits, New SlabReinforcement.SlabPoint With {.X = Borings(i).X, .Y = Borings(i).Y}) Then
                    VisibleItems.Add(i)
                End If
            Next
            GenerateBoringsVisible = VisibleItems
        End Function

        ''' <summary>
        ''' Unlike the settlement filter, this returns an empty list for Nothing or empty input. An
        ''' alignment's index is included when SubwayLineNetworkIsVisible accepts it for the stage
        ''' and limits.
        ''' </summary>
        Public Function GenerateSubwayLinesNetworkVisibleItems(ByRef FEM_STAGE As Integer,
                                                              ByRef zoomedLimits As GraphDrawing2.GraphSettings,
                                                              ByRef SubwayLine_Part As List(Of AlignmentModule.Alignment)) As List(Of Integer)
            Dim today_visibleIndexes As New List(Of Integer)
            If SubwayLine_Part Is Nothing Then Return today_visibleIndexes
            If SubwayLine_Part.Count = 0 Then Return today_visibleIndexes
            For i As Integer = 0 To SubwayLine_Part.Count - 1
                If SubwayLineNetworkIsVisible(FEM_STAGE, zoomedLimits, SubwayLine_Part(i)) Then today_visibleIndexes.Add(i)
            Next
            Return today_visibleIndexes
        End Function

    End Class

End Module
