Partial Module GraphDrawing2
    ''' <summary>
    ''' Prints a graph's axis frame onto the page's Graphics. It draws the horizontal axis with
    ''' labelled and small X ticks and optional grid lines, then one of two vertical-axis layouts
    ''' chosen by DrawCurve, with labelled Y ticks counted down from Ymax. Scales come from bd
    ''' unless ShowLegend or ShowTicks recomputes them from the area size; recomputed scales are
    ''' written back into bd. flag is not read, and every coordinate is rounded to a whole pixel
    ''' when assigned to an Integer.
    ''' </summary>
    Public Sub PrintGraphAxes(ByVal flag As Boolean, ByVal originX As Double, ByVal originY As Integer, ByVal areaWidth As Integer, ByVal areaHeight As Integer, ByRef bd As GraphSettings, ByRef pe As Printing.PrintPageEventArgs)
        Dim a1 As Graphics = pe.Graphics()

        Dim i As Integer
        Dim labelLength As Integer
        Dim s1 As String
        Dim s2 As String


        Dim x0 As Integer
        Dim x1 As Integer
        Dim xEnd As Integer


        Dim y0 As Integer
        Dim y1 As Integer
        Dim yEnd As Integer


        ' Pixels per data unit; the stored values are used unless the two blocks below replace
        ' them.
        Dim dx As Double = bd.XScale
        Dim dy As Double = bd.YScale

        Dim yAx As Integer
        Dim xAx As Integer
        Dim rt2 As Integer


        ' The caption font's face name is decoded at run time, and its size and style come from
        ' BinaryResources.
        Dim Labfont As New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

        Dim myBrush As New SolidBrush(Color.Black)

        Dim drawPen As Pen

        ' The width scale is recomputed as areaWidth minus a stored constant, spread over the X
        ' range. It is saved into bd.XScale, and since bd is ByRef the caller's settings change
        ' too. If Xmax equals Xmin the scale is infinite, and the Integer conversions below fail.
        If bd.ShowLegend = True Then
            dx = (areaWidth - BinaryResources.GetInt(37)) / Math.Abs(bd.Xmax - bd.Xmin)
            bd.XScale = dx
        End If

        ' ShowTicks recomputes the height scale the same way and saves it into bd.YScale. The two
        ' DrawCurve branches differ in how the available height enters the formula.
        If bd.ShowTicks = True Then

            If bd.DrawCurve = True Then

                dy = (areaHeight - BinaryResources.GetInt(54)) / Math.Abs(bd.Ymax - bd.Ymin)
            Else
                dy = (BinaryResources.GetInt(1) - (areaHeight - BinaryResources.GetInt(54))) / Math.Abs(bd.Ymax - bd.Ymin)
            End If


            bd.YScale = dy
        End If

        drawPen = bd.FramePen

        ' Everything up to the vertical section runs only when ReverseXAxis is False. With a
        ' reversed X axis, no horizontal axis, X ticks or X captions are printed.
        If bd.ReverseXAxis = False Then


