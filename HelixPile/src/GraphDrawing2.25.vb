Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    ''' <summary>
    ''' Draws column PointI of NewVals as a vertical profile. Each row i becomes a point whose
    ''' height comes from newheaders(i) and whose horizontal offset from a baseline comes from the
    ''' row's value. The sub then optionally fills the area, adds arrows and markers, and labels
    ''' extreme values. Nothing is drawn unless Grp.DrawCurve is set. GraphStyle is overwritten from
    ''' style before it is read, so the incoming value has no effect and the caller receives the
    ''' chosen style.
    ''' </summary>
    Sub Draw_NewSinglePointGraph_WithMaxAboveI(ByRef g As Graphics, ByVal PointI As Integer, ByRef NewVals(,) As Double, ByRef newheaders() As Double, ByRef valueDivider As Double, ByRef Grp As GraphSettings, ByRef style As SeriesStyle, ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal ZeroX As Double, ByVal ZeroY As Double, ByRef PrintMaxValue As Boolean, ByRef maxTextBefore As String, ByRef GraphStyle As Integer, ByRef BrushFeltolt As Brush, ByRef WriteOppositeSign As Boolean, ByRef Grp2 As GraphSettings, ByRef Decimals As Integer, ByRef GraphText_Font As Font, ByRef breakPhoint As Integer)
        Dim blackPen As New Pen(Color.Black)
        Dim BlackBrush As New SolidBrush(Color.Black)
        Dim bBrush As New SolidBrush(Color.Black)

        ' Pixel coordinates are Integers, so VB's implicit conversion rounds each Double
        ' expression assigned to them, with .5 going to the even neighbour.
        Dim addinc, i, Pont_1_x, Pont_2_x, Pont_1_y, Pont_2_y, ZeroPointX, StartY As Integer

        Dim x_scale, y_scale As Double
        Dim maxpointIndex, maxpointIndex2 As Integer
        y_scale = Grp.YScale
        x_scale = Grp.XScale
        Dim maxXI, maxXD As Double
        Dim minpointIndexI As Integer
        Dim maxtext, minttext As String
        ' MyPen uses the series line colour and a width read from BinaryResources. It strokes only
        ' the vertical baseline segment in the style cases below; the curve itself is stroked with
        ' style.LinePen.
        Dim MyPen As Pen = New Pen(style.LineColor)
        MyPen.Width = BinaryResources.GetFloat(0)
        Dim firstPath As New GraphicsPath

        Dim AllPath As New GraphicsPath
        Dim SecondPath As New GraphicsPath

        Dim maxindex, maxindex2 As Integer



        ' A value of -1 means the scan limited to breakPhoint found no extreme. The label blocks
        ' further down test these indices before they use them.
        maxindex = -1
        maxindex2 = -1

        ' maxD and maxI start at VB's default 0 and are never seeded. The limited scan therefore
        ' records only values above zero (maxI) or below zero (maxD). For example, if every row up
        ' to breakPhoint is negative, maxI stays 0 and maxindex stays -1.
        Dim maxD, maxI As Double
        If Grp.DrawCurve Then
            ' addinc is the upper bound of newheaders in the dimension given by
            ' BinaryResources.GetInt(1). Everywhere below it serves as the last row index of
            ' NewVals, so the first dimension of NewVals must reach at least that far.
            addinc = newheaders.GetUpperBound(BinaryResources.GetInt(1))
            If PrintMaxValue = True Then

                ' Both running extremes start from the same resource value, and both indices start
                ' at the same resource row. If no row beats that start value, the matching index
                ' keeps its start row.
                maxXI = BinaryResources.GetDouble(8)
                maxXD = BinaryResources.GetDouble(8)
                maxpointIndex2 = BinaryResources.GetInt(1)
                maxpointIndex = BinaryResources.GetInt(1)

                ' One pass tracks the largest value (maxXI, maxpointIndex) and the smallest
                ' (maxXD, maxpointIndex2). The comparisons are strict, so on a tie the first row
                ' wins: values 3, 7, 7 put the maximum at the second row.
                For i = BinaryResources.GetInt(1) To addinc Step BinaryResources.GetInt(0)
                    If NewVals(i, PointI) > maxXI Then
                        maxXI = NewVals(i, PointI)
                        maxpointIndex = i
                    End If
                    If NewVals(i, PointI) < maxXD Then
                        maxXD = NewVals(i, PointI)
                        maxpointIndex2 = i
                    End If

                Next
                ' The second scan repeats the extreme search up to breakPhoint inclusive. An index
                ' past the rows of NewVals throws here, outside the Try below, so the exception
                ' reaches the caller.
                If breakPhoint > BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To breakPhoint Step BinaryResources.GetInt(0)
                        If NewVals(i, PointI) > maxI Then
                            maxI = NewVals(i, PointI)
                            maxindex = i
                        End If
                        If NewVals(i, PointI) < maxD Then
                            maxD = NewVals(i, PointI)
                            maxindex2 = i
                        End If

                    Next

                End If


            End If

            ' The extremes are brought into display units. These are Doubles, so a zero
            ' valueDivider gives infinity or NaN rather than an exception.
            maxXI = maxXI / valueDivider
            maxXD = maxXD / valueDivider
            maxI = maxI / valueDivider
            maxD = maxD / valueDivider
            ' This is the pixel column of the value-zero baseline: ZeroX plus the baseline's
            ' distance from Xmin in X scale. For example, ZeroX 50, baselineX 10, Xmin 0 and
            ' XScale 2 give 70.
            ZeroPointX = ZeroX + (baselineX - Grp.Xmin) * x_scale
            ' A custom position on Grp2 replaces the computed baseline entirely, so baselineX and
            ' XScale then play no part.
            If Grp2.HasCustomPosition Then
                ZeroPointX = Grp2.CustomPosition.X
            End If
            firstPath.Reset()
            ' Everything that draws sits inside this Try. Any exception, such as an index beyond
            ' NewVals or an overflow when a coordinate is converted to Integer, stops drawing at
            ' that point. The empty Catch discards it, and strokes already made stay on g.
            Try

                Pont_1_x = ZeroPointX
                Pont_1_y = StartY
                i = BinaryResources.GetInt(1)
                ' Vertical position is ZeroY plus the distance below Ymax in Y scale. Horizontal
                ' position is the baseline plus value / valueDivider * valueMultiplier, with no X
                ' scale. Example: header 5, Ymax 10 and YScale 4 give ZeroY + 20; value 20,
                ' divider 2 and multiplier 3 give ZeroPointX + 30.
                Pont_1_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                Pont_1_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier
                i = BinaryResources.GetInt(0)
                Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                Pont_2_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier
                firstPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)

                ' Each row adds one segment from the previous point, carried in Pont_1, to its own
                ' point. After the loop Pont_1 holds the point of row addinc, and the closing
                ' edges below start from there.
                For i = BinaryResources.GetInt(0) To addinc Step BinaryResources.GetInt(0)
                    Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                    Pont_2_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier

                    firstPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                    Pont_1_x = Pont_2_x
                    Pont_1_y = Pont_2_y
                Next

                ' FillArea and ShowSymbols pick a resource number for GraphStyle, and the Select
                ' dispatches on that number. Only cases 0, 1 and 2 draw anything; case 3 is empty.
                If Not style.FillArea Then
                    GraphStyle = BinaryResources.GetInt(1)
                ElseIf style.ShowSymbols Then
                    GraphStyle = BinaryResources.GetInt(3)
                Else
                    GraphStyle = BinaryResources.GetInt(0)
                End If

                Select Case GraphStyle
                    Case 0

                        ' Case 0 strokes the baseline with MyPen from the height of row addinc to
                        ' the first row's height. It then strokes the open curve with
                        ' style.LinePen and fills nothing.
                        i = addinc
                        Pont_1_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_1_x = ZeroPointX

                        i = BinaryResources.GetInt(1)
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_2_x = ZeroPointX
                        g.DrawLine(MyPen, Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                        g.DrawPath(style.LinePen, firstPath)
                    Case 1

                        ' The assignment makes SecondPath the same object as firstPath, so the
                        ' closing edges are appended to the curve itself. The figure runs from the
                        ' last point to the baseline at that height, then along the baseline to
                        ' the first row's height. It is closed and filled with BrushFeltolt, and
                        ' afterwards only the baseline is stroked.
                        SecondPath = firstPath
                        i = addinc
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_2_x = ZeroPointX
                        SecondPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                        Pont_1_x = Pont_2_x
                        Pont_1_y = Pont_2_y
                        i = BinaryResources.GetInt(1)
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_2_x = ZeroPointX
                        SecondPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                        SecondPath.CloseFigure()
                        g.FillPath(BrushFeltolt, SecondPath)
                        g.DrawLine(MyPen, Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)

                    Case 2
                        ' AddPath appends firstPath's figures to the separate SecondPath, so
                        ' firstPath stays open. The copy is closed and filled first; the open
                        ' curve and the baseline are then stroked on top so the fill does not
                        ' cover them.
                        SecondPath.AddPath(firstPath, CBool(BinaryResources.GetInt(1)))

                        i = addinc
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_2_x = ZeroPointX
                        SecondPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                        Pont_1_x = Pont_2_x
                        Pont_1_y = Pont_2_y
                        i = BinaryResources.GetInt(1)
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        Pont_2_x = ZeroPointX
                        SecondPath.AddLine(Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                        SecondPath.CloseFigure()
                        g.FillPath(BrushFeltolt, SecondPath)
                        g.DrawPath(style.LinePen, firstPath)
                        g.DrawLine(MyPen, Pont_1_x, Pont_1_y, Pont_2_x, Pont_2_y)
                    Case 3


                End Select

                Dim distance As Double
                Dim miniX As Integer
                If style.ShowBars Then
                    ' Arrow spacing: the span between the first and last headers, times x_scale,
                    ' divided by a resource constant gives an arrow count. addinc divided by that
                    ' count gives the row step, clamped from below by a resource value. If the
                    ' count rounds to 0, addinc / 0 is infinite, the Integer conversion throws,
                    ' and the Catch ends the drawing.
                    distance = Math.Abs((newheaders(BinaryResources.GetInt(1)) - newheaders(addinc)) * x_scale)
                    miniX = distance / BinaryResources.GetDouble(195)

                    miniX = addinc / miniX
                    miniX = Math.Max(miniX, BinaryResources.GetInt(0))

                    ''Nyiakl
                    If Not style.Smooth Then
                        ' Non-smooth arrows walk from row addinc back toward the first row, with a
                        ' step of a resource value minus miniX. Each arrow runs from the value
                        ' point to the baseline. Only rows whose value times valueMultiplier
                        ' exceeds a resource threshold in magnitude get one.
                        For i = addinc To BinaryResources.GetInt(1) Step BinaryResources.GetInt(1) - miniX
                            'fordítva rajzolás
                            If Math.Abs(NewVals(i, PointI) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                                Pont_2_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), Pont_2_x, Pont_2_y, ZeroPointX, Pont_2_y, "", CBool(BinaryResources.GetInt(1)), style.LinePen.Color, GraphText_Font)

                            End If
                        Next i


                    Else

                        ' Smooth arrows walk forward with step miniX and run from the baseline out
                        ' to the value point, the opposite direction to the branch above. The same
                        ' magnitude threshold applies.
                        For i = BinaryResources.GetInt(1) To addinc Step miniX

                            If Math.Abs(NewVals(i, PointI) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                                Pont_2_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), ZeroPointX, Pont_2_y, Pont_2_x, Pont_2_y, "", CBool(BinaryResources.GetInt(1)), style.LinePen.Color, GraphText_Font)

                            End If
                        Next i

                    End If
                End If
                ' Markers are drawn only when LineWidth exceeds a resource value. They sit at
                ' ZeroPointX minus each offset, so every marker mirrors its curve point across the
                ' baseline.
                If style.LineWidth > BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To addinc Step BinaryResources.GetInt(0)

                        Pont_1_x = ZeroPointX - NewVals(i, PointI) / valueDivider * valueMultiplier

                        Pont_1_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                        DrawMarkGR(g, style.MarkerSize, style.MarkerSize, Pont_1_x, Pont_1_y, style)

                    Next
                End If

                If PrintMaxValue = True Then

                    ' Every label is the value divided by valueDivider and rounded to Decimals,
                    ' followed by TextDecoder's text and then maxTextBefore.
                    maxtext = maxTextBefore

                    ' The minimum is labelled only when it lies below the scans' start value. Its
                    ' measured width is subtracted, so the text ends a resource offset from the
                    ' point. Row 0 gets an extra vertical offset. WriteOppositeSign prints the
                    ' magnitude instead: -3.456 with Decimals 2 becomes 3.46.
                    Pont_2_y = Zeroy + (Grp.Ymax - newheaders(maxpointIndex2)) * y_scale
                    Pont_2_x = ZeroPointX + NewVals(maxpointIndex2, PointI) / valueDivider * valueMultiplier
                    If (NewVals(maxpointIndex2, PointI) < BinaryResources.GetDouble(8)) Then
                        minttext = Math.Round(NewVals(maxpointIndex2, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext
                        If maxpointIndex2 = 0 Then Pont_2_y -= BinaryResources.GetInt(18)
                        If WriteOppositeSign = True Then
                            minttext = Math.Abs(Math.Round(NewVals(maxpointIndex2, PointI) / valueDivider, Decimals)) & TextDecoder.Decode("", 63098) & maxtext
                        End If
                        distance = g.MeasureString(minttext, GraphText_Font).Width
                        g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y - BinaryResources.GetInt(18))
                    End If


                    ' If valueMultiplier passes the resource test, the maximum label starts a
                    ' resource offset to the right of the point. Otherwise its measured width is
                    ' subtracted so the label ends to the left of the point.
                    Pont_2_y = Zeroy + (Grp.Ymax - newheaders(maxpointIndex)) * y_scale
                    Pont_2_x = ZeroPointX + NewVals(maxpointIndex, PointI) / valueDivider * valueMultiplier
                    If (NewVals(maxpointIndex, PointI) > BinaryResources.GetDouble(8)) Then
                        If (maxpointIndex = 0) Then Pont_2_y -= BinaryResources.GetInt(18)

                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            g.DrawString(Math.Round(NewVals(maxpointIndex, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext, GraphText_Font, bBrush, Pont_2_x + BinaryResources.GetInt(21), Pont_2_y - BinaryResources.GetInt(18))
                        Else
                            minttext = Math.Round(NewVals(maxpointIndex, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext
                            distance = g.MeasureString(minttext, GraphText_Font).Width
                            g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y - BinaryResources.GetInt(18))
                        End If

                    End If


                    ' Each If(cond, 1, 0) turns a test into 1 or 0 and compares it with a resource
                    ' value. And evaluates both tests, and AndAlso then guards the NewVals lookup,
                    ' so a -1 index is never read when the first part fails. The limited scan's
                    ' minimum gets the same layout as the full-range minimum.
                    If (If(maxindex2 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(maxindex2 = maxpointIndex2, 1, 0) = BinaryResources.GetInt(1)) AndAlso NewVals(maxindex2, PointI) < BinaryResources.GetDouble(8) Then
                        minttext = Math.Round(NewVals(maxindex2, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext

                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(maxindex2)) * y_scale
                        Pont_2_x = ZeroPointX + NewVals(maxindex2, PointI) / valueDivider * valueMultiplier
                        If maxindex2 = 0 Then Pont_2_y -= BinaryResources.GetInt(18)
                        If WriteOppositeSign = True Then
                            minttext = Math.Abs(Math.Round(NewVals(maxindex2, PointI) / valueDivider, Decimals)) & TextDecoder.Decode("", 63098) & maxtext
                        End If
                        distance = g.MeasureString(minttext, GraphText_Font).Width
                        g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y - BinaryResources.GetInt(18))
                    End If

                    ' The limited scan's maximum is placed with the same rules as the full-range
                    ' maximum.
                    If If(maxindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(maxindex = maxpointIndex, 1, 0) = BinaryResources.GetInt(1) Then
                        Pont_2_y = Zeroy + (Grp.Ymax - newheaders(maxindex)) * y_scale
                        Pont_2_x = ZeroPointX + NewVals(maxindex, PointI) / valueDivider * valueMultiplier
                        If NewVals(maxpointIndex, PointI) > BinaryResources.GetDouble(8) Then
                            If maxpointIndex = 0 Then Pont_2_y -= BinaryResources.GetInt(18)

                            If valueMultiplier >= BinaryResources.GetDouble(8) Then
                                g.DrawString(Math.Round(NewVals(maxindex, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext, GraphText_Font, bBrush, Pont_2_x + BinaryResources.GetInt(21), Pont_2_y - BinaryResources.GetInt(18))
                            Else
                                minttext = Math.Round(NewVals(maxindex, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext
                                distance = g.MeasureString(minttext, GraphText_Font).Width
                                g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y - BinaryResources.GetInt(18))
                            End If


                        End If
                    End If

                    ' Rows i and minpointIndexI are neighbours. When their headers match after
                    ' rounding to a resource number of decimals but their values differ, the
                    ' profile steps at one height, and both values may be labelled. The first
                    ' label is offset by subtracting one resource amount from its y, the second by
                    ' adding another.
                    For i = BinaryResources.GetInt(1) To addinc - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        minpointIndexI = i + BinaryResources.GetInt(0)
                        If Math.Round(newheaders(i), BinaryResources.GetInt(16)) = Math.Round(newheaders(minpointIndexI), BinaryResources.GetInt(16)) Then
                            If NewVals(i, PointI) <> NewVals(minpointIndexI, PointI) Then
                                Pont_2_y = Zeroy + (Grp.Ymax - newheaders(i)) * y_scale
                                Pont_2_x = ZeroPointX + NewVals(i, PointI) / valueDivider * valueMultiplier
                                ' Three flag tests joined with non-short-circuit And decide
                                ' whether row i is labelled. For values above the threshold, a
                                ' fixed resource width replaces the measured text width.
                                If If(Math.Round(NewVals(i, PointI), Decimals) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(i = maxpointIndex, 1, 0) = BinaryResources.GetInt(1) And If(i = maxpointIndex2, 1, 0) = BinaryResources.GetInt(1) Then


                                    minttext = Math.Round(NewVals(i, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext
                                    If WriteOppositeSign = True Then
                                        minttext = Math.Abs(Math.Round(NewVals(i, PointI) / valueDivider, Decimals)) & TextDecoder.Decode("", 63098) & maxtext
                                    End If
                                    distance = g.MeasureString(minttext, GraphText_Font).Width
                                    If NewVals(i, PointI) > BinaryResources.GetDouble(8) Then

                                        distance = BinaryResources.GetDouble(1653)

                                    End If

                                    g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y - BinaryResources.GetInt(26))
                                End If
                                Pont_2_y = Zeroy + (Grp.Ymax - newheaders(minpointIndexI)) * y_scale
                                ' The neighbour's point is also shifted horizontally by a resource
                                ' amount before its label is placed.
                                Pont_2_x = ZeroPointX + NewVals(minpointIndexI, PointI) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43)
                                If If(Math.Round(NewVals(minpointIndexI, PointI), Decimals) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And If(minpointIndexI = maxpointIndex, 1, 0) = BinaryResources.GetInt(1) And If(minpointIndexI = maxpointIndex2, 1, 0) = BinaryResources.GetInt(1) Then

                                    minttext = Math.Round(NewVals(minpointIndexI, PointI) / valueDivider, Decimals) & TextDecoder.Decode("", 63098) & maxtext
                                    If WriteOppositeSign = True Then
                                        minttext = Math.Abs(Math.Round(NewVals(minpointIndexI, PointI) / valueDivider, Decimals)) & TextDecoder.Decode("", 63098) & maxtext
                                    End If
                                    distance = g.MeasureString(minttext, GraphText_Font).Width
                                    If NewVals(minpointIndexI, PointI) > BinaryResources.GetDouble(8) Then

                                        distance = BinaryResources.GetDouble(1653)
                                    End If
                                    g.DrawString(minttext, GraphText_Font, bBrush, Pont_2_x - BinaryResources.GetInt(16) - distance, Pont_2_y + BinaryResources.GetInt(2))
                                End If

                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Draws a horizontal dimension between two real X values at height rtondy. Each value is
    ''' mapped to pixels from XZoDir, linearly or by log10, measured from Xmin or, on a reversed
    ''' axis, back from Xmax. Linear example: XZoDir 100, Xmin 0, XScale 5, start 2 and end 6 give
    ''' 110 and 130. Log example: Xmin 1, XScale 50, start 10 and end 100 give 150 and 200. There is
    ''' no Try, so a non-positive value on a log axis makes the Integer conversion throw to the
    ''' caller.
    ''' </summary>
    Public Sub DrawXaxisArrowsOnGraphScale(ByRef G As Graphics, ByRef mytext As String, ByRef fontname As Font, ByRef BrushFeltolt As Brush,
                              ByRef RajzoloCeruza As Pen, ByRef Grp As GraphSettings, ByRef XZoDir As Integer, ByRef rtondy As Integer, ByRef XrealStart As Double, ByRef XrealEnd As Double, ByRef XValueMultiplier As Integer)
        Dim ElsoPontX, MasodikPontX As Integer

        If Grp.LogXAxis Then
            If Not Grp.ReverseXAxis Then
                ElsoPontX = XZodir + (Math.Log10(XrealStart) - Math.Log10(Grp.Xmin)) * Grp.XScale
                MasodikPontX = XZodir + (Math.Log10(XrealEnd) - Math.Log10(Grp.Xmin)) * Grp.XScale
            Else
                ElsoPontX = XZodir + (Math.Log10(Grp.Xmax) - Math.Log10(XrealStart)) * Grp.XScale
                MasodikPontX = XZodir + (Math.Log10(Grp.Xmax) - Math.Log10(XrealEnd)) * Grp.XScale
            End If

        Else
            If Not Grp.ReverseXAxis Then
                ElsoPontX = XZodir + (XrealStart - Grp.Xmin) * Grp.XScale
                MasodikPontX = XZodir + (XrealEnd - Grp.Xmin) * Grp.XScale
            Else
                ElsoPontX = XZodir + (Grp.Xmax - XrealStart) * Grp.XScale
                MasodikPontX = XZodir + (Grp.Xmax - XrealEnd) * Grp.XScale

            End If

        End If


        DrawDimension(G, ElsoPontX, RtondY, MasodikPontX, RtondY, BinaryResources.GetInt(21), BinaryResources.GetInt(1), mytext, Color.Black, fontname)


    End Sub

    ''' <summary>
    ''' Writes text into a box and frames it. The text rectangle is moved down and shortened by
    ''' resource amounts inside the box, while the frame uses the full rectangle. Alignment comes
    ''' from a resource number cast to StringAlignment. Text and frame always use the stock black
    ''' brush and pen.
    ''' </summary>
    Public Sub DrawRectTextBox(ByRef g As Graphics, ByRef texttowrite As String, ByRef fontname As Font, ByRef BrushFeltolt As Brush, ByRef RajzoloCeruza As Pen, ByRef Grp As GraphSettings, ByRef rtondX As Integer, ByRef rtondY As Integer, ByRef rtondSzelesseg As Integer, ByRef rtondMagassag As Integer)


        Dim rect As New RectangleF
        rect.Width = rtondSzelesseg
        rect.X = rtondX
        rect.Y = rtondY + BinaryResources.GetInt(3)
        rect.Height = rtondMagassag - BinaryResources.GetInt(15)

        Dim sf As New StringFormat
        sf.Alignment = CType(BinaryResources.GetInt(0), StringAlignment)
        sf.LineAlignment = CType(BinaryResources.GetInt(0), StringAlignment)
        g.DrawString(texttowrite, fontname, Brushes.Black, rect, sf)

        Dim RectangleMain As New System.Drawing.Rectangle
        RectangleMain.X = rtondX
        RectangleMain.Width = rtondSzelesseg
        RectangleMain.Height = rtondMagassag
        RectangleMain.Y = rtondY
        g.DrawRectangle(Pens.Black, RectangleMain)
    End Sub

    ''' <summary>
    ''' This overload takes its alignment from the caller's StringFormat. A Nothing text skips only
    ''' the text; the frame is still drawn.
    ''' </summary>
    Public Sub DrawRectTextBox(ByRef g As Graphics, ByRef texttowrite As String, ByRef fontname As Font, ByRef BrushFeltolt As Brush, ByRef RajzoloCeruza As Pen, ByRef sf As StringFormat, ByRef rtondX As Integer, ByRef rtondY As Integer, ByRef rtondSzelesseg As Integer, ByRef rtondMagassag As Integer)


        Dim rect As New RectangleF
        rect.Width = rtondSzelesseg
        rect.X = rtondX
        rect.Y = rtondY + BinaryResources.GetInt(3)
        rect.Height = rtondMagassag - BinaryResources.GetInt(15)
        If texttowrite IsNot Nothing Then
            g.DrawString(texttowrite, fontname, Brushes.Black, rect, sf)
        End If


        Dim RectangleMain As New System.Drawing.Rectangle
        RectangleMain.X = rtondX
        RectangleMain.Width = rtondSzelesseg
        RectangleMain.Height = rtondMagassag
        RectangleMain.Y = rtondY
        g.DrawRectangle(Pens.Black, RectangleMain)
    End Sub

    ''' <summary>
    ''' GraphSettings is a Structure, so passing it ByRef is what lets DrawGraphAxesRECT and
    ''' DrawAxes_Xlog write scales and Xmax back to the caller.
    ''' </summary>
    Public Structure GraphSettings
        ''' <summary>
        ''' DrawAxes_Xlog may replace Xmax with the last tick value it placed.
        ''' </summary>
        Public Xmax As Double
        Public Xmin As Double
        Public Ymax As Double
        Public Ymin As Double
        Public FramePen As Pen
        Public AxisPen As Pen
        Public XTickSpacing As Double
        Public YTickSpacing As Double
        Public ReverseXAxis As Boolean
        ''' <summary>
        ''' DrawCurve picks the layout. When set, Y grows down from y1 with Ymax at the top; when
        ''' clear, a negative Y scale makes values grow upward. It also gates all drawing in the
        ''' series routine.
        ''' </summary>
        Public DrawCurve As Boolean
        Public ShowGrid As Boolean
        ''' <summary>
        ''' ShowLegend makes the axis routines recompute XScale from the available width.
        ''' </summary>
        Public ShowLegend As Boolean
        ''' <summary>
        ''' ShowTicks makes the axis routines recompute YScale from the available height.
        ''' </summary>
        Public ShowTicks As Boolean
        Public ShowLabels As Boolean
        ''' <summary>
        ''' XScale and YScale are pixels per data unit, or per decade on the log X axis. YScale is
        ''' negative in the upward layout.
        ''' </summary>
        Public XScale As Double
        Public YScale As Double
        Public ShowMarkers As Boolean
        Public ShowArrows As Boolean
        ''' <summary>
        ''' ShowFill draws full-length X grid lines with the frame pen. ShowFill or ShowPoints also
        ''' turns on the X value labels.
        ''' </summary>
        Public ShowFill As Boolean
        ''' <summary>
        ''' AbsoluteLabels draws short X subdivision ticks. AutoScale draws full-height X
        ''' subdivision lines, which on the log axis are the mid-decade lines.
        ''' </summary>
        Public AbsoluteLabels As Boolean
        Public ShowBorder As Boolean
        ''' <summary>
        ''' ShowAxisNames draws short Y subdivision ticks; Visible draws full-width Y subdivision
        ''' lines.
        ''' </summary>
        Public ShowAxisNames As Boolean
        ''' <summary>
        ''' PlotWidth is the length of the full X grid lines. PlotHeight ends the Y border lines,
        ''' MarginTop ends the short Y ticks, and MarginLeft ends the short X ticks in the upward
        ''' layout.
        ''' </summary>
        Public PlotWidth As Integer
        Public PlotHeight As Integer
        Public MarginLeft As Integer
        Public MarginTop As Integer
        ''' <summary>
        ''' In the linear routine MinValue is the major X step and MaxValue the X subdivision step.
        ''' A zero major step never advances the loop.
        ''' </summary>
        Public MinValue As Double
        Public MaxValue As Double
        Public AutoScale As Boolean
        Public ShowPoints As Boolean
        Public ShowHeader As Boolean
        ''' <summary>
        ''' Offset is the major Y step and Spacing the Y subdivision step. A zero Offset never
        ''' advances the loop.
        ''' </summary>
        Public Offset As Double
        Public Spacing As Double
        Public Visible As Boolean
        ''' <summary>
        ''' Enabled draws the right edge line and the Y grid lines drawn with the zero-line pen.
        ''' </summary>
        Public Enabled As Boolean
        Public MajorGridPen As Pen
        Public MinorGridPen As Pen
        Public TickPen As Pen
        Public ZeroLinePen As Pen
        Public XLabel As String
        Public YLabel As String
        Public IsSelected As Boolean
        Public SelectedIndex As Integer
        Public LogXAxis As Boolean
        ''' <summary>
        ''' When HasCustomPosition is set, CustomPosition.X replaces the computed series baseline.
        ''' </summary>
        Public HasCustomPosition As Boolean
        Public CustomPosition As Point
        Public ProjectName As String ' title and subtitle the graph is drawn for
        Public ProjectSubtitle As String
        Public ShowRulers As Boolean
        Public ShowGridLabels As Boolean
    End Structure

    ''' <summary>
    ''' The single-point series routine reads LinePen, LineColor, FillArea, ShowSymbols, ShowBars,
    ''' Smooth, LineWidth and MarkerSize from this structure.
    ''' </summary>
    Public Structure SeriesStyle
        Public Title As String
        Public Subtitle As String
        Public LinePen As Pen
        Public ShowLine As Boolean
        Public ShowSymbols As Boolean
        Public LineWidth As Integer
        Public MarkerSize As Integer
        Public LineColor As Color
        Public BackColor As Color
        Public UseBackColor As Boolean
        Public LineStyle As Integer
        Public ShowCaption As Boolean
        Public ShowDataLabels As Boolean
        Public FillArea As Boolean
        Public FillBrush As SolidBrush
        Public Priority As Integer
        Public ShowBars As Boolean
        Public Smooth As Boolean
    End Structure

    Public Structure AxisLabel
        Public Value As Double
        Public Text As String
    End Structure

    Public Structure DataPoint
        Public X As Double
        Public Y As Double
        Public Anchor As PathDetection.PathShape
        Public DetectPath As PathDetection.PathShape 'selection outline, built by the drawing routines
    End Structure

End Module
