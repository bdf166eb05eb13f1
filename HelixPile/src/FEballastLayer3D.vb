' Builds a prism with a trapezoidal cross-section along a polyline of centreline points, and turns
' it into gmsh input and element material data. The constructor stores the widths and height, then
' calls AddLocator. AddLocator writes four corner nodes at each end of every segment into Ni and a
' triangulated hull into the inherited meshTriangles. The constructor then derives permeability,
' density, earth pressure coefficient and body load from the soil parameters. AddMesh later reads
' Ni in groups of four to emit planar faces and edge fields, and ApplySoilProperties copies the
' stored properties onto a given tetrahedral element.
Imports System.Math
Public Class FEballastLayer3D
    Inherits FEvolume3D
    ''' <summary>
    ''' The bottom of the trapezoid has width WidthB and sits Ho above the centreline; the top has
    ''' width WidthU and sits Ho + H above it.
    ''' </summary>
    Public WidthB As Double
    Public WidthU As Double
    Public H As Double
    ''' <summary>
    ''' The field initializer runs before the constructor body calls AddLocator, so layers built by
    ''' this constructor always take the step1 branch there.
    ''' </summary>
    Public isSymmetric As Boolean = True
    ''' <summary>
    ''' Filled with eight nodes per polyline segment: the four start corners, then the four end
    ''' corners. Each group is ordered bottom -n, bottom +n, top +n, top -n, and AddMesh relies on
    ''' this order and on the count being a multiple of four.
    ''' </summary>
    Public Ni As New List(Of FEnode3D)
    Public Kx As Double
    Public Ky As Double
    Public Kz As Double
    Public rho As Double
    Public Wz As Double

    Friend Sub New(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef z As List(Of Double), ByRef Ho As Double, ByRef WidthB As Double, ByRef WidthU As Double, ByRef H As Double, ByRef matid As Integer, ByRef Params As EarthPressure.SoilLayer2)
        Me.WidthB = WidthB
        Me.WidthU = WidthU
        Me.H = H
        Me.matid = matid
        'locate Ni
        AddLocator(x, y, z, Ho)
        ' define properties
        Me.Kx = Params.ShearStiffnessX * BinaryResources.GetDouble(804) * BinaryResources.GetDouble(306) ' Permeability
        Me.Ky = Params.ShearStiffnessX * BinaryResources.GetDouble(804) * BinaryResources.GetDouble(306)
        Me.Kz = Params.ShearStiffnessZ * BinaryResources.GetDouble(804) * BinaryResources.GetDouble(306)
        Me.rho = CDbl(Params.GetDensity())
        Me.EarthPressureCoefficient = Params.KoNormallyConsolidated
        ' Negated so the body load points toward -z, opposite to the +z direction in which
        ' AddLocator stacks Ho and H.
        Me.Wz = -Params.UnitWeightTotal * CountryLookup.Project3D.GeneralInfo.v
    End Sub

    Public Sub AddLocator(ByRef x As List(Of Double), ByRef y As List(Of Double), ByRef z As List(Of Double), ByRef Ho As Double)
        ' Scales the +n side only; the -n corners always sit at the full half width, so with a
        ' step1 other than 1 the section is not centred on the polyline.
        Dim step1 As Double = 1
        If isSymmetric Then step1 = BinaryResources.GetDouble(8)

        For i = 0 To x.Count - 2
            ' Consecutive points must differ: a zero L makes ux, and so every node of that
            ' segment, NaN.
            Dim L As Double = Sqrt((x(i + 1) - x(i)) ^ 2 + (y(i + 1) - y(i)) ^ 2 + (z(i + 1) - z(i)) ^ 2)
            Dim ux As Double() = {(x(i + 1) - x(i)) / L, (y(i + 1) - y(i)) / L, (z(i + 1) - z(i)) / L}
            ' Crossing the unit direction with +z gives the horizontal vector (uy, -ux, 0), so
            ' n(2) is zero and the z terms below add nothing. Its length is the horizontal share
            ' of ux, so a steep segment gives a narrower section and a vertical one collapses onto
            ' the centreline.
            Dim n As Double() = VectorMath.crossproduct3D(ux, {0, 0, 1})

            ' Example with step1 = 1, centreline point (0,0,0) heading +x, WidthB = 4, WidthU = 2,
            ' Ho = 1, H = 3: n = (0,-1,0), so Nx1 = (0,2,1), Nx2 = (0,-2,1), Nx3 = (0,-1,4) and
            ' Nx4 = (0,1,4).
            Dim Nx1 As Double() = {x(i) - n(0) * WidthB / 2, y(i) - n(1) * WidthB / 2, z(i) + Ho - n(2) * WidthB / 2}
            Dim Nx2 As Double() = {x(i) + step1 * n(0) * WidthB / 2, y(i) + step1 * n(1) * WidthB / 2, z(i) + Ho + step1 * n(2) * WidthB / 2}
            Dim Nx3 As Double() = {x(i) + step1 * n(0) * WidthU / 2, y(i) + step1 * n(1) * WidthU / 2, z(i) + Ho + H + step1 * n(2) * WidthU / 2}
            Dim Nx4 As Double() = {x(i) - n(0) * WidthU / 2, y(i) - n(1) * WidthU / 2, z(i) + Ho + H - n(2) * WidthU / 2}
            'NUp
            Ni.Add(New FEnode3D(0, Nx1(0), Nx1(1), Nx1(2), 0))
            Ni.Add(New FEnode3D(0, Nx2(0), Nx2(1), Nx2(2), 0))
            Ni.Add(New FEnode3D(0, Nx3(0), Nx3(1), Nx3(2), 0))
            Ni.Add(New FEnode3D(0, Nx4(0), Nx4(1), Nx4(2), 0))
            'NDown
            Dim Nx21 As Double() = {x(i + 1) - n(0) * WidthB / 2, y(i + 1) - n(1) * WidthB / 2, z(i + 1) + Ho - n(2) * WidthB / 2}
            Dim Nx22 As Double() = {x(i + 1) + step1 * n(0) * WidthB / 2, y(i + 1) + step1 * n(1) * WidthB / 2, z(i + 1) + Ho + step1 * n(2) * WidthB / 2}
            Dim Nx23 As Double() = {x(i + 1) + step1 * n(0) * WidthU / 2, y(i + 1) + step1 * n(1) * WidthU / 2, z(i + 1) + Ho + H + step1 * n(2) * WidthU / 2}
            Dim Nx24 As Double() = {x(i + 1) - n(0) * WidthU / 2, y(i + 1) - n(1) * WidthU / 2, z(i + 1) + Ho + H - n(2) * WidthU / 2}
            Ni.Add(New FEnode3D(0, Nx21(0), Nx21(1), Nx21(2), 0))
            Ni.Add(New FEnode3D(0, Nx22(0), Nx22(1), Nx22(2), 0))
            Ni.Add(New FEnode3D(0, Nx23(0), Nx23(1), Nx23(2), 0))
            Ni.Add(New FEnode3D(0, Nx24(0), Nx24(1), Nx24(2), 0))

            ' Cleared on every pass, so after the loop only the last segment's twelve triangles
            ' remain: 0–1 start face, 2–3 end face, 4–5 +n side, 6–7 top, 8–9 -n side, 10–11
            ' bottom.
            meshTriangles.Clear()
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx2(0), Nx2(1), Nx2(2)), New surfacePoint(0, Nx3(0), Nx3(1), Nx3(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx3(0), Nx3(1), Nx3(2)), New surfacePoint(0, Nx4(0), Nx4(1), Nx4(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx21(0), Nx21(1), Nx21(2)), New surfacePoint(0, Nx22(0), Nx22(1), Nx22(2)), New surfacePoint(0, Nx23(0), Nx23(1), Nx23(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx21(0), Nx21(1), Nx21(2)), New surfacePoint(0, Nx23(0), Nx23(1), Nx23(2)), New surfacePoint(0, Nx24(0), Nx24(1), Nx24(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx2(0), Nx2(1), Nx2(2)), New surfacePoint(0, Nx22(0), Nx22(1), Nx22(2)), New surfacePoint(0, Nx23(0), Nx23(1), Nx23(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx2(0), Nx2(1), Nx2(2)), New surfacePoint(0, Nx23(0), Nx23(1), Nx23(2)), New surfacePoint(0, Nx3(0), Nx3(1), Nx3(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx3(0), Nx3(1), Nx3(2)), New surfacePoint(0, Nx23(0), Nx23(1), Nx23(2)), New surfacePoint(0, Nx24(0), Nx24(1), Nx24(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx3(0), Nx3(1), Nx3(2)), New surfacePoint(0, Nx24(0), Nx24(1), Nx24(2)), New surfacePoint(0, Nx4(0), Nx4(1), Nx4(2))))

            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx21(0), Nx21(1), Nx21(2)), New surfacePoint(0, Nx24(0), Nx24(1), Nx24(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx24(0), Nx24(1), Nx24(2)), New surfacePoint(0, Nx4(0), Nx4(1), Nx4(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx2(0), Nx2(1), Nx2(2)), New surfacePoint(0, Nx22(0), Nx22(1), Nx22(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Nx1(0), Nx1(1), Nx1(2)), New surfacePoint(0, Nx22(0), Nx22(1), Nx22(2)), New surfacePoint(0, Nx21(0), Nx21(1), Nx21(2))))

        Next
        calculateMinMaxCord()
    End Sub
    ''' <summary>
    ''' Tests only the bottom face of the last segment (triangles 10 and 11), and needs
    ''' meshTriangles to hold at least twelve triangles for the indexing to succeed.
    ''' </summary>
    Function isInBase(ByRef xc As Double, ByRef yc As Double, ByRef zc As Double)
        If meshTriangles(10).withinTriangle(xc, yc, zc) Then
            Return True
        ElseIf meshTriangles(11).withinTriangle(xc, yc, zc) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Emits the start cap from the first four nodes, four quadrilateral side faces between each
    ''' pair of consecutive node groups, and the end cap from the last four nodes. With a two-point
    ''' polyline, Ni has 8 nodes, the loop runs once for i = 0, and six faces close the prism.
    ''' </summary>
    Public Overrides Sub AddMesh(ByRef Mesh3D As Gmsh3D)
        Mesh3D.addplanarsurface(Ni(0).x, Ni(0).y, Ni(0).z, Ni(1).x, Ni(1).y, Ni(1).z, Ni(2).x, Ni(2).y, Ni(2).z, Ni(3).x, Ni(3).y, Ni(3).z)
        ' Group i occupies Ni(4i) to Ni(4i+3). Each face joins one corner edge of group i to the
        ' matching edge of group i + 1, ordered so the quad goes round without crossing. With more
        ' segments, an end group and the next start group share a centreline point and are joined
        ' as well.
        For i As Integer = 0 To Ni.Count / 4 - 2
            Mesh3D.addplanarsurface(Ni(4 * i + 0).x, Ni(4 * i + 0).y, Ni(4 * i + 0).z, Ni(4 * i + 1).x, Ni(4 * i + 1).y, Ni(4 * i + 1).z, Ni(4 * (i + 1) + 1).x, Ni(4 * (i + 1) + 1).y, Ni(4 * (i + 1) + 1).z, Ni(4 * (i + 1) + 0).x, Ni(4 * (i + 1) + 0).y, Ni(4 * (i + 1) + 0).z)
            Mesh3D.addplanarsurface(Ni(4 * i + 1).x, Ni(4 * i + 1).y, Ni(4 * i + 1).z, Ni(4 * i + 2).x, Ni(4 * i + 2).y, Ni(4 * i + 2).z, Ni(4 * (i + 1) + 2).x, Ni(4 * (i + 1) + 2).y, Ni(4 * (i + 1) + 2).z, Ni(4 * (i + 1) + 1).x, Ni(4 * (i + 1) + 1).y, Ni(4 * (i + 1) + 1).z)
            Mesh3D.addplanarsurface(Ni(4 * i + 2).x, Ni(4 * i + 2).y, Ni(4 * i + 2).z, Ni(4 * i + 3).x, Ni(4 * i + 3).y, Ni(4 * i + 3).z, Ni(4 * (i + 1) + 3).x, Ni(4 * (i + 1) + 3).y, Ni(4 * (i + 1) + 3).z, Ni(4 * (i + 1) + 2).x, Ni(4 * (i + 1) + 2).y, Ni(4 * (i + 1) + 2).z)
            Mesh3D.addplanarsurface(Ni(4 * i + 3).x, Ni(4 * i + 3).y, Ni(4 * i + 3).z, Ni(4 * i + 0).x, Ni(4 * i + 0).y, Ni(4 * i + 0).z, Ni(4 * (i + 1) + 0).x, Ni(4 * (i + 1) + 0).y, Ni(4 * (i + 1) + 0).z, Ni(4 * (i + 1) + 3).x, Ni(4 * (i + 1) + 3).y, Ni(4 * (i + 1) + 3).z)
        Next
        Dim end1 As Integer = Ni.Count - 1
        Mesh3D.addplanarsurface(Ni(end1 - 3).x, Ni(end1 - 3).y, Ni(end1 - 3).z, Ni(end1 - 2).x, Ni(end1 - 2).y, Ni(end1 - 2).z, Ni(end1 - 1).x, Ni(end1 - 1).y, Ni(end1 - 1).z, Ni(end1).x, Ni(end1).y, Ni(end1).z)
        ' A third of the top width, passed with its double and with Mesh3D.lsoil and its double to
        ' one edge field along each of the four longitudinal corner lines of every group pair;
        ' each new id is one past the current field count.
        Dim lsurface As Double = WidthU / 3
        For i As Integer = 0 To Ni.Count / 4 - 2
            Mesh3D.meshEdgeFields.Add(New MeshFieldedge3D(Mesh3D.meshEdgeFields.Count + 1, Ni(4 * i + 0).x, Ni(4 * i + 0).y, Ni(4 * i + 0).z, Ni(4 * (i + 1) + 0).x, Ni(4 * (i + 1) + 0).y, Ni(4 * (i + 1) + 0).z, lsurface, Mesh3D.lsoil, lsurface * 2, 2 * Mesh3D.lsoil))
            Mesh3D.meshEdgeFields.Add(New MeshFieldedge3D(Mesh3D.meshEdgeFields.Count + 1, Ni(4 * i + 1).x, Ni(4 * i + 1).y, Ni(4 * i + 1).z, Ni(4 * (i + 1) + 1).x, Ni(4 * (i + 1) + 1).y, Ni(4 * (i + 1) + 1).z, lsurface, Mesh3D.lsoil, lsurface * 2, 2 * Mesh3D.lsoil))
            Mesh3D.meshEdgeFields.Add(New MeshFieldedge3D(Mesh3D.meshEdgeFields.Count + 1, Ni(4 * i + 2).x, Ni(4 * i + 2).y, Ni(4 * i + 2).z, Ni(4 * (i + 1) + 2).x, Ni(4 * (i + 1) + 2).y, Ni(4 * (i + 1) + 2).z, lsurface, Mesh3D.lsoil, lsurface * 2, 2 * Mesh3D.lsoil))
            Mesh3D.meshEdgeFields.Add(New MeshFieldedge3D(Mesh3D.meshEdgeFields.Count + 1, Ni(4 * i + 3).x, Ni(4 * i + 3).y, Ni(4 * i + 3).z, Ni(4 * (i + 1) + 3).x, Ni(4 * (i + 1) + 3).y, Ni(4 * (i + 1) + 3).z, lsurface, Mesh3D.lsoil, lsurface * 2, 2 * Mesh3D.lsoil))

        Next
    End Sub

    ''' <summary>
    ''' Copies the values fixed in the constructor without computing anything, so any later change
    ''' to Kx through Wz reaches elements set afterwards.
    ''' </summary>
    Public Sub ApplySoilProperties(ByRef element As FEquadTetrahedral3D)
        element.PermeabilityX = Kx
        element.PermeabilityY = Ky
        element.PermeabilityZ = Kz
        element.MaterialId = Me.matid
        element.Density = rho
        element.RestEarthPressureCoefficient = EarthPressureCoefficient
        element.BodyLoadZ = Wz
    End Sub
End Class