#Region "Draw Axes Horizontal"
            'Draw the horizontal axis
            x0 = originX
            y0 = originY
            ' Right end of the horizontal axis: originX plus the X range times dx. For example,
            ' 100 + 0.7 * 400 = 380.
            xAx = x0 + Math.Abs(bd.Xmax - bd.Xmin) * dx



            yAx = originY
            ' yEnd is the far end of the plot along Y and ends the full-height vertical grid
            ' lines. xEnd, just below, is the matching right edge and ends the full-width lines in
            ' the vertical sections.
            yEnd = originY + Math.Abs(bd.Ymax - bd.Ymin) * dy

            xEnd = x0 + Math.Abs(bd.Xmax - bd.Xmin) * dx

            a1.DrawLine(drawPen, x0, y0, xAx, yAx)

            ' The caption's vertical offset is added to y0 when DrawCurve is False and subtracted
            ' when it is True, which puts the caption on opposite sides of the axis.
            If bd.DrawCurve = False Then
                a1.DrawString(bd.XLabel, Labfont, myBrush, (x0 + xAx) / BinaryResources.GetDouble(11) - bd.XLabel.Length * BinaryResources.GetInt(2), y0 + BinaryResources.GetInt(42))
            Else
                a1.DrawString(bd.XLabel, Labfont, myBrush, (x0 + xAx) / BinaryResources.GetDouble(11) - bd.XLabel.Length * BinaryResources.GetInt(2), y0 - BinaryResources.GetInt(37))
            End If


            'Draw the labels for every n-th division on the horizontal axis
            Labfont = New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            xAx = originX

            ' Labelled ticks run from y0 to yAx, PlotWidth pixels from the axis on the side
            ' DrawCurve selects. Small ticks end at y1, which comes from PlotWidth in one case and
            ' from MarginLeft in the other.
            If bd.DrawCurve = True Then
                yAx = originY + bd.PlotWidth
                y1 = originY + bd.PlotWidth / BinaryResources.GetDouble(11)
            Else
                yAx = originY - bd.PlotWidth
                y1 = originY - bd.MarginLeft
            End If

            ' This loop and the similar ones emulate For ... Step with a step known only at run
            ' time; the step's sign picks the comparison. A MinValue of 0 never advances ff, so
            ' the loop never ends. A negative MinValue with Xmin below Xmax draws nothing.
            Dim ff As Double
            Dim ff_start As Double = bd.Xmin
            Dim ff_end As Double = bd.Xmax
            Dim ff_step As Double = bd.MinValue
            Dim L_IncF As Boolean = ff_step >= 0
            ff = ff_start
            Do While If(L_IncF, ff <= ff_end, ff >= ff_end)

                ' Converts the X value to a pixel position. With originX 100, Xmin 0.8 and dx 400,
                ' ff = 1.3 lands at 100 + 0.5 * 400 = 300.
                xAx = originX + (ff - bd.Xmin) * dx


                If bd.ShowFill = True Then
                    a1.DrawLine(drawPen, xAx, y0, xAx, yAx)
                End If

                If bd.ShowPoints = True Then
                    a1.DrawLine(bd.MinorGridPen, xAx, y0, xAx, yEnd)
                End If

                ' A value label is printed whenever the labelled tick (ShowFill) or its grid line
                ' (ShowPoints) is shown. Math.Round with a stored digit count gives a Double,
                ' which implicit conversion turns into text.
                If bd.ShowFill = True Or bd.ShowPoints = True Then
                    s1 = Math.Round(ff, BinaryResources.GetInt(3))

                    If bd.DrawCurve = True Then
                        a1.DrawString(s1, Labfont, myBrush, xAx - BinaryResources.GetInt(16), y0 - BinaryResources.GetInt(42))
                    Else

                        a1.DrawString(s1, Labfont, myBrush, xAx - BinaryResources.GetInt(16), y0 + BinaryResources.GetInt(21))
                    End If

                End If


                'Draw the little lines
                If bd.AbsoluteLabels = True And ff < bd.Xmax Then
                    ' Small ticks start one MaxValue step past ff and stop one step short of the
                    ' next labelled tick, so neither labelled tick is drawn twice. With ff 0.8,
                    ' MinValue 0.5 and MaxValue 0.1 they fall at about 0.9, 1.0, 1.1 and 1.2; the
                    ' summed floating-point steps decide whether a value right at the end is
                    ' included. Because ff must be below Xmax, none are drawn after a labelled
                    ' tick at Xmax.
                    Dim mX As Double
                    Dim X_start As Double = ff + bd.MaxValue
                    Dim X_end As Double = ff + bd.MinValue - bd.MaxValue
                    Dim X_step As Double = bd.MaxValue
                    Dim L_Inc As Boolean = X_step >= 0
                    mX = X_start
                    Do While If(L_Inc, mX <= X_end, mX >= X_end)

                        xAx = originX + (mX - bd.Xmin) * dx
                        ' Only the last interval is affected: there, positions past Xmax are still
                        ' stepped through but not drawn.
                        If mX <= bd.Xmax Then
                            a1.DrawLine(drawPen, xAx, y0, xAx, y1)
                        End If
                        mX += X_step
                    Loop
                End If

                'Draw the little bloody fucking small lines
                If bd.AutoScale = True And ff < bd.Xmax Then
                    ' Same positions as the small ticks, but drawn as full-height grid lines from
                    ' y0 to yEnd with MajorGridPen when AutoScale is on.
                    Dim mX As Double
                    Dim X_start As Double = ff + bd.MaxValue
                    Dim X_end As Double = ff + bd.MinValue - bd.MaxValue
                    Dim X_step As Double = bd.MaxValue
                    Dim L_Inc As Boolean = X_step >= 0
                    mX = X_start
                    Do While If(L_Inc, mX <= X_end, mX >= X_end)

                        xAx = originX + (mX - bd.Xmin) * dx
                        If mX <= bd.Xmax Then
                            a1.DrawLine(bd.MajorGridPen, xAx, y0, xAx, yEnd)
                        End If
                        mX += X_step
                    Loop

                End If

                ' ff accumulates the step rather than being recomputed from a count, so rounding
                ' error can build up over many steps.
                ff += ff_step
            Loop

