' Draws the axes, ticks, grid lines, numeric labels and titles of a graph whose X axis is
' logarithmic and Y axis linear, and draws a labelled box spanning two X values.
' DrawLogGraphAxesGR first settles the X and Y pixel scales, writing them back into graph_par when
' ShowLegend or ShowTicks is set. It then draws the X axis in normal or reversed order, adds
' optional event markers, and draws the Y axis in one of two vertical orientations chosen by
' DrawCurve. DrawRectBoxOnGraphScale converts its X values with graph_par.XScale, so its boxes
' line up with the axes only after a matching scale has been stored. Layout offsets, loop steps
' and the base that turns log positions back into values all come from BinaryResources lookups
' rather than literals.
Partial Module GraphDrawing2
    ''' <summary>
    ''' Draw horizontal and vertical axes scale on log graph.
    ''' </summary>
    Public Sub DrawLogGraphAxesGR(ByRef g As System.Drawing.Graphics, ByRef gr_width As Integer, ByRef gr_height As Integer, ByVal graph_start_x As Double, ByVal graph_start_y As Integer, ByRef graph_par As GraphSettings, ByRef pty_font As Font, ByRef tx_font As Font, ByRef eventList As List(Of AxisLabel))

        ' Pens are taken from graph_par and change role halfway through. The X pass uses the
        ' frame, minor-grid and major-grid pens, and the Y pass reassigns the same variables.
        Dim tx_pen, axes_pen, grid_pen As Pen
        ' This is the only drawing object created here, and it is disposed at the end. The pens
        ' belong to graph_par and are left undisposed.
        Dim tx_brush As New SolidBrush(Color.Black)
        Dim scale_k As Double = graph_par.XScale : Dim scale_l As Double = graph_par.YScale
        ' pix1/piy1 start the axis lines, while pix2/piy2 and pjx2/pjy2 are line ends reassigned
        ' between passes. pix3 is the right end of the X axis and is reused by the Y pass as the
        ' far end of box grid lines.
        Dim pix1, pix2, pix3, piy1, piy2, pjx2, pjy2 As Integer
        Dim y_title As String

        If graph_par.ShowLegend = True Then
            ' X pixels per log unit are the width left after graph_start_x and a resource margin,
            ' spread over the log span. Example: gr_width 800, graph_start_x 60, Xmin 1 and Xmax
            ' 1000 give (740 minus the margin) / 3. Xmin and Xmax must be positive and different,
            ' or the span is NaN or zero.
            scale_k = (gr_width - graph_start_x - BinaryResources.GetDouble(359)) / Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin))
            ' This is written back through the ByRef settings so code that later maps X values
            ' from graph_par.XScale, as DrawRectBoxOnGraphScale does, uses the same scale. With
            ' ShowLegend off, the stored scale is used unchanged.
            graph_par.XScale = scale_k
        Else
            scale_k = graph_par.XScale
        End If
        If graph_par.ShowTicks = True Then
            ' The DrawCurve layout uses gr_height minus the top offset and a resource margin. The
            ' other layout uses a resource value in place of gr_height.
            If graph_par.DrawCurve = True Then
                'with box under
                scale_l = (gr_height - graph_start_y - BinaryResources.GetInt(54)) / Math.Abs(graph_par.Ymax - graph_par.Ymin)
            Else
                scale_l = (BinaryResources.GetInt(1) - (graph_start_y - BinaryResources.GetInt(54))) / Math.Abs(graph_par.Ymax - graph_par.Ymin)
            End If
            ' YScale is stored for the same reason as XScale. If Ymax equals Ymin, the division
            ' yields infinity and the later CInt conversions throw an OverflowException.
            graph_par.YScale = scale_l
        Else
            scale_l = graph_par.YScale
        End If

        tx_pen = graph_par.FramePen
        axes_pen = graph_par.MinorGridPen
        grid_pen = graph_par.MajorGridPen

        Dim maxtension As Double = Math.Log10(graph_par.Xmax)
        Dim mintension As Double = Math.Log10(graph_par.Xmin)

        Dim i As Double
        Dim ttx, tty As Integer
        'Log graph X, usual order
        If graph_par.ReverseXAxis = False Then
            ' In normal order, log Xmin sits at graph_start_x and larger values lie further right.
            pix1 = CInt(graph_start_x) : piy1 = graph_start_y
            pix2 = CInt(pix1 + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k) : piy2 = graph_start_y
            ' pjy2 is the bottom of the plot area: the Y span converted to pixels below
            ' graph_start_y. It bounds full-height grid lines and positions the lower labels.
            pjy2 = CInt(graph_start_y + Math.Abs(graph_par.Ymax - graph_par.Ymin) * scale_l)
            pix3 = CInt(pix1 + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k)
            g.DrawLine(tx_pen, pix1, piy1, pix2, piy2)  'axis X
            ' Without DrawCurve, the X title goes below the axis line. With DrawCurve it goes
            ' under the plot bottom when ShowHeader is set, and above the axis line otherwise. Its
            ' x is the sum of the axis ends divided by a resource value, moved left in proportion
            ' to the title's character count.
            If graph_par.DrawCurve = False Then
                'grid below
                'then text description
                If graph_par.ShowHeader = True Then
                    'above
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 + BinaryResources.GetInt(42))
                Else
                    'below
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 + BinaryResources.GetInt(42))
                End If
            Else
                'grid above
                'then text description
                If graph_par.ShowHeader = True Then
                    'above
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), pjy2 + BinaryResources.GetInt(42))
                Else
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 - BinaryResources.GetInt(37))
                End If
            End If

            ' piy2 becomes the far end of each major tick and tty the far end of each minor tick.
            ' Their direction from the axis depends on DrawCurve and ShowHeader, with PlotWidth as
            ' the tick length and MarginLeft as the minor length in the non-curve layout.
            ttx = CInt(graph_start_x)
            If graph_par.DrawCurve = True Then
                If graph_par.ShowHeader = True Then
                    piy2 = CInt(pjy2 - graph_par.PlotWidth)
                    tty = CInt(pjy2 - graph_par.PlotWidth / BinaryResources.GetDouble(11))
                Else
                    piy2 = CInt(graph_start_y + graph_par.PlotWidth)
                    tty = CInt(graph_start_y + graph_par.PlotWidth / BinaryResources.GetDouble(11))
                End If
            Else
                piy2 = CInt(graph_start_y - graph_par.PlotWidth)
                tty = CInt(graph_start_y - graph_par.MarginLeft)
            End If

            ' Major steps run in log units from log Xmin up to log Xmax by a resource step. VB
            ' evaluates the bounds once and stops as soon as i passes log Xmax, so the last mark
            ' can fall short of Xmax when the span is not a whole number of steps.
            For i = Math.Log10(graph_par.Xmin) To Math.Log10(graph_par.Xmax) Step BinaryResources.GetDouble(9)
                ' Pixel x is graph_start_x plus the distance in log units above log Xmin, times
                ' scale_k. Example: Xmin 1, scale_k 200, graph_start_x 60 and i = 2 give 60 + 2 ×
                ' 200 = 460.
                ttx = CInt(graph_start_x + (i - Math.Log10(graph_par.Xmin)) * scale_k)
                If graph_par.ShowFill = True Then g.DrawLine(tx_pen, ttx, piy1, ttx, piy2) 'small ticks on X axes from grid GR
                If graph_par.ShowPoints = True Then g.DrawLine(axes_pen, ttx, piy1, ttx, pjy2) 'small ticks on X axes for box GR
                Dim tstr As String
                ' R turns the log position back into an axis value by raising the resource base to
                ' i. It drives both the printed label and the spacing of the minor ticks.
                Dim R As Double = BinaryResources.GetDouble(85) ^ i
                If graph_par.ShowFill = True Or graph_par.ShowPoints = True Then
                    ' This relies on implicit Double-to-String conversion, which formats R using
                    ' the current culture.
                    tstr = R
                    ' With DrawCurve, labels sit under the plot bottom when ShowHeader is set and
                    ' above the axis line otherwise. Without DrawCurve they sit below the axis
                    ' line. Each label is shifted left of its tick by a resource amount.
                    If graph_par.DrawCurve = True Then
                        If graph_par.ShowHeader = True Then
                            g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), pjy2 + BinaryResources.GetInt(16)) 'values on X axes GR BELOW
                        Else
                            g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), piy1 - BinaryResources.GetInt(42)) 'values on X axes GR
                        End If
                    Else
                        g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), piy1 + BinaryResources.GetInt(21)) 'values on X axes GR
                    End If

                    If graph_par.ShowFill = True Then g.DrawLine(tx_pen, ttx, piy1, ttx, piy2) 'small ticks on X axes from grid GR
                    If graph_par.ShowPoints = True Then
                        ' The box grid line is skipped once R reaches Xmax, so no full-height line
                        ' is drawn at the right edge of the axis.
                        If R < graph_par.Xmax Then
                            If R <= graph_par.Xmax Then g.DrawLine(grid_pen, ttx, piy1, ttx, pjy2) 'small ticks on X axes for box GR
                        End If
                    End If
                End If

                ' AbsoluteLabels adds short minor ticks, running from the axis line to tty,
                ' between R and the value at the next major position.
                If graph_par.AbsoluteLabels = True Then
                    If R < graph_par.Xmax Then
                        'SMALL TICK for grid GR
                        Dim LOG_VALUE_2 As Double = i + BinaryResources.GetDouble(9)
                        Dim BASE_VALUE_2 As Double = BinaryResources.GetDouble(85) ^ LOG_VALUE_2
                        Dim CONST_VALUE As Double = R
                        Dim LOOP_LIMIT_2 As Double = BASE_VALUE_2 - CONST_VALUE
                        Dim incripemm As Double = CONST_VALUE
                        For tick_value As Double = R + CONST_VALUE To LOOP_LIMIT_2 Step incripemm
                            ttx = CInt(graph_start_x + (Math.Log10(tick_value) - Math.Log10(graph_par.Xmin)) * scale_k)
                            ' Multiples past Xmax are skipped one by one rather than ending the
                            ' loop, so the interval that crosses Xmax keeps only its in-range
                            ' ticks.
                            If tick_value <= graph_par.Xmax Then g.DrawLine(tx_pen, ttx, piy1, ttx, tty) 'small ticks on X axes from grid GR
                        Next
                    End If
                End If

                ' AutoScale draws the same multiples as full-height lines, from the axis to the
                ' plot bottom, with the major-grid pen.
                If graph_par.AutoScale = True Then
                    If R < graph_par.Xmax Then
                        'SMALL TICK for box GR
                        Dim LOG_VALUE_3 As Double = i + BinaryResources.GetDouble(9)
                        Dim BASE_VALUE_3 As Double = BinaryResources.GetDouble(85) ^ LOG_VALUE_3
                        Dim CONST_VALUE As Double = R
                        Dim LOOP_LIMIT_2 As Double = BASE_VALUE_3 - CONST_VALUE
                        Dim incripemm As Double = CONST_VALUE
                        For tick_value As Double = R + CONST_VALUE To LOOP_LIMIT_2 Step incripemm
                            ttx = CInt(graph_start_x + (Math.Log10(tick_value) - Math.Log10(graph_par.Xmin)) * scale_k)
                            If tick_value <= graph_par.Xmax Then g.DrawLine(grid_pen, ttx, piy1, ttx, pjy2) 'small ticks on X axes for box GR
                        Next
                    End If
                End If

            Next

            ' Event markers appear only when the list holds more items than a resource threshold.
            ' Each marker is a short line plus a caption, placed under the plot bottom, or above
            ' the axis line when ShowHeader is set.
            If eventList IsNot Nothing AndAlso eventList.Count > BinaryResources.GetInt(1) Then
                Dim pointstart As Integer = pjy2 + BinaryResources.GetInt(21)
                Dim plinestart As Integer = pjy2
                Dim plineend As Integer = pjy2 + BinaryResources.GetInt(16)
                If graph_par.ShowHeader Then
                    pointstart = piy1 - BinaryResources.GetInt(42)
                    plinestart = piy1
                    plineend = piy1 - BinaryResources.GetInt(16)
                End If
                For Each xxx In eventList
                    ' Values outside Xmin..Xmax are skipped. As long as Xmin is positive, this
                    ' also keeps Math.Log10 away from zero or negative event values.
                    If xxx.Value >= graph_par.Xmin And xxx.Value <= graph_par.Xmax Then
                        ttx = CInt(graph_start_x + (Math.Log10(xxx.Value) - Math.Log10(graph_par.Xmin)) * scale_k)
                        g.DrawLine(grid_pen, ttx, plinestart, ttx, plineend)
                        ' The caption's x is moved left by its measured width in TitleFont divided
                        ' by a resource factor, so its placement depends on its own width rather
                        ' than starting at the marker.
                        ttx = CInt(ttx - g.MeasureString(xxx.Text, UnitConversions.TitleFont).Width / BinaryResources.GetFloat(2))
                        g.DrawString(xxx.Text, UnitConversions.TitleFont, Brushes.Black, ttx, pointstart)
                    End If
                Next
            End If

        Else
            'log graph REVERSED, X axes 
            'with box under
            scale_k *= BinaryResources.GetDouble(9)
            ' In reversed order, log Xmax sits at graph_start_x and smaller values lie further
            ' right. Only the local scale_k was just multiplied by a resource value;
            ' graph_par.XScale keeps the value stored earlier.
            pix1 = CInt(graph_start_x) : piy1 = graph_start_y
            pix2 = CInt(pix1 + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k)
            piy2 = graph_start_y
            pjy2 = CInt(graph_start_y + Math.Abs(graph_par.Ymax - graph_par.Ymin) * scale_l)
            pix3 = CInt(pix1 + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k)
            g.DrawLine(tx_pen, pix1, piy1, pix2, piy2)  'axis X

            If graph_par.DrawCurve = False Then
                'grid BELOW
                'then text description
                If graph_par.ShowHeader = True Then
                    'above
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 + BinaryResources.GetInt(42))
                Else
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 + BinaryResources.GetInt(42))
                End If
            Else
                'grid ABOVE
                'then text description
                If graph_par.ShowHeader = True Then
                    'above
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), pjy2 + BinaryResources.GetInt(42))
                Else
                    g.DrawString(graph_par.XLabel, pty_font, tx_brush, CSng((pix1 + pix2) / BinaryResources.GetDouble(11) - graph_par.XLabel.Length * BinaryResources.GetInt(2)), piy1 - BinaryResources.GetInt(37))
                End If
            End If

            ttx = CInt(graph_start_x)
            If graph_par.DrawCurve = True Then
                If graph_par.ShowHeader = True Then
                    piy2 = CInt(pjy2 - graph_par.PlotWidth)
                    tty = CInt(pjy2 - graph_par.PlotWidth / BinaryResources.GetDouble(11))
                Else
                    piy2 = CInt(graph_start_y + graph_par.PlotWidth)
                    tty = CInt(graph_start_y + graph_par.PlotWidth / BinaryResources.GetDouble(11))
                End If
            Else
                piy2 = CInt(graph_start_y - graph_par.PlotWidth)
                tty = CInt(graph_start_y - graph_par.MarginLeft)
            End If

            ' This loop counts from log Xmax toward log Xmin with its own resource step. VB runs
            ' the body only when that step's sign points from the start value toward the end
            ' value.
            For i = Math.Log10(graph_par.Xmax) To Math.Log10(graph_par.Xmin) Step BinaryResources.GetDouble(3)
                ' Pixel x grows with the distance below log Xmax. Example: Xmax 1000, i = 1 and
                ' scale_k 200 give graph_start_x + 400.
                ttx = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - i) * scale_k)
                If graph_par.ShowFill = True Then g.DrawLine(tx_pen, ttx, piy1, ttx, piy2) 'small ticks on X axes from grid GR
                If graph_par.ShowPoints = True Then g.DrawLine(axes_pen, ttx, piy1, ttx, pjy2) 'small ticks on X axes for box GR
                Dim tstr As String
                Dim R As Double = BinaryResources.GetDouble(85) ^ i
                If graph_par.ShowFill = True Or graph_par.ShowPoints = True Then
                    tstr = R
                    If graph_par.DrawCurve = True Then
                        If graph_par.ShowHeader = True Then
                            g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), pjy2 + BinaryResources.GetInt(16)) 'values on X axes GR BELOW
                        Else
                            g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), piy1 - BinaryResources.GetInt(42)) 'values on X axes GR
                        End If
                    Else
                        g.DrawString(tstr, tx_font, tx_brush, ttx - BinaryResources.GetInt(16), piy1 + BinaryResources.GetInt(21)) 'values on X axes GR
                    End If

                    If graph_par.ShowFill = True Then g.DrawLine(tx_pen, ttx, piy1, ttx, piy2) 'small ticks on X axes from grid GR
                    If graph_par.ShowPoints = True Then
                        If R < graph_par.Xmax Then
                            If R <= graph_par.Xmax Then g.DrawLine(grid_pen, ttx, piy1, ttx, pjy2) 'small ticks on X axes for box GR
                        End If
                    End If
                End If

                If graph_par.AbsoluteLabels = True Then
                    ' These are the same multiples of R as in normal order, mirrored by measuring
                    ' each one back from log Xmax.
                    If R < graph_par.Xmax Then
                        'SMALL TICK for grid GR
                        Dim LOG_VALUE_3 As Double = i + BinaryResources.GetDouble(9)
                        Dim BASE_VALUE_2 As Double = BinaryResources.GetDouble(85) ^ LOG_VALUE_3
                        Dim CONST_VALUE As Double = R
                        Dim LOOP_LIMIT_2 As Double = BASE_VALUE_2 - CONST_VALUE
                        Dim incripemm As Double = CONST_VALUE
                        For tick_value As Double = R + CONST_VALUE To LOOP_LIMIT_2 Step incripemm
                            ttx = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - Math.Log10(tick_value)) * scale_k)
                            If tick_value <= graph_par.Xmax Then g.DrawLine(tx_pen, ttx, piy1, ttx, tty)   'small ticks on X axes from grid GR
                        Next
                    End If
                End If

                If graph_par.AutoScale = True Then
                    If R < graph_par.Xmax Then
                        'SMALL TICK for box GR
                        Dim LOG_VALUE_3 As Double = i + BinaryResources.GetDouble(9)
                        Dim BASE_VALUE_2 As Double = BinaryResources.GetDouble(85) ^ LOG_VALUE_3
                        Dim CONST_VALUE As Double = R
                        Dim LOOP_LIMIT_2 As Double = BASE_VALUE_2 - CONST_VALUE
                        Dim incripemm As Double = CONST_VALUE
                        For tick_value As Double = R + CONST_VALUE To LOOP_LIMIT_2 Step incripemm
                            ttx = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - Math.Log10(tick_value)) * scale_k)
                            If tick_value <= graph_par.Xmax Then g.DrawLine(grid_pen, ttx, piy1, ttx, pjy2)   'small ticks on X axes for box GR
                        Next
                    End If
                End If
            Next

            If eventList IsNot Nothing AndAlso eventList.Count > BinaryResources.GetInt(1) Then
                Dim pointstart As Integer = pjy2 + BinaryResources.GetInt(21)
                Dim plinestart As Integer = pjy2
                Dim plineend As Integer = pjy2 + BinaryResources.GetInt(16)
                If graph_par.ShowHeader Then
                    pointstart = piy1 - BinaryResources.GetInt(42)
                    plinestart = piy1
                    plineend = piy1 - BinaryResources.GetInt(16)
                End If
                For Each xxx In eventList
                    If xxx.Value >= graph_par.Xmin And xxx.Value <= graph_par.Xmax Then
                        ' The marker position is mirrored the same way, measured back from log
                        ' Xmax.
                        ttx = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - Math.Log10(xxx.Value)) * scale_k)
                        g.DrawLine(grid_pen, ttx, plinestart, ttx, plineend)
                        ttx = CInt(ttx - g.MeasureString(xxx.Text, UnitConversions.TitleFont).Width / BinaryResources.GetFloat(2))
                        g.DrawString(xxx.Text, UnitConversions.TitleFont, Brushes.Black, ttx, pointstart)
                    End If
                Next
            End If

        End If

        ' The Y pass uses the axis, zero-line and tick pens in the roles the X pass gave to the
        ' frame, minor-grid and major-grid pens.
        tx_pen = graph_par.AxisPen
        axes_pen = graph_par.ZeroLinePen
        grid_pen = graph_par.TickPen
        'Log graph Y text large
        Dim k As Double
        Dim j As Double, tjx As Integer
        ' In the DrawCurve layout, Ymax sits at graph_start_y and Ymin at the bottom; the
        ' non-curve layout below maps Ymin to the top. Example: Ymin 0, Ymax 10, scale_l 20 and
        ' graph_start_y 50 put k = 10 at 50 here and at 250 in the other layout.
        If graph_par.DrawCurve = True Then
            pix1 = CInt(graph_start_x) : piy1 = graph_start_y
            pix2 = CInt(graph_start_x) : piy2 = CInt(piy1 + Math.Abs(graph_par.Ymax - graph_par.Ymin) * scale_l)
            g.DrawLine(tx_pen, pix1, piy1, pix2, piy2)
            pjx2 = CInt(graph_start_x + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k)
            ' When Enabled, a second vertical line is drawn at the right end of the X axis,
            ' closing the box.
            If graph_par.Enabled = True Then g.DrawLine(tx_pen, pjx2, piy1, pjx2, piy2)
            'new vertical text
            y_title = graph_par.YLabel
            Dim wid As Integer = CInt(g.MeasureString(y_title, pty_font).Width)
            ' The Y title is placed left of the axis by a resource offset. Its y is the sum of the
            ' axis ends divided by a resource value, and the remaining arguments are resource
            ' values passed through.
            RotateStringCentered(g, y_title, BinaryResources.GetInt(3151), pix1 - BinaryResources.GetInt(76), CInt((piy1 + piy2) / BinaryResources.GetDouble(11)), pty_font, BinaryResources.GetInt(1) <> 0)

            ' pix2 ends the grid ticks at PlotHeight past the axis and pjx2 ends the minor ticks
            ' at MarginTop past it. pix3 from the X pass ends the full box lines.
            pix2 = CInt(graph_start_x + graph_par.PlotHeight) : pjx2 = CInt(graph_start_x + graph_par.MarginTop)
            'unreversed log graph Y, text values on interval < 1
            For k = graph_par.Ymax To graph_par.Ymin Step -(graph_par.Offset)
                tjx = CInt(graph_start_y + (graph_par.Ymax - k) * scale_l)
                If graph_par.ShowBorder = True Then g.DrawLine(tx_pen, pix1, tjx, pix2, tjx) 'small ticks on Y axes from grid GR
                If graph_par.Enabled = True Then g.DrawLine(axes_pen, pix1, tjx, pix3, tjx) 'small ticks on Y axes for box GR
                If graph_par.ShowBorder = True Or graph_par.Enabled = True Then
                    ' k is rounded to a resource number of decimals, then implicitly converted to
                    ' text.
                    Dim str As String = Math.Round(k, BinaryResources.GetInt(3))
                    ' The label is pushed left of the axis by a distance that grows with its
                    ' character count. It is clamped to a resource minimum so short labels still
                    ' clear the axis.
                    tty = str.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(18)
                    tty = Math.Max(tty, BinaryResources.GetInt(21))
                    g.DrawString(str, tx_font, tx_brush, pix1 - tty, tjx - BinaryResources.GetInt(18))
                End If

                If graph_par.ShowAxisNames = True Then
                    If k > graph_par.Ymin Then
                        ' This fills the gap between major value k and the next one, k − Offset,
                        ' excluding both ends. Example: Offset 1, Spacing 0.25 and k = 5 give j =
                        ' 4.75, 4.5 and 4.25. The k > Ymin guard stops minor lines from being
                        ' drawn below the last major value.
                        For j = k - (graph_par.Spacing) To (k - graph_par.Offset + graph_par.Spacing) Step -(graph_par.Spacing)
                            tjx = CInt(graph_start_y + (graph_par.Ymax - j) * scale_l)
                            g.DrawLine(tx_pen, pix1, tjx, pjx2, tjx)
                        Next
                    End If
                End If
                'SMALL TICK for box GR
                If graph_par.Visible = True Then
                    ' Visible repeats those minor values as full-width lines to pix3, drawn with
                    ' the tick pen.
                    If k > graph_par.Ymin Then
                        For j = k - (graph_par.Spacing) To (k - graph_par.Offset + graph_par.Spacing) Step -(graph_par.Spacing)
                            tjx = CInt(graph_start_y + (graph_par.Ymax - j) * scale_l)
                            g.DrawLine(grid_pen, pix1, tjx, pix3, tjx)
                        Next
                    End If
                End If
            Next
        End If
        ' This mirrors the block above, but positions are measured from Ymin, so Ymin sits at
        ' graph_start_y and larger values lie lower.
        If graph_par.DrawCurve = False Then
            pix1 = CInt(graph_start_x) : piy1 = graph_start_y
            pix2 = CInt(graph_start_x) : piy2 = CInt(piy1 + Math.Abs(graph_par.Ymax - graph_par.Ymin) * scale_l)
            g.DrawLine(tx_pen, pix1, piy1, pix2, piy2)
            pjx2 = CInt(graph_start_x + Math.Abs(Math.Log10(graph_par.Xmax) - Math.Log10(graph_par.Xmin)) * scale_k)
            If graph_par.Enabled = True Then g.DrawLine(tx_pen, pjx2, piy1, pjx2, piy2)
            'new vertical text
            y_title = graph_par.YLabel
            ' Here the title goes through DrawRotatedText with a resource angle, at the same
            ' position the DrawCurve layout uses.
            Dim degr As Double = BinaryResources.GetDouble(12)
            DrawRotatedText(g, y_title, degr, pix1 - BinaryResources.GetInt(76), CInt((piy1 + piy2) / BinaryResources.GetDouble(11)), pty_font, tx_brush)

            pix2 = CInt(graph_start_x + graph_par.PlotHeight) : pjx2 = CInt(graph_start_x + graph_par.MarginTop)
            For k = graph_par.Ymax To graph_par.Ymin Step -(graph_par.Offset)
                ' For example, k = Ymin lands exactly on graph_start_y, and each unit above it
                ' moves scale_l pixels down.
                tjx = CInt(graph_start_y + (k - graph_par.Ymin) * scale_l)
                If graph_par.ShowBorder = True Then g.DrawLine(tx_pen, pix1, tjx, pix2, tjx) 'small ticks on Y axes from grid GR
                If graph_par.Enabled = True Then g.DrawLine(axes_pen, pix1, tjx, pix3, tjx) 'small ticks on Y axes for box GR
                If graph_par.ShowBorder = True Or graph_par.Enabled = True Then
                    Dim str As String = Math.Round(k, BinaryResources.GetInt(3))
                    tty = str.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(18)
                    tty = Math.Max(tty, BinaryResources.GetInt(21))
                    g.DrawString(str, tx_font, tx_brush, pix1 - tty, tjx - BinaryResources.GetInt(18))
                End If

                If graph_par.ShowAxisNames = True Then
                    If k > graph_par.Ymin Then
                        For j = k - (graph_par.Spacing) To (k - graph_par.Offset + graph_par.Spacing) Step -(graph_par.Spacing)
                            tjx = CInt(graph_start_y + (j - graph_par.Ymin) * scale_l)
                            g.DrawLine(tx_pen, pix1, tjx, pjx2, tjx)
                        Next
                    End If
                End If
                'SMALL TICK for box GR
                If graph_par.Visible = True Then
                    If k > graph_par.Ymin Then
                        For j = k - (graph_par.Spacing) To (k - graph_par.Offset + graph_par.Spacing) Step -(graph_par.Spacing)
                            tjx = CInt(graph_start_y + (j - graph_par.Ymin) * scale_l)
                            g.DrawLine(grid_pen, pix1, tjx, pix3, tjx)
                        Next
                    End If
                End If
            Next
        End If
        ' Releases the brush created at the start of the method.
        tx_brush.Dispose()
    End Sub

    ''' <summary>
    ''' Draw box out of graph coordinates on graph with scales.
    ''' </summary>
    Public Sub DrawRectBoxOnGraphScale(ByRef g As System.Drawing.Graphics, ByRef text As String, ByRef font As Font, ByRef brush As Brush, ByRef pen As Pen, ByRef graph_par As GraphSettings, ByRef graph_start_x As Integer, ByRef graph_start_y As Integer, ByRef x1 As Double, ByRef x2 As Double, ByRef rect_height As Integer)
        ' Both edges are computed one of four ways, log or linear crossed with normal or reversed
        ' order, always using the stored graph_par.XScale.
        Dim start_pixel, end_pixel As Integer

        If graph_par.LogXAxis Then
            If graph_par.ReverseXAxis = False Then
                ' Log mode needs positive x1 and x2, because Math.Log10 of zero or a negative
                ' gives -Infinity or NaN, which CInt cannot convert. Example: Xmin 1, XScale 200,
                ' graph_start_x 60, x1 10 and x2 100 give 260 and 460.
                start_pixel = CInt(graph_start_x + (Math.Log10(x1) - Math.Log10(graph_par.Xmin)) * graph_par.XScale)
                end_pixel = CInt(graph_start_x + (Math.Log10(x2) - Math.Log10(graph_par.Xmin)) * graph_par.XScale)
            Else
                ' In reversed order the distance is measured back from Xmax, so larger values sit
                ' further left.
                start_pixel = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - Math.Log10(x1)) * graph_par.XScale)
                end_pixel = CInt(graph_start_x + (Math.Log10(graph_par.Xmax) - Math.Log10(x2)) * graph_par.XScale)
            End If
        Else
            If graph_par.ReverseXAxis = False Then
                ' Linear example: Xmin 0, XScale 5, graph_start_x 60, x1 20 and x2 50 give 160 and
                ' 310.
                start_pixel = CInt(graph_start_x + (x1 - graph_par.Xmin) * graph_par.XScale)
                end_pixel = CInt(graph_start_x + (x2 - graph_par.Xmin) * graph_par.XScale)
            Else
                start_pixel = CInt(graph_start_x + (graph_par.Xmax - x1) * graph_par.XScale)
                end_pixel = CInt(graph_start_x + (graph_par.Xmax - x2) * graph_par.XScale)
            End If
        End If

        ' The text area starts at start_pixel plus a resource offset and is shrunk in width and
        ' height by another resource amount. This keeps the text within the outline drawn
        ' afterwards.
        Dim layoutRectangle1 As New RectangleF
        layoutRectangle1.X = start_pixel + BinaryResources.GetInt(0)
        layoutRectangle1.Y = graph_start_y + BinaryResources.GetInt(0)
        ' Abs keeps the width non-negative whichever edge comes out larger.
        layoutRectangle1.Width = Math.Abs(end_pixel - start_pixel) - BinaryResources.GetInt(3)
        layoutRectangle1.Height = rect_height - BinaryResources.GetInt(3)
        Dim format1 As New StringFormat()

        ' Both alignments are cast from a resource integer into StringAlignment.
        format1.Alignment = CType(BinaryResources.GetInt(0), StringAlignment)
        format1.LineAlignment = CType(BinaryResources.GetInt(0), StringAlignment)

        g.DrawString(text, font, brush, layoutRectangle1, format1)
        ' The StringFormat is disposed because it is no longer needed once the text is drawn.
        format1.Dispose()

        ' The outline uses the unshrunk start_pixel and the full width, extending rect_height
        ' pixels down from graph_start_y.
        Dim Rect As Rectangle
        Rect.X = start_pixel
        Rect.Y = graph_start_y
        Rect.Width = Math.Abs(end_pixel - start_pixel)
        Rect.Height = rect_height

        g.DrawRectangle(pen, Rect)
    End Sub
End Module
