''' <summary>
''' Holds plane-geometry helpers. UserPolyline keeps an ordered list of userSegment points, tests a
''' point against each consecutive pair, deep-copies itself and round-trips through XML, where each
''' point is a "seg" child. lineFirstdegree stores a line as slope and intercept, or as a vertical x
''' when isyy is set, and derives offset parallels, perpendicular foot points and intersections from
''' that form. PerimeterPolygon decides whether a point is inside by counting how many edges a ray
''' crosses. Each updateUnits method scales values in place, so repeated calls compound.
''' </summary>
Public Class UserPolyline
    Public Name As String
    Public pointlist As New List(Of userSegment)
    Public isHighlighted As Boolean = False
    Public Sub New()

    End Sub
    Public Sub New(name As String)
        Me.Name = name
    End Sub
    Public Sub updateUnits(ByRef convL As Double)
        For i = 0 To pointlist.Count - 1
            pointlist(i).updateUnits(convL)
        Next
    End Sub
    ''' <summary>
    ''' Each point from index 1 on is tested with the previous point as its start, so index 0 only
    ''' supplies a start point. With fewer than two points the loop never runs and the result is
    ''' False. The loop stops at the first hit.
    ''' </summary>
    Public Function isInsidePoly(ByVal xp As Double, ByVal yp As Double, ByRef width As Double)
        Dim isinside As Boolean = False
        For i = 1 To pointlist.Count - 1
            isinside = pointlist(i).isInsideSegment(pointlist(i - 1).x, pointlist(i - 1).y, xp, yp, width)
            If isinside = True Then
                Exit For
            End If
        Next i
        Return isinside
    End Function
    ''' <summary>
    ''' The copy gets the Name and a segment-by-segment copy of the points, but isHighlighted is
    ''' left at its default of False.
    ''' </summary>
    Public Function copyme()
        Dim newp As New UserPolyline(Name)
        For i = 0 To pointlist.Count - 1
            newp.pointlist.Add(pointlist(i).copyme)
        Next
        Return newp
    End Function

    Public Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("Userdefinedarea_polyline")
        v.WriteAttributeString("ID", ID)

        v.WriteElementString("Name", Name)

        For i = 0 To Me.pointlist.Count - 1
            pointlist(i).WriteToXML(v, ID)
        Next

        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Differs from WriteToXML only in the element name; the segments are written the same way.
    ''' </summary>
    Public Sub WriteToXMLex(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("UserdefinedareaExport_polyline")
        v.WriteAttributeString("ID", ID)

        v.WriteElementString("Name", Name)

        For i = 0 To Me.pointlist.Count - 1
            pointlist(i).WriteToXML(v, ID)
        Next

        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Expects the child nodes of one polyline element. Existing points are cleared first, and
    ''' unrecognised nodes are ignored. Name keeps its old value if no Name node is present.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
        pointlist.Clear()
        For Each x As Xml.XmlNode In xl
            Select Case x.LocalName
                Case "Name"
                    Name = x.InnerText
                Case "seg"
                    Dim seg As New userSegment(Nothing, Nothing)
                    seg.ReadFromXML(x.ChildNodes)
                    pointlist.Add(seg)
            End Select
        Next
    End Sub

End Class
Public Class soilLossArea
    Public AreasIncluded As New List(Of Integer)
    Public ControlSegmentsIncluded As New List(Of Integer)
    Public Area As Double

    Public CentroidX As Double
    Public CentroidY As Double
    Public Sub New()

    End Sub
    Public Sub Reset()
    End Sub
End Class
Public Class lineFirstdegree

    Public Slope As Double
    Public Intercept As Double

    Public isyy As Boolean
    Public VerticalX As Double

    Public sign As Double
    Public Sub New(ByVal xo As Double)
        sign = 1

        Me.VerticalX = xo
        isyy = True
    End Sub
    Public Sub New(ByVal a As Double, ByVal b As Double)
        sign = 1

        Me.Slope = a
        Me.Intercept = b
        isyy = False
    End Sub
    ''' <summary>
    ''' The parameters are ordered x1, x2, y1, y2, not as two points, and they are untyped.
    ''' </summary>
    Public Sub New(ByVal x1, ByVal x2, ByVal y1, ByVal y2)
        sign = 1

        If x1 = x2 Then

            isyy = True
            VerticalX = x1

        Else

            Slope = (y2 - y1) / (x2 - x1)
            ' Works out to y1 - Slope*x1; for example, (0,1) to (2,5) gives slope 2 and intercept
            ' 1.
            Intercept = (y2 - y1) / (x2 - x1) * (-x1) + y1
            isyy = False
        End If

        ' sign follows the sign of dx; when dx is 0 it follows dy, with a zero dy giving -1. The
        ' parallel offsets use it so that left and right follow the direction from the first point
        ' to the second.
        Dim val As Double = x2 - x1
        Dim val2 As Double = y2 - y1

        If val = 0 Then
            If val2 > 0 Then
                sign = 1
            Else
                sign = -1
            End If
            Exit Sub
        End If
        If val2 = 0 Then
            If val > 0 Then
                sign = 1
            Else
                sign = -1

            End If
            Exit Sub
        End If

        If val > 0 And val2 > 0 Then
            sign = 1
            Exit Sub
        End If

        If val < 0 And val2 > 0 Then
            sign = -1
            Exit Sub
        End If

        If val < 0 And val2 < 0 Then
            sign = -1
            Exit Sub
        End If

        If val > 0 And val2 < 0 Then
            sign = 1
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' An omitted thickInit is 0. For a sloped line, shifting the intercept by d*Sqrt(1+m^2) moves
    ''' the line a perpendicular distance d. For example, slope 0, intercept 0, th 1 and sign 1 give
    ''' L at y=1 and R at y=-1. thickInit widens L and narrows R.
    ''' </summary>
    Public Sub getParallelLines(ByVal th As Double, ByRef lineL As lineFirstdegree,
                             ByRef lineR As lineFirstdegree, Optional ByRef thickInit As Double = Nothing)
        If isyy = True Then

            lineL = New lineFirstdegree(VerticalX - sign * (th + thickInit))
            lineR = New lineFirstdegree(VerticalX + sign * (th - thickInit))
        Else

            lineL = New lineFirstdegree(Slope, sign * (th + thickInit) * Math.Sqrt(1 + Slope ^ 2) + Intercept)
            lineR = New lineFirstdegree(Slope, -sign * (th - thickInit) * Math.Sqrt(1 + Slope ^ 2) + Intercept)
        End If


    End Sub
    ''' <summary>
    ''' The perpendicular through (xp,yp) has slope -1/m and intercept yp+xp/m. For example, for y=x
    ''' and the point (0,2) this gives y=-x+2, and the foot is at (1,1).
    ''' </summary>
    Public Sub pointInLineVertical(ByRef xp As Double, ByRef yp As Double, ByRef xc As Double, ByRef yc As Double)
        If isyy = True Then
            xc = VerticalX
            yc = yp
        Else
            If Slope = 0 Then
                xc = xp
                yc = Intercept
            Else
                Dim lineparallel As New lineFirstdegree(-1 / Slope, yp + xp / Slope)
                getIntersection(lineparallel, xc, yc)
            End If
        End If
    End Sub
    Public Sub getIntersection(ByRef line2 As lineFirstdegree, ByRef xc As Double, ByRef yc As Double)

        If isyy = True Then
            xc = VerticalX
            yc = line2.Slope * VerticalX + line2.Intercept
            Exit Sub
        End If

        If line2.isyy = True Then
            xc = line2.VerticalX
            yc = Slope * line2.VerticalX + Intercept
            Exit Sub
        End If
        ' Solves m1*x+b1 = m2*x+b2 for x.
        xc = (line2.Intercept - Intercept) / (Slope - line2.Slope)
        yc = Slope * xc + Intercept

    End Sub

End Class
Partial Class PerimeterPolygon
    Public XCoords As List(Of Double) = New List(Of Double)
    Public YCoords As List(Of Double) = New List(Of Double)
    Public MaxX As Double
    Public MaxY As Double
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Coordinates are paired by index. If a list is empty, its maximum stays at Double.MinValue.
    ''' </summary>
    Public Sub New(a As List(Of Double), b As List(Of Double))
        Me.XCoords.Clear()
        Me.YCoords.Clear()
        Me.MaxX = Double.MinValue
        Me.MaxY = Double.MinValue
        For i = 0 To a.Count - 1
            Me.XCoords.Add(a(i))
            Me.MaxX = Math.Max(Me.MaxX, a(i))
        Next
        For i = 0 To b.Count - 1
            Me.YCoords.Add(b(i))
            Me.MaxY = Math.Max(Me.MaxY, b(i))
        Next
    End Sub
    Public Sub updateUnits(ByRef a As Double)
        For i = 0 To Me.XCoords.Count - 1
            Me.XCoords(i) *= a
        Next
        For i = 0 To Me.YCoords.Count - 1
            Me.YCoords(i) *= a
        Next
        ' Scaling the maxima with the coordinates keeps the ray endpoint in withinperimeteR just
        ' beyond the shape.
        Me.MaxX *= a
        Me.MaxY *= a
    End Sub
    ''' <summary>
    ''' The ray runs from (a,b) to a point just past (MaxX,MaxY), and a zero maximum is replaced by
    ''' 1. Edges join index i to i+1 for i up to Count-3, so the last coordinate is never an
    ''' endpoint. An xp(1) or xp(3) of 0 returns True at once, and an xp(1) of 2 counts as a
    ''' crossing. Because count starts at 1, an odd number of crossings gives True.
    ''' </summary>
    Public Function withinperimeteR(a As Double, b As Double) As Boolean
        Dim count As Integer = 1
        Dim ma As Double = Me.MaxX + Math.Abs(0.00001 * Me.MaxX)
        If ma = 0 Then
            ma = 1
        End If
        Dim mb As Double = Me.MaxY + Math.Abs(0.00001 * Me.MaxY)
        If mb = 0 Then
            mb = 1
        End If
        For i = 0 To Me.XCoords.Count - 3
            Dim xp = SegmentsIntersecting(New MeshSegment(New MeshNode(1, Me.XCoords(i), Me.YCoords(i), 1), New MeshNode(1, Me.XCoords(i + 1), Me.YCoords(i + 1), 1)), New MeshSegment(New MeshNode(1, ma, mb, 1), New MeshNode(1, a, b, 1)))
            If xp(1) = 0 Or xp(3) = 0 Then
                Return True
            ElseIf xp(1) = 2 Then
                count += 1
            End If
        Next
        If count Mod 2 = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function dotProduct(a, b)
        Return a.x * b.x + a.y * b.y
    End Function
    ''' <summary>
    ''' Returns the z component of the 3D cross product; its sign gives the turn direction from a to
    ''' b.
    ''' </summary>
    Public Function cross2D(a, b)
        Return a.x * b.y - a.y * b.x
    End Function
    Public Function distance(a As Double, b As Double, c As Double, d As Double)
        Return Math.Sqrt((a - c) ^ 2 + (b - d) ^ 2)

    End Function
End Class
