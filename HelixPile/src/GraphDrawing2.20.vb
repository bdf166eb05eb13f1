Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2
    ''' <summary>
    ''' Plots one series as markers placed at values(j) against yPositions(j), with no connecting
    ''' line. When bmsigndetection is set, it also writes labels at the largest value, at the
    ''' smallest value, and on both sides of each place where neighbouring points share a rounded
    ''' position but differ in value. px supplies the scales and axis limits, py the pen and marker
    ''' style, and pz can override the baseline column. values is read at every index of yPositions,
    ''' so it must be at least as long.
    ''' </summary>
    Public Sub Draw_NewSingleArrayMarkerGraph(ByRef er As Graphics, ByRef values() As Double, ByRef yPositions() As Double _
                                        , ByRef valueDivider As Double _
                                        , ByRef px As GraphSettings, ByRef py As SeriesStyle _
                                        , ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal Xcoord0 As Double, ByVal Ycoord0 As Double _
                                        , ByRef bmsigndetection As Boolean, ByRef massa As String, ByRef brushtext As Brush, ByRef bAbs As Boolean _
                                        , ByRef pz As GraphSettings, ByRef decimals As Integer, ByRef fontDraw As Font, ByRef q5 As Integer, ByRef markerSize As Integer)

        Dim pseudopen As New Pen(Color.Black)
        ' p3 refers to the same Pen object as py.LinePen, so raising its width here changes the
        ' series pen for every later user of py. The width is raised to at least
        ' BinaryResources.GetFloat(0) and is never lowered.
        Dim p3 As Pen = py.LinePen
        p3.Width = Math.Max(p3.Width, BinaryResources.GetFloat(0))
        Dim pseudobrush As New SolidBrush(Color.Black)
        Dim ll As Integer, j As Integer, k As Integer, k1 As Integer, k2 As Integer, l0 As Integer, l1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim pseudobrush2 As New SolidBrush(Color.Black)

        ' y2 is recomputed only in the DrawCurve layout. In the other layout it stays 0, so value
        ' offsets there are measured from pixel column 0 of the graphics surface.
        x2 = 0
        y2 = 0

        Dim xp As Double
        Dim yp As Double
        ' xp is the X pixels-per-unit scale only until the first label is measured. After that it
        ' is reused to hold text widths, so code after the labels must not treat it as a scale.
        xp = px.XScale
        yp = px.YScale
        Dim integpenline As Pen = New Pen(py.LineColor)
        integpenline.Width = BinaryResources.GetFloat(0)
        integpenline.DashStyle = py.LinePen.DashStyle

        Dim pos_posm As Integer
        Dim pos_negm As Integer
        Dim massp As Double
        Dim massn As Double
        Dim masstextoFin As String
        Dim slash As String

        ' Both layouts place values horizontally as offsets from column y2. With DrawCurve, rows
        ' come from (Ymax - position) * yp, so larger positions sit higher. Without it, rows come
        ' from (position - Ymin) * yp, so larger positions sit lower.
        If px.DrawCurve Then
            ' In this layout the bound and the extreme search run outside the Try below, so an
            ' index error here reaches the caller instead of being swallowed.
            ll = yPositions.GetUpperBound(BinaryResources.GetInt(1))

            'Search for the positive maximum and the negative minimum
            If bmsigndetection Then
                ' Both extremes start from the same BinaryResources.GetDouble(8) threshold. Only a
                ' value strictly above it can become the maximum, and only one strictly below it
                ' the minimum. The strict comparisons keep the first index on ties: for values {2,
                ' -5, 7, 7} and a threshold between -5 and 2, the first 7 is the maximum and -5
                ' the minimum.
                massp = BinaryResources.GetDouble(8)
                massn = BinaryResources.GetDouble(8)
                pos_negm = BinaryResources.GetInt(1)
                pos_posm = BinaryResources.GetInt(1)

                For j = BinaryResources.GetInt(1) To ll 'changed ll -1 to ll
                    If values(j) > massp Then
                        massp = values(j)
                        pos_posm = j
                    End If
                    If values(j) < massn Then
                        massn = values(j)
                        pos_negm = j
                    End If
                Next
            End If
            ' These are Double divisions, so a valueDivider of zero gives infinity or NaN rather
            ' than an exception. The failure surfaces later, when such a coordinate is rounded
            ' into an Integer inside the Try.
            massp = massp / valueDivider
            massn = massn / valueDivider

            ' y2 is the baseline's pixel column: Xcoord0 plus the baseline's distance from Xmin
            ' times the X scale. For example, Xcoord0 50, baselineX 0, Xmin -10 and xp 2 give y2 =
            ' 70.
            y2 = Math.Round(Xcoord0 + (baselineX - px.Xmin) * xp)
            ' A custom position replaces the computed column outright, ignoring baselineX and the
            ' scale.
            If pz.HasCustomPosition Then y2 = pz.CustomPosition.X

            ' The Catch below is empty. The first failing point (an index error, an overflow
            ' converting an infinite coordinate to Integer, or a decimals count Math.Round
            ' rejects) ends the rest of the drawing silently and keeps what is already drawn.
            Try
                l1 = y2
                k2 = x2
                ' Markers are drawn only when the series line width exceeds
                ' BinaryResources.GetInt(1); otherwise only labels appear.
                If py.LineWidth > BinaryResources.GetInt(1) Then
                    For j = BinaryResources.GetInt(1) To ll 'changed ll-1 to ll
                        ' For example, y2 70, value 30, divider 10 and multiplier 5 give l1 = 70 +
                        ' 3 * 5 = 85. Position 4, Ymax 10, Ycoord0 20 and yp 3 give k2 = 20 + 6 *
                        ' 3 = 38.
                        l1 = Math.Round(y2 + values(j) / valueDivider * valueMultiplier)
                        k2 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        DrawMarkGR(er, markerSize, markerSize, l1, k2, py)
                    Next j
                End If


                If bmsigndetection Then
                    slash = massa
                    ' The minimum label is written only if the value at pos_negm is below the
                    ' threshold. This also suppresses it when no value qualified and pos_negm kept
                    ' its start index.
                    l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(pos_negm)) * yp)
                    l1 = Math.Round(y2 + values(pos_negm) / valueDivider * valueMultiplier)
                    If values(pos_negm) < BinaryResources.GetDouble(8) Then
                        ' The text is the value divided by valueDivider, rounded to decimals
                        ' places, followed by massa. When bAbs is set, it is replaced with the
                        ' absolute value so the sign is dropped.
                        masstextoFin = (Math.Round(values(pos_negm) / valueDivider, decimals)) & "" & slash
                        ' An extreme at index 0 has its label raised by a further
                        ' BinaryResources.GetInt(18) pixels.
                        If pos_negm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(pos_negm) / valueDivider, decimals))) & "" & slash

                        ' With xp holding the text width, the label's right edge ends
                        ' BinaryResources.GetInt(16) pixels left of the point.
                        xp = er.MeasureString(masstextoFin, fontDraw).Width
                        er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                    End If

                    l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(pos_posm)) * yp)
                    l1 = Math.Round(y2 + values(pos_posm) / valueDivider * valueMultiplier)
                    ' bAbs is not applied to the maximum label, and the label is written only for
                    ' a value above the threshold.
                    If values(pos_posm) > BinaryResources.GetDouble(8) Then
                        If pos_posm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        ' When valueMultiplier is at or above the threshold, the text starts
                        ' BinaryResources.GetInt(21) pixels right of the point. Otherwise it is
                        ' measured and right-aligned to the left of the point, like the minimum
                        ' label.
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            er.DrawString(Math.Round(values(pos_posm) / valueDivider, decimals) & "" & slash, fontDraw, pseudobrush, CSng(l1 + BinaryResources.GetInt(21)), CSng(l0 - BinaryResources.GetInt(18)))
                        Else
                            masstextoFin = (Math.Round(values(pos_posm) / valueDivider, decimals)) & "" & slash
                            xp = er.MeasureString(masstextoFin, fontDraw).Width
                            er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                        End If
                    End If

                    ' The upper bound is ll - BinaryResources.GetInt(0) while k = j +
                    ' BinaryResources.GetInt(0), so k never passes ll. A pair qualifies when both
                    ' positions round to the same value at BinaryResources.GetInt(16) decimals
                    ' while their values differ, i.e. a jump at one position.
                    For j = BinaryResources.GetInt(1) To ll - BinaryResources.GetInt(0)
                        k = j + BinaryResources.GetInt(0)
                        If Math.Round(yPositions(j), BinaryResources.GetInt(16)) = Math.Round(yPositions(k), BinaryResources.GetInt(16)) Then
                            If Not values(j) = values(k) Then
                                l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                                l1 = Math.Round(y2 + values(j) / valueDivider * valueMultiplier)

                                ' Values equal to the threshold are skipped, and so are the
                                ' indices already labelled as maximum or minimum, so no point gets
                                ' two labels.
                                If Not values(j) = BinaryResources.GetDouble(8) And Not j = pos_posm And Not j = pos_negm Then
                                    masstextoFin = (Math.Round(values(j) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(j) / valueDivider, decimals))) & "" & slash

                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    ' Values above the threshold use the fixed offset
                                    ' BinaryResources.GetDouble(1653) in place of their measured
                                    ' width, so those labels are not right-aligned to the point.
                                    If values(j) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    ' The j label is raised by BinaryResources.GetInt(26) pixels
                                    ' and the k label below is lowered by
                                    ' BinaryResources.GetInt(2), so the two sides of a jump sit
                                    ' above and below their shared row.
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(26)))
                                End If

                                l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(k)) * yp)
                                ' The k column is shifted by BinaryResources.GetDouble(43) before
                                ' rounding, which moves its label sideways relative to the j
                                ' label.
                                l1 = Math.Round(y2 + values(k) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If Not values(k) = BinaryResources.GetDouble(8) And Not k = pos_posm And Not k = pos_negm Then
                                    masstextoFin = (Math.Round(values(k) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(k) / valueDivider, decimals))) & "" & slash

                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(k) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 + BinaryResources.GetInt(2)))
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try


        Else
            'vertical

            Try
                ' Here the bound and the extreme search are inside the Try, so a bad index ends
                ' the call silently instead of propagating.
                ll = yPositions.GetUpperBound(BinaryResources.GetInt(1))

                'Search for the positive maximum and the negative minimum
                If bmsigndetection Then
                    massp = BinaryResources.GetDouble(8)
                    massn = BinaryResources.GetDouble(8)
                    pos_negm = BinaryResources.GetInt(1)
                    pos_posm = BinaryResources.GetInt(1)
                    For j = BinaryResources.GetInt(1) To ll 'changed ll-1 to ll because later in the routine is referred to j+1
                        If values(j) > massp Then
                            massp = values(j)
                            pos_posm = j
                        End If
                        If values(j) < massn Then
                            massn = values(j)
                            pos_negm = j
                        End If
                    Next
                End If
                massp = massp / valueDivider
                massn = massn / valueDivider

                If py.LineWidth > BinaryResources.GetInt(1) Then
                    For j = BinaryResources.GetInt(1) To ll 'changed ll -1 to ll
                        ' y2 is still 0 in this layout, so l1 is the scaled value measured from
                        ' column 0. For example, position 4, Ymin 0, Ycoord0 20 and yp 3 give k2 =
                        ' 32, and larger positions move down.
                        l1 = Math.Round(y2 + values(j) / valueDivider * valueMultiplier)
                        k2 = Math.Round(Ycoord0 + (yPositions(j) - px.Ymin) * yp)
                        DrawMarkGR(er, markerSize, markerSize, l1, k2, py)
                    Next j
                End If


                If bmsigndetection Then
                    slash = massa

                    ' The labelling follows the same threshold, bAbs, index-0 and placement rules
                    ' as the DrawCurve layout. Only the row formula uses Ymin.
                    l0 = Math.Round(Ycoord0 + (yPositions(pos_negm) - px.Ymin) * yp)
                    l1 = Math.Round(y2 + values(pos_negm) / valueDivider * valueMultiplier)
                    If values(pos_negm) < BinaryResources.GetDouble(8) Then
                        masstextoFin = (Math.Round(values(pos_negm) / valueDivider, decimals)) & "" & slash
                        If pos_negm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(pos_negm) / valueDivider, decimals))) & "" & slash

                        xp = er.MeasureString(masstextoFin, fontDraw).Width
                        er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                    End If

                    l0 = Math.Round(Ycoord0 + (yPositions(pos_posm) - px.Ymin) * yp)
                    l1 = Math.Round(y2 + values(pos_posm) / valueDivider * valueMultiplier)
                    If values(pos_posm) > BinaryResources.GetDouble(8) Then
                        If pos_posm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            er.DrawString(Math.Round(values(pos_posm) / valueDivider, decimals) & "" & slash, fontDraw, pseudobrush, CSng(l1 + BinaryResources.GetInt(21)), CSng(l0 - BinaryResources.GetInt(18)))
                        Else
                            masstextoFin = (Math.Round(values(pos_posm) / valueDivider, decimals)) & "" & slash
                            xp = er.MeasureString(masstextoFin, fontDraw).Width
                            er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                        End If
                    End If

                    ' This repeats the jump search, labelling both sides of each pair whose
                    ' rounded positions match and whose values differ.
                    For j = BinaryResources.GetInt(1) To ll - BinaryResources.GetInt(0)
                        k = j + BinaryResources.GetInt(0)
                        If Math.Round(yPositions(j), BinaryResources.GetInt(16)) = Math.Round(yPositions(k), BinaryResources.GetInt(16)) Then
                            If Not values(j) = values(k) Then
                                l0 = Math.Round(Ycoord0 + (yPositions(j) - px.Ymin) * yp)
                                l1 = Math.Round(y2 + values(j) / valueDivider * valueMultiplier)

                                If Not values(j) = BinaryResources.GetDouble(8) And Not j = pos_posm And Not j = pos_negm Then
                                    masstextoFin = (Math.Round(values(j) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(j) / valueDivider, decimals))) & "" & slash


                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(j) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(26)))
                                End If

                                l0 = Math.Round(Ycoord0 + (yPositions(k) - px.Ymin) * yp)
                                l1 = Math.Round(y2 + values(k) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If Not values(k) = BinaryResources.GetDouble(8) And Not k = pos_posm And Not k = pos_negm Then
                                    masstextoFin = (Math.Round(values(k) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(k) / valueDivider, decimals))) & "" & slash

                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(k) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 + BinaryResources.GetInt(2)))
                                End If
                            End If
                        End If

                    Next j
                End If

            Catch ex As Exception
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Draws column aa of the 2-D values array against yPositions. In the DrawCurve layout it
    ''' builds a polyline path and renders it according to drawMode: outline with baseline, closed
    ''' fill, fill plus outline, or colour-graded strips. It then adds optional arrows from the
    ''' baseline, markers and labels. In the other layout it draws only markers and labels. drawMode
    ''' is ByRef and is overwritten. klog1nd and klog2d are read only by the strip mode.
    ''' </summary>
    Public Sub Draw_NewSinglePointGraph(ByRef er As Graphics, ByVal aa As Integer, ByRef values(,) As Double, ByRef yPositions() As Double _
                                        , ByRef valueDivider As Double _
                                        , ByRef px As GraphSettings, ByRef py As SeriesStyle _
                                        , ByRef valueMultiplier As Double, ByRef baselineX As Double, ByVal Xcoord0 As Double, ByVal Ycoord0 As Double _
                                        , ByRef bmsigndetection As Boolean, ByRef massa As String, ByRef drawMode As Integer, ByRef fillBrush As Brush _
                                        , ByRef bAbs As Boolean _
                                        , ByRef pz As GraphSettings, ByRef decimals As Integer, ByRef klog2d(,) As Double, ByRef klog1nd(,) As Double, ByRef fontDraw As Font)


        Dim pseudopen As New Pen(Color.Black)
        Dim pseudobrush As New SolidBrush(Color.Black)
        Dim ll As Integer, j As Integer, k As Integer, k2 As Integer, l0 As Integer, l1 As Integer, l2 As Integer, x2 As Integer
        Dim y2 As Integer
        Dim pseudobrush2 As New SolidBrush(Color.Black)
        Dim xp As Double
        Dim yp As Double
        ' xp is the X scale through the arrow section. The label code later reuses it for measured
        ' text widths.
        xp = px.XScale
        yp = px.YScale

        Dim pos_posm As Integer
        Dim pos_negm As Integer
        Dim massp As Double
        Dim massn As Double
        Dim masstextoFin As String
        Dim slash As String

        Dim integpenline As Pen = New Pen(py.LineColor)
        integpenline.Width = BinaryResources.GetFloat(0)

        ' parrayfill holds the curve itself; the fill modes close it or build their own closed
        ' figures from it.
        Dim parrayfill As GraphicsPath = New Drawing2D.GraphicsPath
        Dim ArrayfillNeg As GraphicsPath = New Drawing2D.GraphicsPath
        Dim ArrayfillPos As GraphicsPath = New Drawing2D.GraphicsPath
        Dim SxpartialPath As GraphicsPath = New Drawing2D.GraphicsPath

        If px.DrawCurve Then
            'Horizontal
            ll = yPositions.GetUpperBound(BinaryResources.GetInt(1))
            'Search for the positive maximum and the negative minimum
            If bmsigndetection Then
                ' The extreme search keeps the first index on ties and accepts only values
                ' strictly above or below the threshold, as in the marker graph.
                massp = BinaryResources.GetDouble(8)
                massn = BinaryResources.GetDouble(8)
                pos_negm = BinaryResources.GetInt(1)
                pos_posm = BinaryResources.GetInt(1)

                For j = BinaryResources.GetInt(1) To ll
                    If values(j, aa) > massp Then
                        massp = values(j, aa)
                        pos_posm = j
                    End If
                    If values(j, aa) < massn Then
                        massn = values(j, aa)
                        pos_negm = j
                    End If
                Next
            End If

            ' The baseline column is Xcoord0 plus (baselineX - Xmin) times the X scale, unless pz
            ' supplies a custom position.
            y2 = Math.Round(Xcoord0 + (baselineX - px.Xmin) * xp)
            If pz.HasCustomPosition Then y2 = pz.CustomPosition.X
            'Drawing of the 1-D upper line
            parrayfill.Reset() 'initialization of the array

            ' The Catch is empty, so an index error, an Integer overflow from an infinite
            ' coordinate, or a rejected decimals count stops the rest of the drawing without
            ' reaching the caller.
            Try
                l1 = y2
                k2 = x2

                ' The path opens with a segment from the point at index BinaryResources.GetInt(1)
                ' to the point at index BinaryResources.GetInt(0), both using the same value and
                ' row formulas as the markers.
                j = BinaryResources.GetInt(1)

                k2 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                l1 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)

                j = BinaryResources.GetInt(0)
                l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)

                parrayfill.AddLine(l1, k2, l2, l0)

                ' Each pass adds a segment from the previous point to point j, and GraphicsPath
                ' joins consecutive segments into one polyline. After the loop, l1 and k2 hold the
                ' point at index ll, which the fill modes use as the start of their closing edge.
                For j = BinaryResources.GetInt(0) To ll
                    l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                    l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)

                    parrayfill.AddLine(l1, k2, l2, l0)

                    l1 = l2
                    k2 = l0
                Next j

                'Draws the graph in the specified mode
                If Not py.FillArea Then
                    ' Without FillArea, drawMode becomes BinaryResources.GetInt(1). With FillArea,
                    ' a value equal to BinaryResources.GetInt(2) is kept; anything else becomes
                    ' BinaryResources.GetInt(3) when symbols are shown, or
                    ' BinaryResources.GetInt(0) otherwise. The caller's variable changes too. A
                    ' result matching none of the literal cases below draws no curve, but arrows,
                    ' markers and labels still follow.
                    drawMode = BinaryResources.GetInt(1)
                ElseIf Not (drawMode = BinaryResources.GetInt(2)) Then
                    If py.ShowSymbols Then
                        drawMode = BinaryResources.GetInt(3)
                    Else
                        drawMode = BinaryResources.GetInt(0)
                    End If
                End If

                Select Case drawMode

                    Case 0
                        'only lines
                        j = ll
                        ' This segment runs along the baseline column y2 from the last position's
                        ' row to the first position's row; it is drawn before the curve.
                        k2 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l1 = y2

                        j = BinaryResources.GetInt(1)
                        l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l2 = y2

                        er.DrawLine(integpenline, l1, k2, l2, l0)

                        er.DrawPath(py.LinePen, parrayfill)

                    Case 1
                        ' ArrayfillNeg now refers to the same object as parrayfill, so the closing
                        ' lines are appended to the curve path itself and the path allocated above
                        ' is dropped. The figure runs from the last point to the baseline, up the
                        ' baseline to the first row, and CloseFigure returns it to the start. This
                        ' case does not stroke the curve.
                        ArrayfillNeg = parrayfill
                        j = ll
                        l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l2 = y2
                        ArrayfillNeg.AddLine(l1, k2, l2, l0)

                        l1 = l2
                        k2 = l0

                        j = BinaryResources.GetInt(1)
                        l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l2 = y2

                        ArrayfillNeg.AddLine(l1, k2, l2, l0)

                        ArrayfillNeg.CloseFigure()

                        er.FillPath(fillBrush, ArrayfillNeg)

                        er.DrawLine(integpenline, l1, k2, l2, l0)

                    Case 2
                        'positive + line
                        ArrayfillPos.AddPath(parrayfill, BinaryResources.GetInt(1) <> 0)

                        j = ll
                        l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l2 = y2
                        ' The closing edges go into ArrayfillPos only, after AddPath has appended
                        ' the curve's figure to it. parrayfill therefore stays an open polyline
                        ' and can be stroked after the fill.
                        ArrayfillPos.AddLine(l1, k2, l2, l0)

                        l1 = l2
                        k2 = l0

                        j = BinaryResources.GetInt(1)
                        l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        l2 = y2

                        ArrayfillPos.AddLine(l1, k2, l2, l0)

                        ArrayfillPos.CloseFigure()

                        ' The fill is drawn first, so the curve outline and the baseline segment
                        ' are painted over it.
                        er.FillPath(fillBrush, ArrayfillPos)

                        er.DrawPath(py.LinePen, parrayfill)

                        er.DrawLine(integpenline, l1, k2, l2, l0)
                    Case 3
                        'Fill of sections based on normal stress or Sx
                        Dim pfila2 As SolidBrush = New SolidBrush(Color.Blue)

                        Dim colorFraction As Double

                        ' Each j fills a quadrilateral between the baseline column y2 and the
                        ' curve, spanning from the point at j - BinaryResources.GetInt(0) to point
                        ' j.
                        For j = BinaryResources.GetInt(0) To ll ' changed ll-1 to ll
                            ' colorFraction is the value's magnitude relative to a reference
                            ' chosen by sign: klog1nd at or above the threshold, klog2d below it.
                            ' For example, value -6 with klog2d 12 gives 0.5.
                            colorFraction = BinaryResources.GetDouble(85)
                            Try
                                If values(j, aa) >= BinaryResources.GetDouble(8) Then
                                    ' A reference equal to the threshold throws on purpose to
                                    ' reach the Catch, and an index error in the klog arrays lands
                                    ' there too. The Catch uses BinaryResources.GetDouble(8) when
                                    ' the value equals the threshold, and
                                    ' BinaryResources.GetDouble(85) otherwise.
                                    If klog1nd(j, aa) = BinaryResources.GetDouble(8) Then Throw New Exception
                                    colorFraction = Math.Abs(values(j, aa) / klog1nd(j, aa))
                                Else
                                    If klog2d(j, aa) = BinaryResources.GetDouble(8) Then Throw New Exception
                                    colorFraction = Math.Abs(values(j, aa) / klog2d(j, aa))
                                End If
                            Catch ex As Exception
                                If values(j, aa) = BinaryResources.GetDouble(8) Then
                                    colorFraction = BinaryResources.GetDouble(8)
                                Else
                                    colorFraction = BinaryResources.GetDouble(85)
                                End If
                            End Try
                            SxpartialPath.Reset()
                            l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j - BinaryResources.GetInt(0))) * yp)
                            k2 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                            l2 = Math.Round(y2 + values(j - BinaryResources.GetInt(0), aa) / valueDivider * valueMultiplier)
                            l1 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)
                            SxpartialPath.AddLine(y2, l0, l2, l0)
                            SxpartialPath.AddLine(l2, l0, l1, k2)
                            SxpartialPath.AddLine(l1, k2, y2, k2)

                            SxpartialPath.CloseFigure()
                            ' No clamping is applied, so a value larger than its reference passes
                            ' a fraction above 1 to interpolatedColor.
                            pfila2.Color = UnitConversions.interpolatedColor(colorFraction)
                            er.FillPath(pfila2, SxpartialPath)
                        Next j
                End Select
                'end of main draw

                'Draws arrows at regular intervals along the graph
                If py.ShowBars Then
                    Dim hpix As Double
                    ' hpix is the span between the first and last positions times xp, which still
                    ' holds the X scale here.
                    hpix = Math.Abs((yPositions(BinaryResources.GetInt(1)) - yPositions(ll)) * xp)
                    ' k first becomes the number of arrows: the span divided by
                    ' BinaryResources.GetDouble(195), at least 1. It then becomes the index step,
                    ' ll divided by that count, also at least 1. If the first quotient rounds to 5
                    ' and ll is 50, arrows fall every 10 indices.
                    k = Math.Round(hpix / BinaryResources.GetDouble(195))
                    If k < 1 Then k = 1
                    k = Math.Round(ll / k)
                    If k < 1 Then k = 1

                    ' Without Smooth, the walk runs backward from ll and each arrow points from
                    ' the curve to the baseline. With Smooth, it runs forward and arrows point
                    ' from the baseline to the curve.
                    If Not (py.Smooth = True) Then
                        For j = ll To BinaryResources.GetInt(1) Step -k
                            ' The arrow threshold tests value times valueMultiplier without
                            ' dividing by valueDivider, so it works on a different scale than the
                            ' plotted offset.
                            If Math.Abs(values(j, aa) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                l1 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                                l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)
                                Draw_Arrow_FromToGR(er, BinaryResources.GetInt(21), BinaryResources.GetInt(21), l2, l1, y2, l1, "", BinaryResources.GetInt(1) <> 0, py.LinePen.Color, fontDraw)

                            End If
                        Next
                    Else
                        For j = BinaryResources.GetInt(1) To ll Step k
                            If Math.Abs(values(j, aa) * valueMultiplier) > BinaryResources.GetDouble(95) Then
                                l1 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                                l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)
                                Draw_Arrow_FromToGR(er, BinaryResources.GetInt(21), BinaryResources.GetInt(21), y2, l1, l2, l1, "", BinaryResources.GetInt(1) <> 0, py.LinePen.Color, fontDraw)
                            End If
                        Next
                    End If

                End If

                'It draws the marks in every point
                If py.LineWidth > BinaryResources.GetInt(1) Then
                    ' Markers use py.MarkerSize for both dimensions and appear only when LineWidth
                    ' exceeds BinaryResources.GetInt(1).
                    For j = BinaryResources.GetInt(1) To ll ' ll-1 to ll
                        l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)
                        l1 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                        DrawMarkGR(er, py.MarkerSize, py.MarkerSize, l2, l1, py)
                    Next j
                End If

                ' Extreme labels follow the marker graph's threshold, bAbs and placement rules. In
                ' this layout they get no extra lift at index 0.
                If bmsigndetection Then
                    slash = massa

                    l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(pos_negm)) * yp)
                    l1 = Math.Round(y2 + values(pos_negm, aa) / valueDivider * valueMultiplier)
                    If values(pos_negm, aa) < BinaryResources.GetDouble(8) Then
                        masstextoFin = (Math.Round(values(pos_negm, aa) / valueDivider, decimals)) & "" & slash
                        If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(pos_negm, aa) / valueDivider, decimals))) & "" & slash
                        ' From here on, xp holds the label width rather than the X scale.
                        xp = er.MeasureString(masstextoFin, fontDraw).Width
                        er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                    End If

                    l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(pos_posm)) * yp)
                    l1 = Math.Round(y2 + values(pos_posm, aa) / valueDivider * valueMultiplier)
                    If values(pos_posm, aa) > BinaryResources.GetDouble(8) Then
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            er.DrawString(Math.Round(values(pos_posm, aa) / valueDivider, decimals) & "" & slash, fontDraw, pseudobrush, CSng(l1 + BinaryResources.GetInt(21)), CSng(l0 - BinaryResources.GetInt(18)))
                        Else
                            masstextoFin = (Math.Round(values(pos_posm, aa) / valueDivider, decimals)) & "" & slash
                            xp = er.MeasureString(masstextoFin, fontDraw).Width
                            er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                        End If
                    End If

                    ' This labels both sides of each neighbouring pair whose positions round alike
                    ' and whose values differ, skipping the extremes and values equal to the
                    ' threshold.
                    For j = BinaryResources.GetInt(1) To ll - BinaryResources.GetInt(0)
                        k = j + BinaryResources.GetInt(0)
                        If Math.Round(yPositions(j), BinaryResources.GetInt(16)) = Math.Round(yPositions(k), BinaryResources.GetInt(16)) Then
                            If Not values(j, aa) = values(k, aa) Then
                                l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(j)) * yp)
                                l1 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)

                                If Not values(j, aa) = BinaryResources.GetDouble(8) And Not j = pos_posm And Not j = pos_negm Then
                                    masstextoFin = (Math.Round(values(j, aa) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(j, aa) / valueDivider, decimals))) & "" & slash
                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(j, aa) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(26)))
                                End If

                                l0 = Math.Round(Ycoord0 + (px.Ymax - yPositions(k)) * yp)
                                ' The shift by BinaryResources.GetDouble(43) offsets the k label
                                ' from the j label before BinaryResources.GetInt(2) lowers it
                                ' below the row.
                                l1 = Math.Round(y2 + values(k, aa) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If Not values(k, aa) = BinaryResources.GetDouble(8) And Not k = pos_posm And Not k = pos_negm Then
                                    masstextoFin = (Math.Round(values(k, aa) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(k, aa) / valueDivider, decimals))) & "" & slash
                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(k, aa) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 + BinaryResources.GetInt(2)))
                                End If
                            End If
                        End If

                    Next j
                End If

            Catch ex As Exception
            End Try

        Else
            'vertical
            Try
                ' This layout builds no curve, fill or arrows. y2 is assigned only in the
                ' DrawCurve layout, so here it keeps the Integer default 0, and every value offset
                ' starts at column 0.
                ll = yPositions.GetUpperBound(BinaryResources.GetInt(1))
                'Search for the positive maximum and the negative minimum
                If bmsigndetection Then
                    massp = BinaryResources.GetDouble(8)
                    massn = BinaryResources.GetDouble(8)
                    pos_negm = BinaryResources.GetInt(1)
                    pos_posm = BinaryResources.GetInt(1)

                    For j = BinaryResources.GetInt(1) To ll 'changed ll-1 to ll because later in the routine is referred to j+1
                        If values(j, aa) > massp Then
                            massp = values(j, aa)
                            pos_posm = j
                        End If
                        If values(j, aa) < massn Then
                            massn = values(j, aa)
                            pos_negm = j
                        End If
                    Next
                End If


                'Drawing of the 1-D upper line
                parrayfill.Reset()
                If py.LineWidth > BinaryResources.GetInt(1) Then
                    For j = BinaryResources.GetInt(1) To ll 'changed ll -1 to ll
                        l2 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)
                        ' Rows grow downward from Ymin: position 4, Ymin 0, Ycoord0 20 and yp 3
                        ' give a row of 32.
                        l1 = Math.Round(Ycoord0 + (yPositions(j) - px.Ymin) * yp)
                        DrawMarkGR(er, py.MarkerSize, py.MarkerSize, l2, l1, py)
                    Next j
                End If


                If bmsigndetection Then

                    slash = massa

                    l0 = Math.Round(Ycoord0 + (yPositions(pos_negm) - px.Ymin) * yp)
                    l1 = Math.Round(y2 + values(pos_negm, aa) / valueDivider * valueMultiplier)
                    If values(pos_negm, aa) < BinaryResources.GetDouble(8) Then
                        masstextoFin = (Math.Round(values(pos_negm, aa) / valueDivider, decimals)) & "" & slash
                        ' Unlike the DrawCurve layout of this method, an extreme at index 0 is
                        ' raised by a further BinaryResources.GetInt(18) pixels.
                        If pos_negm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(pos_negm, aa) / valueDivider, decimals))) & "" & slash

                        xp = er.MeasureString(masstextoFin, fontDraw).Width
                        er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                    End If

                    l0 = Math.Round(Ycoord0 + (yPositions(pos_posm) - px.Ymin) * yp)
                    l1 = Math.Round(y2 + values(pos_posm, aa) / valueDivider * valueMultiplier)
                    If values(pos_posm, aa) > BinaryResources.GetDouble(8) Then
                        If pos_posm = 0 Then l0 = l0 - BinaryResources.GetInt(18)
                        ' At or above the threshold, the text starts BinaryResources.GetInt(21)
                        ' pixels right of the point. Otherwise it is right-aligned to the left of
                        ' the point.
                        If valueMultiplier >= BinaryResources.GetDouble(8) Then
                            er.DrawString(Math.Round(values(pos_posm, aa) / valueDivider, decimals) & "" & slash, fontDraw, pseudobrush, CSng(l1 + BinaryResources.GetInt(21)), CSng(l0 - BinaryResources.GetInt(18)))
                        Else
                            masstextoFin = (Math.Round(values(pos_posm, aa) / valueDivider, decimals)) & "" & slash

                            xp = er.MeasureString(masstextoFin, fontDraw).Width
                            er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(18)))
                        End If
                    End If

                    ' As before, k = j + BinaryResources.GetInt(0) stays within ll, and only
                    ' matching rounded positions with differing values are labelled.
                    For j = BinaryResources.GetInt(1) To ll - BinaryResources.GetInt(0)
                        k = j + BinaryResources.GetInt(0)
                        If Math.Round(yPositions(j), BinaryResources.GetInt(16)) = Math.Round(yPositions(k), BinaryResources.GetInt(16)) Then
                            If Not values(j, aa) = values(k, aa) Then
                                l0 = Math.Round(Ycoord0 + (yPositions(j) - px.Ymin) * yp)
                                l1 = Math.Round(y2 + values(j, aa) / valueDivider * valueMultiplier)

                                If Not values(j, aa) = BinaryResources.GetDouble(8) And Not j = pos_posm And Not j = pos_negm Then
                                    masstextoFin = (Math.Round(values(j, aa) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(j, aa) / valueDivider, decimals))) & "" & slash

                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    If values(j, aa) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 - BinaryResources.GetInt(26)))
                                End If

                                l0 = Math.Round(Ycoord0 + (yPositions(k) - px.Ymin) * yp)
                                l1 = Math.Round(y2 + values(k, aa) / valueDivider * valueMultiplier + BinaryResources.GetDouble(43))

                                If Not values(k, aa) = BinaryResources.GetDouble(8) And Not k = pos_posm And Not k = pos_negm Then
                                    masstextoFin = (Math.Round(values(k, aa) / valueDivider, decimals)) & "" & slash
                                    If bAbs = True Then masstextoFin = (Math.Abs(Math.Round(values(k, aa) / valueDivider, decimals))) & "" & slash

                                    xp = er.MeasureString(masstextoFin, fontDraw).Width
                                    ' Values above the threshold use the fixed offset
                                    ' BinaryResources.GetDouble(1653) instead of their measured
                                    ' width, as in the other layouts.
                                    If values(k, aa) > BinaryResources.GetDouble(8) Then xp = BinaryResources.GetDouble(1653)
                                    er.DrawString(masstextoFin, fontDraw, pseudobrush, CSng(l1 - BinaryResources.GetInt(16) - xp), CSng(l0 + BinaryResources.GetInt(2)))
                                End If
                            End If
                        End If

                    Next j
                End If


            Catch ex As Exception
            End Try
        End If

    End Sub
End Module
