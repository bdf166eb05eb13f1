Partial Module GraphDrawing2


    ''' <summary>
    ''' Draws one column of a two-dimensional value table as a curve. Vertical positions come from
    ''' YArray and horizontal offsets run from a baseline pixel column. It can then add a fill,
    ''' arrows, point markers and value labels. Row index XSection selects both YArray(XSection) and
    ''' values(XSection, column), and rows flagged in Is_Element_Inactive are pulled to the baseline
    ''' or left unfilled. drawMode is ByRef, so the mode chosen here is written back to the caller.
    ''' </summary>
    Public Sub Draw_NewSinglePointGraph(ByRef g As Graphics, ByVal column As Integer, ByRef values(,) As Double, ByRef YArray() As Double, ByRef valueDivider As Double, ByRef Scalar As GraphSettings, ByRef FrancisCurveSetting As SeriesStyle, ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal ScalarStartX As Double, ByVal ScalarStartY As Double, ByRef DisplayMaxMin As Boolean, ByRef LeftMarginLabel As String,
                              ByRef drawMode As Integer, ByRef MarkBrush As Brush, ByRef Print_Neg_As_Pos As Boolean,
                              ByRef TempScalar As GraphSettings, ByRef decimals As Integer,
                              ByRef MinMaxArray(,) As Double, ByRef ArrayToMinimized(,) As Double, ByRef LabelFont As Font,
                              ByRef LabelSignChangesOnly As Boolean, ByVal Is_Element_Inactive(,) As Boolean)


        Dim NoShadowBrush As New Pen(Color.Black)
        Dim ShadowBrush As New SolidBrush(Color.Black)

        Dim BrushColor As New SolidBrush(System.Drawing.Color.Black)
        Dim XSbuffer As Integer
        Dim ScalarX As Double = Scalar.XScale
        Dim ScalarY As Double = Scalar.YScale
        Dim MaxXPixals As Integer
        Dim MaxPixlas As Double
        Dim AutoInterval As Double
        Dim nAutoInterval As Integer
        Dim xmnstr As String
        Dim xmxstr As String

        ' This pen strokes only the baseline segment, using the series line colour and a width
        ' from BinaryResources.GetFloat(0). The curve itself is stroked with
        ' FrancisCurveSetting.LinePen.
        Dim DrawingRedLine As New Pen(FrancisCurveSetting.LineColor)
        DrawingRedLine.Width = BinaryResources.GetFloat(0)

        Dim NewPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim NewPath2 As New System.Drawing.Drawing2D.GraphicsPath
        Dim NewPath3 As New System.Drawing.Drawing2D.GraphicsPath

        ' When the settings turn the curve off, nothing is drawn and the caller's drawMode is left
        ' unchanged.
        If Scalar.DrawCurve = False Then
            Exit Sub
        End If

        ' XSbuffer is the last row index, taken as YArray's upper bound in the dimension given by
        ' BinaryResources.GetInt(1). Every loop below runs up to it and reads values,
        ' Is_Element_Inactive and YArray at the same row, so those arrays need at least this many
        ' rows in their first dimension.
        XSbuffer = YArray.GetUpperBound(BinaryResources.GetInt(1))

        Dim MaxXNum, MinXNum As Double
        Dim nExtremeX, LastExtremeX As Integer
        ' Finds the rows holding the largest and smallest values in the column. Both running
        ' extremes start at BinaryResources.GetDouble(8), so a row replaces the index only when it
        ' passes that start value strictly; if none does, the index stays at the start index. On
        ' ties the earliest row wins, e.g. with values s+3, s+5, s+5 over start value s,
        ' LastExtremeX ends on the first s+5 row.
        If DisplayMaxMin = True Then
            MaxXNum = BinaryResources.GetDouble(8)
            MinXNum = BinaryResources.GetDouble(8)
            nExtremeX = BinaryResources.GetInt(1)
            LastExtremeX = BinaryResources.GetInt(1)
            For pc = BinaryResources.GetInt(1) To XSbuffer Step BinaryResources.GetInt(0)
                If values(pc, column) > MaxXNum Then
                    MaxXNum = values(pc, column)
                    LastExtremeX = pc
                End If
                If values(pc, column) < MinXNum Then
                    MinXNum = values(pc, column)
                    nExtremeX = pc
                End If
            Next
        End If

        Dim XSection As Integer
        Dim XSpointY, XSpointX As Integer
        Dim XSpointY2, XSpointX2 As Integer

        ' Pixel column of the baseline: the baseline's distance from Xmin in data units, scaled,
        ' plus the plot's left edge. Example: baselineX 0, Xmin -5, XScale 10 and ScalarStartX 40
        ' give 90. A custom position in TempScalar overrides this, and every curve X below is
        ' measured from the result.
        MaxXPixals = ((baselineX - Scalar.Xmin) * ScalarX) + ScalarStartX
        If TempScalar.HasCustomPosition = True Then
            MaxXPixals = TempScalar.CustomPosition.X
        End If

        NewPath.Reset()
        ' Any exception from here to the end is caught and ignored, so a failure part way through
        ' leaves whatever has already been painted on g.
        Try
            XSpointX = MaxXPixals
            XSpointY = XSpointY2
            XSection = BinaryResources.GetInt(1)
            ' Each point maps its YArray entry to a pixel row measured down from ScalarStartY at
            ' Ymax. It maps value/valueDivider*valueMultiplier to a pixel offset from the
            ' baseline, and the Integer assignment rounds the result. Example: ScalarStartY 50,
            ' Ymax 10, YArray 4 and YScale 20 give row 170; value 12, divider 2 and multiplier 3
            ' at baseline 90 give column 108.
            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
            XSpointX = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)
            XSection = BinaryResources.GetInt(0)
            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
            XSpointX2 = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)

            ' The first segment joins the two starting rows and is left out when the second of
            ' those rows is inactive.
            If Is_Element_Inactive(XSection, column) = False Then NewPath.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
            ' Builds the curve as one open path of consecutive segments. Each segment starts where
            ' the previous one ended because the end point is carried forward at the bottom of the
            ' loop.
            For XSection = BinaryResources.GetInt(0) To XSbuffer Step BinaryResources.GetInt(0)
                XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                XSpointX2 = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)
                If Is_Element_Inactive(XSection, column) = False Then
                    NewPath.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                Else
                    ' An inactive row is not skipped. Its point is moved onto the baseline, so the
                    ' curve drops to the baseline there and stays continuous.
                    XSpointX2 = MaxXPixals
                    NewPath.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                End If
                XSpointX = XSpointX2
                XSpointY = XSpointY2
            Next

            ' With no fill, the mode from BinaryResources.GetInt(1) is forced. With fill, a caller
            ' value equal to BinaryResources.GetInt(2) is kept; otherwise symbols choose
            ' BinaryResources.GetInt(3) and the rest get BinaryResources.GetInt(0). The Select
            ' below matches only the literals 0 to 3, so any other result draws no curve, while
            ' bars, markers and labels still run.
            If FrancisCurveSetting.FillArea = False Then
                drawMode = BinaryResources.GetInt(1)
            ElseIf drawMode <> BinaryResources.GetInt(2) Then
                If FrancisCurveSetting.ShowSymbols = True Then
                    drawMode = BinaryResources.GetInt(3)
                Else
                    drawMode = BinaryResources.GetInt(0)
                End If
            End If

            Select Case drawMode
                ' Strokes the baseline from the last row's height to the start row's height, then
                ' strokes the curve over it, with no fill.
                Case 0
                    XSection = XSbuffer
                    XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX = MaxXPixals
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    g.DrawLine(DrawingRedLine, XSpointX, XSpointY, XSpointX2, XSpointY2)
                    g.DrawPath(FrancisCurveSetting.LinePen, NewPath)

                Case 1
                    ' NewPath2 is made to refer to the same path object as NewPath. The closing
                    ' lines added next therefore extend the curve itself into a closed shape: from
                    ' the last point to the baseline, then along the baseline back to the start
                    ' row.
                    NewPath2 = NewPath

                    XSection = XSbuffer
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    XSpointX = XSpointX2
                    XSpointY = XSpointY2
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    NewPath2.CloseFigure()
                    ' Only the filled shape and the baseline segment are drawn in this case; the
                    ' curve is not stroked on its own.
                    g.FillPath(MarkBrush, NewPath2)
                    g.DrawLine(DrawingRedLine, XSpointX, XSpointY, XSpointX2, XSpointY2)

                Case 2
                    ' AddPath copies the curve into NewPath2, so closing NewPath2 leaves NewPath
                    ' open. The fill is painted first, then the open curve is stroked on top of
                    ' it, and the baseline last.
                    NewPath2.AddPath(NewPath, CBool(BinaryResources.GetInt(1)))

                    XSection = XSbuffer
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    XSpointX = XSpointX2
                    XSpointY = XSpointY2
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    NewPath2.CloseFigure()

                    g.FillPath(MarkBrush, NewPath2)
                    g.DrawPath(FrancisCurveSetting.LinePen, NewPath)
                    g.DrawLine(DrawingRedLine, XSpointX, XSpointY, XSpointX2, XSpointY2)
                Case 3

                    ' Fills each segment separately as a quadrilateral between the baseline and
                    ' the curve, with its own colour per row. The colour comes from
                    ' UnitConversions.interpolatedColor applied to a ratio against one of two
                    ' reference arrays.
                    Dim FillBrush As New SolidBrush(System.Drawing.Color.Blue)
                    For XSection = BinaryResources.GetInt(0) To XSbuffer Step BinaryResources.GetInt(0)
                        Dim HTR As Double = BinaryResources.GetDouble(85)

                        Try

                            ' For values at or above BinaryResources.GetDouble(8), HTR is the
                            ' absolute ratio of the value to ArrayToMinimized; for values below
                            ' it, the ratio is taken against MinMaxArray. Example: value -6 over
                            ' MinMaxArray -12 gives 0.5. A divisor equal to that same threshold is
                            ' sent to the Catch instead of being divided by.
                            If values(XSection, column) >= BinaryResources.GetDouble(8) Then
                                If ArrayToMinimized(XSection, column) = BinaryResources.GetDouble(8) Then Throw New Exception
                                HTR = System.Math.Abs(values(XSection, column) / ArrayToMinimized(XSection, column))
                            Else
                                If MinMaxArray(XSection, column) = BinaryResources.GetDouble(8) Then Throw New Exception
                                HTR = System.Math.Abs(values(XSection, column) / MinMaxArray(XSection, column))
                            End If
                        Catch ex As Exception

                            ' Any failure in the Try, including an index error in the reference
                            ' arrays, falls back to one of two fixed ratios. Which one depends on
                            ' whether the value equals the threshold, and the loop then carries on
                            ' with this row.
                            If values(XSection, column) = BinaryResources.GetDouble(8) Then HTR = BinaryResources.GetDouble(8) Else HTR = BinaryResources.GetDouble(85)
                        End Try

                        ' The path is cleared on every row. For an inactive row it stays empty, so
                        ' FillPath paints nothing for that segment, although the brush colour is
                        ' still updated.
                        NewPath3.Reset()

                        ' The quadrilateral runs from the baseline at the previous row's height
                        ' out to the previous point, then along the curve segment to the current
                        ' point. It closes back to the baseline at the current row's height.
                        XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection - BinaryResources.GetInt(0))) * ScalarY)
                        XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                        XSpointX = MaxXPixals + (values(XSection - BinaryResources.GetInt(0), column) / valueDivider * valueMultiplier)
                        XSpointX2 = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)
                        If Is_Element_Inactive(XSection, column) = False Then NewPath3.AddLine(MaxXPixals, XSpointY, XSpointX, XSpointY)

                        If Is_Element_Inactive(XSection, column) = False Then NewPath3.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)

                        If Is_Element_Inactive(XSection, column) = False Then NewPath3.AddLine(XSpointX2, XSpointY2, MaxXPixals, XSpointY2)
                        If Is_Element_Inactive(XSection, column) = False Then NewPath3.CloseFigure()

                        FillBrush.Color = UnitConversions.interpolatedColor(HTR)
                        g.FillPath(FillBrush, NewPath3)
                    Next
            End Select
            Dim Num As Integer


            If FrancisCurveSetting.ShowBars = True Then
                ' The pixel span between the start and last rows is divided by
                ' BinaryResources.GetDouble(195) to get a bar count. The row count is then divided
                ' by that count to get a row step, floored at BinaryResources.GetInt(0). Example:
                ' a span giving 40 bars over 400 rows yields a step of 10, so roughly every tenth
                ' row gets an arrow.
                AutoInterval = Math.Abs((YArray(BinaryResources.GetInt(1)) - YArray(XSbuffer)) * ScalarX)
                nAutoInterval = AutoInterval / BinaryResources.GetDouble(195)
                nAutoInterval = XSbuffer / nAutoInterval
                nAutoInterval = Math.Max(nAutoInterval, BinaryResources.GetInt(0))

                ' Without smoothing, arrows point from the curve point back to the baseline. They
                ' walk rows downward from the last one, with a step of BinaryResources.GetInt(1)
                ' minus the row step. With smoothing, arrows run from the baseline out to the
                ' point and walk upward. Only active rows whose scaled magnitude exceeds
                ' BinaryResources.GetDouble(95) get an arrow.
                If FrancisCurveSetting.Smooth = False Then
                    For XSection = XSbuffer To BinaryResources.GetInt(1) Step BinaryResources.GetInt(1) - nAutoInterval
                        If Math.Abs(values(XSection, column) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX2 = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)

                            If Is_Element_Inactive(XSection, column) = False Then
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), XSpointX2, XSpointY2, MaxXPixals, XSpointY2, "", CBool(BinaryResources.GetInt(1)), FrancisCurveSetting.LinePen.Color, LabelFont)
                            End If
                        End If
                    Next
                Else
                    For XSection = BinaryResources.GetInt(1) To XSbuffer Step nAutoInterval
                        If Math.Abs(values(XSection, column) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX2 = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)
                            If Is_Element_Inactive(XSection, column) = False Then
                                Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), MaxXPixals, XSpointY2, XSpointX2, XSpointY2, "", CBool(BinaryResources.GetInt(1)), FrancisCurveSetting.LinePen.Color, LabelFont)
                            End If
                        End If
                    Next
                End If
            End If
            ' When the series line width exceeds BinaryResources.GetInt(1), DrawMarkGR puts a
            ' marker on every active row. Each marker is MarkerSize in both directions and styled
            ' from the series settings.
            If FrancisCurveSetting.LineWidth > BinaryResources.GetInt(1) Then
                For XSection = BinaryResources.GetInt(1) To XSbuffer Step BinaryResources.GetInt(0)
                    XSpointX = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)
                    XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    If Is_Element_Inactive(XSection, column) = False Then DrawMarkGR(g, FrancisCurveSetting.MarkerSize, FrancisCurveSetting.MarkerSize, XSpointX, XSpointY, FrancisCurveSetting)
                Next
            End If
            ' Labels the extremes found at the start. The minimum label is drawn only when that
            ' value is below the threshold. It is right-aligned: its measured width is subtracted
            ' so the text ends BinaryResources.GetInt(16) pixels left of the point. Each label is
            ' the value divided by valueDivider and rounded to decimals places, then a decoded
            ' string and LeftMarginLabel; Print_Neg_As_Pos prints the absolute value instead.
            If DisplayMaxMin = True Then
                xmnstr = LeftMarginLabel
                XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(nExtremeX)) * ScalarY)
                XSpointX = MaxXPixals + (values(nExtremeX, column) / valueDivider * valueMultiplier)
                If values(nExtremeX, column) < BinaryResources.GetDouble(8) Then
                    xmxstr = CStr(System.Math.Round(values(nExtremeX, column) / valueDivider, decimals)) & TextDecoder.Decode("і", 60755) & xmnstr
                    If Print_Neg_As_Pos = True Then xmxstr = CStr(System.Math.Abs(System.Math.Round(values(nExtremeX, column) / valueDivider, decimals))) & TextDecoder.Decode("і", 60755) & xmnstr
                    MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                    g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(18))

                End If
                XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(LastExtremeX)) * ScalarY)
                XSpointX = MaxXPixals + (values(LastExtremeX, column) / valueDivider * valueMultiplier)
                ' The maximum label is drawn only for values above the threshold. A
                ' valueMultiplier at or above the threshold puts it to the right of the point;
                ' otherwise it is right-aligned to the left, like the minimum label.
                If values(LastExtremeX, column) > BinaryResources.GetDouble(8) Then
                    If valueMultiplier >= BinaryResources.GetDouble(8) Then
                        g.DrawString(CStr(System.Math.Round(values(LastExtremeX, column) / valueDivider, decimals)) & TextDecoder.Decode("і", 60755) & xmnstr, LabelFont, BrushColor, XSpointX + BinaryResources.GetInt(21), XSpointY - BinaryResources.GetInt(18))
                    Else
                        xmxstr = CStr(System.Math.Round(values(LastExtremeX, column) / valueDivider, decimals)) & TextDecoder.Decode("і", 60755) & xmnstr
                        MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                        g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(18))
                    End If
                End If
                ' Walks adjacent row pairs, XSection and the next row Num, looking for two rows at
                ' the same height (rounded to BinaryResources.GetInt(16) decimals) but with
                ' different values. Such a pair is a jump in the curve, and both ends may be
                ' labelled: the first above its point and the second below it.
                For XSection = BinaryResources.GetInt(1) To XSbuffer - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Num = XSection + BinaryResources.GetInt(0)
                    If Math.Round(YArray(XSection), BinaryResources.GetInt(16)) = Math.Round(YArray(Num), BinaryResources.GetInt(16)) Then
                        If values(XSection, column) <> values(Num, column) Then
                            ' With LabelSignChangesOnly, some pairs are skipped by jumping to the
                            ' loop's end label. The second clause skips pairs where both values
                            ' are below the threshold. The first clause compares both values
                            ' against the threshold through the Boolean from
                            ' BinaryResources.GetInt(1).
                            If LabelSignChangesOnly = True Then
                                If ((Not values(XSection, column) >= BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (Not values(Num, column) >= BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1))) Or (values(XSection, column) < BinaryResources.GetDouble(8) And values(Num, column) < BinaryResources.GetDouble(8)) Then
                                    GoTo ChkStation10
                                End If
                            End If
                            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX = MaxXPixals + (values(XSection, column) / valueDivider * valueMultiplier)

                            ' A label is drawn only when all three tests give the Boolean from
                            ' BinaryResources.GetInt(1). The tests compare the value with the
                            ' threshold and the row with each extreme index.
                            If (values(XSection, column) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (XSection = LastExtremeX) = CBool(BinaryResources.GetInt(1)) And (XSection = nExtremeX) = CBool(BinaryResources.GetInt(1)) Then
                                xmxstr = CStr(System.Math.Round(values(XSection, column) / valueDivider, decimals)) & TextDecoder.Decode("і", 60755) & xmnstr
                                If Print_Neg_As_Pos = True Then
                                    xmxstr = CStr(System.Math.Abs(System.Math.Round(values(XSection, column) / valueDivider, decimals))) & TextDecoder.Decode("і", 60755) & xmnstr
                                End If
                                MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                                ' For values above the threshold, the measured width is replaced
                                ' by the fixed offset BinaryResources.GetDouble(1653), so those
                                ' labels are not aligned on their own text width.
                                If values(XSection, column) > BinaryResources.GetDouble(8) Then MaxPixlas = BinaryResources.GetDouble(1653)
                                g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(26))
                            End If

                            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(Num)) * ScalarY)
                            ' The second row's label is shifted right by
                            ' BinaryResources.GetDouble(43) and placed below its point, while the
                            ' first row's label sits above its own point.
                            XSpointX = MaxXPixals + (values(Num, column) / valueDivider * valueMultiplier) + BinaryResources.GetDouble(43)
                            If (values(Num, column) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (Num = LastExtremeX) = CBool(BinaryResources.GetInt(1)) And (Num = nExtremeX) = CBool(BinaryResources.GetInt(1)) Then
                                xmxstr = CStr(System.Math.Round(values(Num, column) / valueDivider, decimals)) & TextDecoder.Decode("і", 60755) & xmnstr
                                If Print_Neg_As_Pos = True Then xmxstr = CStr(System.Math.Abs(System.Math.Round(values(Num, column) / valueDivider, decimals))) & TextDecoder.Decode("і", 60755) & xmnstr
                                MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                                If values(Num, column) > BinaryResources.GetDouble(8) Then MaxPixlas = BinaryResources.GetDouble(1653)
                                g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY + BinaryResources.GetInt(2))
                            End If
                        End If
                    End If
' Target of the GoTo above; reaching it only moves the loop on to the next pair.
ChkStation10:
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does the same drawing as Draw_NewSinglePointGraph, but for a one-dimensional PointArray with
    ''' no inactive flags, so every row is drawn, marked and considered for labels. drawMode is
    ''' always replaced from the series style. The symbol mode draws no fill here, and labels for
    ''' extremes at row 0 are raised further.
    ''' </summary>
    Public Sub Draw_NewSingleArrayGraphRotated(ByRef g As Graphics, ByRef PointArray() As Double, ByRef YArray() As Double, ByRef valueDivider As Double, ByRef Scalar As GraphSettings, ByRef FrancisCurveSetting As SeriesStyle, ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal ScalarStartX As Double, ByVal ScalarStartY As Double, ByRef DisplayMaxMin As Boolean, ByRef LeftMarginLabel As String, ByRef drawMode As Integer, ByRef MarkBrush As Brush, ByRef Print_Neg_As_Pos As Boolean, ByRef TempScalar As GraphSettings, ByRef decimals As Integer, ByRef LabelFont As Font)

        Dim NoShadowBrush As New Pen(Color.Black)
        ' pn refers to the series' own Pen object. Raising its width to at least
        ' BinaryResources.GetFloat(0) therefore changes FrancisCurveSetting.LinePen for every
        ' later use, not just this call.
        Dim pn As Pen = FrancisCurveSetting.LinePen
        pn.Width = Math.Max(pn.Width, BinaryResources.GetFloat(0))
        Dim ShadowBrush As New SolidBrush(Color.Black)

        Dim BrushColor As New SolidBrush(System.Drawing.Color.Black)
        Dim XSbuffer As Integer
        Dim ScalarX As Double = Scalar.XScale
        Dim ScalarY As Double = Scalar.YScale
        Dim MaxXPixals As Integer
        Dim MaxPixlas As Double
        Dim AutoInterval As Double
        Dim nAutoInterval As Integer
        Dim xmnstr As String
        Dim xmxstr As String

        Dim DrawingRedLine As New Pen(FrancisCurveSetting.LineColor)
        DrawingRedLine.Width = BinaryResources.GetFloat(0)

        Dim NewPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim NewPath2 As New System.Drawing.Drawing2D.GraphicsPath
        Dim NewPath3 As New System.Drawing.Drawing2D.GraphicsPath
        Dim MaxXNum, MinXNum As Double

        If Scalar.DrawCurve = False Then
            Exit Sub
        End If

        ' Every loop below also indexes PointArray up to this upper bound of YArray, so PointArray
        ' must have at least as many elements.
        XSbuffer = YArray.GetUpperBound(BinaryResources.GetInt(1))
        Dim nExtremeX, LastExtremeX As Integer
        ' Same extreme search as in Draw_NewSinglePointGraph: strict comparisons keep the earliest
        ' row, and the indices stay at the start index when no value passes
        ' BinaryResources.GetDouble(8).
        If DisplayMaxMin = True Then
            MaxXNum = BinaryResources.GetDouble(8)
            MinXNum = BinaryResources.GetDouble(8)
            nExtremeX = BinaryResources.GetInt(1)
            LastExtremeX = BinaryResources.GetInt(1)
            For pc = BinaryResources.GetInt(1) To XSbuffer Step BinaryResources.GetInt(0)
                If PointArray(pc) > MaxXNum Then
                    MaxXNum = PointArray(pc)
                    LastExtremeX = pc
                End If
                If PointArray(pc) < MinXNum Then
                    MinXNum = PointArray(pc)
                    nExtremeX = pc
                End If
            Next
        End If
        MaxXNum = MaxXNum / valueDivider
        MinXNum = MinXNum / valueDivider

        Dim XSection As Integer
        Dim XSpointY, XSpointX As Integer
        Dim XSpointY2, XSpointX2 As Integer

        MaxXPixals = ((baselineX - Scalar.Xmin) * ScalarX) + ScalarStartX
        If TempScalar.HasCustomPosition = True Then
            MaxXPixals = TempScalar.CustomPosition.X
        End If

        NewPath.Reset()
        Try
            ' Point mapping is the same as in Draw_NewSinglePointGraph: pixel row from YArray
            ' against Ymax and YScale, and pixel column from
            ' PointArray/valueDivider*valueMultiplier added to the baseline column.
            XSpointX = MaxXPixals
            XSpointY = XSpointY2
            XSection = BinaryResources.GetInt(1)
            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
            XSpointX = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)
            XSection = BinaryResources.GetInt(0)
            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
            XSpointX2 = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)

            ' Every segment is added unconditionally, because there is no inactive flag to pull
            ' points back to the baseline.
            NewPath.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)

            For XSection = BinaryResources.GetInt(0) To XSbuffer Step BinaryResources.GetInt(0)
                XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                XSpointX2 = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)
                NewPath.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                XSpointX = XSpointX2
                XSpointY = XSpointY2
            Next

            ' The mode depends only on the series style, so the caller's drawMode is overwritten
            ' on every call that gets this far.
            If FrancisCurveSetting.FillArea = False Then
                drawMode = BinaryResources.GetInt(1)
            ElseIf FrancisCurveSetting.ShowSymbols = True Then
                drawMode = BinaryResources.GetInt(3)
            Else
                drawMode = BinaryResources.GetInt(0)
            End If

            Select Case drawMode
                ' Strokes only the curve, with no baseline segment, unlike case 0 of
                ' Draw_NewSinglePointGraph.
                Case 0
                    XSection = XSbuffer
                    XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX = MaxXPixals
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    g.DrawPath(FrancisCurveSetting.LinePen, NewPath)

                Case 1
                    ' NewPath2 aliases NewPath, so the closing lines extend the curve itself into
                    ' the closed shape that is filled.
                    NewPath2 = NewPath
                    XSection = XSbuffer
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    XSpointX = XSpointX2
                    XSpointY = XSpointY2
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    NewPath2.CloseFigure()
                    g.FillPath(MarkBrush, NewPath2)
                    g.DrawLine(DrawingRedLine, XSpointX, XSpointY, XSpointX2, XSpointY2)

                Case 2
                    ' NewPath2 receives a copy of the curve, which keeps NewPath open for the
                    ' stroke drawn over the fill.
                    NewPath2.AddPath(NewPath, CBool(BinaryResources.GetInt(1)))

                    XSection = XSbuffer
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    XSpointX = XSpointX2
                    XSpointY = XSpointY2
                    XSection = BinaryResources.GetInt(1)
                    XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX2 = MaxXPixals
                    NewPath2.AddLine(XSpointX, XSpointY, XSpointX2, XSpointY2)
                    NewPath2.CloseFigure()

                    g.FillPath(MarkBrush, NewPath2)
                    g.DrawPath(FrancisCurveSetting.LinePen, NewPath)
                    g.DrawLine(DrawingRedLine, XSpointX, XSpointY, XSpointX2, XSpointY2)
                ' Symbol mode with fill draws nothing in this Select, leaving only the bars,
                ' markers and labels below.
                Case 3

            End Select
            Dim Num As Integer

            ' Bar spacing and arrow direction follow the same rules as in
            ' Draw_NewSinglePointGraph, with every row above the magnitude threshold eligible.
            If FrancisCurveSetting.ShowBars = True Then
                AutoInterval = Math.Abs((YArray(BinaryResources.GetInt(1)) - YArray(XSbuffer)) * ScalarX)
                nAutoInterval = AutoInterval / BinaryResources.GetDouble(195)
                nAutoInterval = XSbuffer / nAutoInterval
                nAutoInterval = Math.Max(nAutoInterval, BinaryResources.GetInt(0))

                If FrancisCurveSetting.Smooth = False Then
                    For XSection = XSbuffer To BinaryResources.GetInt(1) Step BinaryResources.GetInt(1) - nAutoInterval
                        If Math.Abs(PointArray(XSection) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX2 = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)
                            Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), XSpointX2, XSpointY2, MaxXPixals, XSpointY2, "", CBool(BinaryResources.GetInt(1)), FrancisCurveSetting.LinePen.Color, LabelFont)
                        End If
                    Next
                Else
                    For XSection = BinaryResources.GetInt(1) To XSbuffer Step nAutoInterval
                        If Math.Abs(PointArray(XSection) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                            XSpointY2 = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX2 = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)
                            Draw_Arrow_FromToGR(g, BinaryResources.GetInt(21), BinaryResources.GetInt(21), MaxXPixals, XSpointY2, XSpointX2, XSpointY2, "", CBool(BinaryResources.GetInt(1)), FrancisCurveSetting.LinePen.Color, LabelFont)
                        End If
                    Next
                End If
            End If

            ' Draws a marker at every row when the line width exceeds BinaryResources.GetInt(1).
            If FrancisCurveSetting.LineWidth > BinaryResources.GetInt(1) Then
                For XSection = BinaryResources.GetInt(1) To XSbuffer Step BinaryResources.GetInt(0)
                    XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                    XSpointX = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)
                    DrawMarkGR(g, FrancisCurveSetting.MarkerSize, FrancisCurveSetting.MarkerSize, XSpointX, XSpointY, FrancisCurveSetting)
                Next
            End If
            If DisplayMaxMin = True Then
                xmnstr = LeftMarginLabel
                XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(nExtremeX)) * ScalarY)
                XSpointX = MaxXPixals + (PointArray(nExtremeX) / valueDivider * valueMultiplier)
                If PointArray(nExtremeX) < BinaryResources.GetDouble(8) Then
                    xmxstr = CStr(System.Math.Round(PointArray(nExtremeX) / valueDivider, decimals)) & TextDecoder.Decode("і", 62376) & xmnstr
                    ' When the minimum falls on row 0, its label is raised by a further
                    ' BinaryResources.GetInt(18) pixels.
                    If nExtremeX = 0 Then
                        XSpointY = XSpointY - BinaryResources.GetInt(18)
                    End If
                    If Print_Neg_As_Pos = True Then xmxstr = CStr(System.Math.Abs(System.Math.Round(PointArray(nExtremeX) / valueDivider, decimals))) & TextDecoder.Decode("і", 62376) & xmnstr
                    MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                    g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(18))
                End If

                XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(LastExtremeX)) * ScalarY)
                XSpointX = MaxXPixals + (PointArray(LastExtremeX) / valueDivider * valueMultiplier)
                If PointArray(LastExtremeX) > BinaryResources.GetDouble(8) Then
                    ' A maximum on row 0 is raised the same way before choosing which side of the
                    ' point its label goes.
                    If LastExtremeX = 0 Then
                        XSpointY = XSpointY - BinaryResources.GetInt(18)
                    End If
                    If valueMultiplier >= BinaryResources.GetDouble(8) Then
                        g.DrawString(CStr(System.Math.Round(PointArray(LastExtremeX) / valueDivider, decimals)) & TextDecoder.Decode("і", 62376) & xmnstr, LabelFont, BrushColor, XSpointX + BinaryResources.GetInt(21), XSpointY - BinaryResources.GetInt(18))
                    Else
                        xmxstr = CStr(System.Math.Round(PointArray(LastExtremeX) / valueDivider, decimals)) & TextDecoder.Decode("і", 62376) & xmnstr
                        MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                        g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(18))
                    End If
                End If
                ' Labels the ends of each step, as in Draw_NewSinglePointGraph, but without the
                ' LabelSignChangesOnly filter. Every adjacent pair with equal rounded heights and
                ' different values is tested against the same three-part condition.
                For XSection = BinaryResources.GetInt(1) To XSbuffer - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Num = XSection + BinaryResources.GetInt(0)
                    If Math.Round(YArray(XSection), BinaryResources.GetInt(16)) = Math.Round(YArray(Num), BinaryResources.GetInt(16)) Then
                        If PointArray(XSection) <> PointArray(Num) Then

                            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(XSection)) * ScalarY)
                            XSpointX = MaxXPixals + (PointArray(XSection) / valueDivider * valueMultiplier)

                            If (PointArray(XSection) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (XSection = LastExtremeX) = CBool(BinaryResources.GetInt(1)) And (XSection = nExtremeX) = CBool(BinaryResources.GetInt(1)) Then
                                xmxstr = CStr(System.Math.Round(PointArray(XSection) / valueDivider, decimals)) & TextDecoder.Decode("і", 62376) & xmnstr
                                If Print_Neg_As_Pos = True Then
                                    xmxstr = CStr(System.Math.Abs(System.Math.Round(PointArray(XSection) / valueDivider, decimals))) & TextDecoder.Decode("і", 62376) & xmnstr
                                End If
                                MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                                If PointArray(XSection) > BinaryResources.GetDouble(8) Then MaxPixlas = BinaryResources.GetDouble(1653)
                                g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY - BinaryResources.GetInt(26))
                            End If

                            XSpointY = ScalarStartY + ((Scalar.Ymax - YArray(Num)) * ScalarY)
                            ' The second row's label is nudged right by
                            ' BinaryResources.GetDouble(43) and drawn below its point, opposite
                            ' the first row's label above.
                            XSpointX = MaxXPixals + (PointArray(Num) / valueDivider * valueMultiplier) + BinaryResources.GetDouble(43)
                            If (PointArray(Num) = BinaryResources.GetDouble(8)) = CBool(BinaryResources.GetInt(1)) And (Num = LastExtremeX) = CBool(BinaryResources.GetInt(1)) And (Num = nExtremeX) = CBool(BinaryResources.GetInt(1)) Then
                                xmxstr = CStr(System.Math.Round(PointArray(Num) / valueDivider, decimals)) & TextDecoder.Decode("і", 62376) & xmnstr
                                If Print_Neg_As_Pos = True Then xmxstr = CStr(System.Math.Abs(System.Math.Round(PointArray(Num) / valueDivider, decimals))) & TextDecoder.Decode("і", 62376) & xmnstr
                                MaxPixlas = g.MeasureString(xmxstr, LabelFont).Width
                                If PointArray(Num) > BinaryResources.GetDouble(8) Then MaxPixlas = BinaryResources.GetDouble(1653)
                                g.DrawString(xmxstr, LabelFont, BrushColor, XSpointX - BinaryResources.GetInt(16) - MaxPixlas, XSpointY + BinaryResources.GetInt(2))
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub


End Module