#End Region
        End If
#Region "Draw Axes  Vertical (MOD)"

        'Draw the vertical axes
        drawPen = bd.AxisPen

        ' Vertical layout when DrawCurve is True: the left axis runs from originY to y1, with Ymax
        ' at originY and Ymin at y1. Exactly one of the two vertical blocks runs, because they
        ' test opposite values of DrawCurve.
        If bd.DrawCurve = True Then
            x0 = originX
            y0 = originY
            x1 = originX
            y1 = y0 + Math.Abs(bd.Ymax - bd.Ymin) * dy
            a1.DrawLine(drawPen, x0, y0, x1, y1)

#Region "Last Vertical Axis"
            Dim xAxDx As Integer

            ' The right-hand axis at Xmax is drawn only when Enabled is set. xAxDx is reused
            ' further down for a different position.
            xAxDx = originX + (bd.Xmax - bd.Xmin) * dx
            If CBool(bd.Enabled) Then
                a1.DrawLine(drawPen, xAxDx, y0, xAxDx, y1)
            End If
#End Region


            'Draw the labels, but first draw the Chainage labels

            Labfont = New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

            ' The Y caption is searched for a decoded marker. When the marker is found past a
            ' stored offset, s2 is built from i characters starting at that offset, then a decoded
            ' insert, then the rest of the caption from the marker on. Otherwise the caption is
            ' printed unchanged.
            i = bd.YLabel.IndexOf(TextDecoder.Decode("»", 61384))
            If i > BinaryResources.GetInt(1) Then
                s2 = bd.YLabel.Substring(BinaryResources.GetInt(1), i) & TextDecoder.Decode("m", 62088)
                labelLength = bd.YLabel.Length
                s2 = s2 & bd.YLabel.Substring(i, labelLength - i)
            Else
                s2 = bd.YLabel

            End If
            a1.DrawString(s2, Labfont, myBrush, x0 - BinaryResources.GetInt(293), (y0 + y1) / BinaryResources.GetDouble(11))

            'Draw the labels for every n-th division on the vertical axis
            Labfont = New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            ' From here on, x1 (originX plus PlotHeight) ends the labelled Y ticks, and xAxDx
            ' (originX plus MarginTop) ends the small Y ticks.
            x1 = originX + bd.PlotHeight
            xAxDx = originX + bd.MarginTop

            Dim tt As Double
            Dim tt_start As Double = bd.Ymax
            Dim tt_end As Double = bd.Ymin
            Dim tt_step As Double = -bd.Offset
            Dim L_IncT As Boolean = tt_step >= 0
            tt = tt_start
            ' Labelled Y levels run from Ymax down to Ymin in steps of Offset. With Ymax 10, Ymin
            ' 0 and Offset 0.5 there are 21 levels. When Ymax is above Ymin, an Offset of 0 or
            ' less draws nothing. When Ymax equals Ymin, an Offset of 0 loops forever.
            Do While If(L_IncT, tt <= tt_end, tt >= tt_end)
                ' With originY 50, Ymax 10 and dy 20, tt = 9.5 lands at 50 + 0.5 * 20 = 60.
                yAx = originY + (bd.Ymax - tt) * dy
                If bd.ShowBorder = True Then
                    a1.DrawLine(drawPen, x0, yAx, x1, yAx)
                End If

                'Draw the little lines for the grid
                If bd.Enabled = True Then
                    ' Enabled adds a full-width line at every labelled level, reaching the xEnd
                    ' set in the horizontal section.
                    a1.DrawLine(bd.ZeroLinePen, x0, yAx, xEnd, yAx)
                End If

                If bd.ShowBorder = True Or bd.Enabled = True Then
                    s1 = Math.Round(tt, BinaryResources.GetInt(3))
                    ' The label width is estimated as its character count times a stored width,
                    ' plus a stored pad, and never less than a stored minimum. The text is drawn
                    ' that far to the left of the axis.
                    rt2 = s1.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(2)
                    rt2 = Math.Max(rt2, BinaryResources.GetInt(21))
                    a1.DrawString(s1, Labfont, myBrush, (x0 - rt2), yAx - BinaryResources.GetInt(18))
                End If

                'Draw the little lines for the grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.ShowAxisNames = True And tt > bd.Ymin Then


                    ' Small ticks start one Spacing below tt and stop one Spacing above the next
                    ' labelled level. With tt 10, Offset 0.5 and Spacing 0.1 they fall at about
                    ' 9.9, 9.8, 9.7 and 9.6. The tt > Ymin test skips them below the lowest level.
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing


                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)

                        yAx = originY + (bd.Ymax - mY) * dy
                        ' Each small Y tick runs from the axis to xAxDx.
                        a1.DrawLine(drawPen, x0, yAx, xAxDx, yAx)


                        mY += mY_step
                    Loop
                End If

                'Draw the little bloody small lines for the bloody grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.Visible = True And tt > bd.Ymin Then
                    ' Same positions as the small ticks, drawn across the whole width to xEnd with
                    ' TickPen when Visible is set.
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing

                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        yAx = originY + (bd.Ymax - mY) * dy
                        a1.DrawLine(bd.TickPen, x0, yAx, xEnd, yAx)

                        mY += mY_step
                    Loop
                End If

                tt += tt_step
            Loop

        End If
