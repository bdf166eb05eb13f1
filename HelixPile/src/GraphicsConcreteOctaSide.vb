''' <summary>
''' Draws a side view of one pile segment as a rectangle. When the load axis falls inside that
''' segment, it adds the dashed axis line with its labels and two dimension chains. inputDrawdata
''' stores the geometry and the caller's x and y scales and sets the dash pattern on Pbr; Draw reads
''' those fields, so it must come after. The pile spans y = -L/2 to L/2 with its top at L/2, and the
''' segment runs down from depth Li for length DL.
''' </summary>
Public Class GraphicsConcreteOctaSide
    Inherits Graphics2D
    Private D As Single
    Private S As Single
    Private L As Single
    Private DL As Single
    Private pointofaxis As Single
    Private PbrFloor As New Pen(Brushes.Black, 1)
    Private Pbr As New Pen(Color.Black, 1)
    Private Li As Single
    Private scaley As Single
    Private scalex As Single
    Private bf As Single
    Private externalcasing As Boolean
    Sub New()
        MyBase.New()

    End Sub
    Sub inputDrawdata(ByVal diameter, ByVal S, ByVal PileLength, ByVal DL, ByVal pointofaxis, ByVal Li, ByVal scaleX, ByVal ScaleY)

        L = PileLength
        Me.DL = DL
        Me.pointofaxis = pointofaxis
        Me.D = diameter
        Me.S = S
        Dim dashValues As Single() = {5, 5}
        Pbr.DashPattern = dashValues
        Me.Li = Li
        Me.scaley = ScaleY
        Me.scalex = scaleX
        Me.externalcasing = externalcasing
        Me.bf = bf

    End Sub
    Public Overrides Sub Draw()
        ' A centre of y = L/2 - Li - DL/2 puts the segment's top at depth Li below the pile top.
        drawFillRectangular(PbrFloor, Brushes.LightGray, D, DL, scalex, scaley, 0, L / 2 - Li - DL / 2)

        ' (1 - pointofaxis)*L is the axis depth from the top, so the extras draw only when Li <=
        ' depth <= Li + DL. L 10 and pointofaxis 0.7 give depth 3 and axis y = 2.
        If (L - pointofaxis * L >= Li) And (L - pointofaxis * L <= Li + DL) Then


            ' Room beside the section: twice _originX less the section's pixel width, halved and
            ' turned back into section units. _originX 200, D 100 and scalex 1 give 150; dyF does
            ' the same vertically with L.
            Dim dxF As Single = (_originX * 2.0F - D * scalex) / 2 / scalex  ' Calcolo differenza massima in X
            Dim dyF As Single = (_originY * 2.0F - L * scaley) / 2 / scaley
            'pile axes
            drawline(Pbr, -D / 2 - dxF / 2, D / 2 + dxF / 2, L / 2 - (1 - pointofaxis) * L, L / 2 - (1 - pointofaxis) * L, scalex, scaley)
            drawline(Pbr, -D / 2 - dxF / 2, -D / 2 - dxF / 2, L / 2 - (1 - pointofaxis) * L, L / 2 - (1 - pointofaxis) * L + dyF / 2, scalex, scaley)
            drawline(Pbr, +D / 2 + dxF / 2, D / 2 + dxF / 2, L / 2 - (1 - pointofaxis) * L, L / 2 - (1 - pointofaxis) * L + dyF / 2, scalex, scaley)
            drawtext(ChrW(916) & ChrW(949) & ChrW(120 - 51), -D / 2 - dxF / 2 - 6 / scalex, L / 2 - (1 - pointofaxis) * L + dyF / 2 + 8 / scaley, scalex, scaley)
            drawtext(ChrW(916) & ChrW(949) & ChrW(120 - 9), D / 2 + dxF / 2 - 6 / scalex, L / 2 - (1 - pointofaxis) * L + dyF / 2 + 8 / scaley, scalex, scaley)
            ' The left chain from the pile top down to the axis is split into two lines, leaving 5
            ' pixels either side of its midpoint for the label. Offsets divided by the scale keep
            ' a fixed pixel size at any zoom.
            drawline(PbrFloor, -D / 2 - 2 * dxF / 1, -D / 2 - 2 * dxF / 1, L / 2, L / 2 - (1 - pointofaxis) * L / 2 + 5 / scaley, scalex, scaley)
            drawline(PbrFloor, -D / 2 - 2 * dxF / 1, -D / 2 - 2 * dxF / 1, L / 2 - (1 - pointofaxis) * L, L / 2 - (1 - pointofaxis) * L / 2 - 5 / scaley, scalex, scaley)
            drawline(PbrFloor, -D / 2 - 2 * dxF / 1 - 4 / scalex, -D / 2 - 2 * dxF / 1 + 4 / scalex, L / 2, L / 2, scalex, scaley)
            drawline(PbrFloor, -D / 2 - 2 * dxF / 1 - 4 / scalex, -D / 2 - 2 * dxF / 1 + 4 / scalex, L / 2 - (1 - pointofaxis) * L, L / 2 - (1 - pointofaxis) * L, scalex, scaley)
            drawtext(Math.Round((1 - pointofaxis) * L, 2) & CountryLookup.DesignSections(1).ProjectInfo.pan, -D / 2 - 2 * dxF / 1 - 4 / scalex, L / 2 - (1 - pointofaxis) * L / 2 + 4 / scaley, scalex, scaley)
            ' The right chain marks the full length L, with end ticks at -L/2 and L/2 and its
            ' label near y = 0.
            drawline(PbrFloor, +D / 2 + 2 * dxF / 1, +D / 2 + 2 * dxF / 1, -L / 2, 311 * L / 705, scalex, scaley)
            drawline(PbrFloor, +D / 2 + 2 * dxF / 1, +D / 2 + 2 * dxF / 1, L / 2, 37 * L / 450, scalex, scaley)
            drawline(PbrFloor, +D / 2 + 2 * dxF / 1 - 4 / scalex, D / 2 + 2 * dxF / 1 + 4 / scalex, -L / 2, -L / 2, scalex, scaley)
            drawline(PbrFloor, +D / 2 + 2 * dxF / 1 - 4 / scalex, D / 2 + 2 * dxF / 1 + 4 / scalex, L / 2, L / 2, scalex, scaley)
            drawtext(Math.Round(L, 2) & CountryLookup.DesignSections(1).ProjectInfo.pan, D / 2 + 2 * dxF / 1 - 4 / scalex, 8 / scaley, scalex, scaley)

        End If
        ' The casing is painted after the concrete and is D + 2*bf wide, so it covers the
        ' segment's fill; it needs bf above 20.
        If bf > 20 And externalcasing = True Then

            drawFillRectangular(PbrFloor, Brushes.Gray, D + 2 * bf, DL, scalex, scaley, 0, L / 2 - Li - DL / 2)
        End If

    End Sub
End Class
