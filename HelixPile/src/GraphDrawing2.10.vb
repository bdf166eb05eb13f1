' Renders an X–Y chart onto a GDI+ Graphics. DrawGraphAxesRECTGR draws the axes with major and
' minor ticks, grid lines and labels. DrawDataSeriesGR plots a list of points as a polyline or
' markers, with optional text labels, and DrawMarkAtXYGR places one marker and label at a single
' data coordinate. All three map a value to pixels as origin plus (value minus a reference bound)
' times a direction sign times a scale. They share XScale and YScale through the GraphSettings
' passed ByRef, and each recomputes them only when ShowLegend or ShowTicks is set, so a method
' called with those flags off uses whatever scale the previous call left.
Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2
    ''' <summary>
    ''' Draws the whole series in passes: a connecting pass when LineWidth is zero or a marker pass
    ''' when it exceeds a resource threshold, then one label pass chosen by ShowCaption and
    ''' ShowDataLabels. Xo and Yo are the pixel positions of the reference bounds. Leg_Height is
    ''' taken off the usable width and Leg_Width off the usable height when the scales are
    ''' recomputed.
    ''' </summary>
    Public Sub DrawDataSeriesGR(ByRef G As Graphics, ByRef Graph_X1 As Integer, ByRef Graph_Y1 As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef Series As SeriesStyle, ByRef Graph_Axes As GraphSettings, ByRef DaraSeries As List(Of DataPoint), ByRef Leg_Height As Integer, ByRef Leg_Width As Integer, ByRef MeasureF As Font)
        Dim i As Integer

        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer

        Dim Ax As Double
        Dim Ay As Double

        Dim StringY As String

        Dim XX0 As Integer
        Dim YY0 As Integer

        Dim MyP As Pen

        ' Black brush shared by every label pass below.
        Dim MyBr As New SolidBrush(Color.Black)


        ' Offset subtracted from log-mapped X. It keeps its resource default unless Xmin is at
        ' least the log base GetDouble(85), in which case it becomes log of Xmin, so Xmin maps
        ' onto Xo.
        Dim Xminter As Double = BinaryResources.GetDouble(8)
        If Graph_Axes.Xmin >= BinaryResources.GetDouble(85) Then
            Xminter = Math.Log(Graph_Axes.Xmin, BinaryResources.GetDouble(85))
        End If
        ' Any exception while scaling or drawing, such as an index outside DaraSeries, is caught
        ' and ends the method silently, leaving whatever was already drawn.
        Try

            If Graph_Axes.ShowLegend = True Then
                ' Spreads the X range over the width left after the origin and legend. For
                ' example, Graph_X1 600, Xo 50, Leg_Height 50 and a range of 0..100 give 5 pixels
                ' per unit. Equal Xmax and Xmin make the divisor zero.
                Graph_Axes.XScale = (Graph_X1 - Xo - Leg_Height) / Math.Abs(Graph_Axes.Xmax - Graph_Axes.Xmin)
                ' On a log axis the same width is divided by the span in log units, from Xminter
                ' up to log of Xmax.
                If Graph_Axes.LogXAxis = True Then Graph_Axes.XScale = (Graph_X1 - Xo - Leg_Height) / (Math.Log(Graph_Axes.Xmax, BinaryResources.GetDouble(85)) - Xminter)
            End If

            If Graph_Axes.ShowTicks = True Then

                If Graph_Axes.DrawCurve = True Then
                    ' With DrawCurve the scale is positive and uses the height below Yo minus
                    ' Leg_Width.
                    Graph_Axes.YScale = (Graph_Y1 - Yo - Leg_Width) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)
                Else
                    ' Otherwise the scale is negative and built from Yo minus Leg_Width. Together
                    ' with YY0 below, it decides which way rising Y values move from Yo.
                    Graph_Axes.YScale = -(Yo - Leg_Width) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)
                End If

            End If

            'scale data
            If Graph_Axes.ReverseXAxis = False Then
                XX0 = BinaryResources.GetInt(0)
                Ax = Graph_Axes.Xmin
            Else
                ' Reversed axis: Xmax sits at Xo and smaller values move right. With Xo 50, XScale
                ' 10 and Xmax 20, an X of 15 gives 50 + (15 − 20) × −1 × 10 = 100.
                XX0 = -1
                Ax = Graph_Axes.Xmax
            End If

            If Graph_Axes.DrawCurve = False Then
                YY0 = BinaryResources.GetInt(0)
                Ay = Graph_Axes.Ymin
            Else
                ' With DrawCurve, Ymax sits at Yo and a point lands at Yo + (Ymax − Y) × YScale,
                ' matching the DrawCurve branch of DrawGraphAxesRECTGR.
                YY0 = -1
                Ay = Graph_Axes.Ymax
            End If
            MyP = Series.LinePen
            ' The starting pen position comes from the item at index GetInt(1); every connecting
            ' segment begins from the last computed point.
            X1 = Math.Round(Xo + (DaraSeries.Item(BinaryResources.GetInt(1)).X - Ax) * XX0 * Graph_Axes.XScale)
            If Graph_Axes.LogXAxis = True Then
                ' On a log X axis the start is recomputed from the log of X, replacing the linear
                ' value.
                X1 = Math.Round(Xo + (Math.Log(DaraSeries.Item(BinaryResources.GetInt(1)).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
            End If
            Y1 = Math.Round(Yo + (DaraSeries.Item(BinaryResources.GetInt(1)).Y - Ay) * YY0 * Graph_Axes.YScale)


            ' The linear and log branches are identical except for how X is mapped; a change to
            ' one usually needs the same change in the other.
            If Graph_Axes.LogXAxis = False Then


                ' LineWidth zero means a plain polyline with no markers.
                If Series.LineWidth = 0 Then
                    ' Start, end and step of the walk all come from BinaryResources. Each segment
                    ' joins the previous screen point to the current one, which then becomes the
                    ' next start.
                    For i = BinaryResources.GetInt(0) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X2 = Math.Round(Xo + (DaraSeries.Item(i).X - Ax) * XX0 * Graph_Axes.XScale)
                        Y2 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        'draw line
                        G.DrawLine(MyP, X1, Y1, X2, Y2)
                        X1 = X2
                        Y1 = Y2
                    Next
                End If


                ' Marker mode: one marker is drawn at the starting point before the loop, then one
                ' at each visited point.
                If Series.LineWidth > BinaryResources.GetInt(1) Then

                    DrawMarkGR(G, Graph_X1, Graph_Y1, X1, Y1, Series)

                    For i = BinaryResources.GetInt(0) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X2 = Math.Round(Xo + (DaraSeries.Item(i).X - Ax) * XX0 * Graph_Axes.XScale)
                        Y2 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        ' In marker mode ShowSymbols decides whether consecutive markers are
                        ' joined by lines.
                        If Series.ShowSymbols = True Then
                            G.DrawLine(MyP, X1, Y1, X2, Y2) 'draw line
                        End If
                        DrawMarkGR(G, Graph_X1, Graph_Y1, X2, Y2, Series)
                        X1 = X2
                        Y1 = Y2
                    Next

                End If


                'Draw points labels
                If Series.ShowCaption = True And Series.ShowDataLabels = True Then
                    ' When both flags are set, the label holds X and Y, each rounded to GetInt(3)
                    ' digits, joined by decoded text pieces. When neither flag is set, no labels
                    ' are drawn.
                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (DaraSeries.Item(i).X - Ax) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)

                        StringY = TextDecoder.Decode("", 59825) & Math.Round(DaraSeries.Item(i).X, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59741) & Math.Round(DaraSeries.Item(i).Y, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59146)

                        ' Labels are shifted left by GetInt(42) and up by GetInt(26) from the
                        ' point.
                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))

                    Next
                ElseIf Series.ShowCaption = False And Series.ShowDataLabels = True Then
                    ' Only ShowDataLabels: the label is the Y value alone.
                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (DaraSeries.Item(i).X - Ax) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        StringY = Math.Round(DaraSeries.Item(i).Y, BinaryResources.GetInt(3))

                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                    Next

                ElseIf Series.ShowCaption = True And Series.ShowDataLabels = False Then

                    ' Only ShowCaption: the label is the X value alone.
                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (DaraSeries.Item(i).X - Ax) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        StringY = Math.Round(DaraSeries.Item(i).X, BinaryResources.GetInt(3)).ToString

                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                    Next

                End If

            Else 'Logartimic scale

                ' A zero or negative X makes Math.Log return NaN or −Infinity, so the Integer
                ' conversion throws and the Catch ends drawing at that point.
                If Series.LineWidth = 0 Then
                    For i = BinaryResources.GetInt(0) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X2 = Math.Round(Xo + (Math.Log(DaraSeries.Item(i).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
                        Y2 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        'draw line
                        G.DrawLine(MyP, X1, Y1, X2, Y2)
                        X1 = X2
                        Y1 = Y2
                    Next
                End If


                ' Same marker pass as the linear branch, with X mapped through the log offset.
                If Series.LineWidth > BinaryResources.GetInt(1) Then

                    DrawMarkGR(G, Graph_X1, Graph_Y1, X1, Y1, Series)

                    For i = BinaryResources.GetInt(0) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X2 = Math.Round(Xo + (Math.Log(DaraSeries.Item(i).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
                        Y2 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        If Series.ShowSymbols = True Then
                            G.DrawLine(MyP, X1, Y1, X2, Y2) 'draw line
                        End If
                        DrawMarkGR(G, Graph_X1, Graph_Y1, X2, Y2, Series)
                        X1 = X2
                        Y1 = Y2
                    Next

                End If
                'Draw points labels
                If Series.ShowCaption = True And Series.ShowDataLabels = True Then
                    ' Same three label cases as the linear branch; the label text still shows the
                    ' raw X, and only its position is log-mapped.
                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (Math.Log(DaraSeries.Item(i).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)

                        StringY = TextDecoder.Decode("", 59825) & Math.Round(DaraSeries.Item(i).X, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59741) & Math.Round(DaraSeries.Item(i).Y, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59146)

                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                    Next
                ElseIf Series.ShowCaption = False And Series.ShowDataLabels = True Then
                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (Math.Log(DaraSeries.Item(i).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        StringY = Math.Round(DaraSeries.Item(i).Y, BinaryResources.GetInt(3))

                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                    Next
                ElseIf Series.ShowCaption = True And Series.ShowDataLabels = False Then

                    For i = BinaryResources.GetInt(1) To DaraSeries.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        X1 = Math.Round(Xo + (Math.Log(DaraSeries.Item(i).X, BinaryResources.GetDouble(85)) - Xminter) * XX0 * Graph_Axes.XScale)
                        Y1 = Math.Round(Yo + (DaraSeries.Item(i).Y - Ay) * YY0 * Graph_Axes.YScale)
                        StringY = Math.Round(DaraSeries.Item(i).X, BinaryResources.GetInt(3)).ToString

                        G.DrawString(StringY, MeasureF, MyBr, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                    Next

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws the X axis, its ticks and labels only when ReverseXAxis is False, then draws the Y
    ''' axis in one of two layouts chosen by DrawCurve. It also forces XScale and YScale to one
    ''' common magnitude while keeping their signs, and writes both back into Graph_Axes for later
    ''' calls.
    ''' </summary>
    Public Sub DrawGraphAxesRECTGR(ByRef G As Graphics, ByRef Graph_X1 As Integer, ByRef Graph_Y1 As Integer, ByVal Xo As Double, ByVal Yo As Integer, ByRef Graph_Axes As GraphSettings, ByRef MarkF As Font, ByRef MeasureF As Font)
        Dim j As Double

        Dim MyP As Pen

        Dim MyQ As Pen

        Dim MyR As Pen


        Dim Xo1 As Integer
        Dim Yo1 As Integer
        Dim Xo2 As Integer
        Dim Yo2 As Integer
        Dim Xf As Integer

        Dim Yf As Integer

        Dim XXo As Integer
        Dim YYo As Integer

        Dim Ax As Double
        Dim Ay As Double
        Dim Ax1 As Double
        Dim Ay1 As Double

        Dim StringX As String
        Dim StringY As String

        Dim StringXX As String
        Dim Slen As Integer


        Dim MyBr As New SolidBrush(Color.Black)

        If Graph_Axes.ShowLegend = True Then
            ' The X scale here uses a fixed margin from GetDouble(359) rather than a legend size.
            Graph_Axes.XScale = (Graph_X1 - Xo - BinaryResources.GetDouble(359)) / Math.Abs(Graph_Axes.Xmax - Graph_Axes.Xmin)
        End If

        If Graph_Axes.ShowTicks = True Then
            If Graph_Axes.DrawCurve = True Then
                Graph_Axes.YScale = (Graph_Y1 - Yo - BinaryResources.GetInt(54)) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)
            Else
                Graph_Axes.YScale = (BinaryResources.GetInt(1) - (Yo - BinaryResources.GetInt(54))) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)

            End If

        End If

        ' The smaller magnitude wins so one data unit spans the same pixels on both axes. For
        ' example, XScale 4 and YScale −2.5 become 2.5 and −2.5. A zero scale makes the following
        ' divisions produce NaN.
        Dim Scale0 As Double = Math.Min(Math.Abs(Graph_Axes.XScale), Math.Abs(Graph_Axes.YScale))

        Graph_Axes.XScale = Scale0 * Graph_Axes.XScale / Math.Abs(Graph_Axes.XScale)
        Graph_Axes.YScale = Scale0 * Graph_Axes.YScale / Math.Abs(Graph_Axes.YScale)

        MyP = Graph_Axes.FramePen 'X axe 
        MyQ = Graph_Axes.MinorGridPen
        MyR = Graph_Axes.MajorGridPen


        ' The whole X-axis block, including Xf used by the Y grid lines, is set only on this
        ' branch.
        If Graph_Axes.ReverseXAxis = False Then


            Xo1 = Math.Round(Xo)
            Yo1 = Yo
            Xo2 = Math.Round(Xo1 + Math.Abs(Graph_Axes.Xmax - Graph_Axes.Xmin) * Graph_Axes.XScale)
            Yo2 = Yo
            ' Yf is the far edge of the plot in Y; full-height X grid lines run from the axis to
            ' it.
            Yf = Math.Round(Yo + Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin) * Graph_Axes.YScale)
            Xf = Math.Round(Xo1 + Math.Abs(Graph_Axes.Xmax - Graph_Axes.Xmin) * Graph_Axes.XScale)

            G.DrawLine(MyP, Xo1, Yo1, Xo2, Yo2)


            If Graph_Axes.DrawCurve = False Then
                ' The axis name is centred by halving via GetDouble(11), shifted left by GetInt(2)
                ' per character, and placed below the axis without DrawCurve or above it with
                ' DrawCurve.
                G.DrawString(Graph_Axes.XLabel, MarkF, MyBr, CSng((Xo1 + Xo2) / BinaryResources.GetDouble(11) - Graph_Axes.XLabel.Length * BinaryResources.GetInt(2)), CInt(Yo1 + BinaryResources.GetInt(42)))
            Else
                G.DrawString(Graph_Axes.XLabel, MarkF, MyBr, CSng((Xo1 + Xo2) / BinaryResources.GetDouble(11) - Graph_Axes.XLabel.Length * BinaryResources.GetInt(2)), CInt(Yo1 - BinaryResources.GetInt(37)))
            End If


            'Draw ticks and labels  on Xaxis
            XXo = Math.Round(Xo)
            ' Yo2 is the end of the major ticks, PlotWidth away from the axis; YYo is the end of
            ' the small ticks.
            If Graph_Axes.DrawCurve = True Then
                Yo2 = Yo + Graph_Axes.PlotWidth
                YYo = Math.Round(Yo + Graph_Axes.PlotWidth / BinaryResources.GetDouble(11))
            Else
                Yo2 = Yo - Graph_Axes.PlotWidth
                YYo = Yo - Graph_Axes.MarginLeft
            End If
            ' Major steps use MinValue, which must be positive for the loop to advance.
            ' Floating-point accumulation can make the last step fall just short of Xmax.
            For j = Graph_Axes.Xmin To Graph_Axes.Xmax Step Graph_Axes.MinValue
                XXo = Math.Round(Xo + (j - Graph_Axes.Xmin) * Graph_Axes.XScale)
                ' ShowFill draws a major tick with the frame pen; ShowPoints draws a full-height
                ' line with the minor-grid pen. Either flag adds the value label.
                If Graph_Axes.ShowFill = True Then G.DrawLine(MyP, XXo, Yo1, XXo, Yo2)
                If Graph_Axes.ShowPoints = True Then G.DrawLine(MyQ, XXo, Yo1, XXo, Yf)
                If Graph_Axes.ShowFill = True Or Graph_Axes.ShowPoints = True Then
                    StringXX = Math.Round(j, BinaryResources.GetInt(3))
                    If Graph_Axes.DrawCurve = True Then
                        ' With DrawCurve the value sits above the axis by GetInt(42); otherwise it
                        ' sits below by GetInt(21). Both are shifted left by GetInt(16).
                        G.DrawString(StringXX, MeasureF, MyBr, CInt(XXo - BinaryResources.GetInt(16)), CInt(Yo1 - BinaryResources.GetInt(42)))
                    Else
                        G.DrawString(StringXX, MeasureF, MyBr, CInt(XXo - BinaryResources.GetInt(16)), CInt(Yo1 + BinaryResources.GetInt(21)))
                    End If
                End If

                'draw ticks small

                If Graph_Axes.AbsoluteLabels = True And j < Graph_Axes.Xmax Then
                    ' Subdivisions fall strictly between this major and the next. With j 0,
                    ' MinValue 10 and MaxValue 2, they are 2, 4, 6 and 8.
                    Ax = j + Graph_Axes.MaxValue
                    Ax1 = j + Graph_Axes.MinValue - Graph_Axes.MaxValue
                    For Ay = Ax To Ax1 Step Graph_Axes.MaxValue
                        XXo = Math.Round(Xo + (Ay - Graph_Axes.Xmin) * Graph_Axes.XScale)
                        ' The j < Xmax test and this check keep subdivisions from going past the
                        ' end of the axis.
                        If Ay <= Graph_Axes.Xmax Then G.DrawLine(MyP, XXo, Yo1, XXo, YYo)
                    Next
                End If
                'draw v grid small


                If Graph_Axes.AutoScale = True And j < Graph_Axes.Xmax Then
                    ' Same subdivision positions, drawn as grid lines up to Yf with the major-grid
                    ' pen.
                    Ax = j + Graph_Axes.MaxValue
                    Ax1 = j + Graph_Axes.MinValue - Graph_Axes.MaxValue
                    For Ay = Ax To Ax1 Step Graph_Axes.MaxValue
                        XXo = Math.Round(Xo + (Ay - Graph_Axes.Xmin) * Graph_Axes.XScale)
                        If Ay <= Graph_Axes.Xmax Then G.DrawLine(MyR, XXo, Yo1, XXo, Yf)
                    Next
                End If

            Next



        End If



        ' The three pens are reused with new roles for the Y axis: the axis line, major grid lines
        ' and minor grid lines.
        MyP = Graph_Axes.AxisPen 'Y axe 
        MyQ = Graph_Axes.ZeroLinePen
        MyR = Graph_Axes.TickPen


        ' DrawCurve layout: Ymax sits at Yo and values increase in the opposite direction to
        ' YScale.
        If Graph_Axes.DrawCurve = True Then


            Xo1 = Math.Round(Xo)
            Yo1 = Yo
            Xo2 = Math.Round(Xo)
            ' Yo2 is the far end of the Y axis, one full range times YScale from Yo.
            Yo2 = Math.Round(Yo1 + Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin) * Graph_Axes.YScale)

            'draw y axis
            G.DrawLine(MyP, Xo1, Yo1, Xo2, Yo2)

            XXo = Math.Round(Xo + (Graph_Axes.Xmax - Graph_Axes.Xmin) * Graph_Axes.XScale)

            ' Enabled adds a closing vertical line at the pixel of Xmax and, below, major grid
            ' lines across to Xf.
            If Graph_Axes.Enabled = True Then
                G.DrawLine(MyP, XXo, Yo1, XXo, Yo2)
            End If



            ' If the decoded marker is found past position GetInt(1), the label is rebuilt as the
            ' Substring from GetInt(1) of length Slen, then a decoded insert, then the tail from
            ' Slen. A −1 from IndexOf leaves the label unchanged.
            Slen = Graph_Axes.YLabel.IndexOf(TextDecoder.Decode("", 62192))
            If Slen > BinaryResources.GetInt(1) Then
                StringX = Graph_Axes.YLabel.Substring(BinaryResources.GetInt(1), Slen) & TextDecoder.Decode("", 59816)
                Dim sub_end As Integer = Graph_Axes.YLabel.Length
                StringX = StringX & Graph_Axes.YLabel.Substring(Slen, sub_end - Slen)
            Else
                StringX = Graph_Axes.YLabel
            End If
            ' The Y name is drawn GetInt(293) left of the axis and centred between Yo1 and Yo2.
            G.DrawString(StringX, MarkF, MyBr, CInt(Xo1 - BinaryResources.GetInt(293)), CSng((Yo1 + Yo2) / BinaryResources.GetDouble(11)))

            ' Major ticks reach PlotHeight past the axis and small ticks reach MarginTop.
            Xo2 = Math.Round(Xo + Graph_Axes.PlotHeight)
            XXo = Math.Round(Xo + Graph_Axes.MarginTop)

            ' Walks down from Ymax in steps of Offset, which must be positive for the loop to end.
            For j = Graph_Axes.Ymax To Graph_Axes.Ymin Step -Graph_Axes.Offset


                ' Distance from Ymax sets the pixel offset, so j equal to Ymax lands on Yo1.
                YYo = Math.Round(Yo1 + (Graph_Axes.Ymax - j) * Graph_Axes.YScale)
                If Graph_Axes.ShowBorder = True Then G.DrawLine(MyP, Xo1, YYo, Xo2, YYo)
                If Graph_Axes.Enabled = True Then G.DrawLine(MyQ, Xo1, YYo, Xf, YYo)
                If Graph_Axes.ShowBorder = True Or Graph_Axes.Enabled = True Then
                    StringY = Math.Round(j, BinaryResources.GetInt(3))
                    ' Labels are right-aligned by character count. An n-character value sits (n +
                    ' 1) × GetInt(18) left of the axis, but never less than GetInt(21).
                    Slen = StringY.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(18)
                    Slen = Math.Max(Slen, BinaryResources.GetInt(21))
                    G.DrawString(StringY, MeasureF, MyBr, CInt(Xo1 - Slen), CInt(YYo - BinaryResources.GetInt(18)))
                End If

                If Graph_Axes.ShowAxisNames = True And j > Graph_Axes.Ymin Then
                    ' Minor positions lie strictly between this major and the next lower one. With
                    ' j 10, Offset 5 and Spacing 1, they are 9, 8, 7 and 6. The j > Ymin test
                    ' skips the last major.
                    Ay1 = j - Graph_Axes.Spacing
                    Ay = j - Graph_Axes.Offset + Graph_Axes.Spacing
                    For Ax = Ay1 To Ay Step -Graph_Axes.Spacing
                        YYo = Math.Round(Yo1 + (Graph_Axes.Ymax - Ax) * Graph_Axes.YScale)
                        G.DrawLine(MyP, Xo1, YYo, XXo, YYo)
                    Next
                End If

                ' Visible draws the same minor positions as full-width lines with TickPen out to
                ' Xf.
                If Graph_Axes.Visible = True And j > Graph_Axes.Ymin Then
                    Ay1 = j - Graph_Axes.Spacing
                    Ay = j - Graph_Axes.Offset + Graph_Axes.Spacing
                    For Ax = Ay1 To Ay Step -Graph_Axes.Spacing
                        YYo = Math.Round(Yo1 + (Graph_Axes.Ymax - Ax) * Graph_Axes.YScale)
                        G.DrawLine(MyR, Xo1, YYo, Xf, YYo)
                    Next
                End If

            Next

        End If
        ' Mirror of the block above, but Ymin sits at Yo and pixels move by (j − Ymin) × YScale.
        If Graph_Axes.DrawCurve = False Then

            Xo1 = Math.Round(Xo)
            Yo1 = Yo
            Xo2 = Math.Round(Xo)
            Yo2 = Math.Round(Yo1 + Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin) * Graph_Axes.YScale)

            'draw y axis
            G.DrawLine(MyP, Xo1, Yo1, Xo2, Yo2)

            XXo = Math.Round(Xo + (Graph_Axes.Xmax - Graph_Axes.Xmin) * Graph_Axes.XScale)

            If Graph_Axes.Enabled = True Then
                G.DrawLine(MyP, XXo, Yo1, XXo, Yo2)
            End If

            Slen = Graph_Axes.YLabel.IndexOf(TextDecoder.Decode("", 62192))
            If Slen > BinaryResources.GetInt(1) Then
                StringX = Graph_Axes.YLabel.Substring(BinaryResources.GetInt(1), Slen) & TextDecoder.Decode("", 59816)
                Dim sub_end As Integer = Graph_Axes.YLabel.Length
                StringX = StringX & Graph_Axes.YLabel.Substring(Slen, sub_end - Slen)
            Else
                StringX = Graph_Axes.YLabel
            End If
            G.DrawString(StringX, MarkF, MyBr, CInt(Xo1 - BinaryResources.GetInt(293)), CSng((Yo1 + Yo2) / BinaryResources.GetDouble(11)))


            Xo2 = Math.Round(Xo + Graph_Axes.PlotHeight)
            XXo = Math.Round(Xo + Graph_Axes.MarginTop)

            For j = Graph_Axes.Ymax To Graph_Axes.Ymin Step -Graph_Axes.Offset


                ' Here Ymin lands on Yo1, unlike the Ymax anchor in the DrawCurve block.
                YYo = Math.Round(Yo1 + (j - Graph_Axes.Ymin) * Graph_Axes.YScale)
                If Graph_Axes.ShowBorder = True Then G.DrawLine(MyP, Xo1, YYo, Xo2, YYo)
                If Graph_Axes.Enabled = True Then G.DrawLine(MyQ, Xo1, YYo, Xf, YYo)
                If Graph_Axes.ShowBorder = True Or Graph_Axes.Enabled = True Then
                    StringY = Math.Round(j, BinaryResources.GetInt(3))
                    Slen = StringY.Length * BinaryResources.GetInt(18) + BinaryResources.GetInt(18)
                    Slen = Math.Max(Slen, BinaryResources.GetInt(21))
                    G.DrawString(StringY, MeasureF, MyBr, CInt(Xo1 - Slen), CInt(YYo - BinaryResources.GetInt(18)))
                End If

                If Graph_Axes.ShowAxisNames = True And j > Graph_Axes.Ymin Then
                    Ay1 = j - Graph_Axes.Spacing
                    Ay = j - Graph_Axes.Offset + Graph_Axes.Spacing
                    For Ax = Ay1 To Ay Step -Graph_Axes.Spacing
                        ' Minor ticks use the same Ymin-anchored mapping as the majors.
                        YYo = Math.Round(Yo1 + (Ax - Graph_Axes.Ymin) * Graph_Axes.YScale)
                        G.DrawLine(MyP, Xo1, YYo, XXo, YYo)
                    Next
                End If

                If Graph_Axes.Visible = True And j > Graph_Axes.Ymin Then
                    Ay1 = j - Graph_Axes.Spacing
                    Ay = j - Graph_Axes.Offset + Graph_Axes.Spacing
                    For Ax = Ay1 To Ay Step -Graph_Axes.Spacing
                        YYo = Math.Round(Yo1 + (Ax - Graph_Axes.Ymin) * Graph_Axes.YScale)
                        G.DrawLine(MyR, Xo1, YYo, Xf, YYo)
                    Next
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Draws one marker and its label for a single data coordinate, using the same mapping and
    ''' scale rules as DrawDataSeriesGR but without log support. It may call DrawMarkGR and then
    ''' also draws an inline shape picked by Mark.LineWidth.
    ''' </summary>
    Public Sub DrawMarkAtXYGR(ByRef G As Graphics, ByRef Graph_X1 As Integer, ByRef Graph_Y1 As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef Mark As SeriesStyle, ByRef Graph_Axes As GraphSettings, ByVal X As Double, ByVal Y As Double, ByRef MeasureF As Font)
        Dim MSize As Integer = Mark.MarkerSize
        Dim MyP As New Pen(Color.Black)
        Dim MyB As New SolidBrush(Color.Empty)
        MyB.Color = Mark.BackColor
        ' Fallback pen settings; MyP is replaced by Mark.LinePen inside the Try, so these only
        ' reach the shapes if the Try exits before that point.
        MyP.Width = BinaryResources.GetFloat(0)
        MyP.DashStyle = CType(BinaryResources.GetInt(1), DashStyle)
        MyP.Color = Mark.LineColor

        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X3 As Integer
        Dim Y3 As Integer

        ' LineWidth doubles as the shape number for the Select Case below.
        Dim mark_type As Integer = Mark.LineWidth

        Dim StringY As String

        Dim Xo1 As Integer
        Dim Yo1 As Integer
        Dim Xo2 As Integer
        Dim Yo2 As Integer
        Dim Ax As Double
        Dim Ay As Double


        Dim XX0 As Integer
        Dim YY0 As Integer


        ' Only points inside the bounds, edges included, are drawn; any point outside them draws
        ' nothing at all.
        If X <= Graph_Axes.Xmax And X >= Graph_Axes.Xmin And Y <= Graph_Axes.Ymax And Y >= Graph_Axes.Ymin Then

            Try

                If Graph_Axes.ShowLegend = True Then
                    ' The X margin here comes from GetInt(37), not from a legend size.
                    Graph_Axes.XScale = (Graph_X1 - Xo - BinaryResources.GetInt(37)) / Math.Abs(Graph_Axes.Xmax - Graph_Axes.Xmin)
                End If

                If Graph_Axes.ShowTicks = True Then
                    If Graph_Axes.DrawCurve = True Then
                        Graph_Axes.YScale = (Graph_Y1 - Yo - BinaryResources.GetInt(54)) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)
                    Else
                        Graph_Axes.YScale = (BinaryResources.GetInt(1) - (Yo - BinaryResources.GetInt(54))) / Math.Abs(Graph_Axes.Ymax - Graph_Axes.Ymin)

                    End If

                End If

                'scale data
                If Graph_Axes.ReverseXAxis = False Then
                    XX0 = BinaryResources.GetInt(0)
                    Ax = Graph_Axes.Xmin
                Else
                    XX0 = -1
                    Ax = Graph_Axes.Xmax
                End If


                If Graph_Axes.DrawCurve = False Then
                    YY0 = BinaryResources.GetInt(0)
                    Ay = Graph_Axes.Ymin
                Else
                    YY0 = -1
                    Ay = Graph_Axes.Ymax
                End If
                MyP = Mark.LinePen

                X1 = Math.Round(Xo + (X - Ax) * XX0 * Graph_Axes.XScale)
                Y1 = Math.Round(Yo + (Y - Ay) * YY0 * Graph_Axes.YScale)
                ' Above the threshold DrawMarkGR draws its own marker, and the Select Case below
                ' can add a second shape.
                If Mark.LineWidth > BinaryResources.GetInt(1) Then
                    DrawMarkGR(G, Graph_X1, Graph_Y1, X1, Y1, Mark)
                End If


                If Mark.ShowCaption = True And Mark.ShowDataLabels = True Then


                    X1 = Math.Round(Xo + (X - Ax) * XX0 * Graph_Axes.XScale)
                    Y1 = Math.Round(Yo + (Y - Ay) * YY0 * Graph_Axes.YScale)

                    ' Both values are rounded to GetInt(2) digits here, while the caption-only
                    ' case uses GetInt(3). All labels use MyB, so they are drawn in the marker's
                    ' BackColor.
                    StringY = TextDecoder.Decode("", 58797) & Math.Round(X, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63712) & Math.Round(Y, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58261)

                    G.DrawString(StringY, MeasureF, MyB, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))


                ElseIf Mark.ShowCaption = False And Mark.ShowDataLabels = True Then


                    X1 = Math.Round(Xo + (X - Ax) * XX0 * Graph_Axes.XScale)
                    Y1 = Math.Round(Yo + (Y - Ay) * YY0 * Graph_Axes.YScale)
                    StringY = Math.Round(Y, BinaryResources.GetInt(2))

                    G.DrawString(StringY, MeasureF, MyB, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))
                ElseIf Mark.ShowCaption = True And Mark.ShowDataLabels = False Then


                    X1 = Math.Round(Xo + (X - Ax) * XX0 * Graph_Axes.XScale)
                    Y1 = Math.Round(Yo + (Y - Ay) * YY0 * Graph_Axes.YScale)
                    StringY = Math.Round(X, BinaryResources.GetInt(3)).ToString

                    G.DrawString(StringY, MeasureF, MyB, CInt(X1 - BinaryResources.GetInt(42)), CInt(Y1 - BinaryResources.GetInt(26)))


                End If


            Catch ex As Exception

            End Try


            ' The shape is centred on X1, Y1, with each edge offset by MSize divided by
            ' GetDouble(11); case 0 draws nothing.
            Select Case mark_type
                Case 0

                Case 1
                    ' Case 1 is an upright cross: one vertical and one horizontal stroke through
                    ' the centre.
                    Xo1 = Math.Round(X1 - MSize / BinaryResources.GetDouble(11))
                    Yo1 = Math.Round(Y1 - MSize / BinaryResources.GetDouble(11))

                    If Mark.UseBackColor = True Then G.FillRectangle(MyB, Xo1, Yo1, MSize, MSize)

                    Xo2 = Math.Round(X1 + MSize / BinaryResources.GetDouble(11))
                    Yo2 = Math.Round(Y1 + MSize / BinaryResources.GetDouble(11))

                    G.DrawLine(MyP, X1, Yo1, X1, Yo2)

                    G.DrawLine(MyP, Xo1, Y1, Xo2, Y1)
                Case 2

                    ' Case 2 is a diagonal cross joining opposite corners of the marker box.
                    Xo1 = Math.Round(X1 - MSize / BinaryResources.GetDouble(11))
                    Yo1 = Math.Round(Y1 - MSize / BinaryResources.GetDouble(11))

                    Xo2 = Math.Round(X1 + MSize / BinaryResources.GetDouble(11))
                    Yo2 = Math.Round(Y1 + MSize / BinaryResources.GetDouble(11))

                    If Mark.UseBackColor = True Then G.FillRectangle(MyB, Xo1, Yo1, MSize, MSize)

                    G.DrawLine(MyP, Xo1, Yo1, Xo2, Yo2)

                    G.DrawLine(MyP, Xo1, Yo2, Xo2, Yo1)


                Case 3
                    ' Case 3 is a square outline, filled first when UseBackColor is set.
                    Xo1 = Math.Round(X1 - MSize / BinaryResources.GetDouble(11))
                    Yo1 = Math.Round(Y1 - MSize / BinaryResources.GetDouble(11))
                    If Mark.UseBackColor = True Then G.FillRectangle(MyB, Xo1, Yo1, MSize, MSize)

                    G.DrawRectangle(MyP, Xo1, Yo1, MSize, MSize)
                Case 4
                    ' Case 4 is a circle inscribed in the same box.
                    Xo1 = Math.Round(X1 - MSize / BinaryResources.GetDouble(11))
                    Yo1 = Math.Round(Y1 - MSize / BinaryResources.GetDouble(11))
                    If Mark.UseBackColor = True Then G.FillEllipse(MyB, Xo1, Yo1, MSize, MSize)

                    G.DrawEllipse(MyP, Xo1, Yo1, MSize, MSize)

                Case 5
                    ' Case 5 is a triangle with its apex above the centre and its base corners
                    ' below to the left and right; the path is filled first when UseBackColor is
                    ' set.
                    Dim GraphpathF As New Drawing2D.GraphicsPath
                    Xo1 = X1
                    Yo1 = Math.Round(Y1 - MSize / BinaryResources.GetDouble(11))

                    Xo2 = Math.Round(X1 - MSize / BinaryResources.GetDouble(11))
                    Yo2 = Math.Round(Y1 + MSize / BinaryResources.GetDouble(11))

                    Try

                        GraphpathF.AddLine(Xo1, Yo1, Xo2, Yo2)

                        X3 = Math.Round(X1 + MSize / BinaryResources.GetDouble(11))
                        Y3 = Math.Round(Y1 + MSize / BinaryResources.GetDouble(11))

                        GraphpathF.AddLine(Xo1, Yo1, X3, Y3)
                        GraphpathF.AddLine(Xo2, Yo2, X3, Y3)

                        If Mark.UseBackColor = True Then G.FillPath(MyB, GraphpathF)

                        G.DrawPath(MyP, GraphpathF)

                    Catch ex As Exception

                    End Try

            End Select

        End If

    End Sub

End Module