#End Region

#Region "Draw Axes  Vertical (CpMOD)"

        'Draw the vertical axes

        If bd.DrawCurve = False Then
            ' Vertical layout when DrawCurve is False: the same drawing, but values map the other
            ' way round, with Ymin at originY and Ymax at y1.
            x0 = originX
            y0 = originY
            x1 = originX
            y1 = y0 + Math.Abs(bd.Ymax - bd.Ymin) * dy
            a1.DrawLine(drawPen, x0, y0, x1, y1)

            Dim xAxDx As Integer

            xAxDx = originX + (bd.Xmax - bd.Xmin) * dx
            If bd.Enabled = True Then
                a1.DrawLine(drawPen, xAxDx, y0, xAxDx, y1)
            End If


            'Draw the labels, but first draw the Chainage labels

            Labfont = New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

            ' Same caption splice as in the other vertical block, but searching for a different
            ' decoded marker.
            i = bd.YLabel.IndexOf(TextDecoder.Decode("mq", 61384))
            If i > BinaryResources.GetInt(1) Then
                s2 = bd.YLabel.Substring(BinaryResources.GetInt(1), i) & TextDecoder.Decode("m", 62088)
                labelLength = bd.YLabel.Length
                s2 = s2 & bd.YLabel.Substring(i, labelLength - i)
            Else
                s2 = bd.YLabel

            End If

            a1.DrawString(s2, Labfont, myBrush, x0 - BinaryResources.GetInt(293), (y0 + y1) / BinaryResources.GetDouble(11))

            'Draw the labels for every n-th division on the vertical axis
            Labfont = New Font(TextDecoder.Decode("Times New Roman", 57610), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            x1 = originX + bd.PlotHeight
            xAxDx = originX + bd.MarginTop

            Dim tt As Double
            Dim tt_start As Double = bd.Ymax
            Dim tt_end As Double = bd.Ymin
            Dim tt_step As Double = -bd.Offset
            Dim L_IncT As Boolean = tt_step >= 0
            tt = tt_start
            Do While If(L_IncT, tt <= tt_end, tt >= tt_end)
                ' Reversed mapping: with originY 50, Ymin 0 and dy 20, tt = 9.5 lands at 50 + 9.5
                ' * 20 = 240. Ymax is still labelled first, but here it sits at the far end of the
                ' axis.
                yAx = originY + (tt - bd.Ymin) * dy
                If bd.ShowBorder = True Then
                    a1.DrawLine(drawPen, x0, yAx, x1, yAx)
                End If

                'Draw the little lines for the grid
                If bd.Enabled = True Then
                    a1.DrawLine(bd.ZeroLinePen, x0, yAx, xEnd, yAx)
                End If

                If bd.ShowBorder = True Or bd.Enabled = True Then
                    s1 = Math.Round(tt, BinaryResources.GetInt(3))
                    rt2 = s1.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(2)
                    rt2 = Math.Max(rt2, BinaryResources.GetInt(21))
                    a1.DrawString(s1, Labfont, myBrush, (x0 - rt2), yAx - BinaryResources.GetInt(18))
                End If

                'Draw the little lines for the grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.ShowAxisNames = True And tt > bd.Ymin Then


                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing


                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)

                        ' Small ticks use the same reversed mapping, so they still fall between
                        ' the labelled levels they belong to.
                        yAx = originY + (mY - bd.Ymin) * dy
                        a1.DrawLine(drawPen, x0, yAx, xAxDx, yAx)


                        mY += mY_step
                    Loop
                End If

                'Draw the little bloody small lines for the bloody grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.Visible = True And tt > bd.Ymin Then
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing

                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        yAx = originY + (mY - bd.Ymin) * dy
                        a1.DrawLine(bd.TickPen, x0, yAx, xEnd, yAx)

                        mY += mY_step
                    Loop
                End If

                tt += tt_step
            Loop

        End If
