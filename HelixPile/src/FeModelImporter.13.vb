Partial Friend Class FeModelImporter


    ''' <summary>
    ''' Creates FE tiebacks for the segment's rock bolts whose tag equals TiebackGeometryTag,
    ''' attaching each to the slab in FE_slabs that is nearest on the start ring. FE_slabs.Items is
    ''' read with the same index as a point of DX_RING_START.Plan.Points, so the two must be
    ''' aligned. tieback_tags is shared across calls. Each bolt added here records its Tag there, so
    ''' a later call for another ring skips it. The returned list holds only the tiebacks created in
    ''' this call.
    ''' </summary>
    Public Function GetTiebacksFEAtSlabRing(ByRef Item As ItemLineModel.ItemLineSegment, ByRef FE_slabs As RingItemSet, ByRef tieback_tags As List(Of String),
                                            ByRef DX_RING_START As TunnelData.ExtractionPerimeter, ByRef DX_RING_END As TunnelData.ExtractionPerimeter, ByVal TiebackGeometryTag As String,
                                            ByVal CrownTiebacks As Boolean) As List(Of FEtieback3D)
        ' Collects the plan points at MinXIndex and EndIndex of the start and end perimeters, in
        ' the order start-min, end-min, end-end, start-end, which walks around the four corners
        ' between the two rings.
        Dim ring_nodes As New List(Of SlabReinforcement.SlabPoint)

        ring_nodes.Add(DX_RING_START.Plan.Points(DX_RING_START.Plan.MinXIndex).Clone)
        ring_nodes.Add(DX_RING_END.Plan.Points(DX_RING_END.Plan.MinXIndex).Clone)
        ring_nodes.Add(DX_RING_END.Plan.Points(DX_RING_END.Plan.EndIndex).Clone)
        ring_nodes.Add(DX_RING_START.Plan.Points(DX_RING_START.Plan.EndIndex).Clone)

        Dim mylist As New List(Of FEtieback3D)

        ' Bolts are visited in list order, so when two bolts share a Tag, only the first one
        ' processed in any call becomes a tieback.
        For j = 0 To Item.RockBolts.Count - 1
            Dim ring_item As AnchorModule2.Anchor = Item.RockBolts(j)
            Dim tieback_tag_local As String = ring_item.TUNNEL_LINESEGTAG
            ' Crown tiebacks are matched on the calculation-item tag instead of the line-segment
            ' tag; everything after this choice is the same for both kinds.
            If CrownTiebacks Then
                tieback_tag_local = ring_item.TUNNEL_CALCITEM_TAG
            End If

            'create tieback at new slab
            If tieback_tag_local = TiebackGeometryTag Then
                ' Duplicate guard: a bolt whose Tag is already in the shared list produces
                ' nothing, even if it matches the geometry tag.
                If tieback_tags.Contains(ring_item.Tag) = False Then

                    Dim ring_start_x_new As SlabReinforcement.SlabPoint = ring_item.X_START.ToNode3D
                    ' max_index is the last valid plan-point index and is used for the wrap-around
                    ' below.
                    Dim max_index As Integer = DX_RING_START.Plan.Points.Count - 1
                    'Find closest jack point to slab new node
                    Dim index_jack As Integer = DX_RING_START.Plan.FindClosestPointIndex(ring_start_x_new)
                    Dim index_jack_minus As Integer = index_jack - 1
                    Dim index_jack_plus As Integer = index_jack + 1
                    ' The plan is treated as a closed loop: with 8 points (max_index 7),
                    ' index_jack 0 gives neighbours 7 and 1, and index_jack 7 gives neighbours 6
                    ' and 0.
                    If index_jack_minus < 0 Then
                        index_jack_minus = max_index
                    End If
                    If index_jack_plus > max_index Then
                        index_jack_plus = 0
                    End If
                    ' Measures the distances from the bolt start to both neighbours of the closest
                    ' plan point; comparing them decides on which side of that point the bolt
                    ' lies.
                    Dim dx_jack_point_1 As Double = GeometryHelpers.Node_Distance(DX_RING_START.Plan.Points(index_jack_minus), ring_start_x_new)
                    Dim dx_jack_point_2 As Double = GeometryHelpers.Node_Distance(DX_RING_START.Plan.Points(index_jack_plus), ring_start_x_new)

                    Dim b_min As Double = dx_jack_point_2
                    Dim center_node As New SlabReinforcement.SlabPoint
                    Dim closest_slab_tag As String
                    ' The slab is taken at index_jack-1 only when the previous neighbour is
                    ' strictly closer; otherwise it is taken at index_jack, and a tie also goes to
                    ' index_jack. For example, distances 2.0 before and 3.5 after pick the slab at
                    ' index_jack_minus. The next neighbour's slab index is never used.
                    If dx_jack_point_1 < b_min Then
                        closest_slab_tag = FE_slabs.Items(index_jack_minus).tag
                        center_node = GetTiebackIntersectionToFEMtunnelRingItem(ring_item, FE_slabs.Items(index_jack_minus))
                    Else
                        closest_slab_tag = FE_slabs.Items(index_jack).tag
                        center_node = GetTiebackIntersectionToFEMtunnelRingItem(ring_item, FE_slabs.Items(index_jack))
                    End If

                    ' center_node is passed as the ring node, so the tieback's first node becomes
                    ' the intersection point on the chosen slab instead of the bolt's own start.
                    Dim myTieback As FEtieback3D = GetTiebackFromTunnelBolt(ring_item, closest_slab_tag, center_node)

                    mylist.Add(myTieback)
                    tieback_tags.Add(ring_item.Tag)
                End If

            End If
        Next
        Return mylist
    End Function

    ''' <summary>
    ''' Pairs PerimeterX, PerimeterY and PerimeterZ by index up to PerimeterX's upper bound, so the
    ''' Y and Z arrays must be at least as long. An empty PerimeterX array (upper bound -1) yields
    ''' an empty list.
    ''' </summary>
    Public Function GetPerimeterNodesFromFEslab(ByRef Slab As FEslab3D) As List(Of SlabReinforcement.SlabPoint)
        Dim mylist As New List(Of SlabReinforcement.SlabPoint)
        For i = 0 To Slab.PerimeterX.GetUpperBound(0)
            Dim myNode As New SlabReinforcement.SlabPoint
            With myNode
                .X = Slab.PerimeterX(i)
                .Y = Slab.PerimeterY(i)
                .Z = Slab.PerimeterZ(i)
            End With
            mylist.Add(myNode)
        Next
        Return mylist
    End Function
    Public Function GetTiebackIntersectionToFEMtunnelRingItem(ByRef Item As AnchorModule2.Anchor, ByRef Slab As FEslab3D) As SlabReinforcement.SlabPoint
        Dim tieback_index As SlabReinforcement.SlabPoint

        Return tieback_index
    End Function
    ''' <summary>
    ''' Turns an anchor into an FE tieback with three defining nodes: the start (optionally replaced
    ''' by a ring node), an intermediate node placed along the free length, and a later node from
    ''' the anchor's own node list. Grout, cable and prestress data from the anchor are then
    ''' applied.
    ''' </summary>
    Public Function GetTiebackFromTunnelBolt(ByRef Item As AnchorModule2.Anchor, ByRef slab_tag As String, Optional ByVal DX_RING_node As SlabReinforcement.SlabPoint = Nothing)
        ' Nodes come from the anchor's own start/end computation against the project's sections,
        ' nodes, walers and wall perimeters. Index 0 is used as the start and index 1 as the next
        ' point.
        Dim Nodes As List(Of NodeTools.Node) = Item.GetStartEndNodes(Project.DesignSections, Project.Nodes, 0, Project.Walers, Project.WallPerimeters, False, Project)
        Dim Nodedummy As New NodeTools.Node(False)
        Dim NodeBetween As New SlabReinforcement.SlabPoint
        Dim pn As SlabReinforcement.SlabPoint = Nodes(0).ToNode3D
        Dim Start As SlabReinforcement.SlabPoint = Nodes(1).ToNode3D
        ' The distance passed is the larger of Lfree and a resource constant, so the intermediate
        ' node is never placed at less than that constant, even when Lfree is zero or negative.
        GeometryHelpers.Find_NodeBetweenNodes3DFull(pn, Start, Math.Max(Item.Lfree, BinaryResources.GetDouble(1)), NodeBetween, False)
        ' Inserting at index 1 shifts the former Nodes(1) and every later node up by one, so every
        ' Nodes(index) lookup below sees the shifted list.
        Nodes.Insert(1, New NodeTools.Node(False) With {.X = NodeBetween.X, .Y = NodeBetween.Y, .Z = NodeBetween.Z})
        ' The start is replaced only after NodeBetween was computed. The intermediate node
        ' therefore stays measured from the anchor's own start, not from the ring node.
        If DX_RING_node IsNot Nothing Then
            Nodes.Item(0) = DX_RING_node.ToNode
        End If

        ' The first node keeps full precision while the other two nodes are rounded to a fixed
        ' digit count. The display section is a rectangle whose two sides both equal Dfix of the
        ' anchor's slot times GeneralInfo.x. Nstages here is the class member, not a parameter.
        Dim TiebackFE As New FEtieback3D(Item.Tag, slab_tag, Nodes(0).X, Nodes(0).Y, Nodes(0).Z,
                                         Math.Round(Nodes(1).X, BinaryResources.GetInt(19)), Math.Round(Nodes(1).Y, BinaryResources.GetInt(19)), Math.Round(Nodes(1).Z, BinaryResources.GetInt(19)),
                                         Math.Round(Nodes(BinaryResources.GetInt(3)).X, BinaryResources.GetInt(19)), Math.Round(Nodes(BinaryResources.GetInt(3)).Y, BinaryResources.GetInt(19)), Math.Round(Nodes(BinaryResources.GetInt(3)).Z, BinaryResources.GetInt(19)),
                                         Item.IsActive, New Gr3D_rectangular(Project.Slots(Item.TB_Index).Dfix * Project.GeneralInfo.x, Project.Slots(Item.TB_Index).Dfix * Project.GeneralInfo.x, BinaryResources.GetDouble(8), Color.Green), Nstages)

        Dim geom_value As Double = BinaryResources.GetDouble(9)
        Dim Arm_seg As Double = BinaryResources.GetDouble(1)
        Dim Ac As Double
        Dim Lc As Double
        ' Both property getters return their values through ByRef arguments, so Ac, Lc, Ac_grout,
        ' dg and Lg are only meaningful after these calls.
        Item.GetTiebackEAFEM3D(Ac, Lc)
        Dim Ac_grout As Double, dg As Double, Lg As Double
        Item.GetTiebackEAgroutFEM3D(Ac_grout, dg, Lg)

        ' The grouted length Lg is scaled by Arm_seg for three of the arguments, and the grout
        ' area is scaled by geom_value. The second argument is derived from dg by two constant
        ' divisions.
        TiebackFE.ModifyGroutingProperties(dg, dg / BinaryResources.GetDouble(11) / BinaryResources.GetDouble(502), geom_value * Ac_grout, Arm_seg * Lg, Arm_seg * Lg, BinaryResources.GetDouble(11) * Arm_seg * Lg, BinaryResources.GetDouble(8))
        TiebackFE.ModifyCableProperties(Lc, Ac)

        ' Prestress is attached only to prestressed anchors; other tiebacks carry no installation
        ' load.
        If Item.IsPrestressed Then
            TiebackFE.AddPrestressAtInstallation(Item.Prestress)
        End If

        Return TiebackFE
    End Function
    ''' <summary>
    ''' Adds one plane load on a slab for every stage that has internal pressure within the model's
    ''' stage range. The stage flags are collected first, and the method exits without changes when
    ''' no stage qualifies.
    ''' </summary>
    Public Sub AddSurchargeForTBMpressureAtSlabForCutPerimeter(ByRef slab As FEslab3D, ByRef ExcavationStagelist As List(Of StageFunctions.Stage), ByRef Nstages As Integer, ByRef myNodenumber As Integer)
        Dim Stagelist_with_internal_pressure As List(Of StageFunctions.Stage) = StageFunctions.Stage.ReturnListOfStagesWithInternalPressure(ExcavationStagelist, Nstages)
        ' Both a Nothing and an empty stage list end the method before any node numbers are
        ' consumed.
        If Stagelist_with_internal_pressure Is Nothing Then Exit Sub
        If Stagelist_with_internal_pressure.Count = 0 Then Exit Sub
        ' activelist has Nstages+1 entries, so a stage number can be used directly as the index.
        Dim activelist(Nstages) As Boolean
        Dim InternalPressure As Double = BinaryResources.GetDouble(8)
        Dim atleast_one_stage_with_pressure As Boolean = False
        ' Stages numbered above Nstages are ignored. InternalPressure ends as the value of the
        ' last qualifying stage in list order, and that single value is used for all active
        ' stages.
        For Each myItem As StageFunctions.Stage In Stagelist_with_internal_pressure
            If myItem.StageNumber <= Nstages Then
                InternalPressure = myItem.InternalPressure
                activelist(myItem.StageNumber) = True
                atleast_one_stage_with_pressure = True
            End If
        Next
        If Not atleast_one_stage_with_pressure Then Exit Sub
        Dim perimeter_element_nodes As New List(Of FEnode3D)
        ' One node number is consumed per perimeter vertex, so the caller's counter advances by
        ' the vertex count before the surcharge itself is built.
        For k = 0 To slab.PerimeterX.GetUpperBound(0)
            myNodenumber += 1
            perimeter_element_nodes.Add(New FEnode3D(myNodenumber, slab.PerimeterX(k), slab.PerimeterY(k), slab.PerimeterZ(k), 0))
        Next
        Dim mydistributedSurcharge As FEplaneloadSoil3D = AddSurchargeForTBMpressureAtSlab(slab, InternalPressure, activelist, myNodenumber)
        Me.PlaneLoads.Add(mydistributedSurcharge)
    End Sub
    Public Function AddSurchargeForTBMpressureAtSlab(ByRef slab As FEslab3D, ByRef InternalPressure As Double, ByRef activelist As Boolean(), ByRef myNodenumber As Integer) As FEplaneloadSoil3D
        Return Nothing
    End Function

    Public Sub ImportExcavationWallSegmentWithEmbeddedBeams(ByRef Landnote As WallModel.WallSegment, ByRef NewPerimeter As WallModel.WallPerimeter, ByRef Nstages As Integer, ByRef FEnodeNumber As Integer, ByRef InputData As CountryLookup.ProjectModel, ByRef FEbeamNumber As Integer, ByRef settlementpoint_runningNr As Integer, ByRef FEplaneloadNumber As Integer)

    End Sub
    ''' <summary>
    ''' Builds an embedded FE beam for a wall section. It first obtains the section thickness and
    ''' concrete values from the default wall material and derives the area and the two inertias. It
    ''' then picks a display shape, which is an I-beam only for covered wall-type-0 sections whose
    ''' beam is large enough. Finally it creates the beam between the two locations and applies the
    ''' properties.
    ''' </summary>
    Public Function WallSectionToEmbeddedBeamElement(ByRef Wall As WallDesign.Wall, ByRef StartLocation As NodeTools.Node, ByRef EndLocation As NodeTools.Node, ByRef concMatlist As CountryLookup.ProjectModel, ByRef landnote As ProjectInfoHelper.ProjectInfo2, ByRef width As Double,
                                               ByVal bIncludeExcavationWallBars As Boolean, ByRef wallEnds As Boolean(), ByRef settlementPointName As String) As FEgenericBeam3D
        Dim Name As String = settlementPointName
        If settlementPointName <> "" Then Name = settlementPointName
        '====Part 1: Beam elements

        Dim wallWidth As Double = Wall.Width
        Dim Concrete As Double
        Dim ConcreteLabel As String
        Dim SectionLabel As String
        Dim Tab As String = ""
        Dim skin_fric As Double = BinaryResources.GetDouble(8)
        ' Concrete and ConcreteLabel are filled through ByRef arguments, and PAR_GEN_WALL_TH then
        ' depends on that Concrete value and returns the thickness t.
        SlopeStability.WINPARA_SetDefaultWallMaterial(Wall, 0, ConcreteLabel, Concrete, concMatlist.Concrete, concMatlist.Steel, 0, concMatlist.StructuralMaterials, concMatlist.RebarSteel)
        Dim t As Double = SlopeStability.PAR_GEN_WALL_TH(Wall, Concrete, landnote.UnitSystem, landnote, Tab, SectionLabel, bIncludeExcavationWallBars, 0, Nothing, concMatlist, False)
        Dim Ap As Double = t * BinaryResources.GetDouble(11)
        Dim E As Double = concMatlist.Concrete(Wall.ConcMatIndex).E
        ' Unit system 1 scales the material values by a fixed constant. Any other system scales
        ' them by landnote.Width instead.
        If landnote.UnitSystem = 1 Then
            Concrete = Concrete * BinaryResources.GetDouble(305)
            E = E * BinaryResources.GetDouble(305)
        Else
            Concrete = Concrete * landnote.Width
            E = E * landnote.Width
        End If
        ' Both inertias are derived from t and multiplied by Wall.S. The torsional value it is set
        ' equal to ii, so M below combines two equal terms.
        Dim ii As Double = t ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) * Wall.S
        Dim it As Double = ii
        Dim skin_fric_bar As Double = BinaryResources.GetDouble(286)
        '====Part 2: adapt geometry of cross-sectional shape of fem-beam element
        Dim myGraphicsSectionEmbeddedBeam
        Dim beam_d As Double, beam_b As Double
        ' Only WallType 0 can produce an I-beam display. Types 1 to 11 always get a circle of the
        ' wall width. Any other value leaves the untyped display variable as Nothing, and that
        ' Nothing is handed to the beam constructor.
        Select Case Wall.WallType
            Case 0
                If WallTypeCatalog.WallTypeClasses(Wall.WallTypeClassIndex).HasCover Then
                    ' Beam types 0, 2, 6 and 3 all read depth and flange width the same way and
                    ' widen the flange by ChannelOffset for double channels. Any other beam type
                    ' leaves both dimensions at zero.
                    Select Case Wall.Beam.Type
                        Case 0, 2, 6
                            beam_d = Wall.Beam.D
                            beam_b = Wall.Beam.bf
                            If Wall.UseDoubleChannel Then
                                beam_b += Wall.ChannelOffset
                            End If
                        Case 3
                            beam_d = Wall.Beam.D
                            beam_b = Wall.Beam.bf
                            If Wall.UseDoubleChannel Then
                                beam_b += Wall.ChannelOffset
                            End If
                    End Select
                    ' Depth and flange width are combined and scaled by landnote.Span, then
                    ' compared with the wall width after both are rounded to the same digit count.
                    ' When the beam reaches the wall width, the I-beam shape is used; otherwise a
                    ' circle is drawn. With both dimensions at zero, the I-beam branch is taken
                    ' only if the rounded wall width is zero or less.
                    If Math.Round(Math.Sqrt(beam_d ^ BinaryResources.GetDouble(11) + beam_b ^ BinaryResources.GetDouble(11)) * landnote.Span, BinaryResources.GetInt(ArgSlotFifteen)) >= Math.Round(wallWidth, BinaryResources.GetInt(ArgSlotFifteen)) Then
                        wallWidth = beam_b * landnote.Span
                        myGraphicsSectionEmbeddedBeam = New Gr3D_Ibeam(Wall.Beam.bf * landnote.Span, Wall.Beam.D * landnote.Span, Wall.Beam.tf * landnote.Span, Wall.Beam.tw * landnote.Span, width, Color.Crimson)
                    Else
                        myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
                    End If
                Else
                    myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
                End If
            Case 1
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 2
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 3
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 4
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 5
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 6
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 7
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 8
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 9
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 10
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
            Case 11
                myGraphicsSectionEmbeddedBeam = New Gr3D_Circle(wallWidth, BinaryResources.GetDouble(8), Color.LightGray)
        End Select

        Dim E_tot As Double = Concrete / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + skin_fric_bar))
        Dim M As Double = Math.Sqrt(ii ^ BinaryResources.GetDouble(11) + it ^ BinaryResources.GetDouble(11))
        '====Part 3: add beam
        Dim BeamFE As New FEgenericBeam3D(Name, 1, Math.Round(StartLocation.X, BinaryResources.GetInt(ArgSlotSeventeen)), Math.Round(StartLocation.Y, BinaryResources.GetInt(ArgSlotSeventeen)), StartLocation.Z,
                                          Math.Round(EndLocation.X, BinaryResources.GetInt(ArgSlotSeventeen)), Math.Round(EndLocation.Y, BinaryResources.GetInt(ArgSlotSeventeen)), EndLocation.Z, wallEnds, myGraphicsSectionEmbeddedBeam, True)
        With BeamFE
            .ModifyProperties(Concrete, E_tot, Ap, ii, it, M, width, BinaryResources.GetDouble(8))
        End With
        Return BeamFE
    End Function
    ''' <summary>
    ''' Only user-defined elevations are read. A stage number past the end of Zuser is clamped to
    ''' its last entry, so later stages reuse the final value. When UserZ is False, the Double
    ''' default of zero is returned.
    ''' </summary>
    Public Shared Function GetSurfaceElevationAtEdgePoint(ByRef ExcavationStage As SurfaceModel.Surface3D, ByRef EdgePoint As NodeTools.Node, ByRef StageNumber As Integer) As Double
        Dim EL_top As Double
        If ExcavationStage.UserZ = True Then
            Dim index As Integer = Math.Min(ExcavationStage.Zuser.GetUpperBound(0), StageNumber)
            EL_top = ExcavationStage.Zuser(index)
        End If

        Return EL_top
    End Function
    ''' <summary>
    ''' Returns one elevation per stage from 0 to InitialStageNumber. Inactive stages use the edge
    ''' point's initial Z. The IsActive lookup is clamped to its last entry, while the elevation
    ''' call clamps its own index.
    ''' </summary>
    Public Shared Function GetSurfaceElevationAtEdgePointStageList(ByRef ExcavationStage As SurfaceModel.Surface3D, ByRef EdgePoint As NodeTools.Node, ByRef InitialStageNumber As Integer, ByRef EdgePointInitialStage As NodeTools.Node, ByVal Correct_for_Min As Boolean) As List(Of Double)
        Dim nr_stages As Integer = ExcavationStage.IsActive.GetUpperBound(0)
        Dim myList As New List(Of Double)
        For i As Integer = 0 To InitialStageNumber
            Dim index As Integer = Math.Min(i, nr_stages)
            If ExcavationStage.IsActive(index) = True Then
                myList.Add(GetSurfaceElevationAtEdgePoint(ExcavationStage, EdgePoint, i))
            Else
                myList.Add(EdgePointInitialStage.Z)
            End If
        Next
        ' With correction on, each value is capped at the initial Z and then replaced by the
        ' running minimum, so the list never rises with stage. For example, [5, 3, 4] with initial
        ' Z 6 becomes [5, 3, 3].
        If Correct_for_Min Then
            GeometryHelpers.List_FindMIN(myList)
            For i As Integer = 0 To myList.Count - 1
                myList(i) = Math.Min(myList(i), EdgePointInitialStage.Z)
            Next
            For i = 0 To myList.Count - 1
                Dim val As Double = myList(i)
                For j As Integer = 0 To i
                    val = Math.Min(Math.Min(myList(j), EdgePointInitialStage.Z), val)
                Next
                myList(i) = Math.Min(myList(i), val)
            Next
        End If

        Return myList
    End Function
    ''' <summary>
    ''' Builds lagging plates between two beams stage by stage. Wherever either end's surface drops
    ''' from one stage to the next, a plate is made spanning from the previous elevations down to
    ''' the new ones. Each plate is active from the stage of the drop to the last stage.
    ''' </summary>
    Public Function GenerateLaggingPlateElementsBetweenBeams(ByRef ExcavationPolygon As SurfaceModel.Surface3D, ByRef Stagenumber As Integer, ByRef StartPoint As NodeTools.Node, ByRef EndPoint As NodeTools.Node,
                                                             ByRef MyTag As String, ByRef beamTag As String, myMaterial As WallDesign.UserPlate, ByVal myNodeNumber As Integer, tag As String) As List(Of FEslab3D)
        ' Both depth lists are corrected to be non-increasing, so any difference between
        ' neighbouring entries can only be a drop.
        Dim StartPointSurfaceDepths As List(Of Double) = GetSurfaceElevationAtEdgePointStageList(ExcavationPolygon, StartPoint, Stagenumber, StartPoint, True)
        Dim EndPointSurfaceDepths As List(Of Double) = GetSurfaceElevationAtEdgePointStageList(ExcavationPolygon, EndPoint, Stagenumber, EndPoint, True)
        ' With Stagenumber 0 there is no stage pair to compare, and Nothing is returned rather
        ' than an empty list.
        If StartPointSurfaceDepths.Count <= 1 Then Return Nothing
        ' dX is the full 3D edge length. It only normalises the horizontal direction vector passed
        ' to each plate.
        Dim dX As Double = Math.Sqrt((EndPoint.X - StartPoint.X) ^ BinaryResources.GetDouble(11) + (EndPoint.Y - StartPoint.Y) ^ BinaryResources.GetDouble(11) + (EndPoint.Z - StartPoint.Z) ^ BinaryResources.GetDouble(11))
        Dim cmesh As Double = BinaryResources.GetDouble(43) * Me.Project.ModelProperties.cref_Slab
        Dim myplates As New List(Of FEslab3D)
        Dim p_new_number As Integer = 0
        Dim active_plate(Stagenumber) As Boolean
        For i = 1 To StartPointSurfaceDepths.Count - 1
            ' Example: start depths [10, 8, 8] and end depths [10, 10, 7]. At stage 1 only the
            ' start drops, giving nodes start@10, end@10 and start@8. At stage 2 only the end
            ' drops, giving start@8, end@10 and end@7. A drop at both ends gives four nodes.
            If StartPointSurfaceDepths(i) < StartPointSurfaceDepths(i - 1) Or EndPointSurfaceDepths(i) < EndPointSurfaceDepths(i - 1) Then
                Dim myNodelist As New List(Of FEnode3D)
                ' myNodeNumber is passed ByVal, so these increments never reach the caller. The
                ' added lower nodes reuse the current number instead of taking a new one.
                myNodeNumber += 1
                myNodelist.Add(New FEnode3D(myNodeNumber, StartPoint.X, StartPoint.Y, StartPointSurfaceDepths(i - 1), 0))
                myNodeNumber += 1
                myNodelist.Add(New FEnode3D(myNodeNumber, EndPoint.X, EndPoint.Y, EndPointSurfaceDepths(i - 1), 0))
                If EndPointSurfaceDepths(i) < EndPointSurfaceDepths(i - 1) Then
                    myNodelist.Add(New FEnode3D(myNodeNumber, EndPoint.X, EndPoint.Y, EndPointSurfaceDepths(i), 0))
                End If
                If StartPointSurfaceDepths(i) < StartPointSurfaceDepths(i - 1) Then
                    myNodelist.Add(New FEnode3D(myNodeNumber, StartPoint.X, StartPoint.Y, StartPointSurfaceDepths(i), 0))
                End If
                p_new_number += 1
                ' A fresh array is allocated for each plate, so plates created for different
                ' stages do not share their activity flags.
                active_plate = New Boolean(Stagenumber) {}
                For j = i To Stagenumber
                    active_plate(j) = True
                Next

                Dim surfaceAxis As Double() = New Double(1) {}
                surfaceAxis(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
                ' Plates are named tag + "F" + a running count starting at 1, so names stay unique
                ' within one call.
                Dim plat As New FEslab3D(tag + "F" + CStr(p_new_number), myNodelist, myMaterial.Depth, myMaterial, cmesh, active_plate, True, surfaceAxis, New Double() {(EndPoint.X - StartPoint.X) / dX, (EndPoint.Y - StartPoint.Y) / dX})

                myplates.Add(plat)
            End If
        Next
        Return myplates
    End Function
    ''' <summary>
    ''' Builds a single four-node plate with the corners in the order bottom start, bottom end, top
    ''' end, top start. addNodenumber is ByRef and advances by four. The activity array is passed in
    ''' whole, not derived from stages.
    ''' </summary>
    Public Function GenerateLaggingPlateElementsBetweenBeamsTopToBottom(ByRef slabNumber As Integer, ByRef StartPoint As NodeTools.Node, ByRef EndPoint As NodeTools.Node, ByVal StartPointAttop As NodeTools.Node, EndPointAttop As NodeTools.Node, ByRef MyTag As String, ByRef bartag As String, myMaterial As WallDesign.UserPlate, ByRef addNodenumber As Integer, InputTextStageDescr As String, ByRef is_active As Boolean()) As FEslab3D
        Dim dX As Double = Math.Sqrt((EndPoint.X - StartPoint.X) ^ BinaryResources.GetDouble(11) + (EndPoint.Y - StartPoint.Y) ^ BinaryResources.GetDouble(11) + (EndPoint.Z - StartPoint.Z) ^ BinaryResources.GetDouble(11))
        Dim cmesh As Double = BinaryResources.GetDouble(43) * Me.Project.ModelProperties.cref_Slab
        Dim myNodelist As New List(Of FEnode3D)
        addNodenumber += 1
        myNodelist.Add(New FEnode3D(addNodenumber, StartPoint.X, StartPoint.Y, StartPoint.Z, 0))
        addNodenumber += 1
        myNodelist.Add(New FEnode3D(addNodenumber, EndPoint.X, EndPoint.Y, EndPoint.Z, 0))
        addNodenumber += 1
        myNodelist.Add(New FEnode3D(addNodenumber, EndPointAttop.X, EndPointAttop.Y, EndPointAttop.Z, 0))
        addNodenumber += 1
        myNodelist.Add(New FEnode3D(addNodenumber, StartPointAttop.X, StartPointAttop.Y, StartPointAttop.Z, 0))

        Dim surfaceAxis As Double() = New Double(1) {}
        surfaceAxis(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9)
        Return New FEslab3D(InputTextStageDescr, myNodelist, myMaterial.Depth, myMaterial, cmesh, is_active, True, surfaceAxis, New Double() {(EndPoint.X - StartPoint.X) / dX, (EndPoint.Y - StartPoint.Y) / dX})
    End Function


    ''' <summary>
    ''' The three tip values go into the first three connection arguments and the three shaft values
    ''' into the last three. For the wall type matching the resource integer, the shaft value is
    ''' replaced by the general bar value.
    ''' </summary>
    Public Sub LaggingToPileAddConnections(ByRef concBeam As FEgenericBeam3D, ByRef slab As FEslab3D, ByRef wall As WallDesign.Wall)
        Dim skin_fric_bar As Double = BinaryResources.GetDouble(407)
        Dim skin_fric_bar_shaft As Double = BinaryResources.GetDouble(ArgSlotSixteen)
        Dim skin_fric_bar_tip As Double = BinaryResources.GetDouble(313)
        If wall.WallType = BinaryResources.GetInt(3) Then skin_fric_bar_shaft = skin_fric_bar
        concBeam.addBeamToSlabConnection(slab.tag, BinaryResources.GetInt(3), skin_fric_bar_tip, skin_fric_bar_tip, skin_fric_bar_tip, skin_fric_bar_shaft, skin_fric_bar_shaft, skin_fric_bar_shaft)
    End Sub
    ''' <summary>
    ''' The counter is incremented before use, so the new node's id is one above the value passed
    ''' in, and the caller sees the advanced counter.
    ''' </summary>
    Public Sub AddNodeToPerimeterFE(ByRef perimeter_new_element_nodes As List(Of FEnode3D), ByRef GL_calc_Point As SlabReinforcement.SlabPoint, ByRef myNodeNumber As Integer, Optional ByRef layer_index As Integer = 0)
        myNodeNumber += 1
        perimeter_new_element_nodes.Add(New FEnode3D(myNodeNumber, GL_calc_Point.X, GL_calc_Point.Y, GL_calc_Point.Z, layer_index))
    End Sub
    Public Sub ImportTrains()

    End Sub

    ''' <summary>
    ''' Every node is moved to elevation EL and renumbered consecutively from myNodenumber+1,
    ''' overwriting its previous id.
    ''' </summary>
    Public Sub SetFEPerimeterELandNodeID(ByRef perimeter_element_nodes As List(Of FEnode3D), ByRef myNodenumber As Integer, ByRef EL As Double)
        For Each node As FEnode3D In perimeter_element_nodes
            node.z = EL
            myNodenumber += 1
            node.id = myNodenumber
        Next
    End Sub

    ''' <summary>
    ''' The segment normal is computed once and reused for every area load. Loads that convert to
    ''' Nothing are skipped.
    ''' </summary>
    Public Sub ImportAreaLoadsToMainWallSegment(ByRef CalcsectionPolygon As WallModel.WallSegment, ByRef plate As FEslab3D, ByRef Nstages As Integer, ByRef LandNote As SoilCodeDefaults.SoilCodeSet, ByRef FEplaneloadNumber As Integer)
        Dim normal_vector As SlabReinforcement.SlabPoint = CalcsectionPolygon.GetNormalVector(Project.Nodes, Project.Connectors)
        For Each ExcLoad As WallAreaLoadModule.WallAreaLoadItem In CalcsectionPolygon.MyAreaLoads
            Dim f As FEslabAreaload3D = ConvertDeepEX_WallAreaLoadTo3D(ExcLoad, normal_vector, plate, Nstages, LandNote, CalcsectionPolygon, FEplaneloadNumber)
            If f IsNot Nothing Then plate.arealoads.Add(f)
        Next
    End Sub
    ''' <summary>
    ''' Converts a wall area load into a slab area load with per-stage X, Y and Z components.
    ''' Full-area loads use the slab's own perimeter. Partial loads use the load's surface projected
    ''' onto the wall segment, and Nothing is returned when too few projected nodes remain.
    ''' </summary>
    Public Function ConvertDeepEX_WallAreaLoadTo3D(ByRef exc_load As WallAreaLoadModule.WallAreaLoadItem, ByRef normal_vector As SlabReinforcement.SlabPoint, ByRef m As FEslab3D, ByRef Nstages As Integer, ByRef LandNote As SoilCodeDefaults.SoilCodeSet, ByRef CalcsectionPolygon As WallModel.WallSegment, ByRef FEplaneloadNumber As Integer) As FEslabAreaload3D
        '====================only stage pressures of active stage
        Dim g(Nstages) As Boolean
        Dim exc_ANG(Nstages) As Double
        ' Pressure is evaluated only for active stages; inactive stages keep zero pressure and
        ' therefore zero load components.
        For i = 0 To Nstages
            g(i) = exc_load.Load.IsActive(i)
            If g(i) Then exc_ANG(i) = exc_load.Load.ReturnDesignPressure(i, LandNote, 1)
        Next
        Dim valx(Nstages) As Double, valy(Nstages) As Double, valz(Nstages) As Double, val(Nstages) As Double
        For i = 0 To Nstages
            ' Normal loads follow the segment normal, and other loads follow the load's own
            ' vector. Only the Z component is rounded.
            If exc_load.Load.LoadIsNormal Then
                valx(i) = exc_ANG(i) * normal_vector.X
                valy(i) = exc_ANG(i) * normal_vector.Y
                valz(i) = Math.Round(exc_ANG(i) * normal_vector.Z, BinaryResources.GetInt(ArgSlotFifteen))
            Else
                valx(i) = exc_ANG(i) * exc_load.Load.LoadVector.X
                valy(i) = exc_ANG(i) * exc_load.Load.LoadVector.Y
                valz(i) = Math.Round(exc_ANG(i) * exc_load.Load.LoadVector.Z, BinaryResources.GetInt(ArgSlotFifteen))
            End If
        Next

        If exc_load.Load.IsFullAreaLoad = True Then
            Dim perimeter As List(Of FEnode3D) = m.getPerimeter
            ' val is never filled, so zeros are passed for the three remaining component arrays in
            ' both constructor calls.
            Return New FEslabAreaload3D(perimeter, valx, valy, valz, val, val, val, g, m.meshTriangles, m.MeshRefinement)
        Else
            Dim loadperimeter As New List(Of FEnode3D)
            ' FEplaneloadNumber is passed in as the node-id counter, so it advances by one for
            ' every surface point of the load.
            loadperimeter = ReturnAreaLoadProjectionNodesToWallSegment(CalcsectionPolygon, exc_load, FEplaneloadNumber)
            If loadperimeter.Count > BinaryResources.GetInt(3) Then
                Return New FEslabAreaload3D(loadperimeter, valx, valy, valz, val, val, val, g, m.MeshRefinement)
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps each 2D point of the load surface onto the wall segment. The point's X is the distance
    ''' along the wall from the start vertex in the segment's direction, and its Y becomes the
    ''' elevation. For example, point (3, -2) starts at p1 with Z -2 and is then offset by 3 at the
    ''' segment angle.
    ''' </summary>
    Public Function ReturnAreaLoadProjectionNodesToWallSegment(ByRef CalcsectionPolygon As WallModel.WallSegment, ByRef MyExcLoad As WallAreaLoadModule.WallAreaLoadItem, ByRef myNodeNumber As Integer) As List(Of FEnode3D)
        Dim myNodelist As New List(Of FEnode3D)
        Dim p1 As NodeTools.Node = CalcsectionPolygon.GetStartVertexDX(Project.Nodes, Project.Connectors)
        Dim p2 As NodeTools.Node = CalcsectionPolygon.GetEndVertexDX(Project.Nodes, Project.Connectors)
        Dim ang As Double = GeometryHelpers.FindAnglefromX(p1, p2)
        Dim pp As GraphDrawing2.DataPoint() = MyExcLoad.Load.Surface.Points
        For Each item As GraphDrawing2.DataPoint In pp
            myNodeNumber += 1
            Dim myLocation As New SlabReinforcement.SlabPoint
            Dim myLocation2 As New SlabReinforcement.SlabPoint
            myLocation.X = p1.X
            myLocation.Y = p1.Y
            myLocation.Z = item.Y
            myLocation2 = myLocation.OffsetNode(item.X, ang, BinaryResources.GetDouble(8))
            Dim mynode As New FEnode3D(myNodeNumber, myLocation2.X, myLocation2.Y, myLocation2.Z, 0)
            myNodelist.Add(mynode)
        Next
        Return myNodelist
    End Function
End Class
