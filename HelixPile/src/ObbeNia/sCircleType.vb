' Models circles and points for a Y-up drawing, along with the geometry for circle intersections
' and overlap areas. sCircleType keeps a centre and a radius, and it caches its bounding box in
' the base class's boundBox field. Move and rotateDeg set a dirty flag so the next getBoundBox
' call rebuilds that box, and Draw paints it as an outline, a disk or a ring.
' calculateCircleOverlapArea passes the points from intersectWithCirce, plus bearings from
' sVertexType.ThemBproper, into segment areas. The box's Y is its top edge (Center.Y + Radius), so
' every GDI+ call negates Y; for example, centre (10,5) with radius 2 gives box (8,7,4,4), drawn
' at screen Y -7.
Option Compare Text

Namespace ObbeNia
Public Class sCircleType
    '
    Inherits sEntityGeneric
    '
    Public Sub New()
        MyBase.New("model", "ByLayer")
    End Sub
    '
    Public Sub New(centerPt As sVertexType,
                   radiusCir As Double)
        MyBase.New("model", "ByLayer")
        ' Only the coordinate values are copied, so later moves of this circle leave centerPt
        ' unchanged.
        Me.Center.X = centerPt.X
        Me.Center.Y = centerPt.Y
        Me.Radius = radiusCir
    End Sub
    '
    Friend Center As New sVertexType
    Friend Radius As Double
    ''' <summary>
    ''' Draw uses this flag to choose between a brush fill and an outline drawn with the layer pen
    ''' at the given scale.
    ''' </summary>
    Friend IsFilled As Boolean = False
    ''' <summary>
    ''' Declared without a type and starting at 1, so a filled circle is drawn as a ring with a hole
    ''' of this radius unless a caller sets it to zero or less; the two ellipses in one GraphicsPath
    ''' use the default alternate fill mode, which leaves the inner disk empty.
    ''' </summary>
    Friend InnerRadius = 1
    '
    Friend _boundsDirty As Boolean = False
    '
    Public Overrides Function getBoundBox() As RectangleF
        '
        If boundBox = Nothing Or _boundsDirty = True Then
            '
            boundBox = New RectangleF((Center.X - Radius),
                                      (Center.Y + Radius),
                                      (Radius * 2),
                                      (Radius * 2))
        End If
        '
        Return boundBox
        '
    End Function
    '
    Friend Function intersectWithCirce(ByRef secondCircle As sCircleType) As List(Of sVertexType)
        ' x1,y1 = circle 1 center
        ' r1 = radius of circle 1, also represented by D1
        ' x2,y2 = circle 2 center
        ' r2 = radius of circle 2, also represented by D2
        Dim x1 As Double = Me.Center.X
        Dim y1 As Double = Me.Center.Y
        Dim x2 As Double = secondCircle.Center.X
        Dim y2 As Double = secondCircle.Center.Y
        ' Only the squares of dx and dy are used, so their sign does not affect distD.
        Dim dx As Double = Me.Center.X - secondCircle.Center.X
        Dim dy As Double = (Me.Center.Y - secondCircle.Center.Y)
        '
        Dim distD As Double = Math.Sqrt(dx * dx + dy * dy)
        '
        If distD > Me.Radius + secondCircle.Radius Then
            ' The circles are apart, so Nothing is returned rather than an empty list, and callers
            ' must test for Nothing.
            Return Nothing
        End If
        '
        If distD < Math.Abs(Me.Radius - secondCircle.Radius) Then
            ' One circle lies wholly inside the other; this also catches concentric circles of
            ' different radii, because 0 is less than the radius difference.
            Return Nothing
        End If
        '
        If distD = vbsDoubleZero AndAlso Me.Radius = secondCircle.Radius Then
            ' Identical circles share every point, and going on would divide by a zero distD.
            Return Nothing
        End If
        '
        Dim output As New List(Of sVertexType)
        '

        ' a = (r0^2 - r1^2 + d^2 ) / (2 * d)
        Dim a As Double = (Math.Pow(Me.Radius, vbsDoublePow2) - Math.Pow(secondCircle.Radius, vbsDoublePow2) + Math.Pow(distD, 2)) /
                          (vbsDoublePow2 * distD)
        ' h = sqrt( r0^2 - a^2)
        Dim h As Double = Math.Sqrt(Math.Pow(Me.Radius, vbsDoublePow2) - (a * a))
        ' a is the distance along the centre line from this centre to the chord's midpoint (x,y),
        ' and h is half the chord; for two unit circles centred at (0,0) and (1,0), a = 0.5, h ≈
        ' 0.866 and the midpoint is (0.5,0).
        Dim x As Double = x1 + (a * (x2 - x1)) / distD
        Dim y As Double = y1 + (a * (y2 - y1)) / distD
        ' The two points lie h either side of the midpoint, perpendicular to the centre line; in
        ' the example, solutionOne is (0.5,-0.866) and solutionTwo is (0.5,0.866).
        Dim solutionOne As New sVertexType(x + (h * (y2 - y1)) / distD,
                                      y - (h * (x2 - x1)) / distD, 0)
        Dim solutionTwo As New sVertexType(x - (h * (y2 - y1)) / distD,
                                      y + (h * (x2 - x1)) / distD, 0)
        '

        output.Add(solutionOne)
        '
        If distD <> Me.Radius + secondCircle.Radius Then

            ' A single point is returned only when the distance equals the radius sum under exact
            ' Double equality; at internal tangency h is zero in exact arithmetic, so the second
            ' point matches the first.
            output.Add(solutionTwo)
        End If
        '
        Return output
        '
    End Function
    '
    Friend Overrides Function Draw(ByRef graph As System.Drawing.Graphics,
                                   ByRef layerCollection As classEntitiesCollection,
                                   ByRef scale As Double) As Boolean
        '
        Dim boundBox As RectangleF = getBoundBox()
        '
        If Me.IsFilled Then
            '
            Dim brush As SolidBrush = layerCollection.getBrushFromColor(color, layer)
            '
            If Me.InnerRadius > vbsIntZero Then
                '
                Dim radius_r As Single = CSng(Me.InnerRadius)
                '
                Dim currentPath As New System.Drawing.Drawing2D.GraphicsPath
                '
                currentPath.AddEllipse(boundBox.X,
                                       -boundBox.Y,
                                       boundBox.Width,
                                       boundBox.Height)
                '
                currentPath.AddEllipse(CSng(Me.Center.X - radius_r),
                                       CSng(-(Me.Center.Y + radius_r)),
                                       CSng(radius_r * 2),
                                       CSng(radius_r * 2))
                '
                graph.FillPath(brush, currentPath)
                '
            Else
                '
                graph.FillEllipse(brush,
                                  boundBox.X,
                                  -boundBox.Y,
                                    boundBox.Width,
                                    boundBox.Height)

            End If
            '
        Else
            '
            Dim pen As Pen = layerCollection.getPenFromAttributes(Me, scale)
            '
            graph.DrawEllipse(pen,
                             boundBox.X,
                             -boundBox.Y,
                             boundBox.Width,
                             boundBox.Height)
            '
        End If
        '
    End Function
    '
    Friend Overrides Sub Move(dX As Double, dY As Double, dZ As Double)
        '
        Me.Center.move(dX, dY, dZ)
        ' Only the centre moves, and the flag makes the next getBoundBox rebuild the box around
        ' it.
        Me._boundsDirty = True
        '
    End Sub

    ''' <summary>
    ''' The centre turns about the world origin rather than about the circle, and the radius is
    ''' kept.
    ''' </summary>
    Friend Overrides Sub rotateDeg(rotationDeg As Double)
        '
        Me.Center.rotateDeg(rotationDeg)
        Me._boundsDirty = True
        '
    End Sub

    ''' <summary>
    ''' D1 and D2 are diameters, halved into radii. Circle 1 sits at the origin and circle 2 at
    ''' (distance,0), so the chord is vertical. Separate, nested or identical circles return 0.
    ''' </summary>
    Public Shared Function calculateCircleOverlapArea(D1 As Double, D2 As Double, distance As Double) As Double
        '
        ' calculate area of overlap of circle 1 with circle 2
        ' (http://mathworld.wolfram.com/Circle-CircleIntersection.html)
        Dim cc1 As New sCircleType(New sVertexType(vbsDoubleZero, vbsDoubleZero, vbsDoubleZero),
                               D1 / vbsDoublePow2)
        '
        Dim cc2 As New sCircleType(New sVertexType(distance, vbsDoubleZero, vbsDoubleZero),
                               D2 / vbsDoublePow2)
        '
        Dim points As List(Of sVertexType) = cc1.intersectWithCirce(cc2)
        '
        If points Is Nothing Then Return vbsDoubleZero
        ' A lone tangent point encloses no area.
        If points.Count < 2 Then Return vbsDoubleZero

        ' h here is the full chord length, while yp is the chord's X, the distance from circle 1's
        ' centre to the chord, and xp is the remaining distance to circle 2's centre; with D1 = D2
        ' = 2 and distance 1, h ≈ 1.732 and yp = xp = 0.5.
        Dim h As Double = points(vbsIntOne).distanceToVertex(points(vbsIntZero))
        Dim yp As Double = points(vbsIntOne).X
        Dim xp As Double = distance - points(vbsIntOne).X
        '
        Dim Acos1 As Double = (h * yp) / vbsDoublePow2
        ' Each Acos value is the area of the triangle formed by a centre and the chord, chord
        ' times distance over two, giving 0.433 each in the example.
        Dim Acos2 As Double = (h * xp) / vbsDoublePow2

        ' These are the ThemBproper bearings from circle 1's centre to both crossing points (33.33
        ' and 166.67 grads in the example), and their difference is the angle the chord subtends.
        Dim angle1_beta As Double = cc1.Center.ThemBproper(points(vbsIntOne)).getAngleDeg
        Dim angle1_alpha As Double = cc1.Center.ThemBproper(points(vbsIntZero)).getAngleDeg
        Dim maxAngle1 As Double = Math.Max(angle1_beta, angle1_alpha)
        Dim minAngle1 As Double = Math.Min(angle1_beta, angle1_alpha)
        Dim diffAngle1 As Double = maxAngle1 - minAngle1
        ' A sector of pi r² times angle over 360, minus the triangle, leaves the segment of circle
        ' 1 beyond the chord; the two segments summed give the lens area.
        Dim SectorArea1 As Double = (vbsPI * Math.Pow(cc1.Radius, vbsDoublePow2) * (diffAngle1) / vbsDoublePow360) - Acos1

        ' Circle 2's segment is built the same way from its own centre, with xp giving its
        ' triangle height.
        Dim angle2_beta As Double = cc2.Center.ThemBproper(points(vbsIntOne)).getAngleDeg
        Dim angle2_alpha As Double = cc2.Center.ThemBproper(points(vbsIntZero)).getAngleDeg
        Dim maxAngle2 As Double = Math.Max(angle2_beta, angle2_alpha)
        Dim minAngle2 As Double = Math.Min(angle2_beta, angle2_alpha)
        Dim diffAngle2 As Double = maxAngle2 - minAngle2
        Dim SectorArea2 As Double = (vbsPI * Math.Pow(cc2.Radius, vbsDoublePow2) * (diffAngle2) / vbsDoublePow360) - Acos2

        ' area of overlap of circle 1 with circle 2
        Return (SectorArea1 + SectorArea2)
        '
    End Function
    '
End Class

''' <summary>
''' A mutable point; Z is carried along, but the planar routines below ignore it.
''' </summary>
Public Class sVertexType
    '
    Public Property X As Double = vbsDoubleZero
    Public Property Y As Double = vbsDoubleZero
    Public Property Z As Double = vbsDoubleZero
    '
    Public Sub New()
    End Sub
    '
    Public Sub New(pX As Double,
                   pY As Double,
                   Optional pZ As Double = 0)
        Me.X = pX
        Me.Y = pY
        Me.Z = pZ
    End Sub
    '
    Friend Function clone() As sVertexType
        ' Every member is a Double property, so the shallow MemberwiseClone copy shares no state
        ' with the source.
        Return MyBase.MemberwiseClone
    End Function
    ''' <summary>
    ''' The arguments are offsets, and the ByRef overload also treats pt's coordinates as an offset
    ''' rather than a target.
    ''' </summary>
    Friend Sub move(dX As Double,
                    dY As Double,
                    dZ As Double)
        '
        Me.X += dX
        Me.Y += dY
        Me.Z += dZ
        '
    End Sub
    '
    Friend Sub move(ByRef pt As sVertexType)
        '
        Me.move(pt.X, pt.Y, pt.Z)
        '
    End Sub
    ''' <summary>
    ''' Rotates about the origin by the negated angle, so a positive angle turns clockwise in Y-up
    ''' space; π/2 takes (1,0) to (0,-1). Z is left untouched.
    ''' </summary>
    Friend Sub rotateRad(rotateAngleRadiants As Double)
        '
        Dim newX, newY As Double
        Dim Cx, Sx As Double
        Cx = Math.Cos(-rotateAngleRadiants)
        Sx = Math.Sin(-rotateAngleRadiants)

        ' Both new values are worked out before either is assigned, so newY still uses the
        ' original X.
        newX = Me.X * Cx - Me.Y * Sx
        newY = Me.X * Sx + Me.Y * Cx

        Me.X = newX
        Me.Y = newY
        '
        '
    End Sub
    '
    Friend Sub rotateDeg(deg As Double)
        '
        Try
            ' Any exception is swallowed, leaving the point where it was.
            Me.rotateRad(deg * vbsPI / vbsDoublePow180)
        Catch ex As Exception
        End Try
        '
    End Sub
    Friend Function themA_deg(alpha As Double, dist As Double) As sVertexType
        Return themA_rad(alpha * vbsPI / vbsDoublePow180, dist)
    End Function
    Friend Function themA_grad(alpha As Double, dist As Double) As sVertexType
        Return themA_rad(alpha * vbsPI / vbsDoublePow200, dist)
    End Function
    ''' <summary>
    ''' The result lies dist away along bearing alpha, measured from +Y toward +X (sine for X,
    ''' cosine for Y), which matches ThemBproper; from (1,1), alpha 0 and dist 5 give (1,6), and Z
    ''' stays 0.
    ''' </summary>
    Friend Function themA_rad(alpha As Double, dist As Double) As sVertexType
        Dim ptX As New sVertexType With
        {
        .X = Me.X + dist * Math.Sin(alpha),
        .Y = Me.Y + dist * Math.Cos(alpha)
        }
        '
        Return ptX
        '
    End Function
    ''' <summary>
    ''' Y is negated because screen Y grows downward, and the Doubles are narrowed to Single.
    ''' </summary>
    Friend Function convert2screenPointF() As PointF
        '
        Return New PointF(Me.X, -Me.Y)
        '
    End Function
    ''' <summary>
    ''' The offset is added in world terms before negating Y, so a positive offsetY moves the point
    ''' up.
    ''' </summary>
    Friend Function convert2offsetScreenPointF(offsetX As Double, offsetY As Double) As PointF
        '
        Return New PointF(Me.X + offsetX, -Me.Y - offsetY)
        '
    End Function
    '
    Friend Function distanceToVertex(ByRef pt As sVertexType) As Double
        ' Only planar distance; Z is ignored.
        Return Math.Sqrt((pt.X - Me.X) ^ vbsDoublePow2 + (pt.Y - Me.Y) ^ vbsDoublePow2)
    End Function
    '
    Public Function ThemBproper(ByRef SB As sVertexType) As sPolar
        ' Returns the distance plus a bearing in grads, clockwise from +Y: 0 along +Y, 100 along
        ' +X, 200 along -Y and 300 along -X. Alfa is the acute angle to the Y axis; for dX = 1 and
        ' dy = -1, Alfa is 50 and the result is 150.
        Dim PT_Polar As New sPolar
        Dim dX, dy As Double
        Dim Alfa As Double
        Dim angleGrad As Double
        dX = SB.X - Me.X
        dy = SB.Y - Me.Y
        PT_Polar.distance = Math.Sqrt((dX) ^ vbsDoublePow2 + (dy) ^ vbsDoublePow2)
        If (dy <> vbsDoubleZero) Then
            Alfa = Math.Abs(Math.Atan(dX / dy) * vbsDoublePow200 / vbsPI)
        End If
        If dX > vbsDoubleZero Then
            If dy > vbsDoubleZero Then
                'ho già alpha
                angleGrad = Alfa
            ElseIf dy < vbsDoubleZero Then
                angleGrad = vbsDoublePow200 - Alfa
            Else
                angleGrad = vbsDoublePow100
            End If
        ElseIf dX < vbsDoubleZero Then
            If dy > vbsDoubleZero Then
                angleGrad = vbsDoublePow400 - Alfa
            ElseIf dy < vbsDoubleZero Then
                angleGrad = vbsDoublePow200 + Alfa
            Else
                angleGrad = vbsDoublePow300
            End If
        Else
            ' Coincident points and points straight above both get bearing 0.
            If (dy = vbsDoubleZero) Then angleGrad = vbsDoubleZero
            If (dy > vbsDoubleZero) Then angleGrad = vbsDoubleZero
            If (dy < vbsDoubleZero) Then angleGrad = vbsDoublePow200
        End If
        PT_Polar.setAngleGrad(angleGrad)
        Return PT_Polar
    End Function
    '
    Friend Function ThemB(ByRef SB As sVertexType) As sPolar
        Dim PT_Polar As New sPolar
        Dim dX, dy As Double
        Dim Alfa As Double
        dX = SB.X - Me.X
        dy = SB.Y - Me.Y
        PT_Polar.distance = Math.Sqrt((dX) ^ vbsDoublePow2 + (dy) ^ vbsDoublePow2)
        ' Treats a dy below vbsDoubleEps10 as zero, so dX/dy is never taken with a near-zero
        ' divisor, and picks fixed angles from the sign of dX.
        If (Math.Abs(dy) < vbsDoubleEps10) Then
            If (dX = vbsDoubleZero) Then PT_Polar.setAngleRad(vbsDoubleZero)
            If (dX > vbsDoubleZero) Then PT_Polar.setAngleRad(vbsDoublePowPI2)
            If (dX < vbsDoubleZero) Then PT_Polar.setAngleRad(3 * vbsDoublePowPI2)
        ElseIf dy > vbsDoubleZero Then
            Alfa = Math.Atan(dX / dy)
            If (dX >= vbsDoubleZero) Then
                PT_Polar.setAngleRad(-Alfa)
            Else
                PT_Polar.setAngleRad(NumberConstants.GetDouble(397) - Alfa)
            End If
        Else
            Alfa = Math.Atan(dX / dy)
            If Math.Abs(dX) < vbsDoubleEps10 Then
                PT_Polar.setAngleRad(vbsPI)
            Else
                PT_Polar.setAngleRad(vbsPI - Alfa)
            End If
        End If
        '
        Return PT_Polar
        '
    End Function

    '
    Friend Function projectOnLine(ByRef refLine As slineType) As sVertexType
        '
        Dim vertX As New sVertexType
        ' Finds the foot of the perpendicular from this point to refLine's infinite line; eq.V
        ' marks a vertical line at x = eq.a, and otherwise y = k·x + a.
        Dim eq As sLineEquation = refLine.getEquation
        '
        Dim m As Double = eq.k
        Dim b As Double = eq.a
        '
        If eq.V Then
            '
            vertX.Y = Me.Y
            vertX.X = eq.a
        Else
            '
            If m <> vbsDoubleZero Then
                '
                Dim b2 As Double = Me.Y + (1.0 / m) * Me.X
                ' The perpendicular through the point has slope -1/m and intercept b2, and
                ' equating the two lines gives X; for line y = x and point (2,0), b2 = 2 and the
                ' foot is (1,1).
                vertX.X = (b2 - b) / (m + (1.0 / m))
                vertX.Y = eq.k * vertX.X + b
                '
            Else
                ' On a horizontal line the foot lies straight above or below the point.
                vertX.X = Me.X
                vertX.Y = b
            End If
            '
        End If
        '
        vertX.Z = Me.Z
        '
        Return vertX
        '
    End Function
    Friend Function checkCoincidence(ByRef pt As sVertexType,
                                 checkZattribute As Boolean,
                                 Optional eps As Double = 0.000001) As Boolean
        ' ret becomes False when X and Y both differ by less than eps (strict) and stays True
        ' otherwise; with checkZattribute, a True result also needs Z within eps.
        Dim ret As Boolean = True
        Dim dX As Double = Math.Abs(Me.X - pt.X)
        Dim dY As Double = Math.Abs(Me.Y - pt.Y)
        Dim dZ As Double = Math.Abs(Me.Z - pt.Z)
        If dX < eps And dY < eps Then
            ret = False
        End If
        If checkZattribute Then ret = ret And (dZ < eps)
        Return ret
    End Function
End Class

''' <summary>
''' A vertex that also carries a bulge and start and end widths for polyline segments.
''' </summary>
Public Class sPolylineVertexType
    '
    Inherits sVertexType
    '
    Public Property bulge As Double = vbsDoubleZero
    Public Property startWidth As Double
    Public Property endWidth As Double
    '
    Public Sub New()
    End Sub
    '
    Public Sub New(pX As Double,
                   pY As Double,
                   Optional pZ As Double = 0)
        Me.X = pX
        Me.Y = pY
        Me.Z = pZ
    End Sub
    '
    Public Sub New(ByRef ver As sVertexType,
                   Optional vBuldge As Double = 0)
        Me.X = ver.X
        Me.Y = ver.Y
        Me.Z = ver.Z
        Me.bulge = vBuldge
    End Sub
    '
    Friend Function toVertex() As sVertexType
        ' The bulge and widths are dropped.
        Return New sVertexType(Me.X, Me.Y, Me.Z)
    End Function
    '
    Friend Function clone() As sPolylineVertexType
        ' Coordinates and bulge are copied, while startWidth and endWidth come back at 0.
        Return New sPolylineVertexType(Me.X, Me.Y, Me.Z) With
        {.bulge = Me.bulge}
    End Function
    '
End Class
End Namespace
