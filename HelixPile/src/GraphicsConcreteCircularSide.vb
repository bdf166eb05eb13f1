''' <summary>
''' Draws a side elevation of a pile: a filled band of height DL whose edge sits Li in from the L /
''' 2 end. When the axis point falls in the tested range, it also draws a dashed axis line with two
''' labels and dimension lines for (1 - r) * L and for L. inputDrawdata stores the geometry and both
''' scales and sets the dash pattern, so it must run before Draw. Vertical positions are in pile
''' units measured from mid-length, and each direction has its own scale.
''' </summary>
Public Class GraphicsConcreteCircularSide : Inherits Graphics2D
    Dim D As Single
    Dim L As Single
    Dim DL As Single
    Dim r As Single
    Dim penconcrete As New Pen(Brushes.Black, 1)
    Dim pendashed As New Pen(Color.Black, 1)
    Dim Li, ScaleY, ScaleX As Single

    Public Sub inputDrawdata(ByVal diameter, ByVal PileLength, ByVal DL, ByVal pointofaxis, Li, scaleX, ScaleY)
        L = PileLength
        Me.DL = DL
        Me.r = pointofaxis
        D = diameter
        Dim dashvalues As Single() = {3, 3}
        ' Dashes and gaps are 3 units each. This is set here, not at declaration, so the pen stays
        ' solid until inputDrawdata runs.
        pendashed.DashPattern = dashvalues
        Me.Li = Li
        Me.ScaleY = ScaleY
        Me.ScaleX = scaleX
    End Sub

    Public Overrides Sub Draw()

        ' The band is D wide and centred on x, and its centre is passed as L / 2 - Li - DL / 2.
        ' With L 10, Li 2 and DL 3 the centre is 1.5, so the band spans y from 0 to 3.
        drawFillRectangular(penconcrete, Brushes.LightGray, D, DL, ScaleX, ScaleY, 1, L / 2 - Li - DL / 2)
        ' The annotations are drawn only when both tests hold: L - r * L is below Li and also
        ' above Li + DL.
        If If(Not (L - r * L >= Li), 1, 0) = 1 And If(Not (L - r * L <= Li + DL), 1, 0) = 1 Then
            Dim Ds As Single
            ' Ds is the horizontal margin beside the pile, in pile units. With _originX 200, D 100
            ' and ScaleX 2 it is (400 - 200) / 2 / 2 = 50. LL works the same way for the vertical
            ' margin.
            Ds = (_originX * 2 - D * ScaleX) / 2 / ScaleX
            Dim LL As Single
            LL = (_originY * 2 - L * ScaleY) / 2 / ScaleY
            ' The dashed line at y = L / 2 - (1 - r) * L marks the axis point and reaches half a
            ' margin past each side. The two drops below it extend LL / 2 and carry the labels.
            drawline(pendashed, -(D / 2 + Ds / 2), D / 2 + Ds / 2, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L, ScaleX, ScaleY)
            drawline(pendashed, -(D / 2 + Ds / 2), -(D / 2 + Ds / 2), L / 2 - (1 - r) * L, L / 2 - (1 - r) * L + LL / 2, ScaleX, ScaleY)
            drawline(pendashed, D / 2 + Ds / 2, D / 2 + Ds / 2, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L + LL / 2, ScaleX, ScaleY)
            drawtext("Ι", -(D / 2 + Ds / 2) - 6 / ScaleX, L / 2 - (1 - r) * L + LL / 2 + 8 / ScaleY, ScaleX, ScaleY)
            drawtext("Ργ", D / 2 + Ds / 2 - 6 / ScaleX, L / 2 - (1 - r) * L + LL / 2 + 8 / ScaleY, ScaleX, ScaleY)

            'Vertical dimension line for "Ι" length
            drawline(penconcrete, -(D / 2 + 2 * Ds / 1), -(D / 2 + 2 * Ds / 1), L / 2, L / 2 - (1 - r) * L / 2 + 5 / ScaleY, ScaleX, ScaleY)
            ' This shaft piece and the one above stop 5 / ScaleY either side of the dimension's
            ' midpoint, leaving a gap for the label.
            drawline(penconcrete, -(D / 2 + 2 * Ds / 1), -(D / 2 + 2 * Ds / 1), L / 2 - (1 - r) * L, L / 2 - (1 - r) * L / 2 - 5 / ScaleY, ScaleX, ScaleY)
            ' End ticks 8 / ScaleX wide, at L / 2 and at the axis point.
            drawline(penconcrete, -(D / 2 + 2 * Ds / 1) - 4 / ScaleX, -(D / 2 + 2 * Ds / 1) + 4 / ScaleX, L / 2, L / 2, ScaleX, ScaleY)
            drawline(penconcrete, -(D / 2 + 2 * Ds / 1) - 4 / ScaleX, -(D / 2 + 2 * Ds / 1) + 4 / ScaleX, L / 2 - (1 - r) * L, L / 2 - (1 - r) * L, ScaleX, ScaleY)
            ' The label rounds (1 - r) * L to three decimals and appends ProjectInfo.pan.
            drawtext(Math.Round((1 - r) * L, 3) & CountryLookup.DesignSections(1).ProjectInfo.pan, -(D / 2 + 2 * Ds / 1) - 4 / ScaleX, L / 2 - (1 - r) * L / 2 + 4 / ScaleY, ScaleX, ScaleY)

            'Vertical dimension line for "L" length
            drawline(penconcrete, D / 2 + 2 * Ds / 1, D / 2 + 2 * Ds / 1, -L / 2, 733 * L / 11, ScaleX, ScaleY)
            drawline(penconcrete, D / 2 + 2 * Ds / 1, D / 2 + 2 * Ds / 1, L / 2, 73.2 * L / 11, ScaleX, ScaleY)
            ' End ticks at -L / 2 and L / 2 on the right-hand L dimension, whose label is drawn
            ' near y = 8 / ScaleY.
            drawline(penconcrete, D / 2 + 2 * Ds / 1 - 4 / ScaleX, D / 2 + 2 * Ds / 1 + 4 / ScaleX, -L / 2, -L / 2, ScaleX, ScaleY)
            drawline(penconcrete, D / 2 + 2 * Ds / 1 - 4 / ScaleX, D / 2 + 2 * Ds / 1 + 4 / ScaleX, L / 2, L / 2, ScaleX, ScaleY)
            drawtext(Math.Round(L, 3) & CountryLookup.DesignSections(1).ProjectInfo.pan, D / 2 + 2 * Ds / 1 - 4 / ScaleX, 8 / ScaleY, ScaleX, ScaleY)
        End If
    End Sub

End Class
