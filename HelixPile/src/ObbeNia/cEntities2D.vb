' Defines three 2D drawing entities built on sEntityGeneric: a straight line, a single-line text
' and a circular arc. Each one overrides getBoundBox, Draw, Move and rotateDeg, so a caller can
' handle them the same way. Geometry is stored in y-up world coordinates. Each Draw call negates Y
' before painting on a GDI+ Graphics, and gets its pen, brush or font from the
' classEntitiesCollection passed in. The line class adds its own geometry helpers: intersections,
' offsets, extension, arrow heads and extrusion. These return new lines or polylines, except where
' they modify the line's own vertices.
Namespace ObbeNia
Public Class slineType
    Inherits sEntityGeneric


    ''' <summary>
    ''' These constants index the two-element Vertices array. ThirdSlotIndex and FourthSlotIndex
    ''' never index it; they are only compared with the considerExtremes argument of
    ''' calcIntersectionWithLineContained.
    ''' </summary>
    Friend Const EndVertexIndex = 0
    Friend Const StartVertexIndex = 1
    Friend Const ThirdSlotIndex = 2
    Friend Const FourthSlotIndex = 3

    ''' <summary>
    ''' An upper bound of 1 gives exactly two slots, 0 and 1, so every method reads both endpoints
    ''' through EndVertexIndex and StartVertexIndex.
    ''' </summary>
    Friend Vertices(1) As sVertexType

    Public Sub New()
        MyBase.New(NameOf(sLineType), "Line")
        Vertices(EndVertexIndex) = New sVertexType
        Vertices(StartVertexIndex) = New sVertexType
    End Sub
    ''' <summary>
    ''' The endpoints are cloned, so later edits to this line do not go through the caller's vertex
    ''' objects.
    ''' </summary>
    Public Sub New(ByVal ver1 As sVertexType, ver2 As sVertexType, Optional _layer As String = "0", Optional _col As String = "ByLayer", Optional lType As String = "ByLayer")
        MyBase.New(NameOf(sLineType), "Line")
        Vertices(EndVertexIndex) = ver1.clone
        Vertices(StartVertexIndex) = ver2.clone
        layer = _layer
        color = _col
        lineType = lType
    End Sub
    ''' <summary>
    ''' Both endpoints get Z = 0, and lineType keeps its base default because this overload has no
    ''' parameter for it.
    ''' </summary>
    Public Sub New(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional _layer As String = "0", Optional _col As String = "ByLayer")
        MyBase.New(NameOf(sLineType), "Line")
        Vertices(EndVertexIndex) = New sVertexType(x1, y1, 0)
        Vertices(StartVertexIndex) = New sVertexType(x2, y2, 0)
        layer = _layer
        color = _col
    End Sub
    Public Function length() As Double
        length = Vertices(EndVertexIndex).distanceToVertex(Vertices(StartVertexIndex))
    End Function
    ''' <summary>
    ''' The box is built once and then returned from the boundBox cache. Its X and Y are the minimum
    ''' corner. For example, (2,5)-(6,1) gives X 2, Y 1, width 4, height 4.
    ''' </summary>
    Public Overrides Function getBoundBox() As RectangleF
        Dim aa As RectangleF
        If boundBox = Nothing Then
            aa.X = Math.Min(Vertices(EndVertexIndex).X, Vertices(StartVertexIndex).X)
            aa.Y = Math.Min(Vertices(EndVertexIndex).Y, Vertices(StartVertexIndex).Y)
            aa.Width = Math.Abs(Vertices(EndVertexIndex).X - Vertices(StartVertexIndex).X)
            aa.Height = Math.Abs(Vertices(EndVertexIndex).Y - Vertices(StartVertexIndex).Y)
            boundBox = aa
        End If
        getBoundBox = boundBox
    End Function
    ''' <summary>
    ''' The test is inclusive on every edge, so a point exactly on a boundary passes. A NaN
    ''' coordinate makes the comparisons false, so the function returns False.
    ''' </summary>
    Friend Function isPointInImpliedRectangle(ByRef a As sVertexType) As Boolean
        Dim xmin1, xmax1, ymin1, ymax1 As Double
        xmin1 = Math.Min(Vertices(EndVertexIndex).X, Vertices(StartVertexIndex).X)
        xmax1 = Math.Max(Vertices(EndVertexIndex).X, Vertices(StartVertexIndex).X)
        ymin1 = Math.Min(Vertices(EndVertexIndex).Y, Vertices(StartVertexIndex).Y)
        ymax1 = Math.Max(Vertices(EndVertexIndex).Y, Vertices(StartVertexIndex).Y)
        If ((xmin1 <= a.X) = False) Or ((a.X <= xmax1) = False) Then
            Return False
        End If
        If ((ymin1 <= a.Y) = False) Or ((a.Y <= ymax1) = False) Then
            Return False
        End If
        Return True
    End Function
    Friend Function getEquation() As sLineEquation
        getEquation = New sLineEquation(Vertices(EndVertexIndex), Vertices(StartVertexIndex))
    End Function
    Friend Function getMidPoint() As sVertexType
        getMidPoint = New sVertexType((Vertices(EndVertexIndex).X + Vertices(StartVertexIndex).X) / 2, (Vertices(EndVertexIndex).Y + Vertices(StartVertexIndex).Y) / 2, 0)
    End Function
    ''' <summary>
    ''' Linear interpolation from vertex 0 toward vertex 1. A value of 0 returns vertex 0 and 1
    ''' returns vertex 1, while values outside 0..1 extend past the ends. For example, (0,0)-(10,4)
    ''' with a = 0.25 gives (2.5,1,0).
    ''' </summary>
    Friend Function getPointAtDistanceFraction(ByVal a As Double) As sVertexType
        getPointAtDistanceFraction = New sVertexType(Vertices(EndVertexIndex).X + (Vertices(StartVertexIndex).X - Vertices(EndVertexIndex).X) * a, Vertices(EndVertexIndex).Y + (Vertices(StartVertexIndex).Y - Vertices(EndVertexIndex).Y) * a, 0)
    End Function
    ''' <summary>
    ''' When b is True and the point is farther than the 0.001 band from the infinite line, the
    ''' function returns the sentinel 9999 without computing a ratio.
    ''' </summary>
    Friend Function getDistanceFractionFromPoint(ByRef a As sVertexType, b As Boolean) As Double
        Dim dx, dy, px, py As Double
        If b AndAlso (pointOnWhichSide(a, 0.001) <> 0) Then
            getDistanceFractionFromPoint = 9999
            Exit Function
        End If
        dx = Vertices(StartVertexIndex).X - Vertices(EndVertexIndex).X
        dy = Vertices(StartVertexIndex).Y - Vertices(EndVertexIndex).Y
        px = a.X - Vertices(EndVertexIndex).X
        py = a.Y - Vertices(EndVertexIndex).Y
        ' The fraction is px/dx when dx is positive, otherwise py/dy when dy is positive,
        ' otherwise 0. For example, End (0,0), Start (10,0) and point (4,0) give 10 as dx, 4 as px
        ' and a result of 0.4.
        If dx > 0 Then getDistanceFractionFromPoint = px / dx : Exit Function
        If dy > 0 Then getDistanceFractionFromPoint = py / dy : Exit Function
        getDistanceFractionFromPoint = 0
    End Function
    ''' <summary>
    ''' Returns -1, EndVertexIndex (0) or StartVertexIndex (1), based on the sign of a 2D cross
    ''' product. b is the half-width of the band treated as on the line.
    ''' </summary>
    Friend Function pointOnWhichSide(ByRef a As sVertexType, Optional b As Double = 0) As Integer
        Dim validate As Double
        Dim px, py, x1, y1, x2, y2 As Double
        px = a.X
        py = a.Y
        x1 = Vertices(EndVertexIndex).X
        y1 = Vertices(EndVertexIndex).Y
        x2 = Vertices(StartVertexIndex).X
        y2 = Vertices(StartVertexIndex).Y
        ' With End (0,0) and Start (10,0), the point (5,2) gives 20 (returns -1), and (5,-2) gives
        ' -20 (returns 1). With the default b = 0 the middle band is empty, so a collinear point
        ' returns 1.
        validate = (py - y1) * (x2 - x1) - (y2 - y1) * (px - x1)
        If validate > b Then Return -1
        If (validate > -b) And (validate < b) Then Return EndVertexIndex
        Return StartVertexIndex
    End Function
    ''' <summary>
    ''' Writes the DXF group codes for a LINE: 0 entity type, 8 layer, 10/20/30 for vertex 0 and
    ''' 11/21/31 for vertex 1, each code and value on its own line.
    ''' </summary>
    Public Function toDXF() As String
        toDXF = ""
        Dim ss As String = System.Environment.NewLine
        toDXF &= "0" & ss & "LINE" & ss
        toDXF &= "8" & ss & layer & ss
        toDXF &= "10" & ss & Vertices(EndVertexIndex).X.ToString & ss
        toDXF &= "20" & ss & Vertices(EndVertexIndex).Y.ToString & ss
        toDXF &= "30" & ss & Vertices(EndVertexIndex).Z.ToString & ss
        toDXF &= "11" & ss & Vertices(StartVertexIndex).X.ToString & ss
        toDXF &= "21" & ss & Vertices(StartVertexIndex).Y.ToString & ss
        toDXF &= "31" & ss & Vertices(StartVertexIndex).Z.ToString & ss
    End Function
    ''' <summary>
    ''' Copies coordinate values into the line's existing vertex objects, so the line never keeps a
    ''' reference to the arguments.
    ''' </summary>
    Public Sub setFromPoints(ByVal pp1 As sTopoPointType, ByVal pp2 As sTopoPointType)
        Vertices(EndVertexIndex).X = pp1.position.X
        Vertices(EndVertexIndex).Y = pp1.position.Y
        Vertices(EndVertexIndex).Z = pp1.position.Z
        Vertices(StartVertexIndex).X = pp2.position.X
        Vertices(StartVertexIndex).Y = pp2.position.Y
        Vertices(StartVertexIndex).Z = pp2.position.Z
    End Sub
    Public Sub setFromPoints(ByVal pp1 As sVertexType, ByVal pp2 As sVertexType)
        Vertices(EndVertexIndex).X = pp1.X
        Vertices(EndVertexIndex).Y = pp1.Y
        Vertices(EndVertexIndex).Z = pp1.Z
        Vertices(StartVertexIndex).X = pp2.X
        Vertices(StartVertexIndex).Y = pp2.Y
        Vertices(StartVertexIndex).Z = pp2.Z
    End Sub
    ''' <summary>
    ''' Callers of this method treat a Nothing result as no intersection.
    ''' </summary>
    Friend Function calcIntersectionWithLine(ByRef other As slineType) As sVertexType
        Dim li1, li2 As sLineEquation
        li1 = getEquation()
        li2 = other.getEquation()
        calcIntersectionWithLine = li1.intersectXY(li2)
    End Function
    ''' <summary>
    ''' considerExtremes 0 skips the endpoint checks. 1 or 3 reject a hit that coincides with the
    ''' Start vertex, and 2 or 3 reject one at the End vertex. The hit must also lie in this line's
    ''' rectangle and, when constraintOnOther is True, in the other line's rectangle too.
    ''' </summary>
    Friend Function calcIntersectionWithLineContained(ByRef other As slineType, constraintOnOther As Boolean, considerExtremes As Integer) As sVertexType
        calcIntersectionWithLineContained = calcIntersectionWithLine(other)
        If calcIntersectionWithLineContained Is Nothing Then Exit Function
        Dim xmin1, xmax1, ymin1, ymax1 As Double
        Dim xmin2, xmax2, ymin2, ymax2 As Double
        Dim three, two As Boolean
        xmin1 = Math.Min(Vertices(EndVertexIndex).X, Vertices(StartVertexIndex).X)
        ymin1 = Math.Min(Vertices(EndVertexIndex).Y, Vertices(StartVertexIndex).Y)
        xmax1 = Math.Max(Vertices(EndVertexIndex).X, Vertices(StartVertexIndex).X)
        ymax1 = Math.Max(Vertices(EndVertexIndex).Y, Vertices(StartVertexIndex).Y)
        ' three records whether the hit lies inside this segment's own inclusive rectangle, in the
        ' same way as isPointInImpliedRectangle.
        three = ((xmin1 <= calcIntersectionWithLineContained.X) = True) And ((calcIntersectionWithLineContained.X <= xmax1) = True)
        three = three And ((ymin1 <= calcIntersectionWithLineContained.Y) = True) And ((calcIntersectionWithLineContained.Y <= ymax1) = True)
        If constraintOnOther Then
            xmin2 = Math.Min(other.Vertices(EndVertexIndex).X, other.Vertices(StartVertexIndex).X)
            ymin2 = Math.Min(other.Vertices(EndVertexIndex).Y, other.Vertices(StartVertexIndex).Y)
            xmax2 = Math.Max(other.Vertices(EndVertexIndex).X, other.Vertices(StartVertexIndex).X)
            ymax2 = Math.Max(other.Vertices(EndVertexIndex).Y, other.Vertices(StartVertexIndex).Y)
            two = ((xmin2 <= calcIntersectionWithLineContained.X) = True) And ((calcIntersectionWithLineContained.X <= xmax2) = True)
            two = two And ((ymin2 <= calcIntersectionWithLineContained.Y) = True) And ((calcIntersectionWithLineContained.Y <= ymax2) = True)
        Else
            two = True
        End If
        ' Any non-zero value enters this block, but only the codes 1, 2 and 3 can reject a hit
        ' here. Rejection on an endpoint happens before the rectangle tests are combined.
        If considerExtremes Then
            Dim thre1Beg, thre1End As Boolean
            thre1Beg = False
            thre1End = False
            If (calcIntersectionWithLineContained.checkCoincidence(Vertices(StartVertexIndex), True)) Then
                thre1Beg = True
            End If
            If (calcIntersectionWithLineContained.checkCoincidence(Vertices(EndVertexIndex), True)) Then
                thre1End = True
            End If
            If considerExtremes = StartVertexIndex Or considerExtremes = FourthSlotIndex Then
                If thre1Beg Then
                    calcIntersectionWithLineContained = Nothing
                    Exit Function
                End If
            End If
            If considerExtremes = FourthSlotIndex Or considerExtremes = ThirdSlotIndex Then
                If thre1End Then
                    calcIntersectionWithLineContained = Nothing
                    Exit Function
                End If
            End If
        End If
        If three And two Then
            Return calcIntersectionWithLineContained
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' When both intersections exist, the result is a new line from the hit on other to the hit on
    ''' otherOffset, with this line's layer and color. Otherwise the function returns this same
    ''' instance, not a copy.
    ''' </summary>
    Friend Function calcExtendtoMeetLines(ByRef other As slineType, otherOffset As slineType) As slineType
        Dim vert2 As sVertexType
        vert2 = calcIntersectionWithLine(other)
        Dim vert3 As sVertexType
        vert3 = calcIntersectionWithLine(otherOffset)
        If vert2 IsNot Nothing And vert3 IsNot Nothing Then
            calcExtendtoMeetLines = New slineType(vert2, vert3, layer, color)
        Else
            calcExtendtoMeetLines = Me
        End If
    End Function
    ''' <summary>
    ''' Both endpoints go through themA_deg with the same angle, 90 minus the line's direction
    ''' angle, and the same distance a. The new line takes this line's layer and color.
    ''' </summary>
    Friend Function calcOffset(ByVal a As Double) As slineType
        Dim b, c As sVertexType
        Dim d As Double
        d = Vertices(EndVertexIndex).ThemB(Vertices(StartVertexIndex)).getAngleDeg
        b = Vertices(EndVertexIndex).themA_deg(90 - d, a)
        c = Vertices(StartVertexIndex).themA_deg(90 - d, a)
        calcOffset = New slineType(b, c, layer, color)
    End Function
    ''' <summary>
    ''' Moves whichever endpoint is nearer to the intersection onto it. For example, (0,0)-(5,0)
    ''' against the line x = 8 hits (8,0), which is 3 from the Start vertex and 8 from the End
    ''' vertex, so the Start vertex moves. The function returns True only when there is no
    ''' intersection; otherwise it returns the default False.
    ''' </summary>
    Friend Function modifyExtendToLine(ByRef other As slineType) As Boolean
        Dim extreme As sVertexType
        extreme = calcIntersectionWithLine(other)
        If extreme IsNot Nothing Then
            If (Vertices(EndVertexIndex).distanceToVertex(extreme) < Vertices(StartVertexIndex).distanceToVertex(extreme)) Then
                ' The intersection object itself is stored as the new endpoint.
                Vertices(EndVertexIndex) = extreme
            Else
                Vertices(StartVertexIndex) = extreme
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' pp2 is the tip. Passing True puts the tip on vertex 0. The two barbs are len long, at angle
    ''' anglin plus and minus ang, and the order barb-tip-barb makes one open V polyline.
    ''' </summary>
    Friend Function getArrowHead(ByVal len As Double, ByVal ang As Double, ByVal pointFromVertex0 As Boolean) As sPolylineType
        Dim pp1, pp2 As sVertexType
        If pointFromVertex0 Then
            pp1 = Vertices(StartVertexIndex)
            pp2 = Vertices(EndVertexIndex)
        Else
            pp1 = Vertices(EndVertexIndex)
            pp2 = Vertices(StartVertexIndex)
        End If
        Dim anglin As Double
        anglin = pp2.ThemBproper(pp1).getAngleDeg
        getArrowHead = New sPolylineType
        getArrowHead.replicateCommonFrom(Me)
        getArrowHead.addVertex(pp2.themA_deg(anglin + ang, len))
        ' The tip is cloned so the arrow head does not share a vertex object with the line.
        getArrowHead.addVertex(pp2.clone)
        getArrowHead.addVertex(pp2.themA_deg(anglin - ang, len))
    End Function

    ''' <summary>
    ''' Builds a closed four-vertex band around the segment, depth wide. When isMirrorToCenter is
    ''' True, the base is first shifted by -depth/2 so the band is centered on the line.
    ''' </summary>
    Friend Function extrude(ByVal depth As Double, ByVal isMirrorToCenter As Boolean, Optional demiCirclecurveForward As Boolean = False) As sPolylineType
        Dim hhh1, hhh2, hhh3, hhh4 As sPolylineVertexType
        Dim pp As sVertexType
        Dim theAng As Double
        theAng = Vertices(EndVertexIndex).ThemB(Vertices(StartVertexIndex)).getAngleDeg
        'Prendi i vertici originali, o quelli con duplicazione simmetrica centrale
        If isMirrorToCenter Then
            pp = Vertices(EndVertexIndex).themA_deg(90 - theAng, -depth / 2)
            hhh1 = New sPolylineVertexType(pp, 0)
            pp = Vertices(StartVertexIndex).themA_deg(90 - theAng, -depth / 2)
            hhh2 = New sPolylineVertexType(pp, 0)
        Else
            hhh1 = New sPolylineVertexType(Vertices(EndVertexIndex), 0)
            hhh2 = New sPolylineVertexType(Vertices(StartVertexIndex), 0)
        End If
        'calcola gli offset
        pp = hhh1.themA_deg(90 - theAng, depth)
        hhh3 = New sPolylineVertexType(pp, 0)
        pp = hhh2.themA_deg(90 - theAng, depth)
        hhh4 = New sPolylineVertexType(pp, 0)
        ' The bulge sign follows the sign of depth. In the DXF polyline convention, a bulge of 1
        ' or -1 turns the segment starting at that vertex into a half circle, which here affects
        ' the two short ends of the band.
        If demiCirclecurveForward Then
            If depth > 0 Then
                hhh2.bulge = 1
                hhh3.bulge = 1
            Else
                hhh2.bulge = -1
                hhh3.bulge = -1
            End If
        End If
        extrude = New sPolylineType(layer, color)
        ' The order 1, 2, 4, 3 walks around the perimeter. The order 1, 2, 3, 4 would cross the
        ' band diagonally.
        extrude.addVertex(hhh1)
        extrude.addVertex(hhh2)
        extrude.addVertex(hhh4)
        extrude.addVertex(hhh3)
        extrude.closed = True
    End Function

    Friend Function clone() As slineType
        ' The constructor sets default attributes, so replicateCommonFrom is called afterwards to
        ' copy this line's common attributes over them.
        clone = New slineType(Vertices(EndVertexIndex).clone, Vertices(StartVertexIndex).clone)
        clone.replicateCommonFrom(Me)
    End Function
    Friend Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For Each ppp As sVertexType In Vertices
            ppp.move(dx, dy, dz)
        Next
    End Sub
    Friend Overrides Sub rotateDeg(ByVal centerAngleAngle As Double)
        For Each ppp As sVertexType In Vertices
            ppp.rotateDeg(centerAngleAngle)
        Next
    End Sub
    ''' <summary>
    ''' Any drawing exception is swallowed, and the function returns False in every case.
    ''' </summary>
    Friend Overrides Function Draw(ByRef g As System.Drawing.Graphics, ByRef entColl As classEntitiesCollection, ByRef k As Double) As Boolean
        Draw = False
        Try
            Dim pn = entColl.getPenFromAttributes(Me, k)
            g.DrawLine(pn, Vertices(EndVertexIndex).convert2screenPointF, Vertices(StartVertexIndex).convert2screenPointF)
        Catch Excep As Exception
        End Try
    End Function


