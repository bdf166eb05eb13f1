' Extends PyPile so it can turn stage loads, soil layers and pile sections into analysis input. It
' copies point, dynamic and trapezoidal loads into the pile's load lists for one stage. It builds
' a p-y curve object for a soil layer at a given depth, using gw, Depth0 and lateralinfo. It adds
' the circular pile sections and edge size fields to a mesh object. It also writes OpenSees-style
' Tcl commands to file number 1 that tie pile nodes to the soil nodes lying on the pile perimeter.
' That file must already be open, and the caller's nodeid, eleid, geotrid and matrid counters are
' passed ByRef and advanced so numbering stays unique across calls.
Imports System.Reflection
Imports ZedGraph
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Partial Module MOD_PyPile
    Partial Public Class PyPile
        'Parameters for Pile Description
        Public Xinit, Yinit As Double


        ''' <summary>
        ''' Pile sections. Entry 0 alone sets the radius for WithinPerimeterTop and
        ''' getPerimeterSegments, while the mesh methods visit every entry.
        ''' </summary>
        Private Li As List(Of Lsection)

        ''' <summary>
        ''' Supplies the cyclic-loading flag and, for StiffClayReeseNW, the number of cycles passed
        ''' to each p-y curve.
        ''' </summary>
        Public lateralinfo As LateralPileAnalysisAssumptions

        ''' <summary>
        ''' Passed as the first argument to every p-y curve input call in getSPTlayer.
        ''' </summary>
        Private gw As Single
        ''' <summary>
        ''' Added to the local depth z to give the depths passed to each p-y curve, and stored as
        ''' each curve's SurfaceDepth.
        ''' </summary>
        Private Depth0 As Single

        'Prestress
        Private prestressforce As Double
        Private lprestress As Single

        ''' <summary>
        ''' Appends exactly one NodeLoad per call and fills it from the given stage of the load
        ''' group. Axial force and both moments are stored with their signs reversed, so an
        ''' AxialPrimary of 100 becomes ForceZ = -100.
        ''' </summary>
        Public Sub addPointLoads(ByRef loads As LoadGroup, ByVal stage As Integer)
            PointLoads.Add(New NodeLoad)
            Dim PointLoad As Double = loads.HorizontalXPrimary(stage)
            ' The secondary value replaces the primary only when its magnitude exceeds the primary
            ' as stored, signed. For example, primary 10 and secondary -15 gives -15.
            If Math.Abs(loads.HorizontalXSecondary(stage)) > PointLoad Then
                PointLoad = loads.HorizontalXSecondary(stage)
            End If
            Dim momentY As Double = loads.HorizontalYPrimary(stage)
            If Math.Abs(loads.HorizontalYSecondary(stage)) > momentY Then
                momentY = loads.HorizontalYSecondary(stage)
            End If
            PointLoads(PointLoads.Count - 1).ForceX = PointLoad
            PointLoads(PointLoads.Count - 1).ForceY = momentY
            PointLoads(PointLoads.Count - 1).ForceZ = -loads.AxialPrimary(stage)
            ' MomentYY comes from MomentResults and MomentXX from ExtraResultsH, both negated.
            PointLoads(PointLoads.Count - 1).MomentYY = -loads.MomentResults(stage)
            PointLoads(PointLoads.Count - 1).MomentXX = -loads.ExtraResultsH(stage)
            PointLoads(PointLoads.Count - 1).CoordX = loads.X
            PointLoads(PointLoads.Count - 1).CoordZ = loads.Z
            PointLoads(PointLoads.Count - 1).CoordY = loads.Y
        End Sub
        ''' <summary>
        ''' The ByRef arguments are only read here. lprestress is a Single, so the Double length is
        ''' narrowed on assignment.
        ''' </summary>
        Public Sub addPrestress(ByRef isprestressed As Boolean, ByRef prestressForce As Double, ByRef LPrestress As Double)
            Me.isprestressed = isprestressed
            Me.prestressforce = prestressForce
            Me.lprestress = LPrestress
        End Sub
        ''' <summary>
        ''' Adds one NodeLoad for each load flagged isDynamicExcitation and skips the rest; nothing
        ''' is added when MyLoads is Nothing. NodeId holds the load's excitation multiplier id. FZ,
        ''' Mx and My are negated, with Mx going to MomentYY and My to MomentXX.
        ''' </summary>
        Public Sub addPointDynamicLoads(ByRef loads As LoadGroup, stage As Integer)
            If IsNothing(loads.MyLoads) = False Then
                For i = 0 To loads.MyLoads.Count - 1
                    If (loads.MyLoads(i).isDynamicExcitation = True) Then
                        PointDynamicLoads.Add(New NodeLoad)
                        PointDynamicLoads.Last.NodeId = loads.MyLoads(i).excitationMultiplierId
                        PointDynamicLoads.Last.ForceX = loads.MyLoads(i).FX(stage)
                        PointDynamicLoads.Last.ForceY = loads.MyLoads(i).FY(stage)
                        PointDynamicLoads.Last.ForceZ = -loads.MyLoads(i).FZ(stage)
                        PointDynamicLoads.Last.MomentYY = -loads.MyLoads(i).Mx(stage)
                        PointDynamicLoads.Last.MomentXX = -loads.MyLoads(i).My(stage)

                    End If
                Next
            End If


        End Sub
        ''' <summary>
        ''' Segments that are the same in all stages are read from stage column 0; the others are
        ''' read from istage, and only when active in that stage. Segments whose start and end
        ''' positions Li and Lf are equal have zero length and are skipped. The constructor takes x
        ''' start/end, z start/end, Li, Lf, then y start/end.
        ''' </summary>
        Public Sub addTrapezoidLoads(ByRef loads As SummaryTableBuilder.LoadCalculator, ByRef istage As Integer)
            If loads IsNot Nothing Then
                For i = 0 To loads.Segments.Count - 1
                    If (loads.Segments(i).IsSameAllStages = True) Then
                        If loads.StageSegments(i).Li(0) <> loads.StageSegments(i).Lf(0) Then
                            Me.TrapezoidalLoads.Add(New trapezoidload(loads.StageSegments(i).Qxs(0), loads.StageSegments(i).Qxf(0), loads.StageSegments(i).Qzs(0), loads.StageSegments(i).Qzf(0), loads.StageSegments(i).Li(0), loads.StageSegments(i).Lf(0), loads.StageSegments(i).Qys(0), loads.StageSegments(i).Qyf(0)))
                        End If

                    Else
                        If loads.Segments(i).IsActive(istage) Then
                            If loads.StageSegments(i).Li(istage) <> loads.StageSegments(i).Lf(istage) Then
                                Me.TrapezoidalLoads.Add(New trapezoidload(loads.StageSegments(i).Qxs(istage), loads.StageSegments(i).Qxf(istage), loads.StageSegments(i).Qzs(istage), loads.StageSegments(i).Qzf(istage), loads.StageSegments(i).Li(istage), loads.StageSegments(i).Lf(istage), loads.StageSegments(i).Qys(istage), loads.StageSegments(i).Qyf(istage)))
                            End If
                        End If
                    End If
                Next
            End If

        End Sub
        Public Sub addmesh()

        End Sub
        ''' <summary>
        ''' Forwards to ParseMeshPilegroup with the local i, jid and kid counters all starting at 0
        ''' and a fourth argument of 0.
        ''' </summary>
        Public Sub ParseMeshsingle3D(ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal ist As Integer, ByRef TipPlate As HelicPlateResults, ByRef Plates() As HelicPlateResults, ByRef UseCylinderModeB As Boolean)
            Dim i, jid, kid As Integer
            ParseMeshPilegroup(i, jid, kid, 0, stressPoint, ist, TipPlate, Plates, UseCylinderModeB)
        End Sub

        ''' <summary>
        ''' Returns an untyped p-y curve object chosen by soil.PYmodel: 0 SandAPI, 1 SandReese, 2
        ''' siltReese, 3 StiffClayReeseNW, 4 StiffClayReeseW, 5 weakRockReese, 6 ClayMatlock.
        ''' Strengths are scaled by ConvC, unit weights by ConvG and kReese by ConvFSUB before being
        ''' passed in.
        ''' </summary>
        Public Function getSPTlayer(ByRef StressVtotal As Single, soil As EarthPressure.SoilLayer2, z As Single)
            Dim convC As Double = MOD_3D_Project.GeneralInfo().ConvC
            Dim convG As Double = MOD_3D_Project.GeneralInfo().ConvG
            Dim convFsub As Double = MOD_3D_Project.GeneralInfo().ConvFSUB
            Select Case soil.PYmodel
                Case 0
                    Dim p As New SandAPI
                    p.UnderWater = False
                    ' The two depths are z + Depth0 and z - 0.5·|z| + Depth0. For z = 4 and Depth0
                    ' = 1 these are 5 and 3. Every branch sets UnderWater to False and
                    ' SurfaceDepth to Depth0.
                    p.inputSandAPI(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.FrictionAngle, StressVtotal, soil.UnitWeightTotal * convG, lateralinfo.IsCyclicLoading, soil.kReese * convFsub)
                    p.SurfaceDepth = Depth0
                    Return p
                Case 6
                    Dim p As New ClayMatlock
                    p.UnderWater = False
                    p.inputClayMatlock(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.UndrainedShearStrength * convC, StressVtotal, soil.UnitWeightTotal * convG, 0.5, soil.e50, lateralinfo.IsCyclicLoading)
                    p.SurfaceDepth = Depth0

                    Return p
                Case 1
                    Dim p As New SandReese
                    p.UnderWater = False
                    p.inputSandReese(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.FrictionAngle, StressVtotal, soil.UnitWeightTotal * convG, lateralinfo.IsCyclicLoading, soil.kReese * convFsub)
                    p.SurfaceDepth = Depth0

                    Return p
                Case 2
                    Dim p As New siltReese
                    p.UnderWater = False
                    p.inputSiltReese(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.FrictionAngle, soil.Cohesion * convC, StressVtotal, soil.UnitWeightTotal * convG, lateralinfo.IsCyclicLoading, soil.kReese * convFsub)
                    p.SurfaceDepth = Depth0

                    Return p

                Case 5
                    Dim p As New weakRockReese
                    p.UnderWater = False
                    ' RockQu and ElasticModulus are passed without any conversion factor, unlike
                    ' the strengths in the other branches.
                    p.inputweakRockReese(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.RockQu, StressVtotal, soil.UnitWeightTotal * convG, soil.ElasticModulus, 0, 0.0005)
                    p.SurfaceDepth = Depth0

                    Return p

                Case 4
                    Dim p As New StiffClayReeseW
                    p.UnderWater = False
                    p.inputStiffClayW(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.UndrainedShearStrength * convC, StressVtotal, soil.UnitWeightTotal * convG, soil.e50, lateralinfo.IsCyclicLoading)
                    p.SurfaceDepth = Depth0

                    Return p
                Case 3
                    Dim p As New StiffClayReeseNW
                    p.UnderWater = False
                    p.inputStiffClayNW(gw, z + Depth0, z - 0.5 * Math.Abs(z) + Depth0, soil.UndrainedShearStrength * convC, StressVtotal, soil.UnitWeightTotal * convG, 0.5, soil.e50, lateralinfo.IsCyclicLoading, lateralinfo.NoCycles)
                    p.SurfaceDepth = Depth0

                    Return p
            End Select
            ' Any PYmodel value outside 0 to 6 yields Nothing, so callers must handle a missing
            ' curve.
            Return Nothing
        End Function
        ''' <summary>
        ''' Empties the nodes, restrained nodes, beam elements and p-y elements. The load lists
        ''' filled by the add methods are left untouched.
        ''' </summary>
        Public Sub clearMesh()
            PileNodes.Clear()
            restrictedNodes.Clear()
            PileElements.Clear()


            PYElements.Clear()

        End Sub
        ''' <summary>
        ''' Radius is the first section's diameter times ConvDX, halved. Returns True for points
        ''' inside the circle about (Xinit, Yinit) or up to 0.0001 outside it; for example, D = 0.6
        ''' gives R = 0.3, so a point 0.3 from the centre counts.
        ''' </summary>
        Public Function WithinPerimeterTop(ByRef xp As Double, ByRef yp As Double)
            Return (CDbl(ModMain.NonHelicalSections(Li(0).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo().ConvDX / 2) - Math.Sqrt((xp - Xinit) ^ 2 + (yp - Yinit) ^ 2) >= -0.0001)
        End Function
        Public Function getPerimeterSegments() As List(Of meshNodePY)
            Dim nodes As New List(Of meshNodePY) 'nodes defining Pile cross section
            Dim R As Double = ModMain.NonHelicalSections(Li(0).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo().ConvDX / 2
            ' Thirteen nodes at 30° steps with z = 0. The node for k = 12 repeats the one for k =
            ' 0, closing the outline.
            For k = 0 To 12
                nodes.Add(New meshNodePY(0, Xinit + R * Math.Cos(k / 12 * 2 * Math.PI), Yinit + R * Math.Sin(k / 12 * 2 * Math.PI), 0))
            Next
            Return nodes
        End Function
        ''' <summary>
        ''' Adds each distinct section radius once, as a centre point plus four quadrant points
        ''' joined by four arcs. Radii are compared by exact equality. Points go through
        ''' CheckIfExistingElseNewPoint, so coincident points are shared between sections. The
        ''' target size is min(lm, R/2): R = 0.3 and lm = 0.5 give 0.15.
        ''' </summary>
        Public Sub AddSectionMesh(ByRef mesh As meshGMSH, ByRef xc As Double, ByRef yc As Double, ByRef lm As Double)
            Dim Loadedradii As New List(Of Double)
            For i = 0 To Li.Count - 1
                Dim R As Double = ModMain.NonHelicalSections(Me.Li(i).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo().ConvDX / 2
                Dim exists As Boolean = False
                For k = 0 To Loadedradii.Count - 1
                    If (Loadedradii(k) = R) Then exists = True
                Next
                If (exists = False) Then

                    Dim dtarget = Math.Min(lm, R / 2)
                    Dim idp As Double = mesh.CheckIfExistingElseNewPoint(xc, yc, dtarget, True)
                    Dim id1 As Double = mesh.CheckIfExistingElseNewPoint(xc + R, yc, dtarget, True)
                    Dim id2 As Double = mesh.CheckIfExistingElseNewPoint(xc, yc - R, dtarget, True)
                    Dim id3 As Double = mesh.CheckIfExistingElseNewPoint(xc - R, yc, dtarget, True)
                    Dim id4 As Double = mesh.CheckIfExistingElseNewPoint(xc, yc + R, dtarget, True)
                    mesh.addSoleNode(idp)


                    ' Arcs run +x, -y, -x, +y, each using the centre as its middle point, so the
                    ' four together close the full circle. The Double ids are converted with CInt
                    ' to index mesh.points.
                    mesh.arcsegments.Add(New meshArcSegment(mesh.points(CInt(id1)), mesh.points(CInt(idp)), mesh.points(CInt(id2))))
                    mesh.arcsegments.Add(New meshArcSegment(mesh.points(CInt(id2)), mesh.points(CInt(idp)), mesh.points(CInt(id3))))
                    mesh.arcsegments.Add(New meshArcSegment(mesh.points(CInt(id3)), mesh.points(CInt(idp)), mesh.points(CInt(id4))))
                    mesh.arcsegments.Add(New meshArcSegment(mesh.points(CInt(id4)), mesh.points(CInt(idp)), mesh.points(CInt(id1))))


                    Loadedradii.Add(R)
                End If
            Next
        End Sub
        ''' <summary>
        ''' For every section, not just distinct radii, gathers the active arcs lying on that
        ''' section's circle and adds one edge field with 1-based sequential ids. With R = 0.3 and
        ''' lm = 0.5, dtarget is 0.15 and L = min(0.3, 0.25) = 0.25. minmeshPile is only ever
        ''' lowered, to 4·dtarget = 0.6 here if that is smaller.
        ''' </summary>
        Public Sub addMeshField(ByRef mesh As meshGMSH, ByRef xc As Double, ByRef yc As Double, ByRef lm As Double, Optional ByRef minmeshPile As Double = 0)
            For i = 0 To Li.Count - 1
                Dim segms As New List(Of Integer)
                Dim R As Double = ModMain.NonHelicalSections(Me.Li(i).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo().ConvDX / 2
                Dim dtarget = Math.Min(lm, R / 2)
                For k = 0 To mesh.arcsegments.Count - 1
                    If (mesh.arcsegments(k).Active = True) Then
                        ' Both end points must satisfy |dx² + dy² - R²| ≤ 0.0001, a tolerance on
                        ' the squared distance rather than on the distance itself.
                        If (Math.Abs((mesh.arcsegments(k).Node1.x - xc) ^ 2 + (mesh.arcsegments(k).Node1.y - yc) ^ 2 - R ^ 2) <= 0.0001 AndAlso Math.Abs((mesh.arcsegments(k).Node3.x - xc) ^ 2 + (mesh.arcsegments(k).Node3.y - yc) ^ 2 - R ^ 2) <= 0.0001) Then
                            segms.Add(mesh.arcsegments(k).id)
                        End If
                    End If
                Next
                Dim L = Math.Min(2 * dtarget, 0.5 * lm)
                Dim dtargetB = lm
                mesh.meshEdgeFields.Add(New MeshFieldedge(mesh.meshEdgeFields.Count + 1, segms, dtarget, lm, L, dtargetB))
                minmeshPile = Math.Min(minmeshPile, 4 * dtarget)
            Next

        End Sub
        Public Sub pointInPile(ByRef x As Double, ByRef y As Double, ByRef z As Double)

        End Sub
        ''' <summary>
        ''' Handles only a numeric perimeter, which is treated as a radius. Returns True when the
        ''' point's distance from (xc, yc) is within 0.0001 of that radius; a non-numeric perimeter
        ''' returns Nothing, which reads as False in an If.
        ''' </summary>
        Public Function pointInPilePerimeter(ByRef perimeter As Object, ByRef x As Double, ByRef y As Double, ByRef xc As Double, ByRef yc As Double)
            If (IsNumeric(perimeter)) Then
                Dim distX As Double = x - xc
                Dim distY As Double = y - yc
                Dim radiusC As Double = perimeter
                If (Math.Abs(Math.Sqrt(distX ^ 2 + distY ^ 2) - perimeter) < 0.0001) Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike pointInPilePerimeter, this also accepts interior points: it tests whether the
        ''' squared distance minus the squared radius is below 1e-8.
        ''' </summary>
        Public Function pointWithinPilePerimeter(ByRef perimeter As Object, ByRef x As Double, ByRef y As Double, ByRef xc As Double, ByRef yc As Double)
            If (IsNumeric(perimeter)) Then
                Dim distX As Double = x - xc
                Dim distY As Double = y - yc
                Dim radiusC As Double = perimeter
                If ((distX ^ 2 + distY ^ 2 - perimeter ^ 2) < 0.00000001) Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Has every pile node record its point loads and every pile element record its trapezoidal
        ''' loads.
        ''' </summary>
        Public Sub recordPileLoads()
            Dim lengthPile As Integer = PileNodes.Count
            For i As Integer = 1 To lengthPile
                PileNodes(i - 1).recordPointLoad3D()
            Next
            Dim length As Integer = PileElements.Count
            For i As Integer = 1 To length
                PileElements(i - 1).recordtrapezoidalLoad3D()
            Next
        End Sub

        ''' <summary>
        ''' Chooses the zero-length interface springs when FrictionInterface is set, and fixed
        ''' equalDOF links otherwise.
        ''' </summary>
        Public Sub recordConnectionFEMsoil(ByRef soilnodes As List(Of NodeLORNETIA), ByRef nodeid As Integer, ByRef eleid As Integer, ByRef geotrid As Integer, ByRef matrid As Integer, ByRef FrictionInterface As Boolean)
            If (FrictionInterface = True) Then
                interfaceFEMsoilConnection(soilnodes, nodeid, eleid, geotrid, matrid)
            Else
                fixedFEMsoilConnection(soilnodes, nodeid, eleid, geotrid, matrid)
            End If
        End Sub
        ''' <summary>
        ''' For each pile node, each entry of the perimeter array returned by getPerimeterAtZ, and
        ''' each soil node at the same level lying on that perimeter, writes a new node at the soil
        ''' point. It then writes a beam from the pile node to that new node and an equalDOF tying
        ''' the soil node's first three DOFs to it. Every counter is incremented before use.
        ''' </summary>
        Public Sub fixedFEMsoilConnection(ByRef soilnodes As List(Of NodeLORNETIA), ByRef nodeid As Integer, ByRef eleid As Integer, ByRef geotrid As Integer, ByRef matrid As Integer)
            geotrid = geotrid + 1
            PrintLine(1, "geomTransf Linear " & geotrid & " 0 0 1")
            PrintLine(1, "#Nodes Connection Pile with soil Medium (3d perimeter pile)")
            For i = 0 To PileNodes.Count - 1
                Dim perimeter = getPerimeterAtZ(PileNodes(i).z)
                For j = 0 To perimeter.getupperbound(0)
                    For k = 0 To soilnodes.Count - 1
                        ' Levels are matched after rounding to 4 decimals, so 1.23449 and 1.2345
                        ' count as the same z.
                        If (Math.Round(soilnodes(k).z, 4) = Math.Round(PileNodes(i).z, 4)) Then
                            If (pointInPilePerimeter(perimeter(j), soilnodes(k).x, soilnodes(k).y, PileNodes(i).x, PileNodes(i).y)) Then
                                nodeid = nodeid + 1
                                PrintLine(1, "node " & nodeid & " " & soilnodes(k).x & " " & soilnodes(k).y & " " & soilnodes(k).z)
                                eleid = eleid + 1
                                PrintLine(1, "element elasticBeamColumn " & eleid & " " & PileNodes(i).id & " " & nodeid & " 1 1000000 600000 1 1 1 " & geotrid)
                                PrintLine(1, "equalDOF " & soilnodes(k).id & " " & nodeid & "  1 2 3;")
                            End If
                        End If
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' First pass records matching soil/pile node pairs in two lists that share an index. Later
        ''' passes write the pile-side beam nodes and then the spring nodes from those pairs.
        ''' </summary>
        Public Sub interfaceFEMsoilConnection(ByRef soilnodes As List(Of NodeLORNETIA), ByRef nodeid As Integer, ByRef eleid As Integer, ByRef geotrid As Integer, ByRef matrid As Integer)
            PrintLine(1, "#Nodes Connection Pile with soil Medium (3d perimeter pile)")
            Dim NewPilenodes As New List(Of NodeLORNETIA)
            Dim NewSoilnodes As New List(Of NodeLORNETIA)
            Dim pilenodeid As New List(Of Integer)
            For i = 0 To PileNodes.Count - 1
                Dim perimeter = getPerimeterAtZ(PileNodes(i).z)
                For j = 0 To perimeter.getupperbound(0)
                    For k = 0 To soilnodes.Count - 1
                        If (Math.Round(soilnodes(k).z, 4) = Math.Round(PileNodes(i).z, 4)) Then
                            If (pointInPilePerimeter(perimeter(j), soilnodes(k).x, soilnodes(k).y, PileNodes(i).x, PileNodes(i).y)) Then
                                NewSoilnodes.Add(New NodeLORNETIA(soilnodes(k).id, soilnodes(k).x, soilnodes(k).y, soilnodes(k).z))
                                NewPilenodes.Add(New NodeLORNETIA(PileNodes(i).id, PileNodes(i).x, PileNodes(i).y, PileNodes(i).z))
                            End If
                        End If
                    Next
                Next
            Next
            ' Nodes defined after this builder command get 6 DOFs, matching the beam elements
            ' written next.
            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")
            geotrid = geotrid + 1
            PrintLine(1, "geomTransf Linear " & geotrid & " 0 0 1")
            For i = 0 To NewPilenodes.Count - 1
                nodeid = nodeid + 1
                PrintLine(1, "node " & nodeid & " " & NewSoilnodes(i).x & " " & NewSoilnodes(i).y & " " & NewSoilnodes(i).z)
                ' Remembers each beam end node so the second pass can tie its matching 3-DOF node
                ' to it, index for index.
                pilenodeid.Add(nodeid)

                eleid = eleid + 1
                PrintLine(1, "element elasticBeamColumn " & eleid & " " & NewPilenodes(i).id & " " & nodeid & " 1 200000000 120000000 1 1 1 " & geotrid)


            Next
            ' Switches to 3 DOFs so the spring-side nodes match the soil nodes they connect to.
            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 3")
            For i = 0 To NewPilenodes.Count - 1
                nodeid = nodeid + 1
                PrintLine(1, "node " & nodeid & " " & NewSoilnodes(i).x & " " & NewSoilnodes(i).y & " " & NewSoilnodes(i).z)
                PrintLine(1, "equalDOF " & nodeid & " " & pilenodeid(i) & "  1 2 3;")
                ' A new elastic material is written for every pair and used in all three spring
                ' directions.
                matrid += 1
                PrintLine(1, "uniaxialMaterial Elastic " & matrid & " 20000000000")
                eleid = eleid + 1
                PrintLine(1, "element zeroLength " & eleid & " " & NewSoilnodes(i).id & " " & nodeid & " -mat " & matrid & " " & matrid & " " & matrid & " -dir 1 2 3")

            Next

            ' Restores 6 DOFs so later commands written to the file define beam-compatible nodes.
            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")

        End Sub
    End Class
End Module
