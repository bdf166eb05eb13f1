Imports System.Drawing
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Builds a circular tunnel lining from consecutive line points. For each point pair and lining
    ''' segment index it resolves per-stage activity. When the segment has cuts and IsCut holds, it
    ''' builds a ring of slabs on a cylinder, TBM surcharge loads on the ring slabs and front face,
    ''' and an excavation volume. After the loops it connects consecutive rings, moves all ring
    ''' slabs to Slabs3, turns rock bolts into tiebacks per ring and adds the excavation volumes to
    ''' ExcavationVolumes. Start bounds, strides and flag values come from BinaryResources.
    ''' </summary>
    Public Sub GenerateTunnelCircularSequence(ByRef AllItemLinePts As List(Of ItemLineModel.ItemLinePoint), IsCut As Boolean, ByVal Num_Of_Stages As Integer, ByRef numNodes As Int32, ByRef ItemsSoil As ItemLineModel.ItemLineSegment, ByRef AtRest As Boolean)
        Dim AllExcav As New List(Of FEexcavationVolume3D)
        Dim allTiebacks As New List(Of FEtieback3D)
        Dim allTiebackNames As New List(Of String)
        Dim allCircularSeq As New List(Of RingItemSet)

        ' The outer loop pairs each line point with the one after it; the start and end offsets of
        ' the range come from BinaryResources.
        For i As Integer = BinaryResources.GetInt(1) To AllItemLinePts.Count - BinaryResources.GetInt(3)
            Dim ptStart As ItemLineModel.ItemLinePoint = AllItemLinePts(i)
            Dim ptEnd As ItemLineModel.ItemLinePoint = AllItemLinePts(i + BinaryResources.GetInt(0))
            ' segStart and segEnd share index j, so ptEnd needs at least as many TunnelSections as
            ' ptStart.
            For j As Integer = BinaryResources.GetInt(1) To ptStart.TunnelSections.Count - BinaryResources.GetInt(0)
                Dim segStart As TunnelData.LiningSegment = ptStart.TunnelSections(j)
                Dim segEnd As TunnelData.LiningSegment = ptEnd.TunnelSections(j)
                ' isActive has one slot per stage from 0 to Num_Of_Stages, all False by default;
                ' stages the cascade below never assigns keep False.
                Dim isActive(Num_Of_Stages) As Boolean
                For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                    ' Activity is resolved in order. First comes the outline's own condition for
                    ' this stage. Failing that, the point's StageProperties are searched, and when
                    ' their count test fails, the segment's ActiveStages list is used, which the
                    ' outline's condition or property count can then override. A fixed value
                    ' applies when the point has no StageProperties.
                    Dim cond As StageFunctions.Stage = segStart.Outline.ReturnItemStageCondition(stage)
                    If cond IsNot Nothing Then
                        If cond.StageActiveState = BinaryResources.GetInt(0) Then
                            isActive(stage) = BinaryResources.GetInt(0) <> 0
                        End If
                    ElseIf ptStart.StageProperties IsNot Nothing Then
                        If ptStart.StageProperties.Count > BinaryResources.GetInt(1) Then
                            cond = StageFunctions.Stage.ReturnItemFromStageAndBeyond(ptStart.StageProperties, stage)
                            If cond IsNot Nothing Then
                                If cond.StageActiveState = BinaryResources.GetInt(0) Then
                                    isActive(stage) = BinaryResources.GetInt(0) <> 0
                                End If
                            Else
                                isActive(stage) = BinaryResources.GetInt(1) <> 0
                            End If
                        Else
                            isActive(stage) = BinaryResources.GetInt(0) <> 0
                            ' A stage listed in ItemsSoil.ActiveStages sets the flag, but the
                            ' outline check that follows can overwrite that result.
                            If ItemsSoil.ActiveStages IsNot Nothing AndAlso ItemsSoil.ActiveStages.Contains(stage) Then
                                isActive(stage) = BinaryResources.GetInt(1) <> 0
                            End If
                            If segStart.Outline IsNot Nothing Then
                                Dim outlineCond As StageFunctions.Stage = segStart.Outline.ReturnItemStageCondition(stage)
                                If outlineCond IsNot Nothing Then
                                    isActive(stage) = outlineCond.ReturnIsActiveState(BinaryResources.GetInt(1) <> 0)
                                ElseIf segStart.Outline.StageProperties.Count > BinaryResources.GetInt(1) Then
                                    isActive(stage) = BinaryResources.GetInt(1) <> 0
                                End If
                            End If
                        End If
                    Else
                        isActive(stage) = BinaryResources.GetInt(0) <> 0
                    End If
                Next

                ' RingCentroidsX, RingCentroidsY and Offsets are class-level lists cleared for
                ' every segment, so after the loops they hold only the values of the last segment
                ' visited, and are empty if that segment made no ring.
                RingCentroidsX.Clear()
                RingCentroidsY.Clear()
                Offsets.Clear()
                If (segStart.Cuts.Count > BinaryResources.GetInt(0)) = (BinaryResources.GetInt(1) <> 0) And IsCut Then
                    Dim section As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(ptStart.SECTION_TAG, Project.Stages2)
                    ' The cylinder's axis runs between the N1 points of the two line points and
                    ' its radius is the section's; every slab of this ring gets the same cylinder
                    ' through EnableModifiedGeometry.
                    Dim axis As New FEline3D(ptStart.N1.x, ptStart.N1.y, ptStart.N1.z, ptEnd.N1.x, ptEnd.N1.y, ptEnd.N1.z)
                    Dim cylinder As New postConGeom_Cylinder(axis, section.Radius)
                    Dim lining As LiningSection = Project.LiningSections(section.LiningId_final)
                    Dim plate As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlate3DLiningSection(lining)
                    ' Slab stiffness is the project's cref_Slab scaled by a BinaryResources
                    ' factor.
                    Dim stiffness As Double = BinaryResources.GetDouble(43) * Project.ModelProperties.cref_Slab
                    Dim ring As New RingItemSet()
                    Dim stepSize As Integer = BinaryResources.GetInt(2)
                    Dim lastIndex As Integer = BinaryResources.GetInt(1)
                    Dim upper As Integer = segStart.Outline.Plan.Points.Count - BinaryResources.GetInt(0) - stepSize
                    Dim nextIndex As Integer
                    Dim slabName As String
                    ' Each slab spans outline points k to k + stepSize. With start index a and
                    ' stride s the slabs cover (a, a+s), (a+s, a+2s) and so on, and lastIndex
                    ' keeps the end index of the last one. The bound stops one stride early so
                    ' that the closing slab below joins that end point back to the start.
                    For k As Integer = BinaryResources.GetInt(1) To upper Step stepSize
                        nextIndex = k + stepSize
                        slabName = ptStart.TAG & TextDecoder.Decode("", 57822) & CStr(k)
                        Dim slab As FEslab3D = GetFEslabFromTunnelSectionPoints(segStart, segEnd, k, nextIndex, slabName, numNodes, isActive, plate, stiffness)
                        slab.EnableModifiedGeometry(cylinder)
                        ' For each slab, the x, y and z of two of its perimeter nodes are combined
                        ' and divided by a BinaryResources value, then appended to RingCentroidsX,
                        ' RingCentroidsY and Offsets.
                        RingCentroidsX.Add((slab.getPerimeter()(BinaryResources.GetInt(1)).x + slab.getPerimeter()(BinaryResources.GetInt(0)).x) / BinaryResources.GetDouble(11))
                        RingCentroidsY.Add((slab.getPerimeter()(BinaryResources.GetInt(1)).y + slab.getPerimeter()(BinaryResources.GetInt(0)).y) / BinaryResources.GetDouble(11))
                        Offsets.Add((slab.getPerimeter()(BinaryResources.GetInt(1)).z + slab.getPerimeter()(BinaryResources.GetInt(0)).z) / BinaryResources.GetDouble(11))
                        ring.Items.Add(slab)
                        AddSurchargeForTBMpressureAtSlabForCutPerimeter(slab, ptStart.StageProperties, Num_Of_Stages, numNodes)
                        lastIndex = k + stepSize
                    Next
                    ' The closing slab runs from lastIndex back to the start index and takes the
                    ' outline's point count in its name instead of k.
                    nextIndex = BinaryResources.GetInt(1)
                    slabName = ptStart.TAG & TextDecoder.Decode("", 57822) & CStr(segStart.Outline.Plan.Points.Count)
                    Dim closingSlab As FEslab3D = GetFEslabFromTunnelSectionPoints(segStart, segEnd, lastIndex, nextIndex, slabName, numNodes, isActive, plate, stiffness)
                    closingSlab.EnableModifiedGeometry(cylinder)
                    ring.Items.Add(closingSlab)
                    ' The connection pass runs only after the closing slab is added, so the whole
                    ' ring is in Items when it runs.
                    ring.AddConnectionsFromStartToClose(BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0)
                    AddSurchargeForTBMpressureAtSlabForCutPerimeter(closingSlab, ptStart.StageProperties, Num_Of_Stages, numNodes)
                    allCircularSeq.Add(ring)
                    ' The face load sits on the first cut of segEnd at ptEnd but uses ptStart's
                    ' stage data. DirectCast passes a Nothing result through as Nothing, and the
                    ' check below skips it.
                    Dim faceLoad As FEplaneloadSoil3D = DirectCast(AddSurchargeForTBMpressureAtFrontFace(segEnd.Cuts(BinaryResources.GetInt(1)), ptEnd, ptStart.StageProperties, Num_Of_Stages, numNodes, segEnd.Cuts(BinaryResources.GetInt(1)).TAG, stepSize), FEplaneloadSoil3D)
                    If faceLoad IsNot Nothing Then
                        PlaneLoads.Add(faceLoad)
                    End If
                    If segStart.Cuts.Count = BinaryResources.GetInt(0) Then
                        Dim cutActive(Num_Of_Stages) As Boolean
                        For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                            Dim cutCond As StageFunctions.Stage = segStart.Cuts(BinaryResources.GetInt(1)).ReturnItemStageCondition(stage)
                            If cutCond IsNot Nothing Then
                                cutActive(stage) = cutCond.ReturnIsActiveState(BinaryResources.GetInt(0) <> 0)
                            Else
                                cutActive(stage) = isActive(stage)
                            End If
                        Next
                        Dim excavation As FEexcavationVolume3D
                        ' When stepSize equals that BinaryResources value, the overload without a
                        ' stride is called; otherwise the stride is passed on.
                        If stepSize = BinaryResources.GetInt(0) Then
                            excavation = GetTunnelSoilExtractionVolume(segStart.Cuts(BinaryResources.GetInt(1)).TAG, segStart.Outline, segEnd.Outline, cutActive)
                        Else
                            excavation = GetTunnelSoilExtractionVolume(segStart.Cuts(BinaryResources.GetInt(1)).TAG, segStart.Outline, segEnd.Outline, cutActive, stepSize)
                        End If
                        AllExcav.Add(excavation)
                    End If
                End If
            Next
        Next

        If allCircularSeq.Count > BinaryResources.GetInt(0) Then
            ' Each ring is connected to the next in list order, which follows point order because
            ' rings are appended as they are built.
            For i As Integer = BinaryResources.GetInt(1) To allCircularSeq.Count - BinaryResources.GetInt(3)
                allCircularSeq(i).AddConnectionsToNextRing(allCircularSeq(i + BinaryResources.GetInt(0)))
            Next
        End If

        For Each seqRing As RingItemSet In allCircularSeq
            Slabs3.AddRange(seqRing.Items)
        Next

        ' Rock bolts are read only when RockBolts.Count exceeds a BinaryResources value. ringIndex
        ' advances by a BinaryResources step per ring and indexes AllItemLinePts directly, so ring
        ' order and point index match only while each point pair produced one ring. The same
        ' allTiebackNames list is passed to every ring call.
        If ItemsSoil.RockBolts.Count > BinaryResources.GetInt(1) Then
            Dim ringIndex As Integer = -1
            For Each seqItem As RingItemSet In allCircularSeq
                ringIndex = ringIndex + BinaryResources.GetInt(0)
                Dim pointA As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex)
                Dim pointB As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex + BinaryResources.GetInt(0))
                Dim ringTiebacks As List(Of FEtieback3D) = GetTiebacksFEAtSlabRing(ItemsSoil, seqItem, allTiebackNames, pointA.TunnelSections(BinaryResources.GetInt(1)).Outline, pointB.TunnelSections(BinaryResources.GetInt(1)).Outline, pointA.TAG, AtRest)
                If ringTiebacks IsNot Nothing Then
                    SecondaryTiebacks.AddRange(ringTiebacks)
                End If
            Next
        End If
        ExcavationVolumes.AddRange(AllExcav)
    End Sub

    ''' <summary>
    ''' Follows the same ring, connection, slab and rock-bolt flow as
    ''' GenerateTunnelCircularSequence, with three differences. Activity comes from
    ''' ItemsSoil.IsActiveGeneral for each stage. Every segment makes a ring through AddCircularRing
    ''' whether or not it has cuts, and IsCut is never read. Each ring also gets radial soil loss,
    ''' radial internal pressure, a TBM face load and face soil loss, all driven by ptEnd's
    ''' StageProperties.
    ''' </summary>
    Public Sub GenerateTunnelCircularSequenceCorrected(ByRef AllItemLinePts As List(Of ItemLineModel.ItemLinePoint), IsCut As Boolean, ByVal Num_Of_Stages As Integer, ByRef numNodes As Int32, ByRef ItemsSoil As ItemLineModel.ItemLineSegment, ByRef AtRest As Boolean)
        Dim AllExcav As New List(Of FEexcavationVolume3D)
        Dim allTiebackNames As New List(Of String)
        Dim allTiebacks As New List(Of FEtieback3D)
        Dim allCircularSeq As New List(Of RingItemSet)

        For i As Integer = BinaryResources.GetInt(1) To AllItemLinePts.Count - BinaryResources.GetInt(3)
            Dim ptStart As ItemLineModel.ItemLinePoint = AllItemLinePts(i)
            Dim ptEnd As ItemLineModel.ItemLinePoint = AllItemLinePts(i + BinaryResources.GetInt(0))
            For j As Integer = BinaryResources.GetInt(1) To ptStart.TunnelSections.Count - BinaryResources.GetInt(0)
                Dim isActive(Num_Of_Stages) As Boolean
                For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                    isActive(stage) = ItemsSoil.IsActiveGeneral(stage, ptStart, ptEnd)
                Next
                Dim segStart As TunnelData.LiningSegment = ptStart.TunnelSections(j)
                Dim segEnd As TunnelData.LiningSegment = ptEnd.TunnelSections(j)
                ' An empty SECTION_TAG is replaced by the Tag of a Project.Stages2 entry and
                ' written back to the point, so later lookups on that point see the filled tag.
                If ptStart.SECTION_TAG = "" Then
                    ptStart.SECTION_TAG = Project.Stages2(BinaryResources.GetInt(1)).Tag
                End If
                Dim section As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(ptStart.SECTION_TAG, Project.Stages2)
                ' The plate is generated from the lining section that the tunnel section refers to
                ' through LiningId_final.
                Dim plate As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlate3DLiningSection(Project.LiningSections(section.LiningId_final))
                Dim stepSize As Integer = BinaryResources.GetInt(2)
                Dim ring As RingItemSet = AddCircularRing(ptStart, ptEnd, segStart, segEnd, section, plate, numNodes, isActive, stepSize)
                allCircularSeq.Add(ring)
                ' Excavation reuses IsActiveGeneral, so here soil removal and the lining follow
                ' one activity pattern.
                If segStart.Cuts.Count = BinaryResources.GetInt(0) Then
                    Dim cutActive(Num_Of_Stages) As Boolean
                    For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                        cutActive(stage) = ItemsSoil.IsActiveGeneral(stage, ptStart, ptEnd)
                    Next
                    Dim excavation As FEexcavationVolume3D = GetTunnelSoilExtractionVolume(segStart.Cuts(BinaryResources.GetInt(1)).TAG, segStart.Outline, segEnd.Outline, cutActive, stepSize)
                    AllExcav.Add(excavation)
                End If
                ' lastRing is the ring appended just above, so radial soil loss and radial
                ' pressure act on the same ring.
                Dim lastRing As RingItemSet = allCircularSeq.Last()
                AddRadialSoilLoss(lastRing, ptStart, ptEnd, ptEnd.StageProperties, section)
                AddRadialSoilPressure(ring, ptEnd.StageProperties, Num_Of_Stages)
                Dim faceLoad As FEplaneloadSoil3D = DirectCast(AddSurchargeForTBMpressureAtFrontFace(segEnd.Cuts(BinaryResources.GetInt(1)), ptEnd, ptEnd.StageProperties, Num_Of_Stages, numNodes, segEnd.Cuts(BinaryResources.GetInt(1)).TAG, stepSize), FEplaneloadSoil3D)
                If faceLoad IsNot Nothing Then
                    PlaneLoads.Add(faceLoad)
                End If
                ' Face soil loss uses the first cut of segEnd at ptEnd, the same face that
                ' receives the TBM face load.
                AddFaceSoilLoss(ptStart, ptEnd, section, ptEnd.StageProperties, segEnd.Cuts(BinaryResources.GetInt(1)), stepSize)
            Next
        Next

        If allCircularSeq.Count > BinaryResources.GetInt(0) Then
            For i As Integer = BinaryResources.GetInt(1) To allCircularSeq.Count - BinaryResources.GetInt(3)
                allCircularSeq(i).AddConnectionsToNextRing(allCircularSeq(i + BinaryResources.GetInt(0)))
            Next
        End If

        For Each seqRing As RingItemSet In allCircularSeq
            ' Slabs are added to Slabs3 only after the connections between rings are made.
            Slabs3.AddRange(seqRing.Items)
        Next
        ExcavationVolumes.AddRange(AllExcav)

        If ItemsSoil.RockBolts.Count > BinaryResources.GetInt(1) Then
            Dim ringIndex As Integer = -1
            For Each seqItem As RingItemSet In allCircularSeq
                ringIndex = ringIndex + BinaryResources.GetInt(0)
                Dim pointA As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex)
                Dim pointB As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex + BinaryResources.GetInt(0))
                Dim ringTiebacks As List(Of FEtieback3D) = GetTiebacksFEAtSlabRing(ItemsSoil, seqItem, allTiebackNames, pointA.TunnelSections(BinaryResources.GetInt(1)).Outline, pointB.TunnelSections(BinaryResources.GetInt(1)).Outline, pointA.TAG, AtRest)
                If ringTiebacks IsNot Nothing Then
                    SecondaryTiebacks.AddRange(ringTiebacks)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Variant for calculation items. A stage's lining flag comes from the outline StageProperties
    ''' entry, found from that stage onward, that has a defined active state; the flag is set when
    ''' that state exceeds a BinaryResources value, and stages with no such entry stay False. Rings
    ''' are built for every segment, but excavation and all four load steps happen only when the cut
    ''' count test passes, and they use that cut's StageProperties instead of the end point's.
    ''' </summary>
    Public Sub GenerateTunnelCircularSequenceCorrectedCalcItems(ByRef AllItemLinePts As List(Of ItemLineModel.ItemLinePoint), IsCut As Boolean, ByVal Num_Of_Stages As Integer, ByRef numNodes As Int32, ByRef ItemsSoil As ItemLineModel.ItemLineSegment, ByRef AtRest As Boolean)
        Dim AllExcav As New List(Of FEexcavationVolume3D)
        Dim allTiebackNames As New List(Of String)
        Dim allTiebacks As New List(Of FEtieback3D)
        Dim allCircularSeq As New List(Of RingItemSet)

        For i As Integer = BinaryResources.GetInt(1) To AllItemLinePts.Count - BinaryResources.GetInt(3)
            Dim ptStart As ItemLineModel.ItemLinePoint = AllItemLinePts(i)
            Dim ptEnd As ItemLineModel.ItemLinePoint = AllItemLinePts(i + BinaryResources.GetInt(0))
            For j As Integer = BinaryResources.GetInt(1) To ptStart.TunnelSections.Count - BinaryResources.GetInt(0)
                Dim isActive(Num_Of_Stages) As Boolean
                For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                    Dim stageItem As StageFunctions.Stage = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState(ptStart.TunnelSections(j).Outline.StageProperties, stage)
                    If Not IsNothing(stageItem) Then
                        isActive(stage) = stageItem.StageActiveState > BinaryResources.GetInt(1)
                    End If
                Next
                Dim segStart As TunnelData.LiningSegment = ptStart.TunnelSections(j)
                Dim segEnd As TunnelData.LiningSegment = ptEnd.TunnelSections(j)
                If ptStart.SECTION_TAG = "" Then
                    ptStart.SECTION_TAG = Project.Stages2(BinaryResources.GetInt(1)).Tag
                End If
                Dim section As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(ptStart.SECTION_TAG, Project.Stages2)
                Dim plate As WallDesign.UserPlate = WallDesign.PlateGenerator.GeneratePlate3DLiningSection(Project.LiningSections(section.LiningId_final))
                Dim stepSize As Integer = BinaryResources.GetInt(2)
                Dim ring As RingItemSet = AddCircularRing(ptStart, ptEnd, segStart, segEnd, section, plate, numNodes, isActive, stepSize)
                allCircularSeq.Add(ring)
                If segStart.Cuts.Count = BinaryResources.GetInt(0) Then
                    Dim cutActive(Num_Of_Stages) As Boolean
                    For stage As Integer = BinaryResources.GetInt(1) To Num_Of_Stages
                        ' Cut activity is resolved the same way from the first cut's own
                        ' StageProperties, so excavation timing can differ from the lining's.
                        Dim cutItem As StageFunctions.Stage = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState(segStart.Cuts(BinaryResources.GetInt(1)).StageProperties, stage)
                        If Not IsNothing(cutItem) Then
                            cutActive(stage) = cutItem.StageActiveState > BinaryResources.GetInt(1)
                        End If
                    Next
                    Dim excavation As FEexcavationVolume3D = GetTunnelSoilExtractionVolume(segStart.Cuts(BinaryResources.GetInt(1)).TAG, segStart.Outline, segEnd.Outline, cutActive, stepSize)
                    AllExcav.Add(excavation)
                    ' Loss and pressure act on the ring built for this segment, which is the last
                    ' one appended.
                    Dim lastRing As RingItemSet = allCircularSeq.Last()
                    AddRadialSoilLoss(lastRing, ptStart, ptEnd, segStart.Cuts(BinaryResources.GetInt(1)).StageProperties, section)
                    AddRadialSoilPressure(ring, segStart.Cuts(BinaryResources.GetInt(1)).StageProperties, Num_Of_Stages)
                    Dim faceLoad As FEplaneloadSoil3D = DirectCast(AddSurchargeForTBMpressureAtFrontFace(segEnd.Cuts(BinaryResources.GetInt(1)), ptEnd, segStart.Cuts(BinaryResources.GetInt(1)).StageProperties, Num_Of_Stages, numNodes, segEnd.Cuts(BinaryResources.GetInt(1)).TAG, stepSize), FEplaneloadSoil3D)
                    If faceLoad IsNot Nothing Then
                        PlaneLoads.Add(faceLoad)
                    End If
                    AddFaceSoilLoss(ptStart, ptEnd, section, segStart.Cuts(BinaryResources.GetInt(1)).StageProperties, segEnd.Cuts(BinaryResources.GetInt(1)), stepSize)
                End If
            Next
        Next

        If allCircularSeq.Count > BinaryResources.GetInt(0) Then
            For i As Integer = BinaryResources.GetInt(1) To allCircularSeq.Count - BinaryResources.GetInt(3)
                allCircularSeq(i).AddConnectionsToNextRing(allCircularSeq(i + BinaryResources.GetInt(0)))
            Next
        End If

        For Each seqRing As RingItemSet In allCircularSeq
            Slabs3.AddRange(seqRing.Items)
        Next
        ExcavationVolumes.AddRange(AllExcav)

        If ItemsSoil.RockBolts.Count > BinaryResources.GetInt(1) Then
            Dim ringIndex As Integer = -1
            For Each seqItem As RingItemSet In allCircularSeq
                ringIndex = ringIndex + BinaryResources.GetInt(0)
                Dim pointA As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex)
                Dim pointB As ItemLineModel.ItemLinePoint = AllItemLinePts(ringIndex + BinaryResources.GetInt(0))
                Dim ringTiebacks As List(Of FEtieback3D) = GetTiebacksFEAtSlabRing(ItemsSoil, seqItem, allTiebackNames, pointA.TunnelSections(BinaryResources.GetInt(1)).Outline, pointB.TunnelSections(BinaryResources.GetInt(1)).Outline, pointA.TAG, AtRest)
                If ringTiebacks IsNot Nothing Then
                    SecondaryTiebacks.AddRange(ringTiebacks)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one closed ring of lining slabs between two line points. Slabs are laid over the
    ''' outline points at stride stepSize, then a closing slab runs from the last end index back to
    ''' the start, and the start-to-close connections are added. Each slab gets a cylinder around
    ''' the N1-to-N1 axis with the section radius. nodeCounter is shared ByRef with every slab call,
    ''' and activeStages and plate are shared by all slabs of the ring.
    ''' </summary>
    Public Function AddCircularRing(ByRef startPoint As ItemLineModel.ItemLinePoint, ByRef endPoint As ItemLineModel.ItemLinePoint, ByRef startSegment As TunnelData.LiningSegment, ByRef endSegment As TunnelData.LiningSegment, ByRef section As TunnelData.TunnelSection, ByRef plate As WallDesign.UserPlate, ByRef nodeCounter As Integer, ByRef activeStages As Boolean(), ByRef stepSize As Integer) As RingItemSet
        Dim ring As New RingItemSet()
        Dim cylinder As postConGeom_Cylinder
        Dim lastIndex As Integer
        Dim stiffness As Double
        Dim closingSlab As FEslab3D
        Dim axis As New FEline3D(startPoint.N1.x, startPoint.N1.y, startPoint.N1.z, endPoint.N1.x, endPoint.N1.y, endPoint.N1.z)
        cylinder = New postConGeom_Cylinder(axis, section.Radius)
        lastIndex = BinaryResources.GetInt(1)
        stiffness = BinaryResources.GetDouble(43) * Project.ModelProperties.cref_Slab
        ' The bound subtracts one stride, which leaves the wrap-around span to the closing slab.
        ' With too few outline points the loop runs zero times, lastIndex stays at the start
        ' index, and the ring holds only a closing slab from the start index to itself.
        Dim upper As Integer = startSegment.Outline.Plan.Points.Count - BinaryResources.GetInt(0) - stepSize
        Dim nextIndex As Integer
        Dim slabName As String
        For k As Integer = BinaryResources.GetInt(1) To upper Step stepSize
            nextIndex = k + stepSize
            ' Slab names are the start point's TAG, a fixed text from TextDecoder and the start
            ' index k.
            slabName = startPoint.TAG & TextDecoder.Decode("", 58996) & CStr(k)
            Dim slab As FEslab3D = GetFEslabFromTunnelSectionPoints(startSegment, endSegment, k, nextIndex, slabName, nodeCounter, activeStages, plate, stiffness)
            slab.EnableModifiedGeometry(cylinder)
            ring.Items.Add(slab)
            lastIndex = k + stepSize
        Next
        nextIndex = BinaryResources.GetInt(1)
        slabName = startPoint.TAG & TextDecoder.Decode("", 58996) & CStr(startSegment.Outline.Plan.Points.Count)
        closingSlab = GetFEslabFromTunnelSectionPoints(startSegment, endSegment, lastIndex, nextIndex, slabName, nodeCounter, activeStages, plate, stiffness)
        closingSlab.EnableModifiedGeometry(cylinder)
        ring.Items.Add(closingSlab)
        ring.AddConnectionsFromStartToClose(BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0)
        Return ring
    End Function

    ''' <summary>
    ''' Adds one radial load per ring slab for the stages that have internal pressure. The loop
    ''' keeps the InternalPressure of the last in-range stage in list order and applies that one
    ''' value in every set stage slot. With stages 2 and 4 at 50 and 80 and numStages 5, both slots
    ''' are set and 80 applies in both. Stages numbered above numStages are skipped, and nothing is
    ''' added when the list is Nothing or empty.
    ''' </summary>
    Public Sub AddRadialSoilPressure(ByRef ring As RingItemSet, ByRef stages As List(Of StageFunctions.Stage), ByRef numStages As Integer)
        Dim pressureStages As List(Of StageFunctions.Stage) = StageFunctions.Stage.ReturnListOfStagesWithInternalPressure(stages, numStages)
        Dim activeStages As Boolean()
        Dim pressure As Double
        Dim hasPressure As Boolean
        If pressureStages IsNot Nothing AndAlso pressureStages.Count <> 0 Then
            activeStages = New Boolean(numStages) {}
            pressure = BinaryResources.GetDouble(8)
            hasPressure = BinaryResources.GetInt(1) <> 0
            For Each stageItem As StageFunctions.Stage In pressureStages
                If stageItem.StageNumber <= numStages Then
                    pressure = stageItem.InternalPressure
                    activeStages(stageItem.StageNumber) = BinaryResources.GetInt(0) <> 0
                    hasPressure = BinaryResources.GetInt(0) <> 0
                End If
            Next
            If hasPressure Then
                For Each slab As FEslab3D In ring.Items
                    Dim nodes As New List(Of FEnode3D)
                    Dim load As FEplaneloadSoil3D
                    For k As Integer = BinaryResources.GetInt(1) To slab.PerimeterX.GetUpperBound(BinaryResources.GetInt(1))
                        nodes.Add(New FEnode3D(BinaryResources.GetInt(1), slab.PerimeterX(k), slab.PerimeterY(k), slab.PerimeterZ(k), BinaryResources.GetInt(1)))
                    Next
                    ' Each slab's load is built by AddRadialSoilPressureAtSlab from that slab's
                    ' own perimeter and axis and added to the class-level PlaneLoads list.
                    load = AddRadialSoilPressureAtSlab(slab, pressure, activeStages)
                    PlaneLoads.Add(load)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a face pressure load on a cut perimeter, or Nothing when no stage up to numStages
    ''' has face pressure. As with radial pressure, the last in-range stage's facePressure serves
    ''' every set stage. Nodes are taken at every stepSize-th plan point and numbered from
    ''' nodeCounter. The counter is incremented per node and is ByRef, so the caller ends up past
    ''' the last key used.
    ''' </summary>
    Public Function AddSurchargeForTBMpressureAtFrontFace(ByRef perimeter As TunnelData.ExtractionPerimeter, ByRef point As ItemLineModel.ItemLinePoint, ByRef stages As List(Of StageFunctions.Stage), ByRef numStages As Integer, ByRef nodeCounter As Integer, ByRef tag As String, ByRef stepSize As Integer) As Object
        Dim result As Object
        Dim pressureStages As List(Of StageFunctions.Stage) = StageFunctions.Stage.ReturnListOfStagesWithFacePressure(stages, numStages)
        Dim activeStages As Boolean()
        Dim pressure As Double
        Dim hasPressure As Boolean
        If pressureStages Is Nothing Then
            result = Nothing
        ElseIf pressureStages.Count = 0 Then
            result = Nothing
        Else
            ' The flag array has numStages + 1 slots, from 0 to numStages, all starting False.
            activeStages = New Boolean(numStages) {}
            pressure = BinaryResources.GetDouble(8)
            hasPressure = BinaryResources.GetInt(1) <> 0
            For Each stageItem As StageFunctions.Stage In pressureStages
                If stageItem.StageNumber <= numStages Then
                    pressure = stageItem.facePressure
                    activeStages(stageItem.StageNumber) = BinaryResources.GetInt(0) <> 0
                    hasPressure = BinaryResources.GetInt(0) <> 0
                End If
            Next
            If hasPressure Then
                Dim nodes As New List(Of FEnode3D)
                Dim surchargeFactor As Double
                Dim direction As SlabReinforcement.SlabPoint
                Dim upper As Integer = perimeter.Plan.Points.Count - BinaryResources.GetInt(0)
                For k As Integer = BinaryResources.GetInt(1) To upper Step stepSize
                    nodeCounter = nodeCounter + BinaryResources.GetInt(0)
                    nodes.Add(New FEnode3D(nodeCounter, perimeter.Plan.Points(k).X, perimeter.Plan.Points(k).Y, perimeter.Plan.Points(k).Z, BinaryResources.GetInt(1)))
                Next
                ' This load passes a fixed BinaryResources value as its surcharge factor, while
                ' radial slab loads pass the slab's MeshRefinement in the same position.
                surchargeFactor = BinaryResources.GetDouble(85)
                ' The load direction is the line point's DIR rotated in plan by a BinaryResources
                ' value; X and Y are then rounded to a BinaryResources digit count and Z is left
                ' as is.
                direction = New SlabReinforcement.SlabPoint() With {.X = point.DIR.x, .Y = point.DIR.y, .Z = point.DIR.z}
                direction.RotatePlan(BinaryResources.GetDouble(12))
                direction.X = Math.Round(direction.X, BinaryResources.GetInt(ArgSlotSeventeen))
                direction.Y = Math.Round(direction.Y, BinaryResources.GetInt(ArgSlotSeventeen))
                result = AddSurchargeForOnPerimeter(nodes, direction, pressure, activeStages, tag, surchargeFactor)
            Else
                result = Nothing
            End If
        End If
        Return result
    End Function

    ' the pressure of the stages on one lining slab, normal to it (its local axis 3), over its perimeter
    Public Function AddRadialSoilPressureAtSlab(ByRef slab As FEslab3D, ByRef pressure As Double, ByRef activeStages As Boolean()) As FEplaneloadSoil3D
        ' Node keys are all 0 here, unlike the front face, which numbers its nodes from a counter.
        Dim nodes As New List(Of FEnode3D)
        For k As Integer = 0 To slab.PerimeterX.GetUpperBound(0)
            nodes.Add(New FEnode3D(0, slab.PerimeterX(k), slab.PerimeterY(k), slab.PerimeterZ(k), 0))
        Next
        ' LocalAxis3 is used as given, so the sign of that axis decides which side of the slab the
        ' pressure pushes toward.
        Dim direction As New SlabReinforcement.SlabPoint() With {.X = slab.LocalAxis3(0), .Y = slab.LocalAxis3(1), .Z = slab.LocalAxis3(2)}
        Return AddSurchargeForOnPerimeter(nodes, direction, pressure, activeStages, slab.tag, slab.MeshRefinement)
    End Function

    ''' <summary>
    ''' Builds a plane load with the same components in every stage slot from the start index on: X
    ''' and Y are pressure times direction, and Z is the negative of pressure times direction. With
    ''' pressure 100 and direction (0, 0.6, 0.8), each slot gets 0, 60 and -80. Stage flags do not
    ''' zero any slot; activeStages only sizes the arrays and is passed on to FEplaneloadSoil3D.
    ''' </summary>
    Public Function AddSurchargeForOnPerimeter(ByRef nodes As List(Of FEnode3D), ByRef direction As SlabReinforcement.SlabPoint, ByRef pressure As Double, ByRef activeStages As Boolean(), ByRef tag As String, ByRef surchargeFactor As Double) As FEplaneloadSoil3D
        ' The load name is a fixed text from TextDecoder followed by tag.
        Dim loadName As String = TextDecoder.Decode("", 60991) & tag
        Dim upper As Integer = activeStages.GetUpperBound(BinaryResources.GetInt(1))
        Dim loadX(upper) As Double
        Dim loadY(upper) As Double
        Dim loadZ(upper) As Double
        For k As Integer = BinaryResources.GetInt(1) To upper
            loadX(k) = pressure * direction.X
            loadY(k) = pressure * direction.Y
            loadZ(k) = -pressure * direction.Z
        Next
        Return New FEplaneloadSoil3D(loadName, nodes, loadX, loadY, loadZ, activeStages, surchargeFactor, upper)
    End Function

End Class