End Class

Public Class sTextType
    Inherits sEntityGeneric
    Friend text As String
    Friend Position As sVertexType
    Friend Rotation As Single
    Friend Height As Single
    ''' <summary>
    ''' Draw compares this with TextModeA (centered on Position) and TextModeB (right-aligned on
    ''' Position). Any other value draws left-aligned from Position.
    ''' </summary>
    Friend Alignment As Integer
    Friend Const TextModeA = 10
    Friend Const TextModeB = 11

    Public Sub New()
        MyBase.New(NameOf(sTextType), "Text")
        Position = New sVertexType
        Height = 1
        text = ""
        Rotation = 0
    End Sub
    Public Sub New(ByVal _text As String, ByVal _X As Double, ByVal _Y As Double, ByVal _ht As Single, ByVal _rotation As Single, Optional _layer As String = "0", Optional _color As String = "ByLayer")
        MyBase.New(NameOf(sTextType), "Text")
        Position = New sVertexType
        text = _text
        Height = _ht
        Rotation = _rotation
        layer = _layer
        color = _color
        Position.X = _X
        Position.Y = _Y
    End Sub
    ''' <summary>
    ''' Text has no measured extent here, so the cached box is a zero-size rectangle at the anchor
    ''' point.
    ''' </summary>
    Public Overrides Function getBoundBox() As RectangleF
        If boundBox = Nothing Then
            boundBox = New RectangleF(Position.X, Position.Y, 0, 0)
        End If
        getBoundBox = boundBox
    End Function
    Friend Overrides Function Draw(ByRef g As System.Drawing.Graphics, ByRef entColl As classEntitiesCollection, ByRef k As Double) As Boolean
        Draw = False
        ' Visibility is tested only at the anchor point, with Y negated for screen space. When
        ' that point is outside the visible area, nothing is drawn.
        If g.IsVisible(CSng(Position.X), -CSng(Position.Y)) = False Then Exit Function
        Dim retmx As System.Drawing.Drawing2D.Matrix
        ' The current transform is saved so it can be restored at the end. Without that, the
        ' translation and rotation would carry over to entities drawn later.
        retmx = g.Transform
        Dim bru As System.Drawing.SolidBrush
        Dim textFont As Font
        textFont = entColl.getFont(Height * 1)
        g.TranslateTransform(Position.X, -Position.Y)
        ' The angle is negated because the Y axis is flipped, so a positive world rotation appears
        ' counter-clockwise on screen.
        If Rotation <> 0 Then g.RotateTransform(-Val(Rotation))
        bru = entColl.getBrushFromColor(color, layer)
        Dim textSize As SizeF
        ' Measuring with GenericTypographic at the origin gives the width that the alignment
        ' offsets below are based on.
        textSize = g.MeasureString(text, textFont, New PointF(0, 0), StringFormat.GenericTypographic)
        Dim xOffset As Single = 0 'justify left from this point
        If Alignment = TextModeA Then
            xOffset = -textSize.Width / 2
        ElseIf Alignment = TextModeB Then 'destra
            xOffset = -textSize.Width
        End If
        Try
            ' Shifting up by 0.37 of the measured height sets the vertical position of the text
            ' relative to the anchor point. Drawing errors are ignored, and the transform is still
            ' restored afterwards.
            g.DrawString(text, textFont, bru, xOffset, -textSize.Height * 0.37)
        Catch Excep As Exception

        End Try
        g.Transform = retmx
    End Function

    Friend Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Position.X += dx
        Position.Y += dy
        Position.Z += dz
    End Sub
    Friend Overrides Sub rotateDeg(ByVal centerAngleAngle As Double)
        Position.rotateDeg(centerAngleAngle)
        ' The text angle is reduced by the same amount that the anchor is rotated through, using
        ' the same sign as sArcType.rotateDeg applies to its angles.
        Rotation -= centerAngleAngle
    End Sub


End Class
Public Class sArcType
    Inherits sEntityGeneric

    Friend Center As sVertexType
    ''' <summary>
    ''' Radius and the two angles are in the angle convention that Draw converts with 90 -
    ''' StartAngle.
    ''' </summary>
    Friend Radius As Double
    Friend StartAngle As Double
    Friend EndAngle As Double

    'per escludere doppi check sulla bounding box
    Friend IsReversed As Boolean = True
    ''' <summary>
    ''' getBoundBox rebuilds the box whenever this is True; Move and rotateDeg set it.
    ''' </summary>
    Friend IsBoundsDirty As Boolean = True

    Public Sub New()
        MyBase.New(NameOf(sArcType), "Arc")
        Center = New sVertexType
    End Sub
    Public Sub New(centerPt As sVertexType, radiusArc As Double, startAng As Double, endAng As Double)
        MyBase.New(NameOf(sArcType), "Arc")
        ' Only X and Y are copied from centerPt; Z keeps the default of a new vertex.
        Me.Center = New sVertexType
        Me.Center.X = centerPt.X
        Me.Center.Y = centerPt.Y
        Radius = radiusArc
        Me.StartAngle = startAng
        Me.EndAngle = endAng
    End Sub
    ''' <summary>
    ''' Both angles go into the 90-minus convention, and adding 360 before Mod keeps them
    ''' non-negative. For example, a direction of 120 becomes (90 - 120 + 360) Mod 360 = 330. Unless
    ''' extendOppositeArc is True, the angles are swapped so that ang1 is not greater than ang2.
    ''' </summary>
    Friend Sub definebyCenterAndPoints(cent As sVertexType, radArc As Double, pp1 As sVertexType, pp2 As sVertexType, extendOppositeArc As Boolean)
        Dim ang1, ang2 As Double
        Dim prot As Integer = 360
        ang1 = (90 - cent.ThemBproper(pp1).getAngleDeg + prot) Mod 360
        ang2 = (90 - cent.ThemBproper(pp2).getAngleDeg + prot) Mod 360
        Dim ddd As Double
        If Not extendOppositeArc Then
            If ang2 < ang1 Then
                ddd = ang1
                ang1 = ang2
                ang2 = ddd
            End If
        End If
        Dim ampl As Double
        ampl = Math.Abs(ang1 - ang2)
        ' The passed center object itself is stored, not a copy, so later changes to cent also
        ' move this arc.
        Center = cent
        Radius = radArc
        ' For example, ang1 30 and ang2 100 give a span of 70; 170 is within 360, so the arc runs
        ' from 30 to 100. With ang1 200 and ang2 300 the span is 100; 400 is over 360, so EndAngle
        ' becomes 100.
        If ang2 + ampl > 360 Then
            StartAngle = ang1
            EndAngle = ang1 - ampl
        Else
            StartAngle = ang1
            EndAngle = ang1 + ampl
        End If
        StartAngle = (360 + StartAngle) Mod 360
        EndAngle = (360 + EndAngle) Mod 360
    End Sub
    Public Overrides Function getBoundBox() As RectangleF
        If boundBox = Nothing Or IsBoundsDirty Then
            ' Y is the top edge (Center.Y + Radius) in y-up coordinates, because Draw negates it
            ' to get the screen top. For example, center (5,5) with radius 2 gives (3,7,4,4).
            boundBox = New RectangleF(Center.X - Radius, Center.Y + Radius, Radius * 2, Radius * 2)
        End If
        getBoundBox = boundBox
    End Function
    Friend Overrides Function Draw(ByRef g As System.Drawing.Graphics, ByRef entColl As classEntitiesCollection, ByRef k As Double) As Boolean
        Draw = False
        Dim pn = entColl.getPenFromAttributes(Me, k)
        Dim arcStartAngle As Single
        Dim delta As Single
        ' GDI+ DrawArc takes a start angle and a sweep in degrees. Each value here is wrapped by
        ' adding 360 once. For example, start 300 and end 30 give 150 and 90.
        arcStartAngle = 90 - StartAngle
        delta = EndAngle - StartAngle
        If (arcStartAngle < 0) Then arcStartAngle += 360
        If (delta < 0) Then delta += 360
        Dim rect = getBoundBox()
        Try
            g.DrawArc(pn, rect.X, -rect.Y, rect.Width, rect.Height, arcStartAngle, delta)
        Catch Excep As Exception
        End Try
    End Function
    Friend Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Center.move(dx, dy, dz)
        IsBoundsDirty = True
    End Sub
    ''' <summary>
    ''' The center is rotated, and both angles are shifted by the same amount, so the span stays the
    ''' same. The bounds are then marked for rebuilding.
    ''' </summary>
    Friend Overrides Sub rotateDeg(ByVal centerAngleAngle As Double)
        Center.rotateDeg(centerAngleAngle)
        StartAngle -= centerAngleAngle
        EndAngle -= centerAngleAngle
        IsBoundsDirty = True
    End Sub

End Class


End Namespace
