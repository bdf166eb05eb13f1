''' <summary>
''' Draws structural cross-section graphics, such as I-beams, channels, pipes, hollow rectangles,
''' belled caisson outlines, octagons and dimension lines, onto an off-screen buffer and then copies
''' that buffer to a target surface. define must run first: it creates or adopts the buffer, records
''' the control's size, sets the pixel centre and stores the background colour. Most shape helpers
''' map model coordinates to pixels as screenX = _centerX + scale*x and screenY = _centerY -
''' scale*y, so model y points up and the model origin sits at the control's centre. A caller or
''' subclass overrides draw to call these helpers, and rendering clears the buffer, runs draw and
''' blits the result. All helpers share _bufferedGraphics, the centre fields and _backColor.
''' </summary>
Public Class lining2DGraphics
#Region "Input objects"
    ''' <summary>
    ''' Taken from BufferedGraphicsManager.Current, the application-wide context, so each instance
    ''' allocates its buffer from the same shared context when define is not given a predefined
    ''' buffer.
    ''' </summary>
    Friend _graphicsContext As BufferedGraphicsContext = BufferedGraphicsManager.Current
    ''' <summary>
    ''' The surface every drawing, clearing and render call works on; it stays Nothing until define
    ''' assigns it, so define has to be called before any other member.
    ''' </summary>
    Friend _bufferedGraphics As BufferedGraphics
    Friend _backColor As Color
    ''' <summary>
    ''' width and height hold the control's pixel size, and _centerX/_centerY are half of each,
    ''' which is the pixel where the model origin (0,0) lands in the shape helpers.
    ''' </summary>
    Friend width, height, _centerX, _centerY As Single
    ''' <summary>
    ''' Records whether define adopted a caller-supplied buffer instead of allocating one from
    ''' _graphicsContext.
    ''' </summary>
    Friend _usePredefinedBuffer As Boolean
#End Region
    ''' <summary>
    ''' Parameters without a type are resolved at run time, so illustrationObject must expose
    ''' CreateGraphics, DisplayRectangle, Width and Height, as a Control does. backgroundcolor must
    ''' convert to Color. PredefinedBuffer is only read when predefinedbuff is true.
    ''' </summary>
    Public Sub define(ByRef illustrationObject, ByRef backgroundcolor, Optional ByVal predefinedbuff = False, Optional ByRef PredefinedBuffer = 0)
        _usePredefinedBuffer = CBool(predefinedbuff)
        If _usePredefinedBuffer Then
            ' A reused buffer keeps whatever size it was created with, while width, height and the
            ' centre still come from illustrationObject, so the two should describe the same area
            ' for shapes to centre correctly.
            _bufferedGraphics = CType(PredefinedBuffer, BufferedGraphics)
        Else
            ' Allocates a buffer covering the control's DisplayRectangle, compatible with a
            ' Graphics created from that control.
            _bufferedGraphics = _graphicsContext.Allocate(illustrationObject.CreateGraphics, illustrationObject.DisplayRectangle)
        End If
        'define graphics 
        width = illustrationObject.Width
        height = illustrationObject.Height
        ' For a 600 by 400 control the centre becomes (300, 200), and a shape at model (0,0) is
        ' drawn there.
        _centerX = width / 2
        _centerY = height / 2
        'define background color
        _backColor = backgroundcolor
        'set smoothingMode
        _bufferedGraphics.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    End Sub
    ''' <summary>
    ''' Full repaint: the buffer is wiped to _backColor, draw repaints everything, and the finished
    ''' frame is copied to graphics in one step, so the target never shows a half-drawn frame.
    ''' </summary>
    Public Sub rendering(ByVal graphics)
        _bufferedGraphics.Graphics.Clear(Me._backColor)
        ' draw is the overridable hook where a subclass issues its shape calls; the base version
        ' draws nothing, so with the base class rendering only shows the background.
        draw()
        _bufferedGraphics.Render(graphics)
    End Sub
    ''' <summary>
    ''' Copies the buffer as it stands, with no clearing and no call to draw, for callers that
    ''' painted the buffer themselves through the helpers.
    ''' </summary>
    Public Sub RenderInPicture(ByVal graphics)
        _bufferedGraphics.Render(graphics)
    End Sub
    ''' <summary>
    ''' Wipes the buffer to the stored background colour without rendering it anywhere.
    ''' </summary>
    Public Sub clearBackGround()
        _bufferedGraphics.Graphics.Clear(Me._backColor)
    End Sub
    ''' <summary>
    ''' Left empty so a derived class can supply the actual scene; rendering calls it between
    ''' clearing and copying.
    ''' </summary>
    Public Overridable Sub draw()
    End Sub
    ''' <summary>
    ''' Adds dimension annotations around a section drawn at the canvas centre. The branch is chosen
    ''' by SteelSection.Type: 0 and 2 are annotated only when Rotation is zero, and 1 is always
    ''' annotated. Other types get no dimensions. Rows of horizontal dimensions are stacked above
    ''' the section and one vertical dimension is placed to its right, at distances set by
    ''' NumericConstants factors. Labels are the value rounded to two decimals followed by
    ''' CountryLookup.Project3D.GeneralInfo.d.
    ''' </summary>
    Friend Sub drawSteelBeamDimensions(ByRef beam As SectionModule.PositionedSteelBeam, ByRef baseWidth As Single, ByVal brush As Brush, ByVal pen As Pen, ByVal scaleX As Single, ByVal scaleY As Single)
        Dim tempH As Double
        Dim tempB As Double
        ' For Type 0 any non-zero rotation skips the whole block, because the offsets below assume
        ' the flange runs horizontally.
        If beam.SteelSection.Type = 0 Then
            If beam.SteelSection.Rotation = CDbl(0) Then
                tempH = Math.Max(beam.SteelSection.D, baseWidth)
                tempB = beam.SteelSection.tw
                ' tempy is the model distance from the top of the taller of section and base up to
                ' the canvas's top edge. For example, height 400, scaleX 2 and D 100 with no base
                ' give tempH 100 and tempy 400/2/2 - 50 = 50, so each row sits at 50 + 50 times
                ' its factor. scaleX is used here even for the vertical extent.
                Dim tempy As Double = Me.height / 2 / scaleX - tempH / 2
                ' First row spans the full flange width from -bf/2 to +bf/2.
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2, beam.SteelSection.bf / 2, tempH / 2 + tempy * NumericConstants.phq(234), tempH / 2 + tempy * NumericConstants.phq(234), Math.Round(beam.SteelSection.bf, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                If baseWidth > 0 Then
                    ' Base width row, drawn only when a positive baseWidth is given.
                    drawHorizontalDimensions(pen, -baseWidth / 2, baseWidth / 2, tempH / 2 + tempy * NumericConstants.phq(17), tempH / 2 + tempy * NumericConstants.phq(17), Math.Round(baseWidth, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                End If
                ' Flange outstand on each side, (bf - tw)/2. Here x1 = bf/2 is greater than x2 =
                ' tw/2, so x2 - x1 is negative and drawHorizontalDimensions takes its
                ' continuous-line branch.
                drawHorizontalDimensions(pen, beam.SteelSection.bf / 2, tempB / 2, tempH / 2 + tempy * NumericConstants.phq(1), tempH / 2 + tempy * NumericConstants.phq(1), Math.Round((beam.SteelSection.bf - tempB) / 2, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2, -tempB / 2, tempH / 2 + tempy * NumericConstants.phq(1), tempH / 2 + tempy * NumericConstants.phq(1), Math.Round((beam.SteelSection.bf - tempB) / 2, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                ' tempx is the model distance from the right edge of the wider of flange and base
                ' to the canvas's right edge; the vertical depth dimension is placed a factor of
                ' that distance beyond the edge.
                Dim tempx As Double = Me.width / 2 / scaleX - Math.Max(baseWidth, beam.SteelSection.bf) / 2
                drawVerticalDimensions(pen, Math.Max(baseWidth, beam.SteelSection.bf) / 2 + tempx * NumericConstants.phq(17), Math.Max(baseWidth, beam.SteelSection.bf) / 2 + tempx * NumericConstants.phq(17), -beam.SteelSection.D / 2, beam.SteelSection.D / 2, Math.Round(beam.SteelSection.D, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            End If

        ElseIf beam.SteelSection.Type = 1 Then
            ' Pipe: tempH is the outer diameter, tempD the larger of diameter and base (used only
            ' to place the rows), and tempB the wall thickness tP.
            tempH = beam.SteelSection.D
            Dim tempD As Double = Math.Max(tempH, baseWidth)
            tempB = beam.SteelSection.tP
            Dim tempy As Double = Me.height / 2 / scaleX - tempD / 2
            drawHorizontalDimensions(pen, -tempH / 2, tempH / 2, tempD / 2 + tempy * NumericConstants.phq(234), tempD / 2 + tempy * NumericConstants.phq(234), Math.Round(tempH, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            If baseWidth > 0 Then
                drawHorizontalDimensions(pen, -baseWidth / 2, baseWidth / 2, tempD / 2 + tempy * NumericConstants.phq(17), tempD / 2 + tempy * NumericConstants.phq(17), Math.Round(baseWidth, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            End If
            ' Wall thickness at the right side, from D/2 - tP to D/2.
            drawHorizontalDimensions(pen, tempH / 2 - tempB, tempH / 2, tempD / 2 + tempy * NumericConstants.phq(1), tempD / 2 + tempy * NumericConstants.phq(1), Math.Round(tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            ' Left wall: x1 = -D/2 + tP lies right of x2 = -D/2, so the negative span again takes
            ' the continuous-line branch.
            drawHorizontalDimensions(pen, -tempH / 2 + tempB, -tempH / 2, tempD / 2 + tempy * NumericConstants.phq(1), tempD / 2 + tempy * NumericConstants.phq(1), Math.Round(tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            ' Inner bore D - 2*tP on the same row, running between the two wall dimensions.
            drawHorizontalDimensions(pen, -tempH / 2 + tempB, +tempH / 2 - tempB, tempD / 2 + tempy * NumericConstants.phq(1), tempD / 2 + tempy * NumericConstants.phq(1), Math.Round(tempH - 2 * tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
        ElseIf beam.SteelSection.Type = 2 Then
            ' Hollow rectangular section, annotated like the pipe across its width bf, plus a
            ' vertical depth dimension; skipped when rotated.
            If beam.SteelSection.Rotation = 0 Then
                tempH = Math.Max(beam.SteelSection.D, baseWidth)
                tempB = beam.SteelSection.tP
                Dim tempy As Double = Me.height / 2 / scaleX - tempH / 2
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2, beam.SteelSection.bf / 2, tempH / 2 + tempy * NumericConstants.phq(234), tempH / 2 + tempy * NumericConstants.phq(234), Math.Round(beam.SteelSection.bf, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                If baseWidth > 0 Then
                    drawHorizontalDimensions(pen, -baseWidth / 2, baseWidth / 2, tempH / 2 + tempy * NumericConstants.phq(17), tempH / 2 + tempy * NumericConstants.phq(17), Math.Round(baseWidth, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                End If
                drawHorizontalDimensions(pen, beam.SteelSection.bf / 2 - tempB, beam.SteelSection.bf / 2, tempH / 2 + tempy * NumericConstants.phq(1), tempH / 2 + tempy * NumericConstants.phq(1), Math.Round(tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2 + tempB, -beam.SteelSection.bf / 2, tempH / 2 + tempy * NumericConstants.phq(1), tempH / 2 + tempy * NumericConstants.phq(1), Math.Round(tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                ' Clear inside width bf - 2*tP between the two wall-thickness dimensions.
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2 + tempB, +beam.SteelSection.bf / 2 - tempB, tempH / 2 + tempy * NumericConstants.phq(1), tempH / 2 + tempy * NumericConstants.phq(1), Math.Round(beam.SteelSection.bf - 2 * tempB, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
                Dim tempx As Double = Me.width / 2 / scaleX - Math.Max(baseWidth, beam.SteelSection.bf) / 2
                ' Depth D measured from -D/2 to +D/2 at the same right-hand offset used for Type
                ' 0.
                drawVerticalDimensions(pen, Math.Max(baseWidth, beam.SteelSection.bf) / 2 + tempx * NumericConstants.phq(17), Math.Max(baseWidth, beam.SteelSection.bf) / 2 + tempx * NumericConstants.phq(17), -beam.SteelSection.D / 2, beam.SteelSection.D / 2, Math.Round(beam.SteelSection.D, 2) & CountryLookup.Project3D.GeneralInfo.d, scaleX, scaleY)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on SteelSection.Type: 0 I-section, 3 channel, 1 pipe, 2 hollow rectangle. Any
    ''' other value draws nothing. The offsets are added to the beam centroid before drawing.
    ''' </summary>
    Friend Sub drawSteelBeam(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen, ByVal scaleX As Single, ByVal scaleY As Single, ByRef offsetX As Double, ByRef offsetY As Double)
        If beam.SteelSection.Type = 0 Then
            drawSteelBeamI(beam, brush, pen, scaleX, scaleY, offsetX, offsetY)
        ElseIf beam.SteelSection.Type = 3 Then
            drawSteelChannel(beam, brush, pen, scaleX, scaleY, offsetX, offsetY)
        ElseIf beam.SteelSection.Type = 1 Then
            ' The pipe call passes only scaleX and no rotation, since a ring looks the same at any
            ' angle.
            drawfillPipe(pen, brush, beam.SteelSection.D, beam.SteelSection.tP, scaleX, beam.CentroidX + offsetX, beam.CentroidY + offsetY)
        ElseIf beam.SteelSection.Type = 2 Then
            ' Rotation is stored in degrees and converted to radians here. tP serves as both wall
            ' thicknesses, and D is passed as the height and bf as the width.
            drawHollowRectangular(pen, brush, beam.SteelSection.D, beam.SteelSection.bf, beam.SteelSection.tP, beam.SteelSection.tP, scaleX, scaleY, beam.CentroidX + offsetX, beam.CentroidY + offsetY, beam.SteelSection.Rotation / 360 * 2 * Math.PI)
        End If
    End Sub
    Friend Sub drawSteelBeamI(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen, ByVal scaleX As Single, ByVal scaleY As Single, ByRef offsetX As Double, ByRef offsetY As Double)
        'define data.
        Dim tempCenterX As Single = beam.CentroidX + offsetX
        Dim tempCenterY As Single = beam.CentroidY + offsetY
        Dim tempAngleRadian As Single = beam.SteelSection.Rotation / 360 * 2 * Math.PI
        Dim numberofPoints As Integer = 12
        Dim tempP(numberofPoints - 1) As Point
        ' Corners run counter-clockwise in model terms from the bottom-left flange corner. For
        ' example, bf 200, D 400, scale 0.5 and centre (300,200) put point 0 at (250, 300) and
        ' point 2 at y = 200 - 0.5*(-200+20) = 290.
        tempP(0).X = Me._centerX + (scaleX * (-beam.SteelSection.bf / 2))
        tempP(0).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2))
        tempP(1).X = Me._centerX + (scaleX * (beam.SteelSection.bf / 2))
        tempP(1).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2))
        tempP(2).X = Me._centerX + (scaleX * (beam.SteelSection.bf / 2))
        tempP(2).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf))
        tempP(3).X = Me._centerX + (scaleX * (beam.SteelSection.tw / 2))
        tempP(3).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf))
        tempP(4).X = Me._centerX + (scaleX * (beam.SteelSection.tw / 2))
        tempP(4).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf))
        tempP(5).X = Me._centerX + (scaleX * (beam.SteelSection.bf / 2))
        tempP(5).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf))
        tempP(6).X = Me._centerX + (scaleX * (beam.SteelSection.bf / 2))
        tempP(6).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2))
        tempP(7).X = Me._centerX + (scaleX * (-beam.SteelSection.bf / 2))
        tempP(7).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2))
        tempP(8).X = Me._centerX + (scaleX * (-beam.SteelSection.bf / 2))
        tempP(8).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf))
        tempP(9).X = Me._centerX + (scaleX * (-beam.SteelSection.tw / 2))
        tempP(9).Y = Me._centerY - (scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf))
        tempP(10).X = Me._centerX + (scaleX * (-beam.SteelSection.tw / 2))
        tempP(10).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf))
        tempP(11).X = Me._centerX + (scaleX * (-beam.SteelSection.bf / 2))
        tempP(11).Y = Me._centerY - (scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf))
        'rotate 
        If beam.SteelSection.Rotation = 90 Then
            Dim tempx, tempy As Single
            For i = 1 To numberofPoints
                tempx = tempP(i - 1).Y - Me._centerY + Me._centerX
                tempy = tempP(i - 1).X - Me._centerX + Me._centerY
                tempP(i - 1).X = tempx
                tempP(i - 1).Y = tempy
            Next
        ElseIf tempAngleRadian = 0 Then

        Else
            ' Other non-zero angles rotate counter-clockwise in model terms. The screen y offset
            ' is negated into a y-up offset, rotated, and negated back.
            Dim tempx, tempy As Single
            For i = 1 To numberofPoints
                tempx = tempP(i - 1).X - Me._centerX
                tempy = -(tempP(i - 1).Y - Me._centerY)
                ' Standard rotation: x' = x cos a - y sin a and y' = x sin a + y cos a, applied to
                ' offsets from the canvas centre.
                tempP(i - 1).X = Me._centerX + (tempx * Math.Cos(tempAngleRadian) - tempy * Math.Sin(tempAngleRadian))
                tempP(i - 1).Y = Me._centerY - (tempy * Math.Cos(tempAngleRadian) + tempx * Math.Sin(tempAngleRadian))
            Next
        End If
        'translate points
        For i = 1 To numberofPoints

            ' Translation happens after rotation, so the section turns about its own centroid
            ' rather than about the model origin. Screen y subtracts because model y points up.
            tempP(i - 1).X = scaleX * tempCenterX + tempP(i - 1).X
            tempP(i - 1).Y = -scaleY * tempCenterY + tempP(i - 1).Y
        Next
        'plotting
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        ' The outline is drawn after the fill so the edge stays visible on top of the brush
        ' colour.
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub
    ''' <summary>
    ''' Channel outline of 9 points: top flange, web, bottom flange and a closing point equal to the
    ''' first. It opens toward +x before rotation, is rotated about the canvas centre when Rotation
    ''' is non-zero, and is then shifted by the centroid plus offset.
    ''' </summary>
    Friend Sub drawSteelChannel(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen, ByVal scaleX As Single, ByVal scaleY As Single, ByRef offsetX As Double, ByRef offsetY As Double)
        'define data.
        Dim tempX1 As Single = beam.CentroidX + offsetX
        Dim tempY1 As Single = beam.CentroidY + offsetY
        Dim tempAngleRadian As Single = beam.SteelSection.Rotation / 360 * 2 * Math.PI
        Dim numberofPoints As Integer = 9
        Dim tempP(numberofPoints - 1) As Point
        'First Flange
        Dim tempbf As Double = beam.SteelSection.bf / 2
        ' x of the web's inner face: the left edge -bf/2 moved right by tw/2.
        Dim tempx As Double = -tempbf + beam.SteelSection.tw / 2
        Dim tempD As Object = beam.SteelSection.D / 2
        ' tempD2 is the inner face of each flange, D/2 - tf from mid-depth.
        Dim tempD2 As Object = beam.SteelSection.D / 2 - beam.SteelSection.tf
        tempP(0).X = Me._centerX + (scaleX * -tempbf)
        tempP(0).Y = Me._centerY - (scaleY * -tempD)
        tempP(1).X = Me._centerX + (scaleX * -tempbf)
        tempP(1).Y = Me._centerY - (scaleY * tempD)
        tempP(2).X = Me._centerX + (scaleX * tempbf)
        tempP(2).Y = Me._centerY - (scaleY * tempD)
        tempP(3).X = Me._centerX + (scaleX * tempbf)
        tempP(3).Y = Me._centerY - (scaleY * tempD2)
        'web
        tempP(4).X = Me._centerX + (scaleX * tempx)
        tempP(4).Y = Me._centerY - (scaleY * tempD2)
        tempP(5).X = Me._centerX + (scaleX * tempx)
        tempP(5).Y = Me._centerY - (scaleY * -tempD2)
        'Second Flange
        tempP(6).X = Me._centerX + (scaleX * tempbf)
        tempP(6).Y = Me._centerY - (scaleY * -tempD2)
        tempP(7).X = Me._centerX + (scaleX * tempbf)
        tempP(7).Y = Me._centerY - (scaleY * -tempD)
        ' Repeating point 0 closes the outline explicitly, which is why this shape has 9 points.
        tempP(8).X = tempP(0).X
        tempP(8).Y = tempP(0).Y
        ' Unlike drawSteelBeamI there is no special 90-degree case; every non-zero angle goes
        ' through sine and cosine.
        If tempAngleRadian <> 0 Then
            Dim tempm, tempn As Single
            For i = 1 To numberofPoints
                tempm = tempP(i - 1).X - Me._centerX
                tempn = -(tempP(i - 1).Y - Me._centerY)
                tempP(i - 1).X = Me._centerX + (tempm * Math.Cos(tempAngleRadian) - tempn * Math.Sin(tempAngleRadian))
                tempP(i - 1).Y = Me._centerY - (tempn * Math.Cos(tempAngleRadian) + tempm * Math.Sin(tempAngleRadian))
            Next
        End If
        'translate points
        For i = 1 To numberofPoints

            tempP(i - 1).X = scaleX * tempX1 + tempP(i - 1).X
            tempP(i - 1).Y = -scaleY * tempY1 + tempP(i - 1).Y
        Next
        'plotting
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub
#Region "Basic shape Objects"
    ''' <summary>
    ''' Fills and outlines a four-corner polygon whose corners are xcenter+x(i) and ycenter+y(i) in
    ''' model units; x and y need at least four elements.
    ''' </summary>
    Public Sub drawFillTetrahedral(pen, brush, x(), y(), scale, xcenter, ycenter)
        Dim tempP(3) As Point
        For i = 0 To 3
            tempP(i).X = Me._centerX + scale * (xcenter + x(i))
            tempP(i).Y = Me._centerY - scale * (ycenter + y(i))
        Next
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub

    ''' <summary>
    ''' Vertical dimension line from (x1,y1) to (x2,y2) with a centred label. dist picks the side:
    ''' zero or negative places the line left of the leftmost end, positive right of the rightmost.
    ''' scale converts both the coordinates and dist to pixels.
    ''' </summary>
    Public Sub drawVertDim(x1, y1, x2, y2, value, dist, scale)
        Dim pen As Pen = Pens.Black
        Dim arrowhalflength As Double = 6 / scale
        Dim p3 As Integer
        ' Example: centre x 300, scale 2, x1 10, x2 20, dist -5 gives min(320, 340) - 10 = 310.
        If dist <= 0 Then
            p3 = Math.Min(Me._centerX + scale * x1, Me._centerX + scale * x2) + scale * dist
        Else
            p3 = Math.Max(Me._centerX + scale * x1, Me._centerX + scale * x2) + scale * dist
        End If
        Dim p1 As Integer = p3
        Dim p2 As Integer = Me._centerY - scale * y1
        Dim p4 As Integer = Me._centerY - scale * y2
        _bufferedGraphics.Graphics.DrawLine(pen, p3, p2, p1, p4)
        ' End ticks are horizontal strokes 6/scale model units each side, which is always 6 pixels
        ' each side, 12 in total, whatever the scale.
        _bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(p3 - arrowhalflength * scale), p2, Convert.ToInt32(p3 + arrowhalflength * scale), p2)
        _bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(p1 - arrowhalflength * scale), p4, Convert.ToInt32(p1 + arrowhalflength * scale), p4)
        Dim labelsize As SizeF = _bufferedGraphics.Graphics.MeasureString(value, New Font("Times New Roman", 8))
        ' A rectangle the size of the measured text is filled with the background colour behind
        ' the label, hiding the dimension line where the text sits.
        Dim labelrect As RectangleF = New RectangleF(p3 - labelsize.Width / 2, (p2 + p4) / 2 - labelsize.Height / 2, labelsize.Width, labelsize.Height)
        Dim brush2 As SolidBrush = New SolidBrush(_backColor)
        Me._bufferedGraphics.Graphics.FillRectangle(brush2, labelrect)
        _bufferedGraphics.Graphics.DrawString(value, New Font("Times New Roman", 8), Brushes.Black, p3 - labelsize.Width / 2, (p2 + p4) / 2 - labelsize.Height / 2)
    End Sub
    ''' <summary>
    ''' Horizontal counterpart of drawVertDim. Negative dist moves the line below the lower end on
    ''' screen, positive above the higher end.
    ''' </summary>
    Public Sub drawHorDim(x1, y1, x2, y2, value, dist, scale)
        ' A zero dist draws nothing at all, while drawVertDim still draws in that case.
        If dist = 0 Then Exit Sub
        Dim pen As Pen = Pens.Black
        Dim arrowhalflength As Double = 6 / scale
        Dim p3 As Integer
        ' Screen y grows downward, so the lower point is the larger y, and subtracting scale*dist
        ' with dist negative pushes the line further down.
        If dist <= 0 Then
            p3 = Math.Max(Me._centerY - scale * y1, Me._centerY - scale * y2) - scale * dist
        Else
            p3 = Math.Min(Me._centerY - scale * y1, Me._centerY - scale * y2) - scale * dist
        End If
        Dim p1 As Integer = p3
        Dim p2 As Integer = Me._centerX + scale * x1
        Dim p4 As Integer = Me._centerX + scale * x2
        _bufferedGraphics.Graphics.DrawLine(pen, p2, p3, p4, p1)
        _bufferedGraphics.Graphics.DrawLine(pen, p2, Convert.ToInt32(p3 - arrowhalflength * scale), p2, Convert.ToInt32(p3 + arrowhalflength * scale))
        _bufferedGraphics.Graphics.DrawLine(pen, p4, Convert.ToInt32(p1 - arrowhalflength * scale), p4, Convert.ToInt32(p1 + arrowhalflength * scale))
        ' The label is measured and drawn in the same font so the masking rectangle matches the
        ' text.
        Dim labelsize As SizeF = _bufferedGraphics.Graphics.MeasureString(value, New Font("David", 8))
        Dim labelrect As RectangleF = New RectangleF((p2 + p4) / 2 - labelsize.Width / 2, p3 - labelsize.Height / 2, labelsize.Width, labelsize.Height)
        Dim brush2 As SolidBrush = New SolidBrush(_backColor)
        Me._bufferedGraphics.Graphics.FillRectangle(brush2, labelrect)
        _bufferedGraphics.Graphics.DrawString(value, New Font("David", 8), Brushes.Black, (p2 + p4) / 2 - labelsize.Width / 2, p3 - labelsize.Height / 2)
    End Sub
    ''' <summary>
    ''' Fills and outlines a polygon from any array whose elements have X and Y, offset by (xcenter,
    ''' ycenter) in model units.
    ''' </summary>
    Public Sub drawFillPolygon(pen, brush, pointsIn, scale, xcenter, ycenter)
        ' The pixel array is sized from pointsIn's upper bound, so both arrays have the same
        ' number of points.
        Dim tempP(pointsIn.GetUpperBound(0)) As Point
        For i = 0 To tempP.GetUpperBound(0)
            tempP(i).X = Me._centerX + (scale * (xcenter + pointsIn(i).X))
            tempP(i).Y = Me._centerY - (scale * (ycenter + pointsIn(i).Y))
        Next
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub
    ''' <summary>
    ''' Octagon whose flats lie at ±D/2 from the centre with flat length S, producing corners at
    ''' (±S/2, ±D/2) and (±D/2, ±S/2). D and S are scaled to pixels before use.
    ''' </summary>
    Public Sub drawFillOctagon(pen, brush, D, S, scale, xcenter, ycenter)
        Dim numberofPoints As Single = 8
        Dim tempD As Single = scale * D
        Dim tempS As Single = scale * S
        Dim tempP(numberofPoints - 1) As Point
        ' Example: scale 2, D 10, S 4 at the origin gives point 0 at (centreX - 4, centreY + 10).
        tempP(0).X = Me._centerX + scale * xcenter - tempS / 2
        tempP(0).Y = Me._centerY - scale * ycenter + tempD / 2
        tempP(1).X = Me._centerX + scale * xcenter + tempS / 2
        tempP(1).Y = Me._centerY - scale * ycenter + tempD / 2
        tempP(2).X = Me._centerX + scale * xcenter + tempD / 2
        tempP(2).Y = Me._centerY - scale * ycenter + tempS / 2
        tempP(3).X = Me._centerX + scale * xcenter + tempD / 2
        tempP(3).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP(4).X = Me._centerX + scale * xcenter + tempS / 2
        tempP(4).Y = Me._centerY - scale * ycenter - tempD / 2
        tempP(5).X = Me._centerX + scale * xcenter - tempS / 2
        tempP(5).Y = Me._centerY - scale * ycenter - tempD / 2
        tempP(6).X = Me._centerX + scale * xcenter - tempD / 2
        tempP(6).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP(7).X = Me._centerX + scale * xcenter - tempD / 2
        tempP(7).Y = Me._centerY - scale * ycenter + tempS / 2
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub
    ''' <summary>
    ''' Octagonal ring: the outer octagon is as in drawFillOctagon and the inner one moves each flat
    ''' in by th while keeping the flat length S. The area between them is filled.
    ''' </summary>
    Public Sub drawfillPipeOcta(pen, brush, D, S, th, scale, xcenter, ycenter)
        Dim numberofPoints As Single = 8
        Dim tempD As Single = scale * D
        Dim tempS As Single = scale * S
        Dim tempth As Single = scale * th
        Dim tempP(numberofPoints - 1) As Point
        'prepare the outer sharp edge
        tempP(0).X = Me._centerX + scale * xcenter - tempS / 2
        tempP(0).Y = Me._centerY - scale * ycenter + tempD / 2
        tempP(1).X = Me._centerX + scale * xcenter + tempS / 2
        tempP(1).Y = Me._centerY - scale * ycenter + tempD / 2
        tempP(2).X = Me._centerX + scale * xcenter + tempD / 2
        tempP(2).Y = Me._centerY - scale * ycenter + tempS / 2
        tempP(3).X = Me._centerX + scale * xcenter + tempD / 2
        tempP(3).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP(4).X = Me._centerX + scale * xcenter + tempS / 2
        tempP(4).Y = Me._centerY - scale * ycenter - tempD / 2
        tempP(5).X = Me._centerX + scale * xcenter - tempS / 2
        tempP(5).Y = Me._centerY - scale * ycenter - tempD / 2
        tempP(6).X = Me._centerX + scale * xcenter - tempD / 2
        tempP(6).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP(7).X = Me._centerX + scale * xcenter - tempD / 2
        tempP(7).Y = Me._centerY - scale * ycenter + tempS / 2
        ' With Winding fill mode the open line figure is filled as if closed.
        Dim tempside As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        tempside.AddLines(tempP)
        'prepare the inner sharp edge
        Dim tempP2(numberofPoints - 1) As Point
        ' Inner corners use tempD/2 - tempth for the flats and the unchanged tempS/2 for the flat
        ' ends.
        tempP2(0).X = Me._centerX + scale * xcenter - tempS / 2
        tempP2(0).Y = Me._centerY - scale * ycenter + (tempD / 2 - tempth)
        tempP2(1).X = Me._centerX + scale * xcenter + tempS / 2
        tempP2(1).Y = Me._centerY - scale * ycenter + (tempD / 2 - tempth)
        tempP2(2).X = Me._centerX + scale * xcenter + (tempD / 2 - tempth)
        tempP2(2).Y = Me._centerY - scale * ycenter + tempS / 2
        tempP2(3).X = Me._centerX + scale * xcenter + (tempD / 2 - tempth)
        tempP2(3).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP2(4).X = Me._centerX + scale * xcenter + tempS / 2
        tempP2(4).Y = Me._centerY - scale * ycenter - (tempD / 2 - tempth)
        tempP2(5).X = Me._centerX + scale * xcenter - tempS / 2
        tempP2(5).Y = Me._centerY - scale * ycenter - (tempD / 2 - tempth)
        tempP2(6).X = Me._centerX + scale * xcenter - (tempD / 2 - tempth)
        tempP2(6).Y = Me._centerY - scale * ycenter - tempS / 2
        tempP2(7).X = Me._centerX + scale * xcenter - (tempD / 2 - tempth)
        tempP2(7).Y = Me._centerY - scale * ycenter + tempS / 2

        Dim tempside2 As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        tempside2.AddLines(tempP2)
        ' The region is the outer octagon minus the inner one, so only the wall is filled; both
        ' outlines are then stroked.
        Dim tempregion As New Region(tempside)
        tempregion.Exclude(tempside2)
        Me._bufferedGraphics.Graphics.FillRegion(brush, tempregion)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP2)
    End Sub

    ''' <summary>
    ''' Outline circle of diameter given in model units, centred at (xcenter, ycenter). For example,
    ''' centre (300,200), scale 2, diameter 10 at the origin gives a bounding box from (290,190), 20
    ''' pixels square.
    ''' </summary>
    Public Sub drawCircle(pen, diameter, scale, xcenter, ycenter)
        Dim x1 As Single = Me._centerX - scale * (-xcenter + diameter / 2)
        Dim y1 As Single = Me._centerY - scale * (ycenter + diameter / 2)
        Dim x2 As Single = Me._centerX + scale * (xcenter + diameter / 2)
        Dim y2 As Single = Me._centerY + scale * (-ycenter + diameter / 2)
        Me._bufferedGraphics.Graphics.DrawEllipse(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub
    ''' <summary>
    ''' Filled version of drawCircle; the outline is drawn on top unless plotWire converts to False.
    ''' </summary>
    Public Sub drawFillCircle(pen, brush, diameter, scale, xcenter, ycenter, Optional ByVal plotWire = True)
        Dim x1 As Single = Me._centerX - scale * (-xcenter + diameter / 2)
        Dim y1 As Single = Me._centerY - scale * (ycenter + diameter / 2)
        Dim x2 As Single = Me._centerX + scale * (xcenter + diameter / 2)
        Dim y2 As Single = Me._centerY + scale * (-ycenter + diameter / 2)
        Me._bufferedGraphics.Graphics.FillEllipse(brush, x1, y1, x2 - x1, y2 - y1)
        If CBool(plotWire) Then Me._bufferedGraphics.Graphics.DrawEllipse(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub
    ''' <summary>
    ''' Rectangle b wide and h high rotated about its centre (xcenter, ycenter), with theta in
    ''' radians.
    ''' </summary>
    Public Sub drawFillQuad(pen, brush, b, h, theta, scaleX, scaleY, xcenter, ycenter)
        ' theta is a ByVal copy, so negating it does not touch the caller's value. A positive
        ' angle therefore turns the quad clockwise, the opposite sense to drawFillCone.
        theta = -theta
        Dim temp(3) As Point
        ' Each corner is the centre plus (±b/2, ±h/2) rotated: x uses cos for the b term and -sin
        ' for the h term, and y uses sin and cos.
        temp(0).X = Me._centerX + scaleX * (xcenter - b / 2 * Math.Cos(theta) - h / 2 * (-Math.Sin(theta)))
        temp(0).Y = Me._centerY - scaleY * (ycenter - b / 2 * Math.Sin(theta) - h / 2 * (Math.Cos(theta)))
        temp(1).X = Me._centerX + scaleX * (xcenter - b / 2 * Math.Cos(theta) + h / 2 * (-Math.Sin(theta)))
        temp(1).Y = Me._centerY - scaleY * (ycenter - b / 2 * Math.Sin(theta) + h / 2 * (Math.Cos(theta)))
        temp(2).X = Me._centerX + scaleX * (xcenter + b / 2 * Math.Cos(theta) + h / 2 * (-Math.Sin(theta)))
        temp(2).Y = Me._centerY - scaleY * (ycenter + b / 2 * Math.Sin(theta) + h / 2 * (Math.Cos(theta)))
        temp(3).X = Me._centerX + scaleX * (xcenter + b / 2 * Math.Cos(theta) - h / 2 * (-Math.Sin(theta)))
        temp(3).Y = Me._centerY - scaleY * (ycenter + b / 2 * Math.Sin(theta) - h / 2 * (Math.Cos(theta)))
        _bufferedGraphics.Graphics.FillPolygon(brush, temp)
        _bufferedGraphics.Graphics.DrawPolygon(pen, temp)
    End Sub
    ''' <summary>
    ''' Pipe ring drawn as two regular polygons, an outer one of radius diameter/2 and an inner one
    ''' of radius diameter/2 - th, with the inner area excluded from the fill.
    ''' </summary>
    Public Sub drawfillPipe(pen, brush, diameter, th, scale, xcenter, ycenter)
        ' The vertex count of both polygons comes from NumericConstants.php(38).
        Dim numberofPoints As Single = NumericConstants.php(38)
        Dim r As Single = scale * diameter / 2
        'prepare the outer circle
        Dim tempP(numberofPoints - 1) As Point
        For j As Integer = 0 To numberofPoints - 1
            ' Vertex j sits at angle (j+1)/n of a full turn, with sin giving x and cos giving y,
            ' so the last vertex lands at angle 2π.
            tempP(j).X = Me._centerX + scale * xcenter + r * Math.Sin(((j + 1) / numberofPoints * 2 * Math.PI))
            tempP(j).Y = Me._centerY - scale * ycenter + r * Math.Cos(((j + 1) / numberofPoints * 2 * Math.PI))
        Next
        Dim tempside As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        tempside.AddLines(tempP)
        'Prepare the inner circle
        r = scale * (diameter / 2 - th)
        Dim tempP2(numberofPoints - 1) As Point
        For j As Integer = 0 To numberofPoints - 1
            tempP2(j).X = Me._centerX + scale * xcenter + r * Math.Sin(((j + 1) / numberofPoints * 2 * Math.PI))
            tempP2(j).Y = Me._centerY - scale * ycenter + r * Math.Cos(((j + 1) / numberofPoints * 2 * Math.PI))

        Next
        'Remove the inner circle from the outer cirle and get Pipe
        Dim tempside2 As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        tempside2.AddLines(tempP2)
        ' The region starts as the outer polygon and has the inner one cut away, so the bore stays
        ' unpainted and shows what was drawn before.
        Dim tempregion As New Region(tempside)
        tempregion.Exclude(tempside2)
        Me._bufferedGraphics.Graphics.FillRegion(brush, tempregion)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP2)
    End Sub
    ''' <summary>
    ''' Axis-aligned rectangle b by h centred at (xcenter, ycenter), with separate horizontal and
    ''' vertical scales; the outline is skipped when plotWire converts to False.
    ''' </summary>
    Public Sub drawFillRectangular(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter, Optional ByVal plotWire = True)
        Dim x1 As Single = Me._centerX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = Me._centerY - scaleY * (ycenter + h / 2)
        Dim x2 As Single = Me._centerX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = Me._centerY + scaleY * (-ycenter + h / 2)
        Me._bufferedGraphics.Graphics.FillRectangle(brush, x1, y1, x2 - x1, y2 - y1)
        If CBool(plotWire) Then
            Me._bufferedGraphics.Graphics.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1)
        End If
    End Sub
    ''' <summary>
    ''' Trapezoid: the edge at -h/2 is b2 wide and the edge at +h/2 is b1 wide, rotated
    ''' counter-clockwise by theta radians about (xcenter, ycenter).
    ''' </summary>
    Public Sub drawFillCone(pen, brush, b1, b2, theta, h, scaleX, scaleY, xcenter, ycenter)
        Dim p(3) As Point
        p(0).X = Me._centerX + scaleX * (xcenter - b2 / 2 * Math.Cos(theta) - h / 2 * (-Math.Sin(theta)))
        p(0).Y = Me._centerY - scaleY * (ycenter - b2 / 2 * Math.Sin(theta) - h / 2 * (Math.Cos(theta)))
        p(1).X = Me._centerX + scaleX * (xcenter - b1 / 2 * Math.Cos(theta) + h / 2 * (-Math.Sin(theta)))
        p(1).Y = Me._centerY - scaleY * (ycenter - b1 / 2 * Math.Sin(theta) + h / 2 * (Math.Cos(theta)))
        p(2).X = Me._centerX + scaleX * (xcenter + b1 / 2 * Math.Cos(theta) + h / 2 * (-Math.Sin(theta)))
        p(2).Y = Me._centerY - scaleY * (ycenter + b1 / 2 * Math.Sin(theta) + h / 2 * (Math.Cos(theta)))
        p(3).X = Me._centerX + scaleX * (xcenter + b2 / 2 * Math.Cos(theta) - h / 2 * (-Math.Sin(theta)))
        p(3).Y = Me._centerY - scaleY * (ycenter + b2 / 2 * Math.Sin(theta) - h / 2 * (Math.Cos(theta)))
        Me._bufferedGraphics.Graphics.FillPolygon(brush, p)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, p)
    End Sub

    ''' <summary>
    ''' Outline-only rectangle using the same corner maths as drawFillRectangular.
    ''' </summary>
    Public Sub drawRectangular(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter)
        Dim x1 As Single = Me._centerX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = Me._centerY - scaleY * (ycenter + h / 2)
        Dim x2 As Single = Me._centerX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = Me._centerY + scaleY * (-ycenter + h / 2)
        Me._bufferedGraphics.Graphics.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1)
    End Sub
    ''' <summary>
    ''' Coordinates are only scaled, with no canvas centre and no y flip, so x1..y3 are treated as
    ''' values measured from the buffer's top-left corner with y pointing down.
    ''' </summary>
    Public Sub drawTriangle(pen, brush, x1, y1, x2, y2, x3, y3, scaleX, scaleY)
        Dim tempP(2) As Point
        tempP(0).X = scaleX * x1
        tempP(0).Y = scaleY * y1
        tempP(1).X = scaleX * x2
        tempP(1).Y = scaleY * y2
        tempP(2).X = scaleX * x3
        tempP(2).Y = scaleY * y3
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub

    ''' <summary>
    ''' Filled rectangle with no border stroke.
    ''' </summary>
    Public Sub drawFillRectangularNB(pen, brush, b, h, scaleX, scaleY, xcenter, ycenter)
        Dim x1 As Single = Me._centerX - scaleX * (-xcenter + b / 2)
        Dim y1 As Single = Me._centerY - scaleY * (ycenter + h / 2)
        Dim x2 As Single = Me._centerX + scaleX * (xcenter + b / 2)
        Dim y2 As Single = Me._centerY + scaleY * (-ycenter + h / 2)
        Me._bufferedGraphics.Graphics.FillRectangle(brush, x1, y1, x2 - x1, y2 - y1)
    End Sub
    ''' <summary>
    ''' Argument order is x1, x2, y1, y2, not point by point. Each scaled value is rounded to an
    ''' integer before the centre is added.
    ''' </summary>
    Public Sub drawline(pen, x1, x2, y1, y2, scalex, scaley)
        Me._bufferedGraphics.Graphics.DrawLine(pen, Me._centerX + Convert.ToInt32(scalex * x1), Me._centerY - Convert.ToInt32(scaley * y1), Me._centerX + Convert.ToInt32(scalex * x2), Me._centerY - Convert.ToInt32(scaley * y2))
    End Sub
    ''' <summary>
    ''' Draws text with its top-left corner at the mapped point, in Times New Roman at size
    ''' NumericConstants.php(7).
    ''' </summary>
    Public Sub drawtext(word, x, y, scaleX, scaleY)
        Me._bufferedGraphics.Graphics.DrawString(word, New Font("Times New Roman", NumericConstants.php(7), FontStyle.Regular), Brushes.Black, New PointF(Me._centerX + Convert.ToInt32(scaleX * x), Me._centerY - Convert.ToInt32(scaleY * y)))
    End Sub
    ''' <summary>
    ''' Horizontal dimension from x1 to x2 at heights y1 and y2. A wide span is split with a gap
    ''' around the midpoint for the label; a narrow or negative span gets one continuous line with
    ''' the label raised further.
    ''' </summary>
    Public Sub drawHorizontalDimensions(pen, x1, x2, y1, y2, text, scalex, scaley)
        Dim tempspacebetweendimetrs As Single
        ' The threshold NumericConstants.phn(54) is in pixels and divided by scalex to compare in
        ' model units; x2 - x1 must exceed it, so reversed spans never break.
        If x2 - x1 > NumericConstants.phn(54) / scalex Then
            Me.drawline(pen, x1, (x1 + x2) / 2 - NumericConstants.phn(25) / scalex, y1, y2, scalex, scaley)
            Me.drawline(pen, (x1 + x2) / 2 + NumericConstants.phn(66) / scalex, x2, y1, y2, scalex, scaley)
            tempspacebetweendimetrs = 0
        Else
            Me.drawline(pen, x1, x2, y1, y2, scalex, scaley)
            ' With an unbroken line, the text is lifted by this many more pixels so it clears the
            ' line.
            tempspacebetweendimetrs = NumericConstants.php(7)
        End If
        ' End ticks are vertical, 5 pixels above and below each end.
        Me.drawline(pen, x1, x1, y1 - 5 / scaley, y1 + 5 / scaley, scalex, scaley)
        Me.drawline(pen, x2, x2, y2 - 5 / scaley, y2 + 5 / scaley, scalex, scaley)
        ' The label starts 10 pixels left of the midpoint and 5 pixels above the line, plus any
        ' extra lift.
        Me.drawtext(text, (x2 + x1) / 2 - 10 / scalex, (y1 + y2) / 2 + 5 / scaley + tempspacebetweendimetrs / scaley, scalex, scaley)
    End Sub
    ''' <summary>
    ''' Vertical dimension with a gap around the midpoint for the label, always split regardless of
    ''' length. Horizontal ticks 5 pixels each side mark both ends.
    ''' </summary>
    Public Sub drawVerticalDimensions(pen, x1, x2, y1, y2, text, scalex, scaley)
        Me.drawline(pen, x1, x2, y1, (y1 + y2) / 2 - NumericConstants.phn(25) / scaley, scalex, scaley)
        Me.drawline(pen, x1, x2, (y1 + y2) / 2 + NumericConstants.phn(66) / scaley, y2, scalex, scaley)
        Me.drawline(pen, x1 - 5 / scalex, x1 + 5 / scalex, y1, y1, scalex, scaley)
        Me.drawline(pen, x2 - 5 / scalex, x2 + 5 / scalex, y2, y2, scalex, scaley)
        ' The label sits 5 pixels left of the line and 10 pixels above the midpoint, inside the
        ' gap.
        Me.drawtext(text, (x2 + x1) / 2 - 5 / scalex, (y1 + y2) / 2 + 10 / scaley, scalex, scaley)
    End Sub
    ''' <summary>
    ''' Outline of a straight shaft that flares to a wider bell. fullBell picks between an 8-point
    ''' shape with a straight bell side and a 6-point shape where the flare meets the end edge
    ''' directly.
    ''' </summary>
    Friend Sub drawBelledCaisson(ByVal pen, ByVal brush, ByVal fullBell, ByVal bellHeight, ByVal shaftDiameter, ByVal shaftLength, ByVal bellDiameter, ByVal scaleX, ByVal scaleY, ByVal xcenter, ByVal ycenter)
        If fullBell Then
            Dim tempP(7) As Point
            tempP(0).X = Me._centerX + scaleX * (xcenter - shaftDiameter / 2)
            ' Base level for the full-bell shape is ycenter minus NumericConstants.phq(102) times
            ' half bellHeight. Every y below is measured upward from there.
            tempP(0).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2)
            tempP(1).X = Me._centerX + scaleX * (xcenter + shaftDiameter / 2)
            tempP(1).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2)
            tempP(2).X = Me._centerX + scaleX * (xcenter + shaftDiameter / 2)
            tempP(2).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + shaftLength)
            tempP(3).X = Me._centerX + scaleX * (xcenter + bellDiameter / 2)
            ' Upward from the base: the shaft rises shaftLength, then tapers out to bellDiameter
            ' at bellHeight, then runs straight up to phq(102) times bellHeight.
            tempP(3).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + bellHeight)
            tempP(4).X = Me._centerX + scaleX * (xcenter + bellDiameter / 2)
            tempP(4).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + NumericConstants.phq(102) * bellHeight)
            tempP(5).X = Me._centerX + scaleX * (xcenter - bellDiameter / 2)
            tempP(5).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + NumericConstants.phq(102) * bellHeight)
            tempP(6).X = Me._centerX + scaleX * (xcenter - bellDiameter / 2)
            tempP(6).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + bellHeight)
            tempP(7).X = Me._centerX + scaleX * (xcenter - shaftDiameter / 2)
            tempP(7).Y = Me._centerY - scaleY * (ycenter - NumericConstants.phq(102) * bellHeight / 2 + shaftLength)

            Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
            Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        Else
            ' Short form: the base is ycenter - bellHeight, the shaft rises shaftLength, and the
            ' taper ends at ycenter, where the full bell width closes the outline.
            Dim tempP(5) As Point
            tempP(0).X = Me._centerX + scaleX * (xcenter - shaftDiameter / 2)
            tempP(0).Y = Me._centerY - scaleY * (ycenter - bellHeight)
            tempP(1).X = Me._centerX + scaleX * (xcenter + shaftDiameter / 2)
            tempP(1).Y = Me._centerY - scaleY * (ycenter - bellHeight)
            tempP(2).X = Me._centerX + scaleX * (xcenter + shaftDiameter / 2)
            tempP(2).Y = Me._centerY - scaleY * (ycenter - bellHeight + shaftLength)
            tempP(3).X = Me._centerX + scaleX * (xcenter + bellDiameter / 2)
            ' ycenter - bellHeight + bellHeight reduces to ycenter, so the wide edge lies exactly
            ' on the centre line.
            tempP(3).Y = Me._centerY - scaleY * (ycenter - bellHeight + bellHeight)
            tempP(4).X = Me._centerX + scaleX * (xcenter - bellDiameter / 2)
            tempP(4).Y = Me._centerY - scaleY * (ycenter - bellHeight + bellHeight)
            tempP(5).X = Me._centerX + scaleX * (xcenter - shaftDiameter / 2)
            tempP(5).Y = Me._centerY - scaleY * (ycenter - bellHeight + shaftLength)
            Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
            Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        End If
    End Sub
    ''' <summary>
    ''' Rectangular tube: the outer rectangle is sectionWidth by sectionHeight and the inner one is
    ''' smaller by twice thicknessX and thicknessY. Both are rotated by angle radians about the
    ''' canvas centre and shifted, and only the wall between them is filled.
    ''' </summary>
    Friend Sub drawHollowRectangular(ByVal pen, ByVal brush, ByVal sectionHeight, ByVal sectionWidth, ByVal thicknessY, ByVal thicknessX, ByVal scaleX, ByVal scaleY, ByVal xcenter, ByVal ycenter, ByVal angle)
        Dim numberofPoints As Single = 4
        Dim tempP(numberofPoints - 1) As Point
        'prepare the outer rectangular solid
        tempP(0).X = Me._centerX + scaleX * (xcenter - sectionWidth / 2)
        tempP(0).Y = Me._centerY - scaleY * (ycenter - sectionHeight / 2)
        tempP(1).X = Me._centerX + scaleX * (xcenter + sectionWidth / 2)
        tempP(1).Y = Me._centerY - scaleY * (ycenter - sectionHeight / 2)
        tempP(2).X = Me._centerX + scaleX * (xcenter + sectionWidth / 2)
        tempP(2).Y = Me._centerY - scaleY * (ycenter + sectionHeight / 2)
        tempP(3).X = Me._centerX + scaleX * (xcenter - sectionWidth / 2)
        tempP(3).Y = Me._centerY - scaleY * (ycenter + sectionHeight / 2)
        ' The outer path is created here but filled with points only after rotation and
        ' translation, so it holds the final coordinates.
        Dim tempside As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        'prepare the inner rectangular solid
        Dim tempP2(numberofPoints - 1) As Point
        ' Example: width 100 and thicknessX 10 give an inner half-width of (100 - 20)/2 = 40.
        tempP2(0).X = Me._centerX + scaleX * (xcenter - (sectionWidth - 2 * thicknessX) / 2)
        tempP2(0).Y = Me._centerY - scaleY * (ycenter - (sectionHeight - 2 * thicknessY) / 2)
        tempP2(1).X = Me._centerX + scaleX * (xcenter + (sectionWidth - 2 * thicknessX) / 2)
        tempP2(1).Y = Me._centerY - scaleY * (ycenter - (sectionHeight - 2 * thicknessY) / 2)
        tempP2(2).X = Me._centerX + scaleX * (xcenter + (sectionWidth - 2 * thicknessX) / 2)
        tempP2(2).Y = Me._centerY - scaleY * (ycenter + (sectionHeight - 2 * thicknessY) / 2)
        tempP2(3).X = Me._centerX + scaleX * (xcenter - (sectionWidth - 2 * thicknessX) / 2)
        tempP2(3).Y = Me._centerY - scaleY * (ycenter + (sectionHeight - 2 * thicknessY) / 2)
        'rotate
        If angle <> 0 Then
            ' Outer and inner corners are rotated in the same pass with the same formula, so the
            ' walls stay parallel.
            For idx As Integer = 1 To numberofPoints
                Dim tempx As Single
                Dim tempy As Single
                tempx = tempP(idx - 1).X - Me._centerX
                tempy = -(tempP(idx - 1).Y - Me._centerY)
                tempP(idx - 1).X = Me._centerX + (tempx * Math.Cos(angle) - tempy * Math.Sin(angle))
                tempP(idx - 1).Y = Me._centerY - (tempy * Math.Cos(angle) + tempx * Math.Sin(angle))
                tempx = tempP2(idx - 1).X - Me._centerX
                tempy = -(tempP2(idx - 1).Y - Me._centerY)
                tempP2(idx - 1).X = Me._centerX + (tempx * Math.Cos(angle) - tempy * Math.Sin(angle))
                tempP2(idx - 1).Y = Me._centerY - (tempy * Math.Cos(angle) + tempx * Math.Sin(angle))
            Next
        End If
        'translate points
        For idx As Integer = 1 To numberofPoints
            ' Every corner of both outlines is moved by scaled xcenter and by scaled ycenter
            ' subtracted, the same shift applied to each.
            tempP(idx - 1).X = scaleX * xcenter + tempP(idx - 1).X
            tempP(idx - 1).Y = -scaleY * ycenter + tempP(idx - 1).Y
            tempP2(idx - 1).X = scaleX * xcenter + tempP2(idx - 1).X
            tempP2(idx - 1).Y = -scaleY * ycenter + tempP2(idx - 1).Y
        Next
        tempside.AddLines(tempP)
        Dim tempside1 As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
        tempside1.AddLines(tempP2)
        ' Excluding the inner path leaves the tube wall as the only filled area.
        Dim tempregion As New Region(tempside)
        tempregion.Exclude(tempside1)
        Me._bufferedGraphics.Graphics.FillRegion(brush, tempregion)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP2)
    End Sub

    ''' <summary>
    ''' Clears the passed Graphics directly to the PictureBox's back colour, bypassing the buffer
    ''' entirely.
    ''' </summary>
    Public Sub DrawEmpty(ByRef illustration As PictureBox, ByRef graphics As Graphics)
        graphics.Clear(illustration.BackColor)
    End Sub
    ''' <summary>
    ''' Draws an x and y axis pair with arrowheads and labels. Unlike the model-unit helpers,
    ''' xcenter, ycenter and length are pixel amounts measured from the canvas centre, with ycenter
    ''' positive upward.
    ''' </summary>
    Public Sub drawCartesian(pen As Pen, brush As Brush, ByVal xstr As String, ByVal ystr As String, ByVal xcenter As Double, ByVal ycenter As Double, ByVal length As Double)
        Dim tempx As Single = Me._centerX + xcenter
        Dim tempy As Single = Me._centerY - ycenter
        ' The x axis runs right by length pixels, and the y axis runs up, which is a smaller
        ' screen y.
        Me._bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(tempx), Convert.ToInt32(tempy), Convert.ToInt32(tempx + length), Convert.ToInt32(tempy))
        Me._bufferedGraphics.Graphics.DrawLine(pen, Convert.ToInt32(tempx), Convert.ToInt32(tempy), Convert.ToInt32(tempx), Convert.ToInt32(tempy - length))
        ' Labels sit just beyond each axis tip: the x label 2 pixels right of it and the y label
        ' above the tip by NumericConstants.phq(15).
        Me._bufferedGraphics.Graphics.DrawString(xstr, New Font("Times New Roman", NumericConstants.php(7), FontStyle.Regular), Brushes.Black, New PointF(Convert.ToInt32(tempx + length + (2)), Convert.ToInt32(tempy - 4)))
        Me._bufferedGraphics.Graphics.DrawString(ystr, New Font("Times New Roman", NumericConstants.php(7), FontStyle.Regular), Brushes.Black, New PointF(Convert.ToInt32(tempx + 2), Convert.ToInt32(tempy - length - NumericConstants.phq(15))))
        Dim tempP(2) As Point
        ' The x arrowhead is a triangle 8 pixels tall whose base sits NumericConstants.phq(93)
        ' back from the tip.
        tempP(0).X = tempx + length - NumericConstants.phq(93)
        tempP(0).Y = tempy + 4
        tempP(1).X = tempx + length - NumericConstants.phq(93)
        tempP(1).Y = tempy - 4
        tempP(2).X = tempx + length
        tempP(2).Y = tempy
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
        ' The same triangle array is reused for the y arrowhead, pointing up with its base phq(93)
        ' below the tip.
        tempP(0).X = tempx + 4
        tempP(0).Y = tempy - length + NumericConstants.phq(93)
        tempP(1).X = tempx - 4
        tempP(1).Y = tempy - length + NumericConstants.phq(93)
        tempP(2).X = tempx
        tempP(2).Y = tempy - length
        Me._bufferedGraphics.Graphics.FillPolygon(brush, tempP)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, tempP)
    End Sub
#End Region
End Class
