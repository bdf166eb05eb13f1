' Draws one data series and the graph axes onto a GDI+ Graphics surface, turning data values into
' pixels with the offsets and scales held in GraphSettings. Both methods use the same mapping: x =
' GraphX0 + (X - Xmin) * XScale (or log10(X) - logmin on a log axis), and y counts from GraphY0,
' starting at Ymax when DrawCurve is set and at Ymin otherwise. Points and grid therefore line up
' only while the formulas in DrawDataSeries and DrawGraphAxes stay in step.
Partial Module GraphDrawing2
    'draw a set of data to a graph    
    Sub DrawDataSeries(ByRef g As Graphics, ByVal GraphX0 As Double, ByVal GraphY0 As Double,
                    ByRef ds As SeriesStyle, ByRef Gt As GraphSettings,
                    ByRef Dat() As DataPoint, ByVal UB As Integer,
                    ByRef fnt As Font, ByRef ilo As Integer,
                    ByRef DrawingRegressionLine As Boolean, ByRef RegAlpha As Integer)

        Dim i As Integer
        ' Every data label is drawn at a fixed offset from its point: d2 * 16 = 80 pixels to the
        ' left and d2 * 5.25 = 26.25 pixels up.
        Const d2 As Double = 5.0
        Dim x2, y2 As Integer
        Dim px, py As Integer
        Dim css As String
        Dim X0, Y0 As Double
        Dim Xsign, Ysign As Integer
        Dim TxtBrush As New SolidBrush(Color.Black)
        Dim logmin As Double
        Dim ilast As Integer = UB
        ' A UB below 1 means draw through the last element of the array; for example, UB = 0 with
        ' Dat(0 To 50) gives ilast = 50.
        If ilast < 1 Then ilast = Dat.GetUpperBound(0)
        ' logmin stays 0 when Xmin is below 0.01, so log positions are then measured from log10 =
        ' 0, that is X = 1; with Xmin = 10, logmin = 1 and X = 100 lands 1 * XScale right of
        ' GraphX0.
        If Gt.Xmin >= 0.01 Then logmin = Math.Log(Gt.Xmin, 10)
        ' Any exception while reading the axis settings ends the sub before anything is drawn; the
        ' drawing below has no such guard.
        Try
            If Not Gt.ReverseXAxis Then
                ' On a reversed axis, distances are measured back from Xmax; with Xmin = 0, Xmax =
                ' 10, XScale = 20 and GraphX0 = 50, X = 4 maps to 130 normally and to 50 + (4 -
                ' 10) * -1 * 20 = 170 when reversed.
                Xsign = 1 : X0 = Gt.Xmin
            Else
                Xsign = -1 : X0 = Gt.Xmax
            End If
            If Not Gt.DrawCurve Then
                ' These choices match DrawGraphAxes: with DrawCurve, py = GraphY0 + (Ymax - Y) *
                ' YScale; otherwise py = GraphY0 + (Y - Ymin) * YScale.
                Ysign = 1 : Y0 = Gt.Ymin
            Else
                Ysign = -1 : Y0 = Gt.Ymax
            End If
        Catch
            Exit Sub
        End Try

        Dim DataPen = ds.LinePen
        ' Only the alpha is replaced and the RGB values are kept; Color.FromArgb throws
        ' ArgumentException if RegAlpha is outside 0 to 255.
        If DrawingRegressionLine Then DataPen.Color = Color.FromArgb(RegAlpha, DataPen.Color.R, DataPen.Color.G, DataPen.Color.B)

        'linear plot
        x2 = CInt(GraphX0 + (Dat(1).X - X0) * Xsign * Gt.XScale)
        'logscale x-axis   
        If Gt.LogXAxis Then
            ' On a log axis the start point is recomputed, so the linear value from the line above
            ' is discarded.
            x2 = CInt(GraphX0 + (Math.Log(Dat(1).X, 10) - logmin) * Xsign * Gt.XScale)
        End If
        ' The line loops start from element 1, so with ilo = 1 the first segment runs from element
        ' 1 to itself and each later segment joins consecutive points.
        y2 = CInt(GraphY0 + (Dat(1).Y - Y0) * Ysign * Gt.YScale)

        'LINES ONLY
        If Not Gt.LogXAxis Then
            ' LineWidth 0 draws plain lines and a width above 1 draws lines plus marks; a width of
            ' exactly 1 draws neither here, although labels are still drawn.
            If ds.LineWidth = 0 Then
                For i = ilo To ilast
                    px = CInt(GraphX0 + (Dat(i).X - X0) * Xsign * Gt.XScale)
                    py = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    ' x2 and y2 carry the previous point's pixel position, so each segment joins
                    ' the previous point to the current one.
                    g.DrawLine(DataPen, x2, y2, px, py)
                    x2 = px : y2 = py
                Next i
            End If
            'LINES AND POINTS
            If ds.LineWidth > 1 Then
                'start line and point
                DrawMark(g, x2, y2, ds)
                'remaining lines
                For i = ilo To ilast
                    px = CInt(GraphX0 + (Dat(i).X - X0) * Xsign * Gt.XScale)
                    py = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    g.DrawLine(DataPen, x2, y2, px, py)
                    ' Each mark is drawn after its segment, so it sits on top of the line end.
                    DrawMark(g, px, py, ds)
                    x2 = px : y2 = py
                Next i
            End If
            ' Label loops always start at element 1 regardless of ilo. Both flags give "(x, y)",
            ' ShowDataLabels alone gives y, ShowCaption alone gives x, and neither draws no
            ' labels.
            If ds.ShowCaption And ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Dat(i).X - X0) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    ' Values are rounded to 3 decimals; for example, X = 2.34567 and Y = 10 gives
                    ' "(2.346, 10)".
                    css = "(" & Math.Round(Dat(i).X, 3) & ", " & Math.Round(Dat(i).Y, 3) & ")"
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            ElseIf Not ds.ShowCaption And ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Dat(i).X - X0) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    css = Math.Round(Dat(i).Y, 3).ToString
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            ElseIf ds.ShowCaption And Not ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Dat(i).X - X0) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    css = Math.Round(Dat(i).X, 3).ToString
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            End If
            'end LINEAR 
        Else
            'logscale plot
            'lines only
            If ds.LineWidth = 0 Then
                For i = ilo To ilast
                    ' Math.Log gives -Infinity for X = 0 and NaN for X < 0, and CInt turns either
                    ' into an OverflowException, which is outside the Try; only x is logarithmic,
                    ' while y stays linear.
                    px = CInt(GraphX0 + (Math.Log(Dat(i).X, 10) - logmin) * Xsign * Gt.XScale)
                    py = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    g.DrawLine(DataPen, x2, y2, px, py)
                    x2 = px : y2 = py
                Next i
            End If
            'LINES AND POINTS
            If ds.LineWidth > 1 Then
                'initial line and point
                DrawMark(g, x2, y2, ds)
                'remaining lines
                For i = ilo To ilast
                    px = CInt(GraphX0 + (Math.Log(Dat(i).X, 10) - logmin) * Xsign * Gt.XScale)
                    py = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    g.DrawLine(DataPen, x2, y2, px, py)
                    DrawMark(g, px, py, ds)
                    x2 = px : y2 = py
                Next i
            End If
            ' The label branches match the linear case except that x positions use log10.
            If ds.ShowCaption And ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Math.Log(Dat(i).X, 10) - logmin) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    css = "(" & Math.Round(Dat(i).X, 3) & ", " &
                             Math.Round(Dat(i).Y, 3) & ")"
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            ElseIf Not ds.ShowCaption And ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Math.Log(Dat(i).X, 10) - logmin) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    css = Math.Round(Dat(i).Y, 3).ToString
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            ElseIf ds.ShowCaption And Not ds.ShowDataLabels Then
                For i = 1 To ilast
                    x2 = CInt(GraphX0 + (Math.Log(Dat(i).X, 10) - logmin) * Xsign * Gt.XScale)
                    y2 = CInt(GraphY0 + (Dat(i).Y - Y0) * Ysign * Gt.YScale)
                    css = Math.Round(Dat(i).X, 3).ToString
                    g.DrawString(css, fnt, TxtBrush, CSng(x2 - d2 * 16), CSng(y2 - d2 * 5.25))
                Next i
            End If
        End If
    End Sub


    ''' <summary>
    ''' Draws the x-axis part (axis line, label, major and minor verticals) and then the y-axis part
    ''' (axis line, label, ticks and horizontal grids). The y part uses one of two branches chosen
    ''' by DrawCurve, and the pens are swapped between the two parts.
    ''' </summary>
    Sub DrawGraphAxes(ByRef g As Graphics, ByVal GraphX0 As Double, ByVal GraphY0 As Integer, ByRef Gt As GraphSettings, ByRef LabelFnt As Font, ByRef Lfnt2 As Font)
        Dim d5 As Integer
        Dim i, j As Integer
        Dim pn1 As Pen
        Dim pn1min As Pen
        Dim PnGrid As Pen
        Dim px, py As Integer
        Dim css As String
        Dim x0, x2, y2 As Integer
        Dim x1_minor As Integer
        Dim GraphX2, GraphY2 As Integer
        Dim xGridTop, xGridBottom As Integer
        Dim minorgridbottom As Integer
        Dim m_LabelBrush As New SolidBrush(Color.Black)
        pn1 = Gt.FramePen
        PnGrid = Gt.MinorGridPen
        pn1min = Gt.MajorGridPen
        Dim Xprime, Yprime As Double
        ' The whole x-axis part runs only for a non-reversed axis; when ReverseXAxis is set, only
        ' the y part below is drawn.
        If Not Gt.ReverseXAxis Then
            'Get starting point of axes, with y=0, x=Xmin
            GraphX2 = CInt(GraphX0) : GraphY2 = GraphY0
            'Get end point of x-axis, y=0, x=Xmax
            x2 = CInt(GraphX2 + Math.Abs(Gt.Xmax - Gt.Xmin) * Gt.XScale)
            y2 = GraphY0
            ' Vertical grid lines span the full y range in pixels: |Ymax - Ymin| * YScale below
            ' GraphY0.
            minorgridbottom = CInt(GraphY0 + Math.Abs(Gt.Ymax - Gt.Ymin) * Gt.YScale)
            ' xGridTop, the pixel of Xmax, is also the right end of the y-axis horizontal grid
            ' lines; it is set only here, so it keeps its default of 0 when ReverseXAxis is set.
            xGridTop = CInt(GraphX2 + Math.Abs(Gt.Xmax - Gt.Xmin) * Gt.XScale)
            'X-AXIS LINE AND XMIN,XMAX LABELS
            g.DrawLine(pn1, GraphX2, GraphY2, x2, y2)
            If Not Gt.DrawCurve Then
                ' The label position comes from the axis end points and is shifted left 3 pixels
                ' per character, and DrawCurve puts it on the opposite side of GraphY2.
                g.DrawString(Gt.XLabel, LabelFnt, m_LabelBrush, CSng((GraphX2 + x2) / BinaryResources.GetDouble(11) - Gt.XLabel.Length * 3), CSng(GraphY2 + BinaryResources.GetInt(42)))
            Else
                g.DrawString(Gt.XLabel, LabelFnt, m_LabelBrush, CSng((GraphX2 + x2) / BinaryResources.GetDouble(11) - Gt.XLabel.Length * 3), CSng(GraphY2 - BinaryResources.GetInt(37)))
            End If
            'increment graph axes
            x0 = CInt(GraphX0)
            If Gt.DrawCurve Then
                ' y2 becomes the far end of the major lines, PlotWidth on one side of GraphY0 or
                ' the other, and xGridBottom is the end of the minor tick marks.
                y2 = GraphY0 + Gt.PlotWidth
                xGridBottom = CInt(GraphY0 + Gt.PlotWidth / BinaryResources.GetDouble(11))
            Else
                y2 = GraphY0 - Gt.PlotWidth
                xGridBottom = GraphY0 - Gt.MarginLeft
            End If
            'Draw loop from x=Xmin to xMax
            Dim X As Double
            ' For example, Xmin = 0, Xmax = 10 and MinValue = 2 give major positions at 0, 2, 4,
            ' 6, 8 and 10. A MinValue of 0 never advances X, and X builds up by repeated addition,
            ' so floating-point drift can skip the last value.
            For X = Gt.Xmin To Gt.Xmax Step Gt.MinValue
                x0 = CInt(GraphX0 + (X - Gt.Xmin) * Gt.XScale)
                'draw major grid lines
                If Gt.ShowFill Then g.DrawLine(pn1, x0, GraphY2, x0, y2)
                'draw vertical gridlines
                If Gt.ShowPoints Then g.DrawLine(PnGrid, x0, GraphY2, x0, minorgridbottom)
                'draw labels
                If Gt.ShowFill Or Gt.ShowPoints Then
                    ' Major labels are rounded to 2 decimals and start 5 pixels left of the line.
                    css = CStr(Math.Round(X, 2))
                    If Gt.DrawCurve Then
                        g.DrawString(css, Lfnt2, m_LabelBrush, CSng(x0 - 5), CSng(GraphY2 - BinaryResources.GetInt(42)))
                    Else
                        g.DrawString(css, Lfnt2, m_LabelBrush, CSng(x0 - 5), CSng(GraphY2 + BinaryResources.GetInt(21)))
                    End If
                End If
                'draw x-axis minor tickmarks
                If Gt.AbsoluteLabels And X < Gt.Xmax Then
                    ' Minor positions fill the space between majors but leave out the majors
                    ' themselves; with MinValue = 2, MaxValue = 0.5 and X = 4, they are 4.5, 5.0
                    ' and 5.5. The Xprime <= Xmax test clips the last interval.
                    For Xprime = X + Gt.MaxValue To X + Gt.MinValue - Gt.MaxValue Step Gt.MaxValue
                        x0 = CInt(GraphX0 + (Xprime - Gt.Xmin) * Gt.XScale)
                        If Xprime <= Gt.Xmax Then g.DrawLine(pn1, x0, GraphY2, x0, xGridBottom)
                    Next Xprime
                End If
                'x 1-axis minor gridlines
                If Gt.AutoScale And X < Gt.Xmax Then
                    ' These use the same minor positions as the ticks above, but run the full
                    ' height down to minorgridbottom with MajorGridPen.
                    For Xprime = X + Gt.MaxValue To X + Gt.MinValue - Gt.MaxValue Step Gt.MaxValue
                        x0 = CInt(GraphX0 + (Xprime - Gt.Xmin) * Gt.XScale)
                        If Xprime <= Gt.Xmax Then g.DrawLine(pn1min, x0, GraphY2, x0, minorgridbottom)
                    Next Xprime
                End If
            Next X
            'end first loop (xmajor or xmininor)
        End If
        '        FIRST LOOP--TO DRAW X-AXIS (AND GRIDS)
        '        SECOND  LOOP -- TO DRAW Y-AXIS AND GRIDS
        pn1 = Gt.AxisPen
        ' For the y part, pn1 is the axis and major-tick pen, PnGrid draws the horizontal lines at
        ' labelled values, and pn1min draws the minor horizontal lines.
        PnGrid = Gt.ZeroLinePen
        pn1min = Gt.TickPen

        ' Ymax sits at GraphY0 and lower values go to larger pixel y; with Ymax = 10, Ymin = 0,
        ' YScale = 30 and GraphY0 = 40, Y = 4 maps to 220 and Ymin to 340 (y2).
        If Gt.DrawCurve Then
            GraphX2 = CInt(GraphX0) : GraphY2 = GraphY0
            'Get end point of y-axis, y=Ymax, x=0
            x2 = CInt(GraphX0)
            y2 = CInt(GraphY2 + Math.Abs(Gt.Ymax - Gt.Ymin) * Gt.YScale)
            'y-axis and labels
            g.DrawLine(pn1, GraphX2, GraphY2, x2, y2)
            px = CInt(GraphX0 + (Gt.Xmax - Gt.Xmin) * Gt.XScale)
            ' Enabled adds a vertical line at the Xmax pixel and also turns on the horizontal grid
            ' lines below.
            If Gt.Enabled = True Then g.DrawLine(pn1, px, GraphY2, px, y2)


            'grid line of intial ytics
            i = Gt.YLabel.IndexOf("(")
            ' A "(" that is not the first character gets three spaces put before it, so "Load(kN)"
            ' becomes "Load   (kN)"; a missing "(" (-1) or one at position 0 leaves the label
            ' unchanged.
            If i > 0 Then
                css = Gt.YLabel.Substring(0, i) & "   "
                j = Gt.YLabel.Length
                css = css & Gt.YLabel.Substring(i, j - i)
            Else
                css = Gt.YLabel
            End If
            g.DrawString(css, LabelFnt, m_LabelBrush, CSng(GraphX2 - BinaryResources.GetInt(293)), CSng((GraphY2 + y2) / BinaryResources.GetDouble(11)))
            'two loops: OUTER--TICMARKS & INNER--GRIDLINES
            x0 = CInt(GraphX0 + Gt.PlotHeight)
            ' Major ticks run from the axis to GraphX0 + PlotHeight (x0), and minor ticks run to
            ' GraphX0 + MarginTop.
            x1_minor = CInt(GraphX0 + Gt.MarginTop)
            Dim Y As Double
            ' The loop steps down from Ymax; for example, Ymax = 10, Ymin = 0 and Offset = 2.5
            ' give 10, 7.5, 5, 2.5 and 0. An Offset of 0 never advances Y, and a negative Offset
            ' gives no passes.
            For Y = Gt.Ymax To Gt.Ymin Step -Gt.Offset
                'y-axis tickmarks and labels 
                py = CInt(GraphY2 + (Gt.Ymax - Y) * Gt.YScale)
                If Gt.ShowBorder = True Then g.DrawLine(pn1, GraphX2, py, x0, py)
                If Gt.Enabled = True Then g.DrawLine(PnGrid, GraphX2, py, xGridTop, py)
                'y-axis labels
                If Gt.ShowBorder = True Or Gt.Enabled = True Then
                    css = CStr(Math.Round(Y, 2))
                    ' Labels are right-aligned: each is drawn d5 pixels left of the axis, where d5
                    ' is its measured width plus a fixed gap, with a lower limit from the resource
                    ' value.
                    d5 = CInt(g.MeasureString(css, Lfnt2).ToPointF.X + BinaryResources.GetFloat(3))
                    d5 = Math.Max(d5, BinaryResources.GetInt(21))
                    g.DrawString(css, Lfnt2, m_LabelBrush, CSng(GraphX2 - d5), CSng(py - BinaryResources.GetInt(18)))
                End If
                'now draw minorgrids from Ya-Yb (y-increment)
                If Gt.ShowAxisNames And Y > Gt.Ymin Then
                    ' Minor positions lie strictly between two majors; with Y = 10, Offset = 2.5
                    ' and Spacing = 0.5, they are 9.5, 9, 8.5 and 8. Yprime > Ymin keeps the last
                    ' interval from going below Ymin.
                    For Yprime = Y - Gt.Spacing To (Y - Gt.Offset + Gt.Spacing) Step -Gt.Spacing
                        If Yprime > Gt.Ymin Then
                            py = CInt(GraphY2 + (Gt.Ymax - Yprime) * Gt.YScale)
                            g.DrawLine(pn1, GraphX2, py, x1_minor, py)
                        End If
                    Next
                End If
                'y-axis minorgridlines
                If Gt.Visible And Y > Gt.Ymin Then
                    For Yprime = Y - Gt.Spacing To (Y - Gt.Offset + Gt.Spacing) Step -Gt.Spacing
                        If Yprime > Gt.Ymin Then
                            py = CInt(GraphY2 + (Gt.Ymax - Yprime) * Gt.YScale)
                            g.DrawLine(pn1min, GraphX2, py, xGridTop, py)
                        End If
                    Next
                End If
            Next Y
            'End FIRST IF grouping
        End If
        ' Here Ymin sits at GraphY0 and py = GraphY0 + (Y - Ymin) * YScale, which matches
        ' DrawDataSeries when DrawCurve is off.
        If Not Gt.DrawCurve Then
            'preamble
            GraphX2 = CInt(GraphX0) : GraphY2 = GraphY0
            'Get end point of y-axis, y=Ymax, x=0
            x2 = CInt(GraphX0)
            y2 = CInt(GraphY2 + Math.Abs(Gt.Ymax - Gt.Ymin) * Gt.YScale)
            'y-axis and labels
            g.DrawLine(pn1, GraphX2, GraphY2, x2, y2)
            px = CInt(GraphX0 + (Gt.Xmax - Gt.Xmin) * Gt.XScale)


            If Gt.Enabled = True Then g.DrawLine(pn1, px, GraphY2, px, y2)

            'grid line of intial ytics
            i = Gt.YLabel.IndexOf("(")
            If i > 0 Then
                css = Gt.YLabel.Substring(0, i) & "   "
                j = Gt.YLabel.Length
                css = css & Gt.YLabel.Substring(i, j - i)
            Else
                css = Gt.YLabel
            End If
            g.DrawString(css, LabelFnt, m_LabelBrush, CSng(GraphX2 - BinaryResources.GetInt(293)), CSng((GraphY2 + y2) / BinaryResources.GetDouble(11)))
            'two loops: OUTER--TICMARKS & INNER--GRIDLINES
            x0 = CInt(GraphX0 + Gt.PlotHeight)
            x1_minor = CInt(GraphX0 + Gt.MarginTop)
            Dim Y As Double
            For Y = Gt.Ymax To Gt.Ymin Step -Gt.Offset
                'y-axis tickmarks and labels 
                py = CInt(GraphY2 + (Y - Gt.Ymin) * Gt.YScale)
                If Gt.ShowBorder = True Then g.DrawLine(pn1, GraphX2, py, x0, py)
                If Gt.Enabled = True Then g.DrawLine(PnGrid, GraphX2, py, xGridTop, py)
                'y-axis labels
                If Gt.ShowBorder = True Or Gt.Enabled = True Then
                    css = CStr(Math.Round(Y, 2))
                    css = CStr(Math.Round(Y, 2))
                    ' This branch sets no lower limit on d5, so a short label sits as close to the
                    ' axis as its measured width allows.
                    d5 = CInt(g.MeasureString(css, Lfnt2).ToPointF.X + BinaryResources.GetFloat(3))
                    g.DrawString(css, Lfnt2, m_LabelBrush, CSng(GraphX2 - d5), CSng(py - BinaryResources.GetInt(18)))
                End If
                'now draw minorgrids from Ya-Yb (y-increment)
                If Gt.ShowAxisNames And Y > Gt.Ymin Then
                    For Yprime = Y - Gt.Spacing To (Y - Gt.Offset + Gt.Spacing) Step -Gt.Spacing
                        ' Positions are not compared with Ymin here; the outer Y > Ymin test is
                        ' the only bound.
                        py = CInt(GraphY2 + (Yprime - Gt.Ymin) * Gt.YScale)
                        g.DrawLine(pn1, GraphX2, py, x1_minor, py)
                    Next
                End If
                'y-axis minorgridlines
                If Gt.Visible And Y > Gt.Ymin Then
                    For Yprime = Y - Gt.Spacing To (Y - Gt.Offset + Gt.Spacing) Step -Gt.Spacing
                        py = CInt(GraphY2 + (Yprime - Gt.Ymin) * Gt.YScale)
                        g.DrawLine(pn1min, GraphX2, py, xGridTop, py)
                    Next
                End If
            Next Y
        End If
        'End BIG IF STATEMENT
    End Sub


End Module
