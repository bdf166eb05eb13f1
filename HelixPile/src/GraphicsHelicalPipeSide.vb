''' <summary>
''' Draws two pile views on the Graphics2D base class. GraphicsHelicalPipeSide builds a side view
''' from filled rectangles, tilted quads for each helix entry, and dashed and thin dimension lines.
''' GraphicsHelicalPipe builds a cross-section from filled circles, rings and horizontal dimensions.
''' Each class must get its geometry through inputDrawdata (plus inputDrawdata_RC for the bar ring)
''' before Draw is called, because Draw reads only the stored fields. In the side view,
''' inputDrawdata reads per-plate properties by name through CallByName into arrays indexed 1 to
''' Nhelix, and Draw loops over those arrays. Each label takes its suffix from
''' CountryLookup.DesignSections(0).ProjectInfo.pan.
''' </summary>
Public Class GraphicsHelicalPipeSide
    Inherits Graphics2D

#Region "Field"
    Private diameter As Single
    Private hc As Single
    Private Dgrout As Single
    Private Lgrout As Single
    Private Dex As Single
    Private Thex As Single
    Private Lex As Single
    Private Drein As Single
    Private Lfree As Single
    Private Lfix As Single
    ''' <summary>
    ''' Total length, set in inputDrawdata as Lfix + Lfree. Every vertical position in Draw is
    ''' measured from it.
    ''' </summary>
    Private L As Single
    Private pointofaxis As Single
    Private thinPen As New Pen(Brushes.Black, NumericConstants.GetFloat(0))
    Private thickPen As New Pen(Brushes.Black, NumericConstants.GetFloat(39))
    Private helixPen As New Pen(Brushes.Black, NumericConstants.GetFloat(26))
    ''' <summary>
    ''' Its dash pattern is assigned only in inputDrawdata, so a Draw before that call strokes these
    ''' lines solid.
    ''' </summary>
    Private dashPen As New Pen(Color.Black, NumericConstants.GetFloat(0))
    Private lightBrush As New SolidBrush(Color.FromArgb(NumericConstants.GetInt(829), NumericConstants.GetInt(829), NumericConstants.GetInt(829)))
    Private darkBrush As New SolidBrush(Color.FromArgb(NumericConstants.GetInt(310), NumericConstants.GetInt(310), NumericConstants.GetInt(310)))
    Private ScaleX As Single
    Private ScaleY As Single
    Private Nhelix As Integer
    ''' <summary>
    ''' ReDim gives these parallel arrays bounds 0 to Nhelix. Index 0 is left at zero and never
    ''' read, because both the fill loop and the Draw loop start at 1.
    ''' </summary>
    Private helixSpacing() As Single
    Private helixStart() As Single
    Private helixLength() As Single
    Private helixAngle() As Single
