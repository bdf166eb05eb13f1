Partial Friend Class FeModelImporter


    '##############################################################################################
    '##############################################################################################
    '                                   SOIL BODIES BY FEA
    '##############################################################################################
    '##############################################################################################

    ''' <summary>
    ''' Water pressure loads normal to the soil element faces lying on the ground surface, for each stage.
    ''' </summary>
    Public Sub Construct3DwaterSurfacesoilLoad()

        ' For every stage, scans every face of every soil element and, when the face centroid lies
        ' on that stage's ground surface away from its boundaries, applies a pressure of
        ' _pendingValue times the height of that stage's water surface above the centroid, acting
        ' along the face normal. The stage index also selects Surfaces and WaterSurfaces, so both
        ' lists need an entry for every stage in the loop range.
        For Istg = BinaryResources.GetInt(1) To Nstages

            'surface load constant load applied on faces of the quad, no need to specify interpolation order
            Dim StgAct(Nstages) As Boolean
            ' StgAct is reallocated each stage, so every load built in this pass is active only in
            ' stage Istg.
            StgAct(Istg) = True

            For iq = BinaryResources.GetInt(1) To Me.TetraElements.Count - 1

                For iface = BinaryResources.GetInt(1) To BinaryResources.GetInt(2)

                    'check mid point on surface face
                    If Me.Surfaces(Istg).pointOnSurface_exclBoundaries(Me.TetraElements(iq).FaceCentroidX(iface), Me.TetraElements(iq).FaceCentroidY(iface), Me.TetraElements(iq).FaceCentroidZ(iface)) Then

                        'normal load on surface face of the quad

                        Dim torreEfim As Double
                        ' Rounded to the number of decimals given by BinaryResources.GetInt(2).
                        ' Example: water at 5 and centroid at 2 give 3 * _pendingValue before
                        ' rounding; a water surface below the centroid gives a negative value.
                        torreEfim = Math.Round(Me._pendingValue * (Me.WaterSurfaces(Istg).SurfaceElevationAtHorPoint(Me.TetraElements(iq).FaceCentroidX(iface), Me.TetraElements(iq).FaceCentroidY(iface), Me.TetraElements(iq).FaceCentroidZ(iface)) - Me.TetraElements(iq).FaceCentroidZ(iface)), BinaryResources.GetInt(2))

                        ' Only pressures above the BinaryResources threshold become loads, so
                        ' faces above the water or with negligible head get nothing.
                        If torreEfim > BinaryResources.GetDouble(8) Then

                            Dim norm() As Double = Me.TetraElements(iq).TriangleNormalFace(iface)
                            ' Force arrays are indexed by stage; only the entry for Istg is filled
                            ' and the rest stay zero.
                            Dim fx(Nstages) As Double, fy(Nstages) As Double, fz(Nstages) As Double

                            ' Each force component is the pressure times the matching component of
                            ' the face normal from TriangleNormalFace.
                            fx(Istg) = torreEfim * norm(BinaryResources.GetInt(1))
                            fy(Istg) = torreEfim * norm(1)
                            fz(Istg) = torreEfim * norm(BinaryResources.GetInt(3))

                            'applied force
                            Dim faceNodes As List(Of FEnode3D) = Me.TetraElements(iq).NodesOfFace(iface)
                            ' The name includes the stage and the current AreaLoads count, so each
                            ' load created here gets a distinct name.
                            Dim planeLoad As New FEplaneloadSoil3D("DiaphragmLateralWallPressure_Integral on_Stg." & Istg & "_" & Me.AreaLoads.Count, faceNodes, fx, fy, fz, StgAct, BinaryResources.GetDouble(314), Nstages)
                            'Loads on Solid
                            planeLoad.loadElements.Add(Me.TetraElements(iq))
                            ' The element and face number are stored together so the load stays
                            ' tied to the face it acts on.
                            planeLoad.loadElementFaces.Add(iface)
                            Me.AreaLoads.Add(planeLoad)

                        End If

                    End If

                Next

            Next

        Next
        ' Runs once after all stages, so the load scale includes every water load just added.
        calculateMaxLoadScale()
    End Sub

    ''' <summary>
    ''' Linear triangular water load
    ''' </summary>
    Public Sub Construct3DwaterAboveSurfaceWallLoads()

        ' For each wall and each stage in which it is active, samples the water head a short
        ' distance out on both sides of the wall plane at every wall node, then turns those nodal
        ' values into meshless area loads on the wall's shell elements. Side one, along the
        ' normal, stores negative values and side two positive ones, so after multiplying by the
        ' normal both push toward the wall.
        Dim local_x As Double, local_y As Double, local_z As Double

        For Each s As FEslab3D In Me.walls
            Dim normalMaxConst As Double() = New Double(BinaryResources.GetInt(2) - 1) {}
            normalMaxConst = s.WallPlane.norm

            'revert to calculate normal on other direction
            If CountryLookup.Project3D.Slots.Count() = 0 Then
                ' When CountryLookup.Project3D.Slots is empty all three normal components are
                ' negated, which swaps the side treated as side one.
                normalMaxConst(BinaryResources.GetInt(1)) = -normalMaxConst(BinaryResources.GetInt(1))
                normalMaxConst(1) = -normalMaxConst(1)
                normalMaxConst(BinaryResources.GetInt(3)) = -normalMaxConst(BinaryResources.GetInt(3))
            End If

            For Istg = BinaryResources.GetInt(1) To Nstages

                ' Reallocated per stage so loads built here are active only in stage Istg.
                Dim StgAct(Nstages) As Boolean
                StgAct(Istg) = True

                If s.isActive(Istg) Then

                    ' Nodal values for side one and side two start at zero; a node keeps zero
                    ' where its probe point is below the ground or above the water.
                    Dim distributedloadsX(s.slabNodes.Count - 1) As Double, distributedloadsY(s.slabNodes.Count - 1) As Double
                    ' Values are stored at id - minid, so slab node ids are expected to run
                    ' contiguously upward from the first slab node's id; the element loop reads
                    ' them back with the same offset.
                    Dim minid As Integer = s.slabNodes(BinaryResources.GetInt(1)).id
                    For [iN] = BinaryResources.GetInt(1) To s.slabNodes.Count - 1

                        ' Probe point offset from the node by BinaryResources.GetDouble(240) along
                        ' the normal.
                        local_x = s.slabNodes([iN]).x + normalMaxConst(BinaryResources.GetInt(1)) * BinaryResources.GetDouble(240)
                        local_y = s.slabNodes([iN]).y + normalMaxConst(1) * BinaryResources.GetDouble(240)
                        local_z = s.slabNodes([iN]).z + normalMaxConst(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(240)

                        'calculate distributed gate plane load outside point 1
                        If Me.Surfaces(Istg).pointAboveOrOnSurface(local_x, local_y, local_z) Then

                            Dim elev11 As Double = Me.WaterSurfaces(Istg).SurfaceElevationAtHorPoint(local_x, local_y, local_z)
                            If local_z < elev11 Then
                                ' Example: water at 6 and probe at 2 store -4 * _pendingValue.
                                distributedloadsX([iN]) = -(elev11 - local_z) * Me._pendingValue
                            End If
                        End If

                        ' Same probe on the opposite side of the wall.
                        local_x = s.slabNodes([iN]).x - normalMaxConst(BinaryResources.GetInt(1)) * BinaryResources.GetDouble(240)
                        local_y = s.slabNodes([iN]).y - normalMaxConst(1) * BinaryResources.GetDouble(240)
                        local_z = s.slabNodes([iN]).z - normalMaxConst(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(240)

                        'calculate distributed gate plane load on the other side
                        If Me.Surfaces(Istg).pointAboveOrOnSurface(local_x, local_y, local_z) Then
                            Dim elev11 As Double = Me.WaterSurfaces(Istg).SurfaceElevationAtHorPoint(local_x, local_y, local_z)
                            If local_z < elev11 Then
                                ' Example: water at 6 and probe at 2 store +4 * _pendingValue, the
                                ' mirror of side one.
                                distributedloadsY([iN]) = (elev11 - local_z) * Me._pendingValue
                            End If
                        End If

                    Next

                    ' Each shell element gets a load for a side only when the probe from its
                    ' centroid on that side is above or on the ground and at least one of its
                    ' three corner values passes the threshold.
                    For iele = BinaryResources.GetInt(1) To s.slabElements.Count - 1

                        Dim normalLoad1X() As Double, normalLoad2X() As Double, normalLoad3X() As Double

                        'sideon 1
                        ' define new loads
                        If Me.Surfaces(Istg).pointAboveOrOnSurface(s.slabElements(iele).CentroidX + normalMaxConst(BinaryResources.GetInt(1)) * BinaryResources.GetDouble(240), s.slabElements(iele).CentroidY + normalMaxConst(1) * BinaryResources.GetDouble(240), s.slabElements(iele).CentroidZ + normalMaxConst(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(240)) Then
                            ' Side one values are zero or negative, hence the less-than test
                            ' against the threshold.
                            If distributedloadsX(s.slabElements(iele).Node1.id - minid) < BinaryResources.GetDouble(8) Or distributedloadsX(s.slabElements(iele).Node2.id - minid) < BinaryResources.GetDouble(8) Or distributedloadsX(s.slabElements(iele).Node3.id - minid) < BinaryResources.GetDouble(8) Then
                                normalLoad1X = New Double(BinaryResources.GetInt(2) - 1) {}
                                ' Each corner load component is the nodal value times the same
                                ' normal component, so a value of -4 * _pendingValue scales the
                                ' whole normal by that amount.
                                normalLoad1X(BinaryResources.GetInt(1)) = distributedloadsX(s.slabElements(iele).Node1.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad1X(1) = distributedloadsX(s.slabElements(iele).Node1.id - minid) * normalMaxConst(1)
                                normalLoad1X(BinaryResources.GetInt(3)) = distributedloadsX(s.slabElements(iele).Node1.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                normalLoad2X = New Double(BinaryResources.GetInt(2) - 1) {}
                                normalLoad2X(BinaryResources.GetInt(1)) = distributedloadsX(s.slabElements(iele).Node2.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad2X(1) = distributedloadsX(s.slabElements(iele).Node2.id - minid) * normalMaxConst(1)
                                normalLoad2X(BinaryResources.GetInt(3)) = distributedloadsX(s.slabElements(iele).Node2.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                normalLoad3X = New Double(BinaryResources.GetInt(2) - 1) {}
                                normalLoad3X(BinaryResources.GetInt(1)) = distributedloadsX(s.slabElements(iele).Node3.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad3X(1) = distributedloadsX(s.slabElements(iele).Node3.id - minid) * normalMaxConst(1)
                                normalLoad3X(BinaryResources.GetInt(3)) = distributedloadsX(s.slabElements(iele).Node3.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                ' Loads are stored on the wall itself rather than in AreaLoads,
                                ' and each is drawn in sky blue for stage Istg.
                                s.arealoads_meshless.Add(New FEShellAreaLoad3D_meshless(normalLoad1X, normalLoad2X, normalLoad3X, StgAct, s.slabElements(iele)))
                                'Paint the load
                                s.arealoads_meshless.Last().updateGraphics(Me.OffsetY, Me.OffsetX, Istg, Color.SkyBlue)
                            End If
                        End If

                        'sideon 2
                        If Me.Surfaces(Istg).pointAboveOrOnSurface(s.slabElements(iele).CentroidX - normalMaxConst(BinaryResources.GetInt(1)) * BinaryResources.GetDouble(240), s.slabElements(iele).CentroidY - normalMaxConst(1) * BinaryResources.GetDouble(240), s.slabElements(iele).CentroidZ - normalMaxConst(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(240)) Then
                            ' Side two values are zero or positive, hence the greater-than test.
                            If distributedloadsY(s.slabElements(iele).Node1.id - minid) > BinaryResources.GetDouble(8) Or distributedloadsY(s.slabElements(iele).Node2.id - minid) > BinaryResources.GetDouble(8) Or distributedloadsY(s.slabElements(iele).Node3.id - minid) > BinaryResources.GetDouble(8) Then
                                normalLoad1X = New Double(BinaryResources.GetInt(2) - 1) {}
                                normalLoad1X(BinaryResources.GetInt(1)) = distributedloadsY(s.slabElements(iele).Node1.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad1X(1) = distributedloadsY(s.slabElements(iele).Node1.id - minid) * normalMaxConst(1)
                                normalLoad1X(BinaryResources.GetInt(3)) = distributedloadsY(s.slabElements(iele).Node1.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                normalLoad2X = New Double(BinaryResources.GetInt(2) - 1) {}
                                normalLoad2X(BinaryResources.GetInt(1)) = distributedloadsY(s.slabElements(iele).Node2.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad2X(1) = distributedloadsY(s.slabElements(iele).Node2.id - minid) * normalMaxConst(1)
                                normalLoad2X(BinaryResources.GetInt(3)) = distributedloadsY(s.slabElements(iele).Node2.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                normalLoad3X = New Double(BinaryResources.GetInt(2) - 1) {}
                                normalLoad3X(BinaryResources.GetInt(1)) = distributedloadsY(s.slabElements(iele).Node3.id - minid) * normalMaxConst(BinaryResources.GetInt(1))
                                normalLoad3X(1) = distributedloadsY(s.slabElements(iele).Node3.id - minid) * normalMaxConst(1)
                                normalLoad3X(BinaryResources.GetInt(3)) = distributedloadsY(s.slabElements(iele).Node3.id - minid) * normalMaxConst(BinaryResources.GetInt(3))
                                s.arealoads_meshless.Add(New FEShellAreaLoad3D_meshless(normalLoad1X, normalLoad2X, normalLoad3X, StgAct, s.slabElements(iele)))
                                'Paint the load
                                s.arealoads_meshless.Last().updateGraphics(Me.OffsetY, Me.OffsetX, Istg, Color.SkyBlue)
                            End If
                        End If


                    Next

                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the line cut nodes from the current TetraElements, the same call ConstructModel
    ''' makes at its end; nothing happens when LineGraphics is not set.
    ''' </summary>
    Public Sub createLineCutNodes()
        'creates from triangulated structure extensions surface cut points 
        If Not IsNothing(Me.LineGraphics) Then Me.LineGraphics.createNodes(Me.TetraElements, Me.Project)
    End Sub
    ''' <summary>
    ''' Same pattern for the plane section triangles, skipped when PlaneSection is not set.
    ''' </summary>
    Public Sub createPlaneCutTriangles()

        If Not IsNothing(Me.PlaneSection) Then Me.PlaneSection.createTriangles(Me.TetraElements, Me.Project)


    End Sub

    ''' <summary>
    ''' Asks each secondary beam, and the grouted beam of each tieback, to check itself; nothing is
    ''' returned here, so any outcome comes from those healthCheck calls.
    ''' </summary>
    Public Sub CheckModelHealth()
        'verify joined modelpart/end nodes to check general healthy geometry
        '1 tie-back grouted beyond interface

        For ia = BinaryResources.GetInt(1) To Me.SecondaryBeams.Count - 1


            Me.SecondaryBeams(ia).healthCheck()

        Next
        For ia = BinaryResources.GetInt(1) To Me.Tiebacks.Count - 1


            Me.Tiebacks(ia).GroutedBeam.healthCheck()

        Next

    End Sub

    ''' <summary>
    ''' Keeps the mesh nodes and elements below the ground, sorts and renumbers them, then assigns
    ''' interface regions and soil properties on that final numbering. The soil nodes are then
    ''' appended to Nodes, so Nodes begins with the soil nodes and structural parts add theirs
    ''' after.
    ''' </summary>
    Public Sub ConstructSoilModel()

        AssignSoilelementsNodesWithMesh()

        ' Must precede AssignInterfaceRegions so that region assignment sees the final node ids.
        SortNodesByDepthLocation()

        'check if soils nodes exist within regions of interface and assign them to soilRSI members accordingly
        AssignInterfaceRegions()

        ApplyPropertiesonSoils()

        For ispf = BinaryResources.GetInt(1) To Me.Nodes2.Count - 1

            Me.Nodes.Add(Me.Nodes2(ispf))

        Next


    End Sub

    ''' <summary>
    ''' Keeps each Gmsh node that is not above at least one surface and each element whose centroid
    ''' is not above at least one surface, giving both consecutive 1-based ids. Element node ids are
    ''' translated from Gmsh ids through newsolidNodeIds.
    ''' </summary>
    Public Sub AssignSoilelementsNodesWithMesh()

        'construct soil mesh from Gmsh Delauney mesh 
        'We start with a soil mesh
        'assign soil nodes and elements to Layer Zone constructed (ready to be strcutured, but yet unstructured)
        'this zone is compared against the model surfaces including the model mesh of all surfaces

        Dim newsolidNodeIds(Me.Mesh.nodes.Count) As Double
        ' counter grows together with Nodes2, so with Nodes2 empty at the start, as after
        ' resetModel, each map entry equals the id just given to that node.
        Dim counter As Integer = 1

        ' newsolidNodeIds has one slot more than there are Gmsh nodes and is indexed by Gmsh id; a
        ' dropped node keeps the default 0, which is what an element corner pointing at it would
        ' receive.
        For ips = BinaryResources.GetInt(1) To Me.Mesh.nodes.Count - 1

            'create soil nodes that are only underneath surface of the ground 
            'check that all soil surface positions get the same node under 
            For isurf = BinaryResources.GetInt(1) To Me.Surfaces.Count - 1
                'check node is below surface anywhere over the surface
                If Not Me.Surfaces(isurf).pointaboveSurface(Me.Mesh.nodes(ips).x, Me.Mesh.nodes(ips).y, Me.Mesh.nodes(ips).z) Then

                    Me.Nodes2.Add(Me.Mesh.nodes(ips).copyme)
                    Me.Nodes2(Me.Nodes2.Count - 1).id = Me.Nodes2.Count
                    'relation between gmsh nodes and actual nodes
                    newsolidNodeIds(Me.Mesh.nodes(ips).id) = counter
                    counter = counter + 1
                    ' Stops at the first surface the node is not above, so each node is added once
                    ' however many surfaces it lies under.
                    Exit For
                End If
            Next
        Next

        'soilbodies assignment
        For ips = BinaryResources.GetInt(1) To Me.Mesh.TetraQuadElements.Count - 1
            'create soil elements that are only underneath surface of the ground 
            For isurf = BinaryResources.GetInt(1) To Me.Surfaces.Count - 1
                'check element centroid is below surface anywhere over the surface
                If Not Me.Surfaces(isurf).pointaboveSurface(Me.Mesh.TetraQuadElements(ips).CentroidX, Me.Mesh.TetraQuadElements(ips).CentroidY, Me.Mesh.TetraQuadElements(ips).CentroidZ) Then

                    Me.TetraElements.Add(Me.Mesh.TetraQuadElements(ips).copyme)
                    ' Element ids follow list position, like node ids.
                    Me.TetraElements(Me.TetraElements.Count - 1).ElementId = Me.TetraElements.Count
                    'solid renumbered nodes
                    Me.TetraElements(Me.TetraElements.Count - 1).Node1.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node1.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node2.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node2.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node3.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node3.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node4.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node4.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node5.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node5.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node6.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node6.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node7.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node7.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node8.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node8.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node9.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node9.id))
                    Me.TetraElements(Me.TetraElements.Count - 1).Node10.id = CInt(newsolidNodeIds(Me.Mesh.TetraQuadElements(ips).Node10.id))

                    Exit For
                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Compares every pair of soil nodes for exactly equal x, y and z, so nodes differing only by
    ''' rounding are not reported; the number of comparisons grows with the square of the node
    ''' count. The collected lists serve only the count that decides whether the message appears.
    ''' </summary>
    Public Sub CheckDoubleNodes()
        Dim Ndouble As New List(Of FEnode3D)
        Dim NdoubleComp As New List(Of FEnode3D)

        For i = BinaryResources.GetInt(1) To Me.Nodes2.Count - 1
            For j = i + 1 To Me.Nodes2.Count - 1
                If Me.Nodes2(i).x = Me.Nodes2(j).x Then
                    If Me.Nodes2(i).y = Me.Nodes2(j).y Then
                        If Me.Nodes2(i).z = Me.Nodes2(j).z Then
                            Ndouble.Add(Me.Nodes2(i))
                            NdoubleComp.Add(Me.Nodes2(j))
                        End If

                    End If
                End If
            Next
        Next

        If Ndouble.Count > BinaryResources.GetInt(1) Then

            MsgBox("Double nodes exist in the model,check!!!", CType(BinaryResources.GetInt(174), MsgBoxStyle))

        End If

    End Sub

    ''' <summary>
    ''' Checks every coordinate of the ten element nodes against the node at position id - 1 in
    ''' Nodes, which matches only if Nodes is ordered by id from 1. A message appears for each
    ''' mismatching coordinate, so one element can raise up to thirty messages.
    ''' </summary>
    Public Sub verifyElement(ByRef element As FEquadTetrahedral3D)

        If element.Node1.x <> Me.Nodes(element.Node1.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node1.y <> Me.Nodes(element.Node1.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node1.z <> Me.Nodes(element.Node1.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node2.x <> Me.Nodes(element.Node2.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node2.y <> Me.Nodes(element.Node2.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node2.z <> Me.Nodes(element.Node2.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node3.x <> Me.Nodes(element.Node3.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node3.y <> Me.Nodes(element.Node3.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node3.z <> Me.Nodes(element.Node3.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node4.x <> Me.Nodes(element.Node4.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node4.y <> Me.Nodes(element.Node4.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node4.z <> Me.Nodes(element.Node4.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node5.x <> Me.Nodes(element.Node5.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node5.y <> Me.Nodes(element.Node5.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node5.z <> Me.Nodes(element.Node5.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node6.x <> Me.Nodes(element.Node6.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node6.y <> Me.Nodes(element.Node6.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node6.z <> Me.Nodes(element.Node6.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node7.x <> Me.Nodes(element.Node7.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node7.y <> Me.Nodes(element.Node7.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node7.z <> Me.Nodes(element.Node7.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node8.x <> Me.Nodes(element.Node8.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node8.y <> Me.Nodes(element.Node8.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node8.z <> Me.Nodes(element.Node8.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node9.x <> Me.Nodes(element.Node9.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node9.y <> Me.Nodes(element.Node9.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node9.z <> Me.Nodes(element.Node9.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node10.x <> Me.Nodes(element.Node10.id - 1).x Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node10.y <> Me.Nodes(element.Node10.id - 1).y Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

        If element.Node10.z <> Me.Nodes(element.Node10.id - 1).z Then

            MsgBox("There are Nodes not assigned", CType(BinaryResources.GetInt(1), MsgBoxStyle), Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Interface groups mark the soil nodes and elements in their regions first; then each
    ''' structural collection locates its soil interface. Anchors, secondary beams and struts are
    ''' not visited here.
    ''' </summary>
    Public Sub AssignInterfaceRegions()

        For i = BinaryResources.GetInt(1) To Me.InterfaceGroups.Count - 1

            'tag soil nodes for those members inside regions from/to either side
            Me.InterfaceGroups(i).AdjustsoilNodesElements(Me)

        Next


        For ib = BinaryResources.GetInt(1) To Me.ExtrudedVolumes.Count - 1

            Me.ExtrudedVolumes(ib).locateSoilInterface(Me)


        Next

        For ie = BinaryResources.GetInt(1) To Me.walls.Count - 1


            Me.walls(ie).locateSoilInterface(Me)


        Next

        For iie = BinaryResources.GetInt(1) To Me.Slabs2.Count - 1


            Me.Slabs2(iie).locateSoilInterface(Me)

        Next

        For isba = BinaryResources.GetInt(1) To Me.Tiebacks.Count - 1


            Me.Tiebacks(isba).locateSoilInterface(Me)

        Next

        For iba = BinaryResources.GetInt(1) To Me.GenericBeams.Count - 1

            Me.GenericBeams(iba).locateSoilInterface(Me)

        Next
        For ifo = BinaryResources.GetInt(1) To Me.Foundations.Count - 1

            Me.Foundations(ifo).locateSoilInterface(Me)

        Next
        For ifo = BinaryResources.GetInt(1) To Me.Piles.Count - 1

            Me.Piles(ifo).locateSoilInterface(Me)

        Next
        For ifo = BinaryResources.GetInt(1) To Me.Slabs3.Count - 1

            Me.Slabs3(ifo).locateSoilInterface(Me)

        Next

        For io As Integer = BinaryResources.GetInt(1) To Me.SecondaryTiebacks.Count - 1

            Me.SecondaryTiebacks(io).locateSoilInterface(Me)

        Next

        ' Train tracks use AddInterface instead of locateSoilInterface.
        For ift = BinaryResources.GetInt(1) To Me.TrainTracks.Count - 1

            Me.TrainTracks(ift).AddInterface(Me)

        Next

        For ifo = BinaryResources.GetInt(1) To Me.Buildings.Count - 1

            Me.Buildings(ifo).locateSoilInterface(Me)

        Next

    End Sub

End Class
