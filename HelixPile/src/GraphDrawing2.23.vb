Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    ''' <summary>
    ''' Maps one data point to pixels and draws its marker, and optionally a value label beside it.
    ''' The X pixel is a column base plus a horizontal offset. The base is xrev plus (baselineX -
    ''' Xmin) * XScale, unless WTH supplies a custom X. The offset is XVal / valueDivider * scl. For
    ''' example, xrev 10, baselineX 5, Xmin 0 and XScale 2 give a base of 20; XVal 100, valueDivider
    ''' 10 and scl 3 add 30, so XPW is 50.
    ''' </summary>
    Public Sub Draw_NewSingleMarker(ByRef GPHX As Drawing.Graphics, ByRef XVal As Double, ByRef YVal As Double, ByRef valueDivider As Double, ByRef DrawFrom As GraphDrawing2.GraphSettings, ByRef px As GraphDrawing2.SeriesStyle, ByRef scl As Double, ByRef baselineX As Double, xrev As Double, YREV As Double, ByRef RevDrawing As Boolean, ByRef AxParamsX As String, ByRef AxParamsY As Integer, ByRef XPARamsY As String, ByRef WTH As GraphSettings, ByRef DECX As Integer, ByRef AxisFontX As Font, ByRef ShowMarker As Boolean)

        Dim seriesPen As System.Drawing.Pen
        seriesPen = New System.Drawing.Pen(Color.Black)
        ' seriesPen ends up as the object px.LinePen returns, and the next line raises its Width
        ' to at least a stored minimum, so later drawing with that pen sees the wider stroke.
        seriesPen = px.LinePen

        seriesPen.Width = Math.Max(seriesPen.Width, BinaryResources.GetFloat(0))
        Dim PageFONTBrush As New SolidBrush(Color.Black)

        Dim XPW, XPH, XPOS As Integer

        Dim AxisFontBrush As New SolidBrush(Color.Black)
        Dim XT As Double = DrawFrom.XScale
        Dim YT As Double = DrawFrom.YScale
        Dim spen As Drawing.Pen
        spen = New System.Drawing.Pen(px.LineColor)
        If DrawFrom.DrawCurve Then
            ' The column base uses the same formula in both branches; only the Y mapping differs
            ' between them.
            XPOS = CType(xrev + (baselineX - DrawFrom.Xmin) * XT, Integer)
            If WTH.HasCustomPosition Then
                XPOS = WTH.CustomPosition.X
            End If

            ' Any exception while mapping or drawing is swallowed and the point is skipped. This
            ' includes the overflow CType raises when valueDivider is 0 and the X value becomes
            ' infinite or NaN.
            Try
                ' Nothing is drawn unless the series line width is above a stored threshold.
                If px.LineWidth > BinaryResources.GetInt(1) Then
                    XPW = CType(XPOS + (XVal / valueDivider * scl), Integer)
                    ' With DrawCurve set, Y is measured down from Ymax, so larger values sit
                    ' higher. For example, YREV 5, Ymax 10, YVal 4 and YScale 3 give XPH = 5 + 6 *
                    ' 3 = 23.
                    XPH = CType(YREV + (DrawFrom.Ymax - YVal) * YT, Integer)

                    DrawMarkGR(GPHX, px.MarkerSize, px.MarkerSize, XPW, XPH, px)

                    If ShowMarker = True Then
                        ' The label joins X (divided by valueDivider and rounded to DECX decimals)
                        ' with its suffix, a separator character, then Y rounded to DECX with its
                        ' suffix. It is drawn at two stored offsets from the marker point.
                        GPHX.DrawString(CStr(Math.Round(XVal / valueDivider, DECX)) & AxParamsX & "" & ChrW(&HED01S) & CStr(Math.Round(YVal, DECX)) & XPARamsY, AxisFontX, AxisFontBrush, XPW + BinaryResources.GetInt(21), XPH - BinaryResources.GetInt(18))
                    End If
                End If

            Catch exerr As Exception
            End Try


        Else
            XPOS = CType(xrev + (baselineX - DrawFrom.Xmin) * XT, Integer)
            If WTH.HasCustomPosition Then
                XPOS = WTH.CustomPosition.X
            End If

            Try
                If px.LineWidth > BinaryResources.GetInt(1) Then
                    XPW = CType(XPOS + (XVal / valueDivider * scl), Integer)
                    ' Without DrawCurve, Y grows with YVal from Ymin instead of falling from Ymax.
                    ' With YREV 5, Ymin 0, YVal 4 and YScale 3, XPH is 5 + 4 * 3 = 17.
                    XPH = CType(YREV + (YVal - DrawFrom.Ymin) * YT, Integer)

                    DrawMarkGR(GPHX, px.MarkerSize, px.MarkerSize, XPW, XPH, px)

                    If ShowMarker = True Then
                        GPHX.DrawString(CStr(Math.Round(XVal / valueDivider, DECX)) & AxParamsX & "" & ChrW(&HED01S) & CStr(Math.Round(YVal, DECX)) & XPARamsY, AxisFontX, AxisFontBrush, XPW + BinaryResources.GetInt(21), XPH - BinaryResources.GetInt(18))
                    End If
                End If

            Catch exerr As Exception
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Overload with the same mapping and guards as the version above. Its label uses a different
    ''' separator character and appends Text after the Y suffix.
    ''' </summary>
    Public Sub Draw_NewSingleMarker(ByRef GPHX As Drawing.Graphics, ByRef XVal As Double, ByRef YVal As Double, ByRef valueDivider As Double, ByRef DrawFrom As GraphDrawing2.GraphSettings, ByRef px As GraphDrawing2.SeriesStyle, ByRef scl As Double, ByRef baselineX As Double, xrev As Double, YREV As Double, ByRef RevDrawing As Boolean, ByRef AxParamsX As String, ByRef AxParamsY As Integer, ByRef XPARamsY As String, ByRef WTH As GraphSettings, ByRef DECX As Integer, ByRef AxisFontX As Font, ByRef ShowMarker As Boolean, ByRef Text As String)

        Dim seriesPen As System.Drawing.Pen
        seriesPen = New System.Drawing.Pen(Color.Black)
        seriesPen = px.LinePen

        seriesPen.Width = Math.Max(seriesPen.Width, BinaryResources.GetFloat(0))
        Dim PageFONTBrush As New SolidBrush(Color.Black)

        Dim XPW, XPH, XPOS As Integer

        Dim AxisFontBrush As New SolidBrush(Color.Black)
        Dim XT As Double = DrawFrom.XScale
        Dim YT As Double = DrawFrom.YScale
        Dim spen As Drawing.Pen
        spen = New System.Drawing.Pen(px.LineColor)
        Dim label As String
        If DrawFrom.DrawCurve Then
            XPOS = CType(xrev + (baselineX - DrawFrom.Xmin) * XT, Integer)
            If WTH.HasCustomPosition Then
                XPOS = WTH.CustomPosition.X
            End If

            Try
                If px.LineWidth > BinaryResources.GetInt(1) Then
                    XPW = CType(XPOS + (XVal / valueDivider * scl), Integer)
                    XPH = CType(YREV + (DrawFrom.Ymax - YVal) * YT, Integer)

                    DrawMarkGR(GPHX, px.MarkerSize, px.MarkerSize, XPW, XPH, px)

                    If ShowMarker = True Then
                        label = CStr(Math.Round(XVal / valueDivider, DECX)) & AxParamsX & "" & ChrW(&HE66A) & CStr(Math.Round(YVal, DECX)) & XPARamsY & Text
                        GPHX.DrawString(label, AxisFontX, AxisFontBrush, XPW + BinaryResources.GetInt(21), XPH - BinaryResources.GetInt(18))
                    End If
                End If

            Catch exerr As Exception
            End Try


        Else
            XPOS = CType(xrev + (baselineX - DrawFrom.Xmin) * XT, Integer)
            If WTH.HasCustomPosition Then
                XPOS = WTH.CustomPosition.X
            End If

            Try
                If px.LineWidth > BinaryResources.GetInt(1) Then
                    XPW = CType(XPOS + (XVal / valueDivider * scl), Integer)
                    XPH = CType(YREV + (YVal - DrawFrom.Ymin) * YT, Integer)

                    DrawMarkGR(GPHX, px.MarkerSize, px.MarkerSize, XPW, XPH, px)

                    If ShowMarker = True Then
                        label = CStr(Math.Round(XVal / valueDivider, DECX)) & AxParamsX & "" & ChrW(&HE66A) & CStr(Math.Round(YVal, DECX)) & XPARamsY & Text
                        GPHX.DrawString(label, AxisFontX, AxisFontBrush, XPW + BinaryResources.GetInt(21), XPH - BinaryResources.GetInt(18))
                    End If
                End If

            Catch exerr As Exception
            End Try
        End If


    End Sub


    ''' <summary>
    ''' Returns baseColor with its alpha replaced when trans is set, otherwise unchanged. For
    ''' example, trans True, alpha 128 and pure red give ARGB(128, 255, 0, 0). Color.FromArgb throws
    ''' if alpha is outside 0 to 255.
    ''' </summary>
    Public Function ReturnColor(ByRef trans As Boolean, ByRef alpha As Integer, ByRef baseColor As System.Drawing.Color) As System.Drawing.Color

        Dim CC As System.Drawing.Color
        If trans = True Then
            CC = System.Drawing.Color.FromArgb(alpha, baseColor.R, baseColor.G, baseColor.B)
        Else
            CC = baseColor
        End If
        Return CC
    End Function