#End Region

    ''' <summary>
    ''' Parameters are untyped, so arguments arrive late-bound and are converted on assignment to
    ''' the Single fields. MyPlates is indexed and its properties are read by name at run time.
    ''' </summary>
    Public Sub inputDrawdata(diameter, Lfree, Lfix, pointofaxis, hc,
                               Dgrout, Lgrout, Dex, Thex, Lex, Drein, ScaleX, ScaleY, InitialOffset, ByRef MyPlates, Nhelix)
        Me.Lfree = Lfree
        Me.Lfix = Lfix
        ' Example: Lfix 2.5 and Lfree 4 give L 6.5, which Draw later prints, rounded to two
        ' decimals, as the full-length dimension.
        L = Lfix + Lfree
        Me.hc = hc
        Me.Dgrout = Dgrout
        Me.Lgrout = Lgrout
        Me.Dex = Dex
        Me.Drein = Drein
        Me.Thex = Thex
        Me.Lex = Lex
        Me.pointofaxis = pointofaxis
        Me.diameter = diameter
        Dim DashValues() As Single = {NumericConstants.GetFloat(3), NumericConstants.GetFloat(3)}
        dashPen.DashPattern = DashValues
        Me.ScaleX = ScaleX
        Me.ScaleY = ScaleY
        Dim Startdist As Single = NumericConstants.GetFloat(20)  'Abstand vom ersten Helix-Rohr
        ' NumEPa scales spacing and length only. Start offsets and angles use the plate values
        ' unscaled.
        Dim NumEPa As Double = CountryLookup.GeneralInfo().x
        ' ReDim without Preserve drops earlier values, so each call rebuilds all four arrays from
        ' scratch.
        ReDim helixSpacing(Nhelix)
        ReDim helixStart(Nhelix)
        ReDim helixLength(Nhelix)
        ReDim helixAngle(Nhelix)
        For i = 1 To Nhelix
            'Berechnen der Geodaten der Helixrohre für die Geometrie (Winkel, Abstand etc)
            helixSpacing(i) = NumEPa * CallByName(MyPlates(Startdist), StringResources.Decode("", 61686), CallType.Get)  'Abstände
            If i = 1 Then
                ' Starts accumulate from InitialOffset. With an offset of 0.5 and a read step of
                ' 1.2, helixes 1 to 3 start at 0.5, 1.7 and 2.9.
                helixStart(1) = InitialOffset 'Startabstand Helixrohr
            Else
                helixStart(i) = helixStart(i - 1) + CallByName(MyPlates(Startdist), StringResources.Decode("", 60129), CallType.Get) 'Startpunkt Helixrohr
            End If
            ' Hypotenuse of one property and half of another, times NumEPa. With values 0.3 and
            ' 0.08 and NumEPa 1: sqrt(0.09 + 0.0016) ≈ 0.3027.
            helixLength(i) = NumEPa * Math.Sqrt(CallByName(MyPlates(Startdist), StringResources.Decode("", 61918), CallType.Get) ^ 2 + (CallByName(MyPlates(Startdist), StringResources.Decode("", 59822), CallType.Get) / 2) ^ 2) 'theoretische Länge Helix
            ' Uses the same two properties as helixLength, so the angle belongs to the same right
            ' triangle. For 0.3 and 0.08 that is atan(0.04 / 0.3) ≈ 0.1325 radians.
            helixAngle(i) = Math.Atan((CallByName(MyPlates(Startdist), StringResources.Decode("", 59822), CallType.Get) / 2) / CallByName(MyPlates(Startdist), StringResources.Decode("", 61918), CallType.Get)) 'Steigungswinkel der Helix
            ' Startdist changes only when UBound(MyPlates) exceeds 1.
            If UBound(MyPlates) > 1 Then Startdist += NumericConstants.GetFloat(0)
        Next
        ' Stored after the arrays are filled. With Nhelix 0 the loop never runs, and Draw draws no
        ' helix.
        Me.Nhelix = Nhelix
    End Sub

    ''' <summary>
    ''' Shapes are painted in call order, and later fills cover earlier ones. The interior and the
    ''' optional fills come first, then the two wall strips and the helix quads, then the dimensions
    ''' on top.
    ''' </summary>
    Public Overrides Sub Draw()
        ' Width is the diameter less a multiple of hc, so the interior sits between the wall
        ' strips of width hc drawn afterwards.
        drawFillRectangular(thickPen, lightBrush, diameter - NumericConstants.GetFloat(2) * hc, L, ScaleX, ScaleY, 0, 0)
        ' The Dex, Drein and Dgrout parts are each drawn only when their value differs from the
        ' constant it is compared with.
        If Dex <> NumericConstants.GetFloat(20) Then
            ' The vertical offset comes from L and Lex. The Drein fill and the two Thex strips
            ' below use the same offset, so they line up.
            drawFillRectangular(thickPen, lightBrush, Dex - NumericConstants.GetFloat(2) * Thex, Lex, ScaleX, ScaleY, 0, L / NumericConstants.GetFloat(2) - Lex / NumericConstants.GetFloat(2))
        End If
        If Drein <> NumericConstants.GetFloat(20) Then
            drawFillRectangular(thickPen, Brushes.LightGray, Drein, Lex, ScaleX, ScaleY, 0, L / NumericConstants.GetFloat(2) - Lex / NumericConstants.GetFloat(2))
        End If
        If Dgrout <> NumericConstants.GetFloat(20) Then
            ' Height is Lfix - Lgrout. The offset combines -L, Lgrout and that height, so this
            ' fill is placed from the Lfix end rather than centred.
            drawFillRectangular(thinPen, Brushes.LightGray, Dgrout, Lfix - Lgrout, ScaleX, ScaleY, 0, -L / NumericConstants.GetFloat(2) + Lgrout + (Lfix - Lgrout) / NumericConstants.GetFloat(2))
        End If
        ' The two wall strips mirror each other at plus and minus the same x offset, built from
        ' diameter and hc.
        drawFillRectangular(thickPen, darkBrush, hc, L, ScaleX, ScaleY, -diameter / NumericConstants.GetFloat(2) + hc / NumericConstants.GetFloat(2), 0)
        drawFillRectangular(thickPen, darkBrush, hc, L, ScaleX, ScaleY, diameter / NumericConstants.GetFloat(2) - hc / NumericConstants.GetFloat(2), 0)
        If Dex <> NumericConstants.GetFloat(20) Then
            drawFillRectangular(thickPen, lightBrush, Thex, Lex, ScaleX, ScaleY, -Dex / NumericConstants.GetFloat(2) + Thex / NumericConstants.GetFloat(2), L / NumericConstants.GetFloat(2) - Lex / NumericConstants.GetFloat(2))
            drawFillRectangular(thickPen, lightBrush, Thex, Lex, ScaleX, ScaleY, Dex / NumericConstants.GetFloat(2) - Thex / NumericConstants.GetFloat(2), L / NumericConstants.GetFloat(2) - Lex / NumericConstants.GetFloat(2))
        End If
        For j = 1 To Nhelix
            ' Each quad gets its length, a spacing multiple and its angle from the arrays. Its y
            ' position is the helix start counted from the -L end.
            drawFillQuad(helixPen, lightBrush, helixLength(j), NumericConstants.GetFloat(3) * helixSpacing(j), helixAngle(j), ScaleX, ScaleY, 0, -L / NumericConstants.GetFloat(2) + helixStart(j))
        Next
        ' Bemaßung Abstand Helixrohre
        Dim dh As Single = (_originX * NumericConstants.GetFloat(2) - diameter * ScaleX) / NumericConstants.GetFloat(2) / ScaleX
        Dim dv As Single = (_originY * NumericConstants.GetFloat(2) - L * ScaleY) / NumericConstants.GetFloat(2) / ScaleY
        ' The dashed line and the two vertical dashes share a height derived from pointofaxis and
        ' L. U1 and U2 are written at the dash ends.
        drawline(dashPen, -(diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2)), (diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2)),
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, ScaleX, ScaleY)
        drawline(dashPen, -(diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2)), -(diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2)),
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L + dv / NumericConstants.GetFloat(2), ScaleX, ScaleY)
        drawline(dashPen, diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2), diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2),
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L + dv / NumericConstants.GetFloat(2), ScaleX, ScaleY)
        drawtext("U1", -(diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2)) - NumericConstants.GetFloat(6) / ScaleX,
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L + dv / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / ScaleY, ScaleX, ScaleY)
        drawtext("U2", diameter / NumericConstants.GetFloat(2) + dh / NumericConstants.GetFloat(2) - NumericConstants.GetFloat(6) / ScaleX,
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L + dv / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(8) / ScaleY, ScaleX, ScaleY)
        ' Left dimension: two vertical segments leave a gap around the label height. Short
        ' horizontal ticks mark both ends, and the label shows the same pointofaxis-based length
        ' rounded to two decimals.
        drawline(thinPen, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)), -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)),
                 L / NumericConstants.GetFloat(2), L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(5) / ScaleY, ScaleX, ScaleY)
        drawline(thinPen, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)), -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)),
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L / NumericConstants.GetFloat(2) - NumericConstants.GetFloat(5) / ScaleY, ScaleX, ScaleY)
        drawline(thinPen, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / ScaleX,
                 L / NumericConstants.GetFloat(2), L / NumericConstants.GetFloat(2), ScaleX, ScaleY)
        drawline(thinPen, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / ScaleX,
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L, ScaleX, ScaleY)
        drawtext(Math.Round((NumericConstants.GetFloat(0) - pointofaxis) * L, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, -(diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX,
                 L / NumericConstants.GetFloat(2) - (NumericConstants.GetFloat(0) - pointofaxis) * L / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(4) / ScaleY, ScaleX, ScaleY)
        ' Right dimension spans the whole length, split into two segments around the label. Ticks
        ' mark both ends, and the label is Math.Round(L, 2) placed at a fixed pixel offset
        ' converted by ScaleY.
        drawline(thinPen, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)), (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)),
                 -L / NumericConstants.GetFloat(2), NumericConstants.GetDouble(731) * L / NumericConstants.GetDouble(11), ScaleX, ScaleY)
        drawline(thinPen, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)), (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)),
                 L / NumericConstants.GetFloat(2), NumericConstants.GetDouble(82) * L / NumericConstants.GetDouble(11), ScaleX, ScaleY)
        drawline(thinPen, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / ScaleX,
                 -L / NumericConstants.GetFloat(2), -L / NumericConstants.GetFloat(2), ScaleX, ScaleY)
        drawline(thinPen, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) + NumericConstants.GetFloat(4) / ScaleX,
                 L / NumericConstants.GetFloat(2), L / NumericConstants.GetFloat(2), ScaleX, ScaleY)
        drawtext(Math.Round(L, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, (diameter / NumericConstants.GetFloat(2) + NumericConstants.GetFloat(2) * dh / NumericConstants.GetFloat(1)) - NumericConstants.GetFloat(4) / ScaleX,
                 NumericConstants.GetFloat(8) / ScaleY, ScaleX, ScaleY)
    End Sub
End Class

''' <summary>
''' Cross-section drawing: optional grout circle, optional bar ring with its outer circle, pipe
''' ring, optional outer ring and the centre mark. All are centred at the origin and scaled to fit
''' DforScale into the picture.
''' </summary>
Public Class GraphicsHelicalPipe
    Inherits Graphics2D

