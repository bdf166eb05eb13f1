Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    ''' <summary>
    ''' Dibuja un marcador en el gráfico
    ''' </summary>
    ''' <param name="g">Graphics</param>
    ''' <param name="Xmin">Limite minimo de X en el gráfico</param>
    ''' <param name="Ymin">Limite minimo de Y en el gráfico</param>
    ''' <param name="p">Configuración del marcador</param>
    Public Sub DrawMarkGR(ByRef g As Graphics, ByRef Xmin As Integer, ByRef Ymin As Integer, ByVal Xmarker As Integer,
                        ByVal Ymarker As Integer, ByRef p As SeriesStyle)

        ' Declaraciones
        Dim Width As Integer = p.MarkerSize
        Dim pn As New Pen(Color.Black)
        Dim b As New SolidBrush(Color.Empty)
        b.Color = p.BackColor
        pn.Width = BinaryResources.GetFloat(0)
        pn.DashStyle = DashStyle.Solid
        pn.Color = p.LineColor

        ' The shape is chosen by the style's LineWidth value: 1 cross, 2 diagonal cross, 3 square,
        ' 4 circle, 5 triangle and 0 nothing. Any other value also draws nothing because there is
        ' no Case Else. Xmin and Ymin are not read; only Xmarker and Ymarker place the marker.
        Select Case p.LineWidth
            Case 1 '-- Cruz
                ' Width divided by the resource divisor is a Double. Assigning it to an Integer
                ' rounds to the nearest pixel, with ties going to the even number, so odd widths
                ' can shift the box by a pixel. This offset gives the top-left corner of a
                ' Width-square box around the centre.
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                ' The background square is filled before the strokes so the cross stays visible on
                ' top of it.
                If p.UseBackColor Then g.FillRectangle(b, x1, Y1, Width, Width)
                Dim x2 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                ' One vertical and one horizontal stroke through the centre, each spanning the box
                ' from edge to edge.
                g.DrawLine(pn, Xmarker, Y1, Xmarker, y2)
                g.DrawLine(pn, x1, Ymarker, x2, Ymarker)

            Case 2 '-- Cruz diagonal
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                Dim x2 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                If p.UseBackColor Then g.FillRectangle(b, x1, Y1, Width, Width)
                ' The two diagonals of the box, each from one corner to the opposite one.
                g.DrawLine(pn, x1, Y1, x2, y2)
                g.DrawLine(pn, x1, y2, x2, Y1)

            Case 3 ' Rectangulo
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                If p.UseBackColor Then g.FillRectangle(b, x1, Y1, Width, Width)
                ' Fill and outline use the same box; the outline comes last so the fill does not
                ' cover it.
                g.DrawRectangle(pn, x1, Y1, Width, Width)

            Case 4
                'Círculo
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                ' The circle uses the square's bounding box, so it touches all four box edges.
                If p.UseBackColor Then g.FillEllipse(b, x1, Y1, Width, Width)
                g.DrawEllipse(pn, x1, Y1, Width, Width)
            Case 5
                'Triangulo
                Dim my As New GraphicsPath

                ' The apex sits straight above the centre on the box's top edge; the two base
                ' corners lie on the bottom edge, to the left and right.
                Dim x1 As Integer = Xmarker
                Dim y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                Dim x2 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                ' Any exception while building, filling or stroking the path is caught and
                ' discarded, so a failed triangle just leaves the marker undrawn without stopping
                ' the caller.
                Try
                    my.AddLine(x1, y1, x2, y2)

                    Dim x3 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                    Dim y3 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                    ' The three segments are the two slanted sides from the apex and the base
                    ' joining the lower corners.
                    my.AddLine(x1, y1, x3, y3)

                    my.AddLine(x2, y2, x3, y3)
                    If p.UseBackColor Then g.FillPath(b, my)
                    g.DrawPath(pn, my)

                Catch ex As Exception : ex.ToString() : End Try

            Case 0 'No se dibuja marcador
        End Select

    End Sub

    ''' <summary>
    ''' Dibuja un marcador en el gráfico
    ''' </summary>
    ''' <param name="g">Graphics</param>
    ''' <param name="Xmin">Limite minimo de X en el gráfico</param>
    ''' <param name="Ymin">Limite minimo de Y en el gráfico</param>
    ''' <param name="status">Tipo de marcador</param>
    ''' <param name="fill">UseBackColor</param>
    ''' <param name="Width">Ancho del marcador</param>
    Public Sub DrawSimpleMarkGR(ByRef g As Graphics, ByRef Xmin As Integer, ByRef Ymin As Integer, ByRef Xmarker As Integer, ByRef Ymarker As Integer,
                              ByRef status As Integer, ByRef fill As Boolean, ByRef Width As Integer)

        ' Declaraciones

        Dim pn As New Pen(Color.Black)
        ' This uses the same geometry as DrawMarkGR, but the colours are fixed instead of read
        ' from a SeriesStyle: a red fill when fill is True and an orange outline. The pen width
        ' comes from the same resource value.
        Dim b As New SolidBrush(Color.Empty)
        b.Color = Color.Red
        pn.Width = BinaryResources.GetFloat(0)
        pn.DashStyle = DashStyle.Solid
        pn.Color = Color.Orange


        ' status picks the shape with DrawMarkGR's numbering: 1 cross, 2 diagonal cross, 3 square,
        ' 4 circle, 5 triangle. 0 or any other value draws nothing.
        Select Case status
            Case 1 '-- Cruz
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                If fill Then g.FillRectangle(b, x1, Y1, Width, Width)
                Dim x2 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                g.DrawLine(pn, Xmarker, Y1, Xmarker, y2)
                g.DrawLine(pn, x1, Ymarker, x2, Ymarker)

            Case 2 '-- Cruz diagonal
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                Dim x2 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                If fill Then g.FillRectangle(b, x1, Y1, Width, Width)
                g.DrawLine(pn, x1, Y1, x2, y2)
                g.DrawLine(pn, x1, y2, x2, Y1)

            Case 3 ' Rectangulo
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                If fill Then g.FillRectangle(b, x1, Y1, Width, Width)
                g.DrawRectangle(pn, x1, Y1, Width, Width)

            Case 4
                'Círculo
                Dim x1 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim Y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                If fill Then g.FillEllipse(b, x1, Y1, Width, Width)
                g.DrawEllipse(pn, x1, Y1, Width, Width)
            Case 5
                'Triangulo
                Dim my As New GraphicsPath

                Dim x1 As Integer = Xmarker
                Dim y1 As Integer = Ymarker - Width / BinaryResources.GetDouble(11)
                Dim x2 As Integer = Xmarker - Width / BinaryResources.GetDouble(11)
                Dim y2 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                ' As in DrawMarkGR, path errors are swallowed and the triangle is simply not
                ' drawn.
                Try
                    my.AddLine(x1, y1, x2, y2)

                    Dim x3 As Integer = Xmarker + Width / BinaryResources.GetDouble(11)
                    Dim y3 As Integer = Ymarker + Width / BinaryResources.GetDouble(11)
                    my.AddLine(x1, y1, x3, y3)

                    my.AddLine(x2, y2, x3, y3)
                    If fill Then g.FillPath(b, my)
                    g.DrawPath(pn, my)

                Catch ex As Exception : ex.ToString() : End Try

            Case 0 'No se dibuja marcador
        End Select

    End Sub

    ''' <summary>
    ''' Dibuja la leyenda
    ''' </summary>
    ''' <param name="g">Graphics</param>
    ''' <param name="X">Posición X de la leyenda</param>
    ''' <param name="Y">Posición Y de la leyenda</param>
    ''' <param name="Xaxis">Variables de configuración del Eje X</param>
    ''' <param name="Yaxis">Variables de configuración del Eje Y</param>
    ''' <param name="scale">Variables de configuración del gráfico</param>
    ''' <param name="LegendSeries">Variables de configuración de los marcadores</param>
    Public Sub DrawLegendGR(ByRef g As Graphics, ByRef X As Integer, ByRef Y As Integer, ByVal Xaxis As Integer, ByVal Yaxis As Integer,
                            ByRef scale As GraphSettings, ByRef LegendSeries As SeriesStyle())

        ' Definición de variables
        Dim pn As New Pen(Color.Black)
        ' The stored scales are the starting point; they are replaced only when the flags below
        ' are set.
        Dim SCALEX As Double = scale.XScale
        Dim SCALEY As Double = scale.YScale
        Dim fn As New Font("Times New Roman", BinaryResources.GetFloat(5), FontStyle.Regular)
        Dim bl As New SolidBrush(Color.Black)
        Dim wb As New SolidBrush(Color.White)
        Dim serieUBound As Integer = LegendSeries.GetUpperBound(0)

        Dim i As Integer

        ' Redefinimos el escalado en X y Y
        If scale.ShowLegend Then
            ' Pixels per X unit are the width left after Xaxis and a resource margin m, divided by
            ' the X range. For example, X = 600, Xaxis = 50, Xmin 0 and Xmax 10 give (550 − m)/10.
            ' Writing the result back into the ByRef settings makes later drawing calls use it.
            ' Equal limits give an infinite Double scale, not an exception.
            SCALEX = (X - Xaxis - BinaryResources.GetInt(37)) / Math.Abs(scale.Xmax - scale.Xmin)
            scale.XScale = SCALEX
        End If
        If scale.ShowTicks Then
            ' With DrawCurve the scale is positive and uses the room between Yaxis and Y.
            ' Otherwise it is negative, so larger values get smaller screen Y and rise from Yaxis,
            ' since screen Y grows downward.
            If scale.DrawCurve Then SCALEY = (Y - Yaxis - BinaryResources.GetInt(54)) / Math.Abs(scale.Ymax - scale.Ymin) Else SCALEY = -(Yaxis - BinaryResources.GetInt(54)) / Math.Abs(scale.Ymax - scale.Ymin)
            scale.YScale = SCALEY
        End If

        Dim MaxLengthText As Integer = 0
        For i = 0 To serieUBound
            ' Box width is estimated from each title's character count times a per-character
            ' resource width, plus a fixed part for the sample line and markers. The text is not
            ' measured with the font.
            MaxLengthText = Math.Max(MaxLengthText, (LegendSeries(i).Title.Length * BinaryResources.GetInt(21) + BinaryResources.GetInt(76)))
        Next
        MaxLengthText = Math.Max(MaxLengthText, BinaryResources.GetInt(290))  'valor mínimo si los titulos son pequeños
        ' Height is one row per series plus padding. An empty array has an upper bound of −1,
        ' which gives zero rows and only the padding.
        Dim TotalHeight As Integer = (serieUBound + 1) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)

        Dim X_ini As Integer
        Dim Y_ini As Integer
        ' Only SelectedIndex 0 and 3 position the box. Any other value leaves X_ini and Y_ini at
        ' their Integer default of 0, which puts the legend at the Graphics origin.
        Select Case scale.SelectedIndex
            Case 0
                ' The box is right-aligned: its right edge ends a resource margin before Xaxis +
                ' X.
                X_ini = Xaxis + X - MaxLengthText - BinaryResources.GetInt(21)
                If scale.DrawCurve Then
                    Y_ini = Yaxis + BinaryResources.GetInt(290)
                Else
                    Y_ini = Y - Yaxis + BinaryResources.GetInt(21)
                End If
            Case 3
                X_ini = Xaxis + X - MaxLengthText - BinaryResources.GetInt(21)
                If scale.DrawCurve Then
                    ' Subtracting TotalHeight anchors case 3 by the box's bottom edge, while case
                    ' 0 anchors by its top edge. Both cases follow the Y orientation picked by
                    ' DrawCurve.
                    Y_ini = Y - BinaryResources.GetInt(290) - TotalHeight
                Else
                    Y_ini = Yaxis - TotalHeight - BinaryResources.GetInt(21)
                End If
        End Select

        pn.Width = BinaryResources.GetFloat(2)
        ' The white fill goes down first, then the outline, so whatever was drawn underneath is
        ' hidden inside the legend.
        g.FillRectangle(wb, X_ini, Y_ini, MaxLengthText, TotalHeight)
        g.DrawRectangle(pn, X_ini, Y_ini, MaxLengthText, TotalHeight)
        ' Each row has a sample line from Xactmark to Xacttext, a marker at each end, and the
        ' title just right of the second marker. The line and markers sit a resource offset below
        ' the row top so they line up with the text.
        Dim Xactmark As Integer = X_ini + BinaryResources.GetInt(16)
        Dim Yactmark As Integer = Y_ini + BinaryResources.GetInt(16)
        Dim Xacttext As Integer = X_ini + BinaryResources.GetInt(71)

        For i = 0 To serieUBound
            pn = LegendSeries(i).LinePen
            g.DrawLine(LegendSeries(i).LinePen, Xactmark, Yactmark + BinaryResources.GetInt(16), Xacttext, Yactmark + BinaryResources.GetInt(16))
            ' X and Y go into DrawMarkGR's unused Xmin/Ymin parameters. The marker's shape and
            ' colours come from the series style.
            DrawMarkGR(g, X, Y, Xactmark, Yactmark + BinaryResources.GetInt(16), LegendSeries(i))
            DrawMarkGR(g, X, Y, Xacttext, Yactmark + BinaryResources.GetInt(16), LegendSeries(i))
            g.DrawString(LegendSeries(i).Title, fn, bl, Xacttext + BinaryResources.GetInt(21), Yactmark)
            ' Rows advance by the same row height used for TotalHeight, so every row fits inside
            ' the box.
            Yactmark = Yactmark + BinaryResources.GetInt(26)
        Next


    End Sub

    ''' <summary>
    ''' This draws the same legend layout as DrawLegendGR, but with its top-left corner at (x_, y_).
    ''' It neither recomputes nor stores the graph scales. Its per-character width resource differs
    ''' from DrawLegendGR's, so the same titles can give a different box width.
    ''' </summary>
    Public Sub DrawLegendAtXYGR(ByRef g As Graphics, ByRef X As Integer, ByRef Y As Integer, ByVal Xaxis As Integer, ByVal Yaxis As Integer,
                                                     ByRef scale As GraphSettings, ByRef LegendSeries As SeriesStyle(), ByRef x_ As Integer, y_ As Integer)

        ' Definición de variables
        Dim pn As New Pen(Color.Black)
        Dim fn As New Font("Times New Roman", BinaryResources.GetFloat(5), FontStyle.Regular)
        Dim bl As New SolidBrush(Color.Black)
        Dim wb As New SolidBrush(Color.White)
        Dim serieUBound As Integer = LegendSeries.GetUpperBound(0)

        Dim i As Integer

        Dim MaxLengthText As Integer = 0
        For i = 0 To serieUBound
            MaxLengthText = Math.Max(MaxLengthText, (LegendSeries(i).Title.Length * BinaryResources.GetInt(17) + BinaryResources.GetInt(76)))
        Next
        MaxLengthText = Math.Max(MaxLengthText, BinaryResources.GetInt(290))  'valor mínimo si los titulos son pequeños
        Dim TotalHeight As Integer = (serieUBound + 1) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)

        Dim X_ini As Integer
        Dim Y_ini As Integer
        ' The position is used as given, with no clamping to the drawing surface.
        X_ini = x_
        Y_ini = y_

        pn.Width = BinaryResources.GetFloat(2)
        g.FillRectangle(wb, X_ini, Y_ini, MaxLengthText, TotalHeight)
        g.DrawRectangle(pn, X_ini, Y_ini, MaxLengthText, TotalHeight)
        Dim Xactmark As Integer = X_ini + BinaryResources.GetInt(16)
        Dim Yactmark As Integer = Y_ini + BinaryResources.GetInt(16)
        Dim Xacttext As Integer = X_ini + BinaryResources.GetInt(71)

        For i = 0 To serieUBound
            pn = LegendSeries(i).LinePen
            g.DrawLine(LegendSeries(i).LinePen, Xactmark, Yactmark + BinaryResources.GetInt(16), Xacttext, Yactmark + BinaryResources.GetInt(16))
            DrawMarkGR(g, X, Y, Xactmark, Yactmark + BinaryResources.GetInt(16), LegendSeries(i))
            DrawMarkGR(g, X, Y, Xacttext, Yactmark + BinaryResources.GetInt(16), LegendSeries(i))
            g.DrawString(LegendSeries(i).Title, fn, bl, Xacttext + BinaryResources.GetInt(21), Yactmark)
            Yactmark = Yactmark + BinaryResources.GetInt(26)
        Next


    End Sub

    ''' <summary>
    ''' Dibuja el eje X del gráfico
    ''' </summary>
    ''' <param name="g">Graphics</param>
    ''' <param name="X">Anchura de la gráfica</param>
    ''' <param name="Y">Altura de la gráfica</param>
    ''' <param name="Xaxis">Variable que almacena la posición del eje x-axis</param>
    ''' <param name="Yaxis">Variable que almacena la posición del eje y-axis</param>
    ''' <param name="scale">Variables de configuración de la gráfica</param>
    ''' <param name="fnnumbers">Variable que define la fuente de las escalas</param>
    ''' <param name="fntitle">Variable que define la fuente del título del eje</param>
    Public Sub DrawXAxisGR(ByRef g As Graphics, ByRef X As Integer, ByRef Y As Integer, ByVal Xaxis As Double, ByVal Yaxis As Integer,
                           ByRef scale As GraphSettings, ByRef fnnumbers As Font, ByRef fntitle As Font)

        Dim pn As Pen
        ' Redefinimos el escalado en X y Y
        Dim SCALEX As Double = scale.XScale
        Dim SCALEY As Double = scale.YScale
        Dim bl As New SolidBrush(Color.Black)
        ' This is the same scale recomputation as DrawLegendGR, with the X margin read from a
        ' different resource. The scales are stored back into the shared settings for the
        ' series-drawing routines that follow.
        If scale.ShowLegend Then
            SCALEX = (X - Xaxis - BinaryResources.GetDouble(359)) / Math.Abs(scale.Xmax - scale.Xmin)
            scale.XScale = SCALEX
        End If
        If scale.ShowTicks Then
            If scale.DrawCurve Then SCALEY = (Y - Yaxis - BinaryResources.GetInt(54)) / Math.Abs(scale.Ymax - scale.Ymin) Else SCALEY = -(Yaxis - BinaryResources.GetInt(54)) / Math.Abs(scale.Ymax - scale.Ymin)
            scale.YScale = SCALEY
        End If

        pn = scale.FramePen
        ' The axis, title and ticks are drawn only when ReverseXAxis is False. With a reversed
        ' axis this routine only updates the scales.
        If Not scale.ReverseXAxis Then
            Dim x1, x2, x3 As Integer
            Dim y1, y2, y3 As Integer

            x1 = CInt(Xaxis)
            y1 = Yaxis

            ' The axis end is the start plus the X range in pixels, rounded into an Integer.
            x2 = x1 + Math.Abs(scale.Xmax - scale.Xmin) * SCALEX
            y2 = Yaxis
            y3 = y2 + Math.Abs(scale.Ymax - scale.Ymin) * SCALEY
            x3 = x1 + Math.Abs(scale.Xmax - scale.Xmin) * SCALEX

            g.DrawLine(pn, x1, y1, x2, y2)
            ' The title is centred by taking the axis midpoint and shifting it left by the label
            ' length times a per-character resource. It is then offset vertically from the axis
            ' line.
            g.DrawString(scale.XLabel, fntitle, bl, CSng((x1 + x2) / BinaryResources.GetDouble(11) - scale.XLabel.Length * BinaryResources.GetInt(2)), y1 - BinaryResources.GetInt(37))
            Dim EndX As Integer = CInt(Xaxis)
            Dim EndY As Integer = Yaxis + scale.PlotWidth
            ' Minor ticks stop at PlotWidth divided by a resource value, while the grid lines at
            ' major steps run the full PlotWidth.
            Dim EndSmallTick As Integer = CInt(Yaxis + scale.PlotWidth / BinaryResources.GetDouble(11))
            Dim XvalueTick As String

            Dim xval As Double
            ' Major steps are MinValue apart starting at Xmin. MinValue must be positive: a zero
            ' Double step never ends the loop, and a negative one runs zero times when Xmax is
            ' larger.
            For xval = scale.Xmin To scale.Xmax Step scale.MinValue
                EndX = CInt(Xaxis + (xval - scale.Xmin) * SCALEX)
                ' ShowFill draws a full grid line at each major step. Tick labels appear when
                ' either ShowFill or ShowPoints is set.
                If scale.ShowFill Then g.DrawLine(pn, EndX, y1, EndX, EndY)
                If scale.ShowFill Or scale.ShowPoints Then
                    ' The value is rounded to a resource number of decimals and converted to a
                    ' String implicitly, which uses the current culture's number format.
                    XvalueTick = Math.Round(xval, BinaryResources.GetInt(3))
                    g.DrawString(XvalueTick, fnnumbers, bl, EndX - BinaryResources.GetInt(16), y1 - BinaryResources.GetInt(42))
                End If
                ' Minor ticks fill each gap after a major step except the last. They start one
                ' MaxValue after xval, are MaxValue apart, and stop one MaxValue before the next
                ' major step. For example, MinValue 10, MaxValue 2 and xval 0 give ticks at 2, 4,
                ' 6 and 8.
                If scale.AbsoluteLabels And (xval < scale.Xmax) Then
                    Dim xmin_small As Double = xval + scale.MaxValue
                    Dim xmax_small As Double = xval + scale.MinValue - scale.MaxValue
                    Dim Endsmall As Integer
                    For xsmall As Double = xmin_small To xmax_small Step scale.MaxValue
                        Endsmall = CInt(Xaxis + (xsmall - scale.Xmin) * SCALEX)
                        g.DrawLine(pn, Endsmall, y1, Endsmall, EndSmallTick)
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Dibuja una flecha desde el origen hasta el destino
    ''' </summary>
    Public Sub Draw_Arrow_FromToGR(ByRef G As Graphics, ByRef X As Integer, ByRef Y As Integer, ByRef xori As Double, ByRef yori As Double, ByRef xdest As Double, ByRef ydest As Double, ByRef textarrow As String, ByRef DrawText As Boolean, ByRef colour As Color, ByRef fn As Font)

        Dim pn As New Pen(colour)
        Dim x1, y1, x2, y2 As Integer
        Dim ArrowLength As Double = BinaryResources.GetDouble(60)
        Dim ang1, ang2 As Double
        Dim bl As New SolidBrush(Color.Black)

        ' Nothing is drawn when origin and destination coincide. The distance test squares the
        ' differences with Math.Pow using a resource exponent.
        If Math.Sqrt(Math.Pow(xori - xdest, BinaryResources.GetDouble(11)) + Math.Pow(yori - ydest, BinaryResources.GetDouble(11))) > 0 Then
            x1 = CInt(xori)
            y1 = CInt(yori)
            y2 = CInt(ydest)
            x2 = CInt(xdest)
            G.DrawLine(pn, x1, y1, x2, y2)

            ' Puntas de la flecha
            Dim angle As Double = GeometryHelpers.FindAnglefromX(xdest, ydest, xori, yori)
            ' The angle from FindAnglefromX (destination first, then origin) goes into Math.Cos
            ' and Math.Sin, which take radians. Each head stroke starts at the destination, is
            ' turned by plus or minus a fixed resource angle, and is ArrowLength long.
            ang1 = angle + BinaryResources.GetDouble(3399)
            Dim xa As Integer = CInt(xdest + ArrowLength * Math.Cos(ang1))
            Dim ya As Integer = CInt(ydest + ArrowLength * Math.Sin(ang1))
            ang2 = angle - BinaryResources.GetDouble(3399)
            Dim xb As Integer = CInt(xdest + ArrowLength * Math.Cos(ang2))
            Dim yb As Integer = CInt(ydest + ArrowLength * Math.Sin(ang2))
            G.DrawLine(pn, x2, y2, xa, ya)
            G.DrawLine(pn, x2, y2, xb, yb)

            If DrawText Then
                ' The optional text is placed beside the arrow's origin, not its tip.
                G.DrawString(textarrow, fn, bl, x1 + BinaryResources.GetInt(2), y1 - BinaryResources.GetInt(23))
            End If
        End If

    End Sub

    ''' <summary>
    ''' A partir de una pendiente y una ordenada en el origen calcula los puntos donde la linea corta los limites del gráfico
    ''' y dibuja la linea entre ellos para que se respeten los limites.
    ''' </summary>
    Public Sub DrawLineWithinGraphLimits(ByRef g As Graphics, ByRef X As Integer, ByRef Y As Integer, ByRef scaleMainAxis As GraphSettings, ByRef pendiente As Double, ByRef Intercept As Double, ByRef xorigin As Double, ByRef yorigin As Double, ByRef p As SeriesStyle)

        ' Edge crossings are collected in the order left, top, bottom, right. Bottom and right are
        ' tested only while fewer than two points exist, and a segment is drawn only when exactly
        ' two were found. For example, slope 1, intercept 0 and limits 0..10 on both axes give
        ' (0,0) at the left edge and (10,10) at the top; the remaining edges are skipped.
        Dim xcut1, xcut2 As Double
        Dim ycut As Object
        Dim Xcuts() As Double
        Dim Ycuts() As Double
        Dim n As Integer = -1

        ' Corte con el limite izquierdo
        ycut = pendiente * scaleMainAxis.Xmin + Intercept
        ' The tests are inclusive, so a line passing exactly through a corner can be counted on
        ' both edges that meet there, giving two equal points.
        If ycut <= scaleMainAxis.Ymax And ycut >= scaleMainAxis.Ymin Then
            n = n + 1
            ReDim Xcuts(n)
            ReDim Ycuts(n)
            Xcuts(n) = scaleMainAxis.Xmin
            Ycuts(n) = ycut
        End If

        ' Corte con el limite superior
        If pendiente <> 0 Then
            ' A zero slope never reaches the top or bottom edge, and skipping it avoids dividing
            ' by zero. Such a line is found only at the left and right edges.
            xcut1 = (scaleMainAxis.Ymax - Intercept) / pendiente
            If xcut1 >= scaleMainAxis.Xmin And xcut1 <= scaleMainAxis.Xmax Then
                n = n + 1
                ReDim Preserve Xcuts(n)
                ReDim Preserve Ycuts(n)
                Xcuts(n) = xcut1
                Ycuts(n) = scaleMainAxis.Ymax
            End If
        End If

        ' Corte con el limite inferior
        If pendiente <> 0 And n < 1 Then
            xcut2 = (scaleMainAxis.Ymin - Intercept) / pendiente
            If xcut2 >= scaleMainAxis.Xmin And xcut2 <= scaleMainAxis.Xmax Then
                n = n + 1
                ReDim Preserve Xcuts(n)
                ReDim Preserve Ycuts(n)
                Xcuts(n) = xcut2
                Ycuts(n) = scaleMainAxis.Ymin
            End If
        End If

        ' Corte con el limite derecho
        If n < 1 Then
            ycut = pendiente * scaleMainAxis.Xmax + Intercept
            If ycut <= scaleMainAxis.Ymax And ycut >= scaleMainAxis.Ymin Then
                n = n + 1
                ReDim Preserve Xcuts(n)
                ReDim Preserve Ycuts(n)
                Xcuts(n) = scaleMainAxis.Xmax
                Ycuts(n) = ycut
            End If
        End If

        If n = 1 Then
            ' Graph values map to pixels as the origin plus (value − minimum) times the stored
            ' scale. ReverseXAxis and DrawCurve are not consulted, and a negative YScale draws
            ' rising values upward.
            Dim x1 As Integer = CInt(xorigin + (Xcuts(0) - scaleMainAxis.Xmin) * scaleMainAxis.XScale)
            Dim x2 As Integer = CInt(xorigin + (Xcuts(1) - scaleMainAxis.Xmin) * scaleMainAxis.XScale)
            Dim y1 As Integer = CInt(yorigin + (Ycuts(0) - scaleMainAxis.Ymin) * scaleMainAxis.YScale)
            Dim y2 As Integer = CInt(yorigin + (Ycuts(1) - scaleMainAxis.Ymin) * scaleMainAxis.YScale)
            g.DrawLine(p.LinePen, x1, y1, x2, y2)
        End If

    End Sub

    ''' <summary>
    ''' X-value labels are written at three kinds of point: both ends of each pair of neighbours
    ''' with equal Y and different X, the largest and smallest X, and the last point. num is the
    ''' last index, so both arrays need num + 1 elements.
    ''' </summary>
    Public Sub DrawDataSeries_ChangeValsGR(ByRef g As Graphics, ByRef X As Integer, ByRef Y As Integer, ByVal Xaxis As Double, ByVal Yaxis As Double,
                                         ByRef p As SeriesStyle, ByRef s As GraphSettings, ByRef LegendXvalues() As Double, ByRef LegendYvalues() As Double, ByVal num As Integer, ByVal decimals As Integer)

        Dim i As Integer
        Dim x1, x2, y1, y2 As Integer
        Dim SCALEX As Double = s.XScale
        Dim SCALEY As Double = s.YScale
        Dim signX, signY As Integer
        Dim Xref, Yref As Double
        Dim txt1, txt2 As String
        Dim fn As New Font(TextDecoder.Decode("", 63521), BinaryResources.GetFloat(5), FontStyle.Regular)
        Dim bl As New SolidBrush(Color.Black)
        Dim offset, imax, imin, maxval, minval As Double

        ' Any error, including an index beyond the arrays, is caught by the outer Try and silently
        ' ends labelling. Labels already drawn remain.
        Try
            ' Redefinimos el escalado en X y Y
            If s.ShowGrid Then
                ' With ShowGrid the scales are refitted to the space after Xaxis and Yaxis. Unlike
                ' the axis routines, they are not stored back into s.
                SCALEX = (X - Xaxis - BinaryResources.GetDouble(359)) / Math.Abs(s.Xmax - s.Xmin)
                SCALEY = (Y - Yaxis - BinaryResources.GetDouble(87)) / Math.Abs(s.Ymax - s.Ymin)
            End If
            ' A reversed axis measures from Xmax with a negative sign, giving (Xmax − x)·SCALEX.
            ' For example, Xaxis 50, SCALEX 20, range 0..10 and x = 3 give 110 normally and 190
            ' reversed.
            If Not s.ReverseXAxis Then
                signX = 1
                Xref = s.Xmin
            Else
                signX = -1
                Xref = s.Xmax
            End If
            ' Y is mirrored the same way: with DrawCurve the offset is measured from Ymax.
            If Not s.DrawCurve Then
                signY = 1
                Yref = s.Ymin
            Else
                signY = -1
                Yref = s.Ymax
            End If
            x1 = CInt(Xaxis + (LegendXvalues(0) - Xref) * signX * SCALEX)
            y1 = CInt(Yaxis + (LegendYvalues(0) - Yref) * signY * SCALEY)

            ' Buscamos los valores maximo y minimo
            For i = 0 To num
                If LegendXvalues(i) > maxval Then
                    imax = i
                    maxval = LegendXvalues(i)
                End If
                If LegendXvalues(i) < minval Then
                    imin = i
                    minval = LegendXvalues(i)
                End If
            Next

            ' The body reads element i + 1, so the upper bound must stay below num.
            For i = 0 To num - BinaryResources.GetInt(3)
                ' For a flat step both X values are labelled. The two labels get different
                ' vertical resource offsets so they do not sit on top of each other.
                If (i <> imax And i <> imin) AndAlso (LegendYvalues(i) = LegendYvalues(i + 1) And LegendXvalues(i) <> LegendXvalues(i + 1)) Then
                    txt1 = CStr(Math.Round(LegendXvalues(i), decimals))
                    ' Labels for zero or negative values shift by their text length times a
                    ' per-character resource width. Positive values get a fixed resource offset
                    ' instead.
                    If LegendXvalues(i) <= 0 Then
                        offset = -txt1.Length * BinaryResources.GetInt(17)
                    ElseIf LegendXvalues(i) > 0 Then
                        offset = BinaryResources.GetDouble(85)
                    End If
                    x1 = CInt(Xaxis + (LegendXvalues(i) - Xref) * signX * SCALEX + offset)
                    y1 = CInt(Yaxis + (LegendYvalues(i) - Yref) * signY * SCALEY - BinaryResources.GetDouble(368))
                    g.DrawString(txt1, fn, bl, x1, y1)

                    txt2 = CStr(Math.Round(LegendXvalues(i + 1), decimals))
                    If LegendXvalues(i + 1) <= 0 Then
                        offset = -txt2.Length * BinaryResources.GetInt(17)
                    ElseIf LegendXvalues(i + 1) > 0 Then
                        offset = BinaryResources.GetDouble(85)
                    End If
                    x2 = CInt(Xaxis + (LegendXvalues(i + 1) - Xref) * signX * SCALEX + offset)
                    y2 = CInt(Yaxis + (LegendYvalues(i + 1) - Yref) * signY * SCALEY + BinaryResources.GetDouble(43))
                    g.DrawString(txt2, fn, bl, x2, y2)
                End If

                If i = imax And maxval <> 0 Then
                    txt1 = CStr(Math.Round(LegendXvalues(i), decimals))
                    If LegendXvalues(i) <= 0 Then
                        offset = -txt1.Length * BinaryResources.GetInt(17)
                    ElseIf LegendXvalues(i) > 0 Then
                        offset = BinaryResources.GetDouble(85)
                    End If
                    x1 = CInt(Xaxis + (LegendXvalues(i) - Xref) * signX * SCALEX + offset)
                    y1 = CInt(Yaxis + (LegendYvalues(i) - Yref) * signY * SCALEY - BinaryResources.GetDouble(368))
                    g.DrawString(txt1, fn, bl, x1, y1)
                End If

                If i = imin And minval <> 0 Then
                    txt1 = CStr(Math.Round(LegendXvalues(i), decimals))
                    If LegendXvalues(i) <= 0 Then
                        ' The minimum's label uses a different per-character resource for its
                        ' shift than the other labels.
                        offset = -txt1.Length * BinaryResources.GetInt(15)
                    ElseIf LegendXvalues(i) > 0 Then
                        offset = BinaryResources.GetDouble(85)
                    End If
                    x1 = CInt(Xaxis + (LegendXvalues(i) - Xref) * signX * SCALEX + offset)
                    y1 = CInt(Yaxis + (LegendYvalues(i) - Yref) * signY * SCALEY - BinaryResources.GetDouble(368))
                    g.DrawString(txt1, fn, bl, x1, y1)
                End If
            Next

            ' Ultimo valor de la serie
            Try
                ' The last point has its own Try, so a failure here leaves earlier labels intact.
                ' It can repeat a label already drawn for a step end or an extreme.
                i = num
                txt1 = CStr(Math.Round(LegendXvalues(i), decimals))
                If LegendXvalues(i) <= 0 Then
                    offset = -txt1.Length * BinaryResources.GetInt(17)
                ElseIf LegendXvalues(i) > 0 Then
                    offset = BinaryResources.GetDouble(85)
                End If
                x1 = CInt(Xaxis + (LegendXvalues(i) - Xref) * signX * SCALEX + offset)
                y1 = CInt(Yaxis + (LegendYvalues(i) - Yref) * signY * SCALEY - BinaryResources.GetDouble(368))
                g.DrawString(txt1, fn, bl, x1, y1)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A graph coordinate is turned into a pixel position using the same mirroring rules as the
    ''' series routines, plus the offsets Xgrap + X and Ygrap + Y. Text is then drawn rotated about
    ''' that point.
    ''' </summary>
    Public Sub DrawTextOnGraphCoordinates(ByRef g As Graphics, ByRef scaleMainAxis As GraphSettings, ByRef xtxt As Double, ByRef ytxt As Double,
                                          ByRef Xgrap As Integer, ByRef Ygrap As Integer, ByRef X As Integer, ByRef Y As Integer,
                                           ByRef Text As String, ByRef angle As Double, ByRef fn As Font)
        ' Find Xmarker, Ymarker for given coordinates
        Dim Xmarker, Ymarker As Double
        If Not scaleMainAxis.ReverseXAxis Then
            Xmarker = Xgrap + X + (xtxt - scaleMainAxis.Xmin) * scaleMainAxis.XScale
        Else
            Xmarker = Xgrap + X + (scaleMainAxis.Xmax - xtxt) * scaleMainAxis.XScale
        End If
        If scaleMainAxis.DrawCurve Then
            Ymarker = Ygrap + Y + (scaleMainAxis.Ymax - ytxt) * scaleMainAxis.YScale
        Else
            Ymarker = Ygrap + Y + (ytxt - scaleMainAxis.Ymin) * scaleMainAxis.YScale
        End If


        ' The angle is given in graph units, so the on-screen angle is atan(tan(angle)·YScale /
        ' XScale). For example, 45°, XScale 2 and YScale 1 give atan(0.5) ≈ 26.57°, which CInt
        ' rounds to 27.
        Dim disty As Double = Math.Tan(GeometryHelpers.ToRadians(angle)) * scaleMainAxis.YScale
        Dim distx As Double = 1 * scaleMainAxis.XScale
        Dim AngArc As Double = Math.Atan(disty / distx) * 180 / Math.PI
        RotateStringCentered(g, Text, CInt(AngArc), CInt(Xmarker), CInt(Ymarker), fn, False)


    End Sub


End Module
