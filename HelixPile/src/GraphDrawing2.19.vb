Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    ''' <summary>
    ''' Draws one data series as a polyline: y picks each point's vertical position, and x picks its
    ''' horizontal distance from a baseline column at Xbase. It can also fill the area between the
    ''' line and that baseline, and add horizontal arrows, point markers and value labels.
    ''' Lytab.DrawCurve chooses the vertical direction; the two branches otherwise take the same
    ''' steps. LineType is overwritten from LxTab and returned to the caller.
    ''' </summary>
    Public Sub Draw_NewSingleArrayGraph(ByRef gr As Graphics,
                                  ByRef x() As Double, ByRef y() As Double, ByRef valueDivider As Double,
                                  ByRef Lytab As GraphSettings, ByRef LxTab As SeriesStyle, ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal Xo As Double, ByVal yo As Double,
                                  ByRef DrawMaxValue As Boolean, ByRef unitnom As String, ByRef LineType As Integer, ByRef FillBrush As Brush, ByRef xminusSigns As Boolean,
                                  ByRef FillTab As GraphSettings, ByRef Decimals As Integer, ByRef Efont As Font)
        '******************Draw a set of lines from an array***********

        Dim myBlackPen As New Pen(Color.Black)
        ' MyPen refers to the series' own LinePen, so raising its width to the resource minimum
        ' here also changes the pen kept in LxTab.
        Dim MyPen As Pen = LxTab.LinePen
        MyPen.Width = Math.Max(MyPen.Width, BinaryResources.GetFloat(0))
        Dim MYblackBrush As New SolidBrush(Color.Black)
        Dim i As Integer, j As Integer, N As Integer
        Dim pos1 As Integer                             'screen cordinates of a point in the tabular plot
        Dim pos2 As Integer
        Dim pp As Integer
        Dim Para As Double, xmax As Double, Xmin As Double
        Dim BoldBrush As New SolidBrush(Color.Black)
        Dim ScaleX As Double = Lytab.XScale
        Dim ScaleY As Double = Lytab.YScale
        Dim BoldText As String
        Dim Magnitude As String
        Dim Zeroval As Double
        Dim xmaxIndex As Integer
        Dim xminIndex As Integer
        ' syPen strokes the closing segment along the baseline, using the series color, a fixed
        ' resource width and the same dash style as the line.
        Dim syPen As New Pen(LxTab.LineColor)
        syPen.Width = BinaryResources.GetFloat(0)
        syPen.DashStyle = LxTab.LinePen.DashStyle
        Dim pth As New GraphicsPath   'path of the tabucal plot
        Dim pth2 As New GraphicsPath   'path of the tabucal plot yrelat Shaded variabile
        Dim pth3 As New GraphicsPath   'path of the real laot yrelat Shaded variabile
        Dim Xbase As Integer
        Dim Ystart As Integer
        Dim Ycurrent As Integer
        Dim Yend As Integer
        Dim k As Integer
        Dim NumberOfLabels As Integer

        ' When DrawCurve is True, a point's screen y is yo + (Lytab.Ymax - y) * ScaleY, so larger
        ' y values are drawn higher up.
        If Lytab.DrawCurve Then
            ' x is read at the same indices as y, so x needs at least as many elements as y, and y
            ' needs at least two, because index 1 is read before the loop.
            N = y.GetUpperBound(0)

            ' The extremes are found only with DrawMaxValue. Both start from the same resource
            ' value, so a point becomes the maximum only if it exceeds that value and the minimum
            ' only if it is below it; when no point does, both indices stay 0.
            If DrawMaxValue Then
                xmax = BinaryResources.GetDouble(8)
                Xmin = BinaryResources.GetDouble(8)
                xminIndex = 0
                xmaxIndex = 0
                For i = 0 To N
                    If x(i) > xmax Then
                        xmax = x(i)
                        xmaxIndex = i
                    End If
                    If x(i) < Xmin Then
                        Xmin = x(i)
                        xminIndex = i
                    End If
                Next i

            End If
            xmax = xmax / valueDivider
            Xmin = Xmin / valueDivider

            'draw tabular plot

            Xbase = CInt(Xo + (baselineX - Lytab.Xmin) * ScaleX)           'setting up coordinates of tab-ref   
            ' Xbase, set just above, is where baselineX falls on the horizontal scale; a custom
            ' position on FillTab replaces it.
            If FillTab.HasCustomPosition Then Xbase = FillTab.CustomPosition.X
            pth.Reset()

            ' All drawing below runs inside one Try with an empty Catch, so any exception stops
            ' drawing silently and keeps what was already drawn. Examples are an index past the
            ' end of x, or CInt overflowing on a huge or undefined coordinate, as a valueDivider
            ' of 0 produces.
            Try
                pos1 = Xbase
                Ystart = 0
                j = 0
                ' Trace with yo = 40, Ymax = 100, ScaleY = 2 and y = 15: the point sits at 40 + 85
                ' * 2 = 210.
                Ystart = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                ' Horizontal offsets use valueDivider and valueMultiplier rather than ScaleX: for
                ' x = 50, valueDivider 10 and valueMultiplier 4, the point sits 20 pixels right of
                ' Xbase.
                pos1 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                j = 1

                Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                pos2 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                pth.AddLine(pos1, Ystart, pos2, Yend)
                ' Each pass adds the segment from the previous point to point j, so the path runs
                ' through points 0 to N in order; pos1 and Ystart end at point N, where the
                ' closing segments start.
                For j = 1 To N
                    Ycurrent = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                    pos2 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                    pth.AddLine(pos1, Ystart, pos2, Ycurrent)
                    pos1 = pos2
                    Ystart = Ycurrent

                Next j

                ' The LineType passed in is replaced: no FillArea gives 0, and FillArea alone
                ' gives 1. FillArea with ShowSymbols takes a resource value and runs whichever
                ' case equals it.
                If Not LxTab.FillArea Then
                    LineType = 0
                ElseIf LxTab.ShowSymbols Then
                    LineType = BinaryResources.GetInt(3)
                Else
                    LineType = 1
                End If

                Select Case LineType

                    ' Case 0 fills nothing, and the line itself is stroked only when ShowSymbols
                    ' is set.
                    Case 0
                        j = N
                        Ystart = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos1 = Xbase

                        j = 0

                        Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos2 = Xbase
                        If LxTab.ShowSymbols Then gr.DrawPath(LxTab.LinePen, pth)

                    Case 1
                        ' Assigning pth to pth2 makes both names refer to one path object, so the
                        ' closing segments are added to the curve path itself before it is filled.
                        pth2 = pth
                        j = N

                        Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos2 = Xbase
                        ' The region is closed by a segment from point N straight across to the
                        ' baseline at the same height, then along the baseline to the height of
                        ' point 0; CloseFigure joins that back to point 0.
                        pth2.AddLine(pos1, Ystart, pos2, Yend)
                        pos1 = pos2
                        Ystart = Yend

                        j = 0
                        Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)

                        pth2.CloseFigure()
                        gr.FillPath(FillBrush, pth2)
                        ' In this case only the baseline edge is stroked; the curve itself is not
                        ' stroked.
                        gr.DrawLine(syPen, pos1, Ystart, pos2, Yend)

                    Case 2
                        ' AddPath copies the curve's figure into pth2 and leaves pth unchanged, so
                        ' pth can be stroked alone, without the closing edges, after the fill.
                        pth2.AddPath(pth, False)
                        j = N

                        Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)
                        pos1 = pos2
                        Ystart = Yend

                        j = 0
                        Yend = CInt(yo + (Lytab.Ymax - y(j)) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)

                        pth2.CloseFigure()
                        gr.FillPath(FillBrush, pth2)
                        ' The curve is stroked after the fill, so the line is drawn on top of the
                        ' filled area.
                        gr.DrawPath(LxTab.LinePen, pth)
                        gr.DrawLine(syPen, pos1, Ystart, pos2, Yend)

                    ' Case 3 draws neither the line nor a fill.
                    Case 3

                End Select


                If LxTab.ShowBars Then

                    'Draw Ticks on Tabulr Plot

                    Zeroval = Math.Abs((y(0) - y(N)) * ScaleX)

                    ' The arrow step is N divided by how many resource spacings fit into |y(0) -
                    ' y(N)| * ScaleX, with a minimum of 1: with N = 100 and 10 spacings, every
                    ' 10th point gets an arrow.
                    NumberOfLabels = CInt(Zeroval / BinaryResources.GetDouble(195))
                    NumberOfLabels = CInt(N / NumberOfLabels)
                    NumberOfLabels = Math.Max(NumberOfLabels, 1)

                    ' Without Smooth, the points are walked from N down to 0 and each arrow runs
                    ' from the curve to the baseline; with Smooth, they are walked from 0 upward
                    ' and each arrow runs from the baseline to the curve.
                    If Not LxTab.Smooth Then

                        For k = N To 0 Step -NumberOfLabels

                            ' A point gets no arrow when |x * valueMultiplier| does not exceed the
                            ' resource threshold.
                            If Math.Abs(x(k) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Yend = CInt(yo + (Lytab.Ymax - y(k)) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                Draw_Arrow_FromToGR(gr, BinaryResources.GetInt(21), BinaryResources.GetInt(21), pos2, Yend, Xbase, Yend, "", False, LxTab.LinePen.Color, Efont)

                            End If
                        Next k
                    Else

                        For k = 0 To N Step NumberOfLabels

                            If Math.Abs(x(k) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Yend = CInt(yo + (Lytab.Ymax - y(k)) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                Draw_Arrow_FromToGR(gr, BinaryResources.GetInt(21), BinaryResources.GetInt(21), Xbase, Yend, pos2, Yend, "", False, LxTab.LinePen.Color, Efont)

                            End If
                        Next k
                    End If

                End If

                'Draw Points on Tabulr Plot

                If LxTab.LineWidth > 0 Then
                    ' Markers of LxTab.MarkerSize are drawn at every point whenever LineWidth is
                    ' positive.
                    For k = 0 To N
                        pos1 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)
                        Ystart = CInt(yo + (Lytab.Ymax - y(k)) * ScaleY)
                        DrawMarkGR(gr, LxTab.MarkerSize, LxTab.MarkerSize, pos1, Ystart, LxTab)
                    Next k

                End If

                ' Extreme values are labeled as x divided by valueDivider, rounded to Decimals and
                ' followed by unitnom; with xminusSigns, the absolute value is printed instead.
                If DrawMaxValue Then
                    BoldText = unitnom
                    Yend = CInt(yo + (Lytab.Ymax - y(xminIndex)) * ScaleY)
                    pos2 = CInt(Xbase + x(xminIndex) / valueDivider * valueMultiplier)
                    ' When no point fell below the starting value, xminIndex stays 0, and this
                    ' test keeps x(0) from being labeled as a minimum unless x(0) is itself below
                    ' that value.
                    If x(xminIndex) < BinaryResources.GetDouble(8) Then

                        Magnitude = Math.Round(x(xminIndex) / valueDivider, Decimals) & " " & BoldText
                        ' A minimum at the first point is raised by a further resource amount, on
                        ' top of the offset applied when the label is drawn.
                        If xminIndex = 0 Then Yend = Yend - BinaryResources.GetInt(18)

                        If xminusSigns Then
                            Magnitude = Math.Abs(Math.Round(x(xminIndex) / valueDivider, Decimals)) & " " & BoldText
                        End If
                        ' The minimum label is right-aligned: subtracting its measured width Para
                        ' makes the text end a resource gap left of the point.
                        Para = gr.MeasureString(Magnitude, Efont).Width

                        gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(18))

                    End If
                    Yend = CInt(yo + (Lytab.Ymax - y(xmaxIndex)) * ScaleY)
                    pos2 = CInt(Xbase + x(xmaxIndex) / valueDivider * valueMultiplier)
                    If x(xmaxIndex) > BinaryResources.GetDouble(8) Then

                        If xmaxIndex = 0 Then Yend = Yend - BinaryResources.GetInt(18)
                        ' The maximum label goes to the right of the point when valueMultiplier
                        ' reaches the resource value; otherwise it is right-aligned to the left of
                        ' the point, like the minimum label.
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            gr.DrawString(Math.Round(x(xmaxIndex) / valueDivider, Decimals) & " " & BoldText, Efont, BoldBrush, pos2 + BinaryResources.GetInt(21), Yend - BinaryResources.GetInt(18))
                        Else
                            Magnitude = Math.Round(x(xmaxIndex) / valueDivider, Decimals) & " " & BoldText
                            Para = gr.MeasureString(Magnitude, Efont).Width
                            gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(18))
                        End If
                    End If

                    ' Two consecutive points with the same y after rounding, but different x, mark
                    ' a horizontal step. Both ends are labeled, the first above its point and the
                    ' second below, unless an end equals the resource value or is already labeled
                    ' as the maximum or minimum.
                    For k = 0 To N - 1
                        pp = k + 1

                        If Math.Round(y(k), BinaryResources.GetInt(16)) = Math.Round(y(pp), BinaryResources.GetInt(16)) Then
                            If x(k) <> x(pp) Then

                                Yend = CInt(yo + (Lytab.Ymax - y(k)) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                If (x(k) = BinaryResources.GetDouble(8)) = False And (k = xmaxIndex) = False And (k = xminIndex) = False Then

                                    Magnitude = Math.Round(x(k) / valueDivider, Decimals) & " " & BoldText

                                    If xminusSigns Then
                                        Magnitude = Math.Abs(Math.Round(x(k) / valueDivider, Decimals)) & " " & BoldText
                                    End If
                                    Para = gr.MeasureString(Magnitude, Efont).Width
                                    ' For values above the resource value, the measured width is
                                    ' replaced by a fixed resource width, so those labels sit at a
                                    ' fixed offset from the point instead of ending at it.
                                    If x(k) > BinaryResources.GetDouble(8) Then Para = BinaryResources.GetDouble(1653)

                                    gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(26))
                                End If

                                Yend = CInt(yo + (Lytab.Ymax - y(pp)) * ScaleY)
                                ' The second end's x is shifted by a resource offset before its
                                ' label is placed.
                                pos2 = CInt(Xbase + x(pp) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If (x(pp) = BinaryResources.GetDouble(8)) = False And (pp = xmaxIndex) = False And (pp = xminIndex) = False Then

                                    Magnitude = Math.Round(x(pp) / valueDivider, Decimals) & " " & BoldText

                                    If xminusSigns Then

                                        Magnitude = Math.Abs(Math.Round(x(pp) / valueDivider, Decimals)) & " " & BoldText
                                    End If
                                    Para = gr.MeasureString(Magnitude, Efont).Width
                                    If x(pp) > BinaryResources.GetDouble(8) Then Para = BinaryResources.GetDouble(1653)

                                    gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend + BinaryResources.GetInt(2))

                                End If

                            End If
                        End If

                    Next k

                End If

            Catch ex As Exception

            End Try

        Else       'for blanck tabular plot

            ' This branch repeats the steps of the DrawCurve branch with the vertical mapping yo +
            ' (y - Lytab.Ymin) * ScaleY, so larger y values are drawn lower on screen.
            N = y.GetUpperBound(0)

            If DrawMaxValue Then
                xmax = BinaryResources.GetDouble(8)
                Xmin = BinaryResources.GetDouble(8)
                xminIndex = 0
                xmaxIndex = 0
                For i = 0 To N
                    If x(i) > xmax Then
                        xmax = x(i)
                        xmaxIndex = i
                    End If
                    If x(i) < Xmin Then
                        Xmin = x(i)
                        xminIndex = i
                    End If
                Next i

            End If
            xmax = xmax / valueDivider
            Xmin = Xmin / valueDivider

            'draw tabular plot

            Xbase = CInt(Xo + (baselineX - Lytab.Xmin) * ScaleX)           'setting up coordinates of tab-ref   
            ' As in the other branch, a custom position on FillTab replaces the baseline column
            ' computed from baselineX.
            If FillTab.HasCustomPosition Then Xbase = FillTab.CustomPosition.X
            pth.Reset()

            ' The same empty Catch applies here, so a failure part-way through leaves only the
            ' elements already drawn.
            Try
                pos1 = Xbase
                Ystart = 0
                j = 0
                ' Trace with yo = 40, Ymin = 0, ScaleY = 2 and y = 15: the point sits at 40 + 15 *
                ' 2 = 70, measured downward from yo.
                Ystart = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                pos1 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                j = 1
                Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                pos2 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                pth.AddLine(pos1, Ystart, pos2, Yend)
                For j = 1 To N
                    Ycurrent = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                    pos2 = CInt(Xbase + x(j) / valueDivider * valueMultiplier)

                    pth.AddLine(pos1, Ystart, pos2, Ycurrent)
                    pos1 = pos2
                    Ystart = Ycurrent

                Next j

                ' LineType is chosen from FillArea and ShowSymbols exactly as in the other branch,
                ' and the cases close and fill the region the same way.
                If Not LxTab.FillArea Then
                    LineType = 0
                ElseIf LxTab.ShowSymbols Then
                    LineType = BinaryResources.GetInt(3)
                Else
                    LineType = 1
                End If

                Select Case LineType

                    Case 0
                        j = N
                        Ystart = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos1 = Xbase

                        j = 0
                        Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos2 = Xbase
                        If LxTab.ShowSymbols Then gr.DrawPath(LxTab.LinePen, pth)

                    Case 1
                        pth2 = pth
                        j = N
                        Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)
                        pos1 = pos2
                        Ystart = Yend
                        j = 0
                        Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)

                        pth2.CloseFigure()
                        gr.FillPath(FillBrush, pth2)
                        gr.DrawLine(syPen, pos1, Ystart, pos2, Yend)

                    Case 2
                        pth2.AddPath(pth, False)
                        j = N
                        Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)
                        pos1 = pos2
                        Ystart = Yend

                        j = 0
                        Yend = CInt(yo + (y(j) - Lytab.Ymin) * ScaleY)
                        pos2 = Xbase
                        pth2.AddLine(pos1, Ystart, pos2, Yend)

                        pth2.CloseFigure()
                        gr.FillPath(FillBrush, pth2)
                        gr.DrawPath(LxTab.LinePen, pth)
                        gr.DrawLine(syPen, pos1, Ystart, pos2, Yend)

                    Case 3

                End Select

                ' The arrow step and arrow directions follow the rules of the other branch, using
                ' this branch's vertical mapping.
                If LxTab.ShowBars Then

                    'Draw Ticks on Tabulr Plot

                    Zeroval = Math.Abs((y(0) - y(N)) * ScaleX)

                    NumberOfLabels = CInt(Zeroval / BinaryResources.GetDouble(195))

                    NumberOfLabels = CInt(N / NumberOfLabels)

                    NumberOfLabels = Math.Max(NumberOfLabels, 1)


                    If Not LxTab.Smooth Then

                        For k = N To 0 Step -NumberOfLabels

                            If Math.Abs(x(k) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Yend = CInt(yo + (y(k) - Lytab.Ymin) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                Draw_Arrow_FromToGR(gr, BinaryResources.GetInt(21), BinaryResources.GetInt(21), pos2, Yend, Xbase, Yend, "", False, LxTab.LinePen.Color, Efont)

                            End If
                        Next k
                    Else

                        For k = 0 To N Step NumberOfLabels

                            If Math.Abs(x(k) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Yend = CInt(yo + (y(k) - Lytab.Ymin) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                Draw_Arrow_FromToGR(gr, BinaryResources.GetInt(21), BinaryResources.GetInt(21), Xbase, Yend, pos2, Yend, "", False, LxTab.LinePen.Color, Efont)

                            End If
                        Next k
                    End If

                End If

                'Draw Points on Tabulr Plot

                If LxTab.LineWidth > 0 Then

                    ' Markers again depend on LineWidth being positive, not on ShowSymbols.
                    For k = 0 To N
                        pos1 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)
                        Ystart = CInt(yo + (y(k) - Lytab.Ymin) * ScaleY)
                        DrawMarkGR(gr, LxTab.MarkerSize, LxTab.MarkerSize, pos1, Ystart, LxTab)
                    Next k

                End If

                ' The labels for the extreme values use the same placement rules as in the other
                ' branch, including the extra raise at index 0.
                If DrawMaxValue Then
                    BoldText = unitnom
                    Yend = CInt(yo + (y(xminIndex) - Lytab.Ymin) * ScaleY)
                    pos2 = CInt(Xbase + x(xminIndex) / valueDivider * valueMultiplier)
                    If x(xminIndex) < BinaryResources.GetDouble(8) Then

                        Magnitude = Math.Round(x(xminIndex) / valueDivider, Decimals) & " " & BoldText
                        If xminIndex = 0 Then Yend = Yend - BinaryResources.GetInt(18)

                        If xminusSigns Then
                            Magnitude = Math.Abs(Math.Round(x(xminIndex) / valueDivider, Decimals)) & " " & BoldText
                        End If
                        Para = gr.MeasureString(Magnitude, Efont).Width

                        gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(18))

                    End If

                    Yend = CInt(yo + (y(xmaxIndex) - Lytab.Ymin) * ScaleY)
                    pos2 = CInt(Xbase + x(xmaxIndex) / valueDivider * valueMultiplier)
                    If x(xmaxIndex) > BinaryResources.GetDouble(8) Then

                        If xmaxIndex = 0 Then Yend = Yend - BinaryResources.GetInt(18)
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            gr.DrawString(Math.Round(x(xmaxIndex) / valueDivider, Decimals) & " " & BoldText, Efont, BoldBrush, pos2 + BinaryResources.GetInt(21), Yend - BinaryResources.GetInt(18))
                        Else
                            Magnitude = Math.Round(x(xmaxIndex) / valueDivider, Decimals) & " " & BoldText
                            Para = gr.MeasureString(Magnitude, Efont).Width
                            gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(18))
                        End If
                    End If

                    ' Step labels are found and placed as in the other branch; only the vertical
                    ' mapping of each end differs.
                    For k = 0 To N - 1

                        pp = k + 1

                        If Math.Round(y(k), BinaryResources.GetInt(16)) = Math.Round(y(pp), BinaryResources.GetInt(16)) Then
                            If x(k) <> x(pp) Then

                                Yend = CInt(yo + (y(k) - Lytab.Ymin) * ScaleY)
                                pos2 = CInt(Xbase + x(k) / valueDivider * valueMultiplier)

                                If (x(k) = BinaryResources.GetDouble(8)) = False And (k = xmaxIndex) = False And (k = xminIndex) = False Then

                                    Magnitude = Math.Round(x(k) / valueDivider, Decimals) & " " & BoldText

                                    If xminusSigns Then
                                        Magnitude = Math.Abs(Math.Round(x(k) / valueDivider, Decimals)) & " " & BoldText
                                    End If
                                    Para = gr.MeasureString(Magnitude, Efont).Width
                                    If x(k) > BinaryResources.GetDouble(8) Then Para = BinaryResources.GetDouble(1653)

                                    gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend - BinaryResources.GetInt(26))
                                End If

                                Yend = CInt(yo + (y(pp) - Lytab.Ymin) * ScaleY)
                                pos2 = CInt(Xbase + x(pp) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If (x(pp) = BinaryResources.GetDouble(8)) = False And (pp = xmaxIndex) = False And (pp = xminIndex) = False Then

                                    Magnitude = Math.Round(x(pp) / valueDivider, Decimals) & " " & BoldText

                                    If xminusSigns Then

                                        Magnitude = Math.Abs(Math.Round(x(pp) / valueDivider, Decimals)) & " " & BoldText
                                    End If
                                    Para = gr.MeasureString(Magnitude, Efont).Width
                                    If x(pp) > BinaryResources.GetDouble(8) Then Para = BinaryResources.GetDouble(1653)

                                    gr.DrawString(Magnitude, Efont, BoldBrush, pos2 - BinaryResources.GetInt(16) - Para, Yend + BinaryResources.GetInt(2))

                                End If

                            End If
                        End If

                    Next k

                End If

            Catch ex As Exception

            End Try

        End If

    End Sub
End Module
