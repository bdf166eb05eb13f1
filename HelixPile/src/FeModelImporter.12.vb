Imports System.Math

Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Applies a radial soil loss to every slab of one lining ring. It first gathers per-stage
    ''' volume-loss fractions from VL. If the section has exactly one area, each slab gets an
    ''' imposed displacement field around the CP1–CP2 axis, with one linear factor field for each
    ''' stage that has a loss.
    ''' </summary>
    Public Sub AddRadialSoilLoss(ByRef ring As RingItemSet, ByRef CP1 As ItemLineModel.ItemLinePoint, ByRef CP2 As ItemLineModel.ItemLinePoint, ByRef VL As List(Of StageFunctions.Stage), ByRef AP As TunnelData.TunnelSection)
        If VL IsNot Nothing Then
            If VL.Count <> 0 Then

                ' Arrays declared with upper bound Nstages hold Nstages + 1 entries, so stage
                ' numbers 0 to Nstages index them directly; a stage numbered above Nstages is
                ' skipped by the next check.
                Dim AddThisVL(Nstages) As Boolean
                Dim VL1(Nstages) As Double
                Dim VL2(Nstages) As Double
                Dim doesactualvolumeloss_exist As Boolean = False
                For Each dv In VL
                    If dv.StageNumber <= Nstages Then
                        If dv.UseVolumeLoss = True Then
                            ' Percentages become fractions, so 1.5 becomes 0.015. If two entries
                            ' share a stage number, the later one overwrites the earlier.
                            VL1(dv.StageNumber) = dv.VolumeLossPercent / 100.0
                            VL2(dv.StageNumber) = dv.VolumeLossPercent_start / 100.0
                            AddThisVL(dv.StageNumber) = True
                            doesactualvolumeloss_exist = True
                        End If
                    End If
                Next


                ' Nothing changes when the section has more or fewer than one area, or when no
                ' stage turned UseVolumeLoss on.
                If AP.Geometry.Areas.Count = 1 And doesactualvolumeloss_exist = True Then

                    For Each SLAB1 In ring.Items
                        'dislacement

                        With SLAB1
                            ' The field receives the per-stage flags and the axis line from CP1's
                            ' node to CP2's node.
                            .ImposedDisplacementField = New FEimposedDispShell3D_CylinderCenterOriented(AddThisVL, New FEline3D(CP1.N1.x, CP1.N1.y, CP1.N1.z,
                                                                                                                                CP2.N1.x, CP2.N1.y, CP2.N1.z))
                            ' Holds one slot per stage from 0 to Nstages; slots for stages without
                            ' a loss stay Nothing.
                            .ImposedDisplacementField.FactorField = New FEFactorField3D(Nstages) {}
                            ' dx and dy give the axis direction in plan; (−dy, dx) is
                            ' perpendicular to it and is used below to place a point beside CP2.
                            Dim dx As Double = CP2.N1.x - CP1.N1.x
                            Dim dy As Double = CP2.N1.y - CP1.N1.y
                            For ist = 0 To Nstages
                                If AddThisVL(ist) = True Then

                                    ' f0 is the shrinkage in radius of the circle with the same
                                    ' area: sqrt(A/π) − sqrt(A(1−v)/π). For A = 78.54 (radius 5)
                                    ' and v = 0.01, this is 5 − 4.975 ≈ 0.025.
                                    Dim f0 As Double = Math.Sqrt((AP.Geometry.Areas(0).calcArea) / Math.PI) - Math.Sqrt((AP.Geometry.Areas(0).calcArea * (1.0 - VL1(ist))) / Math.PI)

                                    ' Same formula with the start percentage; its value is
                                    ' attached to the CP1 end below.
                                    Dim f0start As Double = Math.Sqrt((AP.Geometry.Areas(0).calcArea) / Math.PI) - Math.Sqrt((AP.Geometry.Areas(0).calcArea * (1.0 - VL2(ist))) / Math.PI)

                                    ' The three reference points are CP2, a point offset sideways
                                    ' from CP2 in plan, and CP1, paired in order with f0, f0 and
                                    ' f0start. The offset point repeats f0, so only the CP1–CP2
                                    ' direction carries the change from f0start to f0.
                                    .ImposedDisplacementField.FactorField(ist) = New FEfactorField3D_Linear(
                                        {CP2.N1.x, CP2.N1.y, CP2.N1.z},
                                        {CP2.N1.x - dy, CP2.N1.y + dx, CP2.N1.z},
                                        {CP1.N1.x, CP1.N1.y, CP1.N1.z},
                                         {f0, f0, f0start})

                                    ' The slab is marked inactive in each stage that receives this
                                    ' volume loss.
                                    .isActive(ist) = False
                                End If
                            Next
                        End With
                    Next



                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a face soil loss for one advance. It samples points of the face perimeter Fc into
    ''' contraction nodes and builds a displacement along the unit direction from LIP2 to LIP1. Each
    ''' stage with a face loss gets a factor equal to the loss fraction times the LIP2–LIP1 length.
    ''' One plane-contraction object is registered per call when the section has a single area.
    ''' </summary>
    Public Sub AddFaceSoilLoss(ByRef LIP1 As ItemLineModel.ItemLinePoint, ByRef LIP2 As ItemLineModel.ItemLinePoint, ByRef AP As TunnelData.TunnelSection, ByRef vl As List(Of StageFunctions.Stage), ByRef Fc As TunnelData.ExtractionPerimeter, ByRef st_rangeii As Integer)
        If vl IsNot Nothing Then
            If vl.Count <> 0 Then
                ' Same per-stage layout as the radial case: index = stage number, 0 to Nstages.
                Dim AddThisVL(Nstages) As Boolean
                Dim VL1(Nstages) As Double

                Dim doesactualvolumeloss_exist As Boolean = False
                For Each dv In vl
                    If dv.StageNumber <= Nstages Then
                        If dv.UseFaceVolumeLoss = True Then
                            VL1(dv.StageNumber) = dv.FaceVolumeLossPercent / 100.0
                            AddThisVL(dv.StageNumber) = True
                            doesactualvolumeloss_exist = True
                        End If
                    End If
                Next

                If AP.Geometry.Areas.Count = 1 And doesactualvolumeloss_exist = True Then

                    Dim contractionNodes As New List(Of FEnode3D)
                    ' st_rangeii is the stride through the perimeter points and must be positive.
                    ' With stride 3 over 10 points, indices 0, 3, 6 and 9 are taken.
                    Dim dkstep As Integer = st_rangeii
                    Dim dkstart As Integer = 0
                    For dk = dkstart To Fc.Plan.Points.Count - 1 Step dkstep
                        contractionNodes.Add(New FEnode3D(0, Fc.Plan.Points(dk).X, Fc.Plan.Points(dk).Y, Fc.Plan.Points(dk).Z, 0))

                    Next

                    ' The direction is LIP1 minus LIP2, that is, pointing from LIP2 toward LIP1.
                    Dim dirX = LIP1.N1.x - LIP2.N1.x, dirY = LIP1.N1.y - LIP2.N1.y, dirZ = LIP1.N1.z - LIP2.N1.z

                    ' norm3D scales the direction to unit length, so the magnitude comes only from
                    ' the factor fields.
                    Dim FEImposedDisplacementShell3D_dir As New FEimposedDispShell3D_SingleDirection(AddThisVL, VectorMath.norm3D({dirX, dirY, dirZ}))

                    FEImposedDisplacementShell3D_dir.FactorField = New FEFactorField3D(Nstages) {}

                    ' The object's name is a fixed prefix followed by LIP2's tag. The same flag
                    ' array is given to both the displacement and the contraction.
                    Dim planeContraction As New FEplaneContractionSoil3D("as4444_" & LIP2.TAG, contractionNodes, FEImposedDisplacementShell3D_dir, AddThisVL, False)

                    ' The factor fields are filled after the contraction object was built. It
                    ' holds FEImposedDisplacementShell3D_dir, whose FactorField array is filled
                    ' here in place.
                    For stage = 0 To Nstages
                        If AddThisVL(stage) = True Then

                            Dim f0 As Double = VL1(stage)

                            ' sqrt(d·d) is the length of the LIP2→LIP1 vector, so the fraction
                            ' becomes a length. For example, 0.005 over a 2.0 advance gives 0.01.
                            Dim f0L As Double = f0 * Math.Sqrt(VectorMath.dotproduct3D({LIP1.N1.x - LIP2.N1.x, LIP1.N1.y - LIP2.N1.y, LIP1.N1.z - LIP2.N1.z},
                                                                                          {LIP1.N1.x - LIP2.N1.x, LIP1.N1.y - LIP2.N1.y, LIP1.N1.z - LIP2.N1.z}))

                            FEImposedDisplacementShell3D_dir.FactorField(stage) = New FEfactorField3D_Linear(
                                    0.0, 0.0, 0.0, f0L)


                        End If

                    Next

                    Me.PlaneContractionSoils.Add(planeContraction)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds NATM lining slabs and excavation volumes between consecutive points of ALP. For each
    ''' pair, every tunnel section index gets per-stage cut flags; slabs go into a ring and
    ''' excavation volumes into a list. Rings are then linked, their slabs added to Slabs3, rock
    ''' bolts attached per ring, and excavations appended. The Nstages parameter hides any member
    ''' with the same name inside this method.
    ''' </summary>
    Public Sub GenerateTunnelAtCenterLinesNATM(ByRef ALP As List(Of ItemLineModel.ItemLinePoint), ByVal addsoilextraction As Boolean, ByVal Nstages As Integer, ByRef current_excavation_type As Integer, ByRef rowt As ItemLineModel.ItemLineSegment, ByRef useNstages As Boolean)
        Dim SURF As New List(Of RingItemSet)


        Dim ListOfExcavations As New List(Of FEexcavationVolume3D)
        Dim actif_sect As New List(Of String)
        Dim ListOfTiebacks3D As New List(Of FEtieback3D)
        ' N points give N − 1 point pairs; fewer than two points produce no rings.
        For j = 0 To ALP.Count - 2
            Dim LC1 = ALP(j)
            Dim LC2 = ALP(j + 1)
            Dim ring As New RingItemSet
            ' LC2 must have at least as many TunnelSections as LC1, because the same index i reads
            ' both.
            For i = 0 To LC1.TunnelSections.Count - 1

                Dim PX1 As TunnelData.LiningSegment = LC1.TunnelSections(i)
                Dim PX2 As TunnelData.LiningSegment = LC2.TunnelSections(i)

                Dim CUT1(Nstages) As Boolean


                For jj = 0 To Nstages

                    Dim LIPST = PX1.Outline.ReturnItemStageCondition(jj)
                    If Not LIPST Is Nothing Then
                        ' State 1 always sets the cut flag; state 0 sets it only for type 3
                        ' sections; any other state leaves it False.
                        Select Case LIPST.StageActiveState
                            Case 0
                                If PX1.Type = 3 Then
                                    CUT1(jj) = True
                                End If
                            Case 1
                                CUT1(jj) = True
                        End Select
                    Else
                        ' Without a stage condition, the flag falls back to LC1's activity only
                        ' when useNstages is False; otherwise it stays False.
                        If useNstages = False Then
                            CUT1(jj) = LC1.IsActive(jj)
                        Else
                            CUT1(jj) = False
                        End If


                    End If


                Next

                '--------------------------------------create some tunnel sections for excavation
                If PX1.Cuts.Count > 1 = False And addsoilextraction = True Then
                    If PX1.Type = 0 Or PX1.Type = 1 Then

                        ' The default lining comes from the section's LiningId_final. A
                        ' non-negative LiningSectionIndex overrides it and is clamped to the last
                        ' lining section, so index 7 with five sections gives 4.
                        Dim which_sect = TunnelData.TunnelSection.ReturnBasedOnTag(LC1.SECTION_TAG, Me.Project.Stages2).LiningId_final

                        If PX1.LiningSectionIndex >= 0 Then
                            which_sect = Min(PX1.LiningSectionIndex, Me.Project.LiningSections.Count - 1)
                        End If

                        Dim LS1 = Me.Project.LiningSections(which_sect)
                        ' The same plate properties and scaled constant are passed to every slab
                        ' of this section.
                        Dim VL1 = WallDesign.PlateGenerator.GeneratePlate3DLiningSection(LS1)
                        Dim VL2 = BinaryResources.GetDouble(43) * Me.Project.ModelProperties.cref_Slab

                        ' sc5 records how many items the ring held before this section, so
                        ' connections below start at this section's first slab.
                        Dim sc5 = ring.Items.Count

                        If PX1.LiningCenterLine Is Nothing Then
                            ' One slab per consecutive outline point pair: n points give n − 1
                            ' slabs.
                            For kP = 0 To PX1.Outline.Plan.Points.Count - 2
                                ring.Items.Add(GetFEslabFromTunnelSectionPoints(PX1, PX2, kP, kP + 1, LC1.TAG & "_id_" & kP, current_excavation_type, CUT1, VL1, VL2))

                            Next
                            ' With closeRing False, no slab joins the last point back to the
                            ' first, and the connections are built for an open chain.
                            Dim closeRing = False
                            If closeRing = True Then

                                ring.Items.Add(GetFEslabFromTunnelSectionPoints(PX1, PX2, PX1.Outline.Plan.Points.Count - 1, 0, LC1.TAG & "_id_" & PX1.Outline.Plan.Points.Count, current_excavation_type, CUT1, VL1, VL2))
                            End If

                            ring.AddConnectionsFromStartToClose(closeRing, sc5, True)

                        Else

                            ' Same as the outline branch but using the lining centre line as slab
                            ' corners.
                            For kP = 0 To PX1.LiningCenterLine.Points.Count - 2
                                ring.Items.Add(GetFEslabFromTunnelSectionCenterLinePoints(PX1, PX2, kP, kP + 1, LC1.TAG & "_id_" & kP, current_excavation_type, CUT1, VL1, VL2))

                            Next
                            Dim closeRing = False
                            If closeRing = True Then

                                ring.Items.Add(GetFEslabFromTunnelSectionCenterLinePoints(PX1, PX2, PX1.Outline.Plan.Points.Count - 1, 0, LC1.TAG & "_id_" & PX1.Outline.Plan.Points.Count, current_excavation_type, CUT1, VL1, VL2))
                            End If

                            ring.AddConnectionsFromStartToClose(closeRing, sc5, True)

                        End If

                    End If
                    ' This test is separate from the type 0/1 test. A type 3 section gets an
                    ' excavation volume from its outline; the ElseIf covers other types with
                    ' exactly one cut.
                    If PX1.Type = 3 Then
                        Dim active_bool(Nstages) As Boolean
                        For k = 0 To Nstages
                            Dim LIPST = PX1.Outline.ReturnItemStageCondition(k)
                            If LIPST IsNot Nothing Then
                                ' An explicit stage condition decides activity; otherwise the cut
                                ' flag computed above is reused.
                                active_bool(k) = LIPST.ReturnIsActiveState(True)
                            Else
                                active_bool(k) = CUT1(k)
                            End If
                        Next

                        Dim exvol As FEexcavationVolume3D = GetTunnelSoilExtractionVolume(PX1.Outline.TAG, PX1.Outline, PX2.Outline, active_bool)
                        ListOfExcavations.Add(exvol)
                    ElseIf PX1.Cuts.Count = 1 Then
                        Dim active_bool(Nstages) As Boolean
                        For k = 0 To Nstages
                            ' Unlike the type 3 branch, stages without a condition on the cut stay
                            ' False.
                            Dim LIPST = PX1.Cuts(0).ReturnItemStageCondition(k)
                            If LIPST IsNot Nothing Then
                                active_bool(k) = LIPST.ReturnIsActiveState(True)
                            End If
                        Next
                        Dim exvol As FEexcavationVolume3D = GetTunnelSoilExtractionVolume(PX1.Cuts(0).TAG, PX1.Cuts(0), PX2.Cuts(0), active_bool)

                        ListOfExcavations.Add(exvol)

                    End If


                End If

            Next
            ' Rings without slabs are not stored, so SURF can be shorter than the number of ALP
            ' pairs.
            If ring.Items.Count > 0 Then
                SURF.Add(ring)
            End If


        Next
        If SURF.Count > 1 Then
            ' Each stored ring is connected to the next stored ring.
            For j = 0 To SURF.Count - 2
                Dim RG = SURF(j)
                RG.AddConnectionsToNextRing(SURF(j + 1))

            Next
        End If
        For Each RNG In SURF

            Me.Slabs3.AddRange(RNG.Items)
        Next
        If rowt.RockBolts.Count > 0 Then
            ' kk pairs the k-th stored ring with ALP(kk) and ALP(kk + 1), using the first tunnel
            ' section outline of each point.
            Dim kk = -1

            For Each RNG In SURF

                kk = kk + 1


                Dim ring As ItemLineModel.ItemLinePoint = ALP(kk)
                Dim ring2 As ItemLineModel.ItemLinePoint = ALP(kk + 1)

                ' actif_sect is passed as built in this method, still empty.
                Dim list_of_tiebacks = GetTiebacksFEAtSlabRing(rowt, RNG, actif_sect, ring.TunnelSections(0).Outline, ring2.TunnelSections(0).Outline, ring.TAG, useNstages)


                If list_of_tiebacks IsNot Nothing Then

                    Me.SecondaryTiebacks.AddRange(list_of_tiebacks)
                End If
            Next
        End If
        ' Excavations are appended only after all rings, slabs and tiebacks have been added.
        Me.ExcavationVolumes.AddRange(ListOfExcavations)
    End Sub


    ''' <summary>
    ''' Builds one quadrilateral slab with corners A(kp1), B(kp1), B(kp2), A(kp2). The later
    ''' indexing of cosi01(0) to cosi01(3) relies on each AddNodeToPerimeterFE call appending one
    ''' node in that order. kat_nor is the unit vector between the midpoints of the kp1–kp2 edges on
    ''' A and B; kat_breadth is the unit vector from the kp1 rung midpoint to the kp2 rung midpoint.
    ''' </summary>
    Public Function GetFEslabFromTunnelSectionPoints(ByRef pxA As TunnelData.LiningSegment, ByRef pxB As TunnelData.LiningSegment, ByRef kp1 As Integer, ByRef kp2 As Integer, ByRef linkID As String, ByRef current_excavation_type As Integer, ByRef cutsA() As Boolean, ByRef VL1 As WallDesign.UserPlate, ByRef VL2 As Double) As FEslab3D

        Dim cosi01 As New List(Of FEnode3D)

        AddNodeToPerimeterFE(cosi01, pxA.Outline.Plan.Points(kp1), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxB.Outline.Plan.Points(kp1), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxB.Outline.Plan.Points(kp2), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxA.Outline.Plan.Points(kp2), current_excavation_type, 0)

        Dim L3 As Double = GeometryHelpers.Node_Distance(pxA.Outline.Plan.Points(kp1), pxA.Outline.Plan.Points(kp2))

        Dim L1, L2 As Double
        Dim prev1, next1, prev2, next2 As New SlabReinforcement.SlabPoint

        next1 = GeometryHelpers.FindMidPoint(pxA.Outline.Plan.Points(kp1), pxA.Outline.Plan.Points(kp2))

        next2 = GeometryHelpers.FindMidPoint(pxB.Outline.Plan.Points(kp1), pxB.Outline.Plan.Points(kp2))

        Dim kat_nor, kat_breadth As SlabReinforcement.SlabPoint

        kat_nor = GeometryHelpers.FindUnitVector(next1, next2)

        prev1 = GeometryHelpers.FindMidPoint(pxA.Outline.Plan.Points(kp1), pxB.Outline.Plan.Points(kp1))

        prev2 = GeometryHelpers.FindMidPoint(pxA.Outline.Plan.Points(kp2), pxB.Outline.Plan.Points(kp2))

        kat_breadth = GeometryHelpers.FindUnitVector(prev1, prev2)

        Dim E1 = GeometryHelpers.Node_Distance(next1, next2)

        ' L1 is the edge A(kp1)–B(kp1) between the two sections; L2 is the edge A(kp1)–A(kp2)
        ' along the section outline.
        L1 = Sqrt((cosi01(1).x - cosi01(0).x) ^ 2 + (cosi01(1).y - cosi01(0).y) ^ 2 + (cosi01(1).z - cosi01(0).z) ^ 2)

        L2 = Sqrt((cosi01(0).x - cosi01(3).x) ^ 2 + (cosi01(0).y - cosi01(3).y) ^ 2 + (cosi01(0).z - cosi01(3).z) ^ 2)


        ' Factor 1.0 on the shorter edge: with L1 = 2.0, L2 = 1.5 and cref_Slab = 0.5, CL = 0.75.
        Dim CL As Double = 1.0 * Me.Project.ModelProperties.cref_Slab * Min(L1, L2)

        GetFEslabFromTunnelSectionPoints = New FEslab3D(linkID, cosi01, VL1.Depth, VL1, CL, cutsA, True, {kat_breadth.X, kat_breadth.Y, kat_breadth.Z}, {kat_nor.X, kat_nor.Y, kat_nor.Z})

    End Function
    ''' <summary>
    ''' Same construction as the outline version but cornered on the lining centre line. Its length
    ''' factor is 2.0, so the same example gives CL = 1.5.
    ''' </summary>
    Public Function GetFEslabFromTunnelSectionCenterLinePoints(ByRef pxA As TunnelData.LiningSegment, ByRef pxB As TunnelData.LiningSegment, ByRef kp1 As Integer, ByRef kp2 As Integer, ByRef linkID As String, ByRef current_excavation_type As Integer, ByRef cutsA() As Boolean, ByRef VL1 As WallDesign.UserPlate, ByRef VL2 As Double) As FEslab3D
        Dim cosi01 As New List(Of FEnode3D)
        AddNodeToPerimeterFE(cosi01, pxA.LiningCenterLine.Points(kp1), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxB.LiningCenterLine.Points(kp1), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxB.LiningCenterLine.Points(kp2), current_excavation_type, 0)
        AddNodeToPerimeterFE(cosi01, pxA.LiningCenterLine.Points(kp2), current_excavation_type, 0)


        Dim L3 As Double = GeometryHelpers.Node_Distance(pxA.LiningCenterLine.Points(kp1), pxA.LiningCenterLine.Points(kp2))
        Dim L1, L2 As Double
        Dim prev1, next1, prev2, next2 As New SlabReinforcement.SlabPoint

        next1 = GeometryHelpers.FindMidPoint(pxA.LiningCenterLine.Points(kp1), pxA.LiningCenterLine.Points(kp2))

        next2 = GeometryHelpers.FindMidPoint(pxB.LiningCenterLine.Points(kp1), pxB.LiningCenterLine.Points(kp2))

        Dim kat_nor, kat_breadth As SlabReinforcement.SlabPoint

        kat_nor = GeometryHelpers.FindUnitVector(next1, next2)

        prev1 = GeometryHelpers.FindMidPoint(pxA.LiningCenterLine.Points(kp1), pxB.LiningCenterLine.Points(kp1))

        prev2 = GeometryHelpers.FindMidPoint(pxA.LiningCenterLine.Points(kp2), pxB.LiningCenterLine.Points(kp2))

        kat_breadth = GeometryHelpers.FindUnitVector(prev1, prev2)


        Dim E1 = GeometryHelpers.Node_Distance(next1, next2)

        L1 = Sqrt((cosi01(1).x - cosi01(0).x) ^ 2 + (cosi01(1).y - cosi01(0).y) ^ 2 + (cosi01(1).z - cosi01(0).z) ^ 2)

        L2 = Sqrt((cosi01(0).x - cosi01(3).x) ^ 2 + (cosi01(0).y - cosi01(3).y) ^ 2 + (cosi01(0).z - cosi01(3).z) ^ 2)


        Dim CL As Double = 2.0 * Me.Project.ModelProperties.cref_Slab * Min(L1, L2)

        GetFEslabFromTunnelSectionCenterLinePoints = New FEslab3D(linkID, cosi01, VL1.Depth, VL1, CL, cutsA, True, {kat_breadth.X, kat_breadth.Y, kat_breadth.Z}, {kat_nor.X, kat_nor.Y, kat_nor.Z})

    End Function

    ''' <summary>
    ''' Turns the two end perimeters into coordinate arrays and builds one excavation volume between
    ''' them, with the given per-stage flags and matid set to 0.
    ''' </summary>
    Public Function GetTunnelSoilExtractionVolume(ByRef REFTAG As String, ByRef b As TunnelData.ExtractionPerimeter, ByRef c As TunnelData.ExtractionPerimeter, ByRef cutsI() As Boolean) As FEexcavationVolume3D
        Dim X10(), Y10(), Z10() As Double

        b.GeneratePointArrays(X10, Y10, Z10)

        Dim X11(), Y11(), Z11() As Double
        c.GeneratePointArrays(X11, Y11, Z11)
        Dim excavationVolume = New FEexcavationVolume3D(REFTAG, X10, Y10, Z10, X11, Y11, Z11, cutsI, True)
        excavationVolume.matid = 0
        Return excavationVolume

    End Function

    ''' <summary>
    ''' With start_id equal to 1, this delegates to the four-argument overload. Any other value is
    ''' passed to GeneratePointArrays for both perimeters before building the same kind of volume.
    ''' </summary>
    Public Function GetTunnelSoilExtractionVolume(ByRef REFTAG As String, ByRef b As TunnelData.ExtractionPerimeter, ByRef c As TunnelData.ExtractionPerimeter, ByRef cutsI() As Boolean, ByRef start_id As Integer) As FEexcavationVolume3D

        If start_id = 1 Then

            Return GetTunnelSoilExtractionVolume(REFTAG, b, c, cutsI)

        Else


            Dim X10(), Y10(), Z10() As Double
            Dim X11(), Y11(), Z11() As Double
            b.GeneratePointArrays(X10, Y10, Z10, start_id)

            c.GeneratePointArrays(X11, Y11, Z11, start_id)
            Dim excavationVolume = New FEexcavationVolume3D(REFTAG, X10, Y10, Z10, X11, Y11, Z11, cutsI, True)
            excavationVolume.matid = 0

            Return excavationVolume
        End If

    End Function


End Class
