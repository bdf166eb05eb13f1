''' <summary>
''' Draws a side elevation of a pile built from a solid square section carrying helical plates, with
''' an optional casing shaft, reinforcement cage and grout body, plus dimension lines and labels.
''' inputDrawdata must run before Draw: it stores the geometry and scales and precomputes, per
''' helix, a thickness, an offset along the pile, a corner radius and a tilt angle in 1-based
''' arrays. Draw centres everything on the origin with the pile ends at ±L/2, fills shapes back to
''' front through the Graphics2D helpers, then places dimensions in the margin left between the
''' origin fields and the widest part.
''' </summary>
Public Class GraphicsHelicalSolidSquareSide
    Inherits Graphics2D
    Dim floorLevel As Single, groutDiameter As Single, groutLength As Single, shaftDiameter As Single, shaftThickness As Single, shaftLength As Single, cageDiameter As Single
    Dim Lfree As Single, Lfix As Single, L As Single
    Dim axisRatio As Single
    Dim pThin As New Pen(Brushes.Black, 1)
    Dim pFlangeLight As New Pen(Brushes.Black, BinaryResources.GetSingle(26))
    Dim pLineDimension As New Pen(Color.Black, 1)
    Dim brushesToDraw As New SolidBrush(Color.FromArgb(130, 130, 130))
    Dim brushesDarkToDraw As New SolidBrush(Color.FromArgb(35, 35, 35))
    Dim pLine As New Pen(Brushes.Black, BinaryResources.GetSingle(26))
    Dim squareWidth As Single, xScale As Single, yScale As Single
    Private helixCount As Integer
    Dim plateThickness() As Single
    Dim plateOffset() As Single
    Dim plateRadius() As Single
    Dim plateAngle() As Single
    ''' <summary>
    ''' Parameters are untyped, so they are late-bound. MyPlates is read from index y upward, and y
    ''' advances only when the table's upper bound exceeds 1; otherwise every helix reuses the same
    ''' entry.
    ''' </summary>
    Public Sub inputDrawdata(SSWidth, Lfree, Lfix, pointofaxis, Dgrout, Lgrout, Dex, Thex, Lex, Drein, scaleX, scaleY, InitialOffset, ByRef MyPlates, Nhelix)
        Me.Lfree = Lfree
        Me.Lfix = Lfix
        L = Lfix + Lfree
        floorLevel = floorLevel
        groutDiameter = Dgrout
        groutLength = Lgrout
        shaftDiameter = Dex
        cageDiameter = Drein
        shaftThickness = Thex
        shaftLength = Lex
        axisRatio = pointofaxis
        squareWidth = SSWidth
        Dim dashValues() As Single = {3, 3}
        pLineDimension.DashPattern = dashValues
        xScale = scaleX
        yScale = scaleY
        Dim y As Single = BinaryResources.GetSingle(20)
        Dim r0 As Double = CountryLookup.GeneralInfo.x
        ' ReDim to Nhelix gives indices 0..Nhelix, and slot 0 stays unused because the loop starts
        ' at 1.
        ReDim plateThickness(Nhelix)
        ReDim plateOffset(Nhelix)
        ReDim plateRadius(Nhelix)
        ReDim plateAngle(Nhelix)
        For i As Object = 1 To Nhelix
            plateThickness(i) = r0 * MyPlates(y).t
            If i = 1 Then
                plateOffset(1) = InitialOffset
            Else
                ' Offsets accumulate by the raw plate thickness t, without the r0 factor. For
                ' example, an InitialOffset of 0.5 and t of 0.02 place the plates at 0.5, 0.52 and
                ' 0.54.
                plateOffset(i) = plateOffset(i - 1) + MyPlates(y).t
            End If
            ' The radius reaches the plate corner, the hypotenuse of D and t/2. For D = 0.3 and t
            ' = 0.02 this gives sqrt(0.0901) ≈ 0.3002 before the r0 factor, and the angle below is
            ' atan(0.01/0.3) ≈ 0.033 rad.
            plateRadius(i) = r0 * Math.Sqrt(MyPlates(y).D ^ 2 + (MyPlates(y).t / 2) ^ 2)
            plateAngle(i) = Math.Atan(MyPlates(y).t / 2 / MyPlates(y).D)
            If UBound(MyPlates) > 1 Then y += 1
        Next
        helixCount = Nhelix
    End Sub
    Public Overrides Sub Draw()
        ' The widest of the square, grout and shaft is used only to place the dimension lines.
        Dim SSWidth = Math.Max(Math.Max(squareWidth, groutDiameter), shaftDiameter)

        ' The shaft fill is the inner bore (D − 2t), centred so that its top meets the +L/2 end.
        ' The shaft walls are drawn later so that they cover the core and plates.
        If shaftDiameter <> BinaryResources.GetSingle(20) Then
            'Draw Drilled shaft 
            drawFillRectangular(pFlangeLight, brushesToDraw, shaftDiameter - 2 * shaftThickness, shaftLength, xScale, yScale, 0, L / 2 - shaftLength / 2)

        End If

        If cageDiameter <> BinaryResources.GetSingle(20) Then
            'Draw reinforces cage
            drawFillRectangular(pFlangeLight, Brushes.LightGray, cageDiameter, shaftLength, xScale, yScale, 0, L / 2 - shaftLength / 2)
        End If

        ' The grout spans from −L/2 + groutLength to −L/2 + Lfix. With L = 10, Lfix = 6 and
        ' groutLength = 2 it is 4 long, centred at −1, covering −3 to 1.
        If groutDiameter <> BinaryResources.GetSingle(20) Then
            'Draw grouting
            drawFillRectangular(pThin, Brushes.LightGray, groutDiameter, Lfix - groutLength, xScale, yScale, 0, -L / 2 + groutLength + (Lfix - groutLength) / 2)
        End If

        'Draw SS
        drawFillRectangular(pFlangeLight, brushesDarkToDraw, squareWidth, L, xScale, yScale, 0, 0)

        For i As Integer = 1 To helixCount
            ' Each plate is drawn at three times its stored thickness, positioned from the −L/2
            ' end.
            drawFillQuad(pLine, brushesToDraw, plateRadius(i), 3 * plateThickness(i), plateAngle(i), xScale, yScale, 0, -L / 2 + plateOffset(i))
        Next

        If shaftDiameter <> BinaryResources.GetSingle(20) Then
            ' Each wall strip is shaftThickness wide and centred half a thickness inside an outer
            ' edge, one on each side.
            drawFillRectangular(pFlangeLight, brushesToDraw, shaftThickness, shaftLength, xScale, yScale, -shaftDiameter / 2 + shaftThickness / 2, L / 2 - shaftLength / 2)
            drawFillRectangular(pFlangeLight, brushesToDraw, shaftThickness, shaftLength, xScale, yScale, shaftDiameter / 2 - shaftThickness / 2, L / 2 - shaftLength / 2)

        End If


        ' This is the free margin per side in model units. With _originX = 200, SSWidth = 1 and
        ' xScale = 100 it is (400 − 100)/2/100 = 1.5. myOffset2 is the same for the height.
        Dim myOffset = (2 * _originX - SSWidth * xScale) / 2 / xScale
        Dim myOffset2 = (2 * _originY - L * yScale) / 2 / yScale
        'Dimension of side plates
        drawline(pLineDimension, -SSWidth / 2 - myOffset / 2, SSWidth / 2 + myOffset / 2, L / 2 - (1 - axisRatio) * L, L / 2 - (1 - axisRatio) * L, xScale, yScale)
        drawline(pLineDimension, -SSWidth / 2 - myOffset / 2, -SSWidth / 2 - myOffset / 2, L / 2 - (1 - axisRatio) * L, L / 2 - (1 - axisRatio) * L + myOffset2 / 2, xScale, yScale)
        drawline(pLineDimension, SSWidth / 2 + myOffset / 2, SSWidth / 2 + myOffset / 2, L / 2 - (1 - axisRatio) * L, L / 2 - (1 - axisRatio) * L + myOffset2 / 2, xScale, yScale)
        ' Dividing by the scale turns pixel nudges into model units, so the labels sit 6 px left
        ' of and 8 px past the tick ends.
        drawtext(TextDecoder.Decode2("", 59375), -SSWidth / 2 - myOffset / 2 - 6 / xScale, L / 2 - (1 - axisRatio) * L + myOffset2 / 2 + 8 / yScale, xScale, yScale)
        drawtext(TextDecoder.Decode2("", 61276), SSWidth / 2 + myOffset / 2 - 6 / xScale, L / 2 - (1 - axisRatio) * L + myOffset2 / 2 + 8 / yScale, xScale, yScale)

        ' The left dimension runs from the +L/2 end to the axis height in two segments. Each stops
        ' 5 px short of the midpoint, where the label below goes.
        drawline(pThin, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1), -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1), L / 2, L / 2 - (1 - axisRatio) * L / 2 + 5 / yScale, xScale, yScale)
        drawline(pThin, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1), -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1), L / 2 - (1 - axisRatio) * L, L / 2 - (1 - axisRatio) * L / 2 - 5 / yScale, xScale, yScale)

        ' These are end ticks 8 px wide, centred on the dimension line.
        drawline(pThin, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1) + 4 / xScale, L / 2, L / 2, xScale, yScale)
        drawline(pThin, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1) + 4 / xScale, L / 2 - (1 - axisRatio) * L, L / 2 - (1 - axisRatio) * L, xScale, yScale)

        ' The distance is rounded to 2 decimals and followed by the project info's pan text.
        drawtext(Math.Round((1 - axisRatio) * L, 2) & CountryLookup.DesignSections(1).ProjectInfo.pan, -SSWidth / 2 - 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, L / 2 - (1 - axisRatio) * L / 2 + 4 / yScale, xScale, yScale)

        ' The overall length dimension on the right runs from −L/2 to +L/2. It is split into two
        ' segments whose inner ends are resource factors times L/11.
        drawline(pThin, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1), SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1), -L / 2, BinaryResources.GetDouble2(731) * L / 11, xScale, yScale)
        drawline(pThin, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1), SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1), L / 2, BinaryResources.GetDouble2(82) * L / 11, xScale, yScale)
        drawline(pThin, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1) + 4 / xScale, -L / 2, -L / 2, xScale, yScale)
        drawline(pThin, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1) + 4 / xScale, L / 2, L / 2, xScale, yScale)

        ' The overall length label sits 8 px off the centre height.
        drawtext(Math.Round(L, 2) & CountryLookup.DesignSections(1).ProjectInfo.pan, SSWidth / 2 + 2 * myOffset / BinaryResources.GetSingle(1) - 4 / xScale, 8 / yScale, xScale, yScale)

    End Sub

End Class
