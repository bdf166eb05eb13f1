' Point-in-polygon, point-on-edge and above-ground tests, plus polygon area and centroid, for 2D
' geometry held as coordinate lists or MeshNode lists. GeomArea and MeshPolySegment find interior
' points by casting a ray from a point just beyond the polygon's top-right bounds. They pass each
' edge and that ray to SegmentsIntersecting, treat result codes 1 and 2 as the point lying on the
' border, and count code 3 as a crossing. Edges exist only between consecutive entries, so a
' closed ring needs its first point repeated at the end. GeomSurface judges points against an open
' polyline, and meshTriangle stores three node indices with a center point.
Imports clipper2
Imports Clipper2Lib
Imports DeepEx
Imports DeepEx.pfunctions
Imports DeepEx.ProgressReporting
Imports DeepEx.SoilMechanicsBase
Imports DeepEx.SoilMaterialBaseClasses
Imports DeepEx.SoilLayering
Imports ProgressReporter
Imports netDxf.Header
Imports netDxf.tables.LineType
Imports TriangleNet.Geometry
Imports TriangleNet.Tools


Public Class GeomArea
    ''' <summary>
    ''' Parallel lists: entry i of XCoords and YCoords together form vertex i.
    ''' </summary>
    Public XCoords As New List(Of Double)()
    Public YCoords As New List(Of Double)()
    ''' <summary>
    ''' The bounds are set only by the list constructor, and withinperimeteR reads them to place its
    ''' exterior ray start.
    ''' </summary>
    Dim maxX As Double
    Dim maxY As Double
    Dim minY As Double
    Dim minX As Double
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The lists are assigned rather than copied, so the caller's lists and this instance share
    ''' later edits. The start values of ±999999 assume every coordinate lies inside that range.
    ''' </summary>
    Public Sub New(ByRef xn As List(Of Double), ByRef yn As List(Of Double))
        XCoords = xn
        YCoords = yn
        maxX = -999999
        maxY = -999999
        minX = 999999
        minY = 999999
        For i = 0 To XCoords.Count - 1
            maxX = Math.Max(maxX, XCoords(i))
            minX = Math.Min(minX, XCoords(i))
            maxY = Math.Max(maxY, YCoords(i))
            minY = Math.Min(minY, YCoords(i))
        Next
    End Sub

    ''' <summary>
    ''' P lies on edge AB when |AP| + |PB| equals |AB| within 1e-9. Example: A(0,0), B(4,0), P(1,0)
    ''' gives 1 + 3 - 4 = 0, so True; P(1,1) gives 1.414 + 3.162 - 4 ≈ 0.58, so not on that edge.
    ''' </summary>
    Public Function inperimeteR(ByVal xo As Double, ByRef yo As Double) As Boolean
        For i = 0 To XCoords.Count - 2
            If Math.Abs(distance(XCoords(i), YCoords(i), xo, yo) + distance(xo, yo, XCoords(i + 1), YCoords(i + 1)) - distance(XCoords(i), YCoords(i), XCoords(i + 1), YCoords(i + 1))) < (0.000000001) Then
                Return True
            End If
        Next
        Return False
    End Function

    '------------------------------------------------------------
    Public Function distance(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function
    'Polygon to Point within Perimeter
    ' τοπικά πολύγωνο
    'λεπτή προσέγγιση
    'href = "https://stackoverflow.com/a/43235"
    'exterior point must be outside convex polygon

    Public Function withinperimeteR(xo As Double, yo As Double) As Boolean
        ' Holds the number of edges that the ray from the exterior point to (xo, yo) crosses
        ' properly.
        Dim count = 0 'inital
        'rays should only intersect within the borders, i.e double counting.

        'The simplest way I can think of to not risk the value of Integer.MaxValue is to pick an Exterior Point as follows:
        Dim xext = maxX + Math.Abs(0.001 * maxX)
        ' A small margin is added past the maximum, so maxX = 10 gives 10.01 and maxX = -5 gives
        ' -4.995. When maxX is 0 the margin would also be 0, so the point is moved to 1 to stay
        ' outside.
        If Math.Abs(xext) <= 0.0000001 Then xext = 1
        Dim yext = maxY + Math.Abs(0.001 * maxY)
        If Math.Abs(yext) <= 0.0000001 Then yext = 1
        For i = 0 To XCoords.Count - 2
            'Find Out if the Ray Intersects the Line Segments of the Polygon
            '' Δυο ευθύγραμμα τμήματα, το πρώτο είναι τμήμα του πολυγώνου και το δεύτερο η ακτίνα που μας ενδιαφέρει.
            '' Αρκεί να διαπιστωθεί ότι αποτελούν τομή ώστε να μετρήσουμε και να προσθέσουμε μια μονάδα στο count.
            Dim inter = SegmentsIntersecting(New MeshSegment(New MeshNode(0, XCoords(i), YCoords(i), 0), New MeshNode(0, XCoords(i + 1), YCoords(i + 1), 0)), New MeshSegment(New MeshNode(0, xext, yext, 0), New MeshNode(0, xo, yo, 0)))
            If (inter(0) = 1) Or (inter(0) = 2) Then Return False 'the point is on border then we consider it as outside the area
            If inter(0) = 3 Then count += 1
        Next
        '' Εάν το πλήθος διασταυρώσεων που απαρίθμησε η count είναι ζυγός αριθμός, το σημείο ελέγχου είναι εξωτερικό του πολυγώνου.
        '' Εάν είναι περιττός αριθμός, είναι εσωτερικό.
        If count Mod 2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' The arguments are untyped, so their dx and dy members are resolved at run time. The result
    ''' is the z-component of the 2D cross product.
    ''' </summary>
    Public Function cross2D(ByVal u, ByVal v)
        Return (u.dx * v.dy) - (u.dy * v.dx)
    End Function

End Class


Public Class GeomSurface
    ''' <summary>
    ''' Coordinates are rounded to this many decimals before each equality or order comparison.
    ''' </summary>
    Dim roundDecimals As Integer = 15 'round(number, decimals)
    '''''to surface orizetai apo to koino shmeio twn perimetrwn, apo auta tis akraiothtes (oxi pleura psila pou yperbeinoun tis polygwnikes akraiothtes dhladh)
    Public XCoords, YCoords As New List(Of Double)
    ''' <summary>
    ''' The lists are shared with the caller, not copied.
    ''' </summary>
    Public Sub New(ByRef x As List(Of Double), ByRef y As List(Of Double))
        Me.XCoords = x
        Me.YCoords = y
    End Sub

    ''' <summary>
    ''' Walks the segments in order, and the first one whose x-span holds xp decides the answer.
    ''' Example: segment (0,5)-(10,15) with xp = 4 gives yc = 5 + 10·4/10 = 9, so yp = 9 returns
    ''' True and yp = 8.9 returns False.
    ''' </summary>
    Public Function IsAboveOrOnSurface(ByRef xp As Double, ByRef yp As Double)
        For i = 0 To XCoords.Count - 2
            If XCoords(i) <> XCoords(i + 1) Then
                ' A strict interior match needs XCoords(i) < xp < XCoords(i+1). A segment stored
                ' right to left can match only at its end vertices.
                If xp > XCoords(i) And xp < XCoords(i + 1) Then
                    Dim yc = YCoords(i) + (YCoords(i + 1) - YCoords(i)) * (xp - XCoords(i)) / (XCoords(i + 1) - XCoords(i))
                    If Math.Round(yp, roundDecimals) >= Math.Round(yc, roundDecimals) Then
                        Return True
                    Else
                        Return False
                    End If
                Else

                    ' When xp sits exactly on a vertex, that vertex's own y is the reference
                    ' height.
                    If Math.Round(xp, roundDecimals) = Math.Round(XCoords(i), roundDecimals) Then
                        Dim yc = YCoords(i)
                        If Math.Round(yp, roundDecimals) >= Math.Round(yc, roundDecimals) Then
                            Return True
                        Else
                            Return False
                        End If
                    ElseIf Math.Round(xp, roundDecimals) = Math.Round(XCoords(i + 1), roundDecimals) Then
                        Dim yc = YCoords(i + 1)
                        If Math.Round(yp, roundDecimals) >= Math.Round(yc, roundDecimals) Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Continue For
                    End If
                End If
            Else
                ' On a vertical segment the lower end is used, so any point at or above it counts
                ' as on or above the surface.
                If Math.Round(xp, roundDecimals) = Math.Round(XCoords(i), roundDecimals) Then
                    Dim yc = Math.Min(YCoords(i), YCoords(i + 1))
                    If Math.Round(yp, roundDecimals) >= Math.Round(yc, roundDecimals) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Continue For
                End If
            End If
        Next
        ' When xp lies outside every segment's x-span, a message box is shown and 0 is returned
        ' instead of a Boolean.
        MsgBox("isaboveorontosurface, μήκκε")
        Return 0
    End Function
End Class


Public Class MeshPolySegment
    Public Nodes As New List(Of MeshNode)
    Public Active As Boolean = True
    Public id As Integer
    ''' <summary>
    ''' The per-stage arrays stay Nothing until redimStg sizes them to the stage count.
    ''' </summary>
    Public stg_Activity() As Boolean
    Public stg_HasPartialActivity() As Boolean
    Public stg_PartialActivity() As Double
    Public stg_HydrostaticPressure() As Double
    ''' <summary>
    ''' Area is set at construction and in updateUnits. CentroidX and CentroidY change only through
    ''' calcCentroid or scaling.
    ''' </summary>
    Public Area As Double
    Public CentroidX, CentroidY As Double
    Public Sub New()
    End Sub
    Public Sub New(ByVal n As List(Of MeshNode))
        Me.Nodes = n
        Area = calcArea()
    End Sub
    ''' <summary>
    ''' Scales every node and the centroid in place by Lconv. Recomputing the area then scales it by
    ''' Lconv², so Lconv = 2 quadruples it.
    ''' </summary>
    Public Sub updateUnits(ByRef Lconv)
        CentroidX *= Lconv
        CentroidY *= Lconv
        Dim nm = Nodes.Count
        For i = 0 To nm - 1
            Nodes(i).x *= Lconv
            Nodes(i).y *= Lconv
        Next
        Area = calcArea()
    End Sub
    ''' <summary>
    ''' ReDim without Preserve resets every stage value to False or 0.
    ''' </summary>
    Public Sub redimStg(ByVal nstages As Integer)
        ReDim stg_Activity(nstages - 1)
        ReDim stg_PartialActivity(nstages - 1)
        ReDim stg_HasPartialActivity(nstages - 1)
        ReDim stg_HydrostaticPressure(nstages - 1)
    End Sub
    ''' <summary>
    ''' Only node coordinates, ids, Active and id are carried over, with z set to 0. The constructor
    ''' recomputes Area, but the stage arrays and centroid are not copied.
    ''' </summary>
    Public Function copyme() As MeshPolySegment
        Dim nn As New List(Of MeshNode)
        For i = 0 To Nodes.Count - 1
            nn.Add(New MeshNode(Nodes(i).id, Nodes(i).x, Nodes(i).y, 0))
        Next
        Return New MeshPolySegment(nn) With {.Active = Active, .id = id}
    End Function


    ''' <summary>
    ''' Returns the index of the first segment containing the point, or -1 when no segment does.
    ''' </summary>
    Public Function onPolyline(ByVal xo As Double, ByVal yo As Double) As Integer
        For i = 0 To Nodes.Count - 2
            If NodeInSegment(Nodes(i).x, Nodes(i).y, Nodes(i + 1).x, Nodes(i + 1).y, xo, yo) Then
                Return i
            End If
        Next
        Return (-1)
    End Function
    ''' <summary>
    ''' Branches on segment orientation so the vertical and horizontal cases avoid dividing by zero.
    ''' Example for the sloped case: (0,0)-(2,4) with (1,2) gives slope 2 and 2·1 + 0 = 2, and the
    ''' point lies inside both ranges, so True.
    ''' </summary>
    Public Function NodeInSegment(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByVal xo As Double, ByVal yo As Double)
        'if i am on the edge,max,min ok
        Dim maxx = Math.Max(x1, x2)
        Dim maxy = Math.Max(y1, y2)
        Dim minx = Math.Min(x1, x2)
        Dim miny = Math.Min(y1, y2)
        If Math.Round(x2, 15) = Math.Round(x1, 15) Then
            If Math.Round(xo, 15) = Math.Round(x1, 15) Then
                If (Math.Round(yo, 15) <= Math.Round(maxy, 15)) And (Math.Round(yo, 15) >= Math.Round(miny, 15)) Then
                    Return True
                End If
            End If
        ElseIf Math.Round(y2, 15) = Math.Round(y1, 15) Then
            If Math.Round(yo, 15) = Math.Round(y1, 15) Then
                If (Math.Round(xo, 15) <= Math.Round(maxx, 15)) And (Math.Round(xo, 15) >= Math.Round(minx, 15)) Then
                    Return True
                End If
            End If
        Else
            Dim slope = (y2 - y1) / (x2 - x1)
            If Math.Round(yo, 15) = Math.Round(slope * (xo - x1) + y1, 15) Then
                If (Math.Round(yo, 15) <= Math.Round(maxy, 15)) And (Math.Round(yo, 15) >= Math.Round(miny, 15)) Then
                    If (Math.Round(xo, 15) <= Math.Round(maxx, 15)) And (Math.Round(xo, 15) >= Math.Round(minx, 15)) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Function interiorPoint(xo As Double, yo As Double, includeperimeter As Boolean, includeinterior As Boolean) As Boolean

        'rays should only intersect within the borders, i.e double counting.
        Dim maxx = 0.000001
        Dim maxy = 0.000001

        For i = 0 To Nodes.Count - 1
            maxx = Math.Max(maxx, Nodes(i).x)
            maxy = Math.Max(maxy, Nodes(i).y)
        Next
        'The simplest way I can think of to not risk the value of Integer.MaxValue is to pick an Exterior Point as follows:
        Dim count = 0 'inital
        Dim xext = maxx + Math.Abs(0.001 * maxx)
        If Math.Abs(xext) < 0.0000001 Then xext = 1
        Dim yext = maxy + Math.Abs(0.001 * maxy)
        If Math.Abs(yext) < 0.0000001 Then yext = 1

        For i = 0 To Nodes.Count - 2
            'Find Out if the Ray Intersects the Line Segments of the Polygon
            Dim inter = SegmentsIntersecting(New MeshSegment(New MeshNode(0, Nodes(i).x, Nodes(i).y, 0), New MeshNode(0, Nodes(i + 1).x, Nodes(i + 1).y, 0)), New MeshSegment(New MeshNode(0, xext, yext, 0), New MeshNode(0, xo, yo, 0)))
            ' A border hit ends the search at once. includeperimeter alone then decides the
            ' answer.
            If (inter(0) = 1) Or (inter(0) = 2) Then
                If includeperimeter Then
                    Return True
                Else
                    Return False
                End If
            End If
            If inter(0) = 3 Then count += 1
        Next
        ' When includeinterior is False, only border points can give True.
        If Not includeinterior Then
            Return False
        Else
            If count Mod 2 = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function


    ''' <summary>
    ''' The element written here holds id, is_act and each node, which is the layout ReadFromXML
    ''' parses. Area, the centroid and the stage arrays are not written.
    ''' </summary>
    Public Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef idText As String)
        v.WriteStartElement("citm_msh")
        v.WriteAttributeString("id", idText)
        v.WriteElementString("id", Me.id)
        v.WriteElementString("is_act", Active)
        For i = 0 To Nodes.Count - 1
            Nodes(i).WriteToXML(v, idText)
        Next
        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Same layout as the other overload, but the caller chooses the element name.
    ''' </summary>
    Public Sub WriteToXML(ByRef name As String, ByRef v As System.Xml.XmlWriter, ByRef idText As String)
        v.WriteStartElement(name)
        v.WriteAttributeString("id", idText)
        v.WriteElementString("id", Me.id)
        v.WriteElementString("is_act", Active)
        For i = 0 To Nodes.Count - 1
            Nodes(i).WriteToXML(v, idText)
        Next
        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Replaces the node list with the n_msh children and ignores unknown element names. Area and
    ''' the centroid keep their previous values.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
        Nodes.Clear()
        For Each xmlnode As System.Xml.XmlNode In xl
            Select Case xmlnode.LocalName
                Case "id"
                    id = xmlnode.InnerText
                Case "is_act"
                    ' Booleans are written as "True" or "False", which CBool reads back.
                    Active = CBool(xmlnode.InnerText)
                Case "n_msh"
                    Dim nn As New MeshNode(0, 0, 0, 0)
                    nn.ReadFromXML(xmlnode.ChildNodes)
                    Nodes.Add(nn)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Same as GeomArea.cross2D, but reads the x and y members at run time.
    ''' </summary>
    Public Function cross2D(ByVal u, ByVal v)
        Return (u.x * v.y) - (u.y * v.x)
    End Function
    ''' <summary>
    ''' Shoelace sum over consecutive nodes, made positive so winding does not matter. Example:
    ''' (0,0),(1,0),(1,1),(0,1),(0,0) gives terms 0, 1, 1, 0, so the area is 2/2 = 1.
    ''' </summary>
    Friend Function calcArea() As Double
        Dim areg As Double = 0
        '(1/2)*Σ(xi*yi+1 – xi+1*yi)
        For i = 0 To Nodes.Count - 2
            Dim xi = Nodes(i).x
            Dim yi = Nodes(i).y
            Dim xiPlus1 = Nodes(i + 1).x
            Dim yiPlus1 = Nodes(i + 1).y
            areg += xi * yiPlus1 - xiPlus1 * yi
        Next
        Return Math.Abs(areg / 2)
    End Function
    ''' <summary>
    ''' The signed area is kept here, so its sign cancels the sign of the sums. The unit square
    ''' gives XcA6 = 3 and a6 = 1, so CentroidX = 3/6 = 0.5. A zero-area ring gives non-finite
    ''' values, because Double division by zero does not throw.
    ''' </summary>
    Public Sub calcCentroid()
        Dim areg As Double = 0
        'Xc = (1 / 6A) * Σ(xi + xi+1)(xi*yi+1 – xi+1*yi)
        'Yc = (1 / 6A) * Σ(yi + yi+1)(xi*yi+1 – xi+1*yi)
        Dim XcA6 As Double = 0
        Dim YcA6 As Double = 0
        For i = 0 To Nodes.Count - 2
            Dim xi = Nodes(i).x
            Dim yi = Nodes(i).y
            Dim xiPlus1 = Nodes(i + 1).x
            Dim yiPlus1 = Nodes(i + 1).y
            areg += xi * yiPlus1 - xiPlus1 * yi
            XcA6 += (xi + xiPlus1) * (xi * yiPlus1 - xiPlus1 * yi)
            YcA6 += (yi + yiPlus1) * (xi * yiPlus1 - xiPlus1 * yi)
        Next
        Dim a6 = areg / 2
        CentroidX = 1 / (6 * a6) * XcA6
        CentroidY = 1 / (6 * a6) * YcA6
    End Sub

End Class


''' <summary>
''' Holds three node indices, not coordinates, plus a center point. clone returns a new instance
''' with the same values.
''' </summary>
Public Class meshTriangle
    Public node1 As Integer
    Public node2 As Integer
    Public node3 As Integer
    Public CenterX As Double
    Public CenterY As Double
    Public Sub New(ByVal node1, ByVal node2, ByVal node3, ByVal xc, ByVal yc)
        Me.node1 = node1
        Me.node2 = node2
        Me.node3 = node3
        Me.CenterX = xc
        Me.CenterY = yc
    End Sub
    Public Function clone()
        Return New meshTriangle(node1, node2, node3, CenterX, CenterY)
    End Function
End Class