#End Region

    End Sub

    ''' <summary>
    ''' Works like PrintGraphAxes, but first forces equal scales, so one data unit covers the same
    ''' number of pixels horizontally and vertically, and it uses a different decoded font face.
    ''' Both equalised scales are written into bd. areaWidth and areaHeight are passed ByRef but are
    ''' only read.
    ''' </summary>
    Public Sub PrintGraphAxesRECT(ByRef pe As Printing.PrintPageEventArgs, ByVal originX As Double, ByVal originY As Integer, ByRef bd As GraphSettings, ByRef areaWidth As Integer, ByRef areaHeight As Integer)
        Dim a1 As Graphics = pe.Graphics()

        Dim i As Integer
        Dim labelLength As Integer
        Dim s1 As String
        Dim s2 As String


        Dim x0 As Integer
        Dim x1 As Integer
        Dim xEnd As Integer


        Dim y0 As Integer
        Dim y1 As Integer
        Dim yEnd As Integer


        Dim dx As Double = bd.XScale
        Dim dy As Double = bd.YScale

        Dim yAx As Integer
        Dim xAx As Integer
        Dim xAxDx As Integer
        Dim rt2 As Integer


        Dim Labfont As New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

        Dim myBrush As New SolidBrush(Color.Black)

        Dim drawPen As Pen

        ' The same optional recomputation of dx and dy from the area size as in PrintGraphAxes,
        ' done before the scales are equalised.
        If bd.ShowLegend = True Then
            dx = (areaWidth - BinaryResources.GetInt(37)) / Math.Abs(bd.Xmax - bd.Xmin)
            bd.XScale = dx
        End If

        If bd.ShowTicks = True Then

            If bd.DrawCurve = True Then

                dy = (areaHeight - BinaryResources.GetInt(54)) / Math.Abs(bd.Ymax - bd.Ymin)
            Else
                dy = (BinaryResources.GetInt(1) - (areaHeight - BinaryResources.GetInt(54))) / Math.Abs(bd.Ymax - bd.Ymin)
            End If


            bd.YScale = dy
        End If

        'Calculating the dy and dx for the RECT ASPECT drawing
        Dim dyNEW As Double = Math.Min(Math.Abs(dx), Math.Abs(dy))
        ' The smaller magnitude wins and each scale keeps its sign, so dx 40 and dy -25 become 25
        ' and -25. If either scale is 0, that scale becomes 0 / 0 (NaN) and the other becomes 0,
        ' so the Integer coordinate conversions below fail.
        dx = (dyNEW * dx) / Math.Abs(dx)
        dy = (dyNEW * dy) / Math.Abs(dy)
        ' bd keeps the equalised scales after the call returns.
        bd.XScale = dx
        bd.YScale = dy


        drawPen = bd.FramePen

        ' From here the drawing follows PrintGraphAxes step by step, using the equalised dx and
        ' dy.
        If bd.ReverseXAxis = False Then


