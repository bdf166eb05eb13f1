Partial Module GraphDrawing2
    ''' <summary>
    ''' Draws one column of values, fx(·, comb), as a profile against the heights in yPositions,
    ''' then may fill it, draw bar arrows, markers and value labels. Sample i maps to screen y =
    ''' OriginY + (Ymax - yPositions(i)) * YScale and x = baseline + fx(i, comb) / valueDivider *
    ''' graph_magn_IN_X. For OriginY 40, Ymax 10, yPositions 4 and YScale 5 that gives y 70; for a
    ''' baseline at 70, fx 300, divider 100 and factor 20 it gives x 130. Nothing is drawn unless
    ''' main_plot.DrawCurve is set. resultant_style is ByRef, so the caller sees the style chosen
    ''' inside.
    ''' </summary>
    Public Sub Draw_NewSinglePointGraph(ByRef g As Graphics, ByVal comb As Integer, ByRef fx(,) As Double, ByRef yPositions() As Double, ByRef valueDivider As Double, ByRef main_plot As GraphSettings, ByRef sec_plot As SeriesStyle, ByRef graph_magn_IN_X As Double, ByRef baselineX As Double, ByVal OriginX As Double, ByVal OriginY As Double, Optional ByRef end_point As Boolean = True, Optional ByRef letter As String = "", Optional ByRef resultant_style As Integer = 0, Optional ByRef fillBrush As Brush = Nothing, Optional ByRef hatch As Boolean = False, Optional ByRef secondary_plot As GraphSettings = Nothing, Optional ByRef case_type As Integer = 0, Optional ByRef s13 As Double(,) = Nothing, Optional ByRef level_axial_types As Double(,) = Nothing, Optional ByRef font_style As Font = Nothing, Optional ByRef flip_signs As Boolean = False)


        Dim p_green As New Pen(Color.Black)
        Dim p_green_brush As New SolidBrush(Color.Black)
        Dim i, time_steps, next_i, first_d, xp1, yp1, x2, y2, xt2, yt2 As Integer
        Dim text_color As New SolidBrush(Color.Black)
        Dim txt_width As Double
        Dim magnX As Double = main_plot.XScale
        Dim magnY As Double = main_plot.YScale
        Dim end_point_index_1, end_point_index_2 As Integer
        Dim end_value_string As String
        Dim end_value_string_suffix As String
        Dim linePen As Pen = New Pen(sec_plot.LineColor)
        ' The pen width and every loop bound, step and label offset below come from
        ' BinaryResources lookups. Changing a resource slot therefore shifts every loop and
        ' placement that reads it.
        linePen.Width = BinaryResources.GetFloat(0)
        Dim dblCorner As New System.Drawing.Drawing2D.GraphicsPath()
        Dim OpenPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim dblFill As New System.Drawing.Drawing2D.GraphicsPath()
        Dim distance As Double
        If main_plot.DrawCurve Then
            ' time_steps is the last valid index of yPositions, and fx must have rows up to that
            ' index for column comb. The extreme search below runs before the Try block, so an
            ' index failure there reaches the caller instead of being swallowed.
            time_steps = yPositions.GetUpperBound(BinaryResources.GetInt(1))
            Dim sup_z, sup_dz As Double
            ' Both running extremes start at the same threshold value. end_point_index_2 moves
            ' only when a value rises above the current maximum, and end_point_index_1 only when
            ' one falls below the current minimum; otherwise each keeps its start index. Strict
            ' comparisons keep the first index on ties: for values 3, 7, 7 the maximum index is
            ' that of the first 7.
            If end_point Then
                sup_dz = BinaryResources.GetDouble(8)
                sup_z = BinaryResources.GetDouble(8)
                end_point_index_1 = BinaryResources.GetInt(1)
                end_point_index_2 = BinaryResources.GetInt(1)

                For i = BinaryResources.GetInt(1) To time_steps Step BinaryResources.GetInt(0)

                    If fx(i, comb) > sup_dz Then
                        sup_dz = fx(i, comb)
                        end_point_index_2 = i
                    End If
                    If fx(i, comb) < sup_z Then
                        sup_z = fx(i, comb)
                        end_point_index_1 = i
                    End If
                Next i
            End If

            ' Baseline x in pixels is OriginX plus the distance of baselineX from Xmin, scaled by
            ' XScale. For OriginX 50, baselineX 2, Xmin 0 and XScale 10 it is 70. Every curve
            ' point and closing line is offset from this x.
            xt2 = CInt(OriginX + (baselineX - main_plot.Xmin) * magnX)

            ' A custom position from secondary_plot replaces the computed baseline x entirely.
            If secondary_plot.HasCustomPosition Then
                xt2 = secondary_plot.CustomPosition.X
            End If
            dblCorner.Reset()
            ' Any exception from here to the end of the drawing is caught and discarded. A failure
            ' part-way leaves whatever was already painted and silently skips the remaining steps.
            Try
                xp1 = xt2 : yp1 = yt2
                ' The first outline segment joins the sample at the slot-1 start index to the
                ' sample at index GetInt(0). xp1/yp1 then carry the previous point into the loop.
                first_d = BinaryResources.GetInt(1) : yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                xp1 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                first_d = BinaryResources.GetInt(0) : y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                dblCorner.AddLine(xp1, yp1, x2, y2)
                ' Each pass adds a segment from the previous point to the current one, then makes
                ' the current point the previous one. The path is thus one connected polyline in
                ' index order, ending with xp1/yp1 at the last sample.
                For first_d = BinaryResources.GetInt(0) To time_steps Step BinaryResources.GetInt(0)

                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                    x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                    dblCorner.AddLine(xp1, yp1, x2, y2)
                    xp1 = x2 : yp1 = y2

                Next first_d


                ' Without FillArea, the style is forced to the slot-1 value. With FillArea, the
                ' caller's style is kept only when it already equals the slot-2 value; otherwise
                ' ShowSymbols selects slot 3 and its absence selects slot 0. The result is written
                ' back to the caller.
                If Not sec_plot.FillArea Then
                    resultant_style = BinaryResources.GetInt(1)
                Else
                    If resultant_style <> BinaryResources.GetInt(2) Then
                        If sec_plot.ShowSymbols Then
                            resultant_style = BinaryResources.GetInt(3)
                        Else
                            resultant_style = BinaryResources.GetInt(0)
                        End If
                    End If
                End If
                Select Case resultant_style
                    ' Strokes the baseline itself from the last sample's height to the first's,
                    ' then the unfilled outline on top.
                    Case 0
                        first_d = time_steps
                        yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        xp1 = xt2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        g.DrawLine(linePen, xp1, yp1, x2, y2)
                        g.DrawPath(sec_plot.LinePen, dblCorner)
                    Case 1
                        ' Assigning a GraphicsPath copies the reference, so OpenPath and dblCorner
                        ' are one object and the closing lines below are appended to the outline
                        ' path itself.
                        OpenPath = dblCorner
                        ' Closes the shape by running from the last curve point to the baseline at
                        ' the last height, then along the baseline to the first height.
                        ' CloseFigure joins back to the start so FillPath covers the area between
                        ' curve and baseline.
                        first_d = time_steps
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)

                        xp1 = x2
                        yp1 = y2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)
                        OpenPath.CloseFigure()
                        g.FillPath(fillBrush, OpenPath)
                        ' Only the closing baseline segment is stroked here; the curve edge shows
                        ' only through the fill.
                        g.DrawLine(linePen, xp1, yp1, x2, y2)

                    Case 2
                        ' AddPath copies the outline's figures into OpenPath, so dblCorner stays
                        ' open and can still be stroked as a plain curve after the fill.
                        OpenPath.AddPath(dblCorner, BinaryResources.GetInt(1) <> 0)

                        first_d = time_steps
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)

                        xp1 = x2
                        yp1 = y2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)
                        OpenPath.CloseFigure()
                        g.FillPath(fillBrush, OpenPath)
                        ' The fill is painted first so the outline and baseline drawn afterwards
                        ' stay visible on top of it.
                        g.DrawPath(sec_plot.LinePen, dblCorner)
                        g.DrawLine(linePen, xp1, yp1, x2, y2)
                    Case 3
                        ' Colours the area strip by strip. Each pair of consecutive samples
                        ' becomes a four-sided shape from the baseline to the two points, tinted
                        ' by the ratio of the value to a second array.
                        Dim layer As New SolidBrush(Color.Blue)
                        For first_d = BinaryResources.GetInt(0) To time_steps Step BinaryResources.GetInt(0)

                            ' distance defaults to the slot-85 value. For a value at or above the
                            ' threshold it becomes |fx / level_axial_types|, and below it |fx /
                            ' s13|, both at the same index and column. For example, fx 6 and
                            ' level_axial_types 3 give 2.
                            distance = BinaryResources.GetDouble(85)
                            Try
                                If fx(first_d, comb) >= BinaryResources.GetDouble(8) Then

                                    ' A divisor equal to the threshold deliberately throws to
                                    ' reach the Catch, and so does an array left as Nothing. In
                                    ' the Catch, a value equal to the threshold gets the threshold
                                    ' as distance; any other value gets the slot-85 default.
                                    If level_axial_types(first_d, comb) = BinaryResources.GetDouble(8) Then Throw New Exception
                                    distance = Math.Abs(fx(first_d, comb) / level_axial_types(first_d, comb))
                                Else

                                    If s13(first_d, comb) = BinaryResources.GetDouble(8) Then Throw New Exception

                                    distance = Math.Abs(fx(first_d, comb) / s13(first_d, comb))
                                End If
                            Catch ex As Exception
                                If fx(first_d, comb) = BinaryResources.GetDouble(8) Then
                                    distance = BinaryResources.GetDouble(8)
                                Else
                                    distance = BinaryResources.GetDouble(85)
                                End If
                            End Try

                            dblFill.Reset()
                            ' yp1/xp1 are the previous sample (index less the loop step) and y2/x2
                            ' the current one. The shape runs baseline → previous point → current
                            ' point → baseline at the current height, and CloseFigure returns to
                            ' the start.
                            yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d - BinaryResources.GetInt(0))) * magnY) : y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY) : xp1 = CInt(xt2 + (((fx(first_d - BinaryResources.GetInt(0), comb)) / valueDivider) * graph_magn_IN_X)) : x2 = CInt(xt2 + (((fx(first_d, comb)) / valueDivider) * graph_magn_IN_X))
                            dblFill.AddLine(xt2, yp1, xp1, yp1)

                            dblFill.AddLine(xp1, yp1, x2, y2)
                            dblFill.AddLine(x2, y2, xt2, y2)
                            dblFill.CloseFigure()
                            ' The one SolidBrush is recoloured for each strip rather than a new
                            ' brush being made per strip.
                            layer.Color = UnitConversions.interpolatedColor(distance)
                            g.FillPath(layer, dblFill)

                        Next first_d

                End Select

                ' The pixel span between the first and last positions is divided by the slot-195
                ' spacing to get an arrow count. time_steps divided by that count gives the index
                ' stride: a count of 4 with time_steps 20 puts an arrow on every fifth sample. A
                ' count of zero makes the integer conversion overflow, and the outer Catch
                ' swallows it, ending the drawing there.
                If sec_plot.ShowBars Then
                    txt_width = Math.Abs((yPositions(BinaryResources.GetInt(1)) - yPositions(time_steps)) * magnX)
                    next_i = CInt(txt_width / BinaryResources.GetDouble(195))
                    next_i = CInt(time_steps / next_i)
                    ' Both branches visit samples at the same stride but in opposite directions.
                    ' They also pass the arrow's two points in opposite order: value point first
                    ' versus baseline first.
                    If sec_plot.Smooth = False Then

                        For first_d = time_steps To BinaryResources.GetInt(1) Step BinaryResources.GetInt(1) - next_i
                            ' An arrow is drawn only when the value scaled by graph_magn_IN_X
                            ' (without valueDivider) exceeds the slot-95 size, so values very
                            ' close to the baseline get none.
                            If Math.Abs(fx(first_d, comb) * graph_magn_IN_X) > BinaryResources.GetDouble(95) Then

                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY) : x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider) * graph_magn_IN_X)
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), x2, y2, xt2, y2, "", BinaryResources.GetInt(1) <> 0, sec_plot.LinePen.Color, font_style)

                            End If
                        Next first_d
                    Else

                        For first_d = BinaryResources.GetInt(1) To time_steps Step next_i
                            If Math.Abs(fx(first_d, comb) * graph_magn_IN_X) > BinaryResources.GetDouble(95) Then

                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY) : x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), xt2, y2, x2, y2, "", BinaryResources.GetInt(1) <> 0, sec_plot.LinePen.Color, font_style)

                            End If
                        Next first_d

                    End If
                End If
                ' When the series' LineWidth exceeds the slot-1 integer, a MarkerSize mark is
                ' drawn at every sample. Its x is the baseline minus the scaled value.
                If sec_plot.LineWidth > BinaryResources.GetInt(1) Then

                    For first_d = BinaryResources.GetInt(1) To time_steps Step BinaryResources.GetInt(0)
                        xp1 = CInt(xt2 - (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                        yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        DrawMarkGR(g, sec_plot.MarkerSize, sec_plot.MarkerSize, xp1, yp1, sec_plot)
                    Next first_d
                End If
                ' Labels the minimum and maximum found by the earlier search. The text is the
                ' value divided by valueDivider and rounded to case_type decimals, followed by a
                ' TextDecoder string and letter. For example, fx 1234.567, divider 1000 and
                ' case_type 2 give 1.23. With hatch, the number is shown without its sign.
                If end_point Then
                    end_value_string = letter
                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(end_point_index_1)) * magnY)
                    x2 = CInt(xt2 + (fx(end_point_index_1, comb) / valueDivider * graph_magn_IN_X))

                    ' The minimum label is drawn only when its value is below the threshold. It is
                    ' right-aligned so its end sits a slot-16 gap left of the point, and raised by
                    ' the slot-18 offset.
                    If fx(end_point_index_1, comb) < BinaryResources.GetDouble(8) Then
                        end_value_string_suffix = Math.Round(fx(end_point_index_1, comb) / valueDivider, case_type) & TextDecoder.Decode("", 57459) & end_value_string
                        If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(end_point_index_1, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 57459) & end_value_string
                        txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                        g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(18))
                    End If
                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(end_point_index_2)) * magnY)
                    x2 = CInt(xt2 + (fx(end_point_index_2, comb) / valueDivider * graph_magn_IN_X))
                    ' The maximum label is drawn only when its value is above the threshold. With
                    ' a magnification at or above the threshold, the label starts slot-21 pixels
                    ' right of the point. Otherwise it is right-aligned to the left, like the
                    ' minimum label.
                    If fx(end_point_index_2, comb) > BinaryResources.GetDouble(8) Then
                        If graph_magn_IN_X >= BinaryResources.GetDouble(8) Then
                            g.DrawString(Math.Round(fx(end_point_index_2, comb) / valueDivider, case_type) & TextDecoder.Decode("", 57459) & end_value_string, font_style, text_color, x2 + BinaryResources.GetInt(21), y2 - BinaryResources.GetInt(18))
                        Else
                            end_value_string_suffix = Math.Round(fx(end_point_index_2, comb) / valueDivider, case_type) & TextDecoder.Decode("", 57459) & end_value_string
                            txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                            g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(18))
                        End If
                    End If

                    'for the end points in range

                    For first_d = BinaryResources.GetInt(1) To time_steps - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' Scans consecutive sample pairs. A pair whose heights match after
                        ' rounding to the slot-16 digit count, but whose values differ, marks a
                        ' jump at one height; both sides of the jump may be labelled.
                        next_i = first_d + BinaryResources.GetInt(0)
                        If Math.Round(yPositions(first_d), BinaryResources.GetInt(16)) = Math.Round(yPositions(next_i), BinaryResources.GetInt(16)) AndAlso Not fx(first_d, comb) = fx(next_i, comb) Then
                            ' With flip_signs, a pair where both values fail to reach the
                            ' threshold is skipped entirely. The two OR-ed tests agree for
                            ' ordinary numbers.
                            If flip_signs AndAlso ((If(Not (fx(first_d, comb) >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And If(Not (fx(next_i, comb) >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) OrElse (fx(first_d, comb) < BinaryResources.GetDouble(8) And fx(next_i, comb) < BinaryResources.GetDouble(8))) Then

                            Else
                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                                x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                                ' Each test (value equals the threshold, index is the maximum's,
                                ' index is the minimum's) becomes 1 or 0 and is compared with the
                                ' slot-1 integer. And evaluates all three, and the label is drawn
                                ' only when all three comparisons hold.
                                If If(fx(first_d, comb) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(first_d = end_point_index_2, 1, 0) = BinaryResources.GetInt(1) And If(first_d = end_point_index_1, 1, 0) = BinaryResources.GetInt(1) Then
                                    end_value_string_suffix = Math.Round(fx(first_d, comb) / valueDivider, case_type) & TextDecoder.Decode("", 57459) & end_value_string
                                    If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(first_d, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 57459) & end_value_string
                                    txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                                    ' For a value above the threshold, the measured width is
                                    ' replaced by the fixed slot-1653 width, so that label's
                                    ' horizontal placement no longer depends on its text length.
                                    If fx(first_d, comb) > BinaryResources.GetDouble(8) Then txt_width = BinaryResources.GetDouble(1653)
                                    g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(26))
                                End If
                                ' The second point of the pair is shifted right by the slot-43
                                ' amount. Its label adds the slot-2 offset to y, while the first
                                ' point's label subtracts the slot-26 offset, which keeps the two
                                ' labels at one height apart.
                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(next_i)) * magnY)
                                x2 = CInt(xt2 + (fx(next_i, comb) / valueDivider * graph_magn_IN_X + BinaryResources.GetDouble(43)))
                                If If(fx(next_i, comb) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(next_i = end_point_index_2, 1, 0) = BinaryResources.GetInt(1) And If(next_i = end_point_index_1, 1, 0) = BinaryResources.GetInt(1) Then
                                    end_value_string_suffix = Math.Round(fx(next_i, comb) / valueDivider, case_type) & TextDecoder.Decode("", 57459) & end_value_string
                                    If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(next_i, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 57459) & end_value_string
                                    txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                                    If fx(next_i, comb) > BinaryResources.GetDouble(8) Then txt_width = BinaryResources.GetDouble(1653)

                                    g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 + BinaryResources.GetInt(2))
                                End If
                            End If

                        End If
                    Next first_d
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Works like the single-column drawing but with two columns per sample, fx and fy. At each
    ''' height the outline steps horizontally from the fx value to the fy value, then runs to the
    ''' next height's fx value. Apart from the outline, only the extreme search reads fy; arrows,
    ''' markers and labels use fx. resultant_style is always overwritten and returned to the caller.
    ''' </summary>
    Public Sub Draw_NewDoublePointGraph(ByRef g As Graphics, ByVal comb As Integer, ByRef fx(,) As Double, ByRef fy(,) As Double, ByRef yPositions() As Double, ByRef valueDivider As Double, ByRef main_plot As GraphSettings, ByRef sec_plot As SeriesStyle, ByRef graph_magn_IN_X As Double, ByRef baselineX As Double, ByVal OriginX As Double, ByVal OriginY As Double, Optional ByRef end_point As Boolean = True, Optional ByRef letter As String = "", Optional ByRef resultant_style As Integer = 0, Optional ByRef fillBrush As Brush = Nothing, Optional ByRef hatch As Boolean = False, Optional ByRef secondary_plot As GraphSettings = Nothing, Optional ByRef case_type As Integer = 0, Optional ByRef font_style As Font = Nothing)

        Dim p_green As New Pen(Color.Black)
        Dim p_green_brush As New SolidBrush(Color.Black)
        Dim i, time_steps, next_i, first_d, xp1, yp1, x2, y2, xt2, yt2, x3 As Integer
        Dim text_color As New SolidBrush(Color.Black)
        Dim txt_width As Double
        Dim magnX As Double = main_plot.XScale
        Dim magnY As Double = main_plot.YScale
        Dim end_point_index_1, end_point_index_2 As Integer
        Dim sup_max_m23, sup_min_m23 As Double
        Dim end_value_string As String
        Dim end_value_string_suffix As String
        Dim linePen As Pen = New Pen(sec_plot.LineColor)
        linePen.Width = BinaryResources.GetFloat(0)
        Dim dblCorner As New System.Drawing.Drawing2D.GraphicsPath()
        Dim OpenPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim dblFill As New System.Drawing.Drawing2D.GraphicsPath()

        If main_plot.DrawCurve Then

            time_steps = yPositions.GetUpperBound(BinaryResources.GetInt(1))
            If end_point Then


                sup_max_m23 = BinaryResources.GetDouble(8)
                sup_min_m23 = BinaryResources.GetDouble(8)
                end_point_index_1 = BinaryResources.GetInt(1)
                end_point_index_2 = BinaryResources.GetInt(1)

                ' Both columns feed one running maximum and one running minimum, so a later fy can
                ' override an index just set by fx. For rows A (fx 2, fy 5) and B (fx 4, fy 1),
                ' both above the start threshold, the maximum index is A's, because 5 beats 4.
                For i = BinaryResources.GetInt(1) To time_steps Step BinaryResources.GetInt(0)

                    If fx(i, comb) > sup_max_m23 Then

                        sup_max_m23 = fx(i, comb)
                        end_point_index_2 = i

                    End If

                    If fx(i, comb) < sup_min_m23 Then

                        sup_min_m23 = fx(i, comb)
                        end_point_index_1 = i
                    End If

                    If fy(i, comb) > sup_max_m23 Then

                        sup_max_m23 = fy(i, comb)
                        end_point_index_2 = i

                    End If

                    If fy(i, comb) < sup_min_m23 Then

                        sup_min_m23 = fy(i, comb)
                        end_point_index_1 = i

                    End If
                Next i
            End If

            sup_max_m23 /= valueDivider : sup_min_m23 /= valueDivider
            xt2 = CInt(OriginX + (baselineX - main_plot.Xmin) * magnX)
            If secondary_plot.HasCustomPosition Then
                xt2 = secondary_plot.CustomPosition.X
            End If

            dblCorner.Reset()

            Try
                xp1 = xt2 : yp1 = yt2
                ' The first row contributes only a horizontal segment from its fx point to its fy
                ' point. xp1 then holds the fy x so the next row's segment starts there.
                first_d = BinaryResources.GetInt(1) : yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                xp1 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                x3 = CInt(xt2 + (fy(first_d, comb) / valueDivider * graph_magn_IN_X))
                dblCorner.AddLine(xp1, yp1, x3, yp1)

                xp1 = x3
                ' Each row adds a segment from the previous row's fy point to this row's fx point,
                ' then a horizontal segment to this row's fy point. With baseline 70 and scaled
                ' values fx 30 and fy 50 at y 100, the row reaches (100,100) and then draws
                ' (100,100)→(120,100).
                For first_d = BinaryResources.GetInt(0) To time_steps Step BinaryResources.GetInt(0)

                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                    x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                    x3 = CInt(xt2 + (fy(first_d, comb) / valueDivider * graph_magn_IN_X))
                    dblCorner.AddLine(xp1, yp1, x2, y2)
                    dblCorner.AddLine(x2, y2, x3, y2)

                    xp1 = x3
                    yp1 = y2

                Next first_d

                ' Unlike the single-column drawing, a FillArea style is always replaced here:
                ' ShowSymbols picks slot 3 and its absence slot 0. Without FillArea, slot 1 is
                ' used.
                If Not sec_plot.FillArea Then
                    resultant_style = BinaryResources.GetInt(1)
                Else
                    If sec_plot.ShowSymbols Then
                        resultant_style = BinaryResources.GetInt(3)
                    Else
                        resultant_style = BinaryResources.GetInt(0)
                    End If
                End If

                Select Case resultant_style

                    ' Same closing geometry as the single-column drawing: the baseline from the
                    ' last row's height to the first's, then the stepped outline.
                    Case 0

                        first_d = time_steps
                        yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        xp1 = xt2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2

                        g.DrawLine(linePen, xp1, yp1, x2, y2)
                        g.DrawPath(sec_plot.LinePen, dblCorner)
                    Case 1
                        ' The closing lines start from the last row's fy point, so the filled
                        ' region is bounded by the stepped outline and the baseline. As before,
                        ' OpenPath shares the dblCorner object.
                        OpenPath = dblCorner
                        first_d = time_steps
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)

                        xp1 = x2
                        yp1 = y2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)
                        OpenPath.CloseFigure()

                        g.FillPath(fillBrush, OpenPath)
                        g.DrawLine(linePen, xp1, yp1, x2, y2)

                    Case 2
                        ' The copied figures keep dblCorner open for the stroke drawn after the
                        ' fill.
                        OpenPath.AddPath(dblCorner, BinaryResources.GetInt(1) <> 0)

                        first_d = time_steps
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)

                        xp1 = x2
                        yp1 = y2
                        first_d = BinaryResources.GetInt(1)
                        y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        x2 = xt2
                        OpenPath.AddLine(xp1, yp1, x2, y2)
                        OpenPath.CloseFigure()

                        g.FillPath(fillBrush, OpenPath)
                        g.DrawPath(sec_plot.LinePen, dblCorner)
                        g.DrawLine(linePen, xp1, yp1, x2, y2)
                    ' This style adds no fill or outline; the bars, markers and labels below still
                    ' run.
                    Case 3


                End Select

                ' Uses the same stride rule as the single-column bars, with arrow lengths taken
                ' from fx only.
                If sec_plot.ShowBars Then
                    txt_width = Math.Abs((yPositions(BinaryResources.GetInt(1)) - yPositions(time_steps)) * magnX)
                    next_i = CInt(txt_width / BinaryResources.GetDouble(195))
                    next_i = CInt(time_steps / next_i)
                    If sec_plot.Smooth = False Then


                        For first_d = time_steps To BinaryResources.GetInt(1) Step BinaryResources.GetInt(1) - next_i
                            If Math.Abs(fx(first_d, comb) * graph_magn_IN_X) > BinaryResources.GetDouble(95) Then

                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                                x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), x2, y2, xt2, y2, "", BinaryResources.GetInt(1) <> 0, sec_plot.LinePen.Color, font_style)

                            End If
                        Next first_d


                    Else

                        For first_d = BinaryResources.GetInt(1) To time_steps Step next_i
                            If Math.Abs(fx(first_d, comb) * graph_magn_IN_X) > BinaryResources.GetDouble(95) Then


                                y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                                x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), xt2, y2, x2, y2, "", BinaryResources.GetInt(1) <> 0, sec_plot.LinePen.Color, font_style)

                            End If
                        Next first_d

                    End If
                End If
                ' Markers follow fx only, at the baseline minus the scaled value, like the
                ' single-column markers.
                If sec_plot.LineWidth > BinaryResources.GetInt(1) Then

                    For first_d = BinaryResources.GetInt(1) To time_steps Step BinaryResources.GetInt(0)
                        xp1 = CInt(xt2 - (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                        yp1 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                        DrawMarkGR(g, sec_plot.MarkerSize, sec_plot.MarkerSize, xp1, yp1, sec_plot)
                    Next first_d

                End If
                ' Label text and position come from fx at the extreme indices, even when the
                ' extreme itself came from fy. The minimum label is drawn only if that fx value is
                ' below the threshold.
                If end_point Then
                    end_value_string = letter

                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(end_point_index_1)) * magnY)
                    x2 = CInt(xt2 + (fx(end_point_index_1, comb) / valueDivider * graph_magn_IN_X))

                    If fx(end_point_index_1, comb) < BinaryResources.GetDouble(8) Then
                        end_value_string_suffix = Math.Round(fx(end_point_index_1, comb) / valueDivider, case_type) & TextDecoder.Decode("", 63213) & end_value_string
                        If end_point_index_1 = 0 Then y2 = y2 - BinaryResources.GetInt(18)
                        If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(end_point_index_1, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 63213) & end_value_string
                        txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                        g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(18))
                    End If
                    y2 = CInt(OriginY + (main_plot.Ymax - yPositions(end_point_index_2)) * magnY)
                    x2 = CInt(xt2 + (fx(end_point_index_2, comb) / valueDivider * graph_magn_IN_X))
                    If fx(end_point_index_2, comb) > BinaryResources.GetDouble(8) Then
                        If end_point_index_2 = 0 Then y2 = y2 - BinaryResources.GetInt(18)
                        If graph_magn_IN_X >= BinaryResources.GetDouble(8) Then

                            g.DrawString(Math.Round(fx(end_point_index_2, comb) / valueDivider, case_type) & TextDecoder.Decode("", 63213) & end_value_string, font_style, text_color, x2 + BinaryResources.GetInt(21), y2 - BinaryResources.GetInt(18))

                        Else
                            end_value_string_suffix = Math.Round(fx(end_point_index_2, comb) / valueDivider, case_type) & TextDecoder.Decode("", 63213) & end_value_string
                            txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                            g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(18))
                        End If
                    End If


                    'for the end points in range
                    For first_d = BinaryResources.GetInt(1) To time_steps - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        next_i = first_d + BinaryResources.GetInt(0)
                        ' Uses the same jump-labelling rule as the single-column drawing, but has
                        ' no flip_signs skip and compares only fx between the two samples.
                        If Math.Round(yPositions(first_d), BinaryResources.GetInt(16)) = Math.Round(yPositions(next_i), BinaryResources.GetInt(16)) AndAlso Not fx(first_d, comb) = fx(next_i, comb) Then


                            y2 = CInt(OriginY + (main_plot.Ymax - yPositions(first_d)) * magnY)
                            x2 = CInt(xt2 + (fx(first_d, comb) / valueDivider * graph_magn_IN_X))
                            If If(fx(first_d, comb) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(first_d = end_point_index_2, 1, 0) = BinaryResources.GetInt(1) And If(first_d = end_point_index_1, 1, 0) = BinaryResources.GetInt(1) Then
                                end_value_string_suffix = Math.Round(fx(first_d, comb) / valueDivider, case_type) & TextDecoder.Decode("", 63213) & end_value_string
                                If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(first_d, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 63213) & end_value_string
                                txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                                If fx(first_d, comb) > BinaryResources.GetDouble(8) Then txt_width = BinaryResources.GetDouble(1653)
                                g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 - BinaryResources.GetInt(26))
                            End If
                            y2 = CInt(OriginY + (main_plot.Ymax - yPositions(next_i)) * magnY)
                            x2 = CInt(xt2 + (fx(next_i, comb) / valueDivider * graph_magn_IN_X + BinaryResources.GetDouble(43)))
                            If If(fx(next_i, comb) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(next_i = end_point_index_2, 1, 0) = BinaryResources.GetInt(1) And If(next_i = end_point_index_1, 1, 0) = BinaryResources.GetInt(1) Then
                                end_value_string_suffix = Math.Round(fx(next_i, comb) / valueDivider, case_type) & TextDecoder.Decode("", 63213) & end_value_string
                                If hatch Then end_value_string_suffix = Math.Abs(Math.Round(fx(next_i, comb) / valueDivider, case_type)) & TextDecoder.Decode("", 63213) & end_value_string
                                txt_width = g.MeasureString(end_value_string_suffix, font_style).Width
                                If fx(next_i, comb) > BinaryResources.GetDouble(8) Then txt_width = BinaryResources.GetDouble(1653)


                                g.DrawString(end_value_string_suffix, font_style, text_color, x2 - BinaryResources.GetInt(16) - txt_width, y2 + BinaryResources.GetInt(2))
                            End If


                        End If
                    Next first_d
                End If


            Catch ex As Exception

            End Try
        End If

    End Sub
End Module
