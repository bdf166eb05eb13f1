''' <summary>
''' Draws a side elevation of the pile's concrete segment: a filled block of width W and depth DL
''' whose top lies Li below the pile's top end at y = L/2. When the axis point, (1−r)·L below the
''' top, falls within that block, it adds a dashed axis line with leaders labelled L8 and L11. It
''' also draws a dimension from the top down to the axis and an overall length dimension.
''' inputDrawdata must run first, because it stores every value and sets the dash pattern of
''' dimmedpen. X and Y use separate scales.
''' </summary>
Public Class GraphicsConcreteRecSide
    Inherits Graphics2D
    Dim W As Single
    Dim L As Single
    Dim DL As Single
    Dim r As Single
    Dim lpen As New Pen(Brushes.Black, 1)
    Dim dimmedpen As New Pen(Color.Black, 1)
    Dim Li As Single
    Dim ScaleY As Single
    Dim scaleX As Single
    Public Sub New()

    End Sub
    Public Sub inputDrawdata(ByVal W, ByVal PileLength, ByVal DL,
                             ByVal pointofaxis, ByVal Li, ByVal scaleX, ByVal ScaleY)
        L = PileLength
        Me.DL = DL
        Me.r = pointofaxis
        Me.W = W
        ' Dashes of 3 on and 3 off, in multiples of the pen width.
        Dim Dpat(0 To 1) As Single
        Dpat(0) = 3
        Dpat(1) = 3
        dimmedpen.DashPattern = Dpat
        Me.Li = Li
        Me.ScaleY = ScaleY
        Me.scaleX = scaleX
    End Sub
    Public Overrides Sub Draw()
        drawFillRectangular(lpen, Brushes.LightGray, W, DL, scaleX, ScaleY, 0, L / 2 - Li - DL / 2)
        ' For example, L 10, r 0.7, Li 2 and DL 2 give an axis depth of 3, which lies within [2,
        ' 4], so the axis is drawn at y = 5 − 3 = 2.
        If (L - r * L >= Li) = True And (L - r * L <= Li + DL) = True Then
            ' The margins are half the space between twice the origin offset and the scaled size,
            ' converted back to section units, and they set how far the leaders extend.
            Dim extScaleI As Single = (_originX * 2 - W * scaleX) / 2 / scaleX
            Dim extScaleL As Single = (_originY * 2 - L * ScaleY) / 2 / ScaleY
            Dim wid As Single = W
            drawline(dimmedpen, -wid / 2 - extScaleI / 2, wid / 2 + extScaleI / 2, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L, scaleX, ScaleY)
            drawline(dimmedpen, -wid / 2 - extScaleI / 2, -wid / 2 - extScaleI / 2, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L + extScaleL / 2, scaleX, ScaleY)
            drawline(dimmedpen, wid / 2 + extScaleI / 2, wid / 2 + extScaleI / 2, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L + extScaleL / 2, scaleX, ScaleY)
            drawtext("L8", -wid / 2 - extScaleI / 2 - 6 / scaleX, L / 2 - (1 - r) * L + extScaleL / 2 + 8 / ScaleY, scaleX, ScaleY)
            drawtext("L11", wid / 2 + extScaleI / 2 - 6 / scaleX, L / 2 - (1 - r) * L + extScaleL / 2 + 8 / ScaleY, scaleX, ScaleY)

            ' The left dimension runs from the top to the axis and leaves a 5-pixel gap at
            ' mid-height for its label, with 4-pixel ticks at both ends.
            drawline(lpen, -wid / 2 - 2 * extScaleI / 1, -wid / 2 - 2 * extScaleI / 1, L / 2, L / 2 - (1 - r) * L / 2 + 5 / ScaleY, scaleX, ScaleY)
            drawline(lpen, -wid / 2 - 2 * extScaleI / 1, -wid / 2 - 2 * extScaleI / 1, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L / 2 - 5 / ScaleY, scaleX, ScaleY)
            drawline(lpen, -wid / 2 - 2 * extScaleI / 1 - 4 / scaleX, -wid / 2 - 2 * extScaleI / 1 + 4 / scaleX, L / 2, L / 2, scaleX, ScaleY)
            drawline(lpen, -wid / 2 - 2 * extScaleI / 1 - 4 / scaleX, -wid / 2 - 2 * extScaleI / 1 + 4 / scaleX, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L, scaleX, ScaleY)
            drawtext(Math.Round((1 - r) * L, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, -wid / 2 - 2 * extScaleI / 1 - 4 / scaleX, L / 2 - (1 - r) * L / 2 + 4 / ScaleY, scaleX, ScaleY)

            ' The right dimension carries ticks at ±L/2 and the rounded overall length L, with its
            ' label placed near mid-height.
            drawline(lpen, wid / 2 + 2 * extScaleI / 1, wid / 2 + 2 * extScaleI / 1, -L / 2, -21 * L / 2, scaleX, ScaleY)
            drawline(lpen, wid / 2 + 2 * extScaleI / 1, wid / 2 + 2 * extScaleI / 1, L / 2, 11 * L / 2, scaleX, ScaleY)
            drawline(lpen, wid / 2 + 2 * extScaleI / 1 - 4 / scaleX, wid / 2 + 2 * extScaleI / 1 + 4 / scaleX, -L / 2, -L / 2, scaleX, ScaleY)
            drawline(lpen, wid / 2 + 2 * extScaleI / 1 - 4 / scaleX, wid / 2 + 2 * extScaleI / 1 + 4 / scaleX, L / 2, L / 2, scaleX, ScaleY)
            drawtext(Math.Round(L, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, wid / 2 + 2 * extScaleI / 1 - 4 / scaleX, 8 / ScaleY, scaleX, ScaleY)
        End If
    End Sub
End Class