#Region "Draw Axes Horizontal"
            'Draw the horizontal axis
            x0 = originX
            y0 = originY
            xAx = x0 + Math.Abs(bd.Xmax - bd.Xmin) * dx



            yAx = originY
            yEnd = originY + Math.Abs(bd.Ymax - bd.Ymin) * dy

            xEnd = x0 + Math.Abs(bd.Xmax - bd.Xmin) * dx

            a1.DrawLine(drawPen, x0, y0, xAx, yAx)

            If bd.DrawCurve = False Then
                a1.DrawString(bd.XLabel, Labfont, myBrush, (x0 + xAx) / BinaryResources.GetDouble(11) - bd.XLabel.Length * BinaryResources.GetInt(2), y0 + BinaryResources.GetInt(42))

            Else
                a1.DrawString(bd.XLabel, Labfont, myBrush, (x0 + xAx) / BinaryResources.GetDouble(11) - bd.XLabel.Length * BinaryResources.GetInt(2), y0 - BinaryResources.GetInt(37))

            End If


            'Draw the labels for every n-th division on the horizontal axis
            Labfont = New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            xAx = originX

            If bd.DrawCurve = True Then
                yAx = originY + bd.PlotWidth
                y1 = originY + bd.PlotWidth / BinaryResources.GetDouble(11)
            Else
                yAx = originY - bd.PlotWidth
                y1 = originY - bd.MarginLeft
            End If

            Dim ff As Double
            Dim ff_start As Double = bd.Xmin
            Dim ff_end As Double = bd.Xmax
            Dim ff_step As Double = bd.MinValue
            Dim L_IncF As Boolean = ff_step >= 0
            ff = ff_start
            ' Same emulated For loop as in PrintGraphAxes: with Xmin below Xmax, MinValue must be
            ' positive for labelled X ticks to appear.
            Do While If(L_IncF, ff <= ff_end, ff >= ff_end)

                xAx = originX + (ff - bd.Xmin) * dx


                If bd.ShowFill = True Then
                    a1.DrawLine(drawPen, xAx, y0, xAx, yAx)
                End If

                If bd.ShowPoints = True Then
                    a1.DrawLine(bd.MinorGridPen, xAx, y0, xAx, yEnd)
                End If

                If bd.ShowFill = True Or bd.ShowPoints = True Then
                    s1 = Math.Round(ff, BinaryResources.GetInt(3))

                    If bd.DrawCurve = True Then
                        a1.DrawString(s1, Labfont, myBrush, xAx - BinaryResources.GetInt(16), y0 - BinaryResources.GetInt(42))
                    Else
                        a1.DrawString(s1, Labfont, myBrush, xAx - BinaryResources.GetInt(16), y0 + BinaryResources.GetInt(21))
                    End If

                End If


                'Draw the little lines
                If bd.AbsoluteLabels = True And ff < bd.Xmax Then
                    Dim mX As Double
                    ' Small X ticks sit one MaxValue step in from each labelled tick. Because dx
                    ' is now the equalised value, their pixel spacing shrinks whenever the
                    ' vertical scale was the smaller one.
                    Dim mX_start As Double = ff + bd.MaxValue
                    Dim mX_end As Double = ff + bd.MinValue - bd.MaxValue
                    Dim mX_step As Double = bd.MaxValue
                    Dim L_Inc As Boolean = mX_step >= 0
                    mX = mX_start
                    Do While If(L_Inc, mX <= mX_end, mX >= mX_end)
                        xAx = originX + (mX - bd.Xmin) * dx
                        If mX <= bd.Xmax Then
                            a1.DrawLine(drawPen, xAx, y0, xAx, y1)
                        End If
                        mX += mX_step
                    Loop

                End If

                'Draw the little bloody fucking small lines
                If bd.AutoScale = True And ff < bd.Xmax Then
                    Dim mX As Double
                    Dim mX_start As Double = ff + bd.MaxValue
                    Dim mX_end As Double = ff + bd.MinValue - bd.MaxValue
                    Dim mX_step As Double = bd.MaxValue
                    Dim L_Inc As Boolean = mX_step >= 0
                    mX = mX_start
                    Do While If(L_Inc, mX <= mX_end, mX >= mX_end)
                        xAx = originX + (mX - bd.Xmin) * dx
                        If mX <= bd.Xmax Then
                            a1.DrawLine(bd.MajorGridPen, xAx, y0, xAx, yEnd)
                        End If
                        mX += mX_step
                    Loop
                End If

                ff += ff_step
            Loop

