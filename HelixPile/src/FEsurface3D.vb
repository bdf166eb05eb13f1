''' <summary>
''' Models the ground surface of a 3D finite-element box, either a flat plane at BaseElevation or a
''' conforming polygon surface, cut by excavation and backfill perimeters. One of the add...Surface
''' methods sets the box extents and the type first. generateLocationMesh then has Gmsh mesh the
''' box, the surface and the perimeters, and AdjustGeneratedMesh keeps only the triangles of the
''' final ground in meshTriangles. Those triangles are the shared state behind the point queries,
''' where the above tests count ray crossings. They also feed the graphics builders, which fill a
''' GraphicsObjectInt that the render methods draw. CalcNonBoundaries must run after meshTriangles
''' changes and before updateGraphics, since its count sizes that method's buffers.
''' </summary>
Public Class FEsurface3D
    Public xmin As Double
    Public xmax As Double
    Public ymin As Double
    Public ymax As Double
    Public zmin As Double
    Public zmax As Double
    ''' <summary>
    ''' Selects the surface kind, type_Horizontal or type_ComformingPolys. The meshing, trimming and
    ''' base-mesh methods branch on this value.
    ''' </summary>
    Public type As Integer = 0
    Public Const type_Horizontal As Integer = 0
    ''' <summary>
    ''' Elevation of the flat surface for type_Horizontal, taken from the zmax argument of
    ''' addHorizontalBaseSurface. The wire frame in updateGraphics also draws the box outline at
    ''' this height.
    ''' </summary>
    Public BaseElevation As Double
    Public Const type_ComformingPolys As Integer = 1
    Public ConformingPolySurface As ConformingPolySurface
    ''' <summary>
    ''' Excavation and backfill perimeters in the order addExcSurface received them. Trimming,
    ''' meshing, wire drawing and the approximate above test all walk this list, and where a loop
    ''' exits early the earliest matching entry decides.
    ''' </summary>
    Public ExcavationsBackfills As New List(Of FEextrudedPerimeter3D)
    ''' <summary>
    ''' Parallel list to overLapSide_back, filled by GetOverlappingSideSurfaces. Entry k of both
    ''' lists holds two side triangles of different perimeters that lie in the same plane, so the
    ''' lists must always grow together.
    ''' </summary>
    Private overLapSide_exc As New List(Of surfaceTriangle)
    Private overLapSide_back As New List(Of surfaceTriangle)
    ''' <summary>
    ''' Triangles of the trimmed surface. Every point query and graphics builder reads them, and
    ''' generateLocationMesh and addPlainStrainSurface rebuild them.
    ''' </summary>
    Public meshTriangles As New List(Of surfaceTriangle)
    ''' <summary>
    ''' Number of meshTriangles for which IsBoundary is False, set by CalcNonBoundaries.
    ''' updateGraphics sizes its buffers from it, so it has to be recomputed whenever meshTriangles
    ''' changes.
    ''' </summary>
    Dim nonboundarycount As Integer
    ''' <summary>
    ''' Tolerance on the ray parameter and on the in-triangle coordinates in the crossing tests.
    ''' Hits within 1e-6 of an edge, of the triangle's limits or of the query point are therefore
    ''' still treated as lying on them.
    ''' </summary>
    Dim tolsameele As Double = 10 ^ -6
    ''' <summary>
    ''' zlow and zhigh bound the surface elevation. pointaboveSurfaceWithAprox answers from them,
    ''' without casting a ray, when the query point lies outside that band.
    ''' </summary>
    Dim zlow As Double
    Dim zhigh As Double
    Public roundOrder As Integer = 8
    ''' <summary>
    ''' Elevation tolerance that AdjustGeneratedMesh uses to recognise centroids at the box top zmax
    ''' or at the bottom zmin.
    ''' </summary>
    Public tolEle As Double = 0.001
    ''' <summary>
    ''' Buffers built last by updateGraphics or updateGraphicsTriangles. It stays Nothing until one
    ''' of them runs, and the render methods check for that.
    ''' </summary>
    Dim surfGRaphics As GraphicsObjectInt
    ''' <summary>
    ''' Sets up a flat surface. The zmax argument becomes BaseElevation and Me.zmax is left as it
    ''' was. zlow equals zhigh, so the approximate above test decides by elevation alone except at
    ''' exactly the base elevation.
    ''' </summary>
    Sub addHorizontalBaseSurface(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef zmax As Double)
        type = type_Horizontal
        Me.xmin = xmin
        Me.xmax = xmax
        Me.ymin = ymin
        Me.ymax = ymax
        Me.zmin = zmin
        Me.BaseElevation = zmax
        zlow = BaseElevation
        zhigh = BaseElevation
    End Sub
    ''' <summary>
    ''' Sets up a surface from an existing ConformingPolySurface. The box top zmax and the zlow to
    ''' zhigh band come from that surface's computed extremes.
    ''' </summary>
    Sub addConformingPolygonSurface(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef ConformingPolySurface As ConformingPolySurface)
        type = type_ComformingPolys
        Me.xmin = xmin
        Me.xmax = xmax
        Me.ymin = ymin
        Me.ymax = ymax
        Me.zmin = zmin
        Me.ConformingPolySurface = ConformingPolySurface
        Me.zmax = ConformingPolySurface.CalcZmax
        zlow = ConformingPolySurface.CalcZmin
        zhigh = ConformingPolySurface.CalcZmax
    End Sub
    ''' <summary>
    ''' Builds a ConformingPolySurface from the topographic points and the surface model within the
    ''' given extents. It then takes zmax and the zlow to zhigh band from that surface, as
    ''' addConformingPolygonSurface does.
    ''' </summary>
    Friend Sub addTopoPointsSurface(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef topopoints As List(Of SlabReinforcement.SlabPoint), ByRef topoSurface As SurfaceModel.Surface3D)
        type = type_ComformingPolys
        Me.xmin = xmin
        Me.xmax = xmax
        Me.ymin = ymin
        Me.ymax = ymax
        Me.zmin = zmin
        Me.ConformingPolySurface = New ConformingPolySurface(xmin, xmax, ymin, ymax, zmin, topopoints, topoSurface)
        Me.zmax = ConformingPolySurface.CalcZmax
        zlow = ConformingPolySurface.CalcZmin
        zhigh = ConformingPolySurface.CalcZmax
    End Sub
    ''' <summary>
    ''' A plane-strain surface: the section's profile (x, z) carried along y from yi to yf, one quad a
    ''' profile segment (meshQuads, which the mesh takes as planar surfaces), each quad two triangles
    ''' for the above/below tests.
    ''' </summary>
    Public meshQuads As New List(Of surfaceQuad)
    ''' <summary>
    ''' Extrudes an n-point profile into n-1 quads and 2(n-1) triangles, each quad split along its
    ''' p1-p3 diagonal. For x = {0, 5, 10}, z = {0, -1, -1}, yi = 0 and yf = 2 this gives two quads
    ''' and four triangles numbered 0 to 3. x and z pair by index, and an empty x fails at x.Min.
    ''' nonboundarycount is not refreshed here.
    ''' </summary>
    Sub addPlainStrainSurface(ByVal x As List(Of Double), ByVal z As List(Of Double), ByVal yi As Double, ByVal yf As Double)
        type = type_ComformingPolys
        meshQuads.Clear()
        meshTriangles.Clear()
        xmin = x.Min : xmax = x.Max
        ' The y range is ordered, so yf may lie on either side of yi.
        ymin = Math.Min(yi, yf) : ymax = Math.Max(yi, yf)
        zmin = z.Min : zmax = z.Max
        zlow = zmin : zhigh = zmax
        For i = 0 To x.Count - 2
            Dim p1 As New surfacePoint(0, x(i), yi, z(i))
            Dim p2 As New surfacePoint(0, x(i + 1), yi, z(i + 1))
            Dim p3 As New surfacePoint(0, x(i + 1), yf, z(i + 1))
            Dim p4 As New surfacePoint(0, x(i), yf, z(i))
            meshQuads.Add(New surfaceQuad(meshQuads.Count, p1, p2, p3, p4))
            meshTriangles.Add(New surfaceTriangle(meshTriangles.Count, p1, p2, p3))
            meshTriangles.Add(New surfaceTriangle(meshTriangles.Count, p1, p3, p4))
        Next
    End Sub
    ''' <summary>
    ''' Only records the perimeter. It affects the surface the next time generateLocationMesh or
    ''' AddMesh runs.
    ''' </summary>
    Sub addExcSurface(ByRef ExcPerimeter As FEextrudedPerimeter3D)
        Me.ExcavationsBackfills.Add(ExcPerimeter)
    End Sub
    ''' <summary>
    ''' Returns the highest vertex elevation of the mesh, starting from -99999, so an empty
    ''' horizontal mesh returns that value. A conforming surface adds a quarter of the height above
    ''' zmin: a top of 10 with zmin -30 gives 10 + 40 * 0.25 = 20.
    ''' </summary>
    Function calculateTop()
        Dim top As Double = -99999
        For i = 0 To meshTriangles.Count - 1
            top = Math.Max(top, meshTriangles(i).Point1.Z)
            top = Math.Max(top, meshTriangles(i).Point2.Z)
            top = Math.Max(top, meshTriangles(i).Point3.Z)
        Next
        'bordersurface
        If type = type_ComformingPolys Then
            top = top + (top - zmin) * 0.25
        End If
        calculateTop = top
    End Function
    ''' <summary>
    ''' A triangle counts as boundary when its centroid lies exactly on a side face of the box or on
    ''' its bottom zmin. The top is not tested, and the comparisons use exact equality with no
    ''' tolerance.
    ''' </summary>
    Function IsBoundary(ByRef surfT As surfaceTriangle) As Boolean
        If surfT.CentroidX = xmin Or surfT.CentroidX = xmax Then
            Return True
        ElseIf surfT.CentroidY = ymin Or surfT.CentroidY = ymax Then
            Return True
        ElseIf surfT.CentroidZ = zmin Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same test for a Gmsh element before it is converted, used while AdjustGeneratedMesh trims
    ''' the mesh.
    ''' </summary>
    Function IsBoundary(ByRef surfT As FElinearTriangle3D) As Boolean
        If surfT.CentroidX = xmin Or surfT.CentroidX = xmax Then
            Return True
        ElseIf surfT.CentroidY = ymin Or surfT.CentroidY = ymax Then
            Return True
        ElseIf surfT.CentroidZ = zmin Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Meshes the whole box with Gmsh. The box top is BaseElevation for a flat surface or zmax for
    ''' a conforming one, and the conforming surface and every perimeter add their own geometry. The
    ''' result is read back and trimmed into meshTriangles, with the file and run paths built on
    ''' UnitConversions.ErrorMessage.
    ''' </summary>
    Sub generateLocationMesh()
        ' Cleared first because AdjustGeneratedMesh only appends to the list.
        Me.meshTriangles.Clear()
        Dim Mesh3d As Gmsh3D
        If type = type_Horizontal Then
            Dim relevance As Double = 20
            Mesh3d = New Gmsh3D(xmin, ymin, Me.zmin, xmax, ymax, BaseElevation, relevance)
        ElseIf type = type_ComformingPolys Then
            Dim relevance As Double = 20
            Mesh3d = New Gmsh3D(xmin, ymin, zmin, xmax, ymax, zmax, relevance)
            Me.ConformingPolySurface.addMesh(Mesh3d)
        End If
        For i = 0 To ExcavationsBackfills.Count - 1
            Me.ExcavationsBackfills(i).addMesh(Mesh3d)
        Next
        Mesh3d.LimitToSurfaceOnVolumes = True
        ' The steps must run in this order: write the input mesh, run Gmsh, then call ReadMesh, so
        ' TriangleLinearElements holds the new elements before trimming starts.
        Mesh3d.outMesh(UnitConversions.ErrorMessage & "meshIN.msh")
        Mesh3d.rungmsh2D(UnitConversions.ErrorMessage)
        Mesh3d.ReadMesh(UnitConversions.ErrorMessage)
        AdjustGeneratedMesh(Mesh3d)
        ' Refreshes nonboundarycount for updateGraphics now that meshTriangles has been rebuilt.
        Me.CalcNonBoundaries()
    End Sub
    Sub CalcNonBoundaries()
        nonboundarycount = 0
        For i = 0 To meshTriangles.Count - 1
            If IsBoundary(meshTriangles(i)) = False Then
                nonboundarycount = nonboundarycount + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Filters Gmsh's triangles into meshTriangles. Each element starts included and is tested
    ''' against every active perimeter. The local excavationType records what the centroid lies
    ''' inside: 1 for an excavation (ExcavationType 0), 2 for a backfill (ExcavationType 1), with a
    ''' later match overwriting an earlier one. The check helpers can only clear include, and the
    ''' zmin rule near the end can only set it.
    ''' </summary>
    Sub AdjustGeneratedMesh(ByRef Mesh3d As Gmsh3D)
        'check for overlappings
        Call GetOverlappingSideSurfaces()
        'trim elements if necessary
        For i = 0 To Mesh3d.TriangleLinearElements.Count - 1
            '"0 is default for excav type"
            Dim excavationType As Integer = 0
            ' Final elevation of the last backfill whose perimeter contains the centroid, used by
            ' the top-face rule below.
            Dim zbackfill As Double = 0.0
            Dim include As Boolean = True
            For j = 0 To Me.ExcavationsBackfills.Count - 1
                ' Perimeters flagged IgnoreExc_sameZ take no part in trimming.
                If ExcavationsBackfills(j).IgnoreExc_sameZ = False Then
                    If type = type_Horizontal Then
                        ' On a flat surface, any element whose centroid lies within the initial
                        ' perimeter is removed outright.
                        If ExcavationsBackfills(j).InInitialPerimeter(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, Mesh3d.TriangleLinearElements(i).CentroidZ) Then
                            include = False
                            Exit For
                        End If
                    ElseIf type = type_ComformingPolys Then
                        'outer surface
                        If ExcavationsBackfills(j).ExcavationType = 0 Then
                            ' Matches when the centroid's column lies within the horizontal
                            ' perimeter, whatever the centroid's height.
                            If ExcavationsBackfills(j).withinperimeterHorizontal(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY) Then
                                excavationType = 1
                                'bellow surface check
                                If Me.ConformingPolySurface.pointOnSurface(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, Mesh3d.TriangleLinearElements(i).CentroidZ) Then
                                    ' A surface patch inside an excavation is removed when the
                                    ' point at the excavation's final elevation ZFinal(0) is not
                                    ' above the conforming surface.
                                    If Me.ConformingPolySurface.pointaboveSurface(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, ExcavationsBackfills(j).ZFinal(0)) = False Then
                                        include = False
                                        Exit For
                                    End If
                                End If
                            End If
                        ElseIf ExcavationsBackfills(j).ExcavationType = 1 Then
                            If ExcavationsBackfills(j).withinperimeterHorizontal(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY) Then
                                excavationType = 2
                                zbackfill = ExcavationsBackfills(j).ZFinal(0)
                                ' Inside a backfill, a surface patch is removed when the
                                ' backfill's final elevation at that column lies on or above the
                                ' conforming surface.
                                If Me.ConformingPolySurface.pointOnSurface(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, Mesh3d.TriangleLinearElements(i).CentroidZ) Then
                                    If Me.ConformingPolySurface.pointOnSurface(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, ExcavationsBackfills(j).ZFinal(0)) Then
                                        include = False
                                        Exit For
                                    ElseIf Me.ConformingPolySurface.pointaboveSurface(Mesh3d.TriangleLinearElements(i).CentroidX, Mesh3d.TriangleLinearElements(i).CentroidY, ExcavationsBackfills(j).ZFinal(0)) Then
                                        include = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Box faces that fall on a perimeter's boundary surfaces are removed, but
                    ' backfills (ExcavationType 1) keep theirs.
                    If IsBoundary(Mesh3d.TriangleLinearElements(i)) Then
                        If ExcavationsBackfills(j).InBoundaryExcavationSurfaces(Mesh3d.TriangleLinearElements(i)) And (ExcavationsBackfills(j).ExcavationType = 1) = False Then
                            include = False
                            Exit For
                        End If
                    End If
                End If
            Next
            If include Then
                ' Removes faces shared by the coincident sides of two perimeters.
                CheckIfInOverlappingSideSurfaces(include, Mesh3d.TriangleLinearElements(i))
            End If
            If include And type = type_ComformingPolys Then
                ' Outside any backfill, elements above the conforming surface are dropped.
                If excavationType = 0 Or excavationType = 1 Then
                    CheckIfAboveConformingPolySurface(include, Mesh3d.TriangleLinearElements(i))
                ElseIf excavationType = 2 Then
                    ' Inside a backfill, a face at the box top is dropped when the backfill ends
                    ' below zmax. With zmax 5, zbackfill 3 and a centroid at 5.0004, the face goes
                    ' because 0.0004 < tolEle. Any other face there is dropped only if it lies
                    ' strictly below the conforming surface.
                    If Math.Abs(Mesh3d.TriangleLinearElements(i).CentroidZ - zmax) < Me.tolEle And zbackfill < zmax Then
                        include = False
                    Else
                        CheckIfBellowConformingPolySurface(include, Mesh3d.TriangleLinearElements(i))
                    End If
                End If
            End If

            ' A bottom face within tolEle of zmin that lies inside a backfill is restored, even if
            ' an earlier rule removed it. For example, zmin -10 and a centroid at -10.0004
            ' qualify.
            If Math.Abs(zmin - Mesh3d.TriangleLinearElements(i).CentroidZ) < tolEle Then
                If excavationType = 2 Then
                    include = True
                End If
            End If

            If include Then
                Dim p1 As New surfacePoint(0, Mesh3d.TriangleLinearElements(i).Node1.X, Mesh3d.TriangleLinearElements(i).Node1.Y, Mesh3d.TriangleLinearElements(i).Node1.Z)
                Dim p2 As New surfacePoint(0, Mesh3d.TriangleLinearElements(i).Node2.X, Mesh3d.TriangleLinearElements(i).Node2.Y, Mesh3d.TriangleLinearElements(i).Node2.Z)
                Dim p3 As New surfacePoint(0, Mesh3d.TriangleLinearElements(i).Node3.X, Mesh3d.TriangleLinearElements(i).Node3.Y, Mesh3d.TriangleLinearElements(i).Node3.Z)
                ' Every kept triangle gets id 0, so here ids do not identify triangles, unlike in
                ' addPlainStrainSurface.
                Me.meshTriangles.Add(New surfaceTriangle(0, p1, p2, p3))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears include when the centroid is above the conforming surface and otherwise leaves it
    ''' unchanged.
    ''' </summary>
    Sub CheckIfAboveConformingPolySurface(ByRef include As Boolean, ByRef triangle As FElinearTriangle3D)
        If Me.ConformingPolySurface.pointaboveSurface(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) Then
            include = False
        End If
    End Sub
    ''' <summary>
    ''' Clears include only when the centroid is neither above nor on the conforming surface, so
    ''' faces lying on it survive.
    ''' </summary>
    Sub CheckIfBellowConformingPolySurface(ByRef include As Boolean, ByRef triangle As FElinearTriangle3D)
        If Me.ConformingPolySurface.pointaboveSurface(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) = False Then
            If Me.ConformingPolySurface.pointOnSurface(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) = False Then
                include = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Compares every unordered pair of perimeters (i &lt; j), one side triangle against another.
    ''' Each coplanar pair is appended to the two overlap lists at the same index. The cost grows
    ''' with the square of both the perimeter count and the side-triangle count.
    ''' </summary>
    Sub GetOverlappingSideSurfaces()
        For i = 0 To Me.ExcavationsBackfills.Count - 1
            For j = i + 1 To Me.ExcavationsBackfills.Count - 1
                For t1 = 0 To Me.ExcavationsBackfills(i).sideLocTriangles.Count - 1
                    For t2 = 0 To Me.ExcavationsBackfills(j).sideLocTriangles.Count - 1
                        If Me.ExcavationsBackfills(i).sideLocTriangles(t1).plane.SamePlane(Me.ExcavationsBackfills(j).sideLocTriangles(t2).plane) Then
                            overLapSide_exc.Add(Me.ExcavationsBackfills(i).sideLocTriangles(t1))
                            overLapSide_back.Add(Me.ExcavationsBackfills(j).sideLocTriangles(t2))
                        End If
                    Next
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Drops an element whose three nodes all lie in the plane of an overlap pair and whose
    ''' centroid falls inside both triangles of that pair, which is a face shared by two coincident
    ''' sides. The first such pair ends the search.
    ''' </summary>
    Sub CheckIfInOverlappingSideSurfaces(ByRef include As Boolean, ByRef triangle As FElinearTriangle3D)
        For i = 0 To Me.overLapSide_exc.Count - 1
            If Me.overLapSide_exc(i).plane.IsInPlane(triangle.Node1.X, triangle.Node1.Y, triangle.Node1.Z) Then
                If Me.overLapSide_exc(i).plane.IsInPlane(triangle.Node2.X, triangle.Node2.Y, triangle.Node2.Z) Then
                    If Me.overLapSide_exc(i).plane.IsInPlane(triangle.Node3.X, triangle.Node3.Y, triangle.Node3.Z) Then
                        If Me.overLapSide_exc(i).withinTriangle(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) Then
                            If Me.overLapSide_back(i).withinTriangle(triangle.CentroidX, triangle.CentroidY, triangle.CentroidZ) Then
                                include = False
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds this surface and all perimeter geometry to a caller's Gmsh3D, without meshing or
    ''' trimming.
    ''' </summary>
    Sub AddMesh(ByRef Mesh3D As Gmsh3D)
        Me.AddBaseMesh(Mesh3D)
        For i = 0 To Me.ExcavationsBackfills.Count - 1
            Me.ExcavationsBackfills(i).addMesh(Mesh3D)
        Next
    End Sub
    Sub AddBaseMesh(ByRef Mesh3D As Gmsh3D)
        If type = type_Horizontal Then
            ' A flat base is skipped when its elevation equals exactly the zf or the zi of the
            ' Gmsh3D.
            If Me.BaseElevation <> Mesh3D.zf Then
                If Me.BaseElevation <> Mesh3D.zi Then
                    Mesh3D.addplanarsurface(xmin, ymin, BaseElevation, xmax, ymin, BaseElevation, xmax, ymax, BaseElevation, xmin, ymax, BaseElevation)
                End If
            End If
        ElseIf type = type_ComformingPolys Then
            Me.ConformingPolySurface.addMesh(Mesh3D)
        End If
    End Sub

    ''' <summary>
    ''' Returns -1 for above and 0 for not above, which is how CInt converts True and False. The
    ''' first perimeter whose internal horizontal test gives 1 answers with its own test, and a
    ''' result of 2 sends the point to this surface's ray test. If no perimeter answers, a point
    ''' below zlow gets 0 and one above zhigh gets -1 without a ray, so zhigh 12 and zp 15 give -1.
    ''' </summary>
    Function pointaboveSurfaceWithAprox(ByVal xp As Double, yp As Double, zp As Double) As Integer
        'check if conforming surface and and internal backfill/excavation surface
        For i = 0 To Me.ExcavationsBackfills.Count - 1
            Dim flag As Integer = ExcavationsBackfills(i).withinperimeterHorizontal_OnlyInternal(xp, yp)
            If flag = 1 Then
                pointaboveSurfaceWithAprox = CInt(ExcavationsBackfills(i).pointaboveSurface(xp, yp, zp))
                Exit Function
            ElseIf flag = 2 Then
                pointaboveSurfaceWithAprox = CInt(Me.pointaboveSurface(xp, yp, zp))
                Exit Function
            End If
        Next
        If zp < zlow Then
            pointaboveSurfaceWithAprox = 0
        ElseIf zp > zhigh Then
            pointaboveSurfaceWithAprox = -1
        Else
            pointaboveSurfaceWithAprox = CInt(Me.pointaboveSurface(xp, yp, zp))
        End If
    End Function
    ''' <summary>
    ''' Ray-casting test along a segment from a reference point, built from the box minimums, to the
    ''' query point. Each triangle crossed strictly between the two ends adds one, and an even count
    ''' returns True while an odd count returns False. A query point lying on a triangle returns
    ''' False at once. The reference point depends only on xmin, ymin and zmin.
    ''' </summary>
    Function pointaboveSurface(ByVal xp As Double, yp As Double, zp As Double) As Boolean
        Dim refpoint = {0.1759954 * xmin, 0.1960758 * ymin, 0.1083234 * zmin}
        Const pi As Double = 3.14159265359
        ' Each reference component that comes out 0, as when its minimum is 0, is replaced by a
        ' fixed non-zero value.
        If refpoint(0) = 0.0 Then
            refpoint(0) = pi
        End If
        If refpoint(1) = 0.0 Then
            refpoint(1) = pi * 3
        End If
        If refpoint(2) = 0.0 Then
            refpoint(2) = pi + 5
        End If
        Dim p = {xp, yp, zp}
        ' ap is the segment direction, so the ray parameter x(0) is 0 at the reference point and 1
        ' at the query point.
        Dim ap = {p(0) - refpoint(0), p(1) - refpoint(1), p(2) - refpoint(2)}
        Dim flag As Integer = 0
        ' need to also include intersections with edges or points
        Dim interfacePoints_n1 As New List(Of surfacePoint)
        Dim interfacePoints_n2 As New List(Of surfacePoint)
        Dim x(2) As Double
        For i = 0 To Me.meshTriangles.Count - 1
            ' x(0) is the ray parameter, and x(1) and x(2) are coordinates along the triangle's
            ' two edges from Point1. A degenerate system gives NaN, which fails every comparison
            ' below, so that triangle is skipped.
            Me.IntersectSurface(i, ap, refpoint, x)
            ' Each doubled '= False' cancels out, because VB evaluates comparisons left to right.
            ' That leaves x(1) >= -tol, x(1) <= 1 + tol, x(2) >= -tol and x(2) <= 1 + tol.
            ' Together with x(1) + x(2) <= 1 + tol this places the hit inside or on the triangle,
            ' so x = (0.4, 0.3, 0.5) passes and counts.
            If (x(1) >= -tolsameele = False) = False And (x(1) <= 1.0 + tolsameele = False) = False AndAlso (x(2) >= -tolsameele = False) = False And (x(2) <= 1.0 + tolsameele = False) = False Then
                If x(1) + x(2) <= 1.0 + tolsameele Then
                    ' Counts only hits after the reference point and more than tol short of the
                    ' query point. A hit at x(0) ≈ 1 means the query point lies on the surface.
                    If x(0) > 0.0 And x(0) < 1.0 - tolsameele Then
                        If Me.OnEdgePreexistingInterfacePoint(x, meshTriangles(i), interfacePoints_n1, interfacePoints_n2) = False Then
                            flag = flag + 1
                        End If
                    ElseIf Math.Abs(x(0) - 1.0) <= tolsameele Then
                        pointaboveSurface = False
                        Exit Function
                    End If
                End If
            End If
        Next
        If flag Mod 2 = 0 Then
            pointaboveSurface = True
        Else
            pointaboveSurface = False
        End If
    End Function
    ''' <summary>
    ''' Same ray count as pointaboveSurface, except that a point lying on a triangle returns True
    ''' instead of False.
    ''' </summary>
    Function pointAboveOrOnSurface(ByVal xp As Double, yp As Double, zp As Double) As Boolean
        Dim refpoint = {0.1759954 * xmin, 0.1960758 * ymin, 0.1083234 * zmin}
        Const pi As Double = 3.14159265359
        If refpoint(0) = 0.0 Then
            refpoint(0) = pi
        End If
        If refpoint(1) = 0.0 Then
            refpoint(1) = pi * 3
        End If
        If refpoint(2) = 0.0 Then
            refpoint(2) = pi + 5
        End If
        Dim p = {xp, yp, zp}
        Dim ap = {p(0) - refpoint(0), p(1) - refpoint(1), p(2) - refpoint(2)}
        Dim flag As Integer = 0
        ' need to also include intersections with edges or points
        Dim interfacePoints_n1 As New List(Of surfacePoint)
        Dim interfacePoints_n2 As New List(Of surfacePoint)
        Dim x(2) As Double
        For i = 0 To Me.meshTriangles.Count - 1
            Me.IntersectSurface(i, ap, refpoint, x)
            If (x(1) >= -tolsameele = False) = False And (x(1) <= 1.0 + tolsameele = False) = False AndAlso (x(2) >= -tolsameele = False) = False And (x(2) <= 1.0 + tolsameele = False) = False Then
                If x(1) + x(2) <= 1.0 + tolsameele Then
                    If x(0) > 0.0 And x(0) < 1.0 - tolsameele Then
                        If Me.OnEdgePreexistingInterfacePoint(x, meshTriangles(i), interfacePoints_n1, interfacePoints_n2) = False Then
                            flag = flag + 1
                        End If
                    ElseIf Math.Abs(x(0) - 1.0) <= tolsameele Then
                        pointAboveOrOnSurface = True
                        Exit Function
                    End If
                End If
            End If
        Next
        If flag Mod 2 = 0 Then
            pointAboveOrOnSurface = True
        Else
            pointAboveOrOnSurface = False
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as any triangle contains the point according to withinTriangle, and an
    ''' empty mesh gives False.
    ''' </summary>
    Function pointOnSurface(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(x, y, z) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' As pointOnSurface, but skips triangles on the box side and bottom faces.
    ''' </summary>
    Function pointOnSurface_exclBoundaries(ByRef x As Double, ByRef y As Double, ByRef z As Double)
        For i = 0 To meshTriangles.Count - 1
            If IsBoundary(meshTriangles(i)) = False Then
                If meshTriangles(i).withinTriangle(x, y, z) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Classifies a hit by the edge it lies on: x(1) ≈ 0 is edge Point1-Point3, x(2) ≈ 0 is
    ''' Point1-Point2, and x(1) + x(2) ≈ 1 is Point2-Point3. It returns True if that edge is already
    ''' listed in either direction, and otherwise records it and returns False. A hit off every edge
    ''' returns False, and since only the first matching branch runs, a hit at a vertex is filed
    ''' under one edge.
    ''' </summary>
    Function OnEdgePreexistingInterfacePoint(ByRef x() As Double, ByRef triangle As surfaceTriangle, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean
        'check v1 - v0
        If Math.Abs(x(1)) <= tolsameele Then
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point3, oe_n1, oe_n2) Then
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point1, oe_n1, oe_n2) Then
                Return True
            Else
                oe_n1.Add(triangle.Point1)
                oe_n2.Add(triangle.Point3)
            End If
        ElseIf Math.Abs(x(2)) <= tolsameele Then
            If PreexistingEdgeNodesOnList(triangle.Point1, triangle.Point2, oe_n1, oe_n2) Then
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point1, oe_n1, oe_n2) Then
                Return True
            Else
                oe_n1.Add(triangle.Point1)
                oe_n2.Add(triangle.Point2)
            End If
        ElseIf Math.Abs(x(1) + x(2) - 1.0) <= tolsameele Then
            If PreexistingEdgeNodesOnList(triangle.Point2, triangle.Point3, oe_n1, oe_n2) Then
                Return True
            ElseIf PreexistingEdgeNodesOnList(triangle.Point3, triangle.Point2, oe_n1, oe_n2) Then
                Return True
            Else
                oe_n1.Add(triangle.Point2)
                oe_n2.Add(triangle.Point3)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Looks for the ordered pair (pi, pj) at the same index of the two lists, using exact
    ''' coordinate equality. When no pair matches, the function ends without Return and yields
    ''' False, the Boolean default.
    ''' </summary>
    Function PreexistingEdgeNodesOnList(ByRef pi As surfacePoint, ByRef pj As surfacePoint, ByRef oe_n1 As List(Of surfacePoint), ByRef oe_n2 As List(Of surfacePoint)) As Boolean
        For i = 0 To oe_n1.Count - 1
            If oe_n1(i).X = pi.X Then
                If oe_n1(i).Y = pi.Y Then
                    If oe_n1(i).Z = pi.Z Then
                        If oe_n2(i).X = pj.X Then
                            If oe_n2(i).Y = pj.Y Then
                                If oe_n2(i).Z = pj.Z Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Solves A x = b, where the segment la + x(0) lab meets the triangle at Point1 + x(1)(Point2 -
    ''' Point1) + x(2)(Point3 - Point1). The columns of A hold -lab and the two edges, and b holds
    ''' la - Point1. A zero determinant, from a segment parallel to the triangle or a degenerate
    ''' triangle, sets x to NaN.
    ''' </summary>
    Sub IntersectSurface(ByRef id As Integer, ByRef lab() As Double, ByRef la() As Double, ByRef x() As Double)

        Dim A(2, 2) As Double
        A(0, 0) = -lab(0)
        A(1, 0) = -lab(1)
        A(2, 0) = -lab(2)
        A(0, 1) = meshTriangles(id).Point2.X - meshTriangles(id).Point1.X
        A(1, 1) = meshTriangles(id).Point2.Y - meshTriangles(id).Point1.Y
        A(2, 1) = meshTriangles(id).Point2.Z - meshTriangles(id).Point1.Z
        A(0, 2) = meshTriangles(id).Point3.X - meshTriangles(id).Point1.X
        A(1, 2) = meshTriangles(id).Point3.Y - meshTriangles(id).Point1.Y
        A(2, 2) = meshTriangles(id).Point3.Z - meshTriangles(id).Point1.Z
        If VectorMath.det3x3(A) <> 0.0 Then
            Dim b(2) As Double
            b(0) = la(0) - meshTriangles(id).Point1.X
            b(1) = la(1) - meshTriangles(id).Point1.Y
            b(2) = la(2) - meshTriangles(id).Point1.Z
            x = VectorMath.solve3x3(A, b)
        Else
            x = New Double() {Double.NaN, Double.NaN, Double.NaN}
        End If
    End Sub
    ''' <summary>
    ''' Interpolates z on the first non-boundary triangle whose horizontal projection contains (xp,
    ''' yp). When none does, zp comes back unchanged, so zp serves as the fallback elevation.
    ''' </summary>
    Function SurfaceElevationAtHorPoint(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Double
        For i = 0 To meshTriangles.Count - 1
            If IsBoundary(meshTriangles(i)) = False Then
                If meshTriangles(i).withinTriangleHor(xp, yp) Then
                    SurfaceElevationAtHorPoint = meshTriangles(i).getZfromXY(xp, yp)
                    Exit Function
                End If
            End If
        Next
        SurfaceElevationAtHorPoint = zp
    End Function
    ''' <summary>
    ''' Builds unshared buffers for the non-boundary triangles. Each triangle gets nine floats for
    ''' vertices, nine for normals and nine for colors, plus three sequential indices. cpos is added
    ''' to each z to lift the surface. The buffer sizes come from nonboundarycount, which must match
    ''' the IsBoundary count over the same meshTriangles.
    ''' </summary>
    Sub updateGraphics(ByRef color As System.Drawing.Color, ByRef cpos As Single)
        Dim surfacegraphic As New GraphicsObjectInt
        Dim nT As Integer = Me.nonboundarycount
        ReDim surfacegraphic.vertices(9 * nT - 1)
        ReDim surfacegraphic.normals(9 * nT - 1)
        ReDim surfacegraphic.colors(9 * nT - 1)
        ReDim surfacegraphic.indices(3 * nT - 1)
        Dim cnt As Integer = 0
        For i = 0 To meshTriangles.Count - 1
            If IsBoundary(meshTriangles(i)) = False Then
                surfacegraphic.vertices(9 * cnt) = meshTriangles(i).Point1.X
                surfacegraphic.vertices(9 * cnt + 1) = meshTriangles(i).Point1.Y
                surfacegraphic.vertices(9 * cnt + 2) = meshTriangles(i).Point1.Z + cpos

                surfacegraphic.vertices(9 * cnt + 3) = meshTriangles(i).Point2.X
                surfacegraphic.vertices(9 * cnt + 4) = meshTriangles(i).Point2.Y
                surfacegraphic.vertices(9 * cnt + 5) = meshTriangles(i).Point2.Z + cpos

                surfacegraphic.vertices(9 * cnt + 6) = meshTriangles(i).Point3.X
                surfacegraphic.vertices(9 * cnt + 7) = meshTriangles(i).Point3.Y
                surfacegraphic.vertices(9 * cnt + 8) = meshTriangles(i).Point3.Z + cpos
                Dim nx As Single
                Dim ny As Single
                Dim nz As Single
                meshTriangles(i).normal(nx, ny, nz)
                ' The face normal is repeated for all three vertices, so each triangle is shaded
                ' flat.
                surfacegraphic.normals(9 * cnt) = nx
                surfacegraphic.normals(9 * cnt + 1) = ny
                surfacegraphic.normals(9 * cnt + 2) = nz

                surfacegraphic.normals(9 * cnt + 3) = nx
                surfacegraphic.normals(9 * cnt + 4) = ny
                surfacegraphic.normals(9 * cnt + 5) = nz

                surfacegraphic.normals(9 * cnt + 6) = nx
                surfacegraphic.normals(9 * cnt + 7) = ny
                surfacegraphic.normals(9 * cnt + 8) = nz

                ' Color channels are scaled from 0-255 to 0-1.
                surfacegraphic.colors(9 * cnt) = color.R / 255
                surfacegraphic.colors(9 * cnt + 1) = color.G / 255
                surfacegraphic.colors(9 * cnt + 2) = color.B / 255

                surfacegraphic.colors(9 * cnt + 3) = color.R / 255
                surfacegraphic.colors(9 * cnt + 4) = color.G / 255
                surfacegraphic.colors(9 * cnt + 5) = color.B / 255

                surfacegraphic.colors(9 * cnt + 6) = color.R / 255
                surfacegraphic.colors(9 * cnt + 7) = color.G / 255
                surfacegraphic.colors(9 * cnt + 8) = color.B / 255

                surfacegraphic.indices(3 * cnt) = 3 * cnt
                surfacegraphic.indices(3 * cnt + 1) = 3 * cnt + 1
                surfacegraphic.indices(3 * cnt + 2) = 3 * cnt + 2
                cnt = cnt + 1
            End If
        Next
        'wire
        Dim nR As Integer = 4
        Dim nR2 As Integer = 4

        For i = 0 To Me.ExcavationsBackfills.Count - 1
            If ExcavationsBackfills(i).IgnoreExc_sameZ = False Then
                nR = nR + 2 * (Me.ExcavationsBackfills(i).XInitial.Count)
                nR2 = nR2 + 3 * (Me.ExcavationsBackfills(i).XInitial.Count)
            End If
        Next
        ReDim surfacegraphic.Wirevertices(3 * nR - 1)
        ReDim surfacegraphic.Wirecolors(3 * nR - 1)
        ReDim surfacegraphic.Wireindices(2 * nR2 - 1)
        ' Box outline at BaseElevation. The four corners run (xmin, ymin), (xmin, ymax), (xmax,
        ' ymax), (xmax, ymin), and the index pair 3-0 closes the outline.
        surfacegraphic.Wirevertices(0) = xmin
        surfacegraphic.Wirevertices(1) = ymin
        surfacegraphic.Wirevertices(2) = BaseElevation + cpos

        surfacegraphic.Wirevertices(3) = xmin
        surfacegraphic.Wirevertices(4) = ymax
        surfacegraphic.Wirevertices(5) = BaseElevation + cpos

        surfacegraphic.Wirevertices(6) = xmax
        surfacegraphic.Wirevertices(7) = ymax
        surfacegraphic.Wirevertices(8) = BaseElevation + cpos

        surfacegraphic.Wirevertices(9) = xmax
        surfacegraphic.Wirevertices(10) = ymin
        surfacegraphic.Wirevertices(11) = BaseElevation + cpos

        surfacegraphic.Wireindices(0) = 0
        surfacegraphic.Wireindices(1) = 1

        surfacegraphic.Wireindices(2) = 1
        surfacegraphic.Wireindices(3) = 2

        surfacegraphic.Wireindices(4) = 2
        surfacegraphic.Wireindices(5) = 3

        surfacegraphic.Wireindices(6) = 3
        surfacegraphic.Wireindices(7) = 0
        cnt = 4
        Dim cnt2 As Integer = 4
        ' For each active perimeter of n points, vertices cnt to cnt+n-1 form the initial ring and
        ' cnt+n to cnt+2n-1 the final ring. Segments join consecutive points of each ring, close
        ' each ring, and link initial point j to final point j for j from 0 to n - 2. The first
        ' perimeter with n = 4 uses vertices 4 to 11 and segment slots from 4, and the next
        ' perimeter starts at slot 16.
        For i = 0 To Me.ExcavationsBackfills.Count - 1
            If Me.ExcavationsBackfills(i).IgnoreExc_sameZ = False Then
                For j = 0 To Me.ExcavationsBackfills(i).XInitial.Count - 1
                    surfacegraphic.Wirevertices(3 * (cnt + j) + 0) = ExcavationsBackfills(i).XInitial(j)
                    surfacegraphic.Wirevertices(3 * (cnt + j) + 1) = ExcavationsBackfills(i).YInitial(j)
                    surfacegraphic.Wirevertices(3 * (cnt + j) + 2) = ExcavationsBackfills(i).ZInitial(j) + cpos
                Next
                For j = 0 To Me.ExcavationsBackfills(i).XInitial.Count - 1
                    surfacegraphic.Wirevertices(3 * (cnt + Me.ExcavationsBackfills(i).XInitial.Count + j) + 0) = ExcavationsBackfills(i).XFinal(j)
                    surfacegraphic.Wirevertices(3 * (cnt + Me.ExcavationsBackfills(i).XInitial.Count + j) + 1) = ExcavationsBackfills(i).YFinal(j)
                    surfacegraphic.Wirevertices(3 * (cnt + Me.ExcavationsBackfills(i).XInitial.Count + j) + 2) = ExcavationsBackfills(i).ZFinal(j) + cpos
                Next
                For j = 0 To Me.ExcavationsBackfills(i).XInitial.Count - 2
                    surfacegraphic.Wireindices(2 * (cnt2 + j) + 0) = cnt + j
                    surfacegraphic.Wireindices(2 * (cnt2 + j) + 1) = cnt + j + 1
                Next
                surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count - 1) + 0) = cnt
                surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count - 1) + 1) = cnt + Me.ExcavationsBackfills(i).XInitial.Count - 1

                For j = 0 To Me.ExcavationsBackfills(i).XInitial.Count - 2
                    surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count + j) + 0) = cnt + Me.ExcavationsBackfills(i).XInitial.Count + j
                    surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count + j) + 1) = cnt + Me.ExcavationsBackfills(i).XInitial.Count + j + 1
                Next
                surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count + Me.ExcavationsBackfills(i).XInitial.Count - 1) + 0) = cnt + Me.ExcavationsBackfills(i).XInitial.Count
                surfacegraphic.Wireindices(2 * (cnt2 + Me.ExcavationsBackfills(i).XInitial.Count + Me.ExcavationsBackfills(i).XInitial.Count - 1) + 1) = cnt + Me.ExcavationsBackfills(i).XInitial.Count + Me.ExcavationsBackfills(i).XInitial.Count - 1

                For j = 0 To Me.ExcavationsBackfills(i).XInitial.Count - 2
                    surfacegraphic.Wireindices(2 * (cnt2 + 2 * Me.ExcavationsBackfills(i).XInitial.Count + j) + 0) = cnt + j
                    surfacegraphic.Wireindices(2 * (cnt2 + 2 * Me.ExcavationsBackfills(i).XInitial.Count + j) + 1) = cnt + Me.ExcavationsBackfills(i).XInitial.Count + j
                Next
                cnt = cnt + 2 * Me.ExcavationsBackfills(i).XInitial.Count
                cnt2 = cnt2 + 3 * Me.ExcavationsBackfills(i).XInitial.Count
            End If
        Next
        surfGRaphics = surfacegraphic
    End Sub
    ''' <summary>
    ''' Builds buffers for every triangle, boundary faces included, colored LightGoldenrodYellow and
    ''' lifted by 0.2, with a wire of each triangle's three edges. Sizes come from
    ''' meshTriangles.Count, so CalcNonBoundaries is not needed first.
    ''' </summary>
    Sub updateGraphicsTriangles()
        Dim surfacegraphic As New GraphicsObjectInt
        Dim nT As Integer = meshTriangles.Count
        ReDim surfacegraphic.vertices(9 * nT - 1)
        ReDim surfacegraphic.normals(9 * nT - 1)
        ReDim surfacegraphic.colors(9 * nT - 1)
        ReDim surfacegraphic.indices(3 * nT - 1)
        Dim color As Color = Color.LightGoldenrodYellow
        Dim cpos As Single = 0.2
        Dim cnt As Integer = 0
        For i = 0 To meshTriangles.Count - 1
            surfacegraphic.vertices(9 * cnt) = meshTriangles(i).Point1.X
            surfacegraphic.vertices(9 * cnt + 1) = meshTriangles(i).Point1.Y
            surfacegraphic.vertices(9 * cnt + 2) = meshTriangles(i).Point1.Z + cpos

            surfacegraphic.vertices(9 * cnt + 3) = meshTriangles(i).Point2.X
            surfacegraphic.vertices(9 * cnt + 4) = meshTriangles(i).Point2.Y
            surfacegraphic.vertices(9 * cnt + 5) = meshTriangles(i).Point2.Z + cpos

            surfacegraphic.vertices(9 * cnt + 6) = meshTriangles(i).Point3.X
            surfacegraphic.vertices(9 * cnt + 7) = meshTriangles(i).Point3.Y
            surfacegraphic.vertices(9 * cnt + 8) = meshTriangles(i).Point3.Z + cpos
            Dim nx As Single
            Dim ny As Single
            Dim nz As Single
            meshTriangles(i).normal(nx, ny, nz)
            surfacegraphic.normals(9 * cnt) = nx
            surfacegraphic.normals(9 * cnt + 1) = ny
            surfacegraphic.normals(9 * cnt + 2) = nz

            surfacegraphic.normals(9 * cnt + 3) = nx
            surfacegraphic.normals(9 * cnt + 4) = ny
            surfacegraphic.normals(9 * cnt + 5) = nz

            surfacegraphic.normals(9 * cnt + 6) = nx
            surfacegraphic.normals(9 * cnt + 7) = ny
            surfacegraphic.normals(9 * cnt + 8) = nz

            surfacegraphic.colors(9 * cnt) = color.R / 255
            surfacegraphic.colors(9 * cnt + 1) = color.G / 255
            surfacegraphic.colors(9 * cnt + 2) = color.B / 255

            surfacegraphic.colors(9 * cnt + 3) = color.R / 255
            surfacegraphic.colors(9 * cnt + 4) = color.G / 255
            surfacegraphic.colors(9 * cnt + 5) = color.B / 255

            surfacegraphic.colors(9 * cnt + 6) = color.R / 255
            surfacegraphic.colors(9 * cnt + 7) = color.G / 255
            surfacegraphic.colors(9 * cnt + 8) = color.B / 255

            surfacegraphic.indices(3 * cnt) = 3 * cnt
            surfacegraphic.indices(3 * cnt + 1) = 3 * cnt + 1
            surfacegraphic.indices(3 * cnt + 2) = 3 * cnt + 2
            cnt = cnt + 1
        Next
        'wire
        surfacegraphic.Wirevertices = surfacegraphic.vertices
        ReDim surfacegraphic.Wirecolors(9 * nT - 1)
        ReDim surfacegraphic.Wireindices(6 * nT - 1)
        cnt = 0
        For i = 0 To meshTriangles.Count - 1
            surfacegraphic.Wireindices(6 * cnt) = 3 * cnt
            surfacegraphic.Wireindices(6 * cnt + 1) = 3 * cnt + 1

            surfacegraphic.Wireindices(6 * cnt + 2) = 3 * cnt + 1
            surfacegraphic.Wireindices(6 * cnt + 3) = 3 * cnt + 2

            surfacegraphic.Wireindices(6 * cnt + 4) = 3 * cnt + 2
            surfacegraphic.Wireindices(6 * cnt + 5) = 3 * cnt


            cnt = cnt + 1
        Next
        surfGRaphics = surfacegraphic
    End Sub
    ''' <summary>
    ''' Draws the last built buffers with rendering style 1, the wire first and then the lit faces.
    ''' Does nothing before an update method has run.
    ''' </summary>
    Sub renderGraphics()
        If IsNothing(surfGRaphics) = False Then
            surfGRaphics.renderingStyle = 1
            surfGRaphics.drawWire()
            surfGRaphics.drawGraphicsLight()
        End If
    End Sub
    ''' <summary>
    ''' Same as renderGraphics, but draws the faces at opacity 0.17.
    ''' </summary>
    Sub renderGraphicsOpacity()
        If IsNothing(surfGRaphics) = False Then
            surfGRaphics.renderingStyle = 1
            surfGRaphics.drawWire()
            surfGRaphics.drawGraphicsOpacity(0.17)
        End If
    End Sub
End Class
