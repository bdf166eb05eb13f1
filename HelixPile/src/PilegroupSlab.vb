' Models a pile-cap slab as a mesh of four-node shell elements and writes it to file number 1 as
' Tcl model commands, together with its loads, masses, raft soil springs and output recorders. The
' mesh comes from one of two builders. createSlab makes a rectangular grid whose lines fall on the
' slab edges, on every pile coordinate and on the midpoints between them. createSlabArbitraryShape
' writes a Gmsh geometry file, reruns gmsh.exe until the result has no triangles, and reads the
' nodes and quads back. Tributary nodal areas from calculateAreas feed the raft p-y springs,
' self-weight, area loads, seismic loads and masses. ModelTCL shifts node and element ids by the
' running global counters, and the load and recorder writers print whatever ids are current, so
' they come after it; a raft builder must run before ModelTCL when treatasraft is set.
Imports System.IO
Friend Class PilegroupSlab
    ' Footing.PileRaftLateralResMethod, as the twin raft model (PileRaftSlabModel) branches on it:
    ' 0 one p-y spring pair per slab node, 1 the springs sized from the raft stiffness.
    Private NotInheritable Class SettingsInput
        ''' <summary>
        ''' addraftproperties compares F.PileRaftLateralResMethod with these values; any other value
        ''' matches neither branch and leaves raftElements empty.
        ''' </summary>
        Public Enum PileFootingLateralResistance
            SingleSpring = 0
            TwoSpringsForEachNode = 1
        End Enum
    End Class
    ''' <summary>
    ''' Plan dimensions used only by createSlab, which puts the slab edges at ±lx/2 and ±ly/2 about
    ''' the origin.
    ''' </summary>
    Public lx As Double
    Public ly As Double
    ''' <summary>
    ''' Outline points for arbitrary-shape meshing. Their bounding box sets the Gmsh element size
    ''' and domain, and addMeshField walks consecutive points plus the closing edge from last to
    ''' first.
    ''' </summary>
    Public Perimeter As New List(Of MeshNode)
    ''center of the slab
    Public x As Double
    Public y As Double
    Public z As Double
    Public h As Double ''slab thickness'
    Public E As Double  ''modulus of elastisity of slab
    Public v As Double  ''poisson's ratio of slab
    Public g As Double  ''gravitational acceleration
    Public rho As Double  ''mass per volume density of slab
    'also coordinates where pile tpe is located
    Public xpile As New List(Of Double)
    Public ypile As New List(Of Double)
    Public Pypiles As New List(Of PileAnalysisModule2.PileModel)
    ''' <summary>
    ''' Ids run contiguously from slabnodes(0).id. calculateAreas indexes nodes by id minus that
    ''' offset, and RecordTCL loops over the id range from the first to the last node.
    ''' </summary>
    Public slabnodes As New List(Of meshNodePY)
    Public slabElements As New List(Of ShellMit)
    ''' <summary>
    ''' When True, line and area load outlines are not forced into the Gmsh mesh, and static line
    ''' loads are written through recordLoadMeshless, which also receives the elements.
    ''' </summary>
    Public meshlessLoads As Boolean = False
    Public slabLineLoads As New List(Of SlabLineLoad)
    Public slabpointloadS As New List(Of SlabPointLoad)
    Public slabArealoadS As New List(Of SlabAreaLoad)
    ''' <summary>
    ''' When False, LoadTCL adds a downward nodal load of tributary area × h × g at each node.
    ''' </summary>
    Public IgnorePileCapWeight As Boolean = True
    Public RigidPerimeterConnection As Boolean
    'static response spring to be used at slab end
    Public pyraft As PYresponse
    ''' <summary>
    ''' Set by both raft builders. With FEMslab False, ModelTCL and the recorders add one fixed node
    ''' and one zero-length spring element per slab node.
    ''' </summary>
    Public treatasraft As Boolean
    Public includeraftLatRes As Boolean
    Public FEMslab As Boolean = False
    ''' <summary>
    ''' One clone per slab node, fully fixed by ModelTCL, forming the far end of each raft spring.
    ''' </summary>
    Public raftfixedNodes As New List(Of meshNodePY)
    Public raftElements As New List(Of meshElement)
    Public Springs As New List(Of slabSpring)
    ''' <summary>
    ''' Fixed node at the origin, created by ModelTCL only when Springs is non-empty; every extra
    ''' spring connects to it.
    ''' </summary>
    Public FixNodeSpring As meshNodePY
    Public includeEarthquakeExcitation As Boolean = False
    ''' <summary>
    ''' Multipliers on tributary area × h × g for the x, y and z nodal loads that LoadTCL writes
    ''' when includeEarthquakeExcitation is True.
    ''' </summary>
    Public ax As Double
    Public ay As Double
    Public az As Double


    ''' <summary>
    ''' Leaves every field at its default; modify or direct field assignment must supply the data
    ''' before meshing.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal h, ByVal E, ByVal v, ByVal LX, ByVal LY, ByVal xpile, ByVal ypile)
        Me.lx = LX
        Me.ly = LY
        Me.h = h
        Me.E = E
        Me.v = v

        For ii = 0 To xpile.count - 1
            Me.xpile.Add(xpile(ii))
            ' Rounding to 3 decimals here matches the 3-decimal comparison in getNode and
            ' getNodeActual, so a pile coordinate finds the grid node that createSlab placed on
            ' it.
            Me.xpile(Me.xpile.Count - 1) = Math.Round(Me.xpile(Me.xpile.Count - 1), 3)
        Next ii

        For ii = 0 To ypile.count - 1
            Me.ypile.Add(ypile(ii))
            Me.ypile(Me.ypile.Count - 1) = Math.Round(Me.ypile(Me.ypile.Count - 1), 3)
        Next ii
    End Sub

    ''' <summary>
    ''' Appends the pile coordinates to the existing lists instead of replacing them, so calling
    ''' this twice doubles the piles. lx and ly keep their current values.
    ''' </summary>
    Sub modify(ByVal h, ByVal E, ByVal v, ByVal g, ByVal rho, ByVal perimeter, ByVal xpile, ByVal ypile, ByVal Pypiles, ByVal IgnorePileCapWeight, ByVal RigidPerimeterConnection)

        lx = lx
        ly = ly
        Me.h = h
        Me.E = E
        Me.v = v
        Me.g = g
        Me.rho = rho
        Me.Perimeter = perimeter

        For ii = 0 To xpile.count - 1
            Me.xpile.Add(xpile(ii))
            Me.xpile(Me.xpile.Count - 1) = Math.Round(Me.xpile(Me.xpile.Count - 1), 3)
        Next ii

        For ii = 0 To ypile.count - 1
            Me.ypile.Add(ypile(ii))
            Me.ypile(Me.ypile.Count - 1) = Math.Round(Me.ypile(Me.ypile.Count - 1), 3)
        Next ii


        Me.Pypiles = Pypiles
        Me.IgnorePileCapWeight = IgnorePileCapWeight

        Me.RigidPerimeterConnection = RigidPerimeterConnection

    End Sub
    ''' <summary>
    ''' Queues a line load. isdyn sends it to LoadTCLdyn instead of LoadTCL, and unless
    ''' meshlessLoads is set its end points become a mesh segment in the Gmsh input.
    ''' </summary>
    Sub addSlabLoad(ByVal forcetype, ByVal q1, ByVal q2, ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal isdyn, ByVal excid)
        slabLineLoads.Add(New SlabLineLoad(forcetype, q1, q2, x1, y1, x2, y2, isdyn, excid))

    End Sub
    ''' <summary>
    ''' The point's location is added as a mesh node in the Gmsh input; without the optional
    ''' arguments the load is static.
    ''' </summary>
    Sub addSlabPointLoad(ByVal Px, ByVal Py, ByVal N, ByVal Mx, ByVal My, ByVal T, ByVal xc, ByVal yc, Optional ByVal isdyn = False, Optional ByVal excid = 0)
        slabpointloadS.Add(New SlabPointLoad(Px, Py, N, Mx, My, T, xc, yc, isdyn, excid))
    End Sub
    ''' <summary>
    ''' Its location becomes a mesh node in the Gmsh input, and ModelTCL ties it to FixNodeSpring.
    ''' </summary>
    Sub addSlabSpring(ByVal Kx As Double, ByVal Ky As Double, ByVal Kz As Double, ByVal xc As Double, ByVal yc As Double)
        Springs.Add(New slabSpring(Kx, Ky, Kz, xc, yc))
    End Sub

    ''' <summary>
    ''' Area load with no outline points; it is meant for use with fullarea set, since LoadTCL then
    ''' loads every node.
    ''' </summary>
    Sub addSAreaLoad(ByVal q, ByVal fullarea)

        slabArealoadS.Add(New SlabAreaLoad(q, fullarea))
    End Sub
    ''' <summary>
    ''' Area load bounded by the polygon PTs; when applyOnWholeArea is False, the outline edges,
    ''' including the closing one, are meshed.
    ''' </summary>
    Sub addSAreaLoad(ByVal q, ByVal fullarea, ByVal PTs)

        slabArealoadS.Add(New SlabAreaLoad(q, fullarea, PTs))
    End Sub

    ''' <summary>
    ''' Builds one soil spring per slab node. The spring joins slab node ii+1 to a fixed clone, and
    ''' its compression p-y curve is the supplied curve scaled by the node's tributary area. klat is
    ''' used only by the two-spring method.
    ''' </summary>
    Sub addraftproperties(pyraftComp As PYresponse, F As FootingModule.Footing, ByRef klat As Double)
        treatasraft = True
        ' Any nonzero method turns on the lateral materials and elements in ModelTCL.
        includeraftLatRes = F.PileRaftLateralResMethod <> 0
        ''correct slab if to form raft properties
        raftfixedNodes.Clear()
        ' Clone ids follow the slab ids: with 25 slab nodes the clones get ids 26 to 50. ModelTCL
        ' later shifts both sets by the same amount.
        For ii = 0 To slabnodes.Count - 1
            raftfixedNodes.Add(slabnodes(ii).Clone())
            raftfixedNodes(ii).id = ii + slabnodes.Count + 1
        Next

        ' Needs slabElements and slabnodes to be built already; calculateAreas indexes
        ' slabnodes(0).
        Dim Area As List(Of Double) = calculateAreas()

        raftElements.Clear()

        If F.PileRaftLateralResMethod = SettingsInput.PileFootingLateralResistance.SingleSpring Then

            For ii = 0 To slabnodes.Count - 1
                raftElements.Add(New meshElement)
                ' Element ids follow the slab elements. Nodei is the slab node, Nodej its fixed
                ' clone.
                raftElements(ii).id = slabElements.Count + 1 + ii
                raftElements(ii).Nodei = ii + 1
                raftElements(ii).Nodej = ii + slabnodes.Count + 1
                raftElements(ii).matId = ii + 1
                Dim PYnew As New PYresponse
                Dim PYnewnegative As New PYresponse

                PYnew.P = New Double(pyraftComp.P.GetUpperBound(0)) {}
                PYnew.y = New Double(pyraftComp.y.GetUpperBound(0)) {}

                PYnewnegative.P = New Double(pyraftComp.P.GetUpperBound(0)) {}
                PYnewnegative.y = New Double(pyraftComp.y.GetUpperBound(0)) {}

                For z = 0 To pyraftComp.P.GetUpperBound(0)
                    PYnew.P(z) = pyraftComp.P(z) * Area(ii)
                    PYnew.y(z) = pyraftComp.y(z)
                Next
                ' The tension branch negates P and y and scales both by 0.0001, which keeps the
                ' initial slope but leaves almost no capacity. Example: P=100, y=0.01, Area=0.25
                ' gives a compression point of 25 at 0.01 and a tension point of -0.0025 at
                ' -0.000001, both with slope 2500.
                For z = 0 To pyraftComp.P.GetUpperBound(0)
                    PYnewnegative.P(z) = -0.0001 * pyraftComp.P(z) * Area(ii)
                    PYnewnegative.y(z) = -0.0001 * pyraftComp.y(z)
                Next

                ' Both branches are copied into the element's positive and negative responses
                ' through CopyPYresponseAndMultY, with ConvDX as its factor.
                MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnew, raftElements(ii).PYresponsep, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
                MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnewnegative, raftElements(ii).PYresponsen, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
            Next
        ElseIf F.PileRaftLateralResMethod = SettingsInput.PileFootingLateralResistance.TwoSpringsForEachNode Then
            For ii = 0 To slabnodes.Count - 1
                raftElements.Add(New meshElement)
                raftElements(ii).id = slabElements.Count + 1 + ii
                raftElements(ii).Nodei = ii + 1
                raftElements(ii).Nodej = ii + slabnodes.Count + 1
                ' sqrt(Area/π) is the radius of a circle with the node's tributary area. Example:
                ' Area=π gives radius 1, so Klater equals klat.
                raftElements(ii).Klater = klat * Math.Sqrt(Area(ii) / Math.PI)
                ' Three material ids per node (vertical, then the two lateral ones), matching the
                ' 3 × node-count advance of matid in ModelTCL.
                raftElements(ii).matId = 3 * ii + 1
                raftElements(ii).matidLat1 = 3 * ii + 2
                raftElements(ii).matidLat2 = 3 * ii + 3
                Dim PYnew As New PYresponse
                Dim PYnewnegative As New PYresponse

                PYnew.P = New Double(pyraftComp.P.GetUpperBound(0)) {}
                PYnew.y = New Double(pyraftComp.y.GetUpperBound(0)) {}

                PYnewnegative.P = New Double(pyraftComp.P.GetUpperBound(0)) {}
                PYnewnegative.y = New Double(pyraftComp.y.GetUpperBound(0)) {}

                For z = 0 To pyraftComp.P.GetUpperBound(0)
                    PYnew.P(z) = pyraftComp.P(z) * Area(ii)
                    PYnew.y(z) = pyraftComp.y(z)
                Next
                For z = 0 To pyraftComp.P.GetUpperBound(0)
                    PYnewnegative.P(z) = -0.0001 * pyraftComp.P(z) * Area(ii)
                    PYnewnegative.y(z) = -0.0001 * pyraftComp.y(z)
                Next

                MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnew, raftElements(ii).PYresponsep, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
                MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnewnegative, raftElements(ii).PYresponsen, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same layout as the single-spring raft, but each node gets its own p-y curve from
    ''' tempFTC.SetPQresponse, evaluated at the node's x and y. includeraftLatRes keeps whatever
    ''' value it already had.
    ''' </summary>
    Sub addraftpropertiesFullPYanalysis(ByRef tempFTC As FootingSettlementCalculator, ByRef F As FootingModule.Footing, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef Qfinal As Double, ByRef DQ As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, ByVal qExpCorrectionMethod As Integer, ByRef MyN As Integer)
        treatasraft = True
        ''correct slab if to form raft properties
        raftfixedNodes.Clear()
        For ii = 0 To slabnodes.Count - 1
            raftfixedNodes.Add(slabnodes(ii).Clone())
            raftfixedNodes(ii).id = ii + slabnodes.Count + 1
        Next

        Dim Area As List(Of Double) = calculateAreas()

        raftElements.Clear()

        Dim Algorithm As Integer = 5

        For ii = 0 To slabnodes.Count - 1

            ' 0.2 and Algorithm 5 are passed unchanged to SetPQresponse.
            Dim newPY As MOD_HelicalPileResults.PYresponse = tempFTC.SetPQresponse(F, MyN, slabnodes(ii).x, slabnodes(ii).y, MySoils, Qfinal, 0.2, DS, True, LoadMethod, qExpCorrectionMethod, Algorithm)

            raftElements.Add(New meshElement)
            raftElements(ii).id = slabElements.Count + 1 + ii
            raftElements(ii).Nodei = ii + 1
            raftElements(ii).Nodej = ii + slabnodes.Count + 1
            raftElements(ii).matId = ii + 1

            Dim PYnew As New PYresponse
            Dim PYnewnegative As New PYresponse

            PYnew.P = New Double(newPY.P.GetUpperBound(0)) {}
            PYnew.y = New Double(newPY.y.GetUpperBound(0)) {}

            PYnewnegative.P = New Double(newPY.P.GetUpperBound(0)) {}
            PYnewnegative.y = New Double(newPY.y.GetUpperBound(0)) {}

            For z = 0 To newPY.P.GetUpperBound(0)
                PYnew.P(z) = newPY.P(z) * Area(ii)
                PYnew.y(z) = newPY.y(z)

            Next
            For z = 0 To newPY.P.GetUpperBound(0)
                PYnewnegative.P(z) = -0.0001 * newPY.P(z) * Area(ii)
                PYnewnegative.y(z) = -0.0001 * newPY.y(z)
            Next

            MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnew, raftElements(ii).PYresponsep, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
            MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnewnegative, raftElements(ii).PYresponsen, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
        Next


    End Sub

    ''' <summary>
    ''' Returns one tributary area per slab node, in slabnodes order. Each quad's area is split
    ''' equally among its four corners.
    ''' </summary>
    Function calculateAreas()

        ' Turns element node numbers into list indexes, assuming contiguous ids. ModelTCL adds the
        ' same nodeid to node ids and element node numbers, so the mapping still holds after it
        ' runs.
        Dim offset As Integer = slabnodes(0).id - 1
        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

        Dim Tarib As New List(Of Double)
        For ii = 0 To slabnodes.Count - 1
            Tarib.Add(0.0)
        Next

        For ii = 0 To slabElements.Count - 1
            x1 = slabnodes(slabElements(ii).Node1 - 1 - offset).x
            x2 = slabnodes(slabElements(ii).node2 - 1 - offset).x
            x3 = slabnodes(slabElements(ii).node3 - 1 - offset).x
            x4 = slabnodes(slabElements(ii).node4 - 1 - offset).x

            y1 = slabnodes(slabElements(ii).Node1 - 1 - offset).y
            y2 = slabnodes(slabElements(ii).node2 - 1 - offset).y
            y3 = slabnodes(slabElements(ii).node3 - 1 - offset).y
            y4 = slabnodes(slabElements(ii).node4 - 1 - offset).y

            ' Trapezoid form of the shoelace formula; it is positive for counter-clockwise
            ' corners, as createSlab orders them. Example: (0,0),(1,0),(1,1),(0,1) gives 0+0+1+0 =
            ' 1, so each corner receives 0.25.
            Dim Area = (x1 - x2) * (y1 + y2) / 2 + (x2 - x3) * (y2 + y3) / 2 + (x3 - x4) * (y3 + y4) / 2 + (x4 - x1) * (y4 + y1) / 2

            Tarib(slabElements(ii).Node1 - 1 - offset) += Area / 4
            Tarib(slabElements(ii).node2 - 1 - offset) += Area / 4
            Tarib(slabElements(ii).node3 - 1 - offset) += Area / 4
            Tarib(slabElements(ii).node4 - 1 - offset) += Area / 4
        Next

        Return Tarib
    End Function

    ''' <summary>
    ''' Same as calculateAreas, but only elements whose corner-average centre lies inside area load
    ''' ind contribute.
    ''' </summary>
    Function calculateAreasInRegion(ByRef ind As Integer)

        Dim offset As Integer = slabnodes(0).id - 1
        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

        Dim Tarib As New List(Of Double)
        For ii = 0 To slabnodes.Count - 1
            Tarib.Add(0.0)
        Next

        For ii = 0 To slabElements.Count - 1
            x1 = slabnodes(slabElements(ii).Node1 - 1 - offset).x
            x2 = slabnodes(slabElements(ii).node2 - 1 - offset).x
            x3 = slabnodes(slabElements(ii).node3 - 1 - offset).x
            x4 = slabnodes(slabElements(ii).node4 - 1 - offset).x

            y1 = slabnodes(slabElements(ii).Node1 - 1 - offset).y
            y2 = slabnodes(slabElements(ii).node2 - 1 - offset).y
            y3 = slabnodes(slabElements(ii).node3 - 1 - offset).y
            y4 = slabnodes(slabElements(ii).node4 - 1 - offset).y
            'check if in region
            Dim xc = (x1 + x2 + x3 + x4) / 4
            Dim yc = (y1 + y2 + y3 + y4) / 4
            If slabArealoadS(ind).isInArea(xc, yc) = True Then

                Dim Area = (x1 - x2) * (y1 + y2) / 2 + (x2 - x3) * (y2 + y3) / 2 + (x3 - x4) * (y3 + y4) / 2 + (x4 - x1) * (y4 + y1) / 2

                Tarib(slabElements(ii).Node1 - 1 - offset) += Area / 4
                Tarib(slabElements(ii).node2 - 1 - offset) += Area / 4
                Tarib(slabElements(ii).node3 - 1 - offset) += Area / 4
                Tarib(slabElements(ii).node4 - 1 - offset) += Area / 4
            End If
        Next
        Return Tarib
    End Function
    ''' <summary>
    ''' Builds a structured grid centred on the origin. Node ids start at 1, and element node
    ''' numbers refer to those ids.
    ''' </summary>
    Sub createSlab()

        Dim eleid As Integer = 1
        Dim nodeid As Integer = 1

        Dim xsectionlines As New List(Of Double)
        Dim ysectionlines As New List(Of Double)

        ' The edges go in first, so addInList does not add a pile that sits exactly on -lx/2 or
        ' -ly/2 a second time.
        xsectionlines.Add(-lx / 2)
        ysectionlines.Add(-ly / 2)

        For ii = 0 To xpile.Count - 1
            addInList(xpile(ii), xsectionlines)
        Next
        For ii = 0 To ypile.Count - 1
            addInList(ypile(ii), ysectionlines)
        Next

        xsectionlines.Add(lx / 2)
        ysectionlines.Add(ly / 2)

        ' Pile coordinates arrive in pile order, so sorting is needed before midpoints are taken
        ' between neighbours.
        SortDimension(xsectionlines)
        SortDimension(ysectionlines)

        Dim xlines As New List(Of Double)
        Dim ylines As New List(Of Double)

        ' Each interval is split at its midpoint. Example: lx=4 with one pile at x=0 gives section
        ' lines -2, 0, 2 and grid lines -2, -1, 0, 1, 2.
        For ii = 0 To xsectionlines.Count - 2
            xlines.Add(xsectionlines(ii))
            xlines.Add((xsectionlines(ii) + xsectionlines(ii + 1)) / 2)

        Next
        xlines.Add(xsectionlines(xsectionlines.Count - 1))

        For ii = 0 To ysectionlines.Count - 2
            ylines.Add(ysectionlines(ii))
            ylines.Add((ysectionlines(ii) + ysectionlines(ii + 1)) / 2)
        Next
        ylines.Add(ysectionlines(ysectionlines.Count - 1))

        ' Row-major numbering: x changes fastest, so the node at column ii and row jj has id jj ×
        ' xlines.Count + ii + 1.
        For jj = 0 To ylines.Count - 1
            For ii = 0 To xlines.Count - 1
                Dim newNode As New meshNodePY
                newNode.id = nodeid
                newNode.x = xlines(ii)
                newNode.y = ylines(jj)
                newNode.z = 0
                slabnodes.Add(newNode)
                nodeid += 1
            Next
        Next
        Dim offset = xlines.Count
        For jj = 0 To ylines.Count - 2
            For ii = 0 To xlines.Count - 2
                ' Counter-clockwise corners. With 5 x-lines, the first element uses nodes 1, 2, 7,
                ' 6.
                slabElements.Add(New ShellMit(eleid, jj * offset + ii + 1, jj * offset + ii + 2, (jj + 1) * offset + ii + 2, (jj + 1) * offset + ii + 1, 1))
                eleid += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the Gmsh input, runs the mesher, and loads the resulting points as nodes and quads as
    ''' shell elements. ispushover adds a mesh node at the origin.
    ''' </summary>
    Sub createSlabArbitraryShape(meshdir, ispushover)

        Dim newMeshGMSH = GMSHextractMeshInput(meshdir, ispushover)
        GMSHgenerateMesh(newMeshGMSH, meshdir)
        newMeshGMSH.readAndAdjustOutput(meshdir)

        Dim eleid As Integer = 1
        Dim nodeid As Integer = 1

        For ii = 0 To newMeshGMSH.meshpoints.Count - 1
            Dim newNode As New meshNodePY
            newNode.id = nodeid
            newNode.x = newMeshGMSH.meshpoints(ii).x
            newNode.y = newMeshGMSH.meshpoints(ii).y
            ' The class field z (the slab elevation) is used, not a loop variable.
            newNode.z = z
            slabnodes.Add(newNode)
            nodeid += 1

        Next

        For ii = 0 To newMeshGMSH.meshQuads.Count - 1

            ' Quad node numbers are used as they come, so they must be the 1-based positions in
            ' meshpoints that the node ids above take.
            slabElements.Add(New ShellMit(eleid, newMeshGMSH.meshQuads(ii).node1, newMeshGMSH.meshQuads(ii).node2, newMeshGMSH.meshQuads(ii).node3, newMeshGMSH.meshQuads(ii).node4, 1))
            slabElements.Last.getShapefunctions(slabnodes)
            eleid += 1

        Next
    End Sub

    ''' <summary>
    ''' Writes meshDir\MeshInput.geo and returns the mesh object so GMSHgenerateMesh can rewrite it.
    ''' Required points and segments are added before output: piles, pile perimeters, springs, loads
    ''' and, for pushover, the origin.
    ''' </summary>
    Function GMSHextractMeshInput(ByRef meshDir As String, ByRef Pushover As Boolean)

        Dim fileName = meshDir + "\MeshInput.geo"
        ''FIND LIMITS OF PERIMETER
        Dim xdimmin, ydimmin, xdimmax, ydimmax As Double
        ' The min and max start at 0, so the box always contains the origin.
        For ii = 0 To Perimeter.Count - 1
            xdimmin = Math.Min(xdimmin, Perimeter(ii).x)
            xdimmax = Math.Max(xdimmax, Perimeter(ii).x)
            ydimmin = Math.Min(ydimmin, Perimeter(ii).y)
            ydimmax = Math.Max(ydimmax, Perimeter(ii).y)

        Next
        Dim xdim = Math.Max(xdimmax - xdimmin, ydimmax - ydimmin)
        Dim minDim = Math.Min(xdimmax - xdimmin, ydimmax - ydimmin)

        ' Normally one fifteenth of the shorter side. A long, narrow cap (short side × 8 < long
        ' side) gets at least a quarter of the short side. Example: 20 × 2 gives 0.133, raised to
        ' 0.5.
        Dim elemSize = Math.Min(xdimmax - xdimmin, ydimmax - ydimmin) / 15
        If minDim * 8 < xdim Then
            elemSize = Math.Max(elemSize, minDim / 4)

        End If
        'create a finite domain
        'then correct for pilegroup
        Dim mymesh As New meshGMSH(xdimmin - 0.5 * (xdimmax - xdimmin), ydimmin - 0.5 * (ydimmax - ydimmin), xdimmax + 0.5 * (xdimmax - xdimmin), ydimmax + 0.5 * (ydimmax - ydimmin), elemSize, elemSize, Perimeter.ConvertAll(Function(pn) New MeshNode(pn.id, pn.x, pn.y, pn.meshD)))

        ' StreamWriter replaces any earlier MeshInput.geo.
        Using sw As New StreamWriter(fileName)
            'add nodes for pile points

            For ii = 0 To xpile.Count - 1
                Dim TargetN = mymesh.points.Count
                Dim Ninside = mymesh.CheckIfExistingElseNewPoint(xpile(ii), ypile(ii), elemSize, True)
                ' addSoleNode runs only when CheckIfExistingElseNewPoint grew the point list, so a
                ' pile on an existing point is not registered twice.
                If TargetN < mymesh.points.Count Then
                    mymesh.addSoleNode(Ninside)
                End If
            Next

            If RigidPerimeterConnection Then
                'Implement perimeter in its shape
                For jj = 0 To Pypiles.Count - 1
                    Dim perim = Pypiles(jj).getPerimeterSegments()
                    For z = 0 To perim.Count - 2
                        ' Perimeter offsets are relative to the pile centre. Pile jj takes its
                        ' centre from xpile(jj) and ypile(jj), so these lists and Pypiles must
                        ' share order. Consecutive outline points are joined.
                        Dim Nodestart = mymesh.CheckIfExistingElseNewPoint(xpile(jj) + perim(z).x, ypile(jj) + perim(z).y, elemSize, True)
                        Dim Nodeend = mymesh.CheckIfExistingElseNewPoint(xpile(jj) + perim(z + 1).x, ypile(jj) + perim(z + 1).y, elemSize, True)
                        mymesh.addsegment(New MeshSegment(mymesh.points(Nodestart), mymesh.points(Nodeend)))
                    Next
                Next
            End If

            For ii = 0 To Springs.Count - 1
                Dim TargetN = mymesh.points.Count
                Dim Ninside = mymesh.CheckIfExistingElseNewPoint(Springs(ii).xc, Springs(ii).yc, elemSize, True)
                If TargetN < mymesh.points.Count Then mymesh.addSoleNode(Ninside)
            Next
            'Add loads (probably no need unless (if) next modified)
            For ii = 0 To slabpointloadS.Count - 1
                Dim TargetN = mymesh.points.Count
                Dim Ninside = mymesh.CheckIfExistingElseNewPoint(slabpointloadS(ii).xc, slabpointloadS(ii).yc, elemSize, True)
                If TargetN < mymesh.points.Count Then mymesh.addSoleNode(Ninside)
            Next
            ' Load outlines are embedded as segments so that mesh edges follow them.
            If meshlessLoads = False Then

                'add the load plotted points

                For Each ll In slabLineLoads
                    Dim nodeID1 = mymesh.CheckIfExistingElseNewPoint(ll.x1, ll.y1, elemSize, True)
                    Dim nodeID2 = mymesh.CheckIfExistingElseNewPoint(ll.x2, ll.y2, elemSize, True)
                    mymesh.addsegment(New MeshSegment(mymesh.points(nodeID1), mymesh.points(nodeID2)))
                Next

                For Each arealoads In slabArealoadS
                    If Not arealoads.applyOnWholeArea Then
                        Dim nodeID1, nodeID2 As Integer
                        ' Joins consecutive outline points; the segment from the last point back
                        ' to the first is added after the loop.
                        For z = 0 To arealoads.PT.GetUpperBound(0) - 1
                            nodeID1 = mymesh.CheckIfExistingElseNewPoint(arealoads.PT(z).X, arealoads.PT(z).Y, elemSize, True)
                            nodeID2 = mymesh.CheckIfExistingElseNewPoint(arealoads.PT(z + 1).X, arealoads.PT(z + 1).Y, elemSize, True)
                            mymesh.addsegment(New MeshSegment(mymesh.points(nodeID1), mymesh.points(nodeID2)))
                        Next

                        'last mesh segment needs to be added
                        nodeID1 = mymesh.CheckIfExistingElseNewPoint(arealoads.PT(arealoads.PT.GetUpperBound(0)).X, arealoads.PT(arealoads.PT.GetUpperBound(0)).Y, elemSize, True)
                        nodeID2 = mymesh.CheckIfExistingElseNewPoint(arealoads.PT(0).X, arealoads.PT(0).Y, elemSize, True)
                        mymesh.addsegment(New MeshSegment(mymesh.points(nodeID1), mymesh.points(nodeID2)))

                    End If
                Next

                ' Only reached when meshlessLoads is False.
                If Pushover Then
                    Dim TargetN = mymesh.points.Count
                    Dim NodeIn = mymesh.CheckIfExistingElseNewPoint(0, 0, elemSize, True)
                    If TargetN < mymesh.points.Count Then mymesh.addSoleNode(NodeIn)

                End If
            End If
            ' Degenerates are removed before the sole nodes are adjusted and the file is written.
            mymesh.EliminateDegenerates()
            mymesh.adjustSoleNodes()
            mymesh.outMesh(sw)

        End Using

        Return mymesh
    End Function

    ''' <summary>
    ''' Runs gmsh.exe in meshDir for at most 20 attempts. It stops at the first exit code 0 whose
    ''' output has no triangles. After a failed run, the geometry is rewritten through
    ''' outMeshFinerMesh with 0.8; after a run with triangles, with 0.95.
    ''' </summary>
    Sub GMSHgenerateMesh(ByRef mesh As meshGMSH, ByRef meshDir As String)
        'first iteration
        Dim p = 1

        Do

            Dim proc As Process = Process.Start(New ProcessStartInfo() With {.FileName = meshDir + "\gmsh.exe", .Arguments = "MeshInput.geo -2 -o MeshOutput.msh -2", .WorkingDirectory = meshDir, .WindowStyle = ProcessWindowStyle.Normal})
            proc.WaitForExit()

            Dim ex As Integer = proc.ExitCode


            If (ex = 0 AndAlso CheckIfTriangle(meshDir) = False) Then
                Exit Do

            ElseIf ex <> 0 Then
                Dim fileName = meshDir + "\MeshInput.geo"
                ' A failed run on the tenth attempt shows a message and ends the method without
                ' another attempt.
                If p = 10 Then
                    MsgBox("mesh failed to run")
                    Exit Sub
                Else
                    Using sw As New StreamWriter(fileName)

                        mesh.outMeshFinerMesh(sw, 0.8)

                    End Using
                End If

            ElseIf CheckIfTriangle(meshDir) Then
                Dim fileName = meshDir + "\MeshInput.geo"
                ' On the twentieth attempt with triangles, a message is shown and the loop ends
                ' because p becomes 21, leaving the mixed mesh in MeshOutput.msh.
                If p = 20 Then
                    MsgBox("mesh failed to run")

                Else


                    Using sw As New StreamWriter(fileName)

                        mesh.outMeshFinerMesh(sw, 0.95)

                    End Using
                End If
            End If
            p += 1
        Loop Until p > 20


    End Sub

    ''' <summary>
    ''' Collects the active mesh segments that lie on a perimeter edge, testing both end points,
    ''' including the closing edge from the last perimeter point to the first. These become one edge
    ''' field with sizes lmesh and lsoil.
    ''' </summary>
    Sub addMeshField(mesh As meshGMSH, lmesh As Double, lsoil As Double)
        Dim edgesThatFormPerimeter As New List(Of Integer)
        For ii = 0 To Perimeter.Count - 2
            For kk = 0 To mesh.segments.Count - 1
                If mesh.segments(kk).Active AndAlso
                    mesh.NodeInSegment(mesh.segments(kk).StartNode.x, mesh.segments(kk).StartNode.y, Perimeter(ii).x, Perimeter(ii).y, Perimeter(ii + 1).x, Perimeter(ii + 1).y) AndAlso
                    mesh.NodeInSegment(mesh.segments(kk).EndNode.x, mesh.segments(kk).EndNode.y, Perimeter(ii).x, Perimeter(ii).y, Perimeter(ii + 1).x, Perimeter(ii + 1).y) Then
                    edgesThatFormPerimeter.Add(mesh.segments(kk).id)

                End If
            Next

        Next
        For kk = 0 To mesh.segments.Count - 1
            If mesh.segments(kk).Active AndAlso
                    mesh.NodeInSegment(mesh.segments(kk).StartNode.x, mesh.segments(kk).StartNode.y, Perimeter.Last.x, Perimeter.Last.y, Perimeter(0).x, Perimeter(0).y) AndAlso
                    mesh.NodeInSegment(mesh.segments(kk).EndNode.x, mesh.segments(kk).EndNode.y, Perimeter.Last.x, Perimeter.Last.y, Perimeter(0).x, Perimeter(0).y) Then
                edgesThatFormPerimeter.Add(mesh.segments(kk).id)

            End If
        Next

        mesh.meshEdgeFields.Add(New MeshFieldedge(mesh.meshEdgeFields.Count + 1, edgesThatFormPerimeter, lmesh, lsoil, lmesh, lsoil))

    End Sub
    ''' <summary>
    ''' Runs gmsh.exe once with the same arguments as GMSHgenerateMesh and returns its exit code.
    ''' </summary>
    Function rungmsh(ByRef meshDir As String)

        Dim proc As Process = Process.Start(New ProcessStartInfo() With {.FileName = meshDir + "\gmsh.exe", .Arguments = "MeshInput.geo -2 -o MeshOutput.msh -2", .WorkingDirectory = meshDir, .WindowStyle = ProcessWindowStyle.Normal})
        proc.WaitForExit()
        Return proc.ExitCode

    End Function
    ''' <summary>
    ''' Scans MeshOutput.msh and returns True as soon as an element line of type 2 (triangle)
    ''' appears after the $Elements header. Element lines are recognised by having 8 or 9 fields.
    ''' </summary>
    Function CheckIfTriangle(meshdir As String)
        Dim isTriangle As Boolean = False
        Dim fileName = meshdir + "\MeshOutput.msh"
        Dim strm As New StreamReader(fileName)
        Dim commandsDone As Boolean = True
        While Not strm.EndOfStream
            Dim elements = strm.ReadLine().Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)

            'element syntax:
            'elemnum eletype (taginfo) (nodeinfo)
            If Not (commandsDone And elements.GetUpperBound(0) = 3) Then
                If Not commandsDone And (elements.GetUpperBound(0) = 7 Or elements.GetUpperBound(0) = 8) Then


                    ' The type field is a string, compared here with a number through implicit
                    ' conversion. Type 3 (quadrilateral) leaves the result False.
                    Select Case elements(1)
                        Case 2.0 'triangle or tr5 shell
                            isTriangle = True
                            Exit While

                        Case 3.0 'quadrilateral
                            isTriangle = False

                    End Select

                End If
            End If

            ' Element lines are only inspected after this header has been seen.
            If elements(0) = "$Elements" Then commandsDone = False


        End While

        strm.Close()
        Return isTriangle
    End Function
    ''' <summary>
    ''' Sorts a list of numbers ascending, in place. The list object is shared with the caller, so
    ''' Clear and Add change the caller's list. Example: [0, -2, 2] gives the index order [1, 0, 2]
    ''' and the result [-2, 0, 2].
    ''' </summary>
    Sub SortDimension(ByVal value)
        Dim nums(value.Count - 1) As Double
        Dim Index(value.count - 1) As Integer

        For ii = 0 To value.Count - 1
            nums(ii) = value(ii)
            Index(ii) = ii
        Next
        ' qsort reorders the values and their original indexes together, so Index(i) ends up as
        ' the original position of the i-th smallest value.
        qsort(nums, Index, 0, value.count - 1)
        Dim sorted As New List(Of Double)
        For jj = 0 To value.Count - 1
            sorted.Add(value(jj))
        Next
        value.Clear()
        For i = 0 To sorted.Count - 1

            value.add(sorted(Index(i)))
        Next


    End Sub
    ''' <summary>
    ''' Recursive quicksort on a(l..r) that applies every swap to id as well.
    ''' </summary>
    Sub qsort(ByRef a() As Double, ByRef id() As Integer, ByVal l As Integer, ByVal r As Integer)
        Dim j As Integer
        If (r > l) Then
            j = partition(a, id, l, r)
            qsort(a, id, l, j - 1)
            qsort(a, id, j + 1, r)
        End If
    End Sub
    ''' <summary>
    ''' Lomuto partition around a(r): smaller values move left of j, then the pivot and its id are
    ''' placed at j, which is returned.
    ''' </summary>
    Function partition(ByRef a() As Double, ByRef id() As Integer, ByVal l As Integer, ByVal r As Integer)
        Dim i As Integer
        Dim j As Integer = l
        Dim p As Double = a(r)
        Dim pid As Integer = id(r)

        For i = l To r - 1
            If (a(i) < p) Then
                Dim t As Double = a(i)
                a(i) = a(j)
                a(j) = t
                Dim tid As Integer = id(i)
                id(i) = id(j)
                id(j) = tid
                j += 1
            End If
        Next
        a(r) = a(j)
        a(j) = p
        id(r) = id(j)
        id(j) = pid
        Return j
    End Function

    ''' <summary>
    ''' Appends v unless an existing entry equals it after both are rounded to 7 decimals.
    ''' </summary>
    Sub addInList(ByVal v, ByVal vlist)
        For ii = 0 To vlist.count - 1

            If Math.Round(vlist(ii), 7) = Math.Round(v, 7) Then

                Exit Sub
            End If
        Next
        vlist.Add(v)
    End Sub


    ''' <summary>
    ''' Writes the slab section, nodes, masses and shell elements, then the raft springs and extra
    ''' springs, and advances the shared matid, eleid, nodeid and sectionid counters. Ids are
    ''' shifted in place, so it runs once per model.
    ''' </summary>
    Sub ModelTCL(ByRef matid, ByRef eleid, ByRef nodeid, ByRef sectionid)

        ' The section tag is sectionid+1 and every shell uses it. sectionid is advanced after the
        ' elements are written.
        PrintLine(1, "section ElasticMembranePlateSection " & sectionid + 1 & " " & E & " " & v & " " & h)


        For ii = 0 To slabnodes.Count - 1
            slabnodes(ii).id += nodeid
            slabnodes(ii).recordNode3D()
        Next

        ' Mass lines are written after all slab nodes exist, since they refer to node ids.
        MassTCL()

        For ii = 0 To slabElements.Count - 1

            ' Element tags and corner node numbers get the same offsets as the nodes, so
            ' connectivity stays consistent.
            slabElements(ii).eletag = slabElements(ii).eletag + eleid
            slabElements(ii).matTag = sectionid + 1
            slabElements(ii).Node1 += nodeid
            slabElements(ii).node2 += nodeid
            slabElements(ii).node3 += nodeid
            slabElements(ii).node4 += nodeid
            slabElements(ii).record()


        Next

        sectionid += 1
        eleid += slabElements.Count
        nodeid += slabnodes.Count

        If treatasraft And FEMslab = False Then
            'record pyraft to be connected to each node

            For ii = 0 To raftfixedNodes.Count - 1
                ' nodeid now already includes the slab nodes, so nodeid minus the count is the old
                ' base. Example: base 100 and 25 slab nodes give slab ids 101 to 125 and raft
                ' clones 126 to 150.
                raftfixedNodes(ii).id += nodeid - slabnodes.Count
                raftfixedNodes(ii).recordNode3D()

            Next

            For ii = 0 To raftfixedNodes.Count - 1
                ' Raft clones are fixed in all six DOFs, so each spring reacts against ground.
                raftfixedNodes(ii).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next

            For ii = 0 To slabnodes.Count - 1
                ' Requires one raft element per slab node. Materials are recorded before the
                ' zero-length elements that use them.
                raftElements(ii).matId += matid
                If includeraftLatRes Then
                    raftElements(ii).matidLat1 += matid
                    raftElements(ii).matidLat2 += matid
                End If
                raftElements(ii).recordUniaxialMaterials()
                If includeraftLatRes Then raftElements(ii).recordLateral()
            Next
            For ii = 0 To slabnodes.Count - 1
                ' Raft element ids land right after the shell elements, and their ends move to the
                ' shifted slab and clone ids.
                raftElements(ii).id += eleid - slabElements.Count
                raftElements(ii).Nodei += nodeid - slabnodes.Count
                raftElements(ii).Nodej += nodeid - slabnodes.Count
                If includeraftLatRes Then
                    raftElements(ii).recordZeroElement123(raftElements(ii).matidLat1, raftElements(ii).matidLat2, raftElements(ii).matId)
                Else
                    raftElements(ii).recordZeroElement(raftElements(ii).matId, 3, 0, 0)
                End If
            Next
            eleid += slabnodes.Count
            nodeid += slabnodes.Count
            ' Advances matid by three per node with lateral springs and by one without, matching
            ' the ids set in addraftproperties.
            If includeraftLatRes Then matid += 3 * slabnodes.Count Else matid += slabnodes.Count
        End If

        If Springs.Count > 0 Then
            PrintLine(1, "#Additional spring elements")
            ' The fixed spring node takes the next free id, which is consumed here.
            FixNodeSpring = New meshNodePY(nodeid + 1, 0, 0, 0)
            nodeid += 1
            FixNodeSpring.recordNode3D()
            FixNodeSpring.recordfixity3D(1, 1, 1, 1, 1, 1)

            For ii = 0 To Springs.Count - 1
                Springs(ii).record(slabnodes, eleid, matid, FixNodeSpring.id)

            Next
        End If

    End Sub


    ''' <summary>
    ''' Writes the static slab loads for the current pattern: line and point loads, optional
    ''' self-weight, area loads, and optional seismic nodal forces. Node ids must already be shifted
    ''' by ModelTCL.
    ''' </summary>
    Sub LoadTCL()

        For ii = 0 To slabLineLoads.Count - 1
            If slabLineLoads(ii).isdynamic = False Then
                If meshlessLoads = True Then
                    slabLineLoads(ii).recordLoadMeshless(slabnodes, slabElements)
                Else
                    slabLineLoads(ii).recordLoad(slabnodes)

                End If
            End If
        Next


        For ii = 0 To slabpointloadS.Count - 1
            If slabpointloadS(ii).isdynamic = False Then slabpointloadS(ii).recordLoad(slabnodes)
        Next


        Dim Area As List(Of Double) = calculateAreas()
        If IgnorePileCapWeight = False Then
            For ii = 0 To slabnodes.Count - 1
                ' Example: tributary area 0.25 and h=0.5 give a z load of -0.125 × g.
                PrintLine(1, "load " & slabnodes(ii).id & " " & 0 & " " & 0 & " " & -Area(ii) * h * g & " " & 0 & " " & 0 & " " & 0)
            Next
        End If
        For jj = 0 To slabArealoadS.Count - 1
            ' Computed for every area load, but only used for loads limited to a region.
            Dim AreainLoad As List(Of Double) = calculateAreasInRegion(jj)
            For ii = 0 To slabnodes.Count - 1
                If slabArealoadS(jj).applyOnWholeArea Then
                    PrintLine(1, "load " & slabnodes(ii).id & " " & 0 & " " & 0 & " " & -Area(ii) * slabArealoadS(jj).qz & " " & 0 & " " & 0 & " " & 0)
                ElseIf slabArealoadS(jj).isInArea(slabnodes(ii).x, slabnodes(ii).y) Then
                    ' A node gets a load only when it lies inside the outline. Its share comes
                    ' only from elements whose centres lie inside.
                    PrintLine(1, "load " & slabnodes(ii).id & " " & 0 & " " & 0 & " " & -AreainLoad(ii) * slabArealoadS(jj).qz & " " & 0 & " " & 0 & " " & 0)

                End If
            Next

        Next

        If includeEarthquakeExcitation Then


            For ii = 0 To slabnodes.Count - 1
                ' Forces are tributary area × h × g times ax, ay and az, with no moments.
                PrintLine(1, "load " & slabnodes(ii).id & " " & Area(ii) * h * g * ax & " " & Area(ii) * h * g * ay & " " & Area(ii) * h * g * az & " 0 0 0")

            Next
        End If

    End Sub
    ''' <summary>
    ''' Lumps translational mass of tributary area × h × rho at each node, with zero rotational
    ''' mass. Example: area 0.25, h 0.5 and rho 2.4 give 0.3 in x, y and z.
    ''' </summary>
    Sub MassTCL()

        Dim Area As List(Of Double) = calculateAreas()
        For ii = 0 To slabnodes.Count - 1
            PrintLine(1, "mass " & slabnodes(ii).id & " " & Area(ii) * h * rho & " " & Area(ii) * h * rho & " " & Area(ii) * h * rho & " " & 0 & " " & 0 & " " & 0)
        Next
    End Sub
    ''' <summary>
    ''' Gives each dynamic point load, and then each dynamic line load, its own Plain pattern. The
    ''' pattern uses time series excitationid+1. loadpatternid is passed by value, so its increments
    ''' are not seen by the caller.
    ''' </summary>
    Sub LoadTCLdyn(ByVal loadpatternid)
        For ii = 0 To slabpointloadS.Count - 1
            If slabpointloadS(ii).isdynamic Then

                PrintLine(1, "pattern Plain " & loadpatternid & " " & slabpointloadS(ii).excitationid + 1 & " {")
                slabpointloadS(ii).recordLoad(slabnodes)
                PrintLine(1, "}")
                loadpatternid += 1
            End If

        Next
        For ii = 0 To slabLineLoads.Count - 1
            If slabLineLoads(ii).isdynamic Then
                PrintLine(1, "pattern Plain " & loadpatternid & " " & slabLineLoads(ii).excitationid + 1 & " {")
                slabLineLoads(ii).recordLoad(slabnodes)
                PrintLine(1, "}")
                loadpatternid += 1
            End If

        Next
    End Sub

    ''' <summary>
    ''' Writes Tcl that dumps displacements for every slab node, shell stresses, raft spring forces
    ''' when present, and extra spring forces, each to a text file tagged with foundationID.
    ''' </summary>
    Sub RecordTCL(Optional foundationID As String = "")
        PrintLine(1, "set Disp  [ open " & Chr(34) & "dispSlab" & foundationID & ".txt" & Chr(34) & " w+]")
        ' Iterates the id range from the first to the last slab node, which relies on contiguous
        ' ids.
        PrintLine(1, "for {set i " & slabnodes(0).id & "} {$i < " & slabnodes(slabnodes.Count - 1).id + 1 & "} {incr i} {")
        PrintLine(1, "puts $Disp [nodeDisp $i]")
        PrintLine(1, "}")
        PrintLine(1, "close $Disp")
        PrintLine(1, "set stressSlab  [ open " & Chr(34) & "stressSlab" & foundationID & ".txt" & Chr(34) & " w+]")
        PrintLine(1, "for {set i " & slabElements(0).eletag & "} {$i < " & slabElements(slabElements.Count - 1).eletag + 1 & "} {incr i} {")
        PrintLine(1, "puts $stressSlab [eleResponse $i  stresses]")
        PrintLine(1, "}")
        PrintLine(1, "close $stressSlab")
        If treatasraft And FEMslab = False Then
            PrintLine(1, "set stressSlabraft  [ open " & Chr(34) & "raftstressSlab" & foundationID & ".txt" & Chr(34) & " w+]")
            PrintLine(1, "for {set i " & raftElements(0).id & "} {$i < " & raftElements(raftElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressSlabraft [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressSlabraft")

        End If

        ' This file name does not include foundationID.
        PrintLine(1, "set stressCapsprings  [ open " & Chr(34) & "stressCapsprings.txt" & Chr(34) & " w+]")
        For ii = 0 To Springs.Count - 1
            PrintLine(1, "puts $stressCapsprings [eleResponse " & Springs(ii).ELid & "  localForces]")

        Next
        PrintLine(1, "close $stressCapsprings")

    End Sub
    ''' <summary>
    ''' The file names contain $tid, which Tcl substitutes when the script runs, so each dynamic
    ''' step writes its own files.
    ''' </summary>
    Sub RecordTCLdyn(Optional foundationID As String = "")
        PrintLine(1, "set Disp  [ open " & Chr(34) & "dispSlab" & foundationID & "dyn$tid.txt" & Chr(34) & " w+]")
        PrintLine(1, "for {set i " & slabnodes(0).id & "} {$i < " & slabnodes(slabnodes.Count - 1).id + 1 & "} {incr i} {")
        PrintLine(1, "puts $Disp [nodeDisp $i]")
        PrintLine(1, "}")
        PrintLine(1, "close $Disp")
        PrintLine(1, "set stressSlab  [ open " & Chr(34) & "stressSlab" & foundationID & "dyn$tid.txt" & Chr(34) & " w+]")
        PrintLine(1, "for {set i " & slabElements(0).eletag & "} {$i < " & slabElements(slabElements.Count - 1).eletag + 1 & "} {incr i} {")
        PrintLine(1, "puts $stressSlab [eleResponse $i  stresses]")
        PrintLine(1, "}")
        PrintLine(1, "close $stressSlab")

        If treatasraft And FEMslab = False Then
            PrintLine(1, "set stressSlabraft  [ open " & Chr(34) & "raftstressSlab" & foundationID & "dyn$tid.txt" & Chr(34) & " w+]")
            PrintLine(1, "for {set i " & raftElements(0).id & "} {$i < " & raftElements(raftElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressSlabraft [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressSlabraft")

        End If
    End Sub

    ''' <summary>
    ''' Writes each slab node's eigenvector for the given mode to a file named after the mode and
    ''' foundationID.
    ''' </summary>
    Sub RecordTCLeigenmode(ByRef eigenmode As Integer, Optional foundationID As String = "")
        PrintLine(1, "set eigen" & eigenmode & "Slab  [ open " & Chr(34) & "eigen" & eigenmode & "Slab" & foundationID & ".txt" & Chr(34) & " w+]")
        PrintLine(1, "for {set i " & slabnodes(0).id & "} {$i < " & slabnodes(slabnodes.Count - 1).id + 1 & "} {incr i} {")
        PrintLine(1, "puts $eigen" & eigenmode & "Slab    [ nodeEigenvector  $i " & eigenmode & " ]")
        PrintLine(1, "}")
        PrintLine(1, "close $eigen" & eigenmode & "Slab " & "")

    End Sub
    ''' <summary>
    ''' Ties each slab node to a solid-soil node at the same coordinates (within 1e-6). A new 3-DOF
    ''' node is created, linked by equalDOF to the slab node's translations, and joined to the soil
    ''' node by a zero-length element with a stiff elastic material in all three directions.
    ''' </summary>
    Sub recordConnectionFEMsoil(ByRef soilnodes As List(Of NodeLORNETIA), ByRef nodeid As Integer, ByRef eleid As Integer, ByRef matid As Integer)
        PrintLine(1, "model BasicBuilder -ndm 3 -ndf 3")
        matid = matid + 1
        PrintLine(1, "uniaxialMaterial Elastic " & matid & " " & 100000000)
        PrintLine(1, "#Nodes Connection Slab with soil Medium")

        For ii = 0 To slabnodes.Count - 1
            For jj = 0 To soilnodes.Count - 1
                ' Only the first matching soil node is used for each slab node. Slab nodes with no
                ' match get no connection.
                If Math.Abs(slabnodes(ii).x - soilnodes(jj).x) < 0.000001 AndAlso
                 Math.Abs(slabnodes(ii).y - soilnodes(jj).y) < 0.000001 AndAlso
                 Math.Abs(slabnodes(ii).z - soilnodes(jj).z) < 0.000001 Then
                    nodeid += 1
                    'create node
                    PrintLine(1, "node " & nodeid & " " & slabnodes(ii).x & " " & slabnodes(ii).y & " " & slabnodes(ii).z)
                    PrintLine(1, "equalDOF " & slabnodes(ii).id & " " & nodeid & "  1 2 3;")
                    eleid += 1
                    PrintLine(1, "element zeroLength " & eleid & " " & nodeid & " " & soilnodes(jj).id & " -mat " & matid & " " & matid & " " & matid & " -dir 1 2 3")

                    Exit For
                End If
            Next
        Next
        ' Restores the 6-DOF builder for the shell model that follows.
        PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")
    End Sub

    ''' <summary>
    ''' Returns the id of the first node matching x and y to 3 decimals. On a miss it shows a
    ''' message and returns -1.
    ''' </summary>
    Function getNode(ByVal x, ByVal y)
        For ii = 0 To slabnodes.Count - 1
            If Math.Round(slabnodes(ii).x, 3) = Math.Round(x, 3) And
            Math.Round(slabnodes(ii).y, 3) = Math.Round(y, 3) Then
                Return slabnodes(ii).id
            End If
        Next

        MsgBox("node not found (pilgroup slab)!!!")
        Return -1
    End Function

    ''' <summary>
    ''' Same search as getNode, but returns the node object. On a miss it shows a message and
    ''' returns -1.
    ''' </summary>
    Function getNodeActual(ByVal x, ByVal y)
        For ii = 0 To slabnodes.Count - 1
            If Math.Round(slabnodes(ii).x, 3) = Math.Round(x, 3) And
            Math.Round(slabnodes(ii).y, 3) = Math.Round(y, 3) Then
                Return slabnodes(ii)
            End If
        Next

        MsgBox("node not found (pilgroup slab)!!!")
        Return -1
    End Function
End Class
