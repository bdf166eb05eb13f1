' Draws one series as a curve on a Graphics surface. Each point's value is taken from column xs of
' xv, divided by CF and scaled by sp, and is plotted sideways from a vertical axis at x0, with yv
' giving the vertical position. The curve is built into a GraphicsPath and then, by a drawMode
' chosen from the style's fill and symbol flags, it is outlined, filled back to the axis, or both.
' Later passes add arrows, point markers and value labels, and the labels use the extreme indices
' found by the scan at the start. Everything after the setup runs inside one Try with an empty
' Catch, so any exception ends the drawing without an error.
Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    Public Sub Draw_NewSinglePointGraph(ByRef g As Graphics, ByVal xs As Integer, ByRef xv As Double(,), ByRef yv() As Double, ByRef CF As Double, ByRef xF As GraphSettings, ByRef YF As SeriesStyle, ByRef sp As Double, ByRef bp As Double, ByVal cx As Double, ByVal cy As Double, ByRef writeratio As Boolean, ByRef extremeLabelunit As String, ByRef drawMode As Integer, ByRef ColorInside As Brush, ByRef nnc As Boolean, ByRef xformEX As GraphSettings, ByRef labelratio1 As Integer, ByRef font As Font)
        Dim p As New Pen(Color.Black)
        Dim sf As New SolidBrush(Color.Black)
        Dim i, n, arrowStep, iNode, lx1, ly1, lx2, ly2, x0 As Integer
        Dim React_br As New SolidBrush(Color.Black)
        Dim axisLength As Double
        Dim sx As Double = xF.XScale
        Dim syp As Double = xF.YScale
        Dim minl As Integer, maxl As Integer
        Dim maxres As Double, minres As Double
        Dim labelmin As String, labelmax As String
        Dim ReactPen As New Pen(YF.LineColor)
        ' The reaction pen draws the axis segment along x0. Its width comes from the resource
        ' table, not from the series style.
        ReactPen.Width = BinaryResources.GetFloat(0)
        Dim Graphicspath As New System.Drawing.Drawing2D.GraphicsPath
        Dim GraphicspathInside As New System.Drawing.Drawing2D.GraphicsPath
        Dim GraphicspathLine As New System.Drawing.Drawing2D.GraphicsPath

        If xF.DrawCurve Then

            ' n is the last index used for yv and for the rows of xv. Every loop below runs up to
            ' it.
            n = yv.GetUpperBound(BinaryResources.GetInt(1))

            ' The scan for the smallest and largest value only runs when labels are wanted.
            ' Otherwise minl and maxl are never set and are not read.
            If writeratio Then
                ' Both extremes start from the same constant, so a value only becomes an extreme
                ' if it lies beyond that seed. The labelling pass compares against the same
                ' constant.
                maxres = BinaryResources.GetDouble(8)
                minres = BinaryResources.GetDouble(8)
                minl = BinaryResources.GetInt(1)
                maxl = BinaryResources.GetInt(1)
                For i = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                    If xv(i, xs) > maxres Then
                        maxres = xv(i, xs)
                        maxl = i
                    End If
                    If xv(i, xs) < minres Then
                        minres = xv(i, xs)
                        minl = i
                    End If
                Next

            End If

            ' After this, maxres and minres are in display units, the same units as the label
            ' text, which is xv divided by CF.
            maxres /= CF
            minres /= CF


            ' x0 is the pixel column of the value axis, taken from the bp offset on the x range.
            ' Assigning to an Integer rounds it. For example, cx=20, bp=2, Xmin=0 and sx=5 give
            ' x0=30. A custom position in xformEX replaces this.
            x0 = cx + (bp - xF.Xmin) * sx
            If xformEX.HasCustomPosition Then x0 = xformEX.CustomPosition.X


            Graphicspath.Reset()


            Try

                lx1 = x0
                i = BinaryResources.GetInt(1)
                ' Every point uses the same mapping. Screen y is cy+(Ymax−yv)*syp and screen x is
                ' x0+xv/CF*sp. For example, cy=50, Ymax=10, yv=4 and syp=3 give y=68, and xv=6,
                ' CF=2 and sp=4 give x=42.
                ly1 = cy + (xF.Ymax - yv(i)) * syp
                lx1 = x0 + xv(i, xs) / CF * sp
                i = BinaryResources.GetInt(0)
                ly2 = cy + (xF.Ymax - yv(i)) * syp
                lx2 = x0 + xv(i, xs) / CF * sp

                Graphicspath.AddLine(lx1, ly1, lx2, ly2)

                ' Each pass joins the previous point to the current one and then makes the current
                ' point the start of the next segment. When the loop ends, lx1 and ly1 hold the
                ' last point, which the fill cases below rely on.
                For i = BinaryResources.GetInt(0) To n Step BinaryResources.GetInt(0)

                    ly2 = cy + (xF.Ymax - yv(i)) * syp
                    lx2 = x0 + xv(i, xs) / CF * sp
                    Graphicspath.AddLine(lx1, ly1, lx2, ly2)
                    lx1 = lx2
                    ly1 = ly2
                Next


                '''' draw axis
                If Not YF.FillArea Then
                    ' drawMode is ByRef, so the mode picked here also goes back to the caller.
                    drawMode = BinaryResources.GetInt(1)
                Else
                    If YF.ShowSymbols Then
                        drawMode = BinaryResources.GetInt(3)
                    Else
                        drawMode = BinaryResources.GetInt(0)
                    End If
                End If


                Select Case drawMode

                    ' Draws only the axis segment at x0, between the y of the last point and the y
                    ' of the first point, and then outlines the curve.
                    Case 0
                        i = n
                        ly1 = cy + (xF.Ymax - yv(i)) * syp
                        lx1 = x0
                        i = BinaryResources.GetInt(1)
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        lx2 = x0

                        g.DrawLine(ReactPen, lx1, ly1, lx2, ly2)
                        g.DrawPath(YF.LinePen, Graphicspath)

                    Case 1
                        ' This copies the reference, not the path. The closing lines added below
                        ' therefore also go into Graphicspath.
                        GraphicspathLine = Graphicspath

                        i = n
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        lx2 = x0
                        ' Two lines run from the last curve point to the axis and then along the
                        ' axis back to the first point's height. Closing the figure then gives a
                        ' region bounded by the curve and the axis, which is filled.
                        GraphicspathLine.AddLine(lx1, ly1, lx2, ly2)
                        lx1 = lx2
                        ly1 = ly2


                        i = BinaryResources.GetInt(1)
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        lx2 = x0
                        GraphicspathLine.AddLine(lx1, ly1, lx2, ly2)
                        GraphicspathLine.CloseFigure()
                        g.FillPath(ColorInside, GraphicspathLine)
                        g.DrawLine(ReactPen, lx1, ly1, lx2, ly2)


                    Case 2
                        ' Here the curve is copied into a separate path before closing. The
                        ' outline drawn afterwards therefore shows only the curve, without the
                        ' closing segments.
                        GraphicspathLine.AddPath(Graphicspath, CBool(BinaryResources.GetInt(1)))
                        i = n
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        lx2 = x0
                        GraphicspathLine.AddLine(lx1, ly1, lx2, ly2)
                        lx1 = lx2
                        ly1 = ly2


                        i = BinaryResources.GetInt(1)
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        lx2 = x0
                        GraphicspathLine.AddLine(lx1, ly1, lx2, ly2)
                        GraphicspathLine.CloseFigure()
                        g.FillPath(ColorInside, GraphicspathLine)
                        g.DrawPath(YF.LinePen, Graphicspath)
                        g.DrawLine(ReactPen, lx1, ly1, lx2, ly2)

                    Case 3
                    ' Mode 3, and any other value, draws no curve, fill or axis. The later passes
                    ' still run.
                    Case Else
                End Select


                If YF.ShowBars Then
                    ' The arrow spacing is derived from a length in pixels. arrowStep first holds
                    ' that length divided by a constant, then becomes n divided by it, so a longer
                    ' span gives a smaller step. The Max call keeps the step from falling below
                    ' the constant.
                    axisLength = Math.Abs((yv(BinaryResources.GetInt(1)) - yv(n)) * sx)
                    arrowStep = axisLength / BinaryResources.GetDouble(195)
                    arrowStep = n / arrowStep
                    arrowStep = Math.Max(arrowStep, BinaryResources.GetInt(0))

                    ' The Smooth flag sets both the walking order and the arrow direction. Without
                    ' it, arrows run from each curve point to the axis, walking down from the last
                    ' index. With it, they run from the axis to the point.
                    If Not YF.Smooth Then
                        For i = n To BinaryResources.GetInt(1) Step -arrowStep
                            ' This threshold test uses xv*sp without dividing by CF, so points
                            ' close to the axis get no arrow.
                            If Math.Abs(xv(i, xs) * sp) > BinaryResources.GetDouble(95) Then
                                ly2 = cy + (xF.Ymax - yv(i)) * syp
                                lx2 = x0 + xv(i, xs) / CF * sp

                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21),
                                          BinaryResources.GetInt(21), lx2, ly2, x0, ly2, "", CBool(BinaryResources.GetInt(1)), YF.LinePen.Color, font)
                            End If
                        Next
                    Else
                        For i = BinaryResources.GetInt(1) To n Step arrowStep
                            If Math.Abs(xv(i, xs) * sp) > BinaryResources.GetDouble(95) Then
                                ly2 = cy + (xF.Ymax - yv(i)) * syp
                                lx2 = x0 + xv(i, xs) / CF * sp

                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21),
                                          BinaryResources.GetInt(21), x0, ly2, lx2, ly2, "", CBool(BinaryResources.GetInt(1)), YF.LinePen.Color, font)
                            End If
                        Next


                    End If

                End If

                ' Markers are placed at each point, but their x is measured to the opposite side
                ' of x0 (x0 minus the scaled value).
                If YF.LineWidth > BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                        lx2 = x0 - xv(i, xs) / CF * sp
                        ly2 = cy + (xF.Ymax - yv(i)) * syp
                        DrawMarkGR(g, YF.MarkerSize, YF.MarkerSize, lx2, ly2, YF)
                    Next
                End If

                If writeratio Then
                    labelmin = extremeLabelunit
                    ly1 = cy + (xF.Ymax - yv(minl)) * syp
                    lx2 = x0 + xv(minl, xs) / CF * sp
                    ' The minimum is labelled only if it lies below the scan's seed constant. Its
                    ' label is measured and drawn to the left of the point.
                    If xv(minl, xs) < BinaryResources.GetDouble(8) Then
                        labelmax = Math.Round(xv(minl, xs) / CF, labelratio1) & TextDecoder.Decode("", 62894) & labelmin
                        ' At index 0 the label is raised by an extra offset.
                        If minl = 0 Then ly1 = ly1 - BinaryResources.GetInt(18)
                        ' When nnc is set, the label shows the absolute value of the minimum.
                        If nnc Then labelmax = Math.Abs(Math.Round(xv(minl, xs) / CF, labelratio1)) & TextDecoder.Decode("", 62894) & labelmin


                        axisLength = g.MeasureString(labelmax, font).Width

                        g.DrawString(labelmax, font, React_br, lx2 - BinaryResources.GetInt(16) - axisLength, ly1 - BinaryResources.GetInt(18))

                    End If
                    ly1 = cy + (xF.Ymax - yv(maxl)) * syp
                    lx2 = x0 + xv(maxl, xs) / CF * sp
                    ' The maximum is labelled only if it lies above the seed constant. If sp is at
                    ' or above that constant, the label goes to the right of the point. Otherwise
                    ' it is measured and right-aligned to the left of the point.
                    If xv(maxl, xs) > BinaryResources.GetDouble(8) Then
                        If maxl = 0 Then ly1 = ly1 - BinaryResources.GetInt(18)
                        If sp >= BinaryResources.GetDouble(8) Then
                            g.DrawString(Math.Round(xv(maxl, xs) / CF, labelratio1) & TextDecoder.Decode("", 62894) & labelmin, font, React_br, lx2 + BinaryResources.GetInt(21), ly1 - BinaryResources.GetInt(18))

                        Else
                            labelmax = Math.Round(xv(maxl, xs) / CF, labelratio1) & TextDecoder.Decode("", 62894) & labelmin
                            axisLength = g.MeasureString(labelmax, font).Width
                            g.DrawString(labelmax, font, React_br, lx2 - BinaryResources.GetInt(16) - axisLength, ly1 - BinaryResources.GetInt(18))


                        End If
                    End If


                    ' Each pass compares point i with the next point, iNode. Where yv is equal
                    ' after rounding but xv differs, there is a horizontal step in value at the
                    ' same depth, and both ends of the step can be labelled.
                    For i = BinaryResources.GetInt(1) To n - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        iNode = i + BinaryResources.GetInt(0)
                        If Math.Round(yv(i), BinaryResources.GetInt(16)) = Math.Round(yv(iNode), BinaryResources.GetInt(16)) Then
                            If xv(i, xs) <> xv(iNode, xs) Then


                                ly1 = cy + (xF.Ymax - yv(i)) * syp
                                lx2 = x0 + xv(i, xs) / CF * sp

                                ' The three tests (the value equals the constant, the index is the
                                ' maximum, the index is the minimum) are each compared with the
                                ' same Boolean flag, and all three must match it.
                                If (xv(i, xs) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (i = maxl) = CBool(BinaryResources.GetInt(1)) And (i = minl) = CBool(BinaryResources.GetInt(1)) Then
                                    labelmax = Math.Round(xv(i, xs) / CF, labelratio1) & TextDecoder.Decode("", 62894) & labelmin
                                    If nnc Then labelmax = Math.Abs(Math.Round(xv(i, xs) / CF, labelratio1)) & TextDecoder.Decode("", 62894) & labelmin

                                    axisLength = g.MeasureString(labelmax, font).Width


                                    ' For values above the constant, the measured width is
                                    ' replaced by a fixed offset, which sets the label at a fixed
                                    ' distance from the point.
                                    If xv(i, xs) > BinaryResources.GetDouble(8) Then axisLength = BinaryResources.GetDouble(1653)


                                    g.DrawString(labelmax, font, React_br, lx2 - BinaryResources.GetInt(16) - axisLength, ly1 - BinaryResources.GetInt(26))

                                End If
                                ly1 = cy + (xF.Ymax - yv(iNode)) * syp
                                ' The step's second end is shifted by a fixed amount. Its label is
                                ' drawn below the point, while the first end's label is drawn
                                ' above.
                                lx2 = x0 + xv(iNode, xs) / CF * sp + BinaryResources.GetDouble(43)

                                If (xv(iNode, xs) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (iNode = maxl) = CBool(BinaryResources.GetInt(1)) And (iNode = minl) = CBool(BinaryResources.GetInt(1)) Then
                                    labelmax = Math.Round(xv(iNode, xs) / CF, labelratio1) & TextDecoder.Decode("", 62894) & labelmin
                                    If nnc Then labelmax = Math.Abs(Math.Round(xv(iNode, xs) / CF, labelratio1)) & TextDecoder.Decode("", 62894) & labelmin

                                    axisLength = g.MeasureString(labelmax, font).Width

                                    ' This uses the same fixed offset as the first end, for values
                                    ' above the constant.
                                    If xv(iNode, xs) > BinaryResources.GetDouble(8) Then axisLength = BinaryResources.GetDouble(1653)

                                    g.DrawString(labelmax, font, React_br, lx2 - BinaryResources.GetInt(16) - axisLength, ly1 + BinaryResources.GetInt(2))
                                End If
                            End If
                        End If
                    Next i




                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

End Module
