Partial Module GraphDrawing2


    ''' <summary>
    ''' Computes scales, then draws a linear frame, grid, ticks and labels. g is late-bound: it must
    ''' expose CreateGraphics, Width and Height, and all drawing goes through a Graphics created
    ''' from it. The final XScale and YScale are written back into paramSet, so later series drawing
    ''' uses the equalised values.
    ''' </summary>
    Public Sub DrawGraphAxesRECT(ByRef g As Object, ByVal x1 As Double, ByVal y1 As Integer, ByRef paramSet As GraphSettings)

        Dim myPen, myPenaxes, myPenLeft As Pen

        Dim x2, y2, xvert, xlabel, ylabel, ygrid1, ygrid2, xdiv, ydiv, xdiv2 As Integer
        Dim xhor, ylabel1, xlabel1 As Integer
        'Set Font
        Dim myFont As New Font("Times New Roman", 8, FontStyle.Bold)
        Dim mysolidb As New SolidBrush(Color.Black)
        Dim xstring, ystring As String
        Dim myGraphics As Graphics = CType(g.CreateGraphics(), Graphics)

        Dim scalex, scaley As Double
        scalex = paramSet.XScale
        scaley = paramSet.YScale

        If (paramSet.ShowLegend) Then
            ' Example: width 537, x1 100 and span 20 give (537 - 100 - 37) / 20 = 20 px per unit.
            ' If Xmin equals Xmax the division gives infinity.
            scalex = (g.Width - x1 - 37) / System.Math.Abs(paramSet.Xmax - paramSet.Xmin)
            paramSet.XScale = scalex
        End If

        If (paramSet.ShowTicks) Then

            If (paramSet.DrawCurve) Then
                ' The downward layout uses the height below y1 less 84. The upward layout gives a
                ' negative scale from y1 less 84: y1 484 and a span of 10 give -40, so larger
                ' values sit higher.
                scaley = (g.Height - y1 - 84) / System.Math.Abs(paramSet.Ymax - paramSet.Ymin)
            Else
                scaley = (0 - (y1 - 84)) / System.Math.Abs(paramSet.Ymax - paramSet.Ymin)
            End If

            paramSet.YScale = scaley
        End If
        ''IF NOT EPSG
        Dim t2 As Double = System.Math.Min(System.Math.Abs(scalex), System.Math.Abs(scaley))
        scalex = t2 * scalex / (System.Math.Abs(scalex))
        scaley = t2 * scaley / (System.Math.Abs(scaley))
        paramSet.XScale = scalex
        paramSet.YScale = scaley

        ' X grid pens: the frame pen draws the axis, full grid lines and short ticks; the minor
        ' grid pen draws the ShowPoints lines; the major grid pen draws the AutoScale
        ' subdivisions.
        myPen = paramSet.FramePen
        myPenaxes = paramSet.MinorGridPen
        myPenLeft = paramSet.MajorGridPen

        ' The X axis and its grid are drawn only when the axis is not reversed. xdiv2 and y2 are
        ' assigned only inside this block; otherwise they keep their default 0, and the Y grid
        ' lines drawn to xdiv2 then end at x 0.
        If (Not paramSet.ReverseXAxis) Then  ' AND GRID ########################################################

            xvert = x1
            ygrid1 = y1
            x2 = xvert + System.Math.Abs(paramSet.Xmax - paramSet.Xmin) * scalex
            ygrid2 = y1
            xdiv2 = xvert + System.Math.Abs(paramSet.Xmax - paramSet.Xmin) * scalex   'RIGHT LINE
            y2 = y1 + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley

            ' The axis title sits at (left + right) / 11 less 2 px per character. It is 42 px
            ' below the axis in the upward layout and 37 px above it in the downward one. A
            ' Nothing XLabel throws here, since there is no Try.
            If (Not paramSet.DrawCurve) Then
                myGraphics.DrawLine(myPen, xvert, ygrid1, x2, ygrid2)
                'mohesab shode
                myGraphics.DrawString(paramSet.XLabel, myFont, mysolidb, CType((xvert + x2) / 11 - paramSet.XLabel.Length * 2, Single), CType(ygrid1 + 42, Single))
            Else

                'mohesab shode
                myGraphics.DrawLine(myPen, xvert, ygrid1, x2, ygrid2)
                myGraphics.DrawString(paramSet.XLabel, myFont, mysolidb, CType((xvert + x2) / 11 - paramSet.XLabel.Length * 2, Single), CType(ygrid1 - 37, Single))
            End If


            myFont = New Font("Times New Roman", 14, FontStyle.Regular)

            xlabel = x1
            ' Full grid lines run PlotWidth from y1, down or up depending on the layout. Short
            ' subdivision ticks end at ylabel1.
            If paramSet.DrawCurve Then
                ygrid2 = y1 + paramSet.PlotWidth
                ylabel1 = y1 + paramSet.PlotWidth / 11
            Else
                ygrid2 = y1 - paramSet.PlotWidth
                ylabel1 = y1 - paramSet.MarginLeft

            End If
            ' Major X lines run from Xmin to Xmax in steps of MinValue. The counter accumulates in
            ' Double, so the last line is skipped if rounding carries it past Xmax.
            For XX As Double = paramSet.Xmin To paramSet.Xmax Step paramSet.MinValue
                xlabel = CInt(x1 + (XX - paramSet.Xmin) * scalex)

                If paramSet.ShowFill Then
                    'mohesab shode
                    myGraphics.DrawLine(myPen, xlabel, ygrid1, xlabel, ygrid2)
                End If
                If paramSet.ShowPoints Then
                    'mohesab shode
                    myGraphics.DrawLine(myPenaxes, xlabel, ygrid1, xlabel, y2)
                End If

                'out of if
                If paramSet.ShowFill Or paramSet.ShowPoints Then
                    ' Labels are rounded to 3 decimals and start 16 px left of the line. They go
                    ' above the axis in the downward layout and below it in the upward one.
                    xstring = CType(Math.Round(XX, 3), String)
                    If paramSet.DrawCurve Then
                        'mohesab shode
                        myGraphics.DrawString(xstring, myFont, mysolidb, xlabel - 16, CType(ygrid1 - 42, Single))
                    Else
                        'mohesab shode
                        myGraphics.DrawString(xstring, myFont, mysolidb, xlabel - 16, CType(ygrid1 + 21, Single))
                    End If


                End If
                ' Subdivisions lie strictly between majors. With XX 0, MinValue 1 and MaxValue
                ' 0.25 they fall at 0.25, 0.5 and 0.75, stopping before the next major, and any
                ' past Xmax are skipped.
                If paramSet.AbsoluteLabels And XX < paramSet.Xmax Then
                    For SubDivision As Double = XX + paramSet.MaxValue To XX + paramSet.MinValue - paramSet.MaxValue Step paramSet.MaxValue
                        xlabel = CInt(x1 + (SubDivision - paramSet.Xmin) * scalex)
                        If (SubDivision <= paramSet.Xmax) Then
                            'mohesab shode
                            myGraphics.DrawLine(myPen, xlabel, ygrid1, xlabel, ylabel1)
                        End If
                    Next
                End If
                ' AutoScale draws the same subdivisions as full-height lines with the major grid
                ' pen.
                If paramSet.AutoScale And XX < paramSet.Xmax Then
                    For SubDivision As Double = XX + paramSet.MaxValue To XX + paramSet.MinValue - paramSet.MaxValue Step paramSet.MaxValue
                        xlabel = CInt(x1 + (SubDivision - paramSet.Xmin) * scalex)
                        If (SubDivision <= paramSet.Xmax) Then
                            'mohesab shode
                            myGraphics.DrawLine(myPenLeft, xlabel, ygrid1, xlabel, y2)
                        End If
                    Next
                End If

            Next



        End If

        '#######################################################################################3
        'LOOP FOR LOG OR NOT


        myPen = paramSet.AxisPen
        ' Y axis pens: the axis pen draws the axes, border lines and short ticks; the zero-line
        ' pen draws the Enabled lines; the tick pen draws the Visible subdivisions.
        myPenaxes = paramSet.ZeroLinePen
        myPenLeft = paramSet.TickPen

        ' In the downward layout, y1 is the Ymax line and each value maps to y1 + (Ymax - value) *
        ' scaley.
        If paramSet.DrawCurve = True Then


            'LEFT AXES ***************************************************************
            xvert = x1
            ygrid1 = y1     'mohesab shode
            xdiv = x1    'THIS PARAMETER ONLY FOR RIGHT AXES MARK POSITION

            ygrid2 = ygrid1 + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley


            ' xvert and xdiv both equal x1, so this line is the vertical left axis. With Enabled,
            ' a matching right edge is drawn at the end of the X span.
            myGraphics.DrawLine(myPen, xvert, ygrid1, xdiv, ygrid2)
            xhor = x1 + (paramSet.Xmax - paramSet.Xmin) * scalex
            If paramSet.Enabled Then
                ''mohesab shode
                myGraphics.DrawLine(myPen, xhor, ygrid1, xhor, ygrid2)
            End If

            myFont = New Font("Times New Roman", 8, FontStyle.Bold)
            ' If YLabel contains "O" after its first character, "L" is inserted before the first
            ' "O", so "ABOC" becomes "ABLOC". IndexOf gives -1 when there is no "O" and 0 when it
            ' leads; both leave the label unchanged.
            Dim index1 As Integer = paramSet.YLabel.IndexOf("O")
            If (index1 > 0) Then
                Dim str1 As String
                Dim str2 As String
                str1 = paramSet.YLabel.Substring(0, index1)
                str1 = str1 & "L"
                Dim labelLength As Integer = paramSet.YLabel.Length
                str2 = paramSet.YLabel.Substring(index1, labelLength - index1)
                xstring = str1 & str2
            Else
                xstring = paramSet.YLabel


            End If


            'mohesab shode
            myGraphics.DrawString(xstring, myFont, mysolidb, xdiv - 293, CType((ygrid1 + ygrid2) / 11, Single))

            myFont = New Font("Times New Roman", 14, FontStyle.Regular)
            ' Border lines run to x1 + PlotHeight, and short ticks run to x1 + MarginTop.
            xlabel1 = x1 + paramSet.PlotHeight
            xvert = x1 + paramSet.MarginTop
            ' Major Y lines step down from Ymax to Ymin by Offset, accumulating in Double.
            For YY As Double = paramSet.Ymax To paramSet.Ymin Step -paramSet.Offset
                ylabel = CInt(y1 + (paramSet.Ymax - YY) * scaley)
                If paramSet.ShowBorder Then
                    'mohesab shode
                    myGraphics.DrawLine(myPen, xdiv, ylabel, xlabel1, ylabel)
                End If
                If paramSet.Enabled Then
                    'mohesab shode
                    myGraphics.DrawLine(myPenaxes, xdiv, ylabel, xdiv2, ylabel)
                End If

                'out of check box ########################################################################
                If paramSet.ShowBorder Or paramSet.Enabled Then
                    ystring = CType(Math.Round(YY, 3), String)
                    ' Label width is estimated at 18 px per character with a 21 px minimum, so
                    ' "12.5" is placed 72 px left of the axis.
                    ydiv = ystring.Length * 18
                    ydiv = System.Math.Max(ydiv, 21)
                    'mohesab shode
                    myGraphics.DrawString(ystring, myFont, mysolidb, CType(xdiv - ydiv, Single), CType(ylabel - 18, Single))
                End If

                ' Subdivisions run between this major and the next lower one in steps of Spacing.
                ' None are drawn below the Ymin line.
                If paramSet.ShowAxisNames And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (paramSet.Ymax - SubDivision) * scaley)
                        'mohesab shode
                        myGraphics.DrawLine(myPen, xdiv, ylabel, xvert, ylabel)
                    Next
                End If
                If paramSet.Visible And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (paramSet.Ymax - SubDivision) * scaley)
                        'mohesab shode
                        myGraphics.DrawLine(myPenLeft, xdiv, ylabel, xdiv2, ylabel)
                    Next
                End If
            Next

        End If
        ' In the upward layout values map to y1 + (value - Ymin) * scaley, so Ymin sits at y1. For
        ' example, y1 484, scaley -20 and value 5 give 384.
        If paramSet.DrawCurve = False Then


            'LEFT AXES *************************************************************************************************8
            xvert = x1
            ygrid1 = y1     'mohesab shode
            xdiv = x1    'THIS PARAMETER ONLY FOR RIGHT AXES MARK POSITION

            ygrid2 = ygrid1 + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley

            'mohesab shode
            myGraphics.DrawLine(myPen, xvert, ygrid1, xdiv, ygrid2)

            xhor = x1 + (paramSet.Xmax - paramSet.Xmin) * scalex
            If paramSet.Enabled Then
                'mohesab shode
                myGraphics.DrawLine(myPen, xhor, ygrid1, xhor, ygrid2)
            End If
            myFont = New Font("Times New Roman", 8, FontStyle.Bold)
            Dim index1 As Integer = paramSet.YLabel.IndexOf("O")
            If (index1 > 0) Then
                Dim str1 As String
                Dim str2 As String
                str1 = paramSet.YLabel.Substring(0, index1)
                str1 = str1 & "L"
                Dim labelLength As Integer = paramSet.YLabel.Length
                str2 = paramSet.YLabel.Substring(index1, labelLength - index1)
                xstring = str1 & str2
            Else
                xstring = paramSet.YLabel


            End If


            'mohesab shode
            myGraphics.DrawString(xstring, myFont, mysolidb, xdiv - 293, CType((ygrid1 + ygrid2) / 11, Single))


            myFont = New Font("Times New Roman", 14, FontStyle.Regular)
            xlabel1 = x1 + paramSet.PlotHeight
            xvert = x1 + paramSet.MarginTop
            For YY As Double = paramSet.Ymax To paramSet.Ymin Step -paramSet.Offset
                ylabel = CInt(y1 + (YY - paramSet.Ymin) * scaley)
                If paramSet.ShowBorder Then
                    'mohesab shode
                    myGraphics.DrawLine(myPen, xdiv, ylabel, xlabel1, ylabel)
                End If
                If paramSet.Enabled Then
                    'mohesab shode
                    myGraphics.DrawLine(myPenaxes, xdiv, ylabel, xdiv2, ylabel)
                End If

                'out of check box ################################################
                If paramSet.ShowBorder Or paramSet.Enabled Then
                    ystring = CType(Math.Round(YY, 3), String)
                    ydiv = ystring.Length * 18
                    ydiv = System.Math.Max(ydiv, 21)
                    'mohesab shode
                    myGraphics.DrawString(ystring, myFont, mysolidb, CType(xdiv - ydiv, Single), CType(ylabel - 18, Single))
                End If

                If paramSet.ShowAxisNames And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (SubDivision - paramSet.Ymin) * scaley)
                        'mohesab shode
                        myGraphics.DrawLine(myPen, xdiv, ylabel, xvert, ylabel)
                    Next
                End If
                If paramSet.Visible And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (SubDivision - paramSet.Ymin) * scaley)
                        'mohesab shode
                        myGraphics.DrawLine(myPenLeft, xdiv, ylabel, xdiv2, ylabel)
                    Next
                End If
            Next
        End If


    End Sub


    ''' <summary>
    ''' Draws a log10 X axis with per-decade ticks, plus the linear Y axis and grid. It returns the
    ''' last X tick value, which is also written into paramSet.Xmax. scalex and scaley are ByRef and
    ''' are recomputed only when ShowLegend or ShowTicks is set. Unlike the linear routine, this one
    ''' does not equalise the scales.
    ''' </summary>
    Public Function DrawAxes_Xlog(ByRef g As Graphics, ByRef scalex As Double, ByRef scaley As Double, ByRef x1 As Integer, ByRef y1 As Integer, ByRef paramSet As GraphSettings, ByRef ImageWidth As Integer, ByRef ImageHeight As Integer, ByRef VerticalRightMargin As Integer, ByRef HorizontalBottomMargin As Integer) As Double


        'THIS SUBROUTINE PLOTS A LOG(BASE 10) FOR THE X AXIS.
        Dim myPen As New Pen(Color.Black)
        Dim myPen2 As Pen
        Dim myPen3 As Pen
        Dim yLeft As Integer
        Dim xRight As Integer
        Dim xLeft As Integer
        Dim yUpper As Integer
        Dim xLabelRI As Integer
        Dim xMinorEnd As Integer
        Dim logXmin As Double
        Dim myFont As New Font("Times New Roman", 8, FontStyle.Bold)
        Dim mysolidb As New SolidBrush(Color.Black)
        Dim xstring As String
        Dim ystring As String

        Dim str1 As String
        Dim str2 As String
        Dim xlabel As Double
        Dim ylabel As Integer
        Dim xplot_old As Double
        Dim ylabel_old As Double
        Dim xtickspacing As Double = 10.0F
        Dim ShortTick As Integer
        Dim NumberOfTicks As Integer
        Dim FirstDecade As Integer
        Dim LastDecade As Integer
        Dim LastTick As Integer

        xplot_old = paramSet.Xmin
        myPen3 = paramSet.MajorGridPen
        myPen = paramSet.MinorGridPen

        ' A zero Xmin starts the decade count from 10.
        If paramSet.Xmin = 0 Then
            xlabel = 10.0F
        Else
            xlabel = paramSet.Xmin
        End If
        ylabel_old = xlabel

        NumberOfTicks = 1
        ' The start value is multiplied by 10 until it reaches Xmax. Xmin 1 and Xmax 500 give 10,
        ' 100 and 1000, so NumberOfTicks ends at 4 and xlabel at 1000.
        Do While xlabel < paramSet.Xmax
            ylabel_old = xlabel
            xlabel = xlabel * 10.0F
            NumberOfTicks = NumberOfTicks + 1
        Loop

        If paramSet.ShowLegend Then
            If paramSet.Xmin > 0 Then
                ' logXmin is set only here and only for a positive Xmin. In every other case
                ' positions are measured from X = 1, where log10 is 0.
                logXmin = Math.Log(paramSet.Xmin, 10.0F) 'IT BE A REAL NUMBER
            End If
            ' This gives pixels per decade across the width, up to the rounded-up top decade.
            ' Width 700, x1 100, margin 0 and decades 0 to 3 give 200.
            scalex = (ImageWidth - x1 - VerticalRightMargin) / (Math.Log(xlabel, 10.0) - logXmin)
        End If
        If paramSet.ShowTicks Then
            If paramSet.DrawCurve Then
                ' Same Y scale rule as the linear routine, but using the caller's bottom margin.
                scaley = (ImageHeight - y1 - HorizontalBottomMargin) / System.Math.Abs(paramSet.Ymax - paramSet.Ymin)
            Else
                scaley = (0 - (y1 - HorizontalBottomMargin)) / System.Math.Abs(paramSet.Ymax - paramSet.Ymin)
            End If
        End If


        FirstDecade = 1
        ' The decade loop runs NumberOfTicks - 1 times, and at least once.
        LastDecade = Math.Max(NumberOfTicks - 1, 1)
        xplot_old = paramSet.Xmin
        ylabel_old = paramSet.Xmin
        yLeft = y1
        yUpper = CInt(y1 + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley)


        ' First-decade ticks are multiples of 10 when Xmin is below 10, and multiples of Xmin
        ' otherwise.
        If xplot_old < 10.0F Then
            xtickspacing = 10.0F
        Else
            xtickspacing = paramSet.Xmin
        End If
        Dim i As Integer
        ' Each decade places up to 21 ticks at ShortTick times the decade spacing. The first tick
        ' beyond Xmax leaves the whole decade loop, so xplot_old ends at that tick. With spacing
        ' 10 and Xmax 500, the first decade covers 10 to 210 and the second 100 to 500; 600 then
        ' exits and becomes the new Xmax.
        For i = FirstDecade To LastDecade Step 1
            ylabel_old = xplot_old
            ShortTick = 1
            Do
                xplot_old = ShortTick * xtickspacing
                If xplot_old > paramSet.Xmax Then
                    Exit For
                End If
                xRight = CInt(x1 + (Math.Log(xplot_old, 10.0) - logXmin) * scalex)
                Try
                    ' Ticks 2 to 20 are AutoScale grid lines, and ticks 1 and 21 are ShowPoints
                    ' lines. Only tick 21 is labelled. An error while drawing one tick is
                    ' discarded, and the remaining ticks still draw.
                    If (ShortTick < 21) And (ShortTick > 1) Then
                        If paramSet.AutoScale Then
                            g.DrawLine(myPen3, xRight, yLeft, xRight, yUpper)
                        End If
                    ElseIf ShortTick = 1 Then
                        If paramSet.ShowPoints Then
                            g.DrawLine(myPen, xRight, yLeft, xRight, yUpper)
                        End If

                    ElseIf ShortTick = 21 Then
                        If paramSet.ShowPoints Then
                            g.DrawLine(myPen, xRight, yLeft, xRight, yUpper)
                        End If
                        If (paramSet.ShowFill Or paramSet.ShowPoints) Then
                            xstring = CType(Math.Round(xplot_old, 3), String)
                            ' The label is centred on its tick by subtracting half its measured
                            ' width.
                            Dim sz As SizeF = g.MeasureString(xstring, myFont)
                            Dim xlen As Integer = CInt(sz.Width / 2)
                            If paramSet.DrawCurve Then
                                g.DrawString(xstring, myFont, mysolidb, xRight - xlen, yUpper + 21)
                            Else
                                g.DrawString(xstring, myFont, mysolidb, xRight - xlen, yLeft - 42) 'THIS IS FOR BOTTOM AXES AND FOR TEXT
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                ShortTick = ShortTick + 1
            Loop Until ShortTick > 21
            ' A line is also drawn at the value held when the decade started: Xmin for the first
            ' decade, then the previous decade's last tick. It is drawn only when that value is
            ' positive.
            If ylabel_old > 0 Then
                xRight = CInt(x1 + (Math.Log(ylabel_old, 10.0) - logXmin) * scalex)
                If paramSet.ShowPoints Then
                    g.DrawLine(myPen, xRight, yLeft, xRight, yUpper)
                End If
            End If
            ' The next decade's ticks are ten times larger.
            xtickspacing = xtickspacing * 10.0F

        Next
        ' Writing the last tick into Xmax changes the caller's settings, and the right axis below
        ' is drawn at that value.
        paramSet.Xmax = xplot_old


        myPen = paramSet.AxisPen
        myPen3 = paramSet.ZeroLinePen
        myPen2 = paramSet.TickPen

        If paramSet.DrawCurve Then
            xLeft = x1
            yLeft = y1
            xRight = x1
            yUpper = CInt(yLeft + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley)

            g.DrawLine(myPen, xLeft, yLeft, xRight, yUpper)

            'THIS IS LOG SECTION
            xRight = CInt(x1 + (Math.Log(paramSet.Xmax, 10.0) - logXmin) * scalex)
            xLabelRI = xRight
            If paramSet.Enabled Then
                g.DrawLine(myPen, xRight, yLeft, xRight, yUpper)
            End If

            myFont = New Font("Times New Roman", 8, FontStyle.Bold)

            ' If YLabel contains "of" after its start, "log" is inserted before it, so "Rate of
            ' flow" becomes "Rate logof flow".
            Dim index1 As Integer = paramSet.YLabel.IndexOf("of")
            If (index1 > 0) Then
                Dim labelLength As Integer
                str1 = paramSet.YLabel.Substring(0, index1)
                str1 = str1 & "log"
                labelLength = paramSet.YLabel.Length
                str2 = paramSet.YLabel.Substring(index1, labelLength - index1)
                xstring = str1 & str2
            Else
                xstring = paramSet.YLabel
            End If

            ' The Y title is placed 293 px left of the axis, at (top + bottom) / 11.
            g.DrawString(xstring, myFont, mysolidb, xLeft - 293, (yLeft + yUpper) / 11)

            myFont = New Font("Times New Roman", 14, FontStyle.Regular)
            '##############################################################

            xRight = CInt(x1 + paramSet.PlotHeight)
            xMinorEnd = CInt(x1 + paramSet.MarginTop)
            ' The Y grid is drawn as in the linear routine's downward layout, with the axis pen,
            ' zero-line pen and tick pen.
            For YY As Double = paramSet.Ymax To paramSet.Ymin Step -paramSet.Offset
                ylabel = CInt(y1 + (paramSet.Ymax - YY) * scaley)

                If paramSet.ShowBorder Then
                    g.DrawLine(myPen, xLeft, ylabel, xRight, ylabel)
                End If
                If paramSet.Enabled Then
                    g.DrawLine(myPen3, xLeft, ylabel, xLabelRI, ylabel)
                End If
                If paramSet.ShowBorder Or paramSet.Enabled Then
                    ystring = CType(Math.Round(YY, 3), String)
                    LastTick = ystring.Length * 18
                    LastTick = Math.Max(LastTick, 21)
                    g.DrawString(ystring, myFont, mysolidb, CType(xLeft - LastTick, Single), CType(ylabel - 18, Single))
                End If
                If paramSet.ShowAxisNames And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (paramSet.Ymax - SubDivision) * scaley)
                        g.DrawLine(myPen, xLeft, ylabel, xMinorEnd, ylabel)
                    Next
                End If
                If paramSet.Visible And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (paramSet.Ymax - SubDivision) * scaley)
                        g.DrawLine(myPen2, xLeft, ylabel, xLabelRI, ylabel)
                    Next
                End If

            Next
            myFont = New Font("Times New Roman", 8, FontStyle.Bold)

            ' The X title goes 359 px below the bottom of the plot.
            ylabel = CInt(y1 + (paramSet.Ymax - paramSet.Ymin) * scaley + 359.0F)
            g.DrawString(paramSet.XLabel, myFont, mysolidb, CType((xLeft + xLabelRI) / 11 - paramSet.XLabel.Length * 2, Single), CType(ylabel, Single))
        End If

        If paramSet.DrawCurve = False Then
            xLeft = x1
            yLeft = y1

            xRight = x1
            yUpper = CInt(yLeft + System.Math.Abs(paramSet.Ymax - paramSet.Ymin) * scaley)
            g.DrawLine(myPen, xLeft, yLeft, xRight, yUpper)
            'THIS IS LOG SECTION
            xRight = CInt(x1 + (Math.Log(paramSet.Xmax, 10.0) - logXmin) * scalex)
            xLabelRI = xRight
            If paramSet.Enabled Then
                g.DrawLine(myPen, xRight, yLeft, xRight, yUpper)
            End If

            myFont = New Font("Times New Roman", 8, FontStyle.Bold)

            Dim index1 As Integer = paramSet.YLabel.IndexOf("of")
            If (index1 > 0) Then
                Dim labelLength As Integer
                str1 = paramSet.YLabel.Substring(0, index1)
                str1 = str1 & "log"
                labelLength = paramSet.YLabel.Length
                str2 = paramSet.YLabel.Substring(index1, labelLength - index1)
                xstring = str1 & str2
            Else
                xstring = paramSet.YLabel
            End If
            g.DrawString(xstring, myFont, mysolidb, xLeft - 293, (yLeft + yUpper) / 11)
            myFont = New Font("Times New Roman", 14, FontStyle.Regular)
            xRight = CInt(x1 + paramSet.PlotHeight)
            xMinorEnd = CInt(x1 + paramSet.MarginTop)
            ' Values map as in the linear routine's upward layout, and the X title is then drawn
            ' 37 px above y1.
            For YY As Double = paramSet.Ymax To paramSet.Ymin Step -paramSet.Offset
                ylabel = CInt(y1 + (YY - paramSet.Ymin) * scaley)
                If paramSet.ShowBorder Then
                    g.DrawLine(myPen, xLeft, ylabel, xRight, ylabel)
                End If
                If paramSet.Enabled Then
                    g.DrawLine(myPen3, xLeft, ylabel, xLabelRI, ylabel)
                End If
                If paramSet.ShowBorder Or paramSet.Enabled Then
                    ystring = CType(Math.Round(YY, 3), String)
                    LastTick = ystring.Length * 18
                    LastTick = Math.Max(LastTick, 21)
                    g.DrawString(ystring, myFont, mysolidb, CType(xLeft - LastTick, Single), CType(ylabel - 18, Single))
                End If

                If paramSet.ShowAxisNames And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (SubDivision - paramSet.Ymin) * scaley)
                        g.DrawLine(myPen, xLeft, ylabel, xMinorEnd, ylabel)
                    Next
                End If
                If paramSet.Visible And YY > paramSet.Ymin Then
                    For SubDivision As Double = YY - paramSet.Spacing To YY - paramSet.Offset + paramSet.Spacing Step -paramSet.Spacing
                        ylabel = CInt(y1 + (SubDivision - paramSet.Ymin) * scaley)
                        g.DrawLine(myPen2, xLeft, ylabel, xLabelRI, ylabel)
                    Next
                End If

            Next
            myFont = New Font("Times New Roman", 8, FontStyle.Bold)
            g.DrawString(paramSet.XLabel, myFont, mysolidb, CType((xLeft + xLabelRI) / 11 - paramSet.XLabel.Length * 2, Single), CType(y1 - 37, Single))
        End If

        ' The returned value equals the Xmax just stored, so callers can read it either way.
        Return xplot_old
    End Function

End Module
