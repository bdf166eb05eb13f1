Partial Friend Class FeModelImporter

    ''' <summary>
    ''' Keeps an ordered ring of slabs in Items. Connections are made between neighbours by list
    ''' position, and the last slab can be closed back to the first. AddConnectionsToNextRing pairs
    ''' each slab with the slab at the same index in another ring, so both rings must be listed in
    ''' matching order.
    ''' </summary>
    Public Class RingItemSet
        Public Items As New List(Of HelixPile.FEslab3D)
        ''' <summary>
        ''' Links Items(i) to Items(i + 1) from startindex onward; with four items and startindex 0
        ''' this gives 0-1, 1-2 and 2-3, and CloseModels adds 3-0. For an open ring that starts past
        ''' index 0, the earlier slabs (0 to startindex - 1) that share an edge with the start or
        ''' last slab are found geometrically and linked from the start slab, unless
        ''' nohingefirstlastconnection is set.
        ''' </summary>
        Sub AddConnectionsFromStartToClose(Optional CloseModels As Boolean = True, Optional startindex As Integer = 0, Optional nohingefirstlastconnection As Boolean = False)
            ' Links inside a ring use zero tolerance; links between rings use 0.1.
            Dim tolerance As Double = 0.0
            Dim endli As Integer = Me.Items.Count - 1
            ' The bound Count - 2 keeps i + 1 in range, so a single item gets no neighbour links.
            For i = startindex To Items.Count - 2
                Items(i).addSlabToSlabConnection(Items(i + 1).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
            Next
            ' Closing reads Items(endli), so it needs at least one item; with exactly one item the
            ' slab is linked to itself.
            If CloseModels Then
                Items(endli).addSlabToSlabConnection(Items(0).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
            End If
            ' Runs only for an open ring started after the first slab; for startindex 0 the search
            ' range 0 to startindex - 1 would be empty.
            If CloseModels = False AndAlso (nohingefirstlastconnection = False And startindex > 0) Then

                'get the set of connected codes between only the two slabs
                If startindex = endli Then
                    Dim connectedtoSi = FEslabConnectedIndexes(startindex, 0, startindex - 1)
                    For Each co In connectedtoSi
                        Items(startindex).addSlabToSlabConnection(Items(co).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
                    Next
                Else
                    Dim connectedtoSi = FEslabConnectedIndexes(startindex, 0, startindex - 1)
                    For Each co In connectedtoSi
                        Items(startindex).addSlabToSlabConnection(Items(co).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
                    Next
                    ' Finds the slabs in 0 to startindex - 1 that share an edge with the last
                    ' item; each one found is linked from Items(startindex).
                    Dim connectedtoend = FEslabConnectedIndexes(endli, 0, startindex - 1)
                    For Each co In connectedtoend
                        Items(startindex).addSlabToSlabConnection(Items(co).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Counts coincident perimeter points over every pair (i, j) and answers True only for
        ''' exactly two, which is one shared edge. One match (a shared corner), three or more
        ''' matches, or a repeated coincident point all give False. Y values are read with the
        ''' indexes taken from PerimeterX, so PerimeterY must be at least as long.
        ''' </summary>
        Function FEslabsShareTwoNodes(ByRef firstslab As HelixPile.FEslab3D, ByRef secondslab As HelixPile.FEslab3D) As Boolean
            Dim share As Integer = 0
            Dim numdig As Integer = 6
            For i = 0 To firstslab.PerimeterX.GetUpperBound(0)
                For j = 0 To secondslab.PerimeterX.GetUpperBound(0)
                    ' Rounding to 6 decimals lets 1.0000004 and 0.9999996 both compare as 1.0, but
                    ' values on either side of a rounding boundary, such as 1.0000005 and
                    ' 1.0000004, still differ.
                    If Math.Round(firstslab.PerimeterX(i), numdig) = Math.Round(secondslab.PerimeterX(j), numdig) AndAlso
                    Math.Round(firstslab.PerimeterY(i), numdig) = Math.Round(secondslab.PerimeterY(j), numdig) Then
                        share += 1
                    End If
                Next
            Next
            If share = 2 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns the indexes in Startsearching..endsearching (inclusive) whose slab shares an
        ''' edge with Items(firstslabindex), skipping the slab itself. The list is empty when
        ''' endsearching is below Startsearching.
        ''' </summary>
        Function FEslabConnectedIndexes(ByRef firstslabindex As Integer, ByRef Startsearching As Integer, ByRef endsearching As Integer) As List(Of Integer)
            Dim connected As New List(Of Integer)
            For i = Startsearching To endsearching
                If firstslabindex <> i Then
                    If FEslabsShareTwoNodes(Items(firstslabindex), Items(i)) = True Then
                        connected.Add(i)
                    End If
                End If
            Next
            Return connected
        End Function
        ''' <summary>
        ''' Pairs slabs by position: Items(i) links to nextringslabs.Items(i). The next ring needs
        ''' at least as many items, and any extra slabs there stay unlinked by this call.
        ''' </summary>
        Sub AddConnectionsToNextRing(ByRef nextringslabs As RingItemSet)
            ' This tolerance is looser than the one used for links inside a ring.
            Dim tolerance As Double = 0.1
            For i = 0 To Items.Count - 1
                Items(i).addSlabToSlabConnection(nextringslabs.Items(i).tag, 2, 0.0, 0.0, 0.0, tolerance, tolerance, tolerance)
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Writes one PHASE line for phase C. Undrained layers end in TERM with Term's text and pass
    ''' withRayleigh True; withBenz is True only for FemModelIndex 1, and any index other than 0 or
    ''' 1 writes nothing. Drained layers pass False, False and end with " /". For C = 3 and Term =
    ''' 0.5, an undrained line ends "TERM 0.5", with the decimal separator of the current culture
    ''' because &amp; converts the number with CStr.
    ''' </summary>
    Public Shared Sub HandleNorSandModel(C As Integer, F As Integer, objw As IO.StreamWriter, Term As Double, ByRef FEModel As EarthPressure.SoilLayer2)
        If FEModel.IsUndrained Then
            If FEModel.FemModelIndex = 1 Then
                objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatNSParameters(FEModel, True, True) & " TERM " & Term)
            ElseIf FEModel.FemModelIndex = 0 Then
                objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatNSParameters(FEModel, True, False) & " TERM " & Term)
            End If
        Else
            objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatNSParameters(FEModel, False, False) & " /")
        End If
    End Sub


    ''' <summary>
    ''' Uses the same branching as HandleNorSandModel, with the parameter text taken from
    ''' FormatCombinedParameters.
    ''' </summary>
    Public Shared Sub HandleCombinedModel(C As Integer, F As Integer, objw As IO.StreamWriter, Term As Double, ByRef FEModel As EarthPressure.SoilLayer2)
        If FEModel.IsUndrained Then
            If FEModel.FemModelIndex = 1 Then
                objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatCombinedParameters(FEModel, True, True) & " TERM " & Term)
            ElseIf FEModel.FemModelIndex = 0 Then
                objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatCombinedParameters(FEModel, True, False) & " TERM " & Term)
            End If
        Else
            objw.WriteLine("PHASE " & C & ",SET DYNAMIC MODEL ACTIVE HORIZONTAL VERTICAL BOUNDARIES ABSORBENT " & FormatCombinedParameters(FEModel, False, False) & " /")
        End If
    End Sub
    Public Shared Function FormatBSParameters(parameters As EarthPressure.SoilLayer2, withRayleigh As Boolean, withBenz As Boolean) As String

    End Function
    Public Shared Function FormatNSParameters(parameters As EarthPressure.SoilLayer2, withRayleigh As Boolean, withBenz As Boolean) As String
    End Function
    Public Shared Function FormatCombinedParameters(parameters As EarthPressure.SoilLayer2, withRayleigh As Boolean, withBenz As Boolean) As String
    End Function


    Private _pendingValue As Double
    Friend Project As CountryLookup.ProjectModel
    Public YMax As Double
    Public Const ArgSlotFifteen As Integer = 15
    Public Const ArgSlotSixteen As Integer = 16
    Public Const ArgSlotSeventeen As Integer = 17

End Class

''' <summary>
''' Axis-aligned box spanned by the corners (x1, y1, z1) and (x2, y2, z2). The corners need not be
''' ordered: getTopBottomForXY takes the max and min, and the mesh uses the corners as given.
''' </summary>
Public Class FEboxvolume3D
    Inherits FEvolume3D

    Public x1 As Double
    Public y1 As Double
    Public z1 As Double
    Public x2 As Double
    Public y2 As Double
    Public z2 As Double

    ''' <summary>
    ''' The fields are set first because createLocationMesh reads them to build the triangles.
    ''' </summary>
    Sub New(ByRef x1 As Double, ByRef y1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef z2 As Double)
        Me.x1 = x1
        Me.x2 = x2
        Me.y1 = y1
        Me.y2 = y2
        Me.z1 = z1
        Me.z2 = z2
        Me.createLocationMesh()
        Me.calculateMinMaxCord()
    End Sub


    ''' <summary>
    ''' Ignores x and y, so every point gets the same top and bottom; for example, z1 = -5 and z2 =
    ''' 2 give ztop 2 and zbot -5.
    ''' </summary>
    Public Overrides Sub getTopBottomForXY(ByRef x As Double, ByRef y As Double, ByRef ztop As Double, ByRef zbot As Double)

        ztop = Math.Max(Me.z1, Me.z2)
        zbot = Math.Min(Me.z1, Me.z2)

    End Sub



    ''' <summary>
    ''' Rebuilds twelve triangles, two per rectangular face, with each face split along one
    ''' diagonal. Clearing first keeps repeated calls from stacking duplicates.
    ''' </summary>
    Public Sub createLocationMesh()

        'x1,y1,z1(x1,y1,z1)-(x2,y1,z1)-(x2,y2,z1)-(x1,y2,z1) bottom 2 triangles x,y in z1, 
        'top x,y  in top z2 2 triangles
        'x1,y1 faces from z1 to z2
        'x1,y2
        'x2,y1
        'x2,y2

        Me.meshTriangles.Clear()
        ' The first four triangles form the bottom face at z1 and the top face at z2.
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z1)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z1), New surfacePoint(0, Me.x1, Me.y2, Me.z1)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z2), New surfacePoint(0, Me.x2, Me.y1, Me.z2), New surfacePoint(0, Me.x2, Me.y2, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z2), New surfacePoint(0, Me.x2, Me.y2, Me.z2), New surfacePoint(0, Me.x1, Me.y2, Me.z2)))

        ' Side faces at x = x1 and x = x2, spanning z1 to z2.
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x1, Me.y1, Me.z2), New surfacePoint(0, Me.x1, Me.y2, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x1, Me.y2, Me.z2), New surfacePoint(0, Me.x1, Me.y2, Me.z1)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x2, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y1, Me.z2), New surfacePoint(0, Me.x2, Me.y2, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x2, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z2), New surfacePoint(0, Me.x2, Me.y2, Me.z1)))
        ' Side faces at y = y1 and y = y2.
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y1, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y1, Me.z1), New surfacePoint(0, Me.x2, Me.y1, Me.z2), New surfacePoint(0, Me.x1, Me.y1, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y2, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z2)))
        Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Me.x1, Me.y2, Me.z1), New surfacePoint(0, Me.x2, Me.y2, Me.z2), New surfacePoint(0, Me.x1, Me.y2, Me.z2)))


    End Sub
    ''' <summary>
    ''' Adds only the two horizontal faces to the shared mesh and never adds the side faces. A face
    ''' is skipped when its z equals Mesh3D.zf or Mesh3D.zi exactly.
    ''' </summary>
    Public Overrides Sub AddMesh(ByRef Mesh3D As Gmsh3D)


        If (Me.z1 = Mesh3D.zf) = False And (Me.z1 = Mesh3D.zi) = False Then
            Mesh3D.addplanarsurface(Me.x1, Me.y1, Me.z1, Me.x2, Me.y1, Me.z1, Me.x2, Me.y2, Me.z1, Me.x1, Me.y2, Me.z1)
        End If

        If (Me.z2 = Mesh3D.zf) = False And (Me.z2 = Mesh3D.zi) = False Then
            Mesh3D.addplanarsurface(Me.x1, Me.y1, Me.z2, Me.x2, Me.y1, Me.z2, Me.x2, Me.y2, z2, Me.x1, Me.y2, Me.z2)
        End If
    End Sub

    ''' <summary>
    ''' Flattens meshTriangles into unindexed buffers of nine floats per triangle (three vertices
    ''' times x, y, z), so 12 triangles give 108 vertex floats and 36 indices. Each vertex repeats
    ''' its triangle's normal, so shading is flat per face. Colours are scaled from 0-255 to 0-1, so
    ''' R = 128 gives about 0.502.
    ''' </summary>
    Public Sub updateGraphicsTriangles(ByRef color As Drawing.Color)
        Dim GraphicsObjectInt As New GraphicsObjectInt
        Dim NumTriangles = Me.meshTriangles.Count
        ReDim GraphicsObjectInt.vertices(9 * NumTriangles - 1)
        ReDim GraphicsObjectInt.normals(9 * NumTriangles - 1)
        ReDim GraphicsObjectInt.colors(9 * NumTriangles - 1)
        'original pyramid3d used unsigned integers but not GraphicsObjectInt
        ReDim GraphicsObjectInt.indices(3 * NumTriangles - 1)
        Dim ind = 0
        For i = 0 To Me.meshTriangles.Count - 1

            GraphicsObjectInt.vertices(9 * ind + 0) = Me.meshTriangles(i).Point1.X
            GraphicsObjectInt.vertices(9 * ind + 1) = Me.meshTriangles(i).Point1.Y
            GraphicsObjectInt.vertices(9 * ind + 2) = Me.meshTriangles(i).Point1.Z

            GraphicsObjectInt.vertices(9 * ind + 3) = Me.meshTriangles(i).Point2.X
            GraphicsObjectInt.vertices(9 * ind + 4) = Me.meshTriangles(i).Point2.Y
            GraphicsObjectInt.vertices(9 * ind + 5) = Me.meshTriangles(i).Point2.Z

            GraphicsObjectInt.vertices(9 * ind + 6) = Me.meshTriangles(i).Point3.X
            GraphicsObjectInt.vertices(9 * ind + 7) = Me.meshTriangles(i).Point3.Y
            GraphicsObjectInt.vertices(9 * ind + 8) = Me.meshTriangles(i).Point3.Z
            Dim normslice As Single
            Dim normslice2 As Single
            Dim normslice3 As Single
            Me.meshTriangles(i).normal(normslice, normslice2, normslice3)
            GraphicsObjectInt.normals(9 * ind + 0) = normslice
            GraphicsObjectInt.normals(9 * ind + 1) = normslice2
            GraphicsObjectInt.normals(9 * ind + 2) = normslice3

            GraphicsObjectInt.normals(9 * ind + 3) = normslice
            GraphicsObjectInt.normals(9 * ind + 4) = normslice2
            GraphicsObjectInt.normals(9 * ind + 5) = normslice3

            GraphicsObjectInt.normals(9 * ind + 6) = normslice
            GraphicsObjectInt.normals(9 * ind + 7) = normslice2
            GraphicsObjectInt.normals(9 * ind + 8) = normslice3


            GraphicsObjectInt.colors(9 * ind + 0) = color.R / 255
            GraphicsObjectInt.colors(9 * ind + 1) = color.G / 255
            GraphicsObjectInt.colors(9 * ind + 2) = color.B / 255

            GraphicsObjectInt.colors(9 * ind + 3) = color.R / 255
            GraphicsObjectInt.colors(9 * ind + 4) = color.G / 255
            GraphicsObjectInt.colors(9 * ind + 5) = color.B / 255

            GraphicsObjectInt.colors(9 * ind + 6) = color.R / 255
            GraphicsObjectInt.colors(9 * ind + 7) = color.G / 255
            GraphicsObjectInt.colors(9 * ind + 8) = color.B / 255
            '3 edges 3 vertices each 3 index  
            GraphicsObjectInt.indices(3 * ind) = 3 * ind
            GraphicsObjectInt.indices(3 * ind + 1) = 3 * ind + 1
            GraphicsObjectInt.indices(3 * ind + 2) = 3 * ind + 2

            ind = ind + 1
        Next
        ' Assigning an array shares it, so the wire vertices and solid vertices are the same
        ' storage.
        GraphicsObjectInt.Wirevertices = GraphicsObjectInt.vertices

        ReDim GraphicsObjectInt.Wirecolors(9 * NumTriangles - 1)
        'original pyramid3d used unsigned integers but not GraphicsObjectInt
        ReDim GraphicsObjectInt.Wireindices(6 * NumTriangles - 1)
        ind = 0
        For i = 0 To Me.meshTriangles.Count - 1
            'triangle wire has 3 edges 
            GraphicsObjectInt.Wireindices(6 * ind) = 3 * ind
            GraphicsObjectInt.Wireindices(6 * ind + 1) = 3 * ind + 1

            GraphicsObjectInt.Wireindices(6 * ind + 2) = 3 * ind + 1
            GraphicsObjectInt.Wireindices(6 * ind + 3) = 3 * ind + 2

            GraphicsObjectInt.Wireindices(6 * ind + 4) = 3 * ind + 2
            GraphicsObjectInt.Wireindices(6 * ind + 5) = 3 * ind
            ind = ind + 1
        Next
        ' Replaces any earlier graphics object; renderGraphics draws from this one.
        Me.graphics3D = GraphicsObjectInt
    End Sub
    ''' <summary>
    ''' Draws the wire outline, then the faces at opacity 0.3, using the graphics3D object that
    ''' updateGraphicsTriangles assigns.
    ''' </summary>
    Public Overrides Sub renderGraphics()

        Me.graphics3D.renderingStyle = 1
        Me.graphics3D.drawWire()
        Me.graphics3D.drawGraphicsOpacity(0.3)
    End Sub

End Class

''' <summary>
''' Volume extruded between an initial polygon (Xi, Yi, Zi) and a final polygon (Xf, Yf, Zf). Its
''' display triangles come from running the mesher on this one shape, while AddMesh hands the same
''' shape to a shared mesh.
''' </summary>
Public Class FEexcavationVolume3D
    Inherits FEvolume3D
    Public tag As String
    Public isActive() As Boolean
    Public Xi() As Double
    Public Yi() As Double
    Public Zi() As Double
    Public Xf() As Double
    Public Yf() As Double
    Public Zf() As Double

    ''' <summary>
    ''' The arrays are kept by reference, so later edits the caller makes to them show in the
    ''' fields. The triangles, however, are built only once, here.
    ''' </summary>
    Sub New(ByRef tag As String, ByRef Xi() As Double, ByRef Yi() As Double, ByRef Zi() As Double, ByRef Xf() As Double, ByRef Yf() As Double, ByRef Zf() As Double, ByRef isactive() As Boolean, ByRef EmbeddedInSoil As Boolean)
        Me.tag = tag
        Me.Xi = Xi
        Me.Yi = Yi
        Me.Zi = Zi

        Me.Xf = Xf
        Me.Yf = Yf
        Me.Zf = Zf
        Me.isActive = isactive
        Me.CreatelocTriangles()
        Me.calculateMinMaxCord()
    End Sub

    ''' <summary>
    ''' Builds a temporary Gmsh3D for this volume alone, writes the surface file, runs the mesher
    ''' with file names based on UnitConversions.ErrorMessage, then reads the result back. ReadMesh
    ''' must follow rungmsh3D. meshorder is set to 1 before the run, and only TriangleLinearElements
    ''' are copied back.
    ''' </summary>
    Public Sub CreatelocTriangles()
        Me.meshTriangles.Clear()

        Dim Mesh3D As New Gmsh3D
        Mesh3D.addExtrudedPolygonArb(Me.Xi, Me.Yi, Me.Zi, Me.Xf, Me.Yf, Me.Zf)
        Mesh3D.outMesh2Dsurfaces((UnitConversions.ErrorMessage + "_surfaces.msh"))
        Mesh3D.meshorder = 1
        Mesh3D.rungmsh3D(UnitConversions.ErrorMessage)

        Mesh3D.ReadMesh(UnitConversions.ErrorMessage)
        For i = 0 To Mesh3D.TriangleLinearElements.Count - 1
            Me.meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, Mesh3D.TriangleLinearElements(i).Node1.x, Mesh3D.TriangleLinearElements(i).Node1.y, Mesh3D.TriangleLinearElements(i).Node1.z), New surfacePoint(0, Mesh3D.TriangleLinearElements(i).Node2.x, Mesh3D.TriangleLinearElements(i).Node2.y, Mesh3D.TriangleLinearElements(i).Node2.z), New surfacePoint(0, Mesh3D.TriangleLinearElements(i).Node3.x, Mesh3D.TriangleLinearElements(i).Node3.y, Mesh3D.TriangleLinearElements(i).Node3.z)))

        Next

    End Sub
    Public Overrides Sub AddMesh(ByRef mesh3d As Gmsh3D)

        mesh3d.addExtrudedPolygonArb(Me.Xi, Me.Yi, Me.Zi, Me.Xf, Me.Yf, Me.Zf)

    End Sub
    ''' <summary>
    ''' Returns the highest z over both end polygons, starting from -9999. Empty arrays, or all z
    ''' below -9999, therefore return -9999; Zi = {-3, -1} and Zf = {-8, -6} give -1. Both arrays
    ''' must be non-Nothing, because GetUpperBound is called on each.
    ''' </summary>
    Function calculateTop() As Double

        Dim TopLevel As Double = -9999.0
        For i = 0 To Me.Zi.GetUpperBound(0)
            TopLevel = Math.Max(TopLevel, Me.Zi(i))
        Next

        For i = 0 To Me.Zf.GetUpperBound(0)
            TopLevel = Math.Max(TopLevel, Me.Zf(i))
        Next

        Return TopLevel

    End Function


End Class