#End Region
        End If
#Region "Draw Axes  Vertical (MOD)"

        'Draw the vertical axes
        drawPen = bd.AxisPen

        ' DrawCurve True layout: Ymax at originY, and Ymin at originY plus the Y range times the
        ' equalised dy.
        If bd.DrawCurve = True Then
            x0 = originX
            y0 = originY
            x1 = originX
            y1 = y0 + Math.Abs(bd.Ymax - bd.Ymin) * dy
            a1.DrawLine(drawPen, x0, y0, x1, y1)

#Region "Last Vertical Axis"

            xAxDx = originX + (bd.Xmax - bd.Xmin) * dx
            If bd.Enabled = True Then
                a1.DrawLine(drawPen, xAxDx, y0, xAxDx, y1)
            End If
#End Region


            'Draw the labels, but first draw the Chainage labels

            Labfont = New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

            ' Caption splice as in PrintGraphAxes, with its own decoded marker and insert.
            i = bd.YLabel.IndexOf(TextDecoder.Decode("æq", 62182))
            If i > BinaryResources.GetInt(1) Then
                s2 = bd.YLabel.Substring(BinaryResources.GetInt(1), i) & TextDecoder.Decode("m", 61651)
                labelLength = bd.YLabel.Length
                s2 = s2 & bd.YLabel.Substring(i, labelLength - i)
            Else
                s2 = bd.YLabel

            End If
            a1.DrawString(s2, Labfont, myBrush, x0 - BinaryResources.GetInt(293), (y0 + y1) / BinaryResources.GetDouble(11))

            'Draw the labels for every n-th division on the vertical axis
            Labfont = New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            x1 = originX + bd.PlotHeight
            xAxDx = originX + bd.MarginTop

            Dim tt As Double
            Dim tt_start As Double = bd.Ymax
            Dim tt_end As Double = bd.Ymin
            Dim tt_step As Double = -bd.Offset
            Dim L_IncT As Boolean = tt_step >= 0
            tt = tt_start
            ' Labelled Y levels run from Ymax down to Ymin in steps of Offset, under the same
            ' conditions on Offset as in PrintGraphAxes.
            Do While If(L_IncT, tt <= tt_end, tt >= tt_end)
                yAx = originY + (bd.Ymax - tt) * dy
                If bd.ShowBorder = True Then
                    a1.DrawLine(drawPen, x0, yAx, x1, yAx)
                End If

                'Draw the little lines for the grid
                If bd.Enabled = True Then
                    a1.DrawLine(bd.ZeroLinePen, x0, yAx, xEnd, yAx)
                End If

                If bd.ShowBorder = True Or bd.Enabled = True Then
                    s1 = Math.Round(tt, BinaryResources.GetInt(3))
                    ' Unlike PrintGraphAxes, this width estimate adds no pad, so label positions
                    ' differ from that routine's by the pad unless the stored minimum applies.
                    rt2 = s1.Length * BinaryResources.GetInt(18)
                    rt2 = Math.Max(rt2, BinaryResources.GetInt(21))
                    a1.DrawString(s1, Labfont, myBrush, (x0 - rt2), yAx - BinaryResources.GetInt(18))
                End If

                'Draw the little lines for the grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.ShowAxisNames = True And tt > bd.Ymin Then
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing
                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        ' Small ticks use the same Ymax-at-origin mapping as the labelled levels.
                        yAx = originY + (bd.Ymax - mY) * dy
                        a1.DrawLine(drawPen, x0, yAx, xAxDx, yAx)

                        mY += mY_step
                    Loop
                End If

                'Draw the little bloody small lines for the bloody grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.Visible = True And tt > bd.Ymin Then
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing

                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        yAx = originY + (bd.Ymax - mY) * dy
                        a1.DrawLine(bd.TickPen, x0, yAx, xEnd, yAx)

                        mY += mY_step
                    Loop
                End If

                tt += tt_step
            Loop

        End If
