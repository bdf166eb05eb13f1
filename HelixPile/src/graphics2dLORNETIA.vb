' Draws engineering section shapes, dimension lines and axes into an off-screen buffer, mapping
' model coordinates to pixels with the target's centre as origin and y pointing up. define must
' run first: it takes or allocates the BufferedGraphics, records the target size, puts the origin
' at half width and half height, and stores the background colour. The shape methods only paint
' into that buffer. rendering clears the buffer, calls the overridable draw hook that a subclass
' fills with shape calls, and copies the result to a target Graphics, while RenderInPicture copies
' without redrawing. Most shape methods share the mapping screenX = _originX + scale*x, screenY =
' _originY - scale*y.
Imports System.Drawing.Drawing2D

Public Class graphics2dLORNETIA
    ''' <summary>
    ''' Application-wide context; define allocates the per-drawing buffer from it unless the caller
    ''' supplies a buffer.
    ''' </summary>
    Friend _bufferContext As BufferedGraphicsContext = BufferedGraphicsManager.Current
    ''' <summary>
    ''' Off-screen surface that every drawing method writes to; it stays Nothing until define runs,
    ''' so any drawing call before that fails.
    ''' </summary>
    Friend _bufferedGraphics As BufferedGraphics

    Friend _backColor As Color
    ''' <summary>
    ''' Size of the target in pixels, copied in define; within this class it only serves to place
    ''' the origin.
    ''' </summary>
    Friend width As Single
    Friend height As Single

    ''' <summary>
    ''' Pixel position of model point (0,0), which is the centre of the target, e.g. a 400 by 300
    ''' control gives (200, 150).
    ''' </summary>
    Friend _originX As Single
    Friend _originY As Single

    Friend _usePredefinedBuffer As Boolean

    ''' <summary>
    ''' Parameters are untyped, so illustrationObject is late bound and must offer CreateGraphics,
    ''' Width and Height. With predefinedbuff true the caller's buffer is used as is and nothing is
    ''' allocated; otherwise a new buffer covering the whole control is allocated against the
    ''' control's Graphics. Width and height come from illustrationObject in both cases, so a
    ''' supplied buffer of another size still gets its origin from the control.
    ''' </summary>
    Sub define(ByRef illustrationObject, ByRef backgroundcolor, Optional predefinedbuff = False, Optional ByRef PredefinedBuffer = 0)

        _usePredefinedBuffer = predefinedbuff
        If _usePredefinedBuffer = True Then
            _bufferedGraphics = PredefinedBuffer
        Else
            _bufferedGraphics = _bufferContext.Allocate(illustrationObject.CreateGraphics(), New Rectangle(0, 0, illustrationObject.Width, illustrationObject.Height))
        End If
        width = illustrationObject.Width
        height = illustrationObject.Height

        ' Halving gives the centre; the values stay Single, so an odd width such as 401 gives
        ' 200.5.
        _originX = width / 2
        _originY = height / 2

        _backColor = backgroundcolor

        ' Set on the buffer's Graphics, so antialiasing applies to every shape drawn after this
        ' call.
        _bufferedGraphics.Graphics.SmoothingMode = SmoothingMode.AntiAlias
    End Sub

    ''' <summary>
    ''' Full repaint: wipe the buffer, let the subclass draw, then copy to the given Graphics.
    ''' Clearing after draw would erase the shapes, and copying before draw would show the previous
    ''' frame.
    ''' </summary>
    Sub rendering(ByVal graphics)

        _bufferedGraphics.Graphics.Clear(_backColor)

        draw()

        _bufferedGraphics.Render(graphics)
    End Sub

    ''' <summary>
    ''' Copies the buffer as it stands, without clearing or calling draw, so it shows whatever
    ''' earlier calls left there.
    ''' </summary>
    Sub RenderInPicture(ByVal graphics)
        _bufferedGraphics.Render(graphics)
    End Sub

    Sub clearBackGround()
        _bufferedGraphics.Graphics.Clear(_backColor)
    End Sub

    ''' <summary>
    ''' Hook for subclasses; the base version draws nothing, so rendering on this class alone yields
    ''' a plain background.
    ''' </summary>
    Overridable Sub draw()
    End Sub

    ''' <summary>
    ''' Maps four vertex offsets, each relative to (xcenter, ycenter), to pixels, then fills and
    ''' outlines the quadrilateral; x and y need indices 0 to 3. Example: origin (200,150), scale
    ''' 10, xcenter 1 and x(0) 2 give X 230; ycenter 0 and y(0) 1 give Y 140. Storing into Point
    ''' fields rounds to whole pixels.
    ''' </summary>
    Sub drawFillTetrahedral(pen As Object, brush As Object, x() As Object, y() As Object, scale As Object, xcenter As Object, ycenter As Object)
        Dim tetrahedralPoints(3) As Point

        For i = 0 To 3
            tetrahedralPoints(i).X = _originX + scale * (xcenter + x(i))
            tetrahedralPoints(i).Y = _originY - scale * (ycenter + y(i))
        Next

        ' Fill comes before the outline so the pen line stays visible on top of the brush colour.
        _bufferedGraphics.Graphics.FillPolygon(brush, tetrahedralPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, tetrahedralPoints)
    End Sub

    ''' <summary>
    ''' Draws a vertical dimension line beside the segment from (x1,y1) to (x2,y2), with ticks at
    ''' both ends and value written next to it in 14 pt Arial.
    ''' </summary>
    Sub drawVertDim(x1, y1, x2, y2, value, dist, scale)
        Dim dimP = Pens.Black
        ' Tick half-length in model units is 3.5 times the segment length, so ticks widen as the
        ' measured span grows; a segment of length 2 at scale 10 gives ticks 70 px to each side.
        Dim a = 3.5 * Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
        Dim xp1 As Integer
        ' The sign of dist picks the side: dist <= 0 starts from the leftmost endpoint's pixel X,
        ' otherwise from the rightmost, then shifts by scale*dist pixels, e.g. endpoints at 230
        ' and 250 px with scale 10 and dist -1 give X 220.
        If dist <= 0 Then
            xp1 = Math.Min(_originX + scale * x1, _originX + scale * x2) + scale * dist
        Else
            xp1 = Math.Max(_originX + scale * x1, _originX + scale * x2) + scale * dist
        End If
        Dim xp2 = xp1
        Dim yp1 As Integer = _originY - scale * y1
        Dim yp2 As Integer = _originY - scale * y2

        _bufferedGraphics.Graphics.DrawLine(dimP, xp1, yp1, xp2, yp2)

        ' Horizontal ticks across each end of the dimension line.
        _bufferedGraphics.Graphics.DrawLine(dimP, Convert.ToInt32(xp1 - a * scale), yp1, Convert.ToInt32(xp1 + a * scale), yp1)
        _bufferedGraphics.Graphics.DrawLine(dimP, Convert.ToInt32(xp2 - a * scale), yp2, Convert.ToInt32(xp2 + a * scale), yp2)

        'Draw string to screen.
        _bufferedGraphics.Graphics.DrawString(value, New System.Drawing.Font("Arial", 14), System.Drawing.Brushes.Black, xp1 - 5, (yp1 + yp2) / 2)
    End Sub

    ''' <summary>
    ''' Horizontal counterpart of drawVertDim, with fixed-size ticks and a label centred on the line
    ''' over a box in the background colour.
    ''' </summary>
    Sub drawHorDim(x1, y1, x2, y2, value, dist, scale)
        Dim dimP = Pens.Black
        ' Dividing by scale here and multiplying back below keeps each tick 8 px to each side at
        ' any scale; scale must be non-zero.
        Dim a As Double = 8 / scale

        Dim yp1 As Integer
        ' dist <= 0 starts from the smaller screen Y, which is the higher endpoint on screen,
        ' otherwise from the larger; subtracting scale*dist then moves the line up the screen for
        ' positive dist and down for negative.
        If dist <= 0 Then
            yp1 = Math.Min(_originY - scale * y1, _originY - scale * y2) - scale * dist

        Else
            yp1 = Math.Max(_originY - scale * y1, _originY - scale * y2) - scale * dist

        End If
        Dim yp2 = yp1
        Dim xp1 As Integer = _originX + scale * x1
        Dim xp2 As Integer = _originX + scale * x2

        _bufferedGraphics.Graphics.DrawLine(dimP, xp1, yp1, xp2, yp2)

        _bufferedGraphics.Graphics.DrawLine(dimP, xp1, Convert.ToInt32(yp1 - a * scale), xp1, Convert.ToInt32(yp1 + a * scale))
        _bufferedGraphics.Graphics.DrawLine(dimP, xp2, Convert.ToInt32(yp2 - a * scale), xp2, Convert.ToInt32(yp2 + a * scale))

        'Draw string to screen.
        Dim stringSize As SizeF
        ' The text is measured so the label can be centred on the line's midpoint; the rectangle
        ' filled with the background colour beneath it hides the dimension line under the text.
        stringSize = _bufferedGraphics.Graphics.MeasureString(value, New System.Drawing.Font("Arial", 14))
        Dim rec As New RectangleF(((xp1 + xp2) / 2) - (stringSize.Width / 2), yp1 - (stringSize.Height / 2), stringSize.Width, stringSize.Height)
        Dim brsh As New SolidBrush(_backColor)
        _bufferedGraphics.Graphics.FillRectangle(brsh, rec)

        _bufferedGraphics.Graphics.DrawString(value, New System.Drawing.Font("Arial", 14), System.Drawing.Brushes.Black, ((xp1 + xp2) / 2) - (stringSize.Width / 2), yp1 - (stringSize.Height / 2))
    End Sub

    ''' <summary>
    ''' pointsIn is late bound and needs a count(0) member and elements with x and Y. The point
    ''' array's upper bound equals the value count(0) returns, so it holds one more point than that
    ''' number, and the loop reads pointsIn at every index up to it. Each vertex is an offset from
    ''' (xcenter, ycenter) in model units, mapped with y flipped.
    ''' </summary>
    Sub drawFillPolygon(pen, brush, pointsIn, scale, xcenter, ycenter)
        Dim polygonPoints(pointsIn.count(0)) As Point

        For i = 0 To polygonPoints.GetUpperBound(0)
            polygonPoints(i).X = _originX + scale * (xcenter + pointsIn(i).x)
            polygonPoints(i).Y = _originY - scale * (ycenter + pointsIn(i).Y)
        Next

        _bufferedGraphics.Graphics.FillPolygon(brush, polygonPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, polygonPoints)
    End Sub

    ''' <summary>
    ''' Axis-aligned octagon centred on (xcenter, ycenter). D is the distance between opposite flat
    ''' sides and S is the length of each horizontal and vertical side, so the octagon is regular
    ''' only when S equals D times tan 22.5 degrees, about 0.414 D.
    ''' </summary>
    Sub drawFillOctagon(pen, brush, D, S, scale, xcenter, ycenter)

        Dim c As Single = 8
        Dim d2 As Single = scale * D
        Dim s2 As Single = scale * S

        Dim octagonPoints(c - 1) As Point
        ' Example: D 10, S 4 and scale 2 give d2 20 and s2 8, so the first vertex sits 4 px left
        ' of and 10 px below the centre pixel; the next seven go round the outline in order.
        octagonPoints(0).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints(0).Y = (_originY - scale * ycenter) + d2 / 2
        octagonPoints(1).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints(1).Y = (_originY - scale * ycenter) + d2 / 2
        octagonPoints(2).X = (_originX + scale * xcenter) + d2 / 2
        octagonPoints(2).Y = (_originY - scale * ycenter) + s2 / 2
        octagonPoints(3).X = (_originX + scale * xcenter) + d2 / 2
        octagonPoints(3).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints(4).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints(4).Y = (_originY - scale * ycenter) - d2 / 2

        octagonPoints(5).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints(5).Y = (_originY - scale * ycenter) - d2 / 2

        octagonPoints(6).X = (_originX + scale * xcenter) - d2 / 2
        octagonPoints(6).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints(7).X = (_originX + scale * xcenter) - d2 / 2
        octagonPoints(7).Y = (_originY - scale * ycenter) + s2 / 2


        _bufferedGraphics.Graphics.FillPolygon(brush, octagonPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, octagonPoints)

    End Sub

    ''' <summary>
    ''' Octagonal ring: an outer octagon built like drawFillOctagon's minus an inner one, filled as
    ''' a region so the hole stays unpainted.
    ''' </summary>
    Sub drawfillPipeOcta(pen, brush, D, S, th, scale, xcenter, ycenter)
        Dim c As Single = 8
        Dim d2 As Single = scale * D
        Dim s2 As Single = scale * S
        Dim th2 As Single = scale * th
        Dim octagonPoints(c - 1) As Point
        octagonPoints(0).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints(0).Y = (_originY - scale * ycenter) + d2 / 2
        octagonPoints(1).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints(1).Y = (_originY - scale * ycenter) + d2 / 2
        octagonPoints(2).X = (_originX + scale * xcenter) + d2 / 2
        octagonPoints(2).Y = (_originY - scale * ycenter) + s2 / 2
        octagonPoints(3).X = (_originX + scale * xcenter) + d2 / 2
        octagonPoints(3).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints(4).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints(4).Y = (_originY - scale * ycenter) - d2 / 2

        octagonPoints(5).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints(5).Y = (_originY - scale * ycenter) - d2 / 2

        octagonPoints(6).X = (_originX + scale * xcenter) - d2 / 2
        octagonPoints(6).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints(7).X = (_originX + scale * xcenter) - d2 / 2
        octagonPoints(7).Y = (_originY - scale * ycenter) + s2 / 2
        Dim regionPath = New GraphicsPath(FillMode.Winding)
        regionPath.AddLines(octagonPoints)

        ' The inner octagon pulls each flat side in by th2 pixels but keeps the s2 side length, so
        ' it has the same S and a flat-to-flat distance of D - 2*th.
        Dim octagonPoints2(c - 1) As Point
        octagonPoints2(0).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints2(0).Y = (_originY - scale * ycenter) + (d2 / 2 - th2)
        octagonPoints2(1).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints2(1).Y = (_originY - scale * ycenter) + (d2 / 2 - th2)
        octagonPoints2(2).X = (_originX + scale * xcenter) + (d2 / 2 - th2)
        octagonPoints2(2).Y = (_originY - scale * ycenter) + s2 / 2
        octagonPoints2(3).X = (_originX + scale * xcenter) + (d2 / 2 - th2)
        octagonPoints2(3).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints2(4).X = (_originX + scale * xcenter) + s2 / 2
        octagonPoints2(4).Y = (_originY - scale * ycenter) - (d2 / 2 - th2)

        octagonPoints2(5).X = (_originX + scale * xcenter) - s2 / 2
        octagonPoints2(5).Y = (_originY - scale * ycenter) - (d2 / 2 - th2)

        octagonPoints2(6).X = (_originX + scale * xcenter) - (d2 / 2 - th2)
        octagonPoints2(6).Y = (_originY - scale * ycenter) - s2 / 2

        octagonPoints2(7).X = (_originX + scale * xcenter) - (d2 / 2 - th2)
        octagonPoints2(7).Y = (_originY - scale * ycenter) + s2 / 2

        Dim regionPath2 = New GraphicsPath(FillMode.Winding)
        regionPath2.AddLines(octagonPoints2)

        'Obtain the Complement of Region
        Dim octagonDonut = New Region(regionPath)
        ' Subtracting the inner path leaves only the wall area, so whatever lies behind the hole
        ' stays visible.
        octagonDonut.Exclude(regionPath2)

        _bufferedGraphics.Graphics.FillRegion(brush, octagonDonut)

        ' Both octagons are outlined after the fill so the inner and outer edges show.
        _bufferedGraphics.Graphics.DrawPolygon(pen, octagonPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, octagonPoints2)
    End Sub

    ''' <summary>
    ''' Ellipse bounds run from the centre minus half the diameter to the centre plus half, so width
    ''' and height both come to scale*diameter. Example: diameter 4, scale 10 and xcenter 0 on
    ''' origin 200 give x1 180 and width 40.
    ''' </summary>
    Sub drawCircle(pen, diameter, scale, xcenter, ycenter)
        Dim x1 As Single = _originX - scale * (-xcenter + diameter / 2)
        Dim y1 As Single = _originY - scale * (ycenter + diameter / 2)

        Dim x2 As Single = _originX + scale * (xcenter + diameter / 2)
        Dim y2 As Single = _originY + scale * (-ycenter + diameter / 2)

        _bufferedGraphics.Graphics.DrawEllipse(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub
    ''' <summary>
    ''' Same bounds as drawCircle; plotWire, default True, decides whether the outline is drawn over
    ''' the fill.
    ''' </summary>
    Sub drawFillCircle(pen, brush, diameter, scale, xcenter, ycenter, Optional plotWire = True)
        Dim x1 As Single = _originX - scale * (-xcenter + diameter / 2)
        Dim y1 As Single = _originY - scale * (ycenter + diameter / 2)
        Dim x2 As Single = _originX + scale * (xcenter + diameter / 2)
        Dim y2 As Single = _originY + scale * (-ycenter + diameter / 2)
        _bufferedGraphics.Graphics.FillEllipse(brush, x1, y1, x2 - x1, y2 - y1)
        If CBool(plotWire) Then _bufferedGraphics.Graphics.DrawEllipse(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub

    ''' <summary>
    ''' Rectangle of width b and height h centred on (xcenter, ycenter) and turned by theta radians.
    ''' Each corner is a local offset (±b/2, ±h/2) put through x cos - y sin, x sin + y cos. Because
    ''' theta is negated first, a positive theta turns the shape clockwise on screen.
    ''' </summary>
    Sub drawFillQuad(pen, brush, b, h, theta, scaleX, scaleY, xcenter, ycenter)
        ' theta is passed by value, so the negation does not reach the caller.
        theta = -theta
        Dim rectanglePoints(4 - 1) As Point

        ' Example: theta 0, b 4, h 2, xcenter 0, ycenter 0, scales 10 and origin X 200 put corner
        ' 0 at X 180 and Y originY + 10. Scales are applied after the turn, so unequal scaleX and
        ' scaleY skew a turned rectangle into a parallelogram.
        rectanglePoints(0).X = _originX + scaleX * (xcenter - (b / 2) * Math.Cos(theta) - (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(0).Y = _originY - scaleY * (ycenter - (b / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta))


        rectanglePoints(1).X = _originX + scaleX * (xcenter - (b / 2) * Math.Cos(theta) + (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(1).Y = _originY - scaleY * (ycenter - (b / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta))

        rectanglePoints(2).X = _originX + scaleX * (xcenter + (b / 2) * Math.Cos(theta) + (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(2).Y = _originY - scaleY * (ycenter + (b / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta))

        rectanglePoints(3).X = _originX + scaleX * (xcenter + (b / 2) * Math.Cos(theta) - (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(3).Y = _originY - scaleY * (ycenter + (b / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta))

        _bufferedGraphics.Graphics.FillPolygon(brush, rectanglePoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, rectanglePoints)
    End Sub

    ''' <summary>
    ''' Circular ring drawn as two 38-sided polygons with outer radius diameter/2 and inner radius
    ''' diameter/2 - th; the inner one is excluded from the fill.
    ''' </summary>
    Sub drawfillPipe(pen, brush, diameter, th, scale, xcenter, ycenter)
        Dim section As Single = 38
        Dim R As Single = scale * diameter / 2

        Dim PolyPoints(section - 1) As Point

        For i = 0 To section - 1
            ' The angle steps 2π/38 per vertex starting at the first step, and R is already in
            ' pixels, so only the centre is scaled. Using +R*cos on screen Y puts the last vertex,
            ' at angle 2π, straight below the centre.
            PolyPoints(i).X = _originX + scale * (xcenter) + R * Math.Sin((i + 1) / section * 2 * Math.PI)
            PolyPoints(i).Y = _originY - scale * (ycenter) + R * Math.Cos((i + 1) / section * 2 * Math.PI)
        Next

        ' Create a PolyGon path With the size of R
        Dim regionPath = New GraphicsPath(FillMode.Winding)
        regionPath.AddLines(PolyPoints)

        ' R is reused for the inner ring; a th of half the diameter or more makes it zero or
        ' negative.
        R = scale * (diameter / 2 - th)
        Dim PolyPoints2(section - 1) As Point


        For i = 0 To section - 1
            PolyPoints2(i).X = _originX + scale * (xcenter) + R * Math.Sin((i + 1) / section * 2 * Math.PI)
            PolyPoints2(i).Y = _originY - scale * (ycenter) + R * Math.Cos((i + 1) / section * 2 * Math.PI)
        Next

        Dim regionPath2 = New GraphicsPath(FillMode.Winding)
        regionPath2.AddLines(PolyPoints2)

        'Obtain the Complement of Region
        Dim PolygonDonut = New Region(regionPath)
        PolygonDonut.Exclude(regionPath2)

        _bufferedGraphics.Graphics.FillRegion(brush, PolygonDonut)
        _bufferedGraphics.Graphics.DrawPolygon(pen, PolyPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, PolyPoints2)
    End Sub

    ''' <summary>
    ''' Axis-aligned rectangle of b by h model units centred on (xcenter, ycenter), with independent
    ''' x and y scales; the top-left corner and size go to both the fill and the outline.
    ''' </summary>
    Sub drawFillRectangular(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter)
        Dim x1 As Single = _originX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = _originY - scaleY * (ycenter + h / 2)

        Dim x2 As Single = _originX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = _originY + scaleY * (-ycenter + h / 2)

        _bufferedGraphics.Graphics.FillRectangle(brush, x1, y1, x2 - x1, y2 - y1)

        _bufferedGraphics.Graphics.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub

    ''' <summary>
    ''' Trapezoid with an edge of width b2 at local y -h/2 and an edge of width b1 at +h/2, turned
    ''' with the same formulas as drawFillQuad. theta is not negated here, so a positive theta turns
    ''' it counterclockwise on screen.
    ''' </summary>
    Sub drawFillCone(pen, brush, b1, b2, theta, h, scaleX, scaleY, xcenter, ycenter)
        Dim rectanglePoints(4 - 1) As Point

        rectanglePoints(0).X = _originX + scaleX * (xcenter - (b2 / 2) * Math.Cos(theta) - (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(0).Y = _originY - scaleY * (ycenter - (b2 / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta))


        rectanglePoints(1).X = _originX + scaleX * (xcenter - (b1 / 2) * Math.Cos(theta) + (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(1).Y = _originY - scaleY * (ycenter - (b1 / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta))

        rectanglePoints(2).X = _originX + scaleX * (xcenter + (b1 / 2) * Math.Cos(theta) + (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(2).Y = _originY - scaleY * (ycenter + (b1 / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta))

        rectanglePoints(3).X = _originX + scaleX * (xcenter + (b2 / 2) * Math.Cos(theta) - (h / 2) * (-Math.Sin(theta)))
        rectanglePoints(3).Y = _originY - scaleY * (ycenter + (b2 / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta))

        _bufferedGraphics.Graphics.FillPolygon(brush, rectanglePoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, rectanglePoints)
    End Sub

    ''' <summary>
    ''' Outline only, with the same bounds as drawFillRectangular.
    ''' </summary>
    Sub drawRectangular(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter)
        Dim x1 As Single = _originX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = _originY - scaleY * (ycenter + h / 2)

        Dim x2 As Single = _originX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = _originY + scaleY * (-ycenter + h / 2)

        _bufferedGraphics.Graphics.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub

    ''' <summary>
    ''' Unlike the other shapes, the vertices are plain scaled pixel coordinates with no origin
    ''' offset and no y flip, so y grows downward from the buffer's top-left corner.
    ''' </summary>
    Sub drawTriangle(pen, brush, x1, y1, x2, y2, x3, y3, scaleX, scaleY)
        Dim TrianglePoints(3 - 1) As Point

        TrianglePoints(0).X = scaleX * x1
        TrianglePoints(0).Y = scaleY * y1

        TrianglePoints(1).X = scaleX * x2
        TrianglePoints(1).Y = scaleY * y2

        TrianglePoints(2).X = scaleX * x3
        TrianglePoints(2).Y = scaleY * y3

        _bufferedGraphics.Graphics.FillPolygon(brush, TrianglePoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, TrianglePoints)
    End Sub

    ''' <summary>
    ''' Fill only, with no outline, using drawFillRectangular's bounds.
    ''' </summary>
    Sub drawFillRectangularNB(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter)
        Dim x1 As Single = _originX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = _originY - scaleY * (ycenter + h / 2)

        Dim x2 As Single = _originX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = _originY + scaleY * (-ycenter + h / 2)

        _bufferedGraphics.Graphics.FillRectangle(brush, x1, y1, x2 - x1, y2 - y1)
    End Sub

    ''' <summary>
    ''' Note the argument order x1, x2, y1, y2. Scaled values are rounded to whole pixels before the
    ''' origin is added, and y is flipped; the dimension helpers below rely on this mapping.
    ''' </summary>
    Sub drawline(pen, x1, x2, y1, y2, scalex, scaley)
        _bufferedGraphics.Graphics.DrawLine(pen, Me._originX + Convert.ToInt32(scalex * x1), Me._originY - Convert.ToInt32(scaley * y1), Me._originX + Convert.ToInt32(scalex * x2), Me._originY - Convert.ToInt32(scaley * y2))
    End Sub

    ''' <summary>
    ''' Places the top-left corner of 7 pt Arial text at the mapped point, rounded the same way as
    ''' drawline.
    ''' </summary>
    Sub drawtext(word, x, y, scaleX, scaleY)
        _bufferedGraphics.Graphics.DrawString(word, New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, New System.Drawing.PointF(Me._originX + Convert.ToInt32(scaleX * x), Me._originY - Convert.ToInt32(scaleY * y)))
    End Sub

    ''' <summary>
    ''' Draws a horizontal dimension from x1 to x2 with end ticks and a text label; offsets written
    ''' as n/scalex come out as n pixels after drawline scales them.
    ''' </summary>
    Sub drawHorizontalDimensions(pen, x1, x2, y1, y2, text, scalex, scaley)
        Dim yPos As Single
        ' If the span exceeds 54 px, the line is split around the label with a gap from 25 px left
        ' to 66 px right of the midpoint. Otherwise it is drawn whole and the text is raised 7 px
        ' more. Example: scalex 2 and x2 - x1 = 30 give 60 px, so the split branch runs.
        If (x2 - x1 > 54 / scalex) Then
            drawline(pen, x1, (x1 + x2) / 2 - 25 / scalex, y1, y2, scalex, scaley)
            drawline(pen, (x1 + x2) / 2 + 66 / scalex, x2, y1, y2, scalex, scaley)
            yPos = 0
        Else
            drawline(pen, x1, x2, y1, y2, scalex, scaley)
            yPos = 7
        End If

        ' End ticks run 5 px above and below each end point.
        drawline(pen, x1, x1, y1 - 5 / scaley, y1 + 5 / scaley, scalex, scaley)
        drawline(pen, x2, x2, y2 - 5 / scaley, y2 + 5 / scaley, scalex, scaley)
        ' The label's top-left corner is 21 px left of the midpoint and 5 px above the line, plus
        ' yPos.
        drawtext(text, (x2 + x1) / 2 - 21 / scalex, (y1 + y2) / 2 + 5 / scaley + yPos / scaley, scalex, scaley)
    End Sub

    ''' <summary>
    ''' Vertical version of drawHorizontalDimensions. It always splits the line, leaving a gap from
    ''' 25 px below to 66 px above the midpoint, puts 5 px ticks to the left and right of each end,
    ''' and starts the label 5 px left of and 21 px above the midpoint.
    ''' </summary>
    Sub drawVerticalDimensions(pen, x1, x2, y1, y2, text, scalex, scaley)
        drawline(pen, x1, x2, y1, (y1 + y2) / 2 - 25 / scaley, scalex, scaley)
        drawline(pen, x1, x2, (y1 + y2) / 2 + 66 / scaley, y2, scalex, scaley)
        drawline(pen, x1 - 5 / scalex, x1 + 5 / scalex, y1, y1, scalex, scaley)
        drawline(pen, x2 - 5 / scalex, x2 + 5 / scalex, y2, y2, scalex, scaley)
        drawtext(text, (x2 + x1) / 2 - 5 / scalex, (y1 + y2) / 2 + 21 / scaley, scalex, scaley)
    End Sub

    ''' <summary>
    ''' Outline of a shaft that widens to a base, built from shaft diameter, shaft length, base
    ''' diameter and length; centered chooses between an eight-point and a six-point outline.
    ''' </summary>
    Friend Sub drawBelledCaisson(pen, brush, centered, length, shaftDiameter, shaftLength, baseDiameter, scaleX, scaleY, xcenter, ycenter)

        ' Centered: measured upward from ycenter - 51*length, points 0 and 1 form the shaft end, 2
        ' and 7 end the straight shaft at shaftLength, 3 and 6 are reached at length, and 4 and 5
        ' close the base edge at 102*length, so the base sides are vertical.
        If centered Then

            Dim PolyPoints(8 - 1) As Point

            PolyPoints(0).X = _originX + scaleX * (xcenter - shaftDiameter / 2)
            PolyPoints(0).Y = _originY - scaleY * (ycenter - (102 * length / 2))

            PolyPoints(1).X = _originX + scaleX * (xcenter + shaftDiameter / 2)
            PolyPoints(1).Y = _originY - scaleY * (ycenter - (102 * length / 2))

            PolyPoints(2).X = _originX + scaleX * (xcenter + shaftDiameter / 2)
            PolyPoints(2).Y = _originY - scaleY * (ycenter - (102 * length / 2) + shaftLength)

            PolyPoints(3).X = _originX + scaleX * (xcenter + baseDiameter / 2)
            PolyPoints(3).Y = _originY - scaleY * (ycenter - (102 * length / 2) + length)

            PolyPoints(4).X = _originX + scaleX * (xcenter + baseDiameter / 2)
            PolyPoints(4).Y = _originY - scaleY * (ycenter - (102 * length / 2) + (102 * length))

            PolyPoints(5).X = _originX + scaleX * (xcenter - baseDiameter / 2)
            PolyPoints(5).Y = _originY - scaleY * (ycenter - (102 * length / 2) + (102 * length))

            PolyPoints(6).X = _originX + scaleX * (xcenter - baseDiameter / 2)
            PolyPoints(6).Y = _originY - scaleY * (ycenter - (102 * length / 2) + length)

            PolyPoints(7).X = _originX + scaleX * (xcenter - shaftDiameter / 2)
            PolyPoints(7).Y = _originY - scaleY * (ycenter - (102 * length / 2) + shaftLength)

            _bufferedGraphics.Graphics.FillPolygon(brush, PolyPoints)
            _bufferedGraphics.Graphics.DrawPolygon(pen, PolyPoints)
        Else

            ' Six-point outline: a straight shaft from ycenter - length for shaftLength, then a
            ' slope out to baseDiameter, with the flat base edge at ycenter.
            Dim pp(6 - 1) As Point

            pp(0).X = _originX + scaleX * (xcenter - shaftDiameter / 2)
            pp(0).Y = _originY - scaleY * (ycenter - length)

            pp(1).X = _originX + scaleX * (xcenter + shaftDiameter / 2)
            pp(1).Y = _originY - scaleY * (ycenter - length)

            pp(2).X = _originX + scaleX * (xcenter + shaftDiameter / 2)
            pp(2).Y = _originY - scaleY * (ycenter - length + shaftLength)

            pp(3).X = _originX + scaleX * (xcenter + baseDiameter / 2)
            pp(3).Y = _originY - scaleY * (ycenter - length + length)

            pp(4).X = _originX + scaleX * (xcenter - baseDiameter / 2)
            pp(4).Y = _originY - scaleY * (ycenter - length + length)

            pp(5).X = _originX + scaleX * (xcenter - shaftDiameter / 2)
            pp(5).Y = _originY - scaleY * (ycenter - length + shaftLength)

            _bufferedGraphics.Graphics.FillPolygon(brush, pp)
            _bufferedGraphics.Graphics.DrawPolygon(pen, pp)
        End If
    End Sub

    ''' <summary>
    ''' Box section of sectionWidth by sectionHeight with walls wallThicknessX and wallThicknessY,
    ''' filled as the outer rectangle minus the inner one; angle is in radians.
    ''' </summary>
    Friend Sub drawHollowRectangular(pen, brush, sectionHeight, sectionWidth, wallThicknessY, wallThicknessX, scaleX, scaleY, xcenter, ycenter, angle)
        Dim section As Single = 4

        Dim outerPoint(section - 1) As Point

        outerPoint(0).X = _originX + scaleX * (xcenter - sectionWidth / 2)
        outerPoint(0).Y = _originY - scaleY * (ycenter - sectionHeight / 2)

        outerPoint(1).X = _originX + scaleX * (xcenter + sectionWidth / 2)
        outerPoint(1).Y = _originY - scaleY * (ycenter - sectionHeight / 2)

        outerPoint(2).X = _originX + scaleX * (xcenter + sectionWidth / 2)
        outerPoint(2).Y = _originY - scaleY * (ycenter + sectionHeight / 2)

        outerPoint(3).X = _originX + scaleX * (xcenter - sectionWidth / 2)
        outerPoint(3).Y = _originY - scaleY * (ycenter + sectionHeight / 2)

        Dim regionPath = New GraphicsPath(FillMode.Winding)
        regionPath.AddLines(outerPoint)

        Dim innerPoint(section - 1) As Point
        ' The inner rectangle shrinks by a full wall on each side, e.g. width 10 with
        ' wallThicknessX 1 leaves an inner width of 8.
        innerPoint(0).X = _originX + scaleX * (xcenter - (sectionWidth - 2 * wallThicknessX) / 2)
        innerPoint(0).Y = _originY - scaleY * (ycenter - (sectionHeight - 2 * wallThicknessY) / 2)

        innerPoint(1).X = _originX + scaleX * (xcenter + (sectionWidth - 2 * wallThicknessX) / 2)
        innerPoint(1).Y = _originY - scaleY * (ycenter - (sectionHeight - 2 * wallThicknessY) / 2)

        innerPoint(2).X = _originX + scaleX * (xcenter + (sectionWidth - 2 * wallThicknessX) / 2)
        innerPoint(2).Y = _originY - scaleY * (ycenter + (sectionHeight - 2 * wallThicknessY) / 2)

        innerPoint(3).X = _originX + scaleX * (xcenter - (sectionWidth - 2 * wallThicknessX) / 2)
        innerPoint(3).Y = _originY - scaleY * (ycenter + (sectionHeight - 2 * wallThicknessY) / 2)

        ' Rotation turns each pixel point about the drawing origin (_originX, _originY), not about
        ' the section centre: the point is made origin-relative with y flipped up, turned
        ' counterclockwise by angle, and mapped back.
        If angle <> 0 Then
            For m = 1 To section
                Dim x, y As Single
                x = outerPoint(m - 1).X - Me._originX
                y = -(outerPoint(m - 1).Y - Me._originY)

                outerPoint(m - 1).X = Me._originX + (x * Math.Cos(angle) - y * Math.Sin(angle))
                outerPoint(m - 1).Y = Me._originY - (y * Math.Cos(angle) + x * Math.Sin(angle))

                x = innerPoint(m - 1).X - Me._originX
                y = -(innerPoint(m - 1).Y - Me._originY)

                innerPoint(m - 1).X = Me._originX + (x * Math.Cos(angle) - y * Math.Sin(angle))
                innerPoint(m - 1).Y = Me._originY - (y * Math.Cos(angle) + x * Math.Sin(angle))
            Next
        End If
        ' After the optional turn, every outer and inner corner is shifted scaleX*xcenter pixels
        ' right and scaleY*ycenter pixels up.
        For m = 1 To section
            outerPoint(m - 1).X = (scaleX * xcenter) + outerPoint(m - 1).X
            outerPoint(m - 1).Y = -scaleY * ycenter + outerPoint(m - 1).Y
            innerPoint(m - 1).X = (scaleX * xcenter) + innerPoint(m - 1).X
            innerPoint(m - 1).Y = -scaleY * ycenter + innerPoint(m - 1).Y
        Next

        Dim regionPath3 = New GraphicsPath(FillMode.Winding)
        regionPath3.AddLines(innerPoint)


        'Obtain the Complement of Region
        Dim PolygonDonut = New Region(regionPath)
        PolygonDonut.Exclude(regionPath3)

        _bufferedGraphics.Graphics.FillRegion(brush, PolygonDonut)
        _bufferedGraphics.Graphics.DrawPolygon(pen, outerPoint)
        _bufferedGraphics.Graphics.DrawPolygon(pen, innerPoint)
    End Sub


    ''' <summary>
    ''' Clears the Graphics passed in, not the buffer, to the PictureBox's own background colour.
    ''' </summary>
    Sub DrawEmpty(ByRef illustration As PictureBox, ByRef graphics As Graphics)
        graphics.Clear(illustration.BackColor)
    End Sub

    ''' <summary>
    ''' Draws x and y axes from (xcenter, ycenter), given in pixels relative to the origin and not
    ''' scaled; each axis is length pixels long, with a label at its end and a filled arrowhead.
    ''' </summary>
    Sub drawCartesian(pen As Pen, brush As Brush, xstr As String, ystr As String, xcenter As Double, ycenter As Double, length As Double)
        Dim cartesianX As Single = _originX + xcenter
        Dim cartesianY As Single = _originY - ycenter

        _bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(cartesianX), Convert.ToInt32(cartesianY), Convert.ToInt32(cartesianX + length), Convert.ToInt32(cartesianY))
        _bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(cartesianX), Convert.ToInt32(cartesianY), Convert.ToInt32(cartesianX), Convert.ToInt32(cartesianY - length))
        ' The x label sits 2 px past the x axis tip; the y label sits 20 px above the y axis tip.
        _bufferedGraphics.Graphics.DrawString(xstr, New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, New System.Drawing.PointF(Convert.ToInt32(cartesianX + length + 2), Convert.ToInt32(cartesianY - 4)))
        _bufferedGraphics.Graphics.DrawString(ystr, New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Regular), System.Drawing.Brushes.Black, New System.Drawing.PointF(Convert.ToInt32(cartesianX + 2), Convert.ToInt32(cartesianY - length - 20)))


        ' Each arrowhead is 8 px wide with its base 7.75*12 = 93 px back from the tip, so an axis
        ' shorter than 93 px gets a head that reaches back past its start.
        Dim arrowPoints(3 - 1) As Point

        arrowPoints(0).X = cartesianX + length - 7.75 * 12
        arrowPoints(0).Y = cartesianY + 4
        arrowPoints(1).X = cartesianX + length - 7.75 * 12
        arrowPoints(1).Y = cartesianY - 4
        arrowPoints(2).X = cartesianX + length
        arrowPoints(2).Y = cartesianY

        _bufferedGraphics.Graphics.FillPolygon(brush, arrowPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, arrowPoints)


        ' The same three-point array is refilled for the y axis head, which points up the screen.
        arrowPoints(0).X = cartesianX + 4
        arrowPoints(0).Y = cartesianY - length + 7.75 * 12
        arrowPoints(1).X = cartesianX - 4
        arrowPoints(1).Y = cartesianY - length + 7.75 * 12
        arrowPoints(2).X = cartesianX
        arrowPoints(2).Y = cartesianY - length

        _bufferedGraphics.Graphics.FillPolygon(brush, arrowPoints)
        _bufferedGraphics.Graphics.DrawPolygon(pen, arrowPoints)
    End Sub
End Class
