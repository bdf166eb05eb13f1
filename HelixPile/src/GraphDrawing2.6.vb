' Draws annotation graphics with GDI+ onto a Graphics passed in by the caller: x-value labels
' beside a plotted data series, a legend box, dimension lines with end ticks and a title, and
' leader lines with arrowheads and text. Each routine stands alone and shares no state. It works
' out positions in doubles, rounds them to integer pixel points with CInt, and draws at once. The
' dimension and leader routines first build the line geometry from an angle and offsets, then
' choose a text rectangle by testing the line's slope and direction, so changing the order of
' those tests changes which branch wins. Most routines wrap their work in Try blocks with empty
' Catch parts, so bad input stops drawing partway without any error reaching the caller.
Imports System.Drawing.Drawing2D

Partial Friend Module GraphDrawing2

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may cause overflow. Consider using the 'CInt' conversion function.
    ''' <summary>
    ''' Labels selected x values of a series at their plotted positions: the largest positive x, the
    ''' most negative x, both ends of each run where two consecutive points share a y but differ in
    ''' x, and the point at index LA. LA is the last index read, so both arrays need at least LA + 1
    ''' elements. A shorter array throws inside the Try and ends the labelling silently.
    ''' </summary>
    Public Sub DrawDataSeries_ChangeVals(ByRef g As Graphics, xo As Double, yo As Double, ByRef s As SeriesStyle, ByRef axi As GraphSettings, ByRef xarray() As Double, ByRef yarray() As Double, LA As Integer, dec As Integer, ByRef Font As Drawing.Font)
        Dim k As Integer
        Dim i As Integer
        Dim i2 As Integer
        Dim j As Integer
        Dim j2 As Integer
        ' Pixels per data unit. Each plotted coordinate is origin + (value - axis start) *
        ' direction * scale, e.g. xo = 100, Xmin = 0, sx = 10 and x = 5 give 150.
        Dim sx As Double = axi.XScale
        Dim sy As Double = axi.YScale
        Dim V1 As Integer
        Dim V2 As Integer
        Dim XX As Double
        Dim YY As Double
        Dim xs As String
        Dim xs2 As String
        Dim xstr As New Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim dx As Double
        Dim gtpX As Double
        Dim ltpX As Double
        Dim gtpY As Double
        Dim ltpY As Double

        Try

            ' With a reversed x axis the offset is measured from Xmax and negated, so a larger x
            ' lands closer to xo.
            If Not axi.ReverseXAxis Then
                V1 = 1
                XX = axi.Xmin
            Else
                V1 = -1
                XX = axi.Xmax
            End If

            ' DrawCurve picks the y direction the same way: True measures from Ymax with V2 = -1,
            ' False from Ymin with V2 = 1.
            If Not axi.DrawCurve Then
                V2 = 1
                YY = axi.Ymin
            Else
                V2 = -1
                YY = axi.Ymax
            End If

            i = CInt(xo + (xarray(0) - XX) * V1 * sx)
            j = CInt(yo + (yarray(0) - YY) * V2 * sy)

            ' Scans indices 0 to LA for the extremes of xarray. Both trackers start at 0, so gtpY
            ' only records values above zero and ltpY only values below zero. For xarray = {-2, 5,
            ' 3} this gives gtpX = 1 with gtpY = 5, and ltpX = 0 with ltpY = -2. With no positive
            ' value, gtpX and gtpY both stay 0.
            For k = 0 To LA
                If xarray(k) > gtpY Then
                    gtpX = k
                    gtpY = xarray(k)
                End If

                If xarray(k) < ltpY Then
                    ltpX = k
                    ltpY = xarray(k)
                End If

            Next

            ' k only goes up to LA - 3, so the pair k, k + 1 never reaches the last two indices,
            ' and this loop does not label an extreme at LA - 2 or LA - 1.
            For k = 0 To LA - 3
                ' Extreme points are skipped here because the branches below label them on their
                ' own.
                If k <> gtpX And k <> ltpX Then
                    ' A pair with equal y and different x is a horizontal step. Its start is
                    ' labelled above the point and its end below it.
                    If yarray(k) = yarray(k + 1) And xarray(k) <> xarray(k + 1) Then
                        ' Math.Round returns a Double that is turned into text here. The length of
                        ' that text sets the left shift for values that are not positive.
                        xs = Math.Round(xarray(k), dec)
                        ' Labels for values of zero or less move left by 17 pixels per character,
                        ' e.g. "-2.5" shifts by -68. Positive labels move 85 pixels right.
                        If xarray(k) <= 0 Then
                            dx = -xs.Length * 17
                        ElseIf xarray(k) > 0 Then
                            dx = 85
                        End If

                        i = CInt(xo + (xarray(k) - XX) * V1 * sx + dx)
                        j = CInt(yo + (yarray(k) - YY) * V2 * sy - 368)
                        g.DrawString(xs, Font, xstr, i, j)

                        xs2 = Math.Round(xarray(k + 1), dec)
                        If xarray(k + 1) <= 0 Then
                            dx = -xs2.Length * 17
                        ElseIf xarray(k + 1) > 0 Then
                            dx = 85
                        End If
                        i2 = CInt(xo + (xarray(k + 1) - XX) * V1 * sx + dx)
                        ' The end of the step is placed 43 pixels below its point, unlike the -368
                        ' used for every other label in this method.
                        j2 = CInt(yo + (yarray(k + 1) - YY) * V2 * sy + 43)
                        g.DrawString(xs2, Font, xstr, i2, j2)
                    End If
                End If
                ' The gtpY <> 0 test keeps index 0 from being labelled as a maximum when no
                ' positive x exists, since gtpX then keeps its default of 0.
                If k = gtpX And gtpY <> 0 Then
                    xs = Math.Round(xarray(k), dec)
                    If xarray(k) <= 0 Then
                        dx = -xs.Length * 17
                    ElseIf xarray(k) > 0 Then
                        dx = 85
                    End If
                    i = CInt(xo + (xarray(k) - XX) * V1 * sx + dx)
                    j = CInt(yo + (yarray(k) - YY) * V2 * sy - 368)
                    g.DrawString(xs, Font, xstr, i, j)
                End If
                ' Same guard for the minimum. This branch shifts non-positive labels by 15 pixels
                ' per character instead of 17.
                If k = ltpX And ltpY <> 0 Then
                    xs = Math.Round(xarray(k), dec)
                    If xarray(k) <= 0 Then
                        dx = -xs.Length * 15
                    ElseIf xarray(k) > 0 Then
                        dx = 85
                    End If
                    i = CInt(xo + (xarray(k) - XX) * V1 * sx + dx)
                    j = CInt(yo + (yarray(k) - YY) * V2 * sy - 368)
                    g.DrawString(xs, Font, xstr, i, j)
                End If
            Next

            ' The point at index LA is labelled separately, in its own Try, so a failure here
            ' leaves the labels already drawn in place.
            Try
                k = LA
                xs = Math.Round(xarray(k), dec)
                If xarray(k) <= 0 Then
                    dx = -xs.Length * 17
                ElseIf xarray(k) > 0 Then
                    dx = 85
                End If
                i = CInt(xo + (xarray(k) - XX) * V1 * sx + dx)
                j = CInt(yo + (yarray(k) - YY) * V2 * sy - 368)
                g.DrawString(xs, Font, xstr, i, j)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may cause overflow. Consider using the 'CInt' conversion function.

    ''' <summary>
    ''' Draws a white legend box with one row for each series whose Checked flag is set. A row holds
    ''' a sample line with marks at both ends, an optional fill swatch, and the series Title, or its
    ''' Subtitle when ShowSeries is True. The box's top-left corner is W, H, moved left or up by the
    ''' box size when UpperRight or LowerRight is set. Checked needs an entry for every index of
    ''' Series.
    ''' </summary>
    Public Sub DrawLegendAtXY_Custom(ByRef g As Graphics, xo As Integer, yo As Integer, ByRef axi As GraphSettings, ByRef Series() As SeriesStyle, ByVal W As Integer, ByVal H As Integer, ByRef Checked() As Boolean, ByRef ShowSeries As Boolean,
                             ByRef UpperRight As Boolean, ByRef LowerRight As Boolean, ByRef Font As Drawing.Font)

        Dim i As Integer
        Dim NumSer As Integer
        Dim pxo As Integer
        Dim pyo As Integer
        Dim r As Integer
        Dim gxo As Integer
        Dim gyo As Integer
        Dim xsiz As Integer
        Dim ysiz As Integer

        Dim ps As New Drawing.Pen(Drawing.Color.Black)
        Dim ss1 As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim ss2 As New System.Drawing.SolidBrush(System.Drawing.Color.White)

        Dim LastSer As Integer = Series.GetUpperBound(0)
        xsiz = 0
        Dim ss As SizeF

        ' The first pass sizes the box. The width is the widest label plus 16, and ss keeps the
        ' size of the last label measured, whose height sets every row.
        For i = 0 To LastSer
            If Checked(i) Then
                If Not ShowSeries Then
                    ss = g.MeasureString(Series(i).Title, Font)
                Else
                    ss = g.MeasureString(Series(i).Subtitle, Font)
                End If
                xsiz = CInt(Math.Max(xsiz, ss.Width + 16))
                NumSer += 1
            End If
        Next

        ' The width never drops below 290 pixels.
        xsiz = Math.Max(xsiz, 290)
        ' The height is rows times (label height + 2) plus 6, so two checked rows 20 pixels high
        ' give 2 * 22 + 6 = 50. With nothing checked, ss stays empty and the height is 6.
        ysiz = NumSer * (ss.Height + 2) + 6
        ' Subtracting the box size turns W and H into the right and bottom edges instead of the
        ' left and top.
        If UpperRight Then W -= xsiz
        If LowerRight Then H -= ysiz
        pxo = W
        pyo = H
        ps.Width = 2
        ' The background is filled before the rows, so the sample lines and text draw over it.
        g.FillRectangle(ss2, pxo, pyo, xsiz, ysiz)
        ss2.Dispose()
        ps.Dispose()


        ' Each row's sample starts 16 pixels in from the box corner and ends at r, 71 pixels in,
        ' so the sample line is 55 pixels long. The text starts 21 pixels after r.
        gxo = pxo + 16
        gyo = pyo + 16
        r = pxo + 71

        For i = 0 To LastSer
            If Checked(i) Then
                ' ps and ss2 now refer to the series' own pen and brush. Only the brushes and pen
                ' created at the top of this method are disposed here.
                ps = Series(i).LinePen
                If Series(i).FillArea Then
                    ss2 = Series(i).FillBrush
                    ' The fill swatch is 21 pixels tall from the row top, behind the line drawn 16
                    ' pixels down.
                    g.FillRectangle(ss2, gxo, gyo, r - gxo, 21)
                End If
                g.DrawLine(Series(i).LinePen, gxo, gyo + 16, r, gyo + 16)
                ' DrawMark gets each end of the sample line together with the series.
                DrawMark(g, gxo, gyo + 16, Series(i))
                DrawMark(g, r, gyo + 16, Series(i))
                If Not ShowSeries Then
                    g.DrawString(Series(i).Title, Font, ss1, r + 21, gyo)

                Else
                    g.DrawString(Series(i).Subtitle, Font, ss1, r + 21, gyo)
                End If
                ' Rows move down by the height measured in the first pass plus 2, the same step
                ' used to size the box.
                gyo = CInt(gyo + ss.Height + 2)
            End If
        Next
        ss1.Dispose()
    End Sub
    ''' <summary>
    ''' Turns two model nodes into screen coordinates and passes them to the coordinate overload. X
    ''' grows right from AssemblyRectangle.Left, while Y is flipped against AssemblyRectangle.Top so
    ''' a larger model Y draws higher. With Top = 10, Y = 4, Scale = 20 and yo = 50, the screen y is
    ''' 50 + 6 * 20 = 170.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As Graphics, p1 As HelixPile.sNodeCl, p2 As HelixPile.sNodeCl, linelength As Integer, dimAddition As Integer, Title As String,
                    color As System.Drawing.Color, ByRef Font As Drawing.Font, ByRef xo As Integer, ByRef yo As Integer, ByRef Scale As Double, ByRef AssemblyRectangle As ProjectInfoHelper.ProjectInfo2)

        DrawDimension(g, xo + (p1.X - AssemblyRectangle.Left) * Scale, yo + (AssemblyRectangle.Top - p1.Y) * Scale,
                      xo + (p2.X - AssemblyRectangle.Left) * Scale, yo + (AssemblyRectangle.Top - p2.Y) * Scale,
                      linelength, dimAddition, Title, color, Font)

    End Sub
    ''' <summary>
    ''' Draws a dimension between two screen points. The dimension line runs parallel to p1-p2,
    ''' shifted sideways by dimAddition. Each end gets a tick across the line of total length
    ''' linelength plus two 45-degree strokes, and Title is written near the line's midpoint in
    ''' color. Errors inside the Try are dropped, but the pen is still disposed afterwards.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As Graphics, x1 As Double, y1 As Double, x2 As Double, y2 As Double, linelength As Integer, dimAddition As Integer, Title As String, color As System.Drawing.Color, ByRef Font As Drawing.Font)

        Dim Lx As Double
        Dim Ly As Double
        Dim R1x As Double
        Dim R1y As Double
        Dim R2x As Double
        Dim R2y As Double
        Dim R3x As Double
        Dim R3y As Double
        Dim R4x As Double
        Dim R4y As Double
        Dim R5x As Double
        Dim R5y As Double
        Dim R6x As Double
        Dim R6y As Double
        Dim R7x As Double
        Dim R7y As Double
        Dim R8x As Double
        Dim R8y As Double
        Dim R9x As Double
        Dim R9y As Double

        Dim pLx As Point
        Dim pR1x As Point
        Dim pR1y As Point
        Dim pR2x As Point
        Dim pR2y As Point
        Dim pR3x As Point
        Dim pR3y As Point
        Dim pR4x As Point
        Dim pR4y As Point
        Dim pR5x As Point

        Dim stringwidth As Double
        Dim stringlength As Double

        Dim linepen As New Drawing.Pen(Drawing.Color.Black)
        ' In GDI+ a pen of width 0 always draws one pixel wide, whatever the transform.
        linepen.Width = 0
        linepen.Color = color
        linepen.DashStyle = Drawing2D.DashStyle.Solid

        Dim llx, lly, ulx, uly, lrx, lry As Double

        Try
            ' dimadd is half the tick length. It is used both for the tick arms and for how far
            ' the slanted strokes reach along the line.
            Dim dimadd As Double = linelength / 2

            ' beta is the angle GeometryHelpers.FindAnglefromX gives for the two points, with p2
            ' passed first. Adding PI / 2 gives the sideways direction used for every offset
            ' below.
            Dim beta As Double = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)
            ' L and R1 are p1 and p2 shifted sideways by dimAddition. A negative dimAddition puts
            ' the dimension line on the other side.
            Lx = x1 + dimAddition * Math.Cos(Math.PI / 2 + beta)
            Ly = y1 + dimAddition * Math.Sin(Math.PI / 2 + beta)

            R1x = x2 + dimAddition * Math.Cos(Math.PI / 2 + beta)
            R1y = y2 + dimAddition * Math.Sin(Math.PI / 2 + beta)

            ' At the L end, R2 and R3 lie dimadd to either side across the line. R4 and R5 are
            ' those points moved dimadd along beta, which gives strokes at 45 degrees to the line.
            R2x = Lx + dimadd * Math.Cos(Math.PI / 2 + beta)
            R2y = Ly + dimadd * Math.Sin(Math.PI / 2 + beta)
            R3x = Lx - dimadd * Math.Cos(Math.PI / 2 + beta)
            R3y = Ly - dimadd * Math.Sin(Math.PI / 2 + beta)
            R4x = R2x + dimadd * Math.Cos(beta)
            R4y = R2y + dimadd * Math.Sin(beta)
            R5x = R3x + dimadd * Math.Cos(beta)
            R5y = R3y + dimadd * Math.Sin(beta)

            ' The R1 end mirrors this: R6 and R7 lie across the line, and R8 and R9 are moved
            ' dimadd back against beta, so the strokes at the two ends lean toward each other.
            R6x = R1x + dimadd * Math.Cos(Math.PI / 2 + beta)
            R6y = R1y + dimadd * Math.Sin(Math.PI / 2 + beta)

            R7x = R1x - dimadd * Math.Cos(Math.PI / 2 + beta)
            R7y = R1y - dimadd * Math.Sin(Math.PI / 2 + beta)
            R8x = R6x - dimadd * Math.Cos(beta)
            R8y = R6y - dimadd * Math.Sin(beta)
            R9x = R7x - dimadd * Math.Cos(beta)
            R9y = R7y - dimadd * Math.Sin(beta)

            ' The Point names do not follow the R numbering: pR1y holds R2, pR2y R4, pR2x R3, pR3x
            ' R5, pR3y R6, pR4y R8, pR4x R7 and pR5x R9.
            pLx.X = CInt(Lx)
            pLx.Y = CInt(Ly)
            pR1x.X = CInt(R1x)
            pR1x.Y = CInt(R1y)
            pR1y.X = CInt(R2x)
            pR1y.Y = CInt(R2y)
            pR2y.X = CInt(R4x)
            pR2y.Y = CInt(R4y)
            pR2x.X = CInt(R3x)
            pR2x.Y = CInt(R3y)
            pR3x.X = CInt(R5x)
            pR3x.Y = CInt(R5y)
            pR3y.X = CInt(R6x)
            pR3y.Y = CInt(R6y)
            pR4y.X = CInt(R8x)
            pR4y.Y = CInt(R8y)
            pR4x.X = CInt(R7x)
            pR4x.Y = CInt(R7y)
            pR5x.X = CInt(R9x)
            pR5x.Y = CInt(R9y)

            ' Every stroke starts at L or R1: first the dimension line, then the tick and strokes
            ' at the L end, then those at the R1 end.
            g.DrawLine(linepen, pLx, pR1x)
            g.DrawLine(linepen, pLx, pR1y)
            g.DrawLine(linepen, pLx, pR2x)
            g.DrawLine(linepen, pLx, pR2y)
            g.DrawLine(linepen, pLx, pR3x)
            g.DrawLine(linepen, pR1x, pR3y)
            g.DrawLine(linepen, pR1x, pR4x)
            g.DrawLine(linepen, pR1x, pR4y)
            g.DrawLine(linepen, pR1x, pR5x)
            Dim startPoint As New System.Drawing.PointF()
            Dim endPoint As New System.Drawing.PointF()

            Dim FontSiz As Integer = CInt(Font.Size)

            ' The measured width is multiplied by 10 for the slanted and horizontal layouts. Only
            ' the vertical case below goes back to the unscaled width.
            stringwidth = 10 * g.MeasureString(Title, Font).Width
            stringlength = g.MeasureString(Title, Font).Height
            ' llx, lly is the midpoint of the dimension line and the anchor for every label
            ' position below.
            llx = (Lx + R1x) / 2
            lly = (Ly + R1y) / 2
            ' For a vertical dimension, the title sits left of the midpoint, past half a tick,
            ' when dimAddition is zero or positive, and to the right otherwise. In both cases it
            ' is centred vertically on the line.
            If x1 = x2 And y1 <> y2 Then
                stringwidth = g.MeasureString(Title, Font).Width
                If dimAddition >= 0 Then
                    ulx = llx - stringwidth - linelength / 2
                    uly = lly - stringlength / 2
                    lrx = llx - linelength / 2
                    lry = lly + stringlength / 2
                Else
                    ulx = llx + linelength / 2
                    uly = lly - stringlength / 2
                    lrx = llx + linelength / 2 + stringwidth
                    lry = lly + stringlength / 2
                End If

            ElseIf x2 <> x1 And (y2 <> y1) Then
                Dim Checking As Double
                ' For a slanted dimension, the sign of the slope and whether L lies right or left
                ' of p1 choose the quadrant for the text, putting it on the side the line was
                ' shifted to.
                Checking = (y2 - y1) / (x2 - x1)
                If Checking > 0 Then
                    If Lx > x1 Then
                        ulx = llx + linelength / 2
                        uly = lly - linelength / 2 - stringlength
                        lrx = ulx + stringwidth
                        lry = uly + stringlength
                    ElseIf Lx < x1 Then
                        ulx = llx - linelength / 2 - stringwidth
                        uly = lly + linelength / 2
                        lrx = ulx + stringwidth
                        lry = uly + stringlength
                    End If

                ElseIf Checking < 0 Then
                    If Lx > x1 Then
                        ulx = llx + linelength / 2
                        uly = lly + linelength / 2
                        lrx = ulx + stringwidth
                        lry = uly + stringlength
                    ElseIf Lx < x1 Then
                        ulx = llx - linelength - stringwidth
                        uly = lly - linelength / 2 - stringlength
                        lrx = ulx + stringwidth
                        lry = uly + stringlength
                    End If
                End If

            End If

            ' The horizontal test comes last and overrides anything set above. It centres the
            ' title horizontally and puts it linelength below the midpoint for a non-negative
            ' dimAddition, above it otherwise. When p1 and p2 coincide, only this branch runs.
            If y1 = y2 Then
                If dimAddition >= 0 Then
                    ulx = llx - stringwidth / 2
                    uly = lly + linelength
                    lrx = ulx + stringwidth
                    lry = uly + stringlength
                Else
                    ulx = llx - stringwidth / 2
                    uly = lly - linelength - stringlength
                    lrx = ulx + stringwidth
                    lry = uly + stringlength
                End If
            End If
            startPoint.X = ulx
            startPoint.Y = uly
            endPoint.X = lrx
            endPoint.Y = lry
            ' Both gradient colours are the same, so the title is painted in one solid colour.
            Dim linearGradientBrush As New LinearGradientBrush(startPoint, endPoint, color, color)
            g.DrawString(Title, Font, linearGradientBrush, New RectangleF(ulx, uly, lrx, lry))
            linearGradientBrush.Dispose()
            linepen.Width = 0
            linepen.Color = Drawing.Color.Black
        Catch ex As Exception

        End Try
        ' Disposed outside the Try, so the pen is released even when drawing throws.
        linepen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a leader ending in an arrowhead at L, which is (x1, y1) moved back by dimAddition
    ''' against angle. The tail runs LeaderLenght further back to x1p, y1p, where Title is placed.
    ''' linepen is used for every line and for the text colour, and it is not disposed here.
    ''' </summary>
    Public Sub DrawLeader(ByRef g As Graphics, x1 As Double, y1 As Double, LeaderLenght As Double, angle As Double, linelength As Double, dimAddition As Double,
Title As String, linepen As System.Drawing.Pen, ByRef Font As Drawing.Font)

        Dim Lx As Double
        Dim Ly As Double
        Dim R2x As Double
        Dim R2y As Double
        Dim R3x As Double
        Dim R3y As Double
        Dim R4x As Double
        Dim R4y As Double
        Dim R5x As Double
        Dim R5y As Double

        Dim pLx As Point
        Dim pR1x As Point
        Dim pR2x As Point
        Dim pR3x As Point
        Dim pR4x As Point
        Dim pR5x As Point

        Dim startPoint As New System.Drawing.PointF()
        Dim endPoint As New System.Drawing.PointF()

        Dim x1p As Double
        Dim y1p As Double
        Dim x2p As Double
        Dim y2p As Double
        Dim uly As Double
        Dim x3p As Double
        Dim y3p As Double

        ' Half of linelength sets both the length of the arrowhead arms and their spread.
        Dim dimadd As Double = linelength / 2

        Try
            Lx = x1 - dimAddition * Math.Cos(angle)
            Ly = y1 - dimAddition * Math.Sin(angle)

            ' R2 and R4 lie dimadd on either side of L, across the leader. R3 and R5 step back a
            ' further dimadd against angle. Only L-R3 and L-R5 are drawn, and they form the
            ' arrowhead.
            R2x = Lx + dimadd * Math.Cos(Math.PI / 2 - angle)
            R2y = Ly - dimadd * Math.Sin(Math.PI / 2 - angle)

            R4x = Lx - dimadd * Math.Cos(Math.PI / 2 - angle)
            R4y = Ly + dimadd * Math.Sin(Math.PI / 2 - angle)

            R3x = R2x - dimadd * Math.Cos(angle)
            R3y = R2y - dimadd * Math.Sin(angle)

            R5x = R4x - dimadd * Math.Cos(angle)
            R5y = R4y - dimadd * Math.Sin(angle)

            x1p = Lx - LeaderLenght * Math.Cos(angle)
            y1p = Ly - LeaderLenght * Math.Sin(angle)

            pLx.X = CInt(Lx)
            pLx.Y = CInt(Ly)
            pR1x.X = CInt(R2x)
            pR1x.Y = CInt(R2y)
            pR2x.X = CInt(R3x)
            pR2x.Y = CInt(R3y)
            pR3x.X = CInt(R4x)
            pR3x.Y = CInt(R4y)
            pR4x.X = CInt(R5x)
            pR4x.Y = CInt(R5y)
            pR5x.X = CInt(x1p)
            pR5x.Y = CInt(y1p)

            g.DrawLine(linepen, pLx, pR2x)
            g.DrawLine(linepen, pLx, pR4x)
            g.DrawLine(linepen, pLx, pR5x)

            ' The width is scaled by 10 before the placement branches use it.
            Dim stringwidth As Double = 10 * g.MeasureString(Title, Font).Width
            Dim stringlength As Double = g.MeasureString(Title, Font).Height

            ' Placement depends on the slope of the tail, (Ly - y1p) / (Lx - x1p). The first test
            ' covers slopes between -2 and 0.5, and the second any slope of magnitude 0.5 or more.
            ' The second wins where they overlap, so the text goes beside the tail end for slopes
            ' strictly between -0.5 and 0.5 and centred above it otherwise. E.g. a slope of -1
            ' passes both tests and ends with the placement above.
            If Lx <> x1p Then
                Dim Checking As Double
                Checking = (Ly - y1p) / (Lx - x1p)
                If Checking < 0.5 And Checking > -1 / (0.5) Then
                    ' When L is right of the tail end, the text box starts left of x1p by half
                    ' linelength plus twice the scaled width. Otherwise it starts half linelength
                    ' to the right.
                    If Lx > x1p Then
                        x2p = x1p - linelength / 2 - stringwidth * 2
                        y2p = y1p - stringlength / 2
                        x3p = x1p + stringwidth
                        y3p = y1p + stringlength * 2
                    Else
                        x2p = x1p + linelength / 2
                        y2p = y1p - stringlength / 2
                        x3p = x1p + stringwidth
                        y3p = y1p + stringlength * 2
                    End If
                End If

                If Math.Abs(Checking) >= 0.5 Then
                    If Ly >= y1p Then
                        x2p = x1p - stringwidth / 2
                        y2p = y1p - linelength / 2 - stringlength
                        x3p = x2p + stringwidth
                        y3p = uly + stringlength * 2
                    Else
                        x2p = x1p - stringwidth / 2
                        y2p = y1p - linelength / 2 - stringlength
                        x3p = x2p + stringwidth
                        y3p = uly + stringlength * 2
                    End If

                End If
            End If

            ' X values that are equal after rounding to 3 decimals count as vertical and override
            ' the slope branches: the text goes above the tail end when Ly >= y1p, and below it
            ' otherwise.
            If Math.Round(Lx, 3) = Math.Round(x1p, 3) Then
                If Ly >= y1p Then
                    x2p = x1p - stringwidth / 2
                    y2p = y1p - linelength / 2 - stringlength
                    x3p = x2p + stringwidth
                    y3p = uly + stringlength * 2
                Else
                    x2p = x1p - stringwidth / 2
                    y2p = y1p + linelength / 2
                    x3p = x2p + stringwidth
                    y3p = uly + stringlength * 2
                End If
            End If

            startPoint.X = x2p
            startPoint.Y = y2p
            endPoint.X = x3p
            endPoint.Y = y3p
            ' The start and end colours are both linepen.Color, so the title is drawn in the pen's
            ' colour.
            Dim linearGradientBrush As New LinearGradientBrush(startPoint, endPoint, linepen.Color, linepen.Color)
            g.DrawString(Title, Font, linearGradientBrush, New RectangleF(x2p, y2p, x3p, y3p))
            linearGradientBrush.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws the same leader as the overload above, with wider slope thresholds, a full-linelength
    ''' gap in one side placement, and a curve option. Every argument except g, Font and isCurve is
    ''' ByVal, so the changes below stay local.
    ''' </summary>
    Public Sub DrawLeader(ByRef g As Graphics,
                         ByVal x1 As Double, ByVal y1 As Double, ByVal LeaderLenght As Double, ByVal angle As Double,
                         ByVal linelength As Double, ByVal dimAddition As Double, ByVal Title As String,
                         ByVal linepen As System.Drawing.Pen, ByRef Font As Drawing.Font, ByRef isCurve As Boolean)

        Dim Lx As Double
        Dim Ly As Double
        Dim R2x As Double
        Dim R2y As Double
        Dim R3x As Double
        Dim R3y As Double
        Dim R4x As Double
        Dim R4y As Double
        Dim R5x As Double
        Dim R5y As Double

        Dim pLx As Point
        Dim pR1x As Point
        Dim pR2x As Point
        Dim pR3x As Point
        Dim pR4x As Point
        Dim pR5x As Point

        Dim startPoint As New System.Drawing.PointF()
        Dim endPoint As New System.Drawing.PointF()

        Dim x1p As Double
        Dim y1p As Double
        Dim x2p As Double
        Dim y2p As Double
        Dim uly As Double
        Dim x3p As Double
        Dim y3p As Double

        Dim dimadd As Double = linelength / 2

        ' For curves, a negative LeaderLenght is made positive and angle is turned by PI. The tail
        ' then still extends the same way from L, while the arrowhead strokes and the dimAddition
        ' shift flip to the other side. E.g. LeaderLenght = -20 at angle 0 becomes 20 at PI.
        If isCurve Then
            If (LeaderLenght < 0) Then
                LeaderLenght = Math.Abs(LeaderLenght)
                angle = angle + Math.PI
            End If
        End If

        Try
            Lx = x1 - dimAddition * Math.Cos(angle)
            Ly = y1 - dimAddition * Math.Sin(angle)

            R2x = Lx + dimadd * Math.Cos(Math.PI / 2 - angle)
            R2y = Ly - dimadd * Math.Sin(Math.PI / 2 - angle)

            R4x = Lx - dimadd * Math.Cos(Math.PI / 2 - angle)
            R4y = Ly + dimadd * Math.Sin(Math.PI / 2 - angle)

            R3x = R2x - dimadd * Math.Cos(angle)
            R3y = R2y - dimadd * Math.Sin(angle)

            R5x = R4x - dimadd * Math.Cos(angle)
            R5y = R4y - dimadd * Math.Sin(angle)

            x1p = Lx - LeaderLenght * Math.Cos(angle)
            y1p = Ly - LeaderLenght * Math.Sin(angle)

            pLx.X = CInt(Lx)
            pLx.Y = CInt(Ly)
            pR1x.X = CInt(R2x)
            pR1x.Y = CInt(R2y)
            pR2x.X = CInt(R3x)
            pR2x.Y = CInt(R3y)
            pR3x.X = CInt(R4x)
            pR3x.Y = CInt(R4y)
            pR4x.X = CInt(R5x)
            pR4x.Y = CInt(R5y)
            pR5x.X = CInt(x1p)
            pR5x.Y = CInt(y1p)

            g.DrawLine(linepen, pLx, pR2x)
            g.DrawLine(linepen, pLx, pR4x)
            g.DrawLine(linepen, pLx, pR5x)

            Dim stringleng As Double = 10 * g.MeasureString(Title, Font).Width
            Dim stringlength As Double = g.MeasureString(Title, Font).Height

            If Lx <> x1p Then
                Dim Checking As Double
                Checking = (Ly - y1p) / (Lx - x1p)
                ' Beside placement covers slopes between -98.6 and 10, and placement above covers
                ' any slope of magnitude 10 or more. The later test wins where they overlap, so
                ' the text goes beside the tail end for slopes strictly between -10 and 10.
                If Checking < 10 And Checking > -98.6 Then
                    If Lx > x1p Then
                        x2p = x1p - linelength / 2 - stringleng * 2
                        y2p = y1p - stringlength / 2
                        x3p = x1p + stringleng
                        y3p = y1p + stringlength * 2
                    Else
                        ' Here the gap to the right is the full linelength, not half as in the
                        ' other overload.
                        x2p = x1p + linelength
                        y2p = y1p - stringlength / 2
                        x3p = x1p + stringleng
                        y3p = y1p + stringlength * 2
                    End If
                End If

                If Math.Abs(Checking) >= 10 Then
                    If Ly >= y1p Then
                        x2p = x1p - stringleng / 2
                        y2p = y1p - linelength / 2 - stringlength
                        x3p = x2p + stringleng
                        y3p = uly + stringlength * 2
                    Else
                        x2p = x1p - stringleng / 2
                        y2p = y1p - linelength / 2 - stringlength
                        x3p = x2p + stringleng
                        y3p = uly + stringlength * 2
                    End If
                End If

            End If

            ' Tails that are vertical to 3 decimals override the slope result exactly as in the
            ' other overload.
            If Math.Round(Lx, 3) = Math.Round(x1p, 3) Then
                If Ly >= y1p Then
                    x2p = x1p - stringleng / 2
                    y2p = y1p - linelength / 2 - stringlength
                    x3p = x2p + stringleng
                    y3p = uly + stringlength * 2
                Else
                    x2p = x1p - stringleng / 2
                    y2p = y1p + linelength / 2
                    x3p = x2p + stringleng
                    y3p = uly + stringlength * 2
                End If

            End If

            startPoint.X = x2p
            startPoint.Y = y2p
            endPoint.X = x3p
            endPoint.Y = y3p
            Dim linearGradientBrush As New LinearGradientBrush(startPoint, endPoint, linepen.Color, linepen.Color)
            g.DrawString(Title, Font, linearGradientBrush, New RectangleF(x2p, y2p, x3p, y3p))
            linearGradientBrush.Dispose()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Draws a leader from (x1, y1) outwards along angle, with the arrowhead at its far end, and
    ''' also appends each drawn segment to p. y is subtracted for a positive sine, so angle turns
    ''' counterclockwise on screen, unlike the DrawLeader overloads, which step back against angle.
    ''' A nonzero DistanceFromCenterLine adds a segment from L back toward (x1, y1) by that
    ''' distance.
    ''' </summary>
    Public Sub DrawLeaderFrom_AddToPath(ByRef g As Graphics, x1 As Double, y1 As Double, LeaderLenght As Double, angle As Double, linelength As Double,
                                   dimAddition As Double, Title As String, linepen As System.Drawing.Pen, ByRef Font As Drawing.Font,
                                   ByRef DistanceFromCenterLine As Double,
                                   ByRef p As Drawing2D.GraphicsPath)

        Dim Lx As Double
        Dim Ly As Double

        Dim pLx As System.Drawing.Point
        Dim pR1x As System.Drawing.Point
        Dim pR2x As System.Drawing.Point
        Dim pR3x As System.Drawing.Point
        Dim pR4x As System.Drawing.Point

        Dim startpoint As PointF
        Dim endpoint As PointF

        Dim dimadd As Double = linelength / 2

        Dim x1p As Double
        Dim y1p As Double
        Dim x2p As Double
        Dim y2p As Double

        Dim x3p As Double
        Dim y3p As Double

        Dim x4p As Double
        Dim y4p As Double
        Dim y42p As Double

        Dim ulx As Double
        Dim uly As Double
        Dim lrx As Double
        Dim lry As Double

        Try
            ' L is (x1, y1) moved dimAddition along angle. The tip x1p, y1p is LeaderLenght
            ' further the same way.
            Lx = x1 + dimAddition * Math.Cos(angle)
            Ly = y1 - dimAddition * Math.Sin(angle)

            x1p = Lx + LeaderLenght * Math.Cos(angle)
            y1p = Ly - LeaderLenght * Math.Sin(angle)

            ' The arrowhead arms run dimadd from the tip at angle plus and minus (PI / 2 + PI /
            ' 12), which is 105 degrees either side of the leader direction, so they lean back
            ' toward L.
            x2p = x1p + dimadd * Math.Cos(angle + Math.PI / 2 + Math.PI / 12)
            y2p = y1p - dimadd * Math.Sin(angle + Math.PI / 2 + Math.PI / 12)

            x3p = x1p + dimadd * Math.Cos(angle - Math.PI / 2 - Math.PI / 12)
            y3p = y1p - dimadd * Math.Sin(angle - Math.PI / 2 - Math.PI / 12)

            pR1x.X = CInt(x1p)
            pR1x.Y = CInt(y1p)
            pR2x.X = CInt(x2p)
            pR2x.Y = CInt(y2p)
            pR3x.X = CInt(x3p)
            pR3x.Y = CInt(y3p)
            pLx.X = CInt(Lx)
            pLx.Y = CInt(Ly)

            g.DrawLine(linepen, pR1x, pR2x)
            g.DrawLine(linepen, pR1x, pR3x)
            g.DrawLine(linepen, pR1x, pLx)

            ' The same three segments go into the caller's path p, so p matches what was drawn on
            ' g.
            p.AddLine(pR1x, pR2x)
            p.AddLine(pR1x, pR3x)
            p.AddLine(pR1x, pLx)

            If DistanceFromCenterLine <> 0 Then
                x4p = Lx - DistanceFromCenterLine * Math.Cos(angle)
                y4p = Ly + DistanceFromCenterLine * Math.Sin(angle)
                pR4x.X = CInt(x4p)
                pR4x.Y = CInt(y4p)
                g.DrawLine(linepen, pLx, pR4x)
                p.AddLine(pLx, pR4x)
            End If

            Dim stringLength As Double
            Dim stringHeight As Double = g.MeasureString(Title, Font).Height
            stringLength = 10 * g.MeasureString(Title, Font).Width

            ' SwapValues is called on both coordinate pairs before the text is placed. The
            ' branches below anchor the title at Lx, Ly and use x1p, y1p only in the slope and
            ' side tests.
            GeometryHelpers.SwapValues(x1p, Lx)
            GeometryHelpers.SwapValues(y1p, Ly)

            ' As in DrawLeader, slopes strictly between -0.5 and 0.5 put the title beside the
            ' anchor, and any steeper slope centres it above the anchor. The second test overrides
            ' the first where both hold.
            If x1p <> Lx Then 'Not Vertical line
                Dim Checking As Double

                Checking = (y1p - Ly) / (x1p - Lx)
                If Checking < 0.5 And Checking > -1 / (0.5) Then
                    If x1p > Lx Then
                        ulx = Lx - linelength / 2 - stringLength * 2
                        uly = Ly - stringHeight / 2
                        lrx = Lx + stringLength
                        lry = Ly + stringHeight * 2
                    Else
                        ulx = Lx + linelength / 2
                        uly = Ly - stringHeight / 2
                        lrx = Lx + stringLength
                        lry = Ly + stringHeight * 2
                    End If

                End If

                If Math.Abs(Checking) >= 0.5 Then
                    If y1p >= Ly Then
                        ulx = Lx - stringLength / 2
                        uly = Ly - dimadd - stringHeight
                        lrx = ulx + stringLength
                        lry = y42p + stringHeight * 2
                    Else
                        ulx = Lx - stringLength / 2
                        uly = Ly - dimadd - stringHeight
                        lrx = ulx + stringLength
                        lry = y42p + stringHeight * 2
                    End If
                End If
            End If

            ' X values that are equal after rounding are treated as vertical and override the
            ' slope result: the title goes dimadd above the anchor when y1p >= Ly, and dimadd
            ' below otherwise.
            If Math.Round(x1p, 3) = Math.Round(Lx, 3) Then
                If y1p >= Ly Then
                    ulx = Lx - stringLength / 2
                    uly = Ly - dimadd - stringHeight
                    lrx = ulx + stringLength
                    lry = y42p + stringHeight * 2
                Else
                    ulx = Lx - stringLength / 2
                    uly = Ly + dimadd
                    lrx = ulx + stringLength
                    lry = y42p + stringHeight * 2
                End If
            End If

            startpoint.X = ulx
            startpoint.Y = uly
            endpoint.X = lrx
            endpoint.Y = lry
            ' Drawn in linepen.Color. Exceptions anywhere above are swallowed, so part of the
            ' leader may already be on g and in p when drawing stops.
            Dim linearGradientBrush As New LinearGradientBrush(startpoint, endpoint, linepen.Color, linepen.Color)
            g.DrawString(Title, Font, linearGradientBrush, New RectangleF(ulx, uly, lrx, lry))
            linearGradientBrush.Dispose()
        Catch ex As Exception

        End Try
    End Sub

End Module