#Region "Rendering and Graphics"
    ''' <summary>
    ''' Draws text rotated about (X0, Y0). It turns the string into glyph outlines in a path, shifts
    ''' the path from the anchor by fractions of the measured text size, and rotates the path by
    ''' angle degrees. Only the outline is stroked, with a pen in the brush colour; the glyphs are
    ''' not filled.
    ''' </summary>
    Public Sub DrawRotatedText(ByRef graph As System.Drawing.Graphics, ByRef text As String, ByRef angle As Double, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef AxisFontX As System.Drawing.Font, ByRef AxisFontBrush As System.Drawing.SolidBrush)
        Dim PGP As New GraphicsPath(FillMode.Winding)


        Dim SPT As Integer = graph.MeasureString(text, AxisFontX).ToSize.Width
        ' The start point is pulled back from the anchor by the measured width and height times
        ' stored factors. The result is stored in Integer variables, so the offset is rounded to
        ' whole pixels.
        Dim XDr As Integer = X0 - SPT * BinaryResources.GetDouble(17)
        Dim YDr As Integer = Y0 - graph.MeasureString(text, AxisFontX).ToSize.Height / BinaryResources.GetDouble(11)

        PGP.AddString(text, AxisFontX.FontFamily, AxisFontX.Style, AxisFontX.Size, New Point(XDr, YDr), StringFormat.GenericDefault)
        Dim m As New Matrix
        Dim XL As Integer = X0
        Dim YL As Integer = Y0
        ' The rotation pivot is the caller's anchor, not the shifted start point, so the text
        ' swings around (X0, Y0).
        m.RotateAt(angle, New PointF(XL, YL))
        Dim pen As New Pen(AxisFontBrush.Color)
        PGP.Transform(m)
        graph.DrawPath(pen, PGP)
    End Sub

    ''' <summary>
    ''' Draws black text at (X, Y), rotated about that point by replacing the Graphics transform.
    ''' The else branch draws it without touching the transform.
    ''' </summary>
    Public Sub RotateString(ByRef Gph As System.Drawing.Graphics, ByVal Txt As String, ByVal Angle As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef Fon As System.Drawing.Font)
        Dim myBrush As New SolidBrush(System.Drawing.Color.Black)

        Dim myMatrix As New System.Drawing.Drawing2D.Matrix
        ' The angle is scaled by two stored factors before its cosine is taken. The cosine is
        ' rounded to a stored number of digits. When it equals a stored value, the text is drawn
        ' without any transform change.
        If Math.Round(Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2)) <> BinaryResources.GetDouble(8) Then
            myMatrix.RotateAt(Angle, New Point(X, Y))
            ' Assigning Gph.Transform replaces any transform the caller had set; it does not
            ' combine with it.
            Gph.Transform = myMatrix
            Gph.DrawString(Txt, Fon, myBrush, X, Y)
            ' RotateAt is applied to the same matrix, and both rotations share the pivot. The
            ' transform left on Gph is therefore a net rotation of GetInt(1) degrees about (X, Y),
            ' whatever Angle was.
            myMatrix.RotateAt(BinaryResources.GetInt(1) - Angle, New Point(X, Y))
            Gph.Transform = myMatrix
        Else
            Gph.DrawString(Txt, Fon, myBrush, X, Y)
        End If

    End Sub

    ''' <summary>
    ''' Works like RotateString but centres the text on (X, Y). reverseAngle can shift angles that
    ''' fall within a stored range by a stored amount before drawing.
    ''' </summary>
    Public Sub RotateStringCentered(ByRef Gph As System.Drawing.Graphics, ByVal Txt As String, ByVal Angle As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef Fon As System.Drawing.Font, Optional reverseAngle As Boolean = False)
        Dim myBrush As New SolidBrush(System.Drawing.Color.Black)

        Dim myMatrix As New System.Drawing.Drawing2D.Matrix
        If reverseAngle = True Then
            If Angle > BinaryResources.GetInt(362) And Angle < BinaryResources.GetInt(327) Then
                Angle = Angle + BinaryResources.GetInt(373)
            End If
        End If

        ' Math.Abs makes a rounded cosine of either sign, matching the stored value, skip the
        ' transform.
        If Math.Abs(Math.Round(Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)), BinaryResources.GetInt(2))) <> BinaryResources.GetDouble(9) Then
            myMatrix.RotateAt(Angle, New Point(X, Y))
            Gph.Transform = myMatrix
            ' The six-argument call resolves to the private DrawCenterTextAt below, which draws
            ' without a background box.
            DrawCenterTextAt(Gph, Txt, Fon, myBrush, X, Y)
            myMatrix.RotateAt(BinaryResources.GetInt(1) - Angle, New Point(X, Y))
            Gph.Transform = myMatrix
        Else
            DrawCenterTextAt(Gph, Txt, Fon, myBrush, X, Y)
        End If


    End Sub


    Private Sub DrawCenterTextAt(ByVal gfx As Graphics, ByVal text As String, ByRef font As Font, ByRef brush As System.Drawing.Brush, xPos As Single, yPos As Single)
        Try
            Dim format As New StringFormat()
            ' Both alignments come from a stored integer converted to StringAlignment, and
            ' together they position the text relative to (xPos, yPos).
            format.LineAlignment = BinaryResources.GetInt(0)
            format.Alignment = BinaryResources.GetInt(0)
            gfx.DrawString(text, font, brush, xPos, yPos, format)
            format.Dispose()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Public overload that first fills a box behind the text. The box is the measured text size
    ''' plus stored padding, placed back from (xPos, yPos) by its width and height divided by a
    ''' stored factor. The text is then drawn with the same alignment as the private version.
    ''' Exceptions are swallowed.
    ''' </summary>
    Public Sub DrawCenterTextAt(ByVal gfx As Graphics, text As String, ByRef font As System.Drawing.Font, ByRef Ftext As System.Drawing.Brush, xPos As Single, yPos As Single, ByRef fillbrush As System.Drawing.Brush)
        Try
            Dim format As New StringFormat()
            format.LineAlignment = BinaryResources.GetInt(0)
            format.Alignment = BinaryResources.GetInt(0)


            Dim size = gfx.MeasureString(text, font)
            Dim rec = New Rectangle()
            rec.Width = CInt(size.Width + BinaryResources.GetFloat(14))
            rec.Height = CInt(size.Height + BinaryResources.GetFloat(14))
            rec.X = CInt(xPos - (rec.Width / BinaryResources.GetDouble(11)))
            rec.Y = CInt(yPos - rec.Height / BinaryResources.GetDouble(11))
            gfx.FillRectangle(fillbrush, rec)

            gfx.DrawString(text, font, Ftext, xPos, yPos, format)
            format.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the polygon traced by the paired xxx/yyy points, mapped with the same Ymax-down
    ''' formula as the DrawCurve branch above. If Renk is given, the same path is also outlined.
    ''' </summary>
    Public Sub DrawFillPath(ByRef GPHX As Drawing.Graphics, ByRef xxx As Double(), ByRef yyy As Double(), ByRef PRM As GraphDrawing2.GraphSettings, ByRef XPOS As Integer, ByRef YREV As Integer, ByRef myBrush As Drawing.Brush, Optional ByVal Renk As Pen = Nothing)

        If Not xxx Is Nothing Then

            ' The array dimension queried and the loop start both come from the same stored value.
            ' Any slot of points below that start stays at (0, 0) and still forms part of the
            ' polygon.
            Dim scnt As Integer = xxx.GetUpperBound(BinaryResources.GetInt(1))
            Dim points As Point() = New Point(scnt) {}


            For Z As Integer = BinaryResources.GetInt(1) To scnt
                points(Z).X = CInt(XPOS + (xxx(Z) - PRM.Xmin) * PRM.XScale)
                ' yyy is read at the same indices as xxx, so it must be non-null and at least as
                ' long. Neither is checked, and nothing here catches the error.
                points(Z).Y = CInt(YREV + (PRM.Ymax - yyy(Z)) * PRM.YScale)

            Next

            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
            myPath.AddPolygon(points)
            GPHX.FillPath(myBrush, myPath)
            If Renk IsNot Nothing Then
                GPHX.DrawPath(Renk, myPath)
            End If

        End If


    End Sub


#End Region

End Module
