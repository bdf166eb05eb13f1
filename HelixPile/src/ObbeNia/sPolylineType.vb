Option Explicit On
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DeepEx
Imports DeepEx.ObbeNia


Namespace ObbeNia
''' <summary>
''' Definisce una entità di tipo polilinea i cui vertici possono avere l'estremità curva mediante il parametro bulge, definito in modo analogo che in AUTOCAD
''' </summary>
Public Class sPolylineType
    Inherits sEntityGeneric

    ''' <summary>
    ''' Join modes for addSegment: ModeZero appends both endpoints, ModeOne only the end point,
    ''' ModeTwo joins via modifyExtendToLine with the last segment, and ModeThree also rejoins the
    ''' first vertex.
    ''' </summary>
    Friend Const ModeZero As Integer = 0
    Friend Const ModeOne As Integer = 1
    Friend Const ModeTwo As Integer = 2
    Friend Const ModeThree As Integer = 3

    Private _elevation As Double
    Private _extrusionHeight As Double
    ''' <summary>
    ''' Ordered vertices; a vertex's bulge shapes the segment that starts at it (see BulgeSegment),
    ''' and segment i runs from vertex(i) to vertex(i + 1).
    ''' </summary>
    Private _vertex As List(Of sPolylineVertexType)
    ''' <summary>
    ''' When True, length, render and calcIntersectPointsWithLine add the segment from the last
    ''' vertex back to the first; getSegmentFromIndex returns that segment for index maxVertex
    ''' whatever this flag says.
    ''' </summary>
    Private _closed As Boolean
    ''' <summary>
    ''' Cache built by render; Draw rebuilds it only while _boundsDirty is set, so code that edits
    ''' vertex directly has to set that flag or call render.
    ''' </summary>
    Private _polylinePath As Drawing2D.GraphicsPath
    Public Property elevation As Double
        Get
            Return _elevation
        End Get
        Set(value As Double)
            _elevation = value
        End Set
    End Property

    Public Property extrusionHeight As Double
        Get
            Return _extrusionHeight
        End Get
        Set(value As Double)
            _extrusionHeight = value
        End Set
    End Property

    Public Property vertex As List(Of sPolylineVertexType)
        Get
            Return _vertex
        End Get
        Set(value As List(Of sPolylineVertexType))
            _vertex = value
        End Set
    End Property

    Public Property closed As Boolean
        Get
            Return _closed
        End Get
        Set(value As Boolean)
            _closed = value
        End Set
    End Property

    Public Property polylinePath As Drawing2D.GraphicsPath
        Get
            Return _polylinePath
        End Get
        Set(value As Drawing2D.GraphicsPath)
            _polylinePath = value
        End Set
    End Property

    ''' <summary>
    ''' Passes layer "0" and "ByLayer" to the base and then sets the same values again through the
    ''' layer and color members.
    ''' </summary>
    Public Sub New()
        MyBase.New("0", "ByLayer")
        elevation = 0.0
        extrusionHeight = 0.0
        vertex = New List(Of sPolylineVertexType)
        closed = False
        layer = "0"
        color = "ByLayer"
    End Sub

    ''' <summary>
    ''' The base constructor gets two decoded strings, but layer and color are then overwritten with
    ''' the arguments, so those arguments are what the entity keeps.
    ''' </summary>
    Public Sub New(_layer As String, Optional _color As String = "ByLayer")
        MyBase.New(TextDecoder.Decode("", 60264), TextDecoder.Decode("", 62629))
        elevation = 0.0
        extrusionHeight = 0.0
        vertex = New List(Of sPolylineVertexType)
        closed = False
        layer = _layer
        color = _color

    End Sub

    ''' <summary>
    ''' Needs at least one vertex, since vertex(0) seeds the extremes; the box spans the vertex
    ''' coordinates, so (1,5), (4,2), (3,7) give X 1, Y 2, width 3, height 5. _boundsDirty is not
    ''' cleared here (render clears it), so until then every call recomputes.
    ''' </summary>
    Public Overrides Function getBoundBox() As RectangleF
        Dim out As New RectangleF
        Dim maxX As Single
        Dim maxY As Single
        If boundBox = Nothing Or _boundsDirty = True Then
            out.X = vertex(0).X
            out.Y = vertex(0).Y
            maxX = out.X
            maxY = out.Y
            For i = 0 To Me.maxVertex
                out.X = Math.Min(out.X, vertex(i).X)
                out.Y = Math.Min(out.Y, vertex(i).Y)
                maxX = Math.Max(maxX, vertex(i).X)
                maxY = Math.Max(maxY, vertex(i).Y)
            Next
            out.Width = maxX - out.X
            out.Height = maxY - out.Y
            boundBox = out
        End If

        Return boundBox
    End Function

    ''' <summary>
    ''' Each addVertex overload sets _boundsDirty so the next Draw rebuilds the path and getBoundBox
    ''' recomputes.
    ''' </summary>
    Public Sub addVertex(x As Double, y As Double, Optional z As Double = 0.0)
        vertex.Add(New sPolylineVertexType(New sVertexType(x, y, z), 0))
        _boundsDirty = True
    End Sub

    Public Sub addVertex(ByRef ver As sVertexType)
        vertex.Add(New sPolylineVertexType(ver, 0))
        _boundsDirty = True
    End Sub

    ''' <summary>
    ''' Stores the result of ver.clone, not ver itself.
    ''' </summary>
    Public Sub addVertex(ver As sPolylineVertexType)
        vertex.Add(ver.clone)
        _boundsDirty = True
    End Sub

    ''' <summary>
    ''' An out-of-range index throws inside the Try and is swallowed, leaving the list and
    ''' _boundsDirty as they were.
    ''' </summary>
    Public Sub removeVertex(index As Integer)
        Try
            vertex.RemoveAt(index)
            _boundsDirty = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sums (x2 − x1)(y2 + y1) over every edge including last-to-first, where a positive sum is
    ''' clockwise with Y up: (0,0), (0,1), (1,1), (1,0) gives 0 + 2 + 0 + 0 = 2, so True. Fewer than
    ''' three vertices or a zero sum give False.
    ''' </summary>
    Public Function IsClockwise() As Boolean
        If vertex.Count < 3 Then Return False

        Dim signedArea As Double = 0.0

        For i As Integer = 0 To vertex.Count - 1 - 1
            Dim Pi As sVertexType = vertex(i)
            Dim Pii As sVertexType = vertex(i + 1)
            signedArea += (Pii.X - Pi.X) * (Pii.Y + Pi.Y)
        Next

        Dim Pn As sVertexType = getLastVertex()
        signedArea += (vertex(0).X - Pn.X) * (vertex(0).Y + Pn.Y)
        If signedArea > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Taglia una polilinea in base ad una linea di sezione mediante verifiche di intersezione su ogni segmento della polilinea
    ''' </summary>
    Public Function cutBySurfaceLine(ByRef xPoly As sPolylineType) As sPolylineType
        ' Walks every pair of segments (this i, xPoly j), storing each hit in new_lines and its
        ' index in intersect_flat(i, j), then rebuilds a contour from the first hit's segment,
        ' alternating between copying this polyline's vertices and xPoly's vertices each time a
        ' hit is passed.
        Dim out As New sPolylineType
        Dim imax = vertex.Count
        ' Open polylines have one segment fewer than vertices; closed ones also count the
        ' last-to-first segment.
        If closed = False Then imax = imax - 1
        Dim jmax = xPoly.vertex.Count
        If xPoly.closed = False Then jmax = jmax - 1
        ' Zero means no hit for that segment pair; any other value indexes new_lines.
        Dim intersect_flat(imax, jmax) As Integer
        Dim new_lines As New List(Of sVertexType)
        Dim intersect_indexFrom As Integer = -1
        ' Placeholder at index 0, so real hits get n from 1 and a 0 in intersect_flat stays free
        ' to mean no hit.
        new_lines.Add(New sVertexType(0, 0, 0))
        Dim n As Integer = 1
        For i = 0 To imax - 1
            For j = 0 To jmax - 1
                Dim mylinei As slineType = getSegmentFromIndex(i)
                Dim mylinej As slineType = xPoly.getSegmentFromIndex(j)
                Dim ei As sLineEquation = mylinei.getEquation
                Dim ej As sLineEquation = mylinej.getEquation
                Dim pi As sVertexType = mylinei.calcIntersectionWithLineContained(mylinej, True, 2)
                Dim pij As List(Of sVertexType) = New List(Of sVertexType)
                ' When calcIntersectionWithLineContained gives no point and no endpoints coincide,
                ' the fallback takes segments with k 0 and no V whose a values differ by less than
                ' a BinaryResources value, and uses an endpoint of segment i lying inside segment
                ' j's X range.
                If Not pi Is Nothing Then
                    pij.Add(pi)
                Else
                    'situazione anomala in cui coincidono, allora verifico i punti estremi
                    If Not (mylinei.Vertices(0).checkCoincidence(mylinej.Vertices(0), True, BinaryResources.GetDouble(677)) Or mylinei.Vertices(0).checkCoincidence(mylinej.Vertices(1), True, BinaryResources.GetDouble(677)) Or
                    mylinei.Vertices(1).checkCoincidence(mylinej.Vertices(0), True, BinaryResources.GetDouble(677)) Or mylinei.Vertices(1).checkCoincidence(mylinej.Vertices(1), True, BinaryResources.GetDouble(677))) Then

                        If ei.k = 0.0 And ej.k = 0.0 And (ei.V Or ej.V) = False Then
                            '  controllo se le rette sono a quota omogenea
                            If Math.Abs(ei.a - ej.a) < BinaryResources.GetDouble(241) Then
                                ' Despite the names, the first holds the smaller and the second
                                ' the larger X of segment j; the test below excludes the lower
                                ' bound and includes the upper.
                                Dim maxEstremoMinimo = Math.Min(mylinej.Vertices(0).X, mylinej.Vertices(1).X)
                                Dim minEstremoMassimo = Math.Max(mylinej.Vertices(0).X, mylinej.Vertices(1).X)
                                If maxEstremoMinimo < mylinei.Vertices(0).X And mylinei.Vertices(0).X <= minEstremoMassimo = True Then
                                    pi = mylinei.Vertices(0).clone
                                    pij.Add(pi)
                                ElseIf maxEstremoMinimo < mylinei.Vertices(1).X And mylinei.Vertices(1).X <= minEstremoMassimo = True Then
                                    pi = mylinei.Vertices(1).clone
                                    pij.Add(pi)
                                End If
                            End If

                        End If
                    End If
                End If
                For Each ip In pij
                    If Not ip Is Nothing Then
                        'se intersecano due tratti di polylinee
                        new_lines.Add(ip)
                        intersect_flat(i, j) = n
                        ' Only the first hit sets where the walk starts: if segment i's first
                        ' vertex lies on side -1 of xPoly's segment the walk starts at i + 1,
                        ' otherwise at i.
                        If n = 1 Then
                            If mylinej.pointOnWhichSide(mylinei.Vertices(0), 0) = -1 Then
                                intersect_indexFrom = i + 1
                            Else
                                intersect_indexFrom = i
                            End If

                        End If

                        n += 1
                    End If
                Next
            Next
        Next

        Dim pos As Integer = 0
        Dim pos2 As Integer = 0
        Dim count As Integer = -1
        Dim start_is_insert As Boolean = True
        If intersect_indexFrom >= 0 Then
            For i = 0 To imax - 1
                ' Wraps around the contour: with imax 4 and intersect_indexFrom 2, j runs 2, 3, 0,
                ' 1.
                Dim j = (i + intersect_indexFrom) Mod (imax)
                ' While start_is_insert is True this polyline's vertices are copied; each hit
                ' flips it.
                If start_is_insert Then out.addVertex(vertex(j))
                For j2 = 0 To jmax - 1
                    If intersect_flat(j, j2) <> 0 Then


                        ' Coming back from the other contour, xPoly's vertices from the previous
                        ' hit's column (count) up to j2 are copied before the hit point.
                        If start_is_insert = False Then
                            For j3 = count To j2

                                out.addVertex(xPoly.vertex(j3))

                            Next
                        End If
                        out.addVertex(new_lines(intersect_flat(j, j2)))
                        start_is_insert = Not start_is_insert
                        count = j2
                    End If
                Next
            Next
        Else
            ' With no hit the result is a plain vertex copy; out is left with closed False in both
            ' branches.
            For Each vert As sVertexType In vertex
                out.addVertex(vert)

            Next
        End If

        Return out
    End Function

    ''' <summary>
    ''' Corners go (x, y), (x + w, y), (x + w, y + h), (x, y + h); with 0, 0, 2, 1 that is (0,0),
    ''' (2,0), (2,1), (0,1), which IsClockwise reports as False.
    ''' </summary>
    Public Sub makeRectangle(x As Double, y As Double, width As Double, height As Double)
        vertex.Clear()
        Dim newvert As New sVertexType(x, y, 0)
        addVertex(newvert)
        newvert = New sVertexType(x + width, y, 0)
        addVertex(newvert)
        newvert = New sVertexType(x + width, y + height, 0)
        addVertex(newvert)
        newvert = New sVertexType(x, y + height, 0)
        addVertex(newvert)
        closed = True
    End Sub

    Public Sub addSegment(ByRef lin As slineType, importType As Integer)

        Select Case importType
            Case ModeZero
                addVertex(lin.Vertices(0))
                addVertex(lin.Vertices(1))
            Case ModeOne
                ' ModeOne compares the segment's end point with the last vertex taken before the
                ' loop and, on each of the loop's two passes, appends it unless checkCoincidence
                ' reports them coincident; an empty polyline gets nothing.
                Dim lastVertex As sVertexType = getLastVertex()
                If Not lastVertex Is Nothing Then
                    For j = 0 To 1
                        If lastVertex.checkCoincidence(lin.Vertices(1), False, BinaryResources.GetDouble(677)) = False Then addVertex(lin.Vertices(1))
                    Next

                End If

            Case ModeTwo
                ' ModeTwo runs modifyExtendToLine on a clone of lin against the last segment,
                ' removes the current last vertex and appends the clone's two endpoints, so the
                ' clone's start replaces the old end. With fewer than two vertices it just appends
                ' lin's endpoints.
                Dim lastSegment As slineType = getLastSegment()
                If Not lastSegment Is Nothing Then
                    Dim newSegment As slineType = lin.clone
                    newSegment.modifyExtendToLine(lastSegment)
                    vertex.RemoveAt(maxVertex)
                    addVertex(newSegment.Vertices(0))
                    addVertex(newSegment.Vertices(1))
                Else
                    addVertex(lin.Vertices(0))
                    addVertex(lin.Vertices(1))
                End If
            Case ModeThree
                Dim lastSegment As slineType = getLastSegment()
                If Not lastSegment Is Nothing Then
                    Dim newSegment As slineType = lin.clone
                    newSegment.modifyExtendToLine(lastSegment)
                    vertex.RemoveAt(maxVertex)
                    addVertex(newSegment.Vertices(0))
                    ' ModeThree also adjusts the clone against segment 0 and overwrites vertex(0)
                    ' with the clone's end, which lets calcOffset close the offset ring at its
                    ' first vertex.
                    Dim nextSegment As slineType = getSegmentFromIndex(0)
                    If Not nextSegment Is Nothing Then
                        newSegment.modifyExtendToLine(nextSegment)
                        vertex(0) = New sPolylineVertexType(newSegment.Vertices(1), 0)
                    Else
                        addVertex(newSegment.Vertices(1))
                    End If

                Else
                    addVertex(lin.Vertices(0))
                    addVertex(lin.Vertices(1))
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Offsets each segment through slineType.calcOffset and chains the results with ModeTwo; a
    ''' closed polyline adds its last-to-first offset segment with ModeThree. Fewer than two
    ''' vertices return Nothing, and the result's closed flag stays False.
    ''' </summary>
    Friend Function calcOffset(distance As Double) As sPolylineType
        If vertex.Count <= 1 Then Return Nothing
        Dim po As New List(Of slineType)
        For i = 0 To Me.maxVertex - 1
            Dim l As slineType = getSegmentFromIndex(i).calcOffset(distance)
            po.Add(l)
        Next
        Dim out As New sPolylineType
        For Each l In po
            out.addSegment(l, ModeTwo)
        Next
        If closed = True Then out.addSegment(getSegmentFromIndex(Me.maxVertex).calcOffset(distance), ModeThree)
        Return out

    End Function


    ''' <summary>
    ''' Shoelace formula over all vertices, always wrapping last to first whatever closed says, with
    ''' Abs so orientation does not matter; bulges are not used. Rectangle (0,0), (2,0), (2,1),
    ''' (0,1) sums 0 + 2 + 2 + 0 = 4, giving area 2.
    ''' </summary>
    Friend Function getArea() As Double
        Dim A As Double = 0
        Dim Cx As Double = 0
        Dim Cy As Double = 0

        For i As Integer = 0 To vertex.Count - 1
            Dim x1, y1, x2, y2 As Double
            x1 = vertex(i).X
            y1 = vertex(i).Y
            If i = vertex.Count - 1 Then
                x2 = vertex(0).X
                y2 = vertex(0).Y
            Else
                x2 = vertex(i + 1).X
                y2 = vertex(i + 1).Y
            End If
            A += (x1 * y2 - x2 * y1)
            Cx += (x1 + x2) * (x1 * y2 - x2 * y1)
            Cy += (y1 + y2) * (x1 * y2 - x2 * y1)
        Next

        Return Math.Abs(A / 2)
    End Function

    ''' <summary>
    ''' Polygon centroid Cx = Σ(x1 + x2)·cross / (6A) with the signed A, so the orientation sign
    ''' cancels. For (0,0), (2,0), (2,1), (0,1): A = 2, Cx = 12 / 12 = 1, Cy = 6 / 12 = 0.5.
    ''' </summary>
    Friend Function getCentroid() As sVertexType
        Dim A As Double = 0
        Dim Cx As Double = 0
        Dim Cy As Double = 0

        For i As Integer = 0 To vertex.Count - 1
            Dim x1, y1, x2, y2 As Double
            x1 = vertex(i).X
            y1 = vertex(i).Y
            If i = vertex.Count - 1 Then
                x2 = vertex(0).X
                y2 = vertex(0).Y
            Else
                x2 = vertex(i + 1).X
                y2 = vertex(i + 1).Y
            End If
            A += (x1 * y2 - x2 * y1)
            Cx += (x1 + x2) * (x1 * y2 - x2 * y1)
            Cy += (y1 + y2) * (x1 * y2 - x2 * y1)
        Next

        A /= 2

        ' A zero-area shape falls back to the first vertex instead of dividing by zero.
        If A = 0 Then Return New sVertexType(vertex(0).X, vertex(0).Y, 0)

        Cx = 1 / (6 * A) * Cx
        Cy = 1 / (6 * A) * Cy

        Dim centroid As New sVertexType With {
            .X = Cx,
            .Y = Cy
        }
        Return centroid
    End Function

    ''' <summary>
    ''' The wrapper built here is cloned again by addVertex, so the stored vertex is that second
    ''' copy.
    ''' </summary>
    Public Sub addVertexArray(ver As List(Of sVertexType))
        For Each vert In ver
            Dim v As sVertexType = vert.clone
            addVertex(New sPolylineVertexType(v, 0))
        Next
        _boundsDirty = True
    End Sub

    Public Sub addVertexArray(ver As List(Of sPolylineVertexType))
        For Each vert In ver
            addVertex(vert.clone)
        Next
        _boundsDirty = True
    End Sub

    Public Sub reverse()
        vertex.Reverse()
        If vertex.Count > 1 Then
            Dim bg As Double = vertex(vertex.Count - 1).bulge
            For i = 1 To vertex.Count - 1
                vertex(i - 1).bulge = -vertex(i).bulge
            Next
            vertex(0).bulge = -bg
        End If
        _boundsDirty = True
    End Sub


    ''' <summary>
    ''' Sums straight distances between consecutive vertices, plus last-to-first when closed, so a
    ''' closed 2 by 1 rectangle gives 2 + 1 + 2 + 1 = 6; bulges are not used.
    ''' </summary>
    Public Function length() As Double
        If vertex.Count < 2 Then Return 0
        Dim l As Double = 0
        For i = 0 To vertex.Count - 2
            l = l + vertex(i).distanceToVertex(vertex(i + 1))
        Next
        If closed = True Then
            l = l + vertex(vertex.Count - 1).distanceToVertex(vertex(0))
        End If
        Return l
    End Function

    ''' <summary>
    ''' Flat X, Y, Z triples: the upper bound maxVertex*3 + 2 gives exactly three slots per vertex,
    ''' so 2 vertices give bounds 0 to 5, and an empty polyline gives a zero-length array.
    ''' </summary>
    Public Function getAcadPointArray() As Double()
        Dim out(maxVertex() * 3 + 2) As Double
        For i = 0 To maxVertex()
            out(i * 3) = vertex(i).X
            out(i * 3 + 1) = vertex(i).Y
            out(i * 3 + 2) = vertex(i).Z

        Next
        Return out
    End Function
    ''' <summary>
    ''' With four vertices (m = 3), indexes 0 to 2 join neighbours, 3 returns the last-to-first
    ''' segment even for an open polyline, and 4 or more return Nothing; the new segment takes this
    ''' polyline's layer and color.
    ''' </summary>
    Public Function getSegmentFromIndex(index As Integer) As slineType
        Dim out As slineType = Nothing
        Dim m = maxVertex()
        If index < m Then
            out = New slineType(vertex(index), vertex(index + 1), layer, color)
        ElseIf index = m Then
            out = New slineType(vertex(index), vertex(0), layer, color)
        Else
            Return Nothing
        End If

        Return out
    End Function

    ''' <summary>
    ''' Returns -1 when the list is empty, so loops written For i = 0 To maxVertex() run zero times.
    ''' </summary>
    Public Function maxVertex() As Integer
        Return vertex.Count - 1
    End Function

    ''' <summary>
    ''' An empty list makes vertex(-1) throw, and the Catch turns that into Nothing.
    ''' </summary>
    Public Function getLastVertex() As sPolylineVertexType
        Dim out As sPolylineVertexType
        Try
            out = vertex(maxVertex)
        Catch ex As Exception
            out = Nothing
        End Try
        Return out
    End Function

    ''' <summary>
    ''' Returns the segment between the last two vertices, or Nothing when there are fewer than two.
    ''' </summary>
    Public Function getLastSegment() As slineType
        Dim out As slineType
        If vertex.Count > 1 Then
            out = getSegmentFromIndex(vertex.Count - 2)
        Else
            out = Nothing

        End If
        Return out
    End Function

    ''' <summary>
    ''' Each vertex is compared with its neighbour in the original list, not with the last one kept,
    ''' and counts as a duplicate only when both |dx| and |dy| fall below a BinaryResources value.
    ''' The list is replaced only when something was dropped, and an empty list throws at vertex(0).
    ''' </summary>
    Friend Function removeDuplicateVertices() As Integer
        Dim count As Integer = 0
        Dim flattened As New List(Of sPolylineVertexType)
        flattened.Add(vertex(0))
        For i = 1 To Me.maxVertex

            Dim dx As Double = Math.Abs(vertex(i).X - vertex(i - 1).X)
            Dim dy As Double = Math.Abs(vertex(i).Y - vertex(i - 1).Y)

            If dx < BinaryResources.GetDouble(677) And dy < BinaryResources.GetDouble(677) Then
                count += 1
            Else
                flattened.Add(vertex(i))
            End If
        Next
        If count > 0 Then vertex = flattened
        Return count
    End Function

    ''' <summary>
    ''' Plain mean of the vertex coordinates, weighting each vertex equally unlike getCentroid;
    ''' Nothing when empty.
    ''' </summary>
    Friend Function calcVertexAverage() As sVertexType
        Dim xm, ym, zm As Double

        If vertex.Count > 0 Then
            For Each vert In vertex
                xm += vert.X
                ym += vert.Y
                zm += vert.Z
            Next
            Dim i = vertex.Count
            Return New sVertexType(xm / i, ym / i, zm / i)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests each segment with calcIntersectionWithLineContained(line, False, 0), skipping the
    ''' last-to-first segment when open. A hit that checkCoincidence matches with the previous kept
    ''' hit is dropped, so a crossing through a shared vertex found by both neighbouring segments
    ''' counts once; only the immediately previous hit is compared.
    ''' </summary>
    Friend Function calcIntersectPointsWithLine(ByRef line As slineType) As List(Of sVertexType)
        Dim out As New List(Of sVertexType)
        Dim m As Integer = maxVertex()
        For i = 0 To m
            Dim vert As slineType
            If i < m Then
                vert = New slineType(vertex(i), vertex(i + 1), TextDecoder.Decode("", 62235), TextDecoder.Decode("", 59942))
            Else
                If closed = False Then Continue For
                vert = New slineType(vertex(i), vertex(0), TextDecoder.Decode("", 62235), TextDecoder.Decode("", 59942))
            End If

            Dim intersectPoint As sVertexType = vert.calcIntersectionWithLineContained(line, False, 0)
            If Not intersectPoint Is Nothing Then
                Dim coincide As Boolean = False
                If out.Count > 0 Then
                    coincide = intersectPoint.checkCoincidence(out(out.Count - 1), False, BinaryResources.GetDouble(677))
                End If
                If Not coincide Then
                    out.Add(intersectPoint)
                End If
            End If
        Next
        Return out
    End Function

    ''' <summary>
    ''' Controlla se il vertice appartiene alla polilinea.
    ''' </summary>
    Friend Function containsVertex(ByRef point As sVertexType) As Boolean
        ' Builds a horizontal probe line from point to 100000 units to its right, splits the hits
        ' into those at or left of point.X and those right of it, and returns True only when both
        ' counts are odd. One hit on each side gives 1 and 1, so True; two on the right give 0 and
        ' 2, so False; no hit returns False.
        Dim side As New slineType(point.X, point.Y, point.X + 100000, point.Y, TextDecoder.Decode("", 60300), TextDecoder.Decode("", 58245))
        Dim intersectList = calcIntersectPointsWithLine(side)
        Dim mc As Integer
        Dim mp As Integer
        If intersectList.Count = 0 Then
            Return False
        Else
            For Each pt In intersectList
                If pt.X <= point.X Then
                    mc += 1
                Else
                    mp += 1
                End If
            Next
        End If
        Dim mc3 As Integer = mc Mod 2
        Dim mp3 = mp Mod 2
        If mc3 = 1 And mp3 = 1 Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Splits into pieces at each segment's crossing found by
    ''' calcIntersectionWithLineContained(line, False, 1). px is the piece being built; a hit ends
    ''' it with the hit point and starts the next one at the hit plus the segment's end. With fewer
    ''' than two vertices the list holds Me itself, not a copy.
    ''' </summary>
    Friend Function splitByLineNew(ByRef line As slineType) As List(Of sPolylineType)
        Dim out As New List(Of sPolylineType)
        If maxVertex() < 1 Then
            out.Add(Me)
            Return out
        End If

        Dim indexp As Integer = 0
        Dim px As New sPolylineType
        px.replicateCommonFrom(Me)
        px.addVertex(vertex(0).clone)
        Dim maxindex As Integer
        ' Closed shapes also visit the last-to-first segment; at maxindex the segment runs from
        ' vertex(i) back to vertex(0).
        If closed = True Then
            maxindex = maxVertex()
        Else
            maxindex = maxVertex() - 1
        End If
        For i = 0 To maxindex
            Dim linab As slineType
            If i < maxindex Then
                linab = New slineType(vertex(i), vertex(i + 1), TextDecoder.Decode("", 60336), TextDecoder.Decode("", 62425))
            Else
                linab = New slineType(vertex(i), vertex(0), TextDecoder.Decode("", 60336), TextDecoder.Decode("", 62425))
            End If
            Dim pintersection As sVertexType = linab.calcIntersectionWithLineContained(line, False, 1)
            If pintersection Is Nothing Then
                px.addVertex(linab.Vertices(1).clone)
            Else
                px.addVertex(pintersection.clone)
                out.Add(px)
                px = New sPolylineType
                px.replicateCommonFrom(Me)
                px.addVertex(pintersection.clone)
                px.addVertex(linab.Vertices(1).clone)
                indexp += 1
            End If
            ' The final segment also appends its end and adds the piece under construction to out.
            If i = maxindex Then
                px.addVertex(linab.Vertices(1).clone)
                out.Add(px)
                indexp += 1
            End If

        Next
        If out.Count = 0 Then
            out.Add(Me)
            Return out
        ElseIf closed = False Then
            For Each spi In out
                spi.closed = False
            Next
            Return out
        Else
            ' Closed case: out(0) absorbs the vertices of each even-index piece from out(2) on and
            ' is closed, while each odd piece up to out.Count - 2 is closed and kept separately.
            Dim definitive As New List(Of sPolylineType)
            Dim pd0 As sPolylineType = out(0)
            Dim pd0Vertex As sPolylineVertexType = out(1).vertex(0)
            Dim lin As New slineType(out(0).vertex(0), out(0).vertex(1), TextDecoder.Decode("", 60336), TextDecoder.Decode("", 62425))
            Dim list As New List(Of sortVertex)
            For i = 1 To out.Count - 1
                Dim sort As New sortVertex
                sort.index = i
                sort.distance = out(i).vertex(0).distanceToVertex(pd0Vertex)
                sort.used = False
                sort.distance *= lin.pointOnWhichSide(out(i).vertex(0), 0)
                list.Add(sort)
            Next
            list.Sort(Function(p1, p2) p1.distance.CompareTo(p2.distance))
            For i = 2 To out.Count - 1 Step 2
                pd0.addVertexArray(out(i).vertex)
            Next
            pd0.closed = True
            definitive.Add(pd0)
            For i = 1 To out.Count - 2 Step 2
                out(i).closed = True
                definitive.Add(out(i))
            Next

            Return definitive
        End If
    End Function

    ''' <summary>
    ''' First records every hit point in px with its segment index in n, skipping the last-to-first
    ''' segment of an open polyline, then builds one piece pd from the vertices outside the hit
    ''' pairs and one piece per pair of hits from the vertices between them.
    ''' </summary>
    Friend Function splitByLine(ByRef line As slineType) As List(Of sPolylineType)
        Dim out As New List(Of sPolylineType)
        Dim px As New List(Of sPolylineVertexType)
        Dim n As New List(Of Integer)
        Dim m As Integer = maxVertex()
        For i = 0 To m

            Dim linab As slineType
            If i < m Then
                linab = New slineType(vertex(i), vertex(i + 1), TextDecoder.Decode("", 62801), TextDecoder.Decode("", 60297))
            Else
                linab = New slineType(vertex(i), vertex(0), TextDecoder.Decode("", 62801), TextDecoder.Decode("", 60297))
            End If
            Dim pintersection As sVertexType = linab.calcIntersectionWithLineContained(line, False, 1)
            If Not pintersection Is Nothing Then
                If Not (i = m And closed = False) Then

                    px.Add(New sPolylineVertexType(pintersection, 0))
                    n.Add(i)
                End If

            End If
        Next
        Dim isOdd As Boolean = False
        ' The extra entry appended here makes n one longer than px, so n(i + 1) below exists for
        ' the final even i; the k <= m check keeps that entry from indexing past vertex.
        n.Add(m + BinaryResources.GetInt(45))
        If px.Count > 0 Then
            Dim pd As New sPolylineType(layer, color)
            pd.closed = closed
            Dim pdCnt As Integer = 0
            ' vertex(0) is added here and again at i = 0 in the loop below;
            ' removeDuplicateVertices afterwards drops the repeat.
            pd.addVertex(vertex(0).clone)
            For i = 0 To n(0)
                pd.addVertex(vertex(i).clone)
            Next

            ' isOdd flips at each hit, so vertices are added only while the walk is outside a pair
            ' of hits.
            For i = n(0) To m

                If n(pdCnt) = i Then
                    pd.addVertex(px(pdCnt).clone)
                    pdCnt += 1
                    isOdd = Not isOdd
                End If
                If i > 0 And i < m Then
                    If isOdd = False Then pd.addVertex(vertex(i + 1).clone)
                End If

            Next
            pd.removeDuplicateVertices()
            out.Add(pd)
            ' One piece per hit pair, running from px(i) through the vertices between segments
            ' n(i) and n(i + 1) to px(i + 1); with an odd hit count the last piece has no closing
            ' hit point.
            For i = 0 To px.Count - 1 Step 2
                Dim pdu As New sPolylineType(layer, color)
                pdu.closed = closed
                pdu.addVertex(px(i).clone)
                For k = n(i) + 1 To n(i + 1)
                    If k <= m Then pdu.addVertex(vertex(k).clone)
                Next
                If i < px.Count - 1 Then pdu.addVertex(px(i + 1).clone)
                out.Add(pdu)
            Next
        Else
            out.Add(Me)
        End If
        Return out
    End Function


    ''' <summary>
    ''' Gets the pen from entities, rebuilds polylinePath if the vertices changed, then draws it;
    ''' any exception is caught and answered with render, so the next call draws from a fresh path.
    ''' </summary>
    Friend Overrides Function Draw(ByRef g As Graphics, ByRef entities As classEntitiesCollection, ByRef scaleFactor As Double) As Boolean
        Try
            If vertex.Count > 0 Then
                Dim myPen As Pen = entities.getPenFromAttributes(Me, scaleFactor)
                If _boundsDirty = True Then Call render()
                g.DrawPath(myPen, Me.polylinePath)
            End If
        Catch ex As Exception
            Call render()

        End Try
    End Function


    ''' <summary>
    ''' Adds one BulgeSegment per consecutive pair, plus the last-to-first one when closed. Clearing
    ''' _boundsDirty here also stops getBoundBox from recomputing until the vertices change again.
    ''' </summary>
    Public Sub render()
        polylinePath = New Drawing2D.GraphicsPath
        For i = 0 To vertex.Count - 2
            Dim secG As New BulgeSegment(vertex(i), vertex(i + 1))
            secG.addSegmentToPath(polylinePath)
        Next
        If closed = True Then
            Dim secG As New BulgeSegment(vertex(vertex.Count - 1), vertex(0))
            secG.addSegmentToPath(polylinePath)
        End If
        _boundsDirty = False
    End Sub
    ''' <summary>
    ''' Per-piece record for splitByLineNew: the piece's index in out, its signed distance from
    ''' out(1)'s first vertex, and a used flag.
    ''' </summary>
    Public Structure sortVertex

        Dim index As Integer
        Dim distance As Double
        Dim used As Boolean
    End Structure

    ''' <summary>
    ''' Hatches the outline with parallel lines txtHt apart, starting from a baseline at the
    ''' bounding box's corner (X, Y + Height) along angleDeg. The line count is the box diagonal
    ''' over txtHt, so a 3 by 4 box with txtHt 1 gives i from 0 to 5, six lines. A Nothing layerName
    ''' falls back to this entity's layer.
    ''' </summary>
    Public Function renderLineHatch(txtHt As Double, angleDeg As Double, layerName As String) As sSimpleBlock
        If layerName = Nothing Then layerName = layer
        Dim boundARect = getBoundBox()
        Dim v1 As New sVertexType(boundARect.X, boundARect.Y + boundARect.Height, 0)
        Dim baseline As New slineType(v1, v1.themA_deg(angleDeg, 1), TextDecoder.Decode("", 57526), TextDecoder.Decode("", 63477))
        Dim hatchBlock As New sSimpleBlock(layerName, TextDecoder.Decode("", 63477))
        Dim nLineHatch As Double = (Math.Sqrt((boundARect.Height ^ 2 + boundARect.Width ^ 2))) / txtHt
        For i As Double = 0 To nLineHatch Step 1

            Dim movedBaseline As slineType = baseline.calcOffset(i * txtHt)
            Dim v As Integer = 0
            Do
                Dim newInters = calcIntersectPointsWithLine(movedBaseline)

                If newInters.Count > 1 Then
                    ' Hits are sorted by X and paired (0,1), (2,3) and so on into hatch segments;
                    ' an unpaired last hit is ignored.
                    newInters.Sort(Function(p1, p2) p1.X.CompareTo(p2.X))
                    For j As Integer = 0 To newInters.Count - 1 Step 2
                        If j + 1 < newInters.Count Then
                            Dim newLine As New slineType(newInters(j), newInters(j + 1), TextDecoder.Decode("", 57526), TextDecoder.Decode("", 63477))
                            hatchBlock.addEntity(newLine, False)
                        End If
                    Next
                End If
                v += 1
            Loop While v <= 0


        Next
        Return hatchBlock
    End Function

    ''' <summary>
    ''' Shifts each vertex in place; bulges stay as they are, since a translation keeps each arc's
    ''' shape.
    ''' </summary>
    Friend Overrides Sub Move(dx As Double, dy As Double, dz As Double)
        For Each vert In vertex
            vert.X += dx
            vert.Y += dy
            vert.Z += dz
        Next
    End Sub

    ''' <summary>
    ''' Each vertex rotates through its own rotateDeg, then _boundsDirty forces a new path and
    ''' bounding box.
    ''' </summary>
    Friend Overrides Sub rotateDeg(angleDeg As Double)
        For Each vert In vertex
            vert.rotateDeg(angleDeg)
        Next
        _boundsDirty = True
    End Sub

    ''' <summary>
    ''' Turns one vertex pair into path geometry, with the start vertex's bulge choosing between a
    ''' straight line and an arc; both vertices are held by reference.
    ''' </summary>
    Private Class BulgeSegment
        Private startVertex As sPolylineVertexType
        Private endVertex As sPolylineVertexType

        Public Sub New(ByRef fromVertex As sPolylineVertexType, ByRef toVertex As sPolylineVertexType)
            startVertex = fromVertex
            endVertex = toVertex
        End Sub

        Friend Function addSegmentToPath(ByRef path As Drawing2D.GraphicsPath) As Boolean
            ' Zero bulge draws a straight line between the two vertices' convert2screenPointF
            ' points.
            If startVertex.bulge = 0 Then
                path.AddLine(startVertex.convert2screenPointF(), endVertex.convert2screenPointF())
            Else
                ' For an arc, the sagitta is |bulge|·chord/2, the radius comes from the chord and
                ' 2·Atan(bulge), and the centre lies off the chord's midpoint along its normal by
                ' radius − sagitta, on the side the bulge's sign picks. For bulge 1 and chord 2:
                ' sagitta 1, radius |2 / (2·sin(π/2)/2)| / 2 = 1, so the centre is the midpoint
                ' itself.
                Dim positiveBulge As Boolean = startVertex.bulge > 0
                Dim midPoint As New sVertexType((endVertex.X + startVertex.X) / 2, (endVertex.Y + startVertex.Y) / 2, 0)
                Dim chord As sPolar = startVertex.ThemBproper(endVertex)
                Dim chordLength As Double = chord.distance
                Dim includedAngle As Double = Math.Abs(BinaryResources.GetDouble(15) * Math.Atan(startVertex.bulge))
                Dim sweepDeg As Double = BinaryResources.GetDouble(90) * includedAngle / BinaryResources.GetDouble(10)
                Dim sagitta As Double = Math.Abs(startVertex.bulge * chordLength / 2)
                Dim radius As Double = Math.Abs(chordLength / (2 * Math.Sin(2 * Math.Atan(startVertex.bulge)) / 2)) / 2
                Dim normalAngle As Double
                If positiveBulge Then
                    normalAngle = chord.getAngleRad() - BinaryResources.GetDouble(12)
                Else
                    normalAngle = chord.getAngleRad() + BinaryResources.GetDouble(12)
                End If
                Dim center As sVertexType = midPoint.themA_rad(normalAngle, radius - sagitta)
                Dim startAngleDeg As Double = center.ThemBproper(startVertex).getAngleDeg()
                Dim sweep As Single = CSng(sweepDeg)
                Dim startAngle As Single = CSng(startAngleDeg - BinaryResources.GetDouble(198))
                If startAngle < BinaryResources.GetFloat(20) Then
                    startAngle = startAngle + BinaryResources.GetFloat(57)
                End If
                ' AddArc gets the box with its Y flipped to -Y - Height, and a positive bulge
                ' passes a negative sweep; an AddArc exception leaves this arc out of the path.
                Dim bounds As New RectangleF(CSng(center.X - radius), CSng(center.Y - radius), CSng(radius * 2), CSng(radius * 2))
                Try
                    If positiveBulge Then
                        path.AddArc(bounds.X, -bounds.Y - bounds.Height, bounds.Width, bounds.Height, startAngle, -sweep)
                    Else
                        path.AddArc(bounds.X, -bounds.Y - bounds.Height, bounds.Width, bounds.Height, startAngle, sweep)
                    End If
                Catch ex As Exception
                End Try
            End If
        End Function
    End Class

End Class
End Namespace