#Region "Field"
    Private diameter As Single
    Private hc As Single
    Private Dgrout As Single
    Private Dex As Single
    Private ThEx As Single
    Private D_Rc As Single        'Durchmesse Rammrohr RC
    Private N_RC_bar As Integer        'Anzahl der Bewehrungsstäbe für RC Pfähle
    Private d_RC_bar As Single        'Durchmesser der Stäbe je Pfahl für RC Pfähle
    Private hc_rc As Single 'Hülsendicke
    Private thinPen As New Pen(Brushes.Black, NumericConstants.GetFloat(0))
    Private grayPen As New Pen(Brushes.DimGray, NumericConstants.GetFloat(0))
    ''' <summary>
    ''' Reference size that Draw fits into the smaller of width and height. It also sets the
    ''' baseline for every dimension height.
    ''' </summary>
    Private DforScale As Single
#End Region

    ''' <summary>
    ''' Omitted optional arguments default to 0, and every call overwrites all six fields. A later
    ''' call without Dgrout or Dex therefore clears those parts.
    ''' </summary>
    Public Sub inputDrawdata(DforScale, diameter, hc, Optional Dgrout = 0, Optional Dex = 0, Optional ThEx = 0)
        Me.diameter = diameter
        Me.hc = hc
        Me.Dgrout = Dgrout
        Me.Dex = Dex
        Me.ThEx = ThEx
        Me.DforScale = DforScale
    End Sub
    ''' <summary>
    ''' ByRef parameters are only read, so the caller's variables are never changed here.
    ''' </summary>
    Public Sub inputDrawdata_RC(ByRef D_Rc As Single, ByRef hc_rc As Single, ByRef N_RC_bar As Integer, ByRef d_RC_bar As Single)
        Me.D_Rc = D_Rc
        Me.hc_rc = hc_rc
        Me.N_RC_bar = N_RC_bar
        Me.d_RC_bar = d_RC_bar

    End Sub

    Public Overrides Sub Draw()
        ' scale converts model units to pixels. heightPicBoxtoPHYS is the vertical space outside
        ' DforScale, converted back to model units.
        Dim scale As Single = NumericConstants.GetDouble(2) * Math.Min(width, height) / DforScale
        Dim heightPicBoxtoPHYS As Single = height / NumericConstants.GetFloat(2) / scale - DforScale / NumericConstants.GetFloat(2)
        ' Circles are painted in call order, so the grout and bar-ring discs lie under the pipe
        ' and outer rings drawn after them.
        If Dgrout > NumericConstants.GetFloat(20) Then
            drawFillCircle(thinPen, Brushes.LightGray, Dgrout, scale, 0, 0)
            ' Each dimension's height is the DforScale baseline plus its own multiple of
            ' heightPicBoxtoPHYS, so each part sets its own line height.
            drawHorizontalDimensions(thinPen, -Dgrout / NumericConstants.GetFloat(2), Dgrout / NumericConstants.GetFloat(2), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(234), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(234),
                                 Math.Round(Dgrout, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
        End If
        If Me.D_Rc > NumericConstants.GetFloat(20) Then
            drawFillCircle(thinPen, Brushes.LightGray, Me.D_Rc, scale, 0, 0)
            drawHorizontalDimensions(thinPen, -Me.D_Rc / NumericConstants.GetFloat(2), Me.D_Rc / NumericConstants.GetFloat(2), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(234), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(234),
                                 Math.Round(Me.D_Rc, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
            'Zeichne die Stäbe 
            Dim calcx As Double
            Dim calcy As Double
            ' The bars sit on a circle whose radius is D_Rc divided by a constant less hc_rc. Bar
            ' i=0 lands at x 0, y equal to that radius, since sine gives x and cosine gives y.
            ' With N_RC_bar 0 the loop runs from 0 to -1 and never divides by zero.
            For i = 0 To Me.N_RC_bar - 1
                calcx = (Me.D_Rc / NumericConstants.GetFloat(2) - Me.hc_rc) * Math.Sin(i * 2 * NumericConstants.GetDouble(10) / Me.N_RC_bar)
                calcy = (Me.D_Rc / NumericConstants.GetFloat(2) - Me.hc_rc) * Math.Cos(i * 2 * NumericConstants.GetDouble(10) / Me.N_RC_bar)
                drawFillCircle(thinPen, Brushes.SlateGray, Me.d_RC_bar, scale, calcx, calcy)
            Next

        End If
        If diameter > NumericConstants.GetFloat(20) Then
            ' The pipe is drawn as a ring of outer size diameter and wall hc, so the circles
            ' painted before it stay visible inside it.
            drawfillPipe(thinPen, Brushes.Gray, diameter, hc, scale, 0, 0)
            drawHorizontalDimensions(thinPen, -diameter / NumericConstants.GetFloat(2), diameter / NumericConstants.GetFloat(2), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(1), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(1),
                                 Math.Round(diameter, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
        End If
        If Dex > NumericConstants.GetFloat(20) Then
            drawfillPipe(thinPen, Brushes.Gray, Dex, ThEx, scale, 0, 0)
            drawHorizontalDimensions(thinPen, -Dex / NumericConstants.GetFloat(2), Dex / NumericConstants.GetFloat(2), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(177), DforScale / NumericConstants.GetFloat(2) + heightPicBoxtoPHYS * NumericConstants.GetDouble(177),
                                 Math.Round(Dex, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
        End If

        ' The centre mark at the origin is drawn last, above every circle and ring.
        drawCg(0, 0)
    End Sub
End Class
