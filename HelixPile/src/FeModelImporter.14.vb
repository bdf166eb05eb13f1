Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Looks up a model part by tag, scanning the collections in the fixed order below and
    ''' returning the first match, so when two parts share a tag the one in the earlier collection
    ''' wins. Surfaces, loads and TrainTracks are not searched.
    ''' </summary>
    Friend Function getComponent(ByRef tag As String)
        For i = 0 To ExtrudedVolumes.Count - 1
            If ExtrudedVolumes.Item(i).tag = tag Then Return ExtrudedVolumes.Item(i)
        Next i
        For i = 0 To SoilZones.Count - 1
            If SoilZones.Item(i).Tag = tag Then Return SoilZones.Item(i)
        Next i
        For i = 0 To walls.Count - 1
            If walls.Item(i).tag = tag Then Return walls.Item(i)
        Next i
        For i = 0 To SecondaryBeams.Count - 1
            If SecondaryBeams.Item(i).tag = tag Then Return SecondaryBeams.Item(i)
        Next i
        For i = 0 To StrutBeams.Count - 1
            If StrutBeams.Item(i).tag = tag Then Return StrutBeams.Item(i)
        Next i
        For i = 0 To Slabs2.Count - 1
            If Slabs2.Item(i).tag = tag Then Return Slabs2.Item(i)
        Next i
        For i = 0 To Anchors.Count - 1
            If Anchors.Item(i).Tag = tag Then Return Anchors.Item(i)
        Next i
        For i = 0 To Tiebacks.Count - 1
            ' For grouped parts the group itself is not returned; hasTag finds the group and the
            ' group's own getComponent returns the member that carries the tag.
            If Tiebacks.Item(i).hasTag(tag) Then Return Tiebacks.Item(i).getComponent(tag)
        Next i
        For i = 0 To GenericBeams.Count - 1
            If GenericBeams.Item(i).tag = tag Then Return GenericBeams.Item(i)
        Next i
        For i = 0 To Foundations.Count - 1
            If Foundations.Item(i).hasTag(tag) Then Return Foundations.Item(i).getComponent(tag)
        Next i
        For i = 0 To Piles.Count - 1
            If Piles.Item(i).hasTag(tag) Then Return Piles.Item(i).getComponent(tag)
        Next i
        For i = 0 To Slabs3.Count - 1
            If Slabs3.Item(i).tag = tag Then Return Slabs3.Item(i)
        Next i
        For i = 0 To SecondaryTiebacks.Count - 1
            If SecondaryTiebacks.Item(i).hasTag(tag) Then Return SecondaryTiebacks.Item(i).getComponent(tag)
        Next i
        For i = 0 To Buildings.Count - 1
            If Buildings.Item(i).hasTag(tag) Then Return Buildings.Item(i).getComponent(tag)
        Next i
        ' Reached only when no collection matched: the user is told and the Integer 0 is returned
        ' instead of an object, so callers that use the result as a component must test for 0.
        MsgBox("Component with tag " & tag & " not found", MsgBoxStyle.OkOnly)
        Return 0
    End Function
    ''' <summary>
    ''' Sums, over every volume, the thickness lying between z and the lower of the volume top and
    ''' the ground surface, times the material unit weight and Project.GeneralInfo.v; index picks
    ''' both the ground and the water surface. Example with v = 1: ground at 10, a volume from 5 to
    ''' 12 of unit weight 18, z = 7 gives (min(12,10) - 7) * 18 = 54.
    ''' </summary>
    Public Function getSvAtLocation(ByRef index As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double)
        Dim sv As Double
        Dim top As Double = Surfaces(index).SurfaceElevationAtHorPoint(x, y, z)
        ' Sentinel for no volume top yet; cellTop ends as the highest volume top at this x, y,
        ' zero-thickness volumes included, and later caps the water column.
        Dim cellTop As Double = -100000
        For i = 0 To Volumes.Count - 1
            Dim ctop, cbottom As Double
            Volumes(i).getTopBottomForXY(x, y, ctop, cbottom)
            cellTop = Math.Max(ctop, cellTop)
            ' A volume with equal top and bottom has no material here; it is skipped only after it
            ' has raised cellTop.
            If ctop = cbottom Then Continue For
            ' A volume counts only if its bottom is below the ground and z is below its clipped
            ' top; if z lies under the whole volume the full clipped thickness counts. Example: a
            ' volume from 0 to 5 with z = 7 adds nothing.
            If (top > cbottom AndAlso z < Math.Min(ctop, top)) Then
                If z < cbottom Then
                    sv += (Math.Min(ctop, top) - cbottom) * Project.Sleeves(Volumes(i).matid + 1).UnitWeightTotal * Project.GeneralInfo.v
                Else
                    sv += (Math.Min(ctop, top) - z) * Project.Sleeves(Volumes(i).matid + 1).UnitWeightTotal * Project.GeneralInfo.v
                End If
            End If
        Next
        ' Non-transient runs subtract the water above z, scaled by BaseScale, once the water is
        ' more than 0.0008 above z. Water at 12, cellTop 10, z 4 subtracts 6 * BaseScale, not 8.
        If Not (_isTransient) Then
            Dim wtop As Double = WaterSurfaces(index).SurfaceElevationAtHorPoint(x, y, z)
            If (wtop - z > 0.0008) Then
                ' With no volumes cellTop stays at the sentinel and the full height wtop - z is
                ' used.
                If wtop <= cellTop Or cellTop = -100000 Then
                    sv -= (wtop - z) * BaseScale
                Else
                    sv -= (cellTop - z) * BaseScale
                End If
            End If
        End If
        Return sv
    End Function
    ''' <summary>
    ''' Runs meshing in a fixed order: build the Gmsh3D input, write it to Input.pos under the
    ''' prefix in UnitConversions.ErrorMessage, run Gmsh, read the result into Mesh, then add
    ''' connection points; each step uses the Mesh state left by the one before.
    ''' </summary>
    Public Sub GenerateMesh()
        createMeshinput()
        ' Set before outMesh so the written input already reflects it.
        If IgnoreSoil Then Mesh.IgnoreBox = True
        Mesh.outMesh(UnitConversions.ErrorMessage & "Input.pos")
        ' Set after the input is written but before Gmsh runs.
        Mesh.meshorder = (3)
        Mesh.rungmsh3D(UnitConversions.ErrorMessage)
        Mesh.ReadMesh(UnitConversions.ErrorMessage)
        additionalmeshforconnectionCompatibility()
    End Sub
    ''' <summary>
    ''' Replaces Mesh with a new Gmsh3D sized by the model extents and the highest top, then lets
    ''' each surface, volume, load and structural part add its geometry; outMesh and rungmsh3D use
    ''' only what was added here.
    ''' </summary>
    Public Sub createMeshinput()

        'Get top of model
        Dim top As Double = calculateTop()
        Mesh = New Gmsh3D(XMin, Width, ZLevel, XMax, YMax, top, Project)

        For i = 0 To Surfaces.Count - 1
            Surfaces(i).AddMesh(Mesh)
        Next
        For i = 0 To Volumes.Count - 1
            Volumes(i).AddMesh(Mesh)
        Next
        For i = 0 To ExcavationVolumes.Count - 1
            ExcavationVolumes(i).AddMesh(Mesh)
        Next
        For i = 0 To PlaneLoads.Count - 1
            PlaneLoads(i).addMesh(Mesh)
        Next
        For i = 0 To LinearLoads.Count - 1
            LinearLoads(i).addMesh(Mesh)
        Next
        For i = 0 To PointLoads.Count - 1
            PointLoads(i).addMesh(Mesh)
        Next

        For i = 0 To SoilZones.Count - 1
            SoilZones(i).volume.AddMesh(Mesh)
        Next
        For i = 0 To ExtrudedVolumes.Count - 1
            ExtrudedVolumes(i).AddMesh(Mesh)
        Next

        For i = 0 To walls.Count - 1
            walls(i).addMesh(Mesh)
        Next
        For i = 0 To SecondaryBeams.Count - 1
            SecondaryBeams(i).addMesh(Mesh)
        Next
        For i = 0 To StrutBeams.Count - 1
            StrutBeams(i).addMesh(Mesh)
        Next
        For i = 0 To Slabs2.Count - 1
            Slabs2(i).addMesh(Mesh)
        Next
        For i = 0 To Anchors.Count - 1
            Anchors(i).addMesh(Mesh)
        Next
        For i = 0 To Tiebacks.Count - 1
            Tiebacks(i).addMesh(Mesh)
        Next
        For i = 0 To GenericBeams.Count - 1
            GenericBeams(i).addMesh(Mesh)
        Next

        For i = 0 To Foundations.Count - 1
            Foundations(i).addMesh(Mesh)
        Next i
        For i = 0 To Piles.Count - 1
            Piles(i).addMesh(Mesh)
        Next i

        For i = 0 To Slabs3.Count - 1
            Slabs3(i).addMesh(Mesh)
        Next i
        For i = 0 To SecondaryTiebacks.Count - 1
            SecondaryTiebacks(i).addMesh(Mesh)
        Next i

        For i = 0 To TrainTracks.Count - 1
            TrainTracks(i).AddMesh(Mesh)
        Next i
        For i = 0 To Buildings.Count - 1
            Buildings(i).addMesh(Mesh)
        Next

    End Sub
    ''' <summary>
    ''' Highest top among surfaces, soil zone volumes, extruded volumes, train tracks, foundations
    ''' and buildings; other parts do not raise it, and with all of these empty the sentinel -100000
    ''' is returned.
    ''' </summary>
    Public Function calculateTop()
        Dim top As Double = -100000
        For i = 0 To Surfaces.Count - 1
            top = Math.Max(top, Surfaces(i).calculateTop())
        Next
        For i = 0 To SoilZones.Count - 1
            top = Math.Max(top, SoilZones(i).volume.calculateTop())
        Next
        For i = 0 To ExtrudedVolumes.Count - 1
            top = Math.Max(top, ExtrudedVolumes(i).calculateTop())
        Next

        For i = 0 To TrainTracks.Count - 1
            top = Math.Max(top, TrainTracks(i).calculateTop())
        Next i
        For i = 0 To Foundations.Count - 1
            top = Math.Max(top, Foundations(i).calculateTop())
        Next i

        For i = 0 To Buildings.Count - 1
            top = Math.Max(top, Buildings(i).calculatetop())
        Next
        Return top
    End Function

    ''' <summary>
    ''' Runs after ReadMesh: struts, secondary beams, stand-alone piles and the piles held in each
    ''' foundation get extra edge and connection points, each receiving the importer so it can reach
    ''' the shared lists.
    ''' </summary>
    Public Sub additionalmeshforconnectionCompatibility()

        For i = 0 To StrutBeams.Count - 1
            StrutBeams(i).contructnodes_Edgepoints_additionalConnectionPoints(Me)
        Next i
        For i = 0 To SecondaryBeams.Count - 1
            SecondaryBeams(i).contructnodes_Edgepoints_additionalConnectionPoints(Me)
        Next i
        For i = 0 To Piles.Count - 1
            Piles(i).contructnodes_Edgepoints_additionalConnectionPoints(Me)
        Next i
        For i = 0 To Foundations.Count - 1
            For j = 0 To Foundations(i).piles.Count - 1
                Foundations(i).piles(j).contructnodes_Edgepoints_additionalConnectionPoints(Me)
            Next j
        Next i

    End Sub
    ''' <summary>
    ''' Renumbers soil nodes in ascending x and rewrites element node ids to match; assumes each
    ''' node id is its 1-based position in Nodes2, as AssignSoilelementsNodesWithMesh sets them.
    ''' </summary>
    Public Sub SortNodesByDepthLocation()
        Dim xsort(Nodes2.Count - 1) As Double, id(Nodes2.Count - 1) As Integer, backctr(Nodes2.Count - 1) As Integer
        For i = 0 To Nodes2.Count - 1
            xsort(i) = Nodes2(i).x
            id(i) = Nodes2(i).id - 1
        Next
        ' Afterwards id(i) is the old zero-based position of the node moving to position i.
        ' Example: x = 5, 1, 3 gives id = 1, 2, 0.
        qsort(xsort, id, 0, Nodes2.Count - 1)

        ' Copies are taken because Nodes2 is cleared below; rebuilt nodes get ids i + 1 in sorted
        ' order.
        Dim nodelist As List(Of FEnode3D) = New List(Of FEnode3D)
        For i = 0 To Nodes2.Count - 1
            nodelist.Add(New FEnode3D(Nodes2(i).id, Nodes2(i).x, Nodes2(i).y, Nodes2(i).z, Nodes2(i).Ndof))
        Next
        Nodes2.Clear()
        For i = 0 To nodelist.Count - 1
            Nodes2.Add(New FEnode3D(i + 1, nodelist.Item(id(i)).x, nodelist.Item(id(i)).y, nodelist.Item(id(i)).z, nodelist.Item(id(i)).Ndof))
        Next
        ' backctr maps old position to new. In the example backctr = 2, 0, 1, so an element node
        ' with old id 1 becomes backctr(0) + 1 = 3.
        For i = 0 To Nodes2.Count - 1
            backctr(id(i)) = i
        Next
        ' Only the ids of the ten element nodes change; their coordinates are untouched.
        For i = 0 To TetraElements.Count - 1
            TetraElements.Item(i).Node1.id = backctr(TetraElements.Item(i).Node1.id - 1) + 1
            TetraElements.Item(i).Node2.id = backctr(TetraElements.Item(i).Node2.id - 1) + 1
            TetraElements.Item(i).Node3.id = backctr(TetraElements.Item(i).Node3.id - 1) + 1
            TetraElements.Item(i).Node4.id = backctr(TetraElements.Item(i).Node4.id - 1) + 1
            TetraElements.Item(i).Node5.id = backctr(TetraElements.Item(i).Node5.id - 1) + 1
            TetraElements.Item(i).Node6.id = backctr(TetraElements.Item(i).Node6.id - 1) + 1
            TetraElements.Item(i).Node7.id = backctr(TetraElements.Item(i).Node7.id - 1) + 1
            TetraElements.Item(i).Node8.id = backctr(TetraElements.Item(i).Node8.id - 1) + 1
            TetraElements.Item(i).Node9.id = backctr(TetraElements.Item(i).Node9.id - 1) + 1
            TetraElements.Item(i).Node10.id = backctr(TetraElements.Item(i).Node10.id - 1) + 1
        Next
    End Sub
    ''' <summary>
    ''' Recursive quicksort of a over c to d inclusive, applying every swap to b too, so b ends as
    ''' the sorting permutation; equal keys keep no fixed order and nothing happens when d &lt;= c.
    ''' </summary>
    Public Sub qsort(ByRef a() As Double, ByRef b() As Integer, ByVal c As Integer, ByVal d As Integer)
        If d > c Then
            Dim q As Integer = partition(a, b, c, d)
            qsort(a, b, c, q - 1)
            qsort(a, b, q + 1, d)
        End If
    End Sub
    ''' <summary>
    ''' Lomuto partition with the last entry as pivot: smaller entries move to the front, the pivot
    ''' lands at p and p is returned. Example: 3, 1, 2 over 0..2 becomes 1, 2, 3 and returns 1.
    ''' </summary>
    Public Function partition(ByRef a() As Double, ByRef b() As Integer, ByVal c As Integer, ByVal d As Integer)
        Dim x As Double = a(d)
        Dim e As Integer = b(d)
        Dim p As Integer = c
        Dim i As Integer
        For i = c To d - 1
            If a(i) < x Then
                Dim t As Double = a(i)
                a(i) = a(p)
                a(p) = t
                Dim ti As Integer = b(i)
                b(i) = b(p)
                b(p) = ti
                p = p + 1
            End If
        Next
        a(d) = a(p)
        a(p) = x
        b(d) = b(p)
        b(p) = e
        Return p
    End Function
    ''' <summary>
    ''' Mesh is kept, so ConstructModel can rebuild from the last generated mesh.
    ''' </summary>
    Public Sub resetModel()
        Nodes2.Clear()
        TetraElements.Clear()
        Nodes.Clear()
    End Sub
    ''' <summary>
    ''' Order matters: soil first, then interface groups, surface water loads and the loads that
    ''' search the soil lists, then structural parts, wall water loads, each part's interfaces, and
    ''' finally activity, geometry and cut graphics.
    ''' </summary>
    Public Sub ConstructModel()
        resetModel()
        If Not (IgnoreSoil) Then ConstructSoilModel()
        ' Taken after the soil model so structural numbering follows the soil; with IgnoreSoil
        ' both start from empty lists.
        Dim firstSurfaceNodeIndex As Integer = Nodes2.Count()
        Dim soilElementId As Integer = TetraElements.Count()
        For i = 0 To InterfaceGroups.Count - 1
            InterfaceGroups(i).constructModel(soilElementId)
        Next

        If Not (_isTransient) Then Construct3DwaterSurfacesoilLoad()

        For i = 0 To PlaneLoads.Count - 1
            PlaneLoads(i).FindSoilNodesAndElements(TetraElements)
        Next
        For i = 0 To LinearLoads.Count - 1
            LinearLoads(i).FindSoilNodes(Nodes2)
        Next
        For i = 0 To PointLoads.Count - 1
            PointLoads(i).FindSoilNodes(Nodes2)
        Next
        For i = 0 To PlaneContractionSoils.Count - 1
            PlaneContractionSoils(i).FindSoilNodesAndElements(Nodes2)
        Next
        For i = 0 To SoilZones.Count - 1
            SoilZones(i).FindSoilNodesAndElements(TetraElements)
        Next
        For i = 0 To ExtrudedVolumes.Count - 1
            ExtrudedVolumes(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To walls.Count - 1
            walls(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next

        ' Placed after walls.ConstructModel because these loads are built on each wall's slab
        ' nodes and elements.
        If Not (_isTransient) Then Construct3DwaterAboveSurfaceWallLoads()

        For i = 0 To SecondaryBeams.Count - 1
            SecondaryBeams(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To StrutBeams.Count - 1
            StrutBeams(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To Slabs2.Count - 1
            Slabs2(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To Tiebacks.Count - 1
            Tiebacks(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To GenericBeams.Count - 1
            GenericBeams(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To Foundations.Count - 1
            Foundations(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To Slabs3.Count - 1
            Slabs3(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next
        For i = 0 To SecondaryTiebacks.Count - 1
            SecondaryTiebacks(i).ConstructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next

        For i = 0 To TrainTracks.Count - 1
            TrainTracks(i).constructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next i

        For i = 0 To Buildings.Count - 1
            Buildings(i).constructModel(Mesh, Nodes, firstSurfaceNodeIndex, soilElementId, MeshTolerance)
        Next

        ' Interfaces come only after every part has its nodes and elements.
        For i = 0 To ExtrudedVolumes.Count - 1
            ExtrudedVolumes(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To walls.Count - 1
            walls(i).ConstructInterfaces(Me, soilElementId)
        Next

        For i = 0 To SecondaryBeams.Count - 1
            SecondaryBeams(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To StrutBeams.Count - 1
            StrutBeams(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Slabs2.Count - 1
            Slabs2(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Anchors.Count - 1
            Anchors(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Tiebacks.Count - 1
            Tiebacks(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To GenericBeams.Count - 1
            GenericBeams(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Foundations.Count - 1
            Foundations(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Piles.Count - 1
            Piles(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To Slabs3.Count - 1
            Slabs3(i).ConstructInterfaces(Me, soilElementId)
        Next
        For i = 0 To SecondaryTiebacks.Count - 1
            SecondaryTiebacks(i).ConstructInterfaces(Me, soilElementId)
        Next

        For i = 0 To Buildings.Count - 1
            Buildings(i).ConstructInterfaces(Me, soilElementId)
        Next

        ' soilElementId has passed through every builder above; ElementCount is taken from its
        ' final value.
        ElementCount = soilElementId - 1
        'ElementCount contains the last element number

        DefineNodeActivity()
        ' Activity is defined once all nodes and elements exist and ElementCount is set.
        DefineElementActivity()
        DefineStructuralNodesElementsActivity()

        ConstructModifiedGeometry()
        ' Both cut graphics read the final TetraElements and are skipped when not set up.
        If Not (IsNothing(PlaneSection)) Then PlaneSection.createTriangles(TetraElements, Project)
        If Not (IsNothing(LineGraphics)) Then LineGraphics.createNodes(TetraElements, Project)
    End Sub

End Class
