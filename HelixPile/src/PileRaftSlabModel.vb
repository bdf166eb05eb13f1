Imports System.IO

''' <summary>
''' Holds one slab: its outline, grid lines, material values, loads and springs, plus the mesh of
''' nodes and four-node shell elements built from them. The mesh comes either from createSlab, a
''' centred rectangular grid, or from createSlabArbitraryShape, which runs an external mesher. An
''' optional raft adds one cloned node and one soil element per slab node. ModelTCL, LoadTCL,
''' MassTCL and the Record methods write commands to file number 1, which the caller must already
''' have open. ModelTCL shifts node and element ids in place, so the other writers print the shifted
''' ids once it has run.
''' </summary>
Friend Class PileRaftSlabModel 'PHASE-like model (quadrilateral shell elements)
    Public SpanX, SpanY, Offset As Double 'dimensions of slab: SpanX, SpanY are the full lengths
    Public BoundaryNodes As New List(Of MeshNode) 'bounding polygon
    ''' <summary>
    ''' SampleCursor is a shared field. Several methods use it as a loop counter, and
    ''' createSlabArbitraryShape reads it as the z value of every node it creates.
    ''' </summary>
    Public PosX, PosY, SampleCursor, SlabThickness, ElasticModulus, PoissonRatio, Gravity, Density As Double 'material properties
    ''' <summary>
    ''' Values are rounded to 3 decimals when added. createSlab treats the two lists as independent
    ''' x and y grid lines. GMSHextractMeshInput reads them index by index as (x, y) point pairs, so
    ''' there it needs GridYs to be at least as long as GridXs.
    ''' </summary>
    Public GridXs, GridYs As New List(Of Double) 'geometrical discontinuities
    ''' <summary>
    ''' Read only when RigidPerimeterConnection is set. Entry z is drawn around the point
    ''' (GridXs(z), GridYs(z)).
    ''' </summary>
    Public PerimeterElements As New List(Of PileAnalysisModule2.PileModel)
    ''' <summary>
    ''' calculateAreas and calculateAreasInRegion find a node's list index as its id minus
    ''' Nodes(0).id. Ids must therefore be consecutive and in list order, and shell element corners
    ''' must use the same numbering.
    ''' </summary>
    Public Nodes As New List(Of meshNodePY)
    Public ShellElements As New List(Of ShellMit)
    ''' <summary>
    ''' When True, the edges of line loads and area loads are not forced into the mesh, and LoadTCL
    ''' writes static line loads through recordLoadMeshless.
    ''' </summary>
    Public MeshlessLoads As Boolean = False
    Public LineLoads As New List(Of SlabLineLoad)
    Public slabpointloadS As New List(Of SlabPointLoad)
    Public AreaLoads As New List(Of PolygonArea)
    ''' <summary>
    ''' Self-weight loads are written by LoadTCL only when this is False.
    ''' </summary>
    Public IgnorePileCapWeight As Boolean = True
    Public RigidPerimeterConnection As Boolean
    Public PYResponseTemplate As MOD_HelicalPileResults.PYresponse
    Public RaftEnabled, RaftLateralResponse As Boolean
    ''' <summary>
    ''' Raft nodes and raft elements are written only when RaftEnabled is True and this flag is
    ''' False.
    ''' </summary>
    Public RaftAnalysisEnabled As Boolean = False
    ''' <summary>
    ''' There is one clone per slab node, at the same list index. Before ModelTCL runs, clone x has
    ''' id x + Nodes.Count + 1.
    ''' </summary>
    Public RaftNodes As New List(Of meshNodePY)
    ''' <summary>
    ''' RaftElements(x) joins slab node x to raft node x. ModelTCL indexes this list up to
    ''' Nodes.Count, so it must be rebuilt whenever the mesh changes.
    ''' </summary>
    Public RaftElements As New List(Of ElementRecord)
    Public Springs As New List(Of slabSpring)
    Public SpringAnchorNode As meshNodePY
    ''' <summary>
    ''' When set, LoadTCL adds one force line per node: tributary area × SlabThickness × Gravity,
    ''' times each of the three acceleration factors.
    ''' </summary>
    Public includeEarthquakeExcitation As Boolean = False
    Public EarthquakeAccelX, EarthquakeAccelY, EarthquakeAccelZ As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The arguments are late bound. gridX and gridY only need Count and default indexing. Gravity
    ''' and Density keep their default value of 0 until modify sets them.
    ''' </summary>
    Public Sub New(ByVal thickness As Object, ByVal elasticity As Object, ByVal poisson As Object, ByVal lengthX As Object, ByVal lengthY As Object, ByVal gridX As Object, ByVal gridY As Object)
        SpanX = lengthX
        SpanY = lengthY
        SlabThickness = thickness
        ElasticModulus = elasticity
        PoissonRatio = poisson
        ' Each value is added and then rounded in place. For example, 1.23456 is stored as 1.235.
        For x = 0 To gridX.Count - 1
            GridXs.Add(gridX(x))
            GridXs(GridXs.Count - 1) = Math.Round(GridXs(GridXs.Count - 1), 3)
        Next
        For y = 0 To gridY.Count - 1
            GridYs.Add(gridY(y))
            GridYs(GridYs.Count - 1) = Math.Round(GridYs(GridYs.Count - 1), 3)
        Next
    End Sub

    ''' <summary>
    ''' Grid values are appended to the existing lists, not replacing them. Duplicates left over
    ''' from the constructor are later dropped by addInList in createSlab.
    ''' </summary>
    Public Sub modify(ByVal thickness As Object, ByVal elasticity As Object, ByVal poisson As Object, ByVal gravityValue As Object, ByVal densityValue As Object, ByVal boundary As Object, ByVal gridX As Object, ByVal gridY As Object, ByVal perimeter As Object, ByVal ignoreWeight As Object, ByVal rigidPerimeter As Object)
        SpanX = SpanX
        SpanY = SpanY
        SlabThickness = thickness
        ElasticModulus = elasticity
        PoissonRatio = poisson
        Gravity = gravityValue
        Density = densityValue
        BoundaryNodes = boundary
        For z = 0 To gridX.Count - 1
            GridXs.Add(gridX(z))
            GridXs(GridXs.Count - 1) = Math.Round(GridXs(GridXs.Count - 1), 3)
        Next
        For a1 = 0 To gridY.Count - 1
            GridYs.Add(gridY(a1))
            GridYs(GridYs.Count - 1) = Math.Round(GridYs(GridYs.Count - 1), 3)
        Next
        PerimeterElements = perimeter
        IgnorePileCapWeight = ignoreWeight
        RigidPerimeterConnection = rigidPerimeter
    End Sub

    ''' <summary>
    ''' Stores one line load. LoadTCL writes it when it is static, and LoadTCLdyn writes it when
    ''' isdyn is set, using excid to choose the time series file. Its end points become mesh points
    ''' unless MeshlessLoads is set.
    ''' </summary>
    Public Sub addSlabLoad(ByVal forcetype, ByVal q1, ByVal q2, ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal isdyn, ByVal excid)
        LineLoads.Add(New SlabLineLoad(forcetype, q1, q2, x1, y1, x2, y2, isdyn, excid))
    End Sub

    ''' <summary>
    ''' arg9 and arg10 default to False and 0. The stored load's xc and yc become a mesh point in
    ''' GMSHextractMeshInput, and its isdynamic flag decides whether LoadTCL or LoadTCLdyn writes
    ''' it.
    ''' </summary>
    Public Sub addSlabPointLoad(ByVal arg1, ByVal arg2, ByVal arg3, ByVal arg4, ByVal arg5, ByVal arg6, ByVal arg7, ByVal arg8, Optional ByVal arg9 = False, Optional ByVal arg10 = 0)
        slabpointloadS.Add(New SlabPointLoad(arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10))
    End Sub

    ''' <summary>
    ''' The spring's xc and yc are forced into the mesh. ModelTCL records the spring between the
    ''' slab and a fixed anchor node.
    ''' </summary>
    Public Sub addSlabSpring(ByVal arg1 As Double, ByVal arg2 As Double, ByVal arg3 As Double, ByVal arg4 As Double, ByVal arg5 As Double)
        Springs.Add(New slabSpring(arg1, arg2, arg3, arg4, arg5))
    End Sub

    ''' <summary>
    ''' Two overloads feed the matching PolygonArea constructors. LoadTCL reads Thickness as the
    ''' intensity and WriteAllNodes to decide which nodes are loaded.
    ''' </summary>
    Public Sub addSAreaLoad(ByVal loadValue, ByVal areaData)
        AreaLoads.Add(New PolygonArea(loadValue, areaData))
    End Sub

    Public Sub addSAreaLoad(ByVal thickness, ByVal writeAllNodes, ByVal points)
        AreaLoads.Add(New PolygonArea(thickness, writeAllNodes, points))
    End Sub

    ''' <summary>
    ''' Builds one raft node and one raft element per slab node from a single shared response curve.
    ''' Each element's Profile is the curve with P scaled by the node's tributary area. Its
    ''' Counterpart uses 0.7 times both P and y. For example, a node with area 0.5 and a point at P
    ''' = 100 gives 50 in Profile and 35 at 0.7 y in Counterpart. Method 1 also sets a Weight and
    ''' reserves three material ids per node.
    ''' </summary>
    Public Sub addraftproperties(ByVal response As MOD_HelicalPileResults.PYresponse, ByVal footing As FootingModule.Footing, ByRef stiffness As Double)
        RaftEnabled = True
        ' Any nonzero method counts as True. ModelTCL then writes lateral records and advances the
        ' material counter by three per node.
        RaftLateralResponse = CBool(footing.PileRaftLateralResMethod)
        RaftNodes.Clear()
        For x = 0 To Nodes.Count - 1
            RaftNodes.Add(Nodes(x).Clone)
            ' For example, with 100 slab nodes, clone 0 gets id 101. ModelTCL later shifts these
            ' ids together with the slab node ids.
            RaftNodes(x).id = x + Nodes.Count + 1
        Next
        ' The list has one entry per node, indexed like Nodes.
        Dim areas As List(Of Double) = calculateAreas()
        Dim totalArea As Double = 0
        ' The areas sum to the total plan area of the shell elements. Only method 1 uses this
        ' total.
        For x = 0 To areas.Count - 1
            totalArea += areas(x)
        Next

        RaftElements.Clear()
        If footing.PileRaftLateralResMethod = 0 Then
            For x = 0 To Nodes.Count - 1
                RaftElements.Add(New ElementRecord)
                ' Element ids continue after the shell element numbering. LocalY is the slab node
                ' id and LocalZ is the raft node id, both before ModelTCL adds its offsets.
                RaftElements(x).id = ShellElements.Count + 1 + x
                RaftElements(x).LocalY = x + 1
                RaftElements(x).LocalZ = x + Nodes.Count + 1
                RaftElements(x).matId = x + 1
                Dim c1, c2 As New MOD_HelicalPileResults.PYresponse
                c1.P = New Double(response.P.GetUpperBound(0)) {}
                c1.y = New Double(response.y.GetUpperBound(0)) {}
                c2.P = New Double(response.P.GetUpperBound(0)) {}
                c2.y = New Double(response.y.GetUpperBound(0)) {}

                ' SampleCursor, the class field, serves as the counter here. y is copied
                ' unchanged.
                For SampleCursor = 0 To response.P.GetUpperBound(0)
                    c1.P(SampleCursor) = response.P(SampleCursor) * areas(x)
                    c1.y(SampleCursor) = response.y(SampleCursor)
                Next
                For SampleCursor = 0 To response.P.GetUpperBound(0)
                    c2.P(SampleCursor) = 0.7 * response.P(SampleCursor) * areas(x)
                    c2.y(SampleCursor) = 0.7 * response.y(SampleCursor)
                Next
                ' Both curves are copied through the shared helper, which takes the project-wide
                ' factor as its last argument.
                PileResultCopier.CopyPYresponseAndMultY(c1, RaftElements(x).Profile, CountryLookup.Project3D.GeneralInfo.x)
                PileResultCopier.CopyPYresponseAndMultY(c2, RaftElements(x).Counterpart, CountryLookup.Project3D.GeneralInfo.x)
            Next
        ElseIf footing.PileRaftLateralResMethod = 1 Then
            For x = 0 To Nodes.Count - 1
                RaftElements.Add(New ElementRecord)
                RaftElements(x).id = ShellElements.Count + 1 + x
                RaftElements(x).LocalY = x + 1
                RaftElements(x).LocalZ = x + Nodes.Count + 1
                ' The areas share of stiffness times sqrt(4 × totalArea / 305). For example,
                ' stiffness 1000, totalArea 10 and area 1 give 1000 × 0.1 × sqrt(40/305) ≈ 36.2.
                ' Summed over all nodes, the weights equal stiffness × sqrt(4 × totalArea / 305).
                RaftElements(x).Weight = stiffness * areas(x) / totalArea * Math.Sqrt(4.0# * totalArea / 305.0#)
                ' Three consecutive ids are reserved per node: 1, 2, 3 for node 0, then 4, 5, 6
                ' for node 1. ModelTCL passes LeftNode and RightNode with matId to
                ' recordZeroElement123.
                RaftElements(x).matId = 3 * x + 1
                RaftElements(x).LeftNode = 3 * x + 2
                RaftElements(x).RightNode = 3 * x + 3
                Dim c1 As New MOD_HelicalPileResults.PYresponse
                Dim c2 As New MOD_HelicalPileResults.PYresponse
                c1.P = New Double(response.P.GetUpperBound(0)) {}
                c1.y = New Double(response.y.GetUpperBound(0)) {}
                c2.P = New Double(response.P.GetUpperBound(0)) {}
                c2.y = New Double(response.y.GetUpperBound(0)) {}

                For SampleCursor = 0 To response.P.GetUpperBound(0)
                    c1.P(SampleCursor) = response.P(SampleCursor) * areas(x)
                    c1.y(SampleCursor) = response.y(SampleCursor)
                Next
                For SampleCursor = 0 To response.P.GetUpperBound(0)
                    c2.P(SampleCursor) = 0.7 * response.P(SampleCursor) * areas(x)
                    c2.y(SampleCursor) = 0.7 * response.y(SampleCursor)
                Next
                PileResultCopier.CopyPYresponseAndMultY(c1, RaftElements(x).Profile, CountryLookup.Project3D.GeneralInfo.x)
                PileResultCopier.CopyPYresponseAndMultY(c2, RaftElements(x).Counterpart, CountryLookup.Project3D.GeneralInfo.x)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same layout as addraftproperties, but each node gets its own curve from the calculator at
    ''' that node's x and y. settlement starts at 0 and goes to the calculator in every call.
    ''' RaftLateralResponse is not set here, so it keeps its earlier value.
    ''' </summary>
    Public Sub addraftpropertiesFullPYanalysis(ByRef calculator As SoilStressUpdater.SettlementCalculator, ByRef footing As FootingModule.Footing, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef loadValue As Double, ByRef stiffnessValue As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef useFlag As Boolean, ByRef stepIndex As Integer, ByVal caseIndex As Integer, ByRef pileIndex As Integer)
        RaftEnabled = True
        RaftNodes.Clear()
        For x = 0 To Nodes.Count - 1
            RaftNodes.Add(Nodes(x).Clone)
            RaftNodes(x).id = x + Nodes.Count + 1
        Next

        'assign areas of mesh (area of phatnoms)
        Dim areas As List(Of Double) = calculateAreas()
        RaftElements.Clear()
        Dim labelingMode As Integer = 5
        Dim settlement As Double
        For x = 0 To Nodes.Count - 1
            Dim ee As New MOD_HelicalPileResults.PYresponse
            ' The fresh instance created on the line above is replaced by the calculator's result.
            ee = calculator.SetPQresponse(footing, pileIndex, Nodes(x).x, Nodes(x).y, soils, settlement, 12.1, section, False, stepIndex, caseIndex, labelingMode)
            RaftElements.Add(New ElementRecord)
            RaftElements(x).id = ShellElements.Count + 1 + x
            RaftElements(x).LocalY = x + 1
            RaftElements(x).LocalZ = x + Nodes.Count + 1
            RaftElements(x).matId = x + 1
            Dim c1, c2 As New MOD_HelicalPileResults.PYresponse
            c1.P = New Double(ee.P.GetUpperBound(0)) {}
            c1.y = New Double(ee.y.GetUpperBound(0)) {}
            c2.P = New Double(ee.P.GetUpperBound(0)) {}
            c2.y = New Double(ee.y.GetUpperBound(0)) {}

            For SampleCursor = 0 To ee.P.GetUpperBound(0)
                c1.P(SampleCursor) = ee.P(SampleCursor) * areas(x)
                c1.y(SampleCursor) = ee.y(SampleCursor)
            Next
            For SampleCursor = 0 To ee.P.GetUpperBound(0)
                c2.P(SampleCursor) = 0.7 * ee.P(SampleCursor) * areas(x)
                c2.y(SampleCursor) = 0.7 * ee.y(SampleCursor)
            Next
            PileResultCopier.CopyPYresponseAndMultY(c1, RaftElements(x).Profile, CountryLookup.Project3D.GeneralInfo.x)
            PileResultCopier.CopyPYresponseAndMultY(c2, RaftElements(x).Counterpart, CountryLookup.Project3D.GeneralInfo.x)
        Next
    End Sub

    ' The raft springs from the older footing settlement calculator, as its callers hand it.
    Public Sub addraftpropertiesFullPYanalysis(ByRef tempFTC As MOD_FootingSettlements.FootingSettlementCalculator, ByRef F As FootingModule.Footing, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef Qfinal As Double, ByRef DQ As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptUseBearingLimit As Boolean, ByRef LoadMethod As Integer, ByVal qExpCorrectionMethod As Integer, ByRef MyN As Integer)
        ' As in the other overload, the Profile curve is the node's curve with P scaled by area.
        ' Here Counterpart is a small mirrored copy: -0.0001 times P and y. For example, P = 200
        ' at area 0.5 gives Profile 100 and Counterpart -0.01 at -0.0001 y.
        RaftEnabled = True
        ''correct slab if to form raft properties
        RaftNodes.Clear()
        For ii = 0 To Nodes.Count - 1
            RaftNodes.Add(Nodes(ii).Clone())
            RaftNodes(ii).id = ii + Nodes.Count + 1
        Next

        Dim Area As List(Of Double) = calculateAreas()

        RaftElements.Clear()

        ' Passed to SetPQresponse as its last argument for every node.
        Dim Algorithm As Integer = 5

        For ii = 0 To Nodes.Count - 1

            ' Each node gets its own curve from the soil at its own x and y, not one shared curve.
            Dim newPY As MOD_HelicalPileResults.PYresponse = tempFTC.SetPQresponse(F, MyN, Nodes(ii).x, Nodes(ii).y, MySoils, Qfinal, 0.2, DS, True, LoadMethod, qExpCorrectionMethod, Algorithm)

            RaftElements.Add(New ElementRecord)
            RaftElements(ii).id = ShellElements.Count + 1 + ii
            RaftElements(ii).LocalY = ii + 1
            RaftElements(ii).LocalZ = ii + Nodes.Count + 1
            RaftElements(ii).matId = ii + 1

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

            MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnew, RaftElements(ii).Profile, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
            MOD_HelicalPileResults.CopyPYresponseAndMultY(PYnewnegative, RaftElements(ii).Counterpart, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
        Next


    End Sub

    ''' <summary>
    ''' Finds each node's tributary area. Each quad's area comes from the trapezoid sum over its
    ''' four edges, Σ(xi − xi+1)(yi + yi+1)/2, and a quarter of it goes to each corner. The sum is
    ''' positive for counter-clockwise corners. For example, the square (0,0), (1,0), (1,1), (0,1)
    ''' gives 1. A 2×2 square gives 4, or 1 per corner, and an interior node of four such squares
    ''' collects 4. At least one node is needed, because Nodes(0) is read first.
    ''' </summary>
    Public Function calculateAreas()
        Dim ni As Integer = Nodes(0).id - 1
        Dim a1, b1, c1, d1, a2, b2, c2, d2, my_Area As Double
        Dim areas As New List(Of Double)
        For x = 0 To Nodes.Count - 1
            areas.Add(0.0#)
        Next
        For x = 0 To ShellElements.Count - 1
            a1 = Nodes(ShellElements(x).Node1 - 1 - ni).x
            b1 = Nodes(ShellElements(x).node2 - 1 - ni).x
            c1 = Nodes(ShellElements(x).node3 - 1 - ni).x
            d1 = Nodes(ShellElements(x).node4 - 1 - ni).x
            a2 = Nodes(ShellElements(x).Node1 - 1 - ni).y
            b2 = Nodes(ShellElements(x).node2 - 1 - ni).y
            c2 = Nodes(ShellElements(x).node3 - 1 - ni).y
            d2 = Nodes(ShellElements(x).node4 - 1 - ni).y
            my_Area = (a1 - b1) * (a2 + b2) / 2 + (b1 - c1) * (b2 + c2) / 2 + (c1 - d1) * (c2 + d2) / 2 + (d1 - a1) * (d2 + a2) / 2
            areas(ShellElements(x).Node1 - 1 - ni) += my_Area / 4
            areas(ShellElements(x).node2 - 1 - ni) += my_Area / 4
            areas(ShellElements(x).node3 - 1 - ni) += my_Area / 4
            areas(ShellElements(x).node4 - 1 - ni) += my_Area / 4
        Next
        Return areas
    End Function

    ''' <summary>
    ''' Same as calculateAreas, except an element counts only if the average of its four corners
    ''' lies inside AreaLoads(PhatnomRegion). A node on the region's edge therefore collects only
    ''' the quarters of the elements whose centres are inside.
    ''' </summary>
    Public Function calculateAreasInRegion(ByRef PhatnomRegion As Integer)
        Dim ni As Integer = Nodes(0).id - 1
        Dim a1, b1, c1, d1, a2, b2, c2, d2, mxm, mxy, my_Area As Double
        Dim areas As New List(Of Double)
        For x = 0 To Nodes.Count - 1
            areas.Add(0.0#)
        Next
        For x = 0 To ShellElements.Count - 1
            a1 = Nodes(ShellElements(x).Node1 - 1 - ni).x
            b1 = Nodes(ShellElements(x).node2 - 1 - ni).x
            c1 = Nodes(ShellElements(x).node3 - 1 - ni).x
            d1 = Nodes(ShellElements(x).node4 - 1 - ni).x
            a2 = Nodes(ShellElements(x).Node1 - 1 - ni).y
            b2 = Nodes(ShellElements(x).node2 - 1 - ni).y
            c2 = Nodes(ShellElements(x).node3 - 1 - ni).y
            d2 = Nodes(ShellElements(x).node4 - 1 - ni).y
            mxm = (a1 + b1 + c1 + d1) / 4.0#
            mxy = (a2 + b2 + c2 + d2) / 4.0#
            If AreaLoads(PhatnomRegion).isInArea(mxm, mxy) = True Then
                my_Area = (a1 - b1) * (a2 + b2) / 2 + (b1 - c1) * (b2 + c2) / 2 + (c1 - d1) * (c2 + d2) / 2 + (d1 - a1) * (d2 + a2) / 2
                areas(ShellElements(x).Node1 - 1 - ni) += my_Area / 4
                areas(ShellElements(x).node2 - 1 - ni) += my_Area / 4
                areas(ShellElements(x).node3 - 1 - ni) += my_Area / 4
                areas(ShellElements(x).node4 - 1 - ni) += my_Area / 4
            End If
        Next
        Return areas
    End Function

    Public Sub createSlab()
        'Δημιουργία slab και nodes
        Dim i0 As Integer = 1
        Dim j As Integer = 1
        Dim pointsx, pointsy As New List(Of Double)
        pointsx.Add(-SpanX / 2.0#)
        pointsy.Add(-SpanY / 2.0#)
        For z = 0 To GridXs.Count - 1
            addInList(GridXs(z), pointsx)
        Next
        For z = 0 To GridYs.Count - 1
            addInList(GridYs(z), pointsy)
        Next
        pointsx.Add(SpanX / 2.0#)
        pointsy.Add(SpanY / 2.0#)

        ' Sorting is needed because the grid values arrive in any order and the end values were
        ' appended last.
        SortDimension(pointsx)
        SortDimension(pointsy)

        Dim realPointsX, realPointsY As New List(Of Double)
        For z = 0 To pointsx.Count - 2
            realPointsX.Add(pointsx(z))
            realPointsX.Add((pointsx(z) + pointsx(z + 1)) / 2.0#)
        Next
        ' The last break line has no interval after it, so it is added on its own.
        realPointsX.Add(pointsx(pointsx.Count - 1))

        For z = 0 To pointsy.Count - 2
            realPointsY.Add(pointsy(z))
            realPointsY.Add((pointsy(z) + pointsy(z + 1)) / 2.0#)
        Next
        realPointsY.Add(pointsy(pointsy.Count - 1))

        For y = 0 To realPointsY.Count - 1
            For x = 0 To realPointsX.Count - 1
                Dim node As New meshNodePY
                node.id = j
                node.x = realPointsX(x)
                node.y = realPointsY(y)
                node.z = 0.35
                Nodes.Add(node)
                j += 1
            Next
        Next

        ' The four corners go counter-clockwise, so calculateAreas gives positive areas. For
        ' example, with 5 nodes per row, the first element uses nodes 1, 2, 7, 6.
        Dim realpointn As Integer = realPointsX.Count
        For y = 0 To realPointsY.Count - 2
            For x = 0 To realPointsX.Count - 2
                ShellElements.Add(New ShellMit(i0, y * realpointn + x + 1, y * realpointn + x + 2, (y + 1) * realpointn + x + 2, (y + 1) * realpointn + x + 1, 1))
                i0 += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' The steps must run in order: write the mesher input, run the mesher, then read its output.
    ''' Node ids are 1-based in the mesher's point order, and the quads' corner numbers are used as
    ''' those ids directly. Each element gets its shape functions right after it is added, from the
    ''' full node list.
    ''' </summary>
    Public Sub createSlabArbitraryShape(ByVal directory, ByVal isArbitrary)
        Dim mesh As meshGMSH
        mesh = GMSHextractMeshInput(directory, isArbitrary)
        GMSHgenerateMesh(mesh, directory)
        mesh.readAndAdjustOutput(directory)
        Dim j As Integer = 1
        Dim n As Integer = 1
        For x = 0 To mesh.meshpoints.Count - 1
            Dim g As New meshNodePY
            g.id = n
            g.x = mesh.meshpoints(x).x
            g.y = mesh.meshpoints(x).y
            g.z = SampleCursor
            Nodes.Add(g)
            n += 1
        Next
        For x = 0 To mesh.meshQuads.Count - 1
            ShellElements.Add(New ShellMit(j, mesh.meshQuads(x).node1, mesh.meshQuads(x).node2, mesh.meshQuads(x).node3, mesh.meshQuads(x).node4, 1))
            ShellElements.Last.getShapefunctions(Nodes)
            j += 1
        Next
    End Sub

    ''' <summary>
    ''' Builds the mesher input and writes it to InputMesh.msh in the given directory. minx, miny,
    ''' maxx and maxy start at 0, so the bounding box always contains the origin. The element size
    ''' is the shorter box side over 6. When the longer side is more than four times the shorter, it
    ''' becomes shorter side over 4: a 10 × 50 box gives 2.5 instead of about 1.67. The outer mesh
    ''' region reaches four box widths beyond each side.
    ''' </summary>
    Public Function GMSHextractMeshInput(ByRef DirectoryName As String, ByRef isSlabArbitrary As Boolean)
        Dim DoubleCheck = DirectoryName & "\InputMesh.msh"
        Dim minx As Double
        Dim miny As Double
        Dim maxx As Double
        Dim maxy As Double

        For x = 0 To BoundaryNodes.Count - 1
            minx = Math.Min(minx, BoundaryNodes(x).x)
            maxx = Math.Max(maxx, BoundaryNodes(x).x)
            miny = Math.Min(miny, BoundaryNodes(x).y)
            maxy = Math.Max(maxy, BoundaryNodes(x).y)
        Next
        Dim maxD = (Math.Max(maxx - minx, maxy - miny))
        Dim minD = (Math.Min(maxx - minx, maxy - miny))
        Dim finerDisc = (Math.Min(maxx - minx, maxy - miny)) / 6.0#
        If minD * 4 < maxD Then
            finerDisc = Math.Max(finerDisc, minD / 4.0#)
        End If
        Dim a1 As New meshGMSH(minx - 4 * (maxx - minx), miny - 4 * (maxy - miny), maxx + 4 * (maxx - minx), maxy + 4 * (maxy - miny), finerDisc, finerDisc, BoundaryNodes)
        Using writer = New StreamWriter(DoubleCheck)
            For x = 0 To GridXs.Count - 1
                Dim cind = a1.points.Count
                ' CheckIfExistingElseNewPoint returns a point index. Only when the point count
                ' grew was a new point made, and only then is it registered as a lone node.
                Dim ind As Integer = a1.CheckIfExistingElseNewPoint(GridXs(x), GridYs(x), finerDisc, True)
                If cind < a1.points.Count Then
                    a1.addSoleNode(ind)
                End If
            Next
            If RigidPerimeterConnection Then
                For z = 0 To PerimeterElements.Count - 1
                    ' Consecutive outline points are joined as forced segments, offset by the grid
                    ' point with the same index. The last point is not joined back to the first
                    ' here.
                    Dim pt = PerimeterElements(z).getPerimeterSegments

                    For SampleCursor = 0 To pt.Count - 2
                        Dim i1 As Integer = a1.CheckIfExistingElseNewPoint(GridXs(z) + pt(SampleCursor).x, GridYs(z) + pt(SampleCursor).y, finerDisc, True)
                        Dim i2 As Integer = a1.CheckIfExistingElseNewPoint(GridXs(z) + pt(SampleCursor + 1).x, GridYs(z) + pt(SampleCursor + 1).y, finerDisc, True)
                        a1.addsegment(New MeshSegment(a1.points(i1), a1.points(i2)))
                    Next
                Next
            End If
            For x = 0 To Springs.Count - 1
                Dim cind = a1.points.Count
                Dim ind As Integer = a1.CheckIfExistingElseNewPoint(Springs(x).xc, Springs(x).yc, finerDisc, True)
                If cind < a1.points.Count Then
                    a1.addSoleNode(ind)
                End If
            Next
            For x = 0 To slabpointloadS.Count - 1
                Dim cind = a1.points.Count
                Dim ind As Integer = a1.CheckIfExistingElseNewPoint(slabpointloadS(x).xc, slabpointloadS(x).yc, finerDisc, True)
                If cind < a1.points.Count Then
                    a1.addSoleNode(ind)
                End If
            Next

            ' Line load ends and area edges become forced segments, so the mesh follows them. The
            ' closing edge of each area polygon is added after the loop.
            If Not MeshlessLoads Then
                For x = 0 To LineLoads.Count - 1
                    Dim ee As Integer = a1.CheckIfExistingElseNewPoint(LineLoads(x).x1, LineLoads(x).y1, finerDisc, True)
                    Dim ei As Integer = a1.CheckIfExistingElseNewPoint(LineLoads(x).x2, LineLoads(x).y2, finerDisc, True)
                    a1.addsegment(New MeshSegment(a1.points(ee), a1.points(ei)))
                Next
                For x = 0 To AreaLoads.Count - 1 'make segments if area
                    ' Areas marked WriteAllNodes load every node in LoadTCL, so their edges need
                    ' no segments.
                    If Not AreaLoads(x).WriteAllNodes Then
                        Dim ee, ei As Integer
                        Dim lastPoint As Integer = AreaLoads(x).Points.GetUpperBound(0)
                        For SampleCursor = 0 To AreaLoads(x).Points.GetUpperBound(0) - 1
                            ee = a1.CheckIfExistingElseNewPoint(AreaLoads(x).Points(SampleCursor).X, AreaLoads(x).Points(SampleCursor).Y, finerDisc, True)
                            ei = a1.CheckIfExistingElseNewPoint(AreaLoads(x).Points(SampleCursor + 1).X, AreaLoads(x).Points(SampleCursor + 1).Y, finerDisc, True)
                            a1.addsegment(New MeshSegment(a1.points(ee), a1.points(ei)))
                        Next
                        ee = a1.CheckIfExistingElseNewPoint(AreaLoads(x).Points(lastPoint).X, AreaLoads(x).Points(lastPoint).Y, finerDisc, True)
                        ei = a1.CheckIfExistingElseNewPoint(AreaLoads(x).Points(0).X, AreaLoads(x).Points(0).Y, finerDisc, True)
                        a1.addsegment(New MeshSegment(a1.points(ee), a1.points(ei)))
                    End If
                Next
                ' For an arbitrary outline, the origin is forced in as a mesh point.
                If isSlabArbitrary Then
                    Dim ci = a1.points.Count
                    Dim ind As Integer = a1.CheckIfExistingElseNewPoint(0, 0, finerDisc, True)
                    If ci < a1.points.Count Then
                        a1.addSoleNode(ind)
                    End If
                End If
            End If
            ' Cleanup and lone-node adjustment run after all points and segments exist, just
            ' before the file is written.
            a1.EliminateDegenerates()
            a1.adjustSoleNodes()
            a1.outMesh(writer)
        End Using
        Return a1
    End Function

    ''' <summary>
    ''' Runs runMESH.bat in the directory for up to 42 attempts. An attempt succeeds when the exit
    ''' code is 0 and CheckIfTriangle finds no triangles. A nonzero exit code rewrites the input
    ''' through outMeshFinerMesh with factor 0.5, and the method gives up with a message on attempt
    ''' 10. If triangles are found, the input is rewritten with factor 1.2, and a message is shown
    ''' at attempt 42.
    ''' </summary>
    Public Sub GMSHgenerateMesh(ByRef a1 As meshGMSH, ByRef DirectoryName As String)
        Dim cnt As Integer = 1
        Do
            Dim a21 = Process.Start(New ProcessStartInfo With {.FileName = DirectoryName & "\runMESH.bat", .Arguments = "", .WorkingDirectory = DirectoryName, .WindowStyle = ProcessWindowStyle.Normal})
            a21.WaitForExit()
            Dim a22 As Integer = a21.ExitCode
            ' And does not short-circuit, so the .geo file is read even after a failed run.
            If a22 = 0 And CheckIfTriangle(DirectoryName) = False Then
                Exit Do
            End If
            ' The integer exit code converts to Boolean: any nonzero code counts as True.
            If a22 Then
                Dim newDubCheck = DirectoryName & "\InputMesh.msh"
                If cnt = 10 Then
                    MsgBox("Error5True")
                    Exit Sub
                End If
                Using writer = New StreamWriter(newDubCheck)
                    a1.outMeshFinerMesh(writer, 0.5)
                End Using
            ElseIf CheckIfTriangle(DirectoryName) Then
                Dim newDubCheck = DirectoryName & "\InputMesh.msh"
                If cnt = 42 Then
                    MsgBox("Error5True")
                Else
                    Using writer = New StreamWriter(newDubCheck)
                        a1.outMeshFinerMesh(writer, 1.2)
                    End Using
                End If
            End If

            cnt += 1
        Loop While cnt <= 42
    End Sub

    ''' <summary>
    ''' Collects the active mesh segments whose two ends both lie on the same boundary edge. The
    ''' closing edge, from the last boundary node back to the first, is checked separately. The
    ''' method then adds a new edge field whose id is the field count plus one, with size1 and size2
    ''' each given twice.
    ''' </summary>
    Public Sub addMeshField(ByVal mesh As meshGMSH, ByVal size1 As Double, ByVal size2 As Double)
        Dim Segms As New List(Of Integer)
        For x = 0 To BoundaryNodes.Count - 2
            For y = 0 To mesh.segments.Count - 1
                If mesh.segments(y).Active Then
                    If mesh.NodeInSegment(mesh.segments(y).StartNode.x, mesh.segments(y).StartNode.y, BoundaryNodes(x).x, BoundaryNodes(x).y, BoundaryNodes(x + 1).x, BoundaryNodes(x + 1).y) Then
                        If mesh.NodeInSegment(mesh.segments(y).EndNode.x, mesh.segments(y).EndNode.y, BoundaryNodes(x).x, BoundaryNodes(x).y, BoundaryNodes(x + 1).x, BoundaryNodes(x + 1).y) Then
                            Segms.Add(mesh.segments(y).id)
                        End If
                    End If
                End If
            Next
        Next
        For y = 0 To mesh.segments.Count - 1
            If mesh.segments(y).Active Then
                If mesh.NodeInSegment(mesh.segments(y).StartNode.x, mesh.segments(y).StartNode.y, BoundaryNodes.Last.x, BoundaryNodes.Last.y, BoundaryNodes(0).x, BoundaryNodes(0).y) Then
                    If mesh.NodeInSegment(mesh.segments(y).EndNode.x, mesh.segments(y).EndNode.y, BoundaryNodes.Last.x, BoundaryNodes.Last.y, BoundaryNodes(0).x, BoundaryNodes(0).y) Then
                        Segms.Add(mesh.segments(y).id)
                    End If
                End If
            End If
        Next

        mesh.meshEdgeFields.Add(New MeshFieldedge(mesh.meshEdgeFields.Count + 1, Segms, size1, size2, size1, size2))
    End Sub

    ''' <summary>
    ''' Runs the batch file once and returns its exit code without checking the output.
    ''' </summary>
    Public Function rungmsh(ByRef directory As String)
        Dim proc = Process.Start(New ProcessStartInfo With {.FileName = directory & "\runMESH.bat", .Arguments = "", .WorkingDirectory = directory, .WindowStyle = ProcessWindowStyle.Normal})
        proc.WaitForExit()
        Return proc.ExitCode
    End Function

    ''' <summary>
    ''' Reads geoMESHinput.geo line by line, splitting on tabs and commas. A line is tested only
    ''' after a line beginning with "Pr" has been seen, and only when it has 8 or 9 fields. The
    ''' first tested line whose second field is 2 returns True, and one whose second field is 43
    ''' returns False. If no tested line matches, the result is False.
    ''' </summary>
    Public Function CheckIfTriangle(ByVal directory)
        Dim n As Boolean = False
        Dim geoFile As String = directory + "\geoMESHinput.geo"
        Dim n1 = New StreamReader(geoFile)
        Dim n7 As Boolean = True
        While Not n1.EndOfStream
            Dim value = n1.ReadLine
            Dim values As String() = value.Split(New String() {vbTab, ","}, StringSplitOptions.RemoveEmptyEntries)
            If Not (n7 And values.GetUpperBound(0) = 3) AndAlso (n7 = False And (values.GetUpperBound(0) = 7 Or values.GetUpperBound(0) = 8)) Then
                If values(1) = 2 Then
                    n = True
                    Exit While
                ElseIf values(1) = 43 Then
                    n = False
                    Exit While
                End If
            End If
            ' The flag changes after the test, so the "Pr" line itself is never tested.
            If values(0) = "Pr" Then
                n7 = False
            End If
        End While
        n1.Close()
        Return n
    End Function

    ''' <summary>
    ''' Sorts the caller's list in place. The values and their original positions are copied to
    ''' arrays and quicksorted together. The list is then rebuilt by reading the copy at the sorted
    ''' positions.
    ''' </summary>
    Public Sub SortDimension(ByVal values)
        Dim num(values.Count - 1) As Double
        Dim ind(values.Count - 1) As Integer
        For x = 0 To values.Count - 1
            num(x) = values(x)
            ind(x) = x
        Next
        qsort(num, ind, 0, values.Count - 1)
        Dim m As New List(Of Double)
        For x = 0 To values.Count - 1
            m.Add(values(x))
        Next
        values.Clear()
        For x = 0 To m.Count - 1
            values.Add(m(ind(x)))
        Next
    End Sub

    ''' <summary>
    ''' Recursive quicksort over low..high inclusive. It keeps indices in step with values so the
    ''' caller can recover the permutation.
    ''' </summary>
    Public Sub qsort(ByRef values() As Double, ByRef indices() As Integer, ByVal low As Integer, ByVal high As Integer)
        If high > low Then
            Dim p As Integer = partition(values, indices, low, high)
            qsort(values, indices, low, p - 1)
            qsort(values, indices, p + 1, high)
        End If
    End Sub

    ''' <summary>
    ''' Uses the last element as the pivot. Every value strictly below it moves to the front, and
    ''' the pivot lands at i, which is returned. For example, {3, 1, 2}: 1 swaps to the front,
    ''' giving {1, 3, 2} with i = 1. The pivot then swaps into place, giving {1, 2, 3}, and the
    ''' method returns 1.
    ''' </summary>
    Public Function partition(ByRef values() As Double, ByRef indices() As Integer, ByVal low As Integer, ByVal high As Integer)
        Dim i As Integer = low
        Dim p As Double = values(high)
        Dim q As Integer = indices(high)
        For z = low To high - 1
            If values(z) < p Then
                Dim t As Double = values(z)
                values(z) = values(i)
                values(i) = t
                Dim t1 As Integer = indices(z)
                indices(z) = indices(i)
                indices(i) = t1
                i += 1
            End If
        Next
        values(high) = values(i)
        values(i) = p
        indices(high) = indices(i)
        indices(i) = q
        Return i
    End Function

    ''' <summary>
    ''' For example, 2.00000001 rounds to the same 7-decimal value as 2, so it is not added again.
    ''' </summary>
    Public Sub addInList(ByVal value, ByVal list) 'add in the list without duplicates (values rounded)
        For z = 0 To list.Count - 1
            If Math.Round(list(z), 7) = Math.Round(value, 7) Then
                Exit Sub
            End If
        Next
        list.Add(value)
    End Sub

    ''' <summary>
    ''' Writes the slab and its attachments, then advances the ByRef counters so the next component
    ''' continues the numbering. Node and element ids are changed in place, so a second call shifts
    ''' them again. The steps run in order: section line, shifted nodes, masses, shifted shell
    ''' elements, then optional raft nodes, materials and elements, then springs.
    ''' </summary>
    Public Sub ModelTCL(ByRef materialOffset, ByRef elementOffset, ByRef nodeOffset, ByRef sectionTag)
        PrintLine(1, "mesh " & sectionTag + 1 & " " & ElasticModulus & " " & PoissonRatio & " " & SlabThickness)
        For x = 0 To Nodes.Count - 1
            Nodes(x).id += nodeOffset
            Nodes(x).recordNode3D()
        Next
        ' Runs after the node ids are shifted, so the mass lines name the final ids.
        MassTCL()
        For x = 0 To ShellElements.Count - 1
            ShellElements(x).eletag += elementOffset
            ShellElements(x).matTag = sectionTag + 1
            ShellElements(x).Node1 += nodeOffset
            ShellElements(x).node2 += nodeOffset
            ShellElements(x).node3 += nodeOffset
            ShellElements(x).node4 += nodeOffset
            ShellElements(x).record()
        Next
        sectionTag += 1
        elementOffset += ShellElements.Count
        nodeOffset += Nodes.Count
        If RaftEnabled And RaftAnalysisEnabled = False Then

            For x = 0 To RaftNodes.Count - 1
                ' nodeOffset has already grown by Nodes.Count, so this adds the offset that was in
                ' force on entry. For example, with offset 50 and 100 nodes, slab node 1 becomes
                ' 51, nodeOffset becomes 150, and raft node id 101 becomes 151.
                RaftNodes(x).id = RaftNodes(x).id + nodeOffset - Nodes.Count
                RaftNodes(x).recordNode3D()
            Next

            For x = 0 To RaftNodes.Count - 1
                ' Every raft node is fixed in all six degrees of freedom, so it acts as the ground
                ' end of its element.
                RaftNodes(x).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next

            ' Materials are written before the elements that name them.
            For x = 0 To Nodes.Count - 1
                RaftElements(x).matId += materialOffset
                RaftElements(x).recordUniaxialMaterials()
                If RaftLateralResponse Then
                    RaftElements(x).recordLateral()
                End If
            Next
            For x = 0 To Nodes.Count - 1
                ' Same idea as for the nodes. elementOffset already includes the shell count, so
                ' subtracting it restores the offset in force on entry.
                RaftElements(x).id = RaftElements(x).id + elementOffset - ShellElements.Count
                RaftElements(x).LocalY = RaftElements(x).LocalY + nodeOffset - Nodes.Count
                RaftElements(x).LocalZ = RaftElements(x).LocalZ + nodeOffset - Nodes.Count
                If RaftLateralResponse Then
                    RaftElements(x).recordZeroElement123(RaftElements(x).LeftNode, RaftElements(x).RightNode, RaftElements(x).matId)
                Else
                    RaftElements(x).recordZeroElement(RaftElements(x).matId, 3, 0, 0)
                End If
            Next

            elementOffset += Nodes.Count
            nodeOffset += Nodes.Count
            If RaftLateralResponse Then
                ' Lateral mode reserved three material ids per node in addraftproperties, so the
                ' counter skips three per node.
                materialOffset += 3 * Nodes.Count
            Else
                materialOffset += Nodes.Count
            End If

        End If

        If Springs.Count > 0 Then
            PrintLine(1, "#springs")
            ' The anchor gets the next free node id, sits at the origin, and is fully fixed. Each
            ' spring is recorded between the slab and this anchor.
            SpringAnchorNode = New meshNodePY(nodeOffset + 1, 0, 0, 0)
            nodeOffset += 1
            SpringAnchorNode.recordNode3D()
            SpringAnchorNode.recordfixity3D(1, 1, 1, 1, 1, 1)
            For x = 0 To Springs.Count - 1
                Springs(x).record(Nodes, elementOffset, materialOffset, SpringAnchorNode.id)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the static loads in order: line loads, point loads, self-weight, area loads, then
    ''' earthquake forces. The node ids printed are whatever ModelTCL last left on the nodes.
    ''' </summary>
    Public Sub LoadTCL()
        For x = 0 To LineLoads.Count - 1
            If Not LineLoads(x).isdynamic Then
                If MeshlessLoads Then
                    LineLoads(x).recordLoadMeshless(Nodes, ShellElements)
                Else
                    LineLoads(x).recordLoad(Nodes)
                End If
            End If
        Next

        For x = 0 To slabpointloadS.Count - 1
            If Not slabpointloadS(x).isdynamic Then
                slabpointloadS(x).recordLoad(Nodes)
            End If
        Next
        Dim areas As List(Of Double) = calculateAreas()
        If Not IgnorePileCapWeight Then
            For x = 0 To Nodes.Count - 1
                ' Self-weight is tributary area × SlabThickness × Gravity, applied downward in z.
                PrintLine(1, "load " & Nodes(x).id & " " & 0 & " " & 0 & " " & -areas(x) * SlabThickness * Gravity & " " & 0 & " " & 0 & " " & 0)
            Next
        End If

        For x = 0 To AreaLoads.Count - 1
            ' Computed for every area, even those marked WriteAllNodes, which never read it.
            Dim areapoints As List(Of Double) = calculateAreasInRegion(x)
            For z = 0 To Nodes.Count - 1
                If AreaLoads(x).WriteAllNodes Then
                    PrintLine(1, "load " & Nodes(z).id & " " & 0 & " " & 0 & " " & -areas(z) * AreaLoads(x).Thickness & " " & 0 & " " & 0 & " " & 0)
                Else
                    ' A node must itself lie inside the region. Its load then uses only the
                    ' quarters of elements whose centres are inside, which can be 0.
                    If AreaLoads(x).isInArea(Nodes(z).x, Nodes(z).y) Then
                        PrintLine(1, "load " & Nodes(z).id & " " & 0 & " " & 0 & " " & -areapoints(z) * AreaLoads(x).Thickness & " " & 0 & " " & 0 & " " & 0)
                    End If
                End If
            Next
        Next
        If includeEarthquakeExcitation Then
            For x = 0 To Nodes.Count - 1
                PrintLine(1, "load " & Nodes(x).id & " " & areas(x) * SlabThickness * Gravity * EarthquakeAccelX & " " & areas(x) * SlabThickness * Gravity * EarthquakeAccelY & " " & areas(x) * SlabThickness * Gravity * EarthquakeAccelZ & " 0 0 0 ;#earthquakeExcited")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lumped translational mass is area × SlabThickness × Density in each direction, with zero
    ''' rotational mass. For example, area 0.25, thickness 0.4 and density 2.4 give 0.24.
    ''' </summary>
    Public Sub MassTCL()
        Dim areas As List(Of Double) = calculateAreas()
        For x = 0 To Nodes.Count - 1
            PrintLine(1, "mass " & Nodes(x).id & " " & areas(x) * SlabThickness * Density & " " & areas(x) * SlabThickness * Density & " " & areas(x) * SlabThickness * Density & " " & 0 & " " & 0 & " " & 0)
        Next
    End Sub

    ''' <summary>
    ''' Each dynamic point load, then each dynamic line load, gets its own Plain pattern reading
    ''' Input/Excitation-(excitationid + 1).dat. patternTag is ByVal, so the caller's counter does
    ''' not advance.
    ''' </summary>
    Public Sub LoadTCLdyn(ByVal patternTag)
        For x = 0 To slabpointloadS.Count - 1
            If slabpointloadS(x).isdynamic Then
                PrintLine(1, "pattern Plain " & patternTag & " Series -time {Input/Excitation-" & slabpointloadS(x).excitationid + 1 & ".dat} -factor 1.000000e+00 {")
                slabpointloadS(x).recordLoad(Nodes)
                PrintLine(1, "}")
                patternTag += 1
            End If
        Next
        For x = 0 To LineLoads.Count - 1
            If LineLoads(x).isdynamic Then
                PrintLine(1, "pattern Plain " & patternTag & " Series -time {Input/Excitation-" & LineLoads(x).excitationid + 1 & ".dat} -factor 1.000000e+00 {")
                LineLoads(x).recordLoad(Nodes)
                PrintLine(1, "}")
                patternTag += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a fixed block of commands. Id ranges run from the first id to the last id plus one.
    ''' Ending is appended to the material names. The raft block follows the same condition as in
    ''' ModelTCL, and each spring gets one comment line.
    ''' </summary>
    Public Sub RecordTCL(Optional ByVal Ending As String = "")
        PrintLine(1, "nDMaterial PlaneStress ToPlace" & Ending & " 25644312822 121")
        PrintLine(1, "nDPlate " & Nodes(0).id & " " & Nodes(Nodes.Count - 1).id + 1 & " -Plane_stress ToPlace")
        PrintLine(1, "# save model")
        PrintLine(1, "save  ToPlace.save")
        PrintLine(1, "nDMaterial ElasticIsotropic ToPlace1")
        PrintLine(1, "nDMaterial ElasticIsotropic ToPlace" & Ending & " 25644312822 121")
        PrintLine(1, "nDPlate " & ShellElements(0).eletag & " " & ShellElements(ShellElements.Count - 1).eletag + 1 & " -Plane_stress ToPlace")
        PrintLine(1, "#create and save gravity load case")
        PrintLine(1, "save  ToPlace.save")
        PrintLine(1, "#now create the tomographic nodes")
        If RaftEnabled And RaftAnalysisEnabled = False Then
            PrintLine(1, "nDMaterial ElasticIsotropic 2 ToPlace" & Ending & " 25644312822 121")
            PrintLine(1, "nDPlate " & RaftElements(0).id & " " & RaftElements(RaftElements.Count - 1).id + 1 & " -Plane_stress ToPlace")
            PrintLine(1, "equalDOF 4 6 1")
            PrintLine(1, "save  ToPlace.save")
            PrintLine(1, "}")
        End If
        PrintLine(1, "# spring elements")
        For x = 0 To Springs.Count - 1
            PrintLine(1, "# spring " & Springs(x).ELid & " included")
        Next
        PrintLine(1, "# end of slab model")
    End Sub

    ''' <summary>
    ''' The dynamic counterpart of RecordTCL, with DYN-prefixed names and no spring section.
    ''' </summary>
    Public Sub RecordTCLdyn(Optional ByVal Ending As String = "")
        PrintLine(1, "nDMaterial PlaneStress DYNToPlace" & Ending & " 25644312822 121")
        PrintLine(1, "nDPlate " & Nodes(0).id & " " & Nodes(Nodes.Count - 1).id + 1 & " -Plane_stress DYNToPlace")
        PrintLine(1, "# save model")
        PrintLine(1, "save  DYNToPlace.save")
        PrintLine(1, "nDMaterial ElasticIsotropicBeamColumn DYNToPlace1")
        PrintLine(1, "nDMaterial ElasticIsotropic DYNToPlace" & Ending & " 25644312822 121")
        PrintLine(1, "nDPlate " & ShellElements(0).eletag & " " & ShellElements(ShellElements.Count - 1).eletag + 1 & " -Plane_stress DYNToPlace")
        PrintLine(1, "#create and save gravity load case")
        PrintLine(1, "save  DYNToPlace.save")
        PrintLine(1, "#now create the tomographic nodes")
        If RaftEnabled And RaftAnalysisEnabled = False Then
            PrintLine(1, "nDMaterial ElasticIsotropic 2 DYNToPlace" & Ending & " 25644312822 121")
            PrintLine(1, "nDPlate " & RaftElements(0).id & " " & RaftElements(RaftElements.Count - 1).id + 1 & " -Plane_stress DYNToPlace")
            PrintLine(1, "equalDOF 4 6 1")
            PrintLine(1, "save  DYNToPlace.save")
            PrintLine(1, "}")
        End If
    End Sub

    ''' <summary>
    ''' Writes the eigen block, using materialTag both as the material tag and as the eigen
    ''' argument.
    ''' </summary>
    Public Sub RecordTCLeigenmode(ByRef materialTag As Integer, Optional ByVal Ending As String = "")
        PrintLine(1, "nDMaterial Elastic1D " & materialTag & " " & materialTag & " 1.0e2 -IniStrain 0e5DYNToPlace" & Ending & " 121")
        PrintLine(1, "nDPlate " & Nodes(0).id & " " & Nodes(Nodes.Count - 1).id + 1 & " -Plane_stress")
        PrintLine(1, "nDMaterial PlaneStress " & materialTag & " " & materialTag & " 25644312822 121")
        PrintLine(1, "#Set up an eigensolver")
        PrintLine(1, "set lambda   [eigen  " & materialTag & "]")
    End Sub

    ''' <summary>
    ''' Adds a fixed anchor node at the origin, taking the next id. For each slab node, the first
    ''' soil node within 1e-5 in x, y and z gets a new node at the slab node's position. That new
    ''' node is tied to the slab node by equalDOF on DOF 1–3 and linked to the soil node by a
    ''' twoNodeLink in direction 3. All three ByRef counters advance so the caller can continue
    ''' numbering.
    ''' </summary>
    Public Sub recordConnectionFEMsoil(ByRef soilNodes As List(Of NodeLORNETIA), ByRef connectNode As Integer, ByRef connectionElement As Integer, ByRef anchorNode As Integer)
        PrintLine(1, "model Basic -ndm 3 -ndf 6;# ndm=3(3D),ndf=6(6 DOF)")
        anchorNode += 1
        PrintLine(1, "node " & anchorNode & " 0.000000e+000 0.000000e+000 0.000000e+000")
        PrintLine(1, "fix 1 1 1")
        For x = 0 To Nodes.Count - 1
            For y = 0 To soilNodes.Count - 1
                If Math.Abs(Nodes(x).x - soilNodes(y).x) < 0.00001 AndAlso Math.Abs(Nodes(x).y - soilNodes(y).y) < 0.00001 AndAlso Math.Abs(Nodes(x).z - soilNodes(y).z) < 0.00001 Then
                    connectNode += 1
                    PrintLine(1, "node " & connectNode & " " & Nodes(x).x & " " & Nodes(x).y & " " & Nodes(x).z)
                    PrintLine(1, "equalDOF " & Nodes(x).id & " " & connectNode & " 1 2 3")
                    connectionElement += 1
                    PrintLine(1, "element twoNodeLink " & connectionElement & " " & connectNode & " " & soilNodes(y).id & " -mat " & anchorNode & " " & anchorNode & " " & anchorNode & " -dir 3")
                    Exit For
                End If
            Next
        Next
        PrintLine(1, "# fix all DOF in the y direction:")
    End Sub

    ''' <summary>
    ''' Matches coordinates at 3 decimals, the same rounding used for grid values, and returns the
    ''' id of the first match. If nothing matches, it shows a message and returns -1.
    ''' </summary>
    Public Function getNode(ByVal xValue, ByVal yValue)
        For idx = 0 To Nodes.Count - 1
            If Math.Round(Nodes(idx).x, 3) = Math.Round(xValue, 3) And Math.Round(Nodes(idx).y, 3) = Math.Round(yValue, 3) Then
                Return Nodes(idx).id
            End If
        Next
        MsgBox("error2")
        Return -1
    End Function

    ''' <summary>
    ''' Same match as getNode, but returns the node object itself, or -1 when nothing matches.
    ''' </summary>
    Public Function getNodeActual(ByVal xValue, ByVal yValue)
        For idx = 0 To Nodes.Count - 1
            If Math.Round(Nodes(idx).x, 3) = Math.Round(xValue, 3) And Math.Round(Nodes(idx).y, 3) = Math.Round(yValue, 3) Then
                Return Nodes(idx)
            End If
        Next
        MsgBox("error23")
        Return -1
    End Function

End Class
