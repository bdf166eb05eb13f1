' Builds a ballast region and sleepers along a 3D polyline for a finite-element model. AddBallast
' stacks layers on the line, AddSleepers spaces sleepers along it on top of the stack, and
' ConstructModelBallast uses the layers' volumes to pick nodes and quadratic tetrahedra from a
' Gmsh3D mesh, renumbering them onward from the caller's global counters. AddInterface gathers
' imported subsoil nodes on the base of the first layer, and ConstructModelBallast pairs them with
' ballast nodes at identical coordinates, so AddInterface must run first for that pairing to be
' filled. recordStage then writes per-stage commands from these lists, and importsoilDisplacement
' sums per-stage displacement files for the ballast nodes.
Imports System.IO
Public Class FEtrack3D
    ''' <summary>
    ''' Vertex coordinates of the line, one point per index across x, y and z; the constructor
    ''' replaces these with the caller's list references, so both sides see the same lists.
    ''' </summary>
    Public x As New List(Of Double)
    Public y As New List(Of Double)
    Public z As New List(Of Double)
    Dim HQstaggering As Boolean = True
    ''' <summary>
    ''' Indexed by stage number in recordStage.
    ''' </summary>
    Public isActive As Boolean()
    Dim BallastStrata As New List(Of FEballastLayer3D)
    Public BallastNodes As New List(Of FEnode3D)
    Public BallastInterface_Subsoil As New List(Of FEnode3D)
    ''' <summary>
    ''' Indices into BallastNodes, appended in the order of BallastInterface_Subsoil; recordStage
    ''' reads entry i together with BallastInterface_Subsoil(i).
    ''' </summary>
    Public BallastInterface_Ballast As New List(Of Integer)
    Public BallastElements As New List(Of FEquadTetrahedral3D)
    Dim Sleepers As New List(Of FEsleeper3D)
    Dim graphicsBallastsVolumes As New List(Of GraphicsObjectInt)
    Dim graphicsBallastsSleepers As New List(Of GraphicsObjectInt)

    Dim soilDisp As New soilMediumResults3D
    Public Sub New(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef z As List(Of Double), ByRef isActive As Boolean())
        Me.x = x
        Me.y = y
        Me.z = z
        Me.isActive = isActive
    End Sub

    ''' <summary>
    ''' The new layer's base offset is the summed thickness H of the layers already added, so layers
    ''' stack upward in call order; e.g. existing layers with H 0.3 and 0.2 give the next one an
    ''' offset of 0.5. Arguments a to e are passed on unchanged.
    ''' </summary>
    Friend Sub AddBallast(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Integer, ByRef e As EarthPressure.SoilLayer2)

        Dim znew As Double = 0
        For i = 0 To BallastStrata.Count - 1
            znew += BallastStrata(i).H
        Next

        BallastStrata.Add(New FEballastLayer3D(x, y, z, znew, a, b, c, d, e))

    End Sub

    ''' <summary>
    ''' Places a sleeper every S_sleeper of arc length along the line, interpolating linearly inside
    ''' the segment that holds that distance and lifting z by the total ballast thickness. Example:
    ''' vertex distances 0, 4 and 10 with S_sleeper 3 give Floor(10/3) = 3 sleepers at 3, 6 and 9;
    ''' the one at 6 lies in the second segment at fraction (6 - 4) / 6 = 1/3.
    ''' </summary>
    Public Sub AddSleepers(ByRef H_sleeper As Double, ByRef W_sleeper As Double, ByRef L_sleeper As Double, ByRef Sgauge As Double, ByRef S_sleeper As Double, ByRef E As Double, ByRef v As Double)
        'find base of the ballast strata

        Dim zstart As Double = 0
        Dim topZ As Double = 0
        For i = 0 To BallastStrata.Count - 1
            topZ += BallastStrata(i).H
        Next

        ' alpha(k) is the cumulative length from the first vertex to vertex k, with alpha(0) = 0;
        ' zstart ends as the total line length, not a height.
        Dim alpha As New List(Of Double)
        'find lenght of beam
        alpha.Add(0)
        For i = 1 To x.Count - 1
            zstart += Math.Sqrt((x(i) - x(i - 1)) ^ 2 + (y(i) - y(i - 1)) ^ 2 + (z(i) - z(i - 1)) ^ 2)
            alpha.Add(zstart)
        Next

        'to put a sleeper need to loop over the ballast strata finding the parametric coordinates of the line
        Dim t As Integer = Math.Floor(zstart / S_sleeper)
        Dim talpha As Double = S_sleeper
        For i = 1 To t
            For j = 1 To alpha.Count - 1
                ' The first segment whose end distance reaches talpha holds the sleeper; Exit For
                ' keeps it to one sleeper per distance.
                If talpha <= alpha(j) Then
                    Dim xsleeper As Double = x(j - 1) + (talpha - alpha(j - 1)) / (alpha(j) - alpha(j - 1)) * (x(j) - x(j - 1))
                    Dim ysleeper As Double = y(j - 1) + (talpha - alpha(j - 1)) / (alpha(j) - alpha(j - 1)) * (y(j) - y(j - 1))
                    Dim zsleeper As Double = z(j - 1) + (talpha - alpha(j - 1)) / (alpha(j) - alpha(j - 1)) * (z(j) - z(j - 1)) + topZ

                    Dim xloc(2) As Double
                    Dim yloc(2) As Double
                    Dim zloc(2) As Double

                    ' Axes come from the segment's end points, so all sleepers on one segment
                    ' share an orientation.
                    calcLocalCoordinates(xloc, yloc, zloc, x(j - 1), y(j - 1), z(j - 1), x(j), y(j), z(j))
                    Sleepers.Add(New FEsleeper3D(xsleeper, ysleeper, zsleeper, xloc, yloc, zloc, W_sleeper, L_sleeper, H_sleeper, Sgauge, E, v))
                    Exit For
                End If
            Next
            talpha += S_sleeper
        Next

    End Sub


    ''' <summary>
    ''' xlocal is the unit direction of the segment; zlocal is global Z (0, 0, 1) with its component
    ''' along xlocal removed, and ylocal = xlocal × zlocal. Example: for a segment along (1, 0, 1),
    ''' xlocal = (0.707, 0, 0.707), the dot product is 0.707, and zlocal = (-0.5, 0, 0.5).
    ''' </summary>
    Public Sub calcLocalCoordinates(ByRef xlocal() As Double, ByRef ylocal() As Double, ByRef zlocal() As Double, x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Dim elementLength As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2)
        ' A new array is assigned here; because xlocal is ByRef, the caller's variable receives
        ' it, while zlocal is written into the caller's existing array.
        xlocal = {(x2 - x1) / elementLength, (y2 - y1) / elementLength, (z2 - z1) / elementLength}
        'z-axis as global Z with the condition Y is vertical and down.. X horizontal

        Dim zseed(2) As Double
        zseed(2) = 1
        zlocal(0) = zseed(0) - VectorMath.dotproduct3D(zseed, xlocal) * xlocal(0)
        zlocal(1) = zseed(1) - VectorMath.dotproduct3D(zseed, xlocal) * xlocal(1)
        zlocal(2) = zseed(2) - VectorMath.dotproduct3D(zseed, xlocal) * xlocal(2)
        ylocal = VectorMath.crossproduct3D(xlocal, zlocal)
    End Sub

    ''' <summary>
    ''' Returns the highest vertex z plus the total ballast thickness, starting from a seed taken
    ''' from BinaryResources; CInt rounds each candidate to the nearest whole number (halves to
    ''' even), so e.g. 2.3 + 0.5 = 2.8 becomes 3.
    ''' </summary>
    Public Function calculateTop() As Double
        Dim strataDepth As Double
        For i = 0 To BallastStrata.Count - 1
            strataDepth += BallastStrata(i).H
        Next

        Dim zout As Integer = BinaryResources.GetInt(4534)
        For i = 0 To z.Count - 1

            zout = CInt(Math.Max(zout, z(i) + strataDepth))
        Next

        Return zout

    End Function


    ''' <summary>
    ''' Each layer adds its own geometry to the shared mesh.
    ''' </summary>
    Public Sub AddMesh(ByRef Mesh3D As Gmsh3D)

        For j = 0 To BallastStrata.Count - 1
            BallastStrata(j).AddMesh(Mesh3D)
        Next

        For i = 0 To Sleepers.Count - 1

        Next

    End Sub
    Public Sub constructModel(ByRef mesh3D As Gmsh3D, ByRef Nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)
        ConstructModelBallast(mesh3D, Nodes, NodeId, EleId, geotol)
    End Sub

    ''' <summary>
    ''' Order matters: constructNodes first fills SlabMeshBinary (mesh node id to new global id),
    ''' then elements are selected and their node ids rewritten through that map, and interface
    ''' pairing runs last over the finished BallastNodes.
    ''' </summary>
    Public Sub ConstructModelBallast(ByRef mesh3D As Gmsh3D, ByRef Nodes As List(Of FEnode3D), ByRef NodeId As Integer, ByRef EleId As Integer, ByRef geotol As Double)

        ' VB sizes this array by upper bound, so it has mesh3D.nodes.Count + 1 slots and mesh node
        ' ids from 0 to Count can be used as indices.
        Dim SlabMeshBinary(mesh3D.nodes.Count) As Integer

        constructNodes(SlabMeshBinary, mesh3D, NodeId, geotol)

        For i = 0 To BallastNodes.Count - 1
            Nodes.Add(BallastNodes(i))
        Next

        'loops over elements
        For i = 0 To mesh3D.TetraQuadElements.Count - 1
            For j = 0 To BallastStrata.Count - 1

                ' The element's centroid decides membership; the first layer that contains it
                ' takes the element and supplies its soil properties.
                If BallastStrata(j).pointInVolume(mesh3D.TetraQuadElements(i).CentroidX, mesh3D.TetraQuadElements(i).CentroidY, mesh3D.TetraQuadElements(i).CentroidZ) Then
                    BallastElements.Add(mesh3D.TetraQuadElements(i).copyme)
                    ' Ids continue from the caller's EleId, which is ByRef, so the caller sees the
                    ' advanced counter after the loop.
                    BallastElements(BallastElements.Count - 1).ElementId = EleId + 1

                    'update connectivities
                    BallastElements(BallastElements.Count - 1).Node1.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node1.id)
                    BallastElements(BallastElements.Count - 1).Node2.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node2.id)
                    BallastElements(BallastElements.Count - 1).Node3.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node3.id)
                    BallastElements(BallastElements.Count - 1).Node4.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node4.id)
                    BallastElements(BallastElements.Count - 1).Node5.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node5.id)
                    BallastElements(BallastElements.Count - 1).Node6.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node6.id)
                    BallastElements(BallastElements.Count - 1).Node7.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node7.id)
                    BallastElements(BallastElements.Count - 1).Node8.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node8.id)
                    BallastElements(BallastElements.Count - 1).Node9.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node9.id)
                    BallastElements(BallastElements.Count - 1).Node10.id = SlabMeshBinary(BallastElements(BallastElements.Count - 1).Node10.id)

                    BallastStrata(j).ApplySoilProperties(BallastElements(BallastElements.Count - 1))
                    EleId += 1
                    Exit For
                End If

            Next
        Next

        For j = 0 To BallastInterface_Subsoil.Count - 1

            For i = 0 To BallastNodes.Count - 1
                ' Matching needs exact equality of all three coordinates, and only the first
                ' matching ballast node is recorded.
                If BallastInterface_Subsoil(j).x = BallastNodes(i).x AndAlso BallastInterface_Subsoil(j).y = BallastNodes(i).y AndAlso BallastInterface_Subsoil(j).z = BallastNodes(i).z Then

                    BallastInterface_Ballast.Add(i)

                    Exit For

                End If

            Next

        Next


    End Sub

    ''' <summary>
    ''' Compares the coordinates of all ten nodes with the Nodes entry at id - 1, treating ids as
    ''' one-based, and shows one message box per differing coordinate.
    ''' </summary>
    Public Sub verifyElement(ByRef tt As FEquadTetrahedral3D, ByRef Nodes As List(Of FEnode3D))
        If tt.Node1.x <> Nodes(tt.Node1.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node1.y <> Nodes(tt.Node1.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node1.z <> Nodes(tt.Node1.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node2.x <> Nodes(tt.Node2.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node2.y <> Nodes(tt.Node2.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node2.z <> Nodes(tt.Node2.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node3.x <> Nodes(tt.Node3.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node3.y <> Nodes(tt.Node3.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node3.z <> Nodes(tt.Node3.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node4.x <> Nodes(tt.Node4.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node4.y <> Nodes(tt.Node4.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node4.z <> Nodes(tt.Node4.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node5.x <> Nodes(tt.Node5.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node5.y <> Nodes(tt.Node5.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node5.z <> Nodes(tt.Node5.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node6.x <> Nodes(tt.Node6.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node6.y <> Nodes(tt.Node6.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node6.z <> Nodes(tt.Node6.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node7.x <> Nodes(tt.Node7.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node7.y <> Nodes(tt.Node7.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node7.z <> Nodes(tt.Node7.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node8.x <> Nodes(tt.Node8.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node8.y <> Nodes(tt.Node8.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node8.z <> Nodes(tt.Node8.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node9.x <> Nodes(tt.Node9.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node9.y <> Nodes(tt.Node9.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node9.z <> Nodes(tt.Node9.id - 1).z Then MsgBox("example wrong", vbOKOnly)
        If tt.Node10.x <> Nodes(tt.Node10.id - 1).x Then MsgBox("example wrong", vbOKOnly)
        If tt.Node10.y <> Nodes(tt.Node10.id - 1).y Then MsgBox("example wrong", vbOKOnly)
        If tt.Node10.z <> Nodes(tt.Node10.id - 1).z Then MsgBox("example wrong", vbOKOnly)
    End Sub

    ''' <summary>
    ''' Fills the map with a value from BinaryResources, then gives each mesh node inside any layer
    ''' a new FEnode3D with the next global id. Example: NodeId 100 on entry and accepted mesh nodes
    ''' 7 and 9 give map(7) = 101 and map(9) = 102, and NodeId ends at 102.
    ''' </summary>
    Public Sub constructNodes(ByRef SlabMeshBinary() As Integer, ByRef mesh3D As Gmsh3D, ByRef NodeId As Integer, ByRef geotol As Double)
        For j = 0 To SlabMeshBinary.GetUpperBound(0)
            SlabMeshBinary(j) = BinaryResources.GetInt(3327)
        Next

        For i = 0 To mesh3D.nodes.Count - 1
            For j = 0 To BallastStrata.Count - 1
                If BallastStrata(j).pointInVolume(mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z) Then

                    BallastNodes.Add(New FEnode3D(NodeId + 1, mesh3D.nodes(i).x, mesh3D.nodes(i).y, mesh3D.nodes(i).z, 3))
                    SlabMeshBinary(mesh3D.nodes(i).id) = NodeId + 1
                    NodeId += 1
                    Exit For
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Builds a plane through three corner points of the first, lowest layer and keeps imported
    ''' Nodes2 entries that lie in that plane and inside the layer's base.
    ''' </summary>
    Friend Sub AddInterface(ByRef a As FeModelImporter)
        If BallastStrata.Count > 0 Then
            Dim pp As New FEplane3D(BallastStrata(0).Ni(0).x, BallastStrata(0).Ni(0).y, BallastStrata(0).Ni(0).z, BallastStrata(0).Ni(1).x, BallastStrata(0).Ni(1).y, BallastStrata(0).Ni(1).z, BallastStrata(0).Ni(BinaryResources.GetInt(15)).x, BallastStrata(0).Ni(BinaryResources.GetInt(15)).y, BallastStrata(0).Ni(BinaryResources.GetInt(15)).z)
            For i = 0 To a.Nodes2.Count - 1
                If pp.IsInPlane(a.Nodes2(i).x, a.Nodes2(i).y, a.Nodes2(i).z) Then
                    If BallastStrata(0).isInBase(a.Nodes2(i).x, a.Nodes2(i).y, a.Nodes2(i).z) Then
                        BallastInterface_Subsoil.Add(a.Nodes2(i))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes each ballast element through its own record method.
    ''' </summary>
    Public Sub record(ByRef outputfile As StreamWriter)
        For i = 0 To BallastElements.Count - 1
            BallastElements(i).record(outputfile)
        Next
    End Sub


    ''' <summary>
    ''' Or does not short-circuit, so stg must be a valid index into isActive even when
    ''' disablestruct is True. In the first branch every element id and node id gets its own line;
    ''' otherwise body loads are written and each subsoil interface node is written with its paired
    ''' ballast node id.
    ''' </summary>
    Public Sub recordStage(ByRef outputfile As StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        If disablestruct Or isActive(stg) = 1 Then
            For i = 0 To BallastElements.Count - 1
                outputfile.WriteLine("EYSLA " & BallastElements(i).ElementId)

            Next
            For i = 0 To BallastNodes.Count - 1
                outputfile.WriteLine("NFRPN " & BallastNodes(i).id)
            Next
        Else
            For i = 0 To BallastElements.Count - 1

                BallastElements(i).recordBodyLoad(outputfile)
            Next
            For i = 0 To BallastInterface_Subsoil.Count - 1

                ' Requires an entry in BallastInterface_Ballast for every interface node index i.
                outputfile.WriteLine("NFPRE " & BallastInterface_Subsoil(i).id & "," & BallastNodes(BallastInterface_Ballast(i)).id)

            Next

        End If
    End Sub
    Public Sub updateGraphics_Pre()
        For j = 0 To BallastStrata.Count - 1
            BallastStrata(j).updateGraphics(Color.Purple)
        Next

    End Sub

    Public Sub renderGraphics_Pre()
        For j = 0 To BallastStrata.Count - 1
            BallastStrata(j).renderGraphics()

        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the cached render objects that renderGraphics_Mesh draws, so call it again after
    ''' the ballast elements change.
    ''' </summary>
    Public Sub updateGraphics_Mesh()
        graphicsBallastsVolumes.Clear()

        For i = 0 To BallastElements.Count - 1
            graphicsBallastsVolumes.Add(BallastElements(i).renderObject(Color.Purple, True))
        Next

    End Sub
    Public Sub renderGraphics_Mesh()
        For i = 0 To graphicsBallastsVolumes.Count - 1
            graphicsBallastsVolumes(i).drawWire()
            graphicsBallastsVolumes(i).drawGraphicsLight()
        Next

    End Sub

    ''' <summary>
    ''' b is a stage index held as text and parsed by CInt. Summing starts after the last stage up
    ''' to b whose FE_resetdisps flag is set; e.g. b = "4" with flags on stages 1 and 3 gives
    ''' i0lastreset = 4, so only the file for stage 4 (suffix S5) is read.
    ''' </summary>
    Friend Sub importsoilDisplacement(ByRef a As CountryLookup.ProjectModel, ByRef b As String)

        soilDisp.Dx.Clear()
        soilDisp.Dy.Clear()
        soilDisp.Dz.Clear()

        ' One zeroed slot per ballast node, in BallastNodes order, so row j of each file adds to
        ' node j.
        For i = 0 To BallastNodes.Count - 1
            soilDisp.Dx.Add(0)
            soilDisp.Dy.Add(0)
            soilDisp.Dz.Add(0)
        Next

        Dim i0lastreset As Integer = 0
        For i = 0 To CInt(b)
            If a.DesignSections(0).Walls(0).Stages(i).FE_resetdisps Then i0lastreset = i + 1
        Next

        For i = i0lastreset To CInt(b)
            ' Files are named by one-based stage number, i + 1, under a FEresults folder below the
            ' path in UnitConversions.ColumnHeaderText.
            Dim LcFile As New StreamReader(UnitConversions.ColumnHeaderText & "\FEresults\DeepEX-G1-U1-S" & i + 1 & ".txt")
            Dim strArr() As String

            For j = 0 To BallastNodes(0).id - 1
                LcFile.ReadLine.Split(New String() {ControlChars.Tab, " "}, StringSplitOptions.RemoveEmptyEntries)
            Next


            For j = 0 To BallastNodes.Count - 1
                Try
                    strArr = LcFile.ReadLine.Split(New String() {ControlChars.Tab, " "}, StringSplitOptions.RemoveEmptyEntries)

                    ' Values are scaled by a.GeneralInfo.z before adding; a row that fails to
                    ' parse leaves that node's sums unchanged.
                    soilDisp.Dx(j) += CDbl(strArr(0)) * a.GeneralInfo.z
                    soilDisp.Dy(j) += CDbl(strArr(1)) * a.GeneralInfo.z
                    soilDisp.Dz(j) += CDbl(strArr(2)) * a.GeneralInfo.z

                Catch ex As Exception

                End Try
            Next

            LcFile.Close()


        Next

        ' Extremes are computed once, after every stage's file has been added.
        soilDisp.getDuMinMax()

    End Sub


End Class
