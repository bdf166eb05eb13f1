' Models an excavation perimeter as a closed polygon extruded vertically from a starting elevation
' to a stage elevation, and separately holds a planar multi-point perimeter. addExcavationDKclass
' fills the parallel initial/final coordinate lists from the project's perimeter nodes, records
' the XY bounding box and then builds the vertical side triangles; the meshing,
' triangle-membership and point tests all read that state, so it has to run first. The horizontal
' point-in-polygon tests use crossing parity along a segment from the query point to a point
' placed beyond the polygon's largest X and Y. FEperimeter3D keeps a polygon's coordinate arrays,
' an averaged centroid and a plane through its first three points, and passes the polygon to the
' mesher.
#Region "Imports"

Imports System.Math

#End Region

Partial Public Class FEextrudedPerimeter3D

    ''' <summary>
    ''' Parallel lists indexed by perimeter vertex: X and Y are copied identically into the Initial
    ''' and Final lists, while Z differs between the starting surface and the stage level.
    ''' </summary>
    Public XInitial As New List(Of Double)
    Public YInitial As New List(Of Double)
    Public ZInitial As New List(Of Double)
    Public XFinal As New List(Of Double)
    Public YFinal As New List(Of Double)
    Public ZFinal As New List(Of Double)
    ''' <summary>
    ''' Filled by CreateLocationSideTriangles with two triangles per polygon edge, the closing edge
    ''' included, so n vertices add 2n triangles per call.
    ''' </summary>
    Public sideLocTriangles As New List(Of surfaceTriangle)
    Public type As Integer = type_Horizontal
    Public Const type_Horizontal As Integer = 0

    ''' <summary>
    ''' Starts as cut; addExcavationDKclass can switch it to fill but contains no path back to cut.
    ''' </summary>
    Public ExcavationType As Integer = excavationType_cut
    Public Const excavationType_cut As Integer = 0
    Public Const excavationType_fill As Integer = 1

    ''' <summary>
    ''' XY bounding box of the initial vertices, set at the end of addExcavationDKclass and used for
    ''' quick rejection in withinperimeterHorizontal_OnlyInternal.
    ''' </summary>
    Private minX As Double
    Private maxX As Double
    Private minY As Double
    Private maxY As Double


    ''' <summary>
    ''' Fill is chosen when PER.ExcavationType is 2, or when a type 0 surface has its base below the
    ''' stage's user elevation; e.g. base 10 with Zuser 12 gives fill. Initial Z comes from the
    ''' surface and final Z comes from the stage topography or the user elevation.
    ''' </summary>
    Friend Sub addExcavationDKclass(ByRef System As CountryLookup.ProjectModel, ByRef PER As SurfaceModel.Surface3D, ByRef Surface As FEsurface3D, ByRef i_Stage As Integer)

        XInitial.Clear()
        YInitial.Clear()
        ZInitial.Clear()

        XFinal.Clear()
        YFinal.Clear()
        ZFinal.Clear()

        If PER.ExcavationType = 2 Then
            ExcavationType = excavationType_fill
        End If
        ' Clamps the stage index to the last user elevation, so stage 5 with an upper bound of 3
        ' reads Zuser(3).
        Dim ii As Integer = Min(i_Stage, PER.Zuser.GetUpperBound(0))
        If Surface.type = 0 And Surface.BaseElevation < PER.Zuser(ii) Then
            ExcavationType = excavationType_fill
        End If
        ' When no stage topography exists, every vertex gets the same flat user elevation below.
        Dim bp As SurfaceModel.StageTopo2 = PER.ReturnStageTopoForStage(i_Stage)
        For i = 0 To System.Perimeters(PER.PerimeterIndex).Points.Count() - 1

            XInitial.Add(System.Nodes(System.Perimeters(PER.PerimeterIndex).Points(i).NodeIndex).X)
            XFinal.Add(System.Nodes(System.Perimeters(PER.PerimeterIndex).Points(i).NodeIndex).X)

            YInitial.Add(System.Nodes(System.Perimeters(PER.PerimeterIndex).Points(i).NodeIndex).Y)
            YFinal.Add(System.Nodes(System.Perimeters(PER.PerimeterIndex).Points(i).NodeIndex).Y)

            If Surface.type = 0 Then
                ZInitial.Add(Surface.BaseElevation)
            ElseIf Surface.type = 1 Then
                ' A type 1 surface starts fill excavations at its lowest elevation and other
                ' excavations at its highest.
                If PER.ExcavationType = 2 Then
                    ZInitial.Add(Surface.zmin)
                Else
                    ZInitial.Add(Surface.zmax)
                End If

            End If
            If bp Is Nothing Then
                ZFinal.Add(PER.Zuser(ii))
            Else
                ' Reads XInitial(i) and YInitial(i) added earlier in this iteration, so the X and
                ' Y Adds must stay before this line.
                ZFinal.Add(bp.GetElevationAtPoint(XInitial(i), YInitial(i)))
            End If
        Next


        If bp IsNot Nothing Then
            For Each pt As ObbeNiaMark2.Entities.sTopoPoint In bp.TopoPoints.Points
                GeometryHelpers.PointInPolygon(XInitial, YInitial, pt.x, pt.y)
            Next
        End If

        ' Seeded from the first vertex, so an empty perimeter throws here before any triangles are
        ' built.
        minX = XInitial(0)
        maxX = XInitial(0)
        minY = YInitial(0)
        maxY = YInitial(0)
        For i = 0 To XInitial.Count - 1
            minX = Min(XInitial(i), minX)
            minY = Min(YInitial(i), minY)
            maxX = Max(XInitial(i), maxX)
            maxY = Max(YInitial(i), maxY)
        Next

        ' Runs last because it indexes all six coordinate lists.
        CreateLocationSideTriangles()

    End Sub
    ''' <summary>
    ''' Each edge i to i+1 becomes a vertical quad between the initial and final levels, split into
    ''' two triangles. The closing edge from the last vertex back to the first is added after the
    ''' loop. With 4 vertices the loop gives 6 triangles and the closing edge gives 2, for 8 in
    ''' total.
    ''' </summary>
    Sub CreateLocationSideTriangles()


        For i = 0 To XInitial.Count - 2

            sideLocTriangles.Add(New surfaceTriangle(0, _
                                                  New surfacePoint(0, XInitial(i), YInitial(i), ZInitial(i)), _
                                                   New surfacePoint(0, XInitial(i + 1), YInitial(i + 1), ZInitial(i + 1)), _
                                                     New surfacePoint(0, XFinal(i), YFinal(i), ZFinal(i))))

            sideLocTriangles.Add(New surfaceTriangle(0, _
                                                   New surfacePoint(0, XFinal(i), YFinal(i), ZFinal(i)), _
                                                    New surfacePoint(0, XFinal(i + 1), YFinal(i + 1), ZFinal(i + 1)), _
                                                     New surfacePoint(0, XInitial(i + 1), YInitial(i + 1), ZInitial(i + 1))))


        Next





        sideLocTriangles.Add(New surfaceTriangle(0, _
                                              New surfacePoint(0, XInitial(XInitial.Count - 1), YInitial(XInitial.Count - 1), ZInitial(XInitial.Count - 1)), _
                                               New surfacePoint(0, XInitial(0), YInitial(0), ZInitial(0)), _
                                                 New surfacePoint(0, XFinal(XInitial.Count - 1), YFinal(XInitial.Count - 1), ZFinal(XInitial.Count - 1))))

        sideLocTriangles.Add(New surfaceTriangle(0, _
                                                New surfacePoint(0, XFinal(XInitial.Count - 1), YFinal(XInitial.Count - 1), ZFinal(XInitial.Count - 1)), _
                                                 New surfacePoint(0, XFinal(0), YFinal(0), ZFinal(0)), _
                                                  New surfacePoint(0, XInitial(0), YInitial(0), ZInitial(0))))


    End Sub
    ''' <summary>
    ''' Uses exact equality with no tolerance; an empty ZFinal returns True.
    ''' </summary>
    Function IgnoreExc_sameZ() As Boolean
        For i = 0 To ZFinal.Count - 1
            If ZFinal(i) <> ZInitial(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only the first vertex's initial and final elevations are passed, so the extrusion spans
    ''' ZInitial(0) to ZFinal(0) even where the per-vertex values differ.
    ''' </summary>
    Sub addMesh(ByRef mesh3d As Gmsh3D)
        Dim loc(XInitial.Count - 1) As Double
        Dim lox(YInitial.Count - 1) As Double

        For i = 0 To XInitial.Count - 1
            loc(i) = XInitial(i)
            lox(i) = YInitial(i)
        Next

        ' A zero-height excavation adds nothing to the mesh.
        If IgnoreExc_sameZ() = True Then Return

        mesh3d.addExtrudedPolygon(loc, lox, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), ZInitial(0), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), ZFinal(0))

    End Sub


    ''' <summary>
    ''' Tests the triangle's centroid against each side triangle and stops at the first match.
    ''' </summary>
    Function InBoundaryExcavationSurfaces(ByRef triangle As FElinearTriangle3D) As Boolean

        For i = 0 To sideLocTriangles.Count - 1
            If sideLocTriangles(i).withinTriangle(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) = True Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function InInitialPerimeter(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double)

        ' For the horizontal type, a point qualifies only if its z lies within the tolerance of
        ' the first initial elevation and its XY lies within the polygon.
        If type = type_Horizontal Then

            If Abs(zp - ZInitial(0)) < BinaryResources.GetDouble(455) Then


                Return withinperimeterHorizontal(xp, yp)
            Else
                Return False
            End If

        End If

    End Function
    ''' <summary>
    ''' Crossing test: a segment runs from the query point to a point beyond the largest vertex X
    ''' and Y. Each edge whose SegmentsIntersecting code is 1 or 2 returns True immediately. Edges
    ''' matching the code from BinaryResources.GetInt(2) are counted, and an odd count means inside;
    ''' e.g. 1 crossing gives True and 2 give False.
    ''' </summary>
    Function withinperimeterHorizontal(ByVal xo As Double, ByVal yo As Double) As Boolean

        Dim xmax As Double = BinaryResources.GetDouble(676)
        Dim ymax As Double = BinaryResources.GetDouble(676)

        For i = 0 To XInitial.Count - 1
            xmax = Max(xmax, XInitial(i))
            ymax = Max(ymax, YInitial(i))
        Next

        'for outer rays
        Dim nR As Integer = 0
        ' The far end is pushed past the maximum by a scaled offset; when that leaves it near zero
        ' (xmax = 0 gives xR = 0), a fixed value replaces it.
        Dim xR As Double = xmax + Abs(BinaryResources.GetDouble(1648) * xmax)
        If Abs(xR) <= BinaryResources.GetDouble(240) Then xR = BinaryResources.GetDouble(9)
        Dim yR As Double = ymax + Abs(BinaryResources.GetDouble(1649) * ymax)
        If Abs(yR) <= BinaryResources.GetDouble(240) Then yR = BinaryResources.GetDouble(9)

        For i = 0 To XInitial.Count - 2

            Dim t_i As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XInitial(i), YInitial(i), 0), New MeshNode(0, XInitial(i + 1), YInitial(i + 1), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
            If t_i(0) = 1 Or t_i(0) = 2 Then Return True
            If t_i(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
        Next

        ' The closing edge from the last vertex back to the first is checked separately, under the
        ' same rules, before the parity decision.
        Dim t_final As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XInitial(XInitial.Count - 1), YInitial(XInitial.Count - 1), 0), New MeshNode(0, XInitial(0), YInitial(0), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
        If t_final(0) = 1 Or t_final(0) = 2 Then
            Return True
        Else
            If t_final(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
            If nR Mod 2 = 0 Then
                Return False
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Same crossing test as withinperimeterHorizontal, with three results: 0 outside, 1 inside,
    ''' and 2 when an edge reports code 1 or 2. The bounding-box pre-check depends on minX to maxY
    ''' having been set by addExcavationDKclass.
    ''' </summary>
    Function withinperimeterHorizontal_OnlyInternal(ByVal xo As Double, ByVal yo As Double) As Integer

        If xo < minX Then
            Return 0
        ElseIf xo > maxX Then
            Return 0
        ElseIf yo < minY Then
            Return 0
        ElseIf yo > maxY Then
            Return 0
        End If

        Dim xmax As Double = BinaryResources.GetDouble(676)
        Dim ymax As Double = BinaryResources.GetDouble(676)

        For i = 0 To XInitial.Count - 1
            xmax = Max(xmax, XInitial(i))
            ymax = Max(ymax, YInitial(i))
        Next

        'for outer rays
        Dim nR As Integer = 0
        Dim xR As Double = xmax + Abs(BinaryResources.GetDouble(1648) * xmax)
        If Abs(xR) <= BinaryResources.GetDouble(240) Then xR = BinaryResources.GetDouble(9)
        Dim yR As Double = ymax + Abs(BinaryResources.GetDouble(1649) * ymax)
        If Abs(yR) <= BinaryResources.GetDouble(240) Then yR = BinaryResources.GetDouble(9)

        For i = 0 To XInitial.Count - 2

            Dim t_i As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XInitial(i), YInitial(i), 0), New MeshNode(0, XInitial(i + 1), YInitial(i + 1), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
            If t_i(0) = 1 Or t_i(0) = 2 Then Return 2
            If t_i(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
        Next

        Dim t_final As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XInitial(XInitial.Count - 1), YInitial(XInitial.Count - 1), 0), New MeshNode(0, XInitial(0), YInitial(0), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
        If t_final(0) = 1 Or t_final(0) = 2 Then
            Return 2
        Else
            If t_final(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
            If nR Mod 2 = 0 Then
                Return 0
            Else
                Return 1
            End If
        End If

    End Function


    ''' <summary>
    ''' Compares only against the first final elevation, strictly greater, and ignores xp and yp.
    ''' </summary>
    Function pointaboveSurface(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Boolean
        If type = type_Horizontal Then
            If zp > ZFinal(0) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Late-bound z component of the 2D cross product; e.g. u = (1,0) and v = (0,1) gives 1.
    ''' </summary>
    Function cross2D(ByVal u, ByVal v)
        Return u.x * v.y - u.y * v.x
    End Function




End Class
Partial Public Class FEperimeter3D

    ''' <summary>
    ''' Assigned from the constructor's arrays, so these fields and the caller share the same array
    ''' objects.
    ''' </summary>
    Public XCoords() As Double
    Public YCoords() As Double
    Public ZCoords() As Double

    Public XCentroid As Double
    Public YCentroid As Double
    Public ZCentroid As Double

    Public Plane As New FEplane3D

    ''' <summary>
    ''' The centroid sums entries 0 to UpperBound−1, each divided by UpperBound; e.g. 5-entry arrays
    ''' average entries 0 to 3, each divided by 4. The plane is built through the first three
    ''' points, so at least three entries are needed.
    ''' </summary>
    Public Sub New(ByRef xi() As Double, ByRef yi() As Double, ByRef zi() As Double)

        Me.XCoords = xi
        Me.YCoords = yi
        Me.ZCoords = zi

        'centre of gravity
        For i = 0 To xi.GetUpperBound(0) - 1
            XCentroid += xi(i) / (xi.GetUpperBound(0))
            YCentroid += yi(i) / (xi.GetUpperBound(0))
            ZCentroid += zi(i) / (xi.GetUpperBound(0))

        Next

        Plane = New FEplane3D(xi(0), yi(0), zi(0), _
                         xi(1), yi(1), zi(1), _
                         xi(2), yi(2), zi(2))

    End Sub
    ''' <summary>
    ''' Hands the stored arrays directly to the mesher as one planar surface.
    ''' </summary>
    Sub addMesh(ByRef mesh3d As Gmsh3D)

        mesh3d.addplanarSurfaceMultiPoints(XCoords, YCoords, ZCoords)
    End Sub

    ''' <summary>
    ''' Same parity crossing test as in FEextrudedPerimeter3D, applied to this polygon's coordinate
    ''' arrays.
    ''' </summary>
    Function withinperimeterHorizontal(ByVal xo As Double, ByVal yo As Double) As Boolean

        Dim xmax As Double = BinaryResources.GetDouble(676)
        Dim ymax As Double = BinaryResources.GetDouble(676)

        For i = 0 To XCoords.Count - 1
            xmax = Max(xmax, XCoords(i))
            ymax = Max(ymax, YCoords(i))
        Next

        'for outer rays
        Dim nR As Integer = 0
        Dim xR As Double = xmax + Abs(BinaryResources.GetDouble(1648) * xmax)
        If Abs(xR) <= BinaryResources.GetDouble(240) Then xR = BinaryResources.GetDouble(9)
        Dim yR As Double = ymax + Abs(BinaryResources.GetDouble(1649) * ymax)
        If Abs(yR) <= BinaryResources.GetDouble(240) Then yR = BinaryResources.GetDouble(9)

        For i = 0 To XCoords.Count - 2

            Dim t_i As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XCoords(i), YCoords(i), 0), New MeshNode(0, XCoords(i + 1), YCoords(i + 1), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
            If t_i(0) = 1 Or t_i(0) = 2 Then Return True
            If t_i(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
        Next

        Dim t_final As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XCoords(XCoords.Count - 1), YCoords(XCoords.Count - 1), 0), New MeshNode(0, XCoords(0), YCoords(0), 0)), New MeshSegment(New MeshNode(0, xR, yR, 0), New MeshNode(0, xo, yo, 0)))
        If t_final(0) = 1 Or t_final(0) = 2 Then
            Return True
        Else
            If t_final(0) = BinaryResources.GetInt(2) Then
                nR += 1
            End If
            If nR Mod 2 = 0 Then
                Return False
            Else
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' Same late-bound 2D cross product as in FEextrudedPerimeter3D.
    ''' </summary>
    Function cross2D(ByVal u, ByVal v)
        Return u.x * v.y - u.y * v.x
    End Function


End Class
