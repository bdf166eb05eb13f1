''' <summary>
''' Draws a scaled cross-section of a hollow square with an optional grout circle, an RC circle with
''' bars and an outer pipe, each part labelled with a horizontal dimension. Callers store sizes
''' first with inputDrawdata and, for the RC circle, with inputDrawdata_RC. Draw then reads those
''' fields together with the inherited width and height. Each optional part is skipped while its
''' size is zero or less, which is where it stays unless set. Draw issues the grout, the RC circle
''' and bars, the four walls and their edge lines, the pipe, and finally drawCg at the origin, in
''' that order.
''' </summary>
Public Class GraphicsHelicalHollowSquare
    Inherits Graphics2D
    Dim Dh As Single
    Dim hc As Single
    Dim DGroutSize As Single
    Dim Dex As Single
    Dim thExt As Single
    Dim DRc As Single
    Dim N_RC_bar As Integer
    Dim hc_rc As Single
    Dim d_RC_bar As Single
    Dim pen As New Pen(Brushes.Black, 1)
    Dim pencrossed As New Pen(Brushes.DimGray, 1)

    Dim DScale As Single
    Dim SSbasebrush As New SolidBrush(Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(829), BinaryResources.GetInt(829)))
    Dim SSsidebrush As New SolidBrush(Color.FromArgb(BinaryResources.GetInt(310), BinaryResources.GetInt(310), BinaryResources.GetInt(310)))
    Dim th As Single

    ''' <summary>
    ''' The arguments are untyped, so they arrive as Object and convert on assignment to the Single
    ''' fields. Leaving Dgrout or Dex at the default 0 turns off the grout circle or the pipe in
    ''' Draw.
    ''' </summary>
    Public Sub inputDrawdata(ByVal DforScale, ByVal SSwidth, ByVal th, Optional ByVal Dgrout = 0, Optional ByVal Dex = 0, Optional ByVal ThEx = 0)
        Dh = SSwidth
        hc = hc
        DGroutSize = Dgrout
        Me.Dex = Dex
        thExt = ThEx
        DScale = DforScale
        Me.th = th
    End Sub
    Public Sub inputDrawdata_RC(ByRef D_Rc As Single, ByRef hc_rc As Single, ByRef N_RC_bar As Integer, ByRef d_RC_bar As Single)
        Me.DRc = D_Rc
        Me.hc_rc = hc_rc
        Me.N_RC_bar = N_RC_bar
        Me.d_RC_bar = d_RC_bar
    End Sub
    Public Overrides Sub Draw()
        Dim scale As Single
        ' scale turns model units into drawing units, so DScale model units span GetDouble(2)
        ' times the shorter of width and height. startY, in model units, feeds the vertical
        ' position of every dimension line.
        scale = BinaryResources.GetDouble(2) * Math.Min(width, height) / DScale
        Dim startY As Single = height / 2 / scale - DScale / 2

        If DGroutSize > 0 Then
            Me.drawFillCircle(pen, Brushes.LightGray, DGroutSize, scale, 0, 0)
            Me.drawHorizontalDimensions(pen, -DGroutSize / 2, DGroutSize / 2, DScale / 2 + startY * BinaryResources.GetDouble(234), DScale / 2 + startY * BinaryResources.GetDouble(234), Math.Round(DGroutSize, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
        End If

        If DRc > 0 Then
            Me.drawFillCircle(pen, Brushes.LightGray, DRc, scale, 0, 0)
            Me.drawHorizontalDimensions(pen, -DRc / 2, DRc / 2, DScale / 2 + startY * BinaryResources.GetDouble(234), DScale / 2 + startY * BinaryResources.GetDouble(234), Math.Round(DRc, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)

            ' Bars sit evenly on a ring of radius DRc/2 − hc_rc, with bar R_i at the fraction
            ' R_i/N_RC_bar of 2·GetDouble(10). With N_RC_bar zero the loop runs from 0 to −1 and
            ' draws no bars.
            For R_i = 0 To (N_RC_bar - 1)
                Dim Y1 = (DRc / 2 - hc_rc) * Math.Sin(R_i * 2 * BinaryResources.GetDouble(10) / N_RC_bar)
                Dim X1 = (DRc / 2 - hc_rc) * Math.Cos(R_i * 2 * BinaryResources.GetDouble(10) / N_RC_bar)
                Me.drawFillCircle(pen, Brushes.SlateGray, d_RC_bar, scale, Y1, X1)
            Next
        End If
        ' The top and bottom walls span the full width Dh, and the side walls are Dh − 2·th tall
        ' so they fit between them. For Dh = 400 and th = 20, the top wall is centred at −190 and
        ' covers −200 to −180, and the side walls are 360 tall at ±190.
        Me.drawFillRectangular(pen, Brushes.Gray, Dh, th, scale, scale, 0, -(Dh / 2 - th / 2)) 'up
        Me.drawFillRectangular(pen, Brushes.Gray, Dh, th, scale, scale, 0, (Dh / 2 - th / 2)) 'down
        Me.drawFillRectangularNB(pen, Brushes.Gray, th, Dh - 2 * th, scale, scale, -(Dh / 2 - th / 2), 0)
        Me.drawFillRectangularNB(pen, Brushes.Gray, th, Dh - 2 * th, scale, scale, (Dh / 2 - th / 2), 0)


        ' Each line repeats one value, ±Dh/2 or ±(Dh/2 − th), in its first two coordinates and
        ' runs from −(Dh/2 − th) to Dh/2 − th in the other two.
        Me.drawline(pen, -Dh / 2, -Dh / 2, -(Dh / 2 - th), (Dh / 2 - th), scale, scale)
        Me.drawline(pen, -(Dh / 2 - th), -(Dh / 2 - th), -(Dh / 2 - th), (Dh / 2 - th), scale, scale)
        Me.drawline(pen, Dh / 2, Dh / 2, -(Dh / 2 - th), (Dh / 2 - th), scale, scale)
        Me.drawline(pen, (Dh / 2 - th), (Dh / 2 - th), -(Dh / 2 - th), (Dh / 2 - th), scale, scale)

        Me.drawHorizontalDimensions(pen, -Dh / 2, Dh / 2, DScale / 2 + startY * BinaryResources.GetDouble(1), DScale / 2 + startY * BinaryResources.GetDouble(1), Math.Round(Dh, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)


        If Dex > 0 Then
            Me.drawfillPipe(pen, Brushes.Gray, Dex, thExt, scale, 0, 0)
            Me.drawHorizontalDimensions(pen, -Dex / 2, Dex / 2, DScale / 2 + startY * BinaryResources.GetDouble(177), DScale / 2 + startY * BinaryResources.GetDouble(177), Math.Round(Dex, 2) & CountryLookup.DesignSections(0).ProjectInfo.pan, scale, scale)
        End If
        Me.drawCg(0, 0)

    End Sub
End Class