#End Region

#Region "Draw Axes  Vertical (CpMOD)"

        'Draw the vertical axes

        If bd.DrawCurve = False Then
            ' DrawCurve False layout: Ymin at originY and Ymax at the far end, as in the matching
            ' block of PrintGraphAxes.
            x0 = originX
            y0 = originY
            x1 = originX
            y1 = y0 + Math.Abs(bd.Ymax - bd.Ymin) * dy
            a1.DrawLine(drawPen, x0, y0, x1, y1)

            xAxDx = originX + (bd.Xmax - bd.Xmin) * dx
            If bd.Enabled = True Then
                a1.DrawLine(drawPen, xAxDx, y0, xAxDx, y1)
            End If


            'Draw the labels, but first draw the Chainage labels

            Labfont = New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))

            i = bd.YLabel.IndexOf(TextDecoder.Decode("æq", 62182))
            If i > BinaryResources.GetInt(1) Then
                s2 = bd.YLabel.Substring(BinaryResources.GetInt(1), i) & TextDecoder.Decode("m", 61651)
                labelLength = bd.YLabel.Length
                s2 = s2 & bd.YLabel.Substring(i, labelLength - i)
            Else
                s2 = bd.YLabel

            End If

            a1.DrawString(s2, Labfont, myBrush, x0 - BinaryResources.GetInt(293), (y0 + y1) / BinaryResources.GetDouble(11))

            'Draw the labels for every n-th division on the vertical axis
            Labfont = New Font(TextDecoder.Decode("Algerian", 63094), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            x1 = originX + bd.PlotHeight
            xAxDx = originX + bd.MarginTop

            Dim tt As Double
            Dim tt_start As Double = bd.Ymax
            Dim tt_end As Double = bd.Ymin
            Dim tt_step As Double = -bd.Offset
            Dim L_IncT As Boolean = tt_step >= 0
            tt = tt_start
            Do While If(L_IncT, tt <= tt_end, tt >= tt_end)
                ' tt = Ymax is the first level drawn, but in this layout it lands farthest from
                ' originY.
                yAx = originY + (tt - bd.Ymin) * dy
                If bd.ShowBorder = True Then
                    a1.DrawLine(drawPen, x0, yAx, x1, yAx)
                End If

                'Draw the little lines for the grid
                If bd.Enabled = True Then
                    a1.DrawLine(bd.ZeroLinePen, x0, yAx, xEnd, yAx)
                End If

                If bd.ShowBorder = True Or bd.Enabled = True Then
                    s1 = Math.Round(tt, BinaryResources.GetInt(3))
                    ' As in the other layout, the width estimate adds no pad.
                    rt2 = s1.Length * BinaryResources.GetInt(18)
                    rt2 = Math.Max(rt2, BinaryResources.GetInt(21))
                    a1.DrawString(s1, Labfont, myBrush, (x0 - rt2), yAx - BinaryResources.GetInt(18))
                End If

                'Draw the little lines for the grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.ShowAxisNames = True And tt > bd.Ymin Then
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing
                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        ' Small ticks follow the reversed mapping, staying between their labelled
                        ' levels.
                        yAx = originY + (mY - bd.Ymin) * dy
                        a1.DrawLine(drawPen, x0, yAx, xAxDx, yAx)

                        mY += mY_step
                    Loop
                End If

                'Draw the little bloody small lines for the bloody grid
                'The loop system takes into account the negative step (bd.Spacing)
                If bd.Visible = True And tt > bd.Ymin Then
                    Dim mY As Double
                    Dim mY_start As Double = tt - bd.Spacing
                    Dim mY_end As Double = tt - bd.Offset + bd.Spacing
                    Dim mY_step As Double = -bd.Spacing

                    Dim L_IncY As Boolean = mY_step >= 0
                    mY = mY_start
                    Do While If(L_IncY, mY <= mY_end, mY >= mY_end)
                        ' Full-width lines with TickPen when Visible is set, using the reversed
                        ' mapping.
                        yAx = originY + (mY - bd.Ymin) * dy
                        a1.DrawLine(bd.TickPen, x0, yAx, xEnd, yAx)

                        mY += mY_step
                    Loop
                End If

                tt += tt_step
            Loop

        End If
#End Region

    End Sub


End Module
