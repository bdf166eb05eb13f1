Imports System.Math

Partial Module GraphDrawing2


    '==================================
    Public Sub DrawStringRectangle(ByRef gr As Graphics, ByRef str As String,
                                         ByRef x1 As Integer, ByRef y1 As Integer,
                                         ByRef Height0 As Integer, ByRef Width0 As Integer,
                                         ByRef textalignon As Integer, ByRef Lineon0 As Integer,
                                         ByRef drawrectangle0 As Boolean,
                                         ByRef CourierNewFont As Font, ByRef DrawBrush As Brush, ByRef Pen1 As Pen)
        ' Draws str inside the box whose top-left corner is (x1, y1). It shortens the text one
        ' character at a time until its measured width fits in Width0 - 5 pixels. It then places
        ' the text by textalignon (-1 left, 0 centre, 1 right) and Lineon0 (-1 top, 0 middle, 1
        ' bottom), and optionally outlines the box with Pen1.
        Dim strSize As SizeF
        Dim textposx As Integer, textposy As Integer
        Dim textHeight As Double
        Dim textWidth As Integer
        ' kk1 tracks the current length of linelistitem, so each trim can ask Substring for
        ' exactly one character fewer.
        Dim kk1 = str.Length
        Dim str1 As Integer
        Dim linelistitem As String = str

        ' If measuring fails, the error is shown in a message box and strSize keeps its default
        ' value, so textWidth becomes 0 and the text is treated as fitting.
        Try
            strSize = gr.MeasureString(linelistitem, CourierNewFont)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' The float width is rounded into an Integer, so the fit test below compares whole pixels.
        textWidth = strSize.Width

        ' Do...Loop While runs the body at least once; when the text already fits, that pass only
        ' re-measures it. Example: Width0 = 60 gives a budget of 55, so a 70-pixel string loses
        ' one character per pass until it measures 55 or less.
        Do
            If textWidth > Width0 - 5 Then
                Select Case textalignon
                    ' Left and centre alignment keep the start of the string and drop its last
                    ' character.
                    Case -1
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(0, str1)
                    Case 0
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(0, str1)
                    ' Right alignment keeps the end: Substring(1, kk1 - 1) on a string of length
                    ' kk1 drops the first character, so the visible tail stays against the right
                    ' edge.
                    Case 1
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(1, str1)
                End Select
            End If
            strSize = gr.MeasureString(linelistitem, CourierNewFont)
            textWidth = strSize.Width
        Loop While textWidth > Width0 - 5

        ' Example with x1 = 10, Width0 = 100 and a 40-pixel text: left gives 12, centre gives 10 +
        ' 50 - 20 = 40, and right gives 10 + 100 - 40 - 2 = 68.
        Select Case textalignon
            Case -1
                textposx = x1 + 2
            Case 0
                ' Width0 / 2 is floating division, so the centre is rounded once by CInt rather
                ' than truncated per term.
                textposx = CInt(x1 + Width0 / 2 - textWidth / 2)

            Case 1
                textposx = x1 + Width0 - textWidth - 2
        End Select

        ' A Lineon0 outside -1..1 leaves textposy at 0, the top of the drawing surface.
        Select Case Lineon0
            Case -1
                textposy = y1 + 2
            Case 0
                ' The middle and bottom cases shift by textHeight, and keep the same 2-pixel
                ' padding as the top case.
                textposy = CInt(y1 + 2 + (textHeight / 2))
            Case 1
                textposy = CInt(y1 + Height0 - 2 - textHeight)
        End Select

        ' Text is drawn before the outline, so the rectangle border is painted over any glyph
        ' pixels that touch it.
        gr.DrawString(linelistitem, CourierNewFont, DrawBrush, textposx, textposy)
        If drawrectangle0 Then
            gr.DrawRectangle(Pen1, x1, y1, Width0, Height0)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same trimming and placement as the overload above, adding an optional background
    ''' fill of the whole box in rectanglebrush before the text is drawn.
    ''' </summary>
    Public Sub DrawStringRectangle(ByRef gr As Graphics, ByRef str As String,
                                         ByRef x1 As Integer, ByRef y1 As Integer,
                                         ByRef Height0 As Integer, ByRef Width0 As Integer,
                                         ByRef textalignon As Integer, ByRef Lineon0 As Integer,
                                         ByRef drawrectangle0 As Boolean,
                                         ByRef CourierNewFont As Font, ByRef DrawBrush As Brush, ByRef Pen1 As Pen,
                                         ByRef FillRectangle0 As Boolean, ByRef rectanglebrush As Brush)
        Dim strSize As SizeF
        Dim textposx As Integer, textposy As Integer
        Dim textHeight As Double
        Dim textWidth As Integer
        Dim kk1 = str.Length
        Dim str1 As Integer
        Dim linelistitem As String = str

        Try
            strSize = gr.MeasureString(linelistitem, CourierNewFont)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        textWidth = strSize.Width


        ' Trimming is identical to the first overload: right alignment drops leading characters
        ' and the other two drop trailing ones, until the width fits within Width0 - 5.
        Do
            If textWidth > Width0 - 5 Then
                Select Case textalignon
                    Case -1
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(0, str1)
                    Case 0
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(0, str1)
                    Case 1
                        str1 = kk1 - 1
                        kk1 = str1
                        linelistitem = linelistitem.Substring(1, str1)
                End Select
            End If
            strSize = gr.MeasureString(linelistitem, CourierNewFont)
            textWidth = strSize.Width
        Loop While textWidth > Width0 - 5
        Select Case textalignon
            Case -1
                textposx = x1 + 2
            Case 0
                textposx = CInt(x1 + Width0 / 2 - textWidth / 2)

            Case 1
                textposx = x1 + Width0 - textWidth - 2
        End Select

        Select Case Lineon0
            Case -1
                textposy = y1 + 2
            Case 0
                textposy = CInt(y1 + 2 + (textHeight / 2))
            Case 1
                textposy = CInt(y1 + Height0 - 2 - textHeight)
        End Select
        ' The fill comes first so the text and the border are painted over it; moving it after
        ' DrawString would hide the text.
        If FillRectangle0 Then
            gr.FillRectangle(rectanglebrush, x1, y1, Width0, Height0)
        End If
        gr.DrawString(linelistitem, CourierNewFont, DrawBrush, textposx, textposy)
        If drawrectangle0 Then
            gr.DrawRectangle(Pen1, x1, y1, Width0, Height0)
        End If
    End Sub
    ''' <summary>
    ''' Plots one data series as a polyline through points 0..DataLength, so DataX and Datay must
    ''' hold at least DataLength + 1 elements. Each value is turned into pixels with a per-axis
    ''' scale and an origin at (Pic_Left, pic_bottom). Marks and value labels are optional.
    ''' </summary>
    Public Sub DrawDataSeriesGR(ByRef gr As Graphics, ByRef sfrectwidth As Integer, ByRef sfrectheight As Integer,
                                    ByVal Pic_Left As Double, ByVal pic_bottom As Double, ByRef lineOptions As SeriesStyle, ByRef axesOptions As GraphSettings, ByRef DataX() As Double, ByRef Datay() As Double, ByVal DataLength As Integer,
                                    ByRef rightblank As Integer, ByRef topblank As Integer, ByRef CourierNewFont As Font)
        Dim index As Integer
        Dim perpiX As Double = axesOptions.XScale
        Dim perpiY As Double = axesOptions.YScale
        ' PeihuanX and PeihuanY are ±1 sign factors that flip an axis; together with MinX and MinY
        ' they choose which end of the range maps to the origin.
        Dim PeihuanX As Integer = 1, PeihuanY As Integer = 1
        Dim startPointX, startPointY As Integer
        Dim MinX, MinY As Double
        Dim textX, textY As Integer
        Dim drawthicknesstext As String
        Dim SolidBrush1 As New SolidBrush(Color.Black)  '设黑色画刷
        ' Cs is the log10 offset of the left edge on a logarithmic X axis. It stays 0 when Xmin is
        ' below 10, so that axis then starts at log10 = 0, which is the value 1.
        Dim Cs As Double = 0
        If axesOptions.Xmin >= 10 Then
            Cs = Log(axesOptions.Xmin, 10)
        End If
        Try
            ' The X scale is recomputed only when ShowLegend is set; otherwise the XScale already
            ' stored in axesOptions is used. Example: sfrectwidth 800, Pic_Left 100, rightblank
            ' 100, Xmin 0 and Xmax 60 give 600 / 60 = 10 pixels per unit.
            If axesOptions.ShowLegend = True Then
                perpiX = (sfrectwidth - Pic_Left - rightblank) / Abs(axesOptions.Xmax - axesOptions.Xmin)
                If axesOptions.LogXAxis = True Then
                    ' On a log axis the same pixel span is divided by decades instead: Xmin 10 and
                    ' Xmax 1000 give Cs = 1 and 600 / (3 - 1) = 300 pixels per decade.
                    perpiX = (sfrectwidth - Pic_Left - rightblank) / (Log(axesOptions.Xmax, 10) - Cs)
                End If
                ' Writing the scale back lets later drawing with the same settings reuse it
                ' without recomputing.
                axesOptions.XScale = perpiX
            End If

            ' The Y scale is recomputed only when ShowTicks is set. With DrawCurve on, the scale
            ' is positive and pic_bottom is the top edge, so values grow downward; otherwise it is
            ' negative, so larger values move up the screen.
            If axesOptions.ShowTicks = True Then
                If axesOptions.DrawCurve = True Then
                    perpiY = (sfrectheight - pic_bottom - topblank) / Abs(axesOptions.Ymax - axesOptions.Ymin)
                Else
                    ' Example: pic_bottom 500, topblank 50, Ymin 0 and Ymax 90 give -450 / 90 =
                    ' -5, so Ymax maps to 500 - 450 = 50 (the top blank) and Ymin maps to 500.
                    perpiY = -(pic_bottom - topblank) / Abs(axesOptions.Ymax - axesOptions.Ymin) '微软文件存储y轴正负与电脑显示器完全相反
                End If

                axesOptions.YScale = perpiY
            End If


            ' With ReverseXAxis the mapping becomes Pic_Left + (Xmax - x) * scale, which puts Xmax
            ' at the left edge.
            If axesOptions.ReverseXAxis = False Then
                PeihuanX = 1
                MinX = axesOptions.Xmin
            Else
                PeihuanX = -1
                MinX = axesOptions.Xmax
            End If

            ' In DrawCurve mode MinY is Ymax and the sign is -1, so y = pic_bottom + (Ymax -
            ' value) * perpiY and Ymax sits at pic_bottom.
            If axesOptions.DrawCurve = False Then
                PeihuanY = 1
                MinY = axesOptions.Ymin
            Else
                PeihuanY = -1
                MinY = axesOptions.Ymax
            End If
            Dim pen1 As Pen = lineOptions.LinePen
            ' Assigning the Double result to an Integer rounds it to the nearest whole pixel.
            ' Continuing the example, DataX(0) = 15 lands at 100 + 15 * 10 = 250.
            startPointX = Pic_Left + (DataX(0) - MinX) * PeihuanX * perpiX
            If axesOptions.LogXAxis = True Then
                ' Log mode recomputes the start from log10 of the value, so every DataX used on
                ' this axis must be positive.
                startPointX = Pic_Left + (Log(DataX(0), 10) - Cs) * PeihuanX * perpiX
            End If
            startPointY = pic_bottom + (Datay(0) - MinY) * PeihuanY * perpiY
            ' Both plotting branches walk points 1..DataLength, drawing each segment from the
            ' previous pixel point carried in startPointX and startPointY; only the X conversion
            ' differs between them.
            If axesOptions.LogXAxis = False Then
                ' A LineWidth of 0 draws segments only. A positive value also calls DrawMarkGR at
                ' every point, the first one before the loop. A negative value draws no line and
                ' no marks.
                If lineOptions.LineWidth = 0 Then
                    For index = 1 To DataLength
                        textX = Pic_Left + (DataX(index) - MinX) * PeihuanX * perpiX
                        textY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        gr.DrawLine(pen1, startPointX, startPointY, textX, textY)
                        startPointX = textX
                        startPointY = textY
                    Next index
                End If
                If lineOptions.LineWidth > 0 Then
                    DrawMarkGR(gr, sfrectwidth, sfrectheight, startPointX, startPointY, lineOptions)
                    For index = 1 To DataLength
                        textX = Pic_Left + (DataX(index) - MinX) * PeihuanX * perpiX
                        textY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        gr.DrawLine(pen1, startPointX, startPointY, textX, textY)
                        DrawMarkGR(gr, sfrectwidth, sfrectheight, textX, textY, lineOptions)
                        startPointX = textX
                        startPointY = textY
                    Next index
                End If

                ' Labels sit 42 pixels left of and 26 pixels above each point. Both flags set
                ' gives the rounded X and Y joined by fixed characters, only ShowDataLabels gives
                ' Y, only ShowCaption gives X, and neither gives no labels.
                If lineOptions.ShowCaption And lineOptions.ShowDataLabels Then  '绘制坐标值
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (DataX(index) - MinX) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        drawthicknesstext = "" & ChrW(&HF02D) & Math.Round(DataX(index), 2) & ChrW(59760) & Math.Round(Datay(index), 2) & ChrW(&HF02B)
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                ElseIf lineOptions.ShowCaption = 0 And lineOptions.ShowDataLabels Then
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (DataX(index) - MinX) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        ' Math.Round keeps two decimals, and the Double then becomes a string by
                        ' implicit conversion.
                        drawthicknesstext = Math.Round(Datay(index), 2)
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                ElseIf lineOptions.ShowCaption And lineOptions.ShowDataLabels = 0 Then
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (DataX(index) - MinX) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        drawthicknesstext = Math.Round(DataX(index), 2).ToString
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                End If
            Else '如果线形图的横坐标为log刻度
                If lineOptions.LineWidth = 0 Then
                    For index = 1 To DataLength
                        textX = Pic_Left + (Log(DataX(index), 10) - Cs) * PeihuanX * perpiX
                        textY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        gr.DrawLine(pen1, startPointX, startPointY, textX, textY)
                        startPointX = textX
                        startPointY = textY
                    Next index
                End If
                If lineOptions.LineWidth > 0 Then
                    DrawMarkGR(gr, sfrectwidth, sfrectheight, startPointX, startPointY, lineOptions)
                    For index = 1 To DataLength
                        textX = Pic_Left + (Log(DataX(index), 10) - Cs) * PeihuanX * perpiX
                        textY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        gr.DrawLine(pen1, startPointX, startPointY, textX, textY)
                        DrawMarkGR(gr, sfrectwidth, sfrectheight, textX, textY, lineOptions)
                        startPointX = textX
                        startPointY = textY
                    Next index
                End If

                ' Label positions here also use the log-scaled X, so the labels stay over the
                ' plotted points.
                If lineOptions.ShowCaption And lineOptions.ShowDataLabels Then  '绘制坐标值
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (Log(DataX(index), 10) - Cs) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        drawthicknesstext = "" & ChrW(&HF02D) & Math.Round(DataX(index), 2) & ChrW(59760) & Math.Round(Datay(index), 2) & ChrW(&HF02B)
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                ElseIf lineOptions.ShowCaption = 0 And lineOptions.ShowDataLabels Then
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (Log(DataX(index), 10) - Cs) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        drawthicknesstext = Math.Round(Datay(index), 2)
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                ElseIf lineOptions.ShowCaption And lineOptions.ShowDataLabels = 0 Then
                    For index = 0 To DataLength
                        startPointX = Pic_Left + (Log(DataX(index), 10) - Cs) * PeihuanX * perpiX
                        startPointY = pic_bottom + (Datay(index) - MinY) * PeihuanY * perpiY
                        drawthicknesstext = Math.Round(DataX(index), 2).ToString
                        gr.DrawString(drawthicknesstext, CourierNewFont, SolidBrush1, startPointX - 42, startPointY - 26)
                    Next index
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws the frame, ticks, grid lines, tick values and axis names for the plot whose origin is
    ''' (Pic_Left, pic_bottom). It uses the same scale rules as DrawDataSeriesGR, but with a fixed
    ''' 359-pixel right blank and 54-pixel top blank, so the two line up only when DrawDataSeriesGR
    ''' is given those same margins.
    ''' </summary>
    Public Sub DrawGraphAxesGR(ByRef gr As Graphics,
                                         ByRef sfrectwidth As Integer, ByRef sfrectheight As Integer,
                                         ByVal Pic_Left As Double, ByVal pic_bottom As Integer,
                                         ByRef LeftAxesOptions As GraphSettings,
                                         ByRef CourierNewFont As Font, ByRef bottomFont As Font)

        Dim PenR As Pen, PenGray As Pen, PenG As Pen
        Dim perpiX As Double = LeftAxesOptions.XScale 'perpiX:expression to calculate the scale of the X Axes
        Dim textu As String
        Dim perpiY As Double = LeftAxesOptions.YScale
        Dim x, xx, x0, yx, y As Integer
        Dim yyy, y0count, x_left As Integer
        Dim x_rightoffset, x_right, y_textoffset As Integer

        Dim SolidBrush1 As New SolidBrush(Color.Black)  '设黑色画刷

        '坐标系缩放系数设定与计算
        If LeftAxesOptions.ShowLegend = True Then
            ' Same formula as in DrawDataSeriesGR; the result is stored in XScale, so whichever of
            ' the two runs last leaves its scale behind.
            perpiX = (sfrectwidth - Pic_Left - 359) / Abs(LeftAxesOptions.Xmax - LeftAxesOptions.Xmin)
            LeftAxesOptions.XScale = perpiX
        Else
            perpiX = LeftAxesOptions.XScale
        End If

        If LeftAxesOptions.ShowTicks Then
            If LeftAxesOptions.DrawCurve Then
                perpiY = (sfrectheight - pic_bottom - 54) / Abs(LeftAxesOptions.Ymax - LeftAxesOptions.Ymin)
            Else
                perpiY = -(pic_bottom - 54) / Abs(LeftAxesOptions.Ymax - LeftAxesOptions.Ymin)
            End If
            LeftAxesOptions.YScale = perpiY
        Else
            perpiY = LeftAxesOptions.YScale
        End If

        ' These three pens serve the X axis: FramePen for the axis and short ticks, MinorGridPen
        ' for grid lines at labelled ticks, and MajorGridPen for the in-between grid lines. They
        ' are reassigned for the Y axis below.
        PenR = LeftAxesOptions.FramePen
        PenGray = LeftAxesOptions.MinorGridPen
        PenG = LeftAxesOptions.MajorGridPen
        Dim textlength As Integer
        Dim coordinatetickvalue0, coordinatetickvalue As Double
        '绘制X轴
        If LeftAxesOptions.ReverseXAxis = False Then
            '绘制第一象限X轴
            x = Pic_Left
            ' The X axis is drawn only when ReverseXAxis is off. xx is the right end of the axis,
            ' and y0count is the far edge of the plot, which the vertical grid lines reach.
            y = pic_bottom
            xx = x + Abs(LeftAxesOptions.Xmax - LeftAxesOptions.Xmin) * perpiX
            yx = pic_bottom
            ' x0, also the right end of the axis, is used later as the right end of the Y-axis
            ' horizontal grid lines.
            y0count = y + Abs(LeftAxesOptions.Ymax - LeftAxesOptions.Ymin) * perpiY
            x0 = x + Abs(LeftAxesOptions.Xmax - LeftAxesOptions.Xmin) * perpiX
            gr.DrawLine(PenR, x, y, xx, yx)

            '绘制X轴名称
            If LeftAxesOptions.DrawCurve = False Then
                ' The name is roughly centred by moving left 3 pixels per character. It sits 42
                ' pixels below the axis, or 37 above it in DrawCurve mode, where the axis is at
                ' the top of the plot.
                gr.DrawString(LeftAxesOptions.XLabel, CourierNewFont, SolidBrush1, (x + xx) / 2 - LeftAxesOptions.XLabel.Length * 3, y + 42)
            Else
                gr.DrawString(LeftAxesOptions.XLabel, CourierNewFont, SolidBrush1, (x + xx) / 2 - LeftAxesOptions.XLabel.Length * 3, y - 37)
            End If

            '绘制X轴刻度
            x_left = Pic_Left
            ' yx ends a short tick PlotWidth pixels from the axis, pointing into the plot:
            ' downward in DrawCurve mode, upward otherwise. y_textoffset ends the in-between
            ' ticks, at half of PlotWidth in DrawCurve mode and at MarginLeft pixels otherwise.
            If LeftAxesOptions.DrawCurve Then
                yx = pic_bottom + LeftAxesOptions.PlotWidth
                y_textoffset = pic_bottom + LeftAxesOptions.PlotWidth / 2
            Else
                yx = pic_bottom - LeftAxesOptions.PlotWidth
                y_textoffset = pic_bottom - LeftAxesOptions.MarginLeft
            End If

            ' Labelled ticks run from Xmin to Xmax in steps of MinValue. Each can get a short tick
            ' (ShowFill) and a full-height grid line (ShowPoints); if either flag is on, its value
            ' is also printed, rounded to two places.
            For coordinatetickvalue0 = LeftAxesOptions.Xmin To LeftAxesOptions.Xmax Step LeftAxesOptions.MinValue
                x_left = Pic_Left + (coordinatetickvalue0 - LeftAxesOptions.Xmin) * perpiX
                If LeftAxesOptions.ShowFill Then
                    gr.DrawLine(PenR, x_left, y, x_left, yx)
                End If
                If LeftAxesOptions.ShowPoints Then
                    gr.DrawLine(PenGray, x_left, y, x_left, y0count)
                End If
                If LeftAxesOptions.ShowFill Or LeftAxesOptions.ShowPoints Then
                    textu = Math.Round(coordinatetickvalue0, 2)
                    If LeftAxesOptions.DrawCurve Then
                        ' Tick values go 42 pixels above the axis in DrawCurve mode and 21 below
                        ' it otherwise, on the side away from the plot.
                        gr.DrawString(textu, bottomFont, SolidBrush1, x_left - 5, y - 42)
                    Else
                        gr.DrawString(textu, bottomFont, SolidBrush1, x_left - 5, y + 21)
                    End If
                End If

                ' Between labelled ticks, steps of MaxValue fill in up to one step short of the
                ' next labelled tick. Example: MinValue 10 and MaxValue 2 at tick 0 give 2, 4, 6
                ' and 8. The last labelled tick gets none, and values past Xmax are not drawn.
                If LeftAxesOptions.AbsoluteLabels And coordinatetickvalue0 < LeftAxesOptions.Xmax Then
                    For coordinatetickvalue = coordinatetickvalue0 + LeftAxesOptions.MaxValue To coordinatetickvalue0 + LeftAxesOptions.MinValue - LeftAxesOptions.MaxValue Step LeftAxesOptions.MaxValue
                        x_left = Pic_Left + (coordinatetickvalue - LeftAxesOptions.Xmin) * perpiX
                        If coordinatetickvalue <= LeftAxesOptions.Xmax Then
                            gr.DrawLine(PenR, x_left, y, x_left, y_textoffset)
                        End If
                    Next coordinatetickvalue
                End If

                ' Same in-between positions as above, drawn as full-height grid lines instead of
                ' short ticks.
                If LeftAxesOptions.AutoScale And coordinatetickvalue0 < LeftAxesOptions.Xmax Then
                    For coordinatetickvalue = coordinatetickvalue0 + LeftAxesOptions.MaxValue To coordinatetickvalue0 + LeftAxesOptions.MinValue - LeftAxesOptions.MaxValue Step LeftAxesOptions.MaxValue
                        x_left = Pic_Left + (coordinatetickvalue - LeftAxesOptions.Xmin) * perpiX
                        If coordinatetickvalue <= LeftAxesOptions.Xmax Then
                            gr.DrawLine(PenG, x_left, y, x_left, y0count)
                        End If
                    Next coordinatetickvalue
                End If
            Next coordinatetickvalue0
        End If

        '绘制Y轴
        PenR = LeftAxesOptions.AxisPen
        ' Pens switch for the Y axis: AxisPen for the axis, border and short ticks, ZeroLinePen
        ' for grid lines at labelled ticks, and TickPen for the in-between grid lines.
        PenGray = LeftAxesOptions.ZeroLinePen
        PenG = LeftAxesOptions.TickPen
        ' In DrawCurve mode perpiY is positive and pic_bottom is the top edge, so yx lies below it
        ' and tick positions count down from Ymax.
        If LeftAxesOptions.DrawCurve Then
            '绘制Y轴
            x = Pic_Left
            y = pic_bottom
            xx = Pic_Left
            yx = y + Abs(LeftAxesOptions.Ymax - LeftAxesOptions.Ymin) * perpiY

            gr.DrawLine(PenR, x, y, xx, yx)

            ' x_right first marks the right edge of the plot for the optional closing border;
            ' below, it is reused as the end of the short in-between ticks.
            x_right = Pic_Left + (LeftAxesOptions.Xmax - LeftAxesOptions.Xmin) * perpiX
            If LeftAxesOptions.Enabled Then
                gr.DrawLine(PenR, x_right, y, x_right, yx)
            End If


            ' If the name contains a fixed marker character after its first position, another
            ' fixed character is inserted just before it. A marker at index 0, or no marker,
            ' leaves the name unchanged.
            yyy = LeftAxesOptions.YLabel.IndexOf(ChrW(59430))
            If yyy > 0 Then
                textu = LeftAxesOptions.YLabel.Substring(0, yyy) + ChrW(61588)
                Dim labelLength As Integer = LeftAxesOptions.YLabel.Length
                textu = textu + LeftAxesOptions.YLabel.Substring(yyy, labelLength - yyy)
            Else
                textu = LeftAxesOptions.YLabel
            End If
            ' The Y-axis name is drawn 293 pixels left of the axis, at the vertical middle of the
            ' axis line.
            gr.DrawString(textu, CourierNewFont, SolidBrush1, x - 293, (y + yx) / 2)

            x_rightoffset = Pic_Left + LeftAxesOptions.PlotHeight
            x_right = Pic_Left + LeftAxesOptions.MarginTop
            ' Labelled ticks go from Ymax down to Ymin in steps of Offset. This mode places each
            ' at pic_bottom + (Ymax - value) * perpiY, so Ymax sits on pic_bottom.
            For coordinatetickvalue = LeftAxesOptions.Ymax To LeftAxesOptions.Ymin Step -LeftAxesOptions.Offset
                y0count = pic_bottom + (LeftAxesOptions.Ymax - coordinatetickvalue) * perpiY
                If LeftAxesOptions.ShowBorder Then
                    gr.DrawLine(PenR, x, y0count, x_rightoffset, y0count)
                End If

                If LeftAxesOptions.Enabled Then
                    gr.DrawLine(PenGray, x, y0count, x0, y0count)
                End If

                If LeftAxesOptions.ShowBorder Or LeftAxesOptions.Enabled Then
                    textu = Math.Round(coordinatetickvalue, 2)
                    ' The value is placed left of the axis using a width estimate of 18 pixels per
                    ' character plus 18, so "12.5" gives 90. The floor of 21 only matters for an
                    ' empty string.
                    textlength = textu.Length * 18 + 18
                    textlength = Math.Max(textlength, 21)
                    gr.DrawString(textu, bottomFont, SolidBrush1, (x - textlength), (y0count - 18))
                End If

                '绘制辅刻度
                If LeftAxesOptions.ShowAxisNames And coordinatetickvalue > LeftAxesOptions.Ymin Then
                    ' In-between Y positions run from one Spacing below the labelled value to one
                    ' Spacing above the next lower one: Offset 10 and Spacing 2 at 50 give 48, 46,
                    ' 44 and 42. The lowest labelled tick gets none, since nothing lies below
                    ' Ymin.
                    For coordinatetickvalue0 = coordinatetickvalue - LeftAxesOptions.Spacing To coordinatetickvalue - LeftAxesOptions.Offset + LeftAxesOptions.Spacing Step -LeftAxesOptions.Spacing
                        y0count = pic_bottom + (LeftAxesOptions.Ymax - coordinatetickvalue0) * perpiY
                        gr.DrawLine(PenR, x, y0count, x_right, y0count)
                    Next coordinatetickvalue0
                End If

                ' Same positions, drawn as grid lines across to x0 instead of short ticks to
                ' x_right.
                If LeftAxesOptions.Visible And coordinatetickvalue > LeftAxesOptions.Ymin Then
                    For coordinatetickvalue0 = coordinatetickvalue - LeftAxesOptions.Spacing To coordinatetickvalue - LeftAxesOptions.Offset + LeftAxesOptions.Spacing Step -LeftAxesOptions.Spacing
                        y0count = pic_bottom + (LeftAxesOptions.Ymax - coordinatetickvalue0) * perpiY
                        gr.DrawLine(PenG, x, y0count, x0, y0count)
                    Next coordinatetickvalue0
                End If
            Next coordinatetickvalue
        End If

        ' The normal mode differs from the DrawCurve branch only in the tick mapping: pic_bottom +
        ' (value - Ymin) * perpiY with a negative perpiY, so Ymin sits on pic_bottom and higher
        ' values go up.
        If LeftAxesOptions.DrawCurve = False Then
            '绘制第一象限Y轴
            x = Pic_Left
            y = pic_bottom
            xx = Pic_Left
            yx = y + Abs(LeftAxesOptions.Ymax - LeftAxesOptions.Ymin) * perpiY
            gr.DrawLine(PenR, x, y, xx, yx)


            x_right = Pic_Left + (LeftAxesOptions.Xmax - LeftAxesOptions.Xmin) * perpiX
            If LeftAxesOptions.Enabled Then
                gr.DrawLine(PenR, x_right, y, x_right, yx)

            End If

            yyy = LeftAxesOptions.YLabel.IndexOf(ChrW(59430))
            If yyy > 0 Then
                textu = LeftAxesOptions.YLabel.Substring(0, yyy) + ChrW(61588)
                Dim labelLength As Integer = LeftAxesOptions.YLabel.Length
                textu = textu + LeftAxesOptions.YLabel.Substring(yyy, labelLength - yyy)
            Else
                textu = LeftAxesOptions.YLabel
            End If

            gr.DrawString(textu, CourierNewFont, SolidBrush1, (x - 293), (y + yx) / 2)

            ' x_rightoffset ends the short labelled ticks, PlotHeight pixels right of the axis;
            ' x_right, MarginTop pixels right of the axis, ends the in-between ticks.
            x_rightoffset = Pic_Left + LeftAxesOptions.PlotHeight
            x_right = Pic_Left + LeftAxesOptions.MarginTop
            For coordinatetickvalue = LeftAxesOptions.Ymax To LeftAxesOptions.Ymin Step -LeftAxesOptions.Offset
                ' Example: pic_bottom 500, perpiY -5 and Ymin 0 put the value 40 at 500 - 200 =
                ' 300.
                y0count = pic_bottom + (coordinatetickvalue - LeftAxesOptions.Ymin) * perpiY
                If LeftAxesOptions.ShowBorder Then
                    gr.DrawLine(PenR, x, y0count, x_rightoffset, y0count)
                End If

                If LeftAxesOptions.Enabled Then
                    gr.DrawLine(PenGray, x, y0count, x0, y0count)
                End If

                If LeftAxesOptions.ShowBorder Or LeftAxesOptions.Enabled Then
                    textu = Math.Round(coordinatetickvalue, 2)
                    textlength = textu.Length * 18 + 18
                    textlength = Math.Max(textlength, 21)
                    gr.DrawString(textu, bottomFont, SolidBrush1, (x - textlength), (y0count - 18))
                End If

                '绘制辅刻度
                If LeftAxesOptions.ShowAxisNames And coordinatetickvalue > LeftAxesOptions.Ymin Then
                    For coordinatetickvalue0 = coordinatetickvalue - LeftAxesOptions.Spacing To coordinatetickvalue - LeftAxesOptions.Offset + LeftAxesOptions.Spacing Step -LeftAxesOptions.Spacing
                        y0count = pic_bottom + (coordinatetickvalue0 - LeftAxesOptions.Ymin) * perpiY
                        gr.DrawLine(PenR, x, y0count, x_right, y0count)
                    Next coordinatetickvalue0
                End If

                If LeftAxesOptions.Visible And coordinatetickvalue > LeftAxesOptions.Ymin Then
                    For coordinatetickvalue0 = coordinatetickvalue - LeftAxesOptions.Spacing To coordinatetickvalue - LeftAxesOptions.Offset + LeftAxesOptions.Spacing Step -LeftAxesOptions.Spacing
                        y0count = pic_bottom + (coordinatetickvalue0 - LeftAxesOptions.Ymin) * perpiY
                        gr.DrawLine(PenG, x, y0count, x0, y0count)
                    Next coordinatetickvalue0
                End If
            Next coordinatetickvalue
        End If
    End Sub
End Module
