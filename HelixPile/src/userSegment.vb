' Holds one piece of a 2D outline: an end point reached either by a straight line or by an arc,
' where the start is the previous piece's end point, supplied by the caller. AddXY turns a piece
' into polyline vertices and hands arcs to ArcPoints, which builds a circle from the start, the
' end and an intermediate point and samples it. Pieces can be copied, rescaled, and written to or
' read back from XML child elements. isInsideSegment and RayCasting test whether a point lies in a
' band of given half-width around a straight piece, and inarc tests whether a point lies on a
' centre-and-radius circle.
Partial Public Class userSegment
    Public x As Double
    Public y As Double
    Public Arcsetter As String = ""
    ''' <summary>
    ''' 0 (type_line) means a straight piece and 1 (type_arc) means an arc; this value picks the
    ''' branch in AddXY, copyme and isInsideSegment.
    ''' </summary>
    Public type As Integer = 0
    ''' <summary>
    ''' GetVals adds to this list and returns it, and nothing in this class clears it.
    ''' </summary>
    Public returnlist As New List(Of Double)

    Public Const type_line As Integer = 0
    Public Const type_arc As Integer = 1


    ''' <summary>
    ''' Intermediate point used by through-point arcs; ArcPoints reads it as a third point on the
    ''' arc.
    ''' </summary>
    Public xint As Double
    Public yint As Double

    Public getvalsxint As Double = Nothing
    Public getvalsyint As Double = Nothing
    ''' <summary>
    ''' Set by each constructor and overwritten by ArcPoints; GetVals uses it to pick its leading
    ''' code, and it is not written to XML.
    ''' </summary>
    Public SegmentSetter As String = ""

    Public Radius As Double

    Public arcAboveLine As Boolean

    Public centerAboveLine As Boolean

    ''' <summary>
    ''' Centre-and-radius description used only by inarc; a Rarc of 0 makes inarc always return
    ''' False.
    ''' </summary>
    Public Rarc As Double
    Public Xcarc As Double
    Public Ycarc As Double

    Sub New(ByVal x As Double, ByVal y As Double)
        SegmentSetter = "Point"
        Me.x = x
        Me.y = y
        Me.type = 0

    End Sub

    Sub New(x As Double, y As Double, ByVal Rarc As Double, ByVal Xcarc As Double, ByVal Ycarc As Double)
        SegmentSetter = "Arc"
        Me.x = x
        Me.y = y
        Me.type = 1
        Me.Rarc = Rarc
        Me.Xcarc = Xcarc
        Me.Ycarc = Ycarc

    End Sub

    ''' <summary>
    ''' Multiplies every length field by the same factor, e.g. convL = 1000 turns 1.5 into 1500;
    ''' type and the string fields are left unchanged.
    ''' </summary>
    Public Sub updateUnits(ByRef convL As Double)
        x *= convL
        y *= convL
        Rarc *= convL
        Xcarc *= convL
        Ycarc *= convL
        xint *= convL
        yint *= convL
        Radius *= convL
        getvalsxint *= convL
        getvalsyint *= convL

    End Sub
    ''' <summary>
    ''' ArcPoints draws something only when Arcsetter is exactly "Through Two Points" or "Through
    ''' Three Points"; the intermediate point is also copied into the getvals fields for GetVals.
    ''' </summary>
    Sub New(ByVal x As Double, ByVal y As Double, ByVal xint As Double, ByVal yint As Double, ByVal Arcsetter As String)
        SegmentSetter = "Arc (Through Point)"
        Me.x = x
        Me.y = y
        Me.xint = xint
        Me.yint = yint
        Me.Arcsetter = Arcsetter
        Me.type = 1
        getvalsxint = xint
        getvalsyint = yint
    End Sub

    ''' <summary>
    ''' Adds 0 for a point; for other setters it adds 1 or 2 followed by the stored intermediate
    ''' point, then returns the shared returnlist.
    ''' </summary>
    Public Function GetVals()

        Select Case SegmentSetter
            Case "Point"
                returnlist.Add(0.0)


                Return returnlist
            Case "Arc (Through Point)"
                returnlist.Add(1.0)
                returnlist.Add((getvalsxint))
                returnlist.Add((getvalsyint))


                Return returnlist
            Case Else
                returnlist.Add(2.0)
                returnlist.Add((getvalsxint))
                returnlist.Add((getvalsyint))


                Return returnlist

        End Select

    End Function

    ''' <summary>
    ''' Any type 1 piece is rebuilt through the through-point constructor, so the copy's
    ''' SegmentSetter is "Arc (Through Point)"; the centre-and-radius values are copied separately
    ''' afterwards.
    ''' </summary>
    Public Function copyme()
        Dim usec As userSegment
        If Me.type = 0 Then
            usec = New userSegment(Me.x, Me.y)
        ElseIf Me.type = 1 Then
            usec = New userSegment(Me.x, Me.y, Me.xint, Me.yint, Me.Arcsetter)
        End If
        usec.Rarc = Me.Rarc
        usec.Xcarc = Me.Xcarc
        usec.Ycarc = Me.Ycarc

        Return usec
    End Function
    ''' <summary>
    ''' Doubles and the integer type are converted implicitly to text; SegmentSetter, Radius and the
    ''' getvals fields are not written.
    ''' </summary>
    Public Sub WriteToXML(ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("segment")
        v.WriteAttributeString("CID", ID)

        v.WriteElementString("x", x)
        v.WriteElementString("y", y)
        v.WriteElementString("xint", xint)
        v.WriteElementString("yint", yint)
        v.WriteElementString("type", type)
        v.WriteElementString("Arcsetter", Arcsetter)
        v.WriteElementString("Rarc", Rarc)
        v.WriteElementString("Xcarc", Xcarc)
        v.WriteElementString("Ycarc", Ycarc)
        v.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Each child's text is converted implicitly back to the field's type; unknown names are
    ''' ignored, and fields with no element keep their current values.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)

        For Each Node As Xml.XmlNode In xl
            Select Case Node.LocalName
                Case "x" : x = Node.InnerText
                Case "y" : y = Node.InnerText
                Case "xint" : xint = Node.InnerText
                Case "yint" : yint = Node.InnerText
                Case "type" : type = Node.InnerText
                Case "Arcsetter" : Arcsetter = Node.InnerText
                Case "Rarc" : Rarc = Node.InnerText
                Case "Xcarc" : Xcarc = Node.InnerText
                Case "Ycarc" : Ycarc = Node.InnerText
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Appends this piece's vertices, with (xo, yo) as its start; a straight piece adds only its
    ''' end point, because the start was added by the previous piece.
    ''' </summary>
    Public Sub AddXY(ByRef xl As List(Of Double), ByRef yl As List(Of Double), Optional ByRef xo As Double = 0, Optional ByRef yo As Double = 0)

        If Me.type = 0 Then
            xl.Add(Me.x)
            yl.Add(Me.y)
        ElseIf Me.type = 1 Then

            ArcPoints(xo, yo, xl, yl)

        End If

    End Sub

    ''' <summary>
    ''' Samples an arc from (xo, yo) to (x, y) through (xint, yint) and appends the points after the
    ''' start, ending exactly on (x, y); any other Arcsetter adds nothing.
    ''' </summary>
    Public Sub ArcPoints(ByRef xo As Double, ByRef yo As Double, ByRef xl As List(Of Double), ByRef yl As List(Of Double))

        If Me.Arcsetter = "Through Two Points" Then
            Me.SegmentSetter = "Arc (Circle; Start Point, Center, End Point)"
            ' The centre is equidistant from all three points; equating squared distances gives
            ' two linear equations, A*cx + B*cy = E and C*cx + D*cy = F.
            Dim A = 2 * (xo - Me.x)
            Dim B = 2 * (yo - Me.y)
            Dim C = 2 * (xo - Me.xint)
            Dim D = 2 * (yo - Me.yint)
            Dim E = (xo ^ 2 - Me.x ^ 2 + yo ^ 2 - Me.y ^ 2)
            Dim F = (xo ^ 2 - Me.xint ^ 2 + yo ^ 2 - Me.yint ^ 2)
            ' Solved by elimination; if xo equals xint or the points are collinear, the division
            ' yields NaN or Infinity, which the check below catches.
            Dim cy = (E - A * F / C) / (B - A * D / C)
            Dim cx = (F - D * cy) / C
            Dim r As Double = Math.Sqrt((xo - cx) ^ 2 + (yo - cy) ^ 2)
            cy = (E - A * F / C) / (B - A * D / C)
            cx = (F - D * cy) / C
            ' With no usable circle, the chord midpoint is added instead.
            If Double.IsNaN(r) Or Double.IsInfinity(r) Then
                xl.Add((xo + Me.x) / 2)
                yl.Add((yo + Me.y) / 2)
                Exit Sub
            End If


            ' Angles around the centre are shifted into [0, 2π) so they can be compared directly.
            Dim fi0 As Double = Math.Atan2(yo - cy, xo - cx)
            If fi0 < 0.0 Then fi0 += 2 * Math.PI
            Dim fix As Double = Math.Atan2(Me.y - cy, Me.x - cx)
            If fix < 0.0 Then fix += 2 * Math.PI
            Dim fin As Double = Math.Atan2(Me.yint - cy, Me.xint - cx)
            If fin < 0.0 Then fin += 2 * Math.PI
            ' If the through point's angle lies outside the range between start and end, the arc
            ' takes the long way; e.g. centre (0,0), start (1,0), end (0,1) and through (-1,0)
            ' give fi0 = 0, fix = π/2 and fin = π, so the sweep is 3π/2.
            If (fin > Math.Max(fix, fi0)) Or (fin < Math.Min(fix, fi0)) Then

                ' sweep/2/180*360 equals the sweep in radians, which is at most 2π, so the ceiling
                ' term is at most 1 and n comes out as 25.
                Dim n As Integer = Math.Max(25, Math.Ceiling((2 * Math.PI - Math.Abs(fix - fi0)) / 2 / 180 * 360 / 15))
                For i As Integer = 1 To n - 1
                    Dim s = 1.0
                    ' Moving away from the end's side: when fix > fi0 the angle decreases, and fi0
                    ' − (2π − (fix − fi0)) lands on fix − 2π, the same direction as fix.
                    If fix > fi0 Then s = -1.0
                    Dim fi As Double = fi0 + s * i / n * (2 * Math.PI - Math.Abs(fix - fi0))
                    xl.Add(cx + Math.Cos(fi) * r)
                    yl.Add(cy + Math.Sin(fi) * r)
                Next
                ' The exact end point is added so rounding in cos and sin does not shift the join
                ' with the next piece.
                xl.Add(Me.x)
                yl.Add(Me.y)
                Exit Sub

            End If
            ' Short way: the angle moves linearly from fi0 to fix in n1 steps, and i = 0 is
            ' skipped because the start is already in the list.
            Dim n1 As Integer = Math.Max(25, Math.Ceiling(Math.Abs(fix - fi0) / 2 / 180 * 360 / 15))
            For i As Integer = 1 To n1 - 1
                Dim fi As Double = fi0 + i / n1 * (fix - fi0)
                xl.Add(cx + Math.Cos(fi) * r)
                yl.Add(cy + Math.Sin(fi) * r)
            Next
            xl.Add(Me.x)
            yl.Add(Me.y)
            Exit Sub
        ElseIf Me.Arcsetter = "Through Three Points" Then

            Me.SegmentSetter = "Arc (3 points on Circle)"
            Dim xi As Double = Nothing
            Dim yi As Double = Nothing
            Dim x1 As Double = Nothing
            Dim ai As Double = Nothing
            Dim r As Double = Nothing

            ' ai is the slope of the perpendicular bisector of the chord from start to end; for a
            ' horizontal chord it stays 0 and the special case below is used.
            If (Me.y <> yo) Then
                ai = -(Me.x - xo) / (Me.y - yo)
            End If

            Dim cx As Double = Nothing
            Dim cy As Double = Nothing
            ' Intercept of that bisector, which passes through the chord midpoint.
            Dim xci As Double = (Me.y + yo) / 2 - ai * ((xo + Me.x) / 2)


            ' These are squared lengths, which the test below needs.
            Dim A = (xint - Me.x) ^ 2 + (yint - Me.y) ^ 2 ' first cord length
            Dim B = (xint - xo) ^ 2 + (yint - yo) ^ 2 ' second cord length
            Dim C = (Me.x - xo) ^ 2 + (Me.y - yo) ^ 2 ' third cord length

            ' By the law of cosines, A ≤ B + C means the angle at the start is at most 90°, and B
            ' ≤ C + A means the same at the end; otherwise the midpoint fallback at the bottom is
            ' used.
            If (A <= (C + B)) Then
                If (B <= (C + A)) Then


                    ' Places (xi, yi) on the bisector, taking x = xint or y = yint depending on
                    ' whether the through point is farther from the midpoint horizontally or
                    ' vertically.
                    If (Math.Abs(xint - (Me.x + xo) / 2) > Math.Abs(yint - (Me.y + yo) / 2)) Then

                        xi = xint
                        yi = xint * ai + xci

                    Else

                        xi = (yint - xci) / ai
                        yi = yint

                    End If




                    ' (xi, yi) lies on the bisector, so this r is its distance to both the start
                    ' and the end.
                    r = Math.Sqrt((xo - xi) ^ 2 + (yo - yi) ^ 2)

                    ' Horizontal chord: the bisector is vertical, so xi is the midpoint x; (cx,
                    ' cy) is the point r above or below (xi, yi), on the side away from the chord.
                    If (Me.y = yo) Then

                        cx = (Me.x + xo) / 2 ' center coordinates of three point circle
                        yi = yint
                        xi = (Me.x + xo) / 2
                        r = Math.Sqrt((xo - xi) ^ 2 + (yo - yi) ^ 2)
                        If (yi >= Me.y) Then
                            cy = yi - r
                        Else
                            cy = yi + r
                        End If

                    ElseIf (Me.x = xo) Then

                        ' Vertical chord: yi is the midpoint y, and (cx, cy) is offset by r
                        ' horizontally.
                        cy = (Me.y + yo) / 2 ' center coordinates of three point circle
                        xi = xint
                        yi = (Me.y + yo) / 2
                        r = Math.Sqrt((xo - xi) ^ 2 + (yo - yi) ^ 2)
                        If (xint >= Me.x) Then
                            cx = xi - r
                        Else
                            cx = xi + r
                        End If

                    Else

                        ' Solves the quadratic for points on the bisector at distance r from (xi,
                        ' yi); the root is chosen by which side of the midpoint xi falls.
                        If (xi < (Me.x + xo) / 2) Then

                            x1 = (2 * ai * xci - 2 * ai * yi - 2 * xi) ^ 2 - 4 * (ai ^ 2 + 1) * (xci ^ 2 - 2 * xci * yi + yi ^ 2 + xi ^ 2 - r ^ 2)
                            cx = (-(2 * ai * xci - 2 * ai * yi - 2 * xi) + Math.Sqrt(x1)) / (2 * (ai ^ 2 + 1))
                            cy = ai * cx + xci

                        ElseIf (xi >= (Me.x + xo) / 2) Then

                            x1 = (2 * ai * xci - 2 * ai * yi - 2 * xi) ^ 2 - 4 * (ai ^ 2 + 1) * (xci ^ 2 - 2 * xci * yi + yi ^ 2 + xi ^ 2 - r ^ 2)
                            cx = (-(2 * ai * xci - 2 * ai * yi - 2 * xi) - Math.Sqrt(x1)) / (2 * (ai ^ 2 + 1))
                            cy = ai * cx + xci

                        End If

                    End If


                    If Double.IsNaN(r) Or Double.IsInfinity(r) Then
                        xl.Add((xo + Me.x) / 2)
                        yl.Add((yo + Me.y) / 2)
                        Exit Sub
                    End If

                    ' The arc is sampled around (xi, yi) with radius r, so it starts and ends on
                    ' the chord's end points.
                    Dim fi0 As Double = Math.Atan2(yo - yi, xo - xi)
                    If fi0 < 0.0 Then fi0 += 2 * Math.PI
                    Dim fix As Double = Math.Atan2(Me.y - yi, Me.x - xi)
                    If fix < 0.0 Then fix += 2 * Math.PI
                    ' The direction from (xi, yi) toward (cx, cy) plays the role the through
                    ' point's angle plays in the two-point branch when choosing between the short
                    ' and long sweep.
                    Dim fin As Double = Math.Atan2(cy - yi, cx - xi)
                    If fin < 0.0 Then fin += 2 * Math.PI
                    If (fin > Math.Max(fix, fi0)) Or (fin < Math.Min(fix, fi0)) Then

                        Dim n As Integer = Math.Max(25, Math.Ceiling((2 * Math.PI - Math.Abs(fix - fi0)) / 2 / 180 * 360 / 15))
                        For i As Integer = 1 To n - 1
                            Dim s = 1.0
                            If fix > fi0 Then s = -1.0
                            Dim fi As Double = fi0 + s * i / n * (2 * Math.PI - Math.Abs(fix - fi0))
                            xl.Add(xi + Math.Cos(fi) * r)
                            yl.Add(yi + Math.Sin(fi) * r)
                        Next
                        xl.Add(Me.x)
                        yl.Add(Me.y)
                        Exit Sub

                    End If
                    Dim n1 As Integer = Math.Max(25, Math.Ceiling(Math.Abs(fix - fi0) / 2 / 180 * 360 / 15))
                    For i As Integer = 1 To n1 - 1
                        Dim fi As Double = fi0 + i / n1 * (fix - fi0)
                        xl.Add(xi + Math.Cos(fi) * r)
                        yl.Add(yi + Math.Sin(fi) * r)
                    Next
                    xl.Add(Me.x)
                    yl.Add(Me.y)
                    Exit Sub


                End If

            End If

            ' Reached when a triangle angle test fails; only the chord midpoint is added.
            xl.Add((xo + Me.x) / 2)
            yl.Add((yo + Me.y) / 2)
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' True when (x, y) lies within 0.0001 of the circle of radius Rarc centred on (Xcarc, Ycarc);
    ''' a zero radius is rejected first.
    ''' </summary>
    Public Function inarc(ByVal x As Double, ByVal y As Double)

        If Me.Rarc = 0.0 Then Return False

        If Math.Abs(Math.Sqrt((x - Me.Xcarc) ^ 2 + (y - Me.Ycarc) ^ 2) - Me.Rarc) < 0.0001 Then

            If Math.Abs(Math.Sqrt((x - Me.Xcarc) ^ 2 + (y - Me.Ycarc) ^ 2) - Me.Rarc) < 0.0001 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For a straight piece, builds the rectangle reaching width on each side of the line from (xo,
    ''' yo) to (x, y) and ray-casts (xp, yp) against it; arcs are not tested.
    ''' </summary>
    Public Function isInsideSegment(ByVal xo As Double, ByVal yo As Double, ByVal xp As Double, ByVal yp As Double, ByVal width As Double)

        If Me.type = 0 Then

            Dim xol As New List(Of Double)
            Dim yol As New List(Of Double)

            Dim xp1 As Double
            Dim xp2 As Double
            Dim xp3 As Double
            Dim xp4 As Double
            Dim yp1 As Double
            Dim yp2 As Double
            Dim yp3 As Double
            Dim yp4 As Double

            ' For a horizontal or vertical line, the corners are offset by width straight across
            ' the line.
            If yo = Me.y Then
                xp1 = xo
                xp2 = xo
                xp3 = Me.x
                xp4 = Me.x
                yp1 = yo - width
                yp2 = yo + width
                yp3 = Me.y + width
                yp4 = Me.y - width
            ElseIf xo = Me.x Then
                xp1 = Me.x - width
                xp2 = Me.x + width
                xp3 = xo + width
                xp4 = xo - width
                yp1 = Me.y
                yp2 = Me.y
                yp3 = yo
                yp4 = yo
            Else
                ' c is the slope of the perpendicular; the quadratic finds the two points at
                ' distance width from each end along it, and the larger-x root at both ends is on
                ' the same side, so the corners go around in order.
                Dim c = -(Me.x - xo) / (Me.y - yo)
                Dim d = yo - c * xo
                Dim y1 = (2 * c * d - 2 * c * yo - 2 * xo) ^ 2 - 4 * (c ^ 2 + 1) * (d ^ 2 - 2 * d * yo + yo ^ 2 + xo ^ 2 - width ^ 2)
                xp1 = (-(2 * c * d - 2 * c * yo - 2 * xo) + Math.Sqrt(y1)) / (2 * (c ^ 2 + 1))
                yp1 = c * xp1 + d
                xp4 = (-(2 * c * d - 2 * c * yo - 2 * xo) - Math.Sqrt(y1)) / (2 * (c ^ 2 + 1))
                yp4 = c * xp4 + d
                d = Me.y - c * Me.x
                y1 = (2 * c * d - 2 * c * Me.y - 2 * Me.x) ^ 2 - 4 * (c ^ 2 + 1) * (d ^ 2 - 2 * d * Me.y + Me.y ^ 2 + Me.x ^ 2 - width ^ 2)
                xp2 = (-(2 * c * d - 2 * c * Me.y - 2 * Me.x) + Math.Sqrt(y1)) / (2 * (c ^ 2 + 1))
                yp2 = c * xp2 + d
                xp3 = (-(2 * c * d - 2 * c * Me.y - 2 * Me.x) - Math.Sqrt(y1)) / (2 * (c ^ 2 + 1))
                yp3 = c * xp3 + d
            End If

            ' The first corner is repeated so RayCasting sees a closed ring and checks the closing
            ' edge.
            xol.Add(xp1)
            yol.Add(yp1)

            xol.Add(xp2)
            yol.Add(yp2)

            xol.Add(xp3)
            yol.Add(yp3)

            xol.Add(xp4)
            yol.Add(yp4)

            xol.Add(xp1)
            yol.Add(yp1)

            Return RayCasting(xp, yp, xol, yol)

        End If

    End Function

    ''' <summary>
    ''' Counts crossings between the polygon edges and a segment from just beyond the polygon's
    ''' largest x and y to the test point; an odd count means inside.
    ''' </summary>
    Public Function RayCasting(ByVal xp As Double, ByVal yp As Double, ByVal xpol As List(Of Double), ByVal ypol As List(Of Double))

        ' Starting at a tiny positive value keeps the maxima at least that large even when every
        ' vertex is negative.
        Dim xmax = 1 * 10 ^ -50

        Dim ymax = 1 * 10 ^ -50

        For i As Integer = 0 To xpol.Count - 1
            xmax = Math.Max(xmax, xpol(i))
            ymax = Math.Max(ymax, ypol(i))
        Next


        Dim c As Integer = 0

        ' Pushes the ray start slightly past the maxima so it lies outside the polygon.
        Dim xi As Double = xmax + Math.Abs(1 * 10 ^ -16 * xmax)
        If xi = 0 Then xi = 1
        Dim yi As Double = ymax + Math.Abs(1 * 10 ^ -16 * ymax)
        If yi = 0 Then yi = 1
        ' Edges run from each vertex to the next, so the list must end with a copy of its first
        ' vertex.
        For i As Integer = 0 To xpol.Count - 2

            Dim intersection As Object = SegmentsIntersecting(New MeshSegment(New MeshNode(0, xpol(i), ypol(i), 0), New MeshNode(0, xpol(i + 1), ypol(i + 1), 0)), New MeshSegment(New MeshNode(0, xi, yi, 0), New MeshNode(0, xp, yp, 0)))

            ' Result codes 1 and 2 from SegmentsIntersecting end the test with True at once; only
            ' code 3 counts as a crossing.
            If intersection(0) = 1 Or intersection(0) = 2 Then Return True
            If intersection(0) = 3 Then c += 1


        Next

        ' Even crossings mean outside, e.g. 0 or 2 give False and 1 gives True.
        If (c Mod 2 = 0) Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' z component of the 2D cross product of u and v; positive when v turns counter-clockwise from
    ''' u, and the x and y members are late-bound.
    ''' </summary>
    Public Function cross2D(u, v)

        Return (u.x * v.y - u.y * v.x)

    End Function

End Class
