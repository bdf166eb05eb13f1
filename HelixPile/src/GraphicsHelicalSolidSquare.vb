''' <summary>
''' Draws a cross-section of a solid square shaft with an optional grout circle, an optional
''' reinforced concrete circle with bars, and an optional outer pipe, each labelled with a
''' horizontal dimension. inputDrawdata sets the square, grout, pipe and scaling sizes, and
''' inputDrawdata_RC sets the concrete diameter, cover and bars. Draw reads all of these, fitting
''' DforScale to the panel. It paints the circles first, then the square over them, then the pipe,
''' and finally the centroid mark at the origin.
''' </summary>
Public Class GraphicsHelicalSolidSquare
    Inherits Graphics2D


    Dim SSwidth, hc, Dgrout, Dex, ThEx As Single
    Dim N_RC_bar As Integer
    Dim RcBarDiameter, RcCover, D_Rc As Single
    Dim penCenterline As New System.Drawing.Pen(Brushes.Black, 1)
    Dim pencalcestruzzoocentrale As New System.Drawing.Pen(Brushes.DimGray, 1)

    Dim DforScale As Single
    Private bruschgrey As New SolidBrush(System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)))
    Private bruschgreydark As New SolidBrush(System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer)))

    ''' <summary>
    ''' Parameters are untyped. Leaving Dgrout or Dex at the default 0 makes Draw skip that element.
    ''' </summary>
    Public Sub inputDrawdata(ByVal DforScale, ByVal SSwidth, Optional ByVal Dgrout = 0, Optional ByVal Dex = 0, Optional ByVal ThEx = 0)
        Me.SSwidth = SSwidth
        Me.hc = hc
        Me.Dgrout = Dgrout
        Me.Dex = Dex
        Me.ThEx = ThEx
        Me.DforScale = DforScale


    End Sub
    ''' <summary>
    ''' The ByRef arguments are only read. A D_Rc of 0 or less makes Draw skip the concrete circle
    ''' and its bars.
    ''' </summary>
    Public Sub inputDrawdata_RC(ByRef D_Rc As Single,
                                ByRef hc_rc As Single,
                                ByRef N_RC_bar As Integer,
                                ByRef d_RC_bar As Single)
        Me.D_Rc = D_Rc
        Me.RcCover = hc_rc
        Me.N_RC_bar = N_RC_bar
        Me.RcBarDiameter = d_RC_bar

    End Sub
    Public Overrides Sub Draw()

        ' With width 300, height 200 and DforScale 4, scale is 100 pixels per unit and offset is
        ' 200/2/100 - 2 = -1. The dimensions are placed at DforScale/2 + offset times a different
        ' multiplier each, which keeps them on separate rows.
        Dim scale As Single = 2.0 * Math.Min(width, height) / DforScale
        Dim offset = height / 2 / scale - DforScale / 2
        If Dgrout > 0 Then
            drawFillCircle(penCenterline, Brushes.LightGray, Dgrout, scale, 0, 0)

            drawHorizontalDimensions(penCenterline,
                                -Dgrout / 2,
                                Dgrout / 2,
                                DforScale / 2 + offset * 234.0,
                                DforScale / 2 + offset * 234.0,
                                Math.Round(Dgrout, 2) & CountryLookup.DesignSections(0).ProjectInfo.d,
                                scale,
                                scale)

        End If

        If D_Rc > 0 Then
            drawFillCircle(penCenterline, Brushes.LightGray, D_Rc, scale, 0, 0)

            drawHorizontalDimensions(penCenterline,
                                -D_Rc / 2,
                                D_Rc / 2,
                                DforScale / 2 + offset * 234.0,
                                DforScale / 2 + offset * 234.0,
                                Math.Round(D_Rc, 2) & CountryLookup.DesignSections(0).ProjectInfo.d,
                                scale,
                                scale)
            Dim Rcd, SinD As Double
            ' The bars sit evenly on a circle of radius D_Rc/2 - RcCover, starting on the axis.
            ' With N = 4, D_Rc = 1 and cover 0.1 they fall at (0, 0.4), (0.4, 0), (0, -0.4) and
            ' (-0.4, 0). With N_RC_bar at 0 no bar is drawn.
            For I = 0 To N_RC_bar - 1
                Rcd = (D_Rc / 2 - RcCover) * Math.Sin((I * 2) * Math.PI / N_RC_bar)
                SinD = (D_Rc / 2 - RcCover) * Math.Cos((I * 2) * Math.PI / N_RC_bar)
                drawFillCircle(penCenterline, Brushes.SlateGray, RcBarDiameter, scale, Rcd, SinD)
            Next
        End If


        ' The square is filled after the circles, so it covers their centres.
        drawFillRectangular(penCenterline, bruschgreydark, SSwidth, SSwidth, scale, scale, 0, 0)
        drawHorizontalDimensions(penCenterline,
                                    -SSwidth / 2,
                                    SSwidth / 2,
                                    DforScale / 2 + offset * 1.0,
                                    DforScale / 2 + offset * 1.0,
                                    Math.Round(SSwidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d,
                                    scale,
                                    scale)


        ' The pipe is drawn after the square, with outer diameter Dex and wall ThEx.
        If Dex > 0 Then
            drawfillPipe(penCenterline, Brushes.Gray, Dex, ThEx, scale, 0, 0)

            drawHorizontalDimensions(penCenterline,
                                -Dex / 2,
                                Dex / 2,
                                DforScale / 2 + offset * 177.0,
                                DforScale / 2 + offset * 177.0,
                                Math.Round(Dex, 2) & CountryLookup.DesignSections(0).ProjectInfo.d,
                                scale,
                                scale)


        End If

        ' Drawn last, so the centroid mark stays visible on top of every fill.
        drawCg(0, 0)
    End Sub
End Class
