''' <summary>
''' Draws a lengthwise side view of a hollow square shaft carrying helical plates, with an optional
''' end extension, an optional inner fill, an optional grout zone and dashed dimension lines.
''' inputDrawdata must run before Draw. It stores the geometry, sets the dash pattern and sizes and
''' fills the per-helix arrays from MyPlates. Draw paints filled rectangles, then one quad per helix
''' placed along the length, then dimension lines positioned from _originX, _originY and the
''' fraction r. Later fills paint over earlier ones, so the dark walls sit on top of the light
''' interior.
''' </summary>
Public Class GraphicsHelicalHollowSquareSide
    Inherits Graphics2D

    Private h, hc, Dgrout, Lgrout, Dex, Drein, ExThickness, Lex, Lfree, Lfix, L, r As Single
    Dim penCenterline As New System.Drawing.Pen(Brushes.Black, 1)
    Dim pen_barre As New System.Drawing.Pen(System.Drawing.Brushes.Black, 39)
    Dim pen_staffa As New System.Drawing.Pen(System.Drawing.Brushes.Black, 26)
    Dim PenDim As New Pen(Color.Black, 1)
    Private bruschgrey As New SolidBrush(System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)))
    Private bruschgreydark As New SolidBrush(System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)))

    ''' <summary>
    ''' Arguments arrive as Object and are converted to Single when stored in the fields. The
    ''' per-helix arrays run from 1 to Nhelix, so index 0 is never filled or drawn.
    ''' </summary>
    Public Sub inputDrawdata(ByVal diameter As Object, ByVal Lfree As Object, ByVal Lfix As Object, ByVal pointofaxis As Object, ByVal hc As Object, ByVal Dgrout As Object, ByVal Lgrout As Object, ByVal Dex As Object, ByVal Thex As Object, ByVal Lex As Object, ByRef Drein As Object, ByVal ScaleX As Object, ByVal ScaleY As Object, ByVal InitialOffset As Object, ByRef MyPlates As Object, ByVal Nhelix As Object)

        Me.Lfree = Lfree
        Me.Lfix = Lfix
        L = Lfix + Lfree
        Me.hc = hc
        Me.Dgrout = Dgrout
        Me.Lgrout = Lgrout
        Me.Dex = Dex
        Me.ExThickness = Thex
        Me.Lex = Lex
        Me.Drein = Drein
        Me.r = pointofaxis
        Me.h = diameter

        ' The dimension pen is dashed 3 on, 3 off. This is set here, so Draw shows solid dimension
        ' lines if this method has not run.
        Dim P As Single() = {3, 3}
        PenDim.DashPattern = P
        Me.ScaleX = ScaleX
        Me.ScaleY = ScaleY

        ' X selects the plate to read. It advances only when MyPlates has an upper bound above 1;
        ' otherwise every helix reads MyPlates(0).
        Dim X As Single = 0
        Dim I As Double = CountryLookup.GeneralInfo().width

        ReDim Y(Nhelix)
        ReDim Passaggio(Nhelix)
        ReDim Pmax(Nhelix)
        ReDim TETAmMAX(Nhelix)


        For a = 1 To Nhelix
            Y(a) = I * CallByName(MyPlates(X), "", CallType.Get)
            If a = 1 Then
                ' Helix positions accumulate. With InitialOffset 0.5 and each plate reading 1.2,
                ' the helices sit at 0.5, 1.7 and 2.9 from the -L/2 end.
                Passaggio(1) = InitialOffset
            Else
                Passaggio(a) = Passaggio(a - 1) + CallByName(MyPlates(X), "", CallType.Get)
            End If
            Pmax(a) = I * Math.Sqrt((CallByName(MyPlates(X), "", CallType.Get) ^ 2 + (CallByName(MyPlates(X), "", CallType.Get) / 2) ^ 2))
            TETAmMAX(a) = Math.Atan(CallByName(MyPlates(X), "", CallType.Get) / 2 / CallByName(MyPlates(X), "", CallType.Get))
            If UBound(MyPlates) > 1 Then X = X + 1
        Next

        ' The count is kept so that Draw loops over exactly the helices filled here.
        pthelix = Nhelix


    End Sub
    Dim pthelix As Integer
    Dim ScaleX As Single
    Dim ScaleY As Single
    Dim Y(), Passaggio(), Pmax(), TETAmMAX() As Single
    Public Overrides Sub Draw()

        Dim mezzo, mezzo1 As Single
        Dim ii As Integer

        drawFillRectangular(pen_barre, bruschgrey, h - 2 * hc, L, ScaleX, ScaleY, 0, 0)
        If Not Dex = 0 Then
            ' Centring the extension at L/2 - Lex/2 puts its far edge on +L/2. With L = 10 and Lex
            ' = 2 it spans 3 to 5.
            drawFillRectangular(pen_barre, bruschgrey, Dex - 2 * ExThickness, Lex, ScaleX, ScaleY, 0, L / 2 - Lex / 2)
        End If
        If Not Drein = 0 Then
            drawFillRectangular(pen_barre, Brushes.LightGray, Drein, Lex, ScaleX, ScaleY, 0, L / 2 - Lex / 2)
        End If
        If Not Dgrout = 0 Then
            ' The grout band spans from -L/2 + Lgrout to -L/2 + Lfix. With L = 10, Lfix = 6 and
            ' Lgrout = 1 it spans -4 to 1.
            drawFillRectangular(penCenterline, Brushes.LightGray, Dgrout, Lfix - Lgrout, ScaleX, ScaleY, 0, -L / 2 + Lgrout + (Lfix - Lgrout) / 2)
        End If
        ' The walls are centred at ±(h/2 - hc/2), so their outer edges land on ±h/2 and frame the
        ' h - 2*hc interior.
        drawFillRectangular(pen_barre, bruschgreydark, hc, L, ScaleX, ScaleY, -h / 2 + hc / 2, 0)
        drawFillRectangular(pen_barre, bruschgreydark, hc, L, ScaleX, ScaleY, h / 2 - hc / 2, 0)

        If Not Dex = 0 Then
            drawFillRectangular(pen_barre, bruschgrey, ExThickness, Lex, ScaleX, ScaleY, -Dex / 2 + ExThickness / 2, L / 2 - Lex / 2)
            drawFillRectangular(pen_barre, bruschgrey, ExThickness, Lex, ScaleX, ScaleY, Dex / 2 - ExThickness / 2, L / 2 - Lex / 2)
        End If


        For ii = 1 To pthelix
            drawFillQuad(pen_staffa, bruschgrey, Pmax(ii), 3 * Y(ii), TETAmMAX(ii), ScaleX, ScaleY, 0, -L / 2 + Passaggio(ii))

        Next

        ' Treating 2*_originX as the drawing width in pixels, mezzo is half the margin beside the
        ' shaft in model units. With _originX = 200, h = 1 and ScaleX = 100, mezzo is 1.5. mezzo1
        ' is the same along the length.
        mezzo = (_originX * 2 - h * ScaleX) / 2 / ScaleX
        mezzo1 = (_originY * 2 - L * ScaleY) / 2 / ScaleY
        ''line 1
        drawline(PenDim, -(h / 2 + mezzo / 2), (h / 2 + mezzo / 2), (L / 2 - (1 - r) * L), (L / 2 - (1 - r) * L), ScaleX, ScaleY)
        ''line2
        drawline(PenDim, -(h / 2 + mezzo / 2), -(h / 2 + mezzo / 2), (L / 2 - (1 - r) * L), (L / 2 - (1 - r) * L + mezzo1 / 2), ScaleX, ScaleY)
        ''line4
        drawline(PenDim, (h / 2 + mezzo / 2), (h / 2 + mezzo / 2), (L / 2 - (1 - r) * L), (L / 2 - (1 - r) * L + mezzo1 / 2), ScaleX, ScaleY)
        ' Pixel offsets are divided by the scale, so the labels keep a fixed screen distance from
        ' the line ends at any zoom.
        drawtext("D", -(h / 2 + mezzo / 2) - 6 / ScaleX, (L / 2 - (1 - r) * L + mezzo1 / 2) + 8 / ScaleY, ScaleX, ScaleY)
        drawtext(ChrW(916), (h / 2 + mezzo / 2 - 6 / ScaleX), (L / 2 - (1 - r) * L + mezzo1 / 2 + 8 / ScaleY), ScaleX, ScaleY)
        ''lineH
        drawline(penCenterline, -(h / 2 + 2 * mezzo / 1), -(h / 2 + 2 * mezzo / 1), L / 2, (L / 2 - (1 - r) * L / 2 + 5 / ScaleY), ScaleX, ScaleY)
        drawline(penCenterline, -(h / 2 + 2 * mezzo / 1), -(h / 2 + 2 * mezzo / 1), (L / 2 - (1 - r) * L), (L / 2 - (1 - r) * L / 2 - 5 / ScaleY), ScaleX, ScaleY)
        drawline(penCenterline, -(h / 2 + 2 * mezzo / 1) - 4 / ScaleX, -(h / 2 + 2 * mezzo / 1) + 4 / ScaleX, L / 2, L / 2, ScaleX, ScaleY)
        drawline(penCenterline, -(h / 2 + 2 * mezzo / 1) - 4 / ScaleX, -(h / 2 + 2 * mezzo / 1) + 4 / ScaleX, (L / 2 - (1 - r) * L), (L / 2 - (1 - r) * L), ScaleX, ScaleY)
        drawtext(System.Math.Round(((1 - r) * L), 2) & CountryLookup.DesignSections(0).ProjectInfo.d, -(h / 2 + 2 * mezzo / 1) - 4 / ScaleX, L / 2 - (1 - r) * L / 2 + 4 / ScaleY, ScaleX, ScaleY)

        ' Line3
        drawline(penCenterline, (h / 2 + 2 * mezzo / 1), (h / 2 + 2 * mezzo / 1), -L / 2, (Math.PI * L / (7 ^ 2 / 3)), ScaleX, ScaleY)
        ' Line2
        drawline(penCenterline, (h / 2 + 2 * mezzo / 1), (h / 2 + 2 * mezzo / 1), L / 2, (Math.PI * 3 * L / (7 ^ 2 / 3)), ScaleX, ScaleY)
        ' These ticks close the right-hand dimension at ±L/2, and the text below labels it with
        ' the whole length L.
        drawline(penCenterline, (h / 2 + 2 * mezzo / 1) - 4 / ScaleX, (h / 2 + 2 * mezzo / 1) + 4 / ScaleX, -L / 2, -L / 2, ScaleX, ScaleY)
        drawline(penCenterline, (h / 2 + 2 * mezzo / 1) - 4 / ScaleX, (h / 2 + 2 * mezzo / 1) + 4 / ScaleX, L / 2, L / 2, ScaleX, ScaleY)
        drawtext(System.Math.Round(L, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, (h / 2 + 2 * mezzo / 1) - 4 / ScaleX, 8 / ScaleY, ScaleX, ScaleY)


    End Sub
End Class
