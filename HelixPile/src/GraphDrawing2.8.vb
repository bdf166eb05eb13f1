' Draws annotation marks onto a GDI+ Graphics: leaders with a text label (DrawLeaderTo,
' DrawHalfLeader) and dimension lines with strokes at both ends and a value label (DrawDimension).
' Each routine turns its anchor points, angles and lengths into endpoints with cosine and sine and
' stores them in Point values. The drawing routines then stroke the segments, measure the label
' with MeasureString and choose a text box from the direction of the line. Most offsets,
' thresholds and divisors come from BinaryResources, and the dimension routines get their angle
' from GeometryHelpers.FindAnglefromX. One DrawDimension overload only rebuilds a caller-supplied
' GraphicsPath; the other two draw, place text and then reset the caller's pen, and every routine
' swallows exceptions in an empty Catch, so a failure silently stops drawing partway.
Partial Friend Module GraphDrawing2
    ''' <summary>
    ''' Draws a leader from the anchor (X, Y) outward along currentangle: a shaft from distance
    ''' scale1 to scale1 + alpha, two short angled strokes at its inner end, an optional extension
    ''' back from its outer end, and the label giatri near the outer end. Y is reduced by the sine
    ''' term, so a positive sine moves points toward smaller y. The caller's pen is used as passed
    ''' and not modified, and extend is ByRef but only read.
    ''' </summary>
    Public Sub DrawLeaderTo(ByRef g As System.Drawing.Graphics,
                        ByVal X As Double, ByVal Y As Double,
                        alpha As Double, currentangle As Double,
                         linelenght As Double, scale1 As Double,
                         giatri As String, blackPen As System.Drawing.Pen, ByRef sysFont As System.Drawing.Font, ByRef extend As Double)
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double
        Dim p0 As Point, p1 As Point, p2 As Point, p3 As Point, p4 As Point
        Dim xtemp2 As Double
        ' xtemp2 is linelenght divided by a stored divisor; it sets the length of the two short
        ' strokes at p0 and the vertical gap used when the label is placed for steep or vertical
        ' shafts.
        xtemp2 = linelenght / BinaryResources.GetDouble(11)
        Dim x5 As Double, y5 As Double
        Dim y6 As Double
        Dim x7 As Double, y7 As Double
        Dim start As System.Drawing.PointF = New System.Drawing.PointF()
        Dim last As System.Drawing.PointF = New System.Drawing.PointF()

        Try


            'tinh toann

            ' tinh toann

            x1 = X + (scale1 + alpha) * Math.Cos(currentangle)
            ' p1 (x1, y1) is the outer end at distance scale1 + alpha and p0 (x2, y2) the inner
            ' end at distance scale1, both on the ray from (X, Y). Example: X = 100, Y = 50,
            ' currentangle = 0, scale1 = 20, alpha = 30 gives p1 = (150, 50) and p0 = (120, 50).
            y1 = Y - (scale1 + alpha) * Math.Sin(currentangle)
            x2 = X + scale1 * Math.Cos(currentangle)
            y2 = Y - scale1 * Math.Sin(currentangle)
            ' p2 and p3 sit xtemp2 from p0 at currentangle plus and minus the same stored offset,
            ' so the two strokes drawn from p0 mirror each other about the shaft.
            x3 = x2 + (xtemp2) * Math.Cos(currentangle + BinaryResources.GetDouble(231))
            y3 = y2 - (xtemp2) * Math.Sin(currentangle + BinaryResources.GetDouble(231))
            x4 = x2 + (xtemp2) * Math.Cos(currentangle - BinaryResources.GetDouble(231))
            y4 = y2 - (xtemp2) * Math.Sin(currentangle - BinaryResources.GetDouble(231))

            ' end tinh toan

            p0.X = x2
            ' Assigning Doubles to Point fields converts them to integers, so every line end snaps
            ' to whole pixel coordinates.
            p0.Y = y2
            p2.X = x3
            p2.Y = y3
            p3.X = x4
            p3.Y = y4


            p1.X = x1
            p1.Y = y1

            ' The two short strokes are drawn first, then the shaft p0-p1, all with the caller's
            ' pen.
            g.DrawLine(blackPen, p0, p2)
            g.DrawLine(blackPen, p0, p3)
            g.DrawLine(blackPen, p0, p1)


            ' The extension is drawn only when extend differs from the stored comparison value; p4
            ' lies extend units from p1 back toward the anchor, so with the example above and
            ' extend = 10, p4 = (140, 50).
            If extend <> BinaryResources.GetDouble(8) Then
                p4.X = x1 - (extend * Math.Cos(currentangle))
                p4.Y = y1 + (extend * Math.Sin(currentangle))
                g.DrawLine(blackPen, p1, p4)
            End If

            ' leaderlenght is the measured text width times a stored factor and serves as the
            ' label box width; Height is the measured text height.
            Dim leaderlenght = BinaryResources.GetDouble(17) * g.MeasureString(giatri, sysFont).Width
            Dim Height As Double = g.MeasureString(giatri, sysFont).Height
            ' k is the slope from p1 to p0; the guard skips the division when the two x values are
            ' exactly equal, leaving that case to the rounded check further down.
            If x2 <> x1 Then
                Dim k As Double = (y2 - y1) / (x2 - x1)
                ' Inside the stored slope band the label goes beside the outer end: to the left of
                ' p1 when the shaft runs leftward (x2 > x1), otherwise starting linelenght to the
                ' right of p1.
                If k < BinaryResources.GetDouble(16) And k > BinaryResources.GetDouble(1686) Then
                    If x2 > x1 Then
                        x5 = x1 - (linelenght / BinaryResources.GetDouble(11)) - leaderlenght * BinaryResources.GetDouble(11)
                        y5 = y1 - (Height / BinaryResources.GetDouble(11))
                        x7 = x1 + leaderlenght
                        y7 = y1 + (Height * BinaryResources.GetDouble(11))
                    Else
                        x5 = x1 + linelenght
                        y5 = y1 - (Height / BinaryResources.GetDouble(11))
                        x7 = x1 + leaderlenght
                        y7 = y1 + (Height * BinaryResources.GetDouble(11))
                    End If
                End If
                ' For steep shafts the box is shifted left of p1 by leaderlenght over the divisor;
                ' when p0 is below or level with p1 (y2 >= y1) it moves up by Height plus a stored
                ' multiple of xtemp2, otherwise its top stays at y1.
                If Math.Abs(k) >= BinaryResources.GetDouble(16) Then
                    If y2 >= y1 Then
                        x5 = x1 - (leaderlenght / BinaryResources.GetDouble(11))
                        y5 = y1 - BinaryResources.GetDouble(8) * xtemp2 - (Height)
                        x7 = x5 + leaderlenght
                        y7 = y6 + (Height * BinaryResources.GetDouble(11))

                    Else
                        x5 = x1 - (leaderlenght / BinaryResources.GetDouble(11))
                        y5 = y1
                        x7 = x5 + leaderlenght
                        y7 = y6 + (Height * BinaryResources.GetDouble(11))
                    End If
                End If
            End If
            ' Rounding both x values to a stored number of digits treats nearly vertical shafts as
            ' vertical; this check runs after the slope cases and overwrites their result whenever
            ' it matches. The box goes above p1 by xtemp2 plus Height when p1 is above p0,
            ' otherwise its top sits xtemp2 below p1.
            If Math.Round(x2, BinaryResources.GetInt(3)) = Math.Round(x1, BinaryResources.GetInt(3)) Then
                If y2 >= y1 Then
                    x5 = x1 - (leaderlenght / BinaryResources.GetDouble(11))
                    y5 = y1 - (xtemp2) - (Height)
                    x7 = x5 + leaderlenght
                    y7 = y6 + (Height * BinaryResources.GetDouble(11))

                Else
                    x5 = x1 - (leaderlenght / BinaryResources.GetDouble(11))
                    y5 = y1 + xtemp2
                    x7 = x5 + leaderlenght
                    y7 = y6 + (Height * BinaryResources.GetDouble(11))

                End If
            End If

            ' Placement is done in Double and narrowed to Single only here; if no placement branch
            ' matched, x5 to y7 still hold the zero they were declared with.
            start.X = CSng(x5)
            start.Y = CSng(y5)
            last.X = CSng(x7)
            last.Y = CSng(y7)
            ' Both gradient colors are the pen's color, so the label is painted in one flat color;
            ' Using disposes the brush right after the single DrawString.
            Using linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(start, last, blackPen.Color, blackPen.Color)

            g.DrawString(giatri, sysFont, linearBrush, New System.Drawing.RectangleF(CSng(x5), CSng(y5), CSng(x7), CSng(y7))) 'x5 ngang,y5 dọc, x7 dài ngang,y7 dài dọc
            End Using

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Builds the same line-and-stroke geometry as the drawing overloads but only into gp: the path
    ''' is reset first, so after a normal return it holds only this call's lines, and nothing is
    ''' drawn on g and no label is placed. The caller owns gp and reads the figure from it after the
    ''' call; if an exception occurs, gp may hold only part of the figure.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As System.Drawing.Graphics,
                       ByVal X1 As Double, ByVal Y1 As Double,
                       ByVal X2 As Double, ByVal Y2 As Double,
                        ByVal xtemp2 As Integer, ByVal Rangle As Integer, ByVal giatri As String, ByVal dimTextColor As System.Drawing.Color,
                        ByRef sysFont As System.Drawing.Font, ByRef gp As Drawing2D.GraphicsPath)

        Dim x11 As Double, y11 As Double, x22 As Double, y22 As Double, x33 As Double, y33 As Double, x44 As Double, y44 As Double, x55 As Double, y55 As Double, x66 As Double, y66 As Double, x77 As Double, y77 As Double, x88 As Double, y88 As Double, x99 As Double, y99 As Double, x100 As Double, y100 As Double
        Dim p0 As Point, p1 As Point, p2 As Point, p3 As Point, p4 As Point, p5 As Point, p6 As Point, p7 As Point, p8 As Point, p9 As Point
        Try


            gp.Reset()

            Dim xtemp3 As Double
            ' xtemp2 is an Integer, but the / operator yields a Double, so no fraction is lost
            ' before the values are rounded into Points.
            xtemp3 = xtemp2 / BinaryResources.GetDouble(11)
            Dim angle As Double
            ' angle is the value FindAnglefromX returns for the second point taken first; every
            ' offset below is taken along angle or along angle plus a stored offset.
            angle = GeometryHelpers.FindAnglefromX(X2, Y2, X1, Y1)

            ' p0 and p1 are the measured points both moved Rangle along the same direction, so
            ' p0-p1 stays parallel to the measured segment and equal in length; a negative Rangle
            ' puts it on the opposite side.
            x11 = X1 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y11 = Y1 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x22 = X2 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y22 = Y2 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            ' At p0, p2 and p4 lie xtemp3 to either side along the offset direction, and p3 and p5
            ' each add a further xtemp3 along angle, giving two straight and two slanted strokes
            ' from p0.
            x33 = x11 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y33 = y11 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x44 = x11 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y44 = y11 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x55 = x33 + xtemp3 * Math.Cos(angle)
            y55 = y33 + xtemp3 * Math.Sin(angle)
            x66 = x44 + xtemp3 * Math.Cos(angle)
            y66 = y44 + xtemp3 * Math.Sin(angle)
            ' p1 gets the same construction, but p7 and p9 step back against angle, so the slanted
            ' strokes at the two ends lean opposite ways and mirror each other.
            x77 = x22 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y77 = y22 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x88 = x22 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y88 = y22 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            'drawn line

            x99 = x77 - xtemp3 * Math.Cos(angle)
            y99 = y77 - xtemp3 * Math.Sin(angle)
            x100 = x88 - xtemp3 * Math.Cos(angle)
            y100 = y88 - xtemp3 * Math.Sin(angle)

            p0.X = x11
            p0.Y = y11
            p1.X = x22
            p1.Y = y22
            p2.X = x33
            p2.Y = y33
            p3.X = x55
            p3.Y = y55
            p4.X = x44
            p4.Y = y44
            p5.X = x66
            p5.Y = y66
            p6.X = x77
            p6.Y = y77
            p7.X = x99
            p7.Y = y99
            p8.X = x88
            p8.Y = y88
            p9.X = x100
            p9.Y = y100


            ' GraphicsPath.AddLine joins each new line to the current figure's last point, so the
            ' order of these calls also decides the connecting segments in the path's outline.
            gp.AddLine(p0, p1)
            gp.AddLine(p0, p2)
            gp.AddLine(p0, p4)
            gp.AddLine(p0, p3)
            gp.AddLine(p0, p5)
            gp.AddLine(p1, p6)
            gp.AddLine(p1, p8)
            gp.AddLine(p1, p7)
            gp.AddLine(p1, p9)

            ' The last two calls retrace p9-p1 and p1-p0, so the figure ends back at p0.
            gp.AddLine(p9, p1)
            gp.AddLine(p1, p0)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a dimension: the line and end strokes from the path overload, stroked with blackPen,
    ''' then the value giatri beside the line, either as rotated text or in a box chosen by the
    ''' line's orientation, and finally the pen is reset. The two measured points and Rangle decide
    ''' where the text lands.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As System.Drawing.Graphics,
                       ByVal X1 As Double, ByVal Y1 As Double,
                       ByVal X2 As Double, ByVal Y2 As Double,
                        ByVal xtemp2 As Integer, ByVal Rangle As Integer, ByVal giatri As String, ByVal dimTextColor As System.Drawing.Color,
                        ByRef sysFont As System.Drawing.Font, ByRef blackPen As System.Drawing.Pen)

        Dim x11 As Double, y11 As Double, x22 As Double, y22 As Double, x33 As Double, y33 As Double, x44 As Double, y44 As Double, x55 As Double, y55 As Double, x66 As Double, y66 As Double, x77 As Double, y77 As Double, x88 As Double, y88 As Double, x99 As Double, y99 As Double, x100 As Double, y100 As Double
        Dim p0 As Point, p1 As Point, p2 As Point, p3 As Point, p4 As Point, p5 As Point, p6 As Point, p7 As Point, p8 As Point, p9 As Point
        Try

            Dim xtemp3 As Double
            xtemp3 = xtemp2 / BinaryResources.GetDouble(11)
            Dim angle As Double
            angle = GeometryHelpers.FindAnglefromX(X2, Y2, X1, Y1)

            ' Points are computed exactly as in the path overload: p0-p1 is the shifted dimension
            ' line and p2 to p9 are its end strokes.
            x11 = X1 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y11 = Y1 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x22 = X2 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y22 = Y2 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x33 = x11 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y33 = y11 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x44 = x11 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y44 = y11 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x55 = x33 + xtemp3 * Math.Cos(angle)
            y55 = y33 + xtemp3 * Math.Sin(angle)
            x66 = x44 + xtemp3 * Math.Cos(angle)
            y66 = y44 + xtemp3 * Math.Sin(angle)
            x77 = x22 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y77 = y22 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x88 = x22 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y88 = y22 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            'drawn line


            x99 = x77 - xtemp3 * Math.Cos(angle)
            y99 = y77 - xtemp3 * Math.Sin(angle)
            x100 = x88 - xtemp3 * Math.Cos(angle)
            y100 = y88 - xtemp3 * Math.Sin(angle)

            p0.X = x11
            p0.Y = y11
            p1.X = x22
            p1.Y = y22
            p2.X = x33
            p2.Y = y33
            p3.X = x55
            p3.Y = y55
            p4.X = x44
            p4.Y = y44
            p5.X = x66
            p5.Y = y66
            p6.X = x77
            p6.Y = y77
            p7.X = x99
            p7.Y = y99
            p8.X = x88
            p8.Y = y88
            p9.X = x100
            p9.Y = y100

            ' Nine strokes, each starting at p0 or p1, are drawn with the caller's pen before any
            ' text is measured.
            g.DrawLine(blackPen, p0, p1)
            g.DrawLine(blackPen, p0, p2)
            g.DrawLine(blackPen, p0, p4)
            g.DrawLine(blackPen, p0, p3)
            g.DrawLine(blackPen, p0, p5)
            g.DrawLine(blackPen, p1, p6)
            g.DrawLine(blackPen, p1, p8)
            g.DrawLine(blackPen, p1, p7)
            g.DrawLine(blackPen, p1, p9)

            Dim start As System.Drawing.PointF = New System.Drawing.PointF()
            Dim last As System.Drawing.PointF = New System.Drawing.PointF()

            ' leaderlenght starts as the measured width times a stored factor; only the first case
            ' below replaces it with the plain width.
            Dim leaderlenght = BinaryResources.GetDouble(17) * g.MeasureString(giatri, sysFont).Width
            Dim Height As Double = g.MeasureString(giatri, sysFont).Height

            Dim W, H, w1, h1 As Double

            Dim x, y As Double
            ' x and y combine the shifted endpoints p0 and p1 through a stored divisor; every
            ' label position below is taken relative to this point.
            x = (x11 + x22) / BinaryResources.GetDouble(11)
            y = (y11 + y22) / BinaryResources.GetDouble(11)
            ' And does not short-circuit, so both comparisons are evaluated. Here the box is
            ' vertically centred on y and placed by comparing Rangle with a stored limit: it ends
            ' just left of x when Rangle reaches the limit, otherwise it starts just right of x.
            If X1 = X2 And If(Y1 = Y2, 1, 0) = BinaryResources.GetInt(1) Then
                leaderlenght = g.MeasureString(giatri, sysFont).Width
                If Rangle >= BinaryResources.GetInt(1) Then
                    W = x - leaderlenght - xtemp2 / BinaryResources.GetDouble(11)
                    H = y - Height / BinaryResources.GetDouble(11)
                    w1 = x - xtemp2 / BinaryResources.GetDouble(11)

                    h1 = y + Height / BinaryResources.GetDouble(11)
                Else
                    W = x + xtemp2 / BinaryResources.GetDouble(11)
                    H = y - Height / BinaryResources.GetDouble(11)
                    w1 = x + xtemp2 / BinaryResources.GetDouble(11) + leaderlenght

                    h1 = y + Height / BinaryResources.GetDouble(11)
                End If

            ElseIf If(X2 = X1, 1, 0) = BinaryResources.GetInt(1) And If(Y1 = Y2, 1, 0) = BinaryResources.GetInt(1) Then
                ' The slope k and whether x11 lies right or left of X1 pick one of four boxes,
                ' each leaderlenght wide and Height tall and offset from (x, y) in both axes by
                ' xtemp2 over the divisor; if x11 equals X1 no inner case runs and the box stays
                ' unchanged.
                Dim k As Double = (Y2 - Y1) / (X2 - X1)
                If k > BinaryResources.GetDouble(8) Then
                    If x11 > X1 Then
                        W = x + xtemp2 / BinaryResources.GetDouble(11)
                        H = y - (xtemp2) / BinaryResources.GetDouble(11) - Height
                        w1 = W + leaderlenght

                        h1 = H + Height
                    ElseIf x11 < X1 Then
                        W = x - xtemp2 / BinaryResources.GetDouble(11) - leaderlenght
                        H = y + (xtemp2) / BinaryResources.GetDouble(11)
                        w1 = W + leaderlenght

                        h1 = H + Height
                    End If
                ElseIf k < BinaryResources.GetDouble(8) Then
                    If x11 > X1 Then
                        W = x + xtemp2 / BinaryResources.GetDouble(11)
                        H = y + (xtemp2) / BinaryResources.GetDouble(11)
                        w1 = W + leaderlenght

                        h1 = H + Height
                    ElseIf x11 < X1 Then
                        W = x - xtemp2 - leaderlenght
                        H = y - (xtemp2) / BinaryResources.GetDouble(11) - Height
                        w1 = W + leaderlenght

                        h1 = H + Height
                    End If
                End If
            End If
            ' For a horizontal line this block runs after the chain above and overwrites any box
            ' it set. When Rangle reaches the stored limit the box's top sits xtemp2 below y,
            ' otherwise its bottom sits xtemp2 over the divisor above y; both boxes end at x.
            ' Example: y = 40, xtemp2 = 6, Height = 12 in the first case gives H = 46 and h1 = 58.
            If Y1 = Y2 Then
                If Rangle >= BinaryResources.GetInt(1) Then
                    W = x - leaderlenght
                    H = y + xtemp2
                    w1 = W + leaderlenght

                    h1 = H + Height
                Else
                    W = x - leaderlenght
                    H = y - (xtemp2 / BinaryResources.GetDouble(11)) - Height
                    w1 = W + leaderlenght

                    h1 = H + Height
                End If
            End If

            ' start and last are the box corners and only orient the brush; since both gradient
            ' colors are dimTextColor, the text gets one flat color.
            start.X = CSng(W)
            start.Y = CSng(H)
            last.X = CSng(w1)
            last.Y = CSng(h1)
            Using linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(start, last, dimTextColor, dimTextColor)



            ' When sin(angle), rounded to a stored number of digits, differs from the stored
            ' value, the label is drawn rotated from a recomputed W and H and the box is ignored;
            ' otherwise the text is drawn level in the box.
            If Math.Round(Math.Sin(angle), BinaryResources.GetInt(3)) <> BinaryResources.GetDouble(8) Then
                W = x

                ' Both branches add the same amount, (xtemp2 over the divisor plus the text
                ' height) times sin(angle), so the sign of the sine alone decides which way the
                ' text start moves along x.
                If Math.Sin(angle) > BinaryResources.GetDouble(8) Then
                    W += (xtemp2) / BinaryResources.GetDouble(11) * Math.Sin(angle) + g.MeasureString(giatri, sysFont).Height * Math.Sin(angle)
                Else
                    W += (xtemp2) / BinaryResources.GetDouble(11) * Math.Sin(angle) + g.MeasureString(giatri, sysFont).Height * Math.Sin(angle)
                End If

                ' H moves the text start along y by the text width over a stored divisor times
                ' sin(angle). RotateString gets the angle multiplied and divided by two stored
                ' factors and receives no brush or color, so dimTextColor reaches only level
                ' labels.
                H = y - (g.MeasureString(giatri, sysFont).Width / BinaryResources.GetFloat(2)) * Math.Sin(angle)
                RotateString(g, giatri, angle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), W, H, sysFont)

            Else

                g.DrawString(giatri, sysFont, linearBrush, New System.Drawing.RectangleF(CSng(W), CSng(H), CSng(w1), CSng(h1))) 'x5 ngang,y5 dọc, x7 dài ngang,y7 dài dọc
            End If
            End Using
            ' The pen is a shared object, so the caller sees the new width and black color
            ' afterwards, but only when no exception skipped these lines.
            blackPen.Width = BinaryResources.GetFloat(0)
            blackPen.Color = Color.Black
        Catch
        End Try
    End Sub



    ''' <summary>
    ''' Same as the previous overload except for rotated labels, where lc changes the vertical
    ''' offset of the text start; lc is ByRef but only read.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As System.Drawing.Graphics,
                      ByVal X1 As Double, ByVal Y1 As Double,
                      ByVal X2 As Double, ByVal Y2 As Double,
                       ByVal xtemp2 As Integer, ByVal Rangle As Integer, ByVal giatri As String, ByVal dimTextColor As System.Drawing.Color,
                       ByRef sysFont As System.Drawing.Font, ByRef blackPen As System.Drawing.Pen, ByRef lc As Boolean)


        Dim x11 As Double, y11 As Double, x22 As Double, y22 As Double, x33 As Double, y33 As Double, x44 As Double, y44 As Double, x55 As Double, y55 As Double, x66 As Double, y66 As Double, x77 As Double, y77 As Double, x88 As Double, y88 As Double, x99 As Double, y99 As Double, x100 As Double, y100 As Double
        Dim p0 As Point, p1 As Point, p2 As Point, p3 As Point, p4 As Point, p5 As Point, p6 As Point, p7 As Point, p8 As Point, p9 As Point
        Try

            Dim xtemp3 As Double
            xtemp3 = xtemp2 / BinaryResources.GetDouble(11)
            Dim angle As Double
            angle = GeometryHelpers.FindAnglefromX(X2, Y2, X1, Y1)

            x11 = X1 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y11 = Y1 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x22 = X2 + Rangle * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y22 = Y2 + Rangle * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x33 = x11 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y33 = y11 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x44 = x11 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y44 = y11 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x55 = x33 + xtemp3 * Math.Cos(angle)
            y55 = y33 + xtemp3 * Math.Sin(angle)
            x66 = x44 + xtemp3 * Math.Cos(angle)
            y66 = y44 + xtemp3 * Math.Sin(angle)
            x77 = x22 + xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y77 = y22 + xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            x88 = x22 - xtemp3 * Math.Cos(BinaryResources.GetDouble(12) + angle)
            y88 = y22 - xtemp3 * Math.Sin(BinaryResources.GetDouble(12) + angle)
            'drawn line


            x99 = x77 - xtemp3 * Math.Cos(angle)
            y99 = y77 - xtemp3 * Math.Sin(angle)
            x100 = x88 - xtemp3 * Math.Cos(angle)
            y100 = y88 - xtemp3 * Math.Sin(angle)

            p0.X = x11
            p0.Y = y11
            p1.X = x22
            p1.Y = y22
            p2.X = x33
            p2.Y = y33
            p3.X = x55
            p3.Y = y55
            p4.X = x44
            p4.Y = y44
            p5.X = x66
            p5.Y = y66
            p6.X = x77
            p6.Y = y77
            p7.X = x99
            p7.Y = y99
            p8.X = x88
            p8.Y = y88
            p9.X = x100
            p9.Y = y100

            g.DrawLine(blackPen, p0, p1)
            g.DrawLine(blackPen, p0, p2)
            g.DrawLine(blackPen, p0, p4)
            g.DrawLine(blackPen, p0, p3)
            g.DrawLine(blackPen, p0, p5)
            g.DrawLine(blackPen, p1, p6)
            g.DrawLine(blackPen, p1, p8)
            g.DrawLine(blackPen, p1, p7)
            g.DrawLine(blackPen, p1, p9)

            Dim start As System.Drawing.PointF = New System.Drawing.PointF()
            Dim last As System.Drawing.PointF = New System.Drawing.PointF()

            Dim leaderlenght = BinaryResources.GetDouble(17) * g.MeasureString(giatri, sysFont).Width
            Dim Height As Double = g.MeasureString(giatri, sysFont).Height

            Dim W, H, w1, h1 As Double

            Dim x, y As Double
            x = (x11 + x22) / BinaryResources.GetDouble(11)
            y = (y11 + y22) / BinaryResources.GetDouble(11)
            ' Label box selection is identical to the overload without lc.
            If X1 = X2 And If(Y1 = Y2, 1, 0) = BinaryResources.GetInt(1) Then
                leaderlenght = g.MeasureString(giatri, sysFont).Width
                If Rangle >= BinaryResources.GetInt(1) Then
                    W = x - leaderlenght - xtemp2 / BinaryResources.GetDouble(11)
                    H = y - Height / BinaryResources.GetDouble(11)
                    w1 = x - xtemp2 / BinaryResources.GetDouble(11)

                    h1 = y + Height / BinaryResources.GetDouble(11)
                Else
                    W = x + xtemp2 / BinaryResources.GetDouble(11)
                    H = y - Height / BinaryResources.GetDouble(11)
                    w1 = x + xtemp2 / BinaryResources.GetDouble(11) + leaderlenght

                    h1 = y + Height / BinaryResources.GetDouble(11)
                End If

            ElseIf If(X2 = X1, 1, 0) = BinaryResources.GetInt(1) And If(Y1 = Y2, 1, 0) = BinaryResources.GetInt(1) Then
                Dim k As Double = (Y2 - Y1) / (X2 - X1)
                If k > BinaryResources.GetDouble(8) Then
                    If x11 > X1 Then
                        W = x + xtemp2 / BinaryResources.GetDouble(11)
                        H = y - (xtemp2) / BinaryResources.GetDouble(11) - Height
                        w1 = W + leaderlenght

                        h1 = H + Height
                    ElseIf x11 < X1 Then
                        W = x - xtemp2 / BinaryResources.GetDouble(11) - leaderlenght
                        H = y + (xtemp2) / BinaryResources.GetDouble(11)
                        w1 = W + leaderlenght

                        h1 = H + Height
                    End If
                ElseIf k < BinaryResources.GetDouble(8) Then
                    If x11 > X1 Then
                        W = x + xtemp2 / BinaryResources.GetDouble(11)
                        H = y + (xtemp2) / BinaryResources.GetDouble(11)
                        w1 = W + leaderlenght

                        h1 = H + Height
                    ElseIf x11 < X1 Then
                        W = x - xtemp2 - leaderlenght
                        H = y - (xtemp2) / BinaryResources.GetDouble(11) - Height
                        w1 = W + leaderlenght

                        h1 = H + Height
                    End If
                End If
            End If
            If Y1 = Y2 Then
                If Rangle >= BinaryResources.GetInt(1) Then
                    W = x - leaderlenght
                    H = y + xtemp2
                    w1 = W + leaderlenght

                    h1 = H + Height
                Else
                    W = x - leaderlenght
                    H = y - (xtemp2 / BinaryResources.GetDouble(11)) - Height
                    w1 = W + leaderlenght

                    h1 = H + Height
                End If
            End If

            start.X = CSng(W)
            start.Y = CSng(H)
            last.X = CSng(w1)
            last.Y = CSng(h1)
            Using linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(start, last, dimTextColor, dimTextColor)


            If Math.Round(Math.Sin(angle), BinaryResources.GetInt(3)) <> BinaryResources.GetDouble(8) Then
                W = x
                ' ilc keeps a stored starting value unless lc is True, in which case it is -1 and
                ' both terms scaled by ilc in the H formula change sign.
                Dim ilc As Integer = BinaryResources.GetInt(0)
                If lc = True Then
                    ilc = -1
                End If
                If Math.Sin(angle) > BinaryResources.GetDouble(8) Then
                    W += (xtemp2) / BinaryResources.GetDouble(11) * Math.Sin(angle) + g.MeasureString(giatri, sysFont).Height * Math.Sin(angle)
                Else
                    W += (xtemp2) / BinaryResources.GetDouble(11) * Math.Sin(angle) + g.MeasureString(giatri, sysFont).Height * Math.Sin(angle)
                End If

                ' Unlike the overload without lc, H adds a second term, the text height times
                ' cos(angle), and scales both terms by ilc. With lc True this gives H = y + width
                ' over the divisor times sin(angle) minus height times cos(angle).
                H = y - ilc * g.MeasureString(giatri, sysFont).Width / BinaryResources.GetFloat(2) * Math.Sin(angle) + ilc * g.MeasureString(giatri, sysFont).Height * Math.Cos(angle)
                RotateString(g, giatri, angle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), W, H, sysFont)

            Else

                g.DrawString(giatri, sysFont, linearBrush, New System.Drawing.RectangleF(CSng(W), CSng(H), CSng(w1), CSng(h1))) 'x5 ngang,y5 dọc, x7 dài ngang,y7 dài dọc
            End If
            End Using
            ' As in the other drawing overload, the caller's pen is reset only when the method
            ' gets this far without an exception.
            blackPen.Width = BinaryResources.GetFloat(0)
            blackPen.Color = Color.Black
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Draws a one-sided leader: p0 is scale1 from (X, Y) in the direction (-cos, -sin) of
    ''' currentangle, the shaft runs a further alpha the same way to p1, one slanted stroke at p0 is
    ''' chosen by _ltr, and the label giatri is placed near p1.
    ''' </summary>
    Public Sub DrawHalfLeader(ByRef g As System.Drawing.Graphics,
                         ByVal X As Double, ByVal Y As Double,
                         alpha As Double, currentangle As Double,
                         linelenght As Double, scale1 As Double,
                         giatri As String, blackPen As System.Drawing.Pen, ByRef sysFont As System.Drawing.Font, ByVal _ltr As Boolean)

        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, x4 As Double, y4 As Double
        Dim p0 As Point, p1 As Point, p2 As Point, p3 As Point, p4 As Point, p5 As Point
        Dim xtemp2 As Double
        xtemp2 = linelenght / BinaryResources.GetDouble(11)
        Dim x5 As Double, y5 As Double
        Dim x6 As Double, y6 As Double
        Dim x7 As Double, y7 As Double
        Dim x8 As Double, y8 As Double
        Dim y9 As Double
        Dim start As System.Drawing.PointF = New System.Drawing.PointF()
        Dim last As System.Drawing.PointF = New System.Drawing.PointF()

        Try


            ' Example: X = 100, Y = 50, currentangle = 0, scale1 = 20, alpha = 30 gives p0 = (80,
            ' 50) and, from the lines below, p1 = (50, 50).
            x1 = X - (scale1) * Math.Cos(currentangle)
            y1 = Y - scale1 * Math.Sin(currentangle)
            ' p2 and p4 sit xtemp2 on either side of p0 along a stored offset minus currentangle,
            ' with the y term negated; p3 and p5 then step back xtemp2 along currentangle from
            ' each of them.
            x2 = x1 + xtemp2 * Math.Cos(BinaryResources.GetDouble(12) - currentangle)
            y2 = y1 - xtemp2 * Math.Sin(BinaryResources.GetDouble(12) - currentangle)

            x3 = x1 - (xtemp2) * Math.Cos(BinaryResources.GetDouble(12) - currentangle)
            y3 = y1 + (xtemp2) * Math.Sin(BinaryResources.GetDouble(12) - currentangle)

            x4 = x2 - xtemp2 * Math.Cos(currentangle)
            y4 = y2 - xtemp2 * Math.Sin(currentangle)

            x8 = x3 - xtemp2 * Math.Cos(currentangle)
            y8 = y3 - xtemp2 * Math.Sin(currentangle)

            ' p1 (x6, y6) is the far end of the shaft, alpha beyond p0 in the same backward
            ' direction.
            x6 = x1 - alpha * Math.Cos(currentangle)
            y6 = y1 - alpha * Math.Sin(currentangle)
            p0.X = x1
            p0.Y = y1
            p2.X = x2
            p2.Y = y2
            p3.X = x4
            p3.Y = y4


            p4.X = x3
            p4.Y = y3

            p5.X = x8
            p5.Y = y8

            p1.X = x6
            p1.Y = y6

            ' _ltr picks one of the two slanted strokes, p0-p3 when True and p0-p5 when False; the
            ' straight strokes to p2 and p4 are not drawn.
            If _ltr = True Then
                g.DrawLine(blackPen, p0, p3)
            End If
            If _ltr = False Then
                g.DrawLine(blackPen, p0, p5)

            End If


            g.DrawLine(blackPen, p0, p1)


            Dim leaderlenght = BinaryResources.GetDouble(17) * g.MeasureString(giatri, sysFont).Width
            Dim Height As Double = g.MeasureString(giatri, sysFont).Height
            ' Placement follows the scheme of DrawLeaderTo but measures the slope from p0 to p1
            ' and uses its own stored limits. Inside the band the box goes left of p1 when the
            ' shaft runs leftward (x1 > x6), otherwise it starts linelenght over the divisor to
            ' the right of p1.
            If x1 <> x6 Then
                Dim k As Double = (y6 - y1) / (x6 - x1)
                If k < BinaryResources.GetDouble(9) And k > BinaryResources.GetDouble(3) Then
                    If x1 > x6 Then
                        x5 = x6 - (linelenght / BinaryResources.GetDouble(11)) - leaderlenght * BinaryResources.GetDouble(11)
                        y5 = y6 - (Height / BinaryResources.GetDouble(11))
                        x7 = x6 + leaderlenght
                        y7 = y6 + (Height * BinaryResources.GetDouble(11))
                    Else
                        x5 = x6 + linelenght / BinaryResources.GetDouble(11)
                        y5 = y6 - (Height / BinaryResources.GetDouble(11))
                        x7 = x6 + leaderlenght
                        y7 = y6 + (Height * BinaryResources.GetDouble(11))
                    End If
                End If
                ' Steep shafts put the box left of p1 by leaderlenght over the divisor: above p1
                ' by xtemp2 plus Height when p1 is above or level with p0, otherwise with its top
                ' xtemp2 below p1.
                If Math.Abs(k) >= BinaryResources.GetDouble(9) Then
                    If y1 >= y6 Then
                        x5 = x6 - (leaderlenght / BinaryResources.GetDouble(11))
                        y5 = y6 - xtemp2 - (Height)

                        x7 = x5 + leaderlenght
                        y7 = y9 + (Height * BinaryResources.GetDouble(11))
                    Else
                        x5 = x6 - (leaderlenght / BinaryResources.GetDouble(11))
                        y5 = y6 + xtemp2
                        x7 = x5 + leaderlenght
                        y7 = y9 + (Height * BinaryResources.GetDouble(11))

                    End If
                End If
            End If
            ' This rounded check runs last and overrides the slope result for shafts that are
            ' vertical to the stored precision, using the same above-or-below rule.
            If Math.Round(x1, BinaryResources.GetInt(3)) = Math.Round(x6, BinaryResources.GetInt(3)) Then
                If y1 >= y6 Then
                    x5 = x6 - (leaderlenght / BinaryResources.GetDouble(11))
                    y5 = y6 - xtemp2 - (Height)
                    x7 = x5 + leaderlenght
                    y7 = y9 + (Height * BinaryResources.GetDouble(11))
                Else
                    x5 = x6 - (leaderlenght / BinaryResources.GetDouble(11))
                    y5 = y6 + xtemp2
                    x7 = x5 + leaderlenght
                    y7 = y9 + (Height * BinaryResources.GetDouble(11))

                End If
            End If
            ' Narrowed to Single for GDI+; coordinates no branch set are still zero from their
            ' declarations.
            start.X = CSng(x5)
            start.Y = CSng(y5)
            last.X = CSng(x7)
            last.Y = CSng(y7)
            ' The brush uses the pen's color at both ends and is disposed after the one
            ' DrawString.
            Using linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(start, last, blackPen.Color, blackPen.Color)

            g.DrawString(giatri, sysFont, linearBrush, New System.Drawing.RectangleF(CSng(x5), CSng(y5), CSng(x7), CSng(y7))) 'x5 ngang,y5 dọc, x7 dài ngang,y7 dài dọc
            End Using

        Catch
        End Try
    End Sub

End Module
