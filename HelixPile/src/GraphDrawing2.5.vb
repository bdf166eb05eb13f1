' Draws graph axes onto a GDI+ Graphics surface: two horizontal axis variants, a vertical axis in
' two orientations, and straight arrows with optional captions. The axis routines read ranges,
' pixel scales, tick steps and display flags from a GraphSettings passed ByRef, and they also
' write back to it. When tick labels would overlap they widen the major and minor steps, extend
' Xmax or Ymax by a partial step, and may refit the scale and CustomPosition.X, so anything drawn
' afterwards sees the adjusted settings and a second call starts from the widened steps. When an
' axis is drawn, the order is axis line, then title (failures swallowed so ticks still render),
' then gridlines, tick labels and minor ticks for each major step. Layout offsets, factors and
' thresholds come from BinaryResources, and the arrow routines build their heads from an angle
' returned by GeometryHelpers.FindAnglefromX.
Partial Module GraphDrawing2
    ''' <summary>
    ''' x0 is the pixel x of z.Xmin and y0 the pixel row of the axis; numDecimals rounds tick
    ''' labels, and x0LabelsOnly switches to a tick loop without the first and last major positions.
    ''' </summary>
    Public Sub DrawXAxis(ByRef g As Graphics, ByVal x0 As Double, ByVal y0 As Integer, ByRef z As GraphSettings, ByRef FontSmall As Font, ByRef FontSmallBold As Font, Optional ByVal numDecimals As Integer = 2, Optional ByVal x0LabelsOnly As Boolean = False)

        ' CInt throws on NaN, and every pixel position below is derived from XScale, so a NaN
        ' scale exits before anything is drawn or z is touched.
        If Double.IsNaN(z.XScale) Then Exit Sub

        ' Assigning the Double results below to these Integer variables is an implicit narrowing
        ' that rounds to the nearest integer, with .5 going to the even neighbour.
        Dim x1, xs0, xs01, xs1, offsetMinor, y1, y2, k, pixelsBetweeLabels, pixelsBetweeLabelsY As Integer
        Dim DevScaleX, DevScaleY As Double
        Dim inc, inc1, inc2 As Double
        Dim s As String
        Dim dx As New SolidBrush(Color.Black)
        Dim myPen As Pen = z.FramePen
        DevScaleX = z.XScale
        DevScaleY = z.YScale

        ' With ReverseXAxis set, this routine draws nothing and leaves z unchanged.
        If Not z.ReverseXAxis Then
            ' -- Draw axis line --
            x1 = x0
            y1 = y0
            ' xs0 is the pixel x of Xmax: x0 50, Xmin 0, Xmax 10 and XScale 20 give 250, so the
            ' line runs from (50, y0) to (250, y0); Abs keeps a reversed range extending to the
            ' right.
            xs0 = x1 + Math.Abs(z.Xmax - z.Xmin) * DevScaleX
            xs1 = y0
            y2 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs01 = x1 + Math.Abs(z.Xmax - z.Xmin) * DevScaleX
            g.DrawLine(myPen, x1, y1, xs0, xs1)

            ' -- Draw Label --
            Dim strLabel As String
            Dim pixelSpanX, maximumLengthOfText As Integer
            Dim stringWidth, Height As Integer
            ' The axis length in pixels (200 in that example) decides whether the title fits, and
            ' it is reused later to refit XScale.
            pixelSpanX = xs0 - x1

            Try
                ' Both measurements use the bold font, although the title is drawn with FontSmall,
                ' so the fit test compares the bold width.
                stringWidth = CInt(g.MeasureString(z.XLabel, FontSmallBold).Width)
                Height = CInt(g.MeasureString(z.XLabel, FontSmallBold).Height)
                ' A title wider than the axis takes this path: underscores become "=", and a
                ' further resource constant is added to the vertical offset; the inner Try
                ' swallows its own failures.
                If stringWidth > pixelSpanX Then
                    Try
                        ' - Try replacing underscore for subscript -
                        strLabel = z.XLabel
                        strLabel = strLabel.Replace("_", "=")

                        g.DrawString(strLabel,
                                           FontSmall,
                                           dx,
                                           (x1 + xs0) / BinaryResources.GetDouble(11) - g.MeasureString(strLabel, FontSmall).Width / BinaryResources.GetFloat(2),
                                           y0 - Height * BinaryResources.GetInt(2) - Height / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15))
                    Catch ex As Exception
                    End Try
                Else
                    ' - New: Label placed denending on y0 value vs scale
                    g.DrawString(z.XLabel,
                                       FontSmall,
                                       dx,
                                       (x1 + xs0) / BinaryResources.GetDouble(11) - g.MeasureString(z.XLabel, FontSmall).Width / BinaryResources.GetFloat(2),
                                       y0 - BinaryResources.GetInt(3) * Height - Height / BinaryResources.GetDouble(11))
                End If
            Catch ex As Exception

            End Try

            ' -- Graduations --
            x1 = x0
            y1 = y0
            ' Gridlines run from y0 to y0 + PlotWidth, and minor ticks stop at offsetMinor, a
            ' resource-scaled share of that distance.
            xs1 = y0 + z.PlotWidth
            offsetMinor = y0 + z.PlotWidth / BinaryResources.GetDouble(11)
            Dim stringLengthXmin, stringLengthXmax As Integer
            ' The wider of the Xmin and Xmax strings is used as the width of every tick label when
            ' testing for collisions.
            stringLengthXmin = CInt(g.MeasureString(z.Xmin.ToString, FontSmallBold).Width)
            stringLengthXmax = CInt(g.MeasureString(z.Xmax.ToString, FontSmallBold).Width)

            maximumLengthOfText = Math.Max(stringLengthXmin, stringLengthXmax)

            ' Check if distance is too close to draw label. If yes increase x.
            pixelsBetweeLabels = Math.Abs(z.MinValue * DevScaleX)
            pixelsBetweeLabelsY = Math.Abs(z.Offset * DevScaleX)
            k = BinaryResources.GetInt(1)
            ' The fit test comes first, so labels that already fit leave the steps and k
            ' unchanged. Each failed test multiplies the gap and both steps by resource factors
            ' and advances k. MinValue and MaxValue share one factor, so the number of minor ticks
            ' per major step stays the same. The loop also stops when k reaches its resource
            ' limit, even if labels still collide.
            Do
                If maximumLengthOfText <= pixelsBetweeLabels Then
                    Exit Do
                End If
                pixelsBetweeLabels *= BinaryResources.GetInt(3)
                z.MinValue *= BinaryResources.GetDouble(11)
                z.MaxValue *= BinaryResources.GetDouble(11)
                k += BinaryResources.GetInt(0)
            Loop While k < BinaryResources.GetInt(2)
            ' Xmax is extended by the fractional part of range / MinValue times MinValue: Xmin 0,
            ' Xmax 10, MinValue 3 give 3.33, fraction 0.33, so Xmax becomes 11. A range that is a
            ' whole number of steps is left as is. MinValue must be nonzero, here and as the For
            ' step below.
            z.Xmax = (Math.Abs((z.Xmax - z.Xmin) / z.MinValue) - Int((z.Xmax - z.Xmin) / z.MinValue)) * z.MinValue + z.Xmax

            ' - If x changed, changed the Scale factor (Might change if one of the distances changed) -----
            If k > BinaryResources.GetInt(1) Then
                z.XScale = pixelSpanX / (z.Xmax - z.Xmin)
                ' CustomPosition.X becomes x0 plus |Xmin| at the new scale, e.g. x0 50, Xmin -2,
                ' XScale 20 gives 90.
                If z.HasCustomPosition Then z.CustomPosition.X = CInt(x0 + Math.Abs(z.Xmin) * z.XScale)
                ' The tick loops read this local copy, not z.XScale, so it must be refreshed
                ' together with the refit.
                DevScaleX = z.XScale
            End If
            ' Tick labels are offset from y0 by this height: the bold Xmax string's height plus a
            ' resource padding.
            Height = CInt(g.MeasureString(z.Xmax.ToString, FontSmallBold).Height + BinaryResources.GetFloat(0))

            ' -------------------------------------------------------------------------------------------------
            If Not x0LabelsOnly Then
                ' - Horizontal labels and Graduations. XminPlus. Labels and grad in an out, and vertical gridlines
                For scX = z.Xmin To z.Xmax Step z.MinValue
                    ' This is the same mapping as the axis line: the offset from Xmin times the
                    ' scale, plus x0, so Xmin lands on x0.
                    x1 = CInt(x0 + (scX - z.Xmin) * DevScaleX)

                    If z.ShowFill Then
                        g.DrawLine(myPen, x1, y0, x1, xs1)
                    End If

                    ' Labels appear if either ShowFill or ShowPoints is set, rounded to
                    ' numDecimals, so 0.30000000000000004 prints as 0.3 with the default.
                    If z.ShowFill Or z.ShowPoints Then
                        s = CStr(Math.Round(scX, numDecimals))
                        g.DrawString(s,
                             FontSmallBold,
                             dx,
                             x1 - BinaryResources.GetInt(16),
                             y0 - Height)
                    End If
                    ' The last major position gets no minor ticks, so none are drawn past Xmax.
                    If z.AbsoluteLabels And (scX < z.Xmax) Then
                        ' Minor ticks fill the inside of one major step: MinValue 1 and MaxValue
                        ' 0.25 give marks at scX + 0.25, 0.5 and 0.75, with neither major position
                        ' repeated; MaxValue must be nonzero.
                        For j = scX + z.MaxValue To scX + z.MinValue - z.MaxValue Step z.MaxValue
                            x1 = CInt(x0 + (j - z.Xmin) * DevScaleX)
                            g.DrawLine(myPen, x1, y0, x1, offsetMinor)
                        Next j
                    End If
                Next scX
                ' - Draw X axis ------------------------------------------------------------------------------------------------------------------------
            Else
                ' - Horizontal labels and Graduations. XminPlus. Labels and grad in an out, and vertical gridlines
                inc1 = z.Xmin + z.MinValue
                inc2 = z.Xmax - z.MinValue
                inc = z.MinValue
                For scX = inc1 To inc2 Step inc
                    x1 = CInt(x0 + (scX - z.Xmin) * DevScaleX)
                    If z.ShowFill Then
                        g.DrawLine(myPen, x1, y0, x1, xs1)
                    End If
                    If z.ShowFill Or z.ShowPoints Then
                        s = CStr(Math.Round(scX, numDecimals))
                        g.DrawString(s,
                                     FontSmallBold,
                                     dx,
                                     x1 - BinaryResources.GetInt(16),
                             y0 - Height)
                    End If
                    If z.AbsoluteLabels And (scX < z.Xmax) Then
                        For j = scX + z.MaxValue To scX + z.MinValue - z.MaxValue Step z.MaxValue
                            x1 = CInt(x0 + (j - z.Xmin) * DevScaleX)
                            g.DrawLine(myPen, x1, y0, x1, offsetMinor)
                        Next j
                    End If
                Next
            End If
            ' The base line is redrawn from x0 to the last x1 set in the loop. The final major
            ' position skips the minor-tick loop, so x1 is normally that tick's x. If the loop
            ' never ran, x1 is still x0 and the line has zero length.
            g.DrawLine(myPen, CInt(x0), y0, x1, y0)

        End If

    End Sub
    ''' <summary>
    ''' Draws a vertical axis at x0 from y0 to y0 plus the Y range in pixels, with a rotated title,
    ''' horizontal gridlines, tick labels and minor ticks. DrawCurve picks the orientation: when
    ''' set, Ymax lands at y0; otherwise Ymin does. Like DrawXAxis, it widens z.Offset and
    ''' z.Spacing, extends z.Ymax and may refit z.YScale.
    ''' </summary>
    Public Sub DrawYAxis(ByRef g As Graphics, ByVal x0 As Double, ByVal y0 As Integer, ByRef z As GraphSettings, ByRef FontSmall As Font, ByRef FontSmallBold As Font, ByVal numDecimals As Integer)

        ' -- Graduations --
        Dim DevScaleY As Double
        DevScaleY = z.YScale
        Dim x1, x2, xs11, xs12, offsetMinor, y1, y2, pixelsBetweeLabels As Integer
        Dim j As Double
        Dim angleText As Double
        Dim maxLenghtText, maxLenghtText1, maxLenghtText2 As Integer
        Dim myPen As Pen = z.FramePen
        Dim dy As New SolidBrush(Color.Black)

        ' -------------------------------------------------------------------------------------------------
        If z.DrawCurve Then
            ' - (Flip) - Y axis
            x1 = x0
            y1 = y0
            x2 = x0
            ' y2 is the far end of the axis: y0 40, a range of 5 and YScale 30 give 190, so
            ' pixelSpanY is 150.
            y2 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs11 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs12 = x0
            g.DrawLine(myPen, x1, y1, x2, y2)
            Dim pixelSpanY As Double
            pixelSpanY = y2 - y1 ' Pixels between Ymax Ymin
            Dim txt As String

            ' - Label
            Dim stringWidthY As Integer
            Dim xpo, ypo As Integer
            Try
                stringWidthY = CInt(g.MeasureString(z.YLabel, FontSmallBold).Width)
                ' DrawRotatedText gets a resource angle and a position derived from x0, both axis
                ' endpoints and the title's FontSmall width; any failure is swallowed so the
                ' graduations are still drawn.
                angleText = BinaryResources.GetDouble(12)
                xpo = CInt(x0 - BinaryResources.GetDouble(97))
                ypo = CInt(BinaryResources.GetDouble(17) * (y2 + y1) - g.MeasureString(z.YLabel, FontSmall).Width / BinaryResources.GetFloat(2))
                DrawRotatedText(g, z.YLabel, angleText, xpo, ypo, FontSmall, dy)

            Catch ex As Exception

            End Try

            ' - Graduations
            x1 = x0
            y1 = y0
            ' x2 is the far end of each horizontal gridline, and offsetMinor ends minor ticks at a
            ' resource-scaled share of the same length.
            x2 = x0 + z.PlotHeight
            offsetMinor = x0 + z.PlotHeight / BinaryResources.GetDouble(11)
            ' Y tick labels stack vertically, so collisions are judged by text height instead of
            ' width.
            maxLenghtText1 = CInt(g.MeasureString(z.Ymin.ToString, FontSmallBold).Height)
            maxLenghtText2 = CInt(g.MeasureString(z.Ymax.ToString, FontSmallBold).Height)
            maxLenghtText = Math.Max(maxLenghtText1, maxLenghtText2)

            Dim pixelsBetweeLabelsY As Integer
            ' Pixel gap between major Y ticks, e.g. Offset 0.5 with YScale 30 gives 15.
            pixelsBetweeLabelsY = Math.Abs(z.Offset * DevScaleY) ' Pixels between y
            pixelsBetweeLabels = Math.Abs(z.Offset * DevScaleY)
            Dim k2 As Integer = BinaryResources.GetInt(1)
            ' This uses the same widening scheme as the X axis, applied to the major step Offset
            ' and the minor step Spacing, and it stops when the height fits or k2 reaches its
            ' limit.
            Do
                If maxLenghtText <= pixelsBetweeLabelsY Then
                    Exit Do
                End If
                pixelsBetweeLabelsY *= BinaryResources.GetInt(3)
                z.Offset *= BinaryResources.GetDouble(11)
                z.Spacing *= BinaryResources.GetDouble(11)
                k2 += BinaryResources.GetInt(0)
            Loop While k2 < BinaryResources.GetInt(2)
            ' Ymax is extended the same way: Ymin 0, Ymax 5, Offset 2 give 2.5 steps, and 0.5 of a
            ' step adds 1, so Ymax becomes 6; Offset must be nonzero.
            z.Ymax = (Math.Abs((z.Ymax - z.Ymin) / z.Offset) - Int((z.Ymax - z.Ymin) / z.Offset)) * z.Offset + z.Ymax
            If k2 > BinaryResources.GetInt(1) Then
                ' The refit makes the extended range span pixelSpanY, e.g. 150 pixels over 0..6
                ' gives 25.
                z.YScale = pixelSpanY / (z.Ymax - z.Ymin)
                If z.HasCustomPosition Then z.CustomPosition.X = CInt(x0 + Math.Abs(z.Xmin) * z.XScale)

            End If

            ' - Vertical labels and Graduations. YminPlus. Labels and grad in an out, and vertical gridlines
            For scY = z.Ymin To z.Ymax Step z.Offset
                ' Flipped mapping: Ymax lands on y0 and lower values move to larger y, e.g. y0 40,
                ' Ymax 6, scY 0 and scale 30 give 220.
                y1 = CInt(y0 + (z.Ymax - scY) * DevScaleY)

                If z.ShowFill Then
                    g.DrawLine(myPen, x1, y1, x2, y1)
                End If

                ' Labels show when ShowBorder or Enabled is set, and they are rounded to a
                ' resource count of decimals rather than numDecimals.
                If z.ShowBorder Or z.Enabled Then
                    txt = CStr(Math.Round(scY, BinaryResources.GetInt(3)))
                    ' The x is the axis minus a resource gap minus the measured width, so labels
                    ' of any length end at the same x beside the axis.
                    g.DrawString(txt, FontSmallBold, dy, (x1 - BinaryResources.GetInt(21)) - g.MeasureString(txt, FontSmallBold, BinaryResources.GetInt(54)).Width, y1 - BinaryResources.GetInt(16))
                End If
                ' Minor ticks are gated by ShowAxisNames and skipped after the last major step:
                ' Offset 1 and Spacing 0.25 give marks at scY + 0.25, 0.5 and 0.75.
                If z.ShowAxisNames And (scY < z.Ymax) Then
                    For j = scY + z.Spacing To scY + z.Offset - z.Spacing Step z.Spacing
                        ' Minor ticks use the same flipped mapping as the major ticks.
                        y1 = CInt(y0 + (z.Ymax - j) * DevScaleY)
                        g.DrawLine(myPen, x1, y1, offsetMinor, y1)
                    Next j
                End If
            Next scY
        Else
            ' - Y axis
            x1 = x0
            y1 = y0
            x2 = x0
            y2 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs11 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs12 = x0
            g.DrawLine(myPen, x1, y1, x2, y2)
            Dim pixelSpanY As Double
            pixelSpanY = y2 - y1 ' Pixels between Ymax Ymin
            Dim txt As String

            ' - Label
            Dim stringWidthY As Integer
            Dim labelSize As SizeF
            Dim xpo, ypo As Integer
            Try
                stringWidthY = CInt(g.MeasureString(z.YLabel, FontSmallBold).Width)
                ' The title is drawn in a font enlarged by a resource amount but placed using
                ' FontSmall measurements, so xpo is one FontSmall line height from x0.
                Dim myFont As New Font(FontSmall.FontFamily, FontSmall.Size + BinaryResources.GetFloat(1))
                labelSize = g.MeasureString(z.YLabel, FontSmall)
                ' The angle differs from the DrawCurve branch, and ypo adds the width term instead
                ' of subtracting it.
                angleText = BinaryResources.GetDouble(721)
                xpo = CInt(x0 - labelSize.Height)
                ypo = CInt(BinaryResources.GetDouble(17) * (y2 + y1) + labelSize.Width / BinaryResources.GetFloat(2))
                DrawRotatedText(g, z.YLabel, angleText, xpo, ypo, myFont, dy)

            Catch ex As Exception

            End Try

            ' - Graduations
            x1 = x0
            y1 = y0
            x2 = x0 + z.PlotHeight
            offsetMinor = x0 + z.PlotHeight / BinaryResources.GetDouble(11)
            maxLenghtText1 = CInt(g.MeasureString(z.Ymin.ToString, FontSmallBold).Height)
            maxLenghtText2 = CInt(g.MeasureString(z.Ymax.ToString, FontSmallBold).Height)
            maxLenghtText = Math.Max(maxLenghtText1, maxLenghtText2)

            Dim pixelsBetweeLabelsY As Integer
            pixelsBetweeLabelsY = Math.Abs(z.Offset * DevScaleY) ' Pixels between y
            pixelsBetweeLabels = Math.Abs(z.Offset * DevScaleY)
            Dim k2 As Integer = BinaryResources.GetInt(1)
            Do
                If maxLenghtText <= pixelsBetweeLabelsY Then
                    Exit Do
                End If
                pixelsBetweeLabelsY *= BinaryResources.GetInt(3)
                z.Offset *= BinaryResources.GetDouble(11)
                z.Spacing *= BinaryResources.GetDouble(11)
                k2 += BinaryResources.GetInt(0)
            Loop While k2 < BinaryResources.GetInt(2)
            z.Ymax = (Math.Abs((z.Ymax - z.Ymin) / z.Offset) - Int((z.Ymax - z.Ymin) / z.Offset)) * z.Offset + z.Ymax
            If k2 > BinaryResources.GetInt(1) Then
                z.YScale = pixelSpanY / (z.Ymax - z.Ymin)
                If z.HasCustomPosition Then z.CustomPosition.X = CInt(x0 + Math.Abs(z.Xmin) * z.XScale)

            End If

            ' - Vertical labels and Graduations. YminPlus. Labels and grad in an out, and vertical gridlines
            For scY = z.Ymin To z.Ymax Step z.Offset
                ' Unflipped mapping: Ymin lands on y0, e.g. y0 40, Ymin 0, scY 2 and scale 30 give
                ' 100.
                y1 = CInt(y0 + (scY - z.Ymin) * DevScaleY)

                If z.ShowFill Then
                    g.DrawLine(myPen, x1, y1, x2, y1)
                End If

                If z.ShowBorder Or z.Enabled Then
                    txt = CStr(Math.Round(scY, BinaryResources.GetInt(3)))
                    Dim txtSize As SizeF = g.MeasureString(txt, FontSmallBold)
                    ' Each label ends a resource multiple of its own height from the axis, after
                    ' its width is subtracted.
                    g.DrawString(txt, FontSmallBold, dy, x1 - txtSize.Height * BinaryResources.GetDouble(1) - txtSize.Width, y1 - BinaryResources.GetInt(16))
                End If
                If z.ShowAxisNames And (scY < z.Ymax) Then
                    For j = scY + z.Spacing To scY + z.Offset - z.Spacing Step z.Spacing
                        ' Minor ticks follow the same unflipped mapping.
                        y1 = CInt(y0 + (j - z.Ymin) * DevScaleY)
                        g.DrawLine(myPen, x1, y1, offsetMinor, y1)
                    Next j
                End If
            Next scY
        End If

    End Sub
    ''' <summary>
    ''' Works like DrawXAxis, but the title's vertical offsets are added to y0, gridlines and minor
    ''' ticks run toward y0 - PlotWidth, and tick labels use a resource offset and decimal count.
    ''' There is no NaN guard and no x0LabelsOnly mode; z is widened, extended and refitted the same
    ''' way.
    ''' </summary>
    Public Sub DrawXAxisBottom(ByRef g As Graphics, ByVal x0 As Double, ByVal y0 As Integer, ByRef z As GraphSettings, ByRef FontSmall As Font, ByRef FontSmallBold As Font)

        Dim x1, xs0, xs1, offsetMinor, xs01, y1, y2, k, pixelsBetweeLabels, pixelsBetweeLabelsY As Integer
        Dim DevScaleX, DevScaleY As Double
        Dim s As String
        Dim dx As New SolidBrush(Color.Black)
        Dim myPen As Pen = z.FramePen
        DevScaleX = z.XScale
        DevScaleY = z.YScale

        ' ReverseXAxis again suppresses all drawing and all changes to z.
        If Not z.ReverseXAxis Then
            ' -- Draw axis line --
            x1 = x0
            y1 = y0
            xs0 = x1 + Math.Abs(z.Xmax - z.Xmin) * DevScaleX
            xs1 = y0
            y2 = y0 + Math.Abs(z.Ymax - z.Ymin) * DevScaleY
            xs01 = x1 + Math.Abs(z.Xmax - z.Xmin) * DevScaleX
            g.DrawLine(myPen, x1, y1, xs0, xs1)

            ' -- Draw Label --
            Dim strLabel As String
            Dim pixelSpanX, maximumLengthOfText As Integer
            Dim stringWidth, Height As Integer
            pixelSpanX = xs0 - x1

            Try
                stringWidth = CInt(g.MeasureString(z.XLabel, FontSmallBold).Width)
                Height = CInt(g.MeasureString(z.XLabel, FontSmallBold).Height)
                ' As in DrawXAxis, an overlong title has its underscores replaced with "=" and
                ' gains an extra resource offset.
                If stringWidth > pixelSpanX Then
                    Try
                        ' - Try replacing underscore for subscript -
                        strLabel = z.XLabel
                        strLabel = strLabel.Replace("_", "=")
                        g.DrawString(strLabel,
                                           FontSmall,
                                           dx,
                                           (x1 + xs0) / BinaryResources.GetDouble(11) - g.MeasureString(strLabel, FontSmall).Width / BinaryResources.GetFloat(2),
                                           y0 + Height + Height / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15))
                    Catch ex As Exception
                    End Try
                Else
                    g.DrawString(z.XLabel,
                                       FontSmall,
                                       dx,
                                       (x1 + xs0) / BinaryResources.GetDouble(11) - g.MeasureString(z.XLabel, FontSmall).Width / BinaryResources.GetFloat(2),
                                       y0 + Height + Height / BinaryResources.GetDouble(11))
                End If
            Catch ex As Exception

            End Try

            ' -- Graduations --
            x1 = x0
            y1 = y0
            ' Gridlines extend from y0 toward y0 - PlotWidth, the opposite direction to DrawXAxis,
            ' and minor ticks end at offsetMinor on the same side.
            xs1 = y0 - z.PlotWidth
            offsetMinor = y0 - z.PlotWidth / BinaryResources.GetDouble(11)
            Dim stringLengthXmin, stringLengthXmax As Integer
            stringLengthXmin = CInt(g.MeasureString(z.Xmin.ToString, FontSmallBold).Width)
            stringLengthXmax = CInt(g.MeasureString(z.Xmax.ToString, FontSmallBold).Width)

            maximumLengthOfText = Math.Max(stringLengthXmin, stringLengthXmax)

            ' Check if distance is too close to draw label. If yes increase x.
            pixelsBetweeLabels = Math.Abs(z.MinValue * DevScaleX)
            pixelsBetweeLabelsY = Math.Abs(z.Offset * DevScaleX)
            k = BinaryResources.GetInt(1)
            ' Same widening as in DrawXAxis: the gap and both steps grow until the widest label
            ' fits or k hits its limit.
            Do
                If maximumLengthOfText <= pixelsBetweeLabels Then
                    Exit Do
                End If
                pixelsBetweeLabels *= BinaryResources.GetInt(3)
                z.MinValue *= BinaryResources.GetDouble(11)
                z.MaxValue *= BinaryResources.GetDouble(11)
                k += BinaryResources.GetInt(0)
            Loop While k < BinaryResources.GetInt(2)
            ' Same extension: Xmin 0, Xmax 10, MinValue 3 make Xmax 11; MinValue must be nonzero.
            z.Xmax = (Math.Abs((z.Xmax - z.Xmin) / z.MinValue) - Int((z.Xmax - z.Xmin) / z.MinValue)) * z.MinValue + z.Xmax

            ' - If x changed, changed the Scale factor (Might change if one of the distances changed) -----
            If k > BinaryResources.GetInt(1) Then
                ' The refit keeps the extended range on the original pixelSpanX, and the local
                ' scale follows for the tick loop.
                z.XScale = pixelSpanX / (z.Xmax - z.Xmin)
                If z.HasCustomPosition Then z.CustomPosition.X = CInt(x0 + Math.Abs(z.Xmin) * z.XScale)
                DevScaleX = z.XScale
            End If

            ' -------------------------------------------------------------------------------------------------
            ' - Horizontal labels and Graduations. XminPlus. Labels and grad in an out, and vertical gridlines
            For scX = z.Xmin To z.Xmax Step z.MinValue
                x1 = CInt(x0 + (scX - z.Xmin) * DevScaleX)

                If z.ShowFill Then
                    g.DrawLine(myPen, x1, y0, x1, xs1)
                End If

                If z.ShowFill Or z.ShowPoints Then
                    ' Labels are rounded to a resource decimal count, since this routine takes no
                    ' numDecimals.
                    s = CStr(Math.Round(scX, BinaryResources.GetInt(3)))
                    g.DrawString(s,
                             FontSmallBold,
                             dx,
                             x1 - BinaryResources.GetInt(16),
                             y0 + BinaryResources.GetInt(16))
                End If
                If z.AbsoluteLabels And (scX < z.Xmax) Then
                    ' Minor ticks fill each major step except the last, e.g. MinValue 1 and
                    ' MaxValue 0.25 give three marks.
                    For j = scX + z.MaxValue To scX + z.MinValue - z.MaxValue Step z.MaxValue
                        x1 = CInt(x0 + (j - z.Xmin) * DevScaleX)
                        g.DrawLine(myPen, x1, y0, x1, offsetMinor)
                    Next j
                End If
            Next scX
            ' This base line ends at the last major tick's x, or at x0 if the loop never ran.
            g.DrawLine(myPen, CInt(x0), y0, x1, y0)
        End If

    End Sub
    ''' <summary>
    ''' Draws a straight arrow from (x0, y0) to (xf, yf) with two head strokes at (xf, yf), plus the
    ''' label near the start when caption is set. Every parameter is ByRef but none is assigned.
    ''' </summary>
    Public Sub Draw_Arrow_FromTo(ByRef g As Graphics,
                                 ByRef x0 As Double,
                                 ByRef y0 As Double,
                                 ByRef xf As Double,
                                 ByRef yf As Double,
                                 ByRef label As String,
                                 ByRef caption As Boolean,
                                 ByRef color As Color,
                                 ByRef fontsmall As Font,
                                 ByRef brush_ As Brush)

        ' A new pen is built from color on each call.
        Dim myPen As New Pen(color)
        Dim x0_, y0_, xf_, yf_ As Integer
        ' The resource value is the pixel length of each head stroke.
        Dim ArrowLength As Double = BinaryResources.GetDouble(60)
        ' Arrows whose Euclidean length is at or below a resource threshold draw nothing, not even
        ' the caption; (0,0) to (3,4) has length 5.
        If Math.Sqrt((x0 - xf) ^ BinaryResources.GetDouble(11) + (y0 - yf) ^ BinaryResources.GetDouble(11)) > BinaryResources.GetDouble(8) Then
            ' The implicit Double-to-Integer conversion rounds .5 to even, so 10.5 becomes 10 and
            ' 11.5 becomes 12.
            x0_ = x0
            y0_ = y0
            yf_ = yf
            xf_ = xf
            g.DrawLine(myPen, x0_, y0_, xf_, yf_)

            ' The head direction comes from FindAnglefromX, called with (xf, yf) before (x0, y0).
            ' The two strokes use this angle plus and minus one resource angle, so they are
            ' symmetric about it.
            Dim angleArrow As Double = GeometryHelpers.FindAnglefromX(xf, yf, x0, y0)
            Dim ac As Double
            Dim angle2 As Double = angleArrow + BinaryResources.GetDouble(3399)
            Dim xfl, yfl, xfl2, yfl2 As Integer
            ' Each stroke starts at the unrounded (xf, yf) and extends ArrowLength along its
            ' angle, using Cos for x and Sin for y.
            xfl = CInt(xf + ArrowLength * Math.Cos(angle2))
            yfl = CInt(yf + ArrowLength * Math.Sin(angle2))
            ac = angleArrow - BinaryResources.GetDouble(3399)
            xfl2 = CInt(xf + ArrowLength * Math.Cos(ac))
            yfl2 = CInt(yf + ArrowLength * Math.Sin(ac))
            g.DrawLine(myPen, xf_, yf_, xfl, yfl)
            g.DrawLine(myPen, xf_, yf_, xfl2, yfl2)
            ' The caption uses the caller's brush at resource offsets from the rounded start
            ' point.
            If caption Then
                g.DrawString(label,
                                      fontsmall,
                                      brush_,
                                      x0_ + BinaryResources.GetInt(2),
                                      y0_ - BinaryResources.GetInt(23))
            End If
        End If
    End Sub
    ''' <summary>
    ''' The tip is computed from the start point, the length radius3 and angle in radians; Radius
    ''' sets the head stroke length, and the caption goes next to the tip.
    ''' </summary>
    Public Sub Draw_Arrow_From(ByRef g As Graphics,
                               ByRef Radius As Integer,
                               ByRef x0 As Double,
                               ByRef y0 As Double,
                               ByRef radius3 As Double,
                               ByRef angle As Double,
                               ByRef label As String,
                               ByRef caption As Boolean,
                               ByRef Pen As Pen,
                               ByRef font As Font)

        Dim Xfl, xfl2, yfl2, yfl As Integer
        Dim ArrowLength As Double = Radius
        ' y is subtracted so that positive angles point up on screen: from (100, 100) with radius3
        ' 50, angle 0 gives (150, 100) and π/2 gives (100, 50).
        Dim xf As Double = x0 + radius3 * Math.Cos(angle)
        Dim yf As Double = y0 - radius3 * Math.Sin(angle)

        ' Zero, negative or short lengths draw nothing, caption included.
        If radius3 > BinaryResources.GetDouble(8) Then
            Dim xf_, yf_, x0_, y0_ As Integer
            Dim angle2, ac As Double
            Dim angleArrow As Double

            xf_ = CInt(xf)
            yf_ = CInt(yf)
            y0_ = CInt(y0)
            x0_ = CInt(x0)

            ' The shaft goes from the tip to the start point with the caller's pen.
            g.DrawLine(Pen, xf_, yf_, x0_, y0_)
            ' The caption brush here is always black, whereas Draw_Arrow_FromTo takes one from the
            ' caller.
            Dim dx As New SolidBrush(Color.Black)

            ' The head is built as in Draw_Arrow_FromTo: the angle from (xf, yf) and (x0, y0),
            ' with strokes at plus and minus the same resource angle.
            angleArrow = GeometryHelpers.FindAnglefromX(xf, yf, x0, y0)
            angle2 = angleArrow + BinaryResources.GetDouble(3399)
            Xfl = CInt(xf + ArrowLength * Math.Cos(angle2))
            yfl = CInt(yf + ArrowLength * Math.Sin(angle2))
            ac = angleArrow - BinaryResources.GetDouble(3399)
            xfl2 = CInt(xf + ArrowLength * Math.Cos(ac))
            yfl2 = CInt(yf + ArrowLength * Math.Sin(ac))
            g.DrawLine(Pen, xf_, yf_, Xfl, yfl)
            g.DrawLine(Pen, xf_, yf_, xfl2, yfl2)
            ' The caption is anchored to the tip here, not to the start point.
            If caption Then
                g.DrawString(label,
                                         font,
                                         dx,
                                         xf_ + BinaryResources.GetInt(2),
                                         yf_ - BinaryResources.GetInt(23))
            End If
        End If

    End Sub
End Module
