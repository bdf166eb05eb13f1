Partial Module GraphDrawing2
    ' length unit of the printed graphs below (legend width, margins, column pitch and font size are multiples of it), as in FRM_SteelBeam
    Private Const cm As Double = 10.0

    ''' <summary>
    ''' Writes value labels for one series onto a printed page; it draws text only, with no lines or
    ''' markers. Horizontal positions come from YdataOriginal and vertical positions from
    ''' XdataOriginal, each mapped from the axis origin (bXco, bYco) with the scales in bsX. Labels
    ''' go where consecutive points share a vertical value but differ horizontally, at the extreme
    ''' horizontal values, and at the last point. lenData is the last valid index, not the count.
    ''' </summary>
    Public Sub DrawDataSeries_ChangeValsP(ByRef pe As Printing.PrintPageEventArgs, ByVal bXco As Double, ByVal bYco As Double, ByRef bsMARK As SeriesStyle, ByRef bsX As GraphSettings,
                                ByRef YdataOriginal() As Double, ByRef XdataOriginal() As Double, ByVal lenData As Integer, ByVal NoDec As Integer, ByVal noteMaxMin As Boolean,
                                ByVal iWidth As Integer,
                                ByVal iheight As Integer)
        Dim G As Graphics = pe.Graphics
        Dim i As Integer
        Dim xx, yy As Integer
        Dim labelX, labelY As Integer
        Dim myFont As Font
        Dim XScale As Double
        Dim YScale As Double
        XScale = bsX.XScale
        YScale = bsX.YScale
        myFont = New Font("", 5, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim isYincreasing As Integer
        Dim isXincreasing As Integer
        Dim dx As Double
        Dim startX, startY As Double
        Dim xLab, yLab As String
        Dim ixmax, ixmin As Double
        Dim Ymaxval, Yminval As Double
        Try
            If bsX.ShowLegend Then
                ' With a legend, the plot width is iWidth less 13 cm units (130). For example,
                ' iWidth 630 over an X range of 50 gives 10 units per value. The scale is written
                ' back into bsX so later drawing with the same settings uses it.
                XScale = (iWidth - 13 * cm) / Math.Abs(bsX.Xmax - bsX.Xmin)
                bsX.XScale = XScale
            End If
            ' With ticks, the plot height is iheight less 100. The scale is negative when
            ' DrawCurve is False, so with startY at Ymin larger values move up the page. When
            ' DrawCurve is True the scale is positive but isYincreasing is -1, so Ymax sits at
            ' bYco and smaller values move down.
            If bsX.ShowTicks Then
                If bsX.DrawCurve Then
                    YScale = (iheight - 10 * cm) / Math.Abs(bsX.Ymax - bsX.Ymin)
                Else
                    YScale = -(iheight - 10 * cm) / Math.Abs(bsX.Ymax - bsX.Ymin)
                End If
                bsX.YScale = YScale
            End If
            ' startX is the value placed at bXco: Xmin for a normal axis and Xmax for a reversed
            ' one. In the reversed case isXincreasing = -1 flips the offset, so with a positive
            ' XScale larger values move left.
            If bsX.ReverseXAxis = False Then
                isXincreasing = 1
                startX = bsX.Xmin
            Else
                isXincreasing = -1
                startX = bsX.Xmax
            End If
            If bsX.DrawCurve = False Then
                isYincreasing = 1
                startY = bsX.Ymin
            Else
                isYincreasing = -1
                startY = bsX.Ymax
            End If
            xx = CInt(bXco + (YdataOriginal(0) - startX) * isXincreasing * XScale) '    Get screen coordinates of the first data point in the series
            yy = CInt(bYco + (XdataOriginal(0) - startY) * isYincreasing * YScale) '    Get screen coordinates of the first data point in the series
            ' Ymaxval and Yminval start at 0. ixmax is set only when some value is above 0, and
            ' ixmin only when some value is below 0; otherwise both stay at index 0. Ties keep the
            ' first index because the comparisons are strict.
            For i = 0 To lenData
                If YdataOriginal(i) > Ymaxval Then
                    ixmax = i
                    Ymaxval = YdataOriginal(i)
                End If
                If YdataOriginal(i) < Yminval Then
                    ixmin = i
                    Yminval = YdataOriginal(i)
                End If
            Next
            ' The loop stops at lenData - 3, so indices lenData - 2 and lenData - 1 get no label
            ' here. lenData itself is labelled after the loop.
            For i = 0 To lenData - 3
                If i <> ixmax And i <> ixmin Then
                    ' Equal vertical values with different horizontal values mark a horizontal
                    ' jump. The first value is printed 368 units above its point and the second 43
                    ' units below its own point. Pairs whose first point is the max or min index
                    ' are skipped here because those indices are labelled below.
                    If XdataOriginal(i) = XdataOriginal(i + 1) And YdataOriginal(i) <> YdataOriginal(i + 1) Then
                        ' Math.Round returns a Double that becomes text in the current culture, so
                        ' the length used for dx counts the sign and decimal separator.
                        xLab = Math.Round(YdataOriginal(i), NoDec)
                        ' Values up to 10^4 are shifted left by 17 units per character so the text
                        ' ends near the point; for example, "12.5" gives dx = -68. Larger values
                        ' are shifted right by a fixed 85.
                        If YdataOriginal(i) <= 10 ^ 4 Then
                            dx = -xLab.Length * 17
                        ElseIf YdataOriginal(i) > 10 ^ 4 Then
                            dx = 5 / 3 * 51
                        End If
                        xx = CInt(bXco + (YdataOriginal(i) - startX) * isXincreasing * XScale + dx)
                        yy = CInt(bYco + (XdataOriginal(i) - startY) * isYincreasing * YScale - 368)
                        G.DrawString(xLab, myFont, myBrush, xx, yy)
                        yLab = Math.Round(YdataOriginal(i + 1), NoDec)
                        If YdataOriginal(i + 1) <= 10 ^ 4 Then
                            dx = -xLab.Length * 17
                        ElseIf YdataOriginal(i + 1) > 10 ^ 4 Then
                            dx = 5 / 3 * 51
                        End If
                        labelX = CInt(bXco + (YdataOriginal(i + 1) - startX) * isXincreasing * XScale + dx)
                        labelY = CInt(bYco + (XdataOriginal(i + 1) - startY) * isYincreasing * YScale + 43)
                        G.DrawString(yLab, myFont, myBrush, labelX, labelY)
                    End If
                End If
                ' Max and min labels are skipped when the extreme is exactly 10^4. The min label
                ' uses 15 units per character instead of 17. When no value is above or below 0,
                ' both indices are 0, so index 0 is labelled by both blocks at nearly the same
                ' place.
                If i = ixmax And Ymaxval <> 10 ^ 4 Then
                    xLab = Math.Round(YdataOriginal(i), NoDec)
                    If YdataOriginal(i) <= 10 ^ 4 Then
                        dx = -xLab.Length * 17
                    ElseIf YdataOriginal(i) > 10 ^ 4 Then
                        dx = 5 / 3 * 51
                    End If
                    xx = CInt(bXco + (YdataOriginal(i) - startX) * isXincreasing * XScale + dx)
                    yy = CInt(bYco + (XdataOriginal(i) - startY) * isYincreasing * YScale - 368)
                    G.DrawString(xLab, myFont, myBrush, xx, yy)
                End If
                If i = ixmin And Yminval <> 10 ^ 4 Then
                    xLab = Math.Round(YdataOriginal(i), NoDec)
                    If YdataOriginal(i) <= 10 ^ 4 Then
                        dx = -xLab.Length * 15
                    ElseIf YdataOriginal(i) > 10 ^ 4 Then
                        dx = 5 / 3 * 51
                    End If
                    xx = CInt(bXco + (YdataOriginal(i) - startX) * isXincreasing * XScale + dx)
                    yy = CInt(bYco + (XdataOriginal(i) - startY) * isYincreasing * YScale - 368)
                    G.DrawString(xLab, myFont, myBrush, xx, yy)
                End If
            Next
            ' Labels the last point above it. An exception in this block is discarded here, and
            ' the outer Catch discards any earlier one, so a failure partway keeps the labels
            ' already drawn and reports nothing.
            Try
                i = lenData
                xLab = Math.Round(YdataOriginal(i), NoDec)
                If YdataOriginal(i) <= 10 ^ 4 Then
                    dx = -xLab.Length * 17
                ElseIf YdataOriginal(i) > 10 ^ 4 Then
                    dx = 5 / 3 * 51
                End If
                xx = CInt(bXco + (YdataOriginal(i) - startX) * isXincreasing * XScale + dx)
                yy = CInt(bYco + (XdataOriginal(i) - startY) * isYincreasing * YScale - 368)
                G.DrawString(xLab, myFont, myBrush, xx, yy)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws a bordered text table directly on a control's surface, with an optional bold title
    ''' above it. X0 is the left edge and Y0 the top edge. Returns the grid height measured from the
    ''' first row's top, not counting the title.
    ''' </summary>
    Public Function DrawTable(ByRef G As Control, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef vallist(,) As String, ByRef showheading As Boolean, ByRef headname As String, headfntsze As Integer) As Integer
        Dim CGraphics As Graphics = G.CreateGraphics
        Dim UB1, UB, I, J, kM, Jhead As Integer
        Dim myFont As Font
        Dim FmtNoDec As Integer
        Dim DrawPen As New Pen(Color.Black)
        Dim bsColPit, bsRowPit As Double 'looppitchintervals
        Dim boxwid As Single
        Dim X1, Y1 As Single
        Dim XC As Integer
        Dim boxhgt As Single
        Dim tmpXC As Integer
        Dim MVclr As New Drawing.SolidBrush(Color.Black)
        Dim YC As Single
        Dim MAXWID() As Integer
        ' vallist is indexed (column, row): dimension 0 gives the columns and dimension 1 gives
        ' the rows.
        UB1 = vallist.GetUpperBound(0)
        UB = vallist.GetUpperBound(1)
        kM = UB
        Jhead = UB1
        FmtNoDec = headfntsze
        ' bsColPit carries the vertical start (Y0) and bsRowPit the horizontal start (X0); the
        ' title step moves bsColPit down.
        bsColPit = Y0
        bsRowPit = X0
        myFont = New Font("", FmtNoDec, FontStyle.Bold)

        ReDim MAXWID(Jhead)
        '                ==== Measure the colwidths once
        For J = 0 To UB1
            ' A column's width is its longest cell's characters times (headfntsze - 2); for
            ' example, 12 characters at size 10 give 96. A cell that throws, such as a Nothing
            ' entry, sets the column to 76 and replaces any width found so far. Every column is
            ' then widened to at least 80.
            For I = 0 To UB
                Try
                    MAXWID(J) = Math.Max(MAXWID(J), vallist(J, I).Length * (headfntsze - 2))
                Catch ex As Exception
                    MAXWID(J) = 76
                End Try
            Next
            MAXWID(J) = Math.Max(MAXWID(J), 80)
        Next
        '.         ++++ Draw the tabular grid
        If showheading Then
            ' The title font size is 2.1 cm units over 2.54 × 2/3, about 12.4. The grid then
            ' starts 8.5 cm units / 2.54, about 33.5, below the title's top.
            myFont = New Font("Times New Roman", 2.1 * cm / (2.54 * 2 / 3), FontStyle.Bold)
            Dim sTmp As String
            sTmp = headname
            CGraphics.DrawString(sTmp, myFont, MVclr, bsRowPit, bsColPit)
            bsColPit = bsColPit + 8.5 * cm / 2.54
        End If
        myFont = New Font("Times New Roman", headfntsze, FontStyle.Regular)
        X1 = bsRowPit
        tmpXC = bsRowPit
        For J = 0 To Jhead
            boxwid = MAXWID(J)
            ' Each box is about 11.8 units high while rows are 42 apart, so the boxes do not touch
            ' vertically. Text is inset 3 units from each box's left and top edges.
            boxhgt = 3 / 2.54 * cm
            X1 = tmpXC
            Y1 = bsColPit
            For I = 0 To kM
                YC = Y1 + 42 * I
                CGraphics.DrawRectangle(DrawPen, tmpXC, YC, boxwid, boxhgt)
                XC = CInt(X1 + 3)
                CGraphics.DrawString(vallist(J, I), myFont, MVclr, XC, YC + 3)
            Next
            ' Columns are laid left to right, each starting where the previous column's measured
            ' width ends.
            tmpXC = tmpXC + MAXWID(J)
        Next
        Return CInt(boxhgt + 42 * kM)
    End Function

    ''' <summary>
    ''' Print-page form of DrawTable, with widths and spacing tied to headfntsze; each row is 3 ×
    ''' headfntsze high, so boxes stack edge to edge. When firsthead is False, only rows 0 to
    ''' kHeadings and rows from Math.Max(k1Title, kHeadings + 1) to kdat are drawn. Each row still
    ''' sits at the y position of its own index, so skipped rows leave a gap. The return value is
    ''' the height for all rows, whichever rows were drawn.
    ''' </summary>
    Public Function DrawTableP(ByRef pe As Printing.PrintPageEventArgs, ByVal firsthead As Boolean, ByRef k1Title As Integer, ByRef kdat As Integer, ByRef kHeadings As Integer, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef vallist(,) As String, ByRef showheading As Boolean, ByRef headname As String, headfntsze As Integer) As Integer
        Dim G As Graphics = pe.Graphics
        Dim UB1, UB, I, J, kM, Jhead As Integer
        Dim myFont As Font
        Dim FmtNoDec As Integer
        Dim DrawPen As New Pen(Color.Black)
        Dim bsColPit, bsRowPit As Double 'looppitchintervals
        Dim boxwid As Single
        Dim X1, Y1 As Single
        Dim XC As Integer
        Dim boxhgt As Single
        Dim tmpXC As Integer
        Dim MVclr As New Drawing.SolidBrush(Color.Black)
        Dim YC As Single
        Dim MAXWID() As Integer
        UB1 = vallist.GetUpperBound(0)
        UB = vallist.GetUpperBound(1)
        kM = UB
        Jhead = UB1
        FmtNoDec = headfntsze
        bsColPit = Y0
        bsRowPit = X0
        myFont = New Font("", FmtNoDec, FontStyle.Bold)

        ReDim MAXWID(Jhead)
        '                ==== Measure the colwidths once
        For J = 0 To UB1
            For I = 0 To UB
                Try
                    ' Each cell's width is 85 plus its characters × (headfntsze - headfntsze/15).
                    ' For example, size 15 and 10 characters give 10 × 14 + 85 = 225. The 76
                    ' fallback and the 80 minimum work as in DrawTable.
                    MAXWID(J) = Math.Max(MAXWID(J), vallist(J, I).Length * (headfntsze - headfntsze / 15) + 85)
                Catch ex As Exception
                    MAXWID(J) = 76
                End Try
            Next
            MAXWID(J) = Math.Max(MAXWID(J), 80)
        Next
        '.         ++++ Draw the tabular grid
        If showheading Then
            myFont = New Font("Times New Roman", 2.1 * cm / (2.54 * 2 / 3), FontStyle.Bold)
            Dim sTmp As String
            sTmp = headname
            G.DrawString(sTmp, myFont, MVclr, bsRowPit, bsColPit)
            bsColPit = bsColPit + 8.5 * cm / 2.54
        End If
        myFont = New Font("Times New Roman", headfntsze, FontStyle.Regular)
        X1 = bsRowPit
        tmpXC = bsRowPit
        For J = 0 To Jhead
            boxwid = MAXWID(J)
            boxhgt = headfntsze * 3
            X1 = tmpXC
            Y1 = bsColPit
            If firsthead Then
                For I = 0 To kM
                    YC = Y1 + headfntsze * 3 * I
                    G.DrawRectangle(DrawPen, tmpXC, YC, boxwid, boxhgt)
                    XC = CInt(X1 + 3)
                    G.DrawString(vallist(J, I), myFont, MVclr, XC, YC + 3)
                Next
            Else
                For I = 0 To kHeadings
                    YC = Y1 + headfntsze * 3 * I
                    G.DrawRectangle(DrawPen, tmpXC, YC, boxwid, boxhgt)
                    XC = CInt(X1 + 3)
                    G.DrawString(vallist(J, I), myFont, MVclr, XC, YC + 3)
                Next
                ' Data rows never start before kHeadings + 1, so a small k1Title cannot redraw
                ' heading rows. kdat must not exceed vallist's second upper bound, or the indexing
                ' throws out of this method.
                For I = Math.Max(k1Title, kHeadings + 1) To kdat
                    YC = Y1 + headfntsze * 3 * I
                    G.DrawRectangle(DrawPen, tmpXC, YC, boxwid, boxhgt)
                    XC = CInt(X1 + 3)
                    G.DrawString(vallist(J, I), myFont, MVclr, XC, YC + 3)
                Next
            End If
            tmpXC = tmpXC + MAXWID(J)
        Next
        Return CInt(boxhgt + headfntsze * 3 * kM)
    End Function

    ''' <summary>
    ''' Draws a table on any Graphics, sizing each column from its widest cell and optionally
    ''' painting a white background first. With pageOrient True, every row is drawn in f2. With
    ''' pageOrient False, heading rows 0 to kHeadings are drawn in bold f1, then data rows from
    ''' Math.Max(k1Title, kHeadings + 1) to kdat in f2. Rows are rowHgt + 16 apart. xPit holds the
    ''' vertical start (Y0) and yPit the horizontal one (X0). Returns the y just below the last row
    ''' drawn in the last column.
    ''' </summary>
    Public Function DrawTableGR(ByRef g As Graphics, ByVal pageOrient As Boolean, ByRef k1Title As Integer, ByRef kdat As Integer, ByRef kHeadings As Integer, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef valList(,) As String, ByRef showheading As Boolean, ByRef label As String, ByVal rowHgt As Integer,
                                ByRef tW As Integer, ByVal f1 As Font, ByVal f2 As Font, ByRef shade As Boolean) As Integer
        Dim UB1, UB, I, J, kM, Jhead As Integer
        Dim xPit As Double
        Dim yPit As Double
        Dim drwPen As New Pen(Color.Black)
        Dim rowHgtF As Double
        Dim xRec, yRec, boxWid, boxHgt, yRow As Single
        Dim tmpXC As Integer
        Dim sTmp, myStr As String
        Dim MVclr As New SolidBrush(Color.Black)
        Dim shadeBrush As New SolidBrush(Color.White)
        Dim MAXWID() As Integer
        UB1 = valList.GetUpperBound(0)
        UB = valList.GetUpperBound(1)
        kM = UB
        Jhead = UB1
        xPit = Y0
        yPit = X0
        ReDim MAXWID(Jhead)
        rowHgtF = tW / (UB1 + 1)
        If CInt((Jhead + 1) * (36 + 1)) < tW Then
            rowHgtF = Math.Max(rowHgtF, 210 + 149)
        End If
        '                ==== Measure the colwidths once
        Dim rowssize As SizeF
        Dim strdim As Integer
        For J = 0 To UB1
            For I = 0 To UB
                Try
                    rowssize = g.MeasureString(valList(J, I), f2)
                    strdim = rowssize.Width
                    ' Every cell, heading rows included, is measured in f2 and padded by 21. The
                    ' fallback width is 76 when measuring throws, and there is no minimum width
                    ' here.
                    MAXWID(J) = Math.Max(MAXWID(J), strdim + 21)
                Catch ex As Exception
                    MAXWID(J) = 76
                End Try
            Next
        Next
        Dim totwid As Integer
        ' totwid, the full table width, is needed only for the background fill, so it is summed
        ' only when shade is set.
        If shade Then
            For J = 0 To UB1
                totwid = totwid + MAXWID(J)
            Next
        End If
        '.         ++++ Draw the tabular grid
        Dim myFont As Font
        If showheading Then
            sTmp = label
            g.DrawString(sTmp, f1, MVclr, yPit, xPit)
            xPit = xPit + 8.5 * cm / 2.54
        End If
        myFont = New Font(f1.FontFamily.Name, f1.Size, FontStyle.Bold)
        xRec = yPit
        tmpXC = CInt(yPit)
        Dim ycor As Integer
        ycor = CInt(xPit)
        Dim yHeight As Integer
        boxHgt = rowHgt + 16

        ' The fill is painted before any cell, so the borders and text drawn afterwards stay on
        ' top of it.
        If shade Then
            If pageOrient Then
                yHeight = CInt(boxHgt * (kM + 1))
                g.FillRectangle(shadeBrush, tmpXC, ycor, totwid, yHeight)
            Else
                ' In the split layout, the fill height counts the heading rows plus kdat -
                ' Math.Max(k1Title, kHeadings + 1) data rows. For example, kHeadings 1, k1Title 5
                ' and kdat 9 give (9 - 5) + 2 = 6 row heights from the grid top.
                yHeight = CInt(((kdat - Math.Max(k1Title, kHeadings + 1)) + (kHeadings + 1)) * boxHgt)
                g.FillRectangle(shadeBrush, tmpXC, ycor, totwid, yHeight)
            End If
        End If

        For J = 0 To Jhead
            boxWid = MAXWID(J)
            boxHgt = rowHgt + 16
            xRec = tmpXC
            yRec = xPit
            Dim itmpX As Integer
            If pageOrient Then
                For I = 0 To kM
                    yRow = yRec + (rowHgt + 16) * I
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, True, f2, MVclr, drwPen)
                Next
            Else
                yRow = yRec
                ' One outer rectangle encloses the whole heading block, kHeadings + 1 rows tall,
                ' besides whatever DrawStringRectangle draws for each cell.
                g.DrawRectangle(drwPen, tmpXC, yRow, boxWid, boxHgt * (kHeadings + 1))
                For I = 0 To kHeadings
                    yRow = yRec + (rowHgt + 16) * I
                    itmpX = CInt(xRec + 3)
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, False, myFont, MVclr, drwPen)
                Next
                For I = Math.Max(k1Title, kHeadings + 1) To kdat
                    yRow = yRec + (rowHgt + 16) * I
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, True, f2, MVclr, drwPen)
                Next
            End If

            tmpXC = tmpXC + MAXWID(J)

        Next
        ' After the loops, yRow holds the top of the last row drawn in the final column, so the
        ' result is that row's bottom edge.
        Return CInt(yRow + boxHgt)
    End Function

    ''' <summary>
    ''' Same as the previous DrawTableGR except for two changes. The background fill uses thisColor.
    ''' The row pitch comes from the height of "dy" measured in f2, so the rowHgt argument has no
    ''' effect on the layout.
    ''' </summary>
    Public Function DrawTableGR(ByRef g As Graphics, ByVal pageOrient As Boolean, ByRef k1Title As Integer, ByRef kdat As Integer, ByRef kHeadings As Integer, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef valList(,) As String, ByRef showheading As Boolean, ByRef label As String, ByVal rowHgt As Integer,
                                ByRef tW As Integer, ByVal f1 As Font, ByVal f2 As Font, ByRef shade As Boolean, ByRef thisColor As Color) As Integer
        Dim UB1, UB, I, J, kM, Jhead As Integer
        Dim xPit As Double
        Dim yPit As Double
        Dim drwPen As New Pen(Color.Black)
        Dim rowHgtF As Double
        Dim xRec, yRec, boxWid, boxHgt, yRow As Single
        Dim tmpXC As Integer
        Dim sTmp, myStr As String
        Dim MVclr As New SolidBrush(Color.Black)
        Dim shadeBrush As New SolidBrush(thisColor)
        Dim MAXWID() As Integer
        UB1 = valList.GetUpperBound(0)
        UB = valList.GetUpperBound(1)
        kM = UB
        Jhead = UB1
        xPit = Y0
        yPit = X0
        ReDim MAXWID(Jhead)
        rowHgtF = tW / (UB1 + 1)
        If CInt((Jhead + 1) * (36 + 1)) < tW Then
            rowHgtF = Math.Max(rowHgtF, 210 + 149)
        End If
        '                ==== Measure the colwidths once
        Dim rowssize As SizeF
        Dim strdim As Integer
        Dim rowPitch As Integer
        For J = 0 To UB1
            For I = 0 To UB
                Try
                    rowssize = g.MeasureString(valList(J, I), f2)
                    strdim = rowssize.Width
                    MAXWID(J) = Math.Max(MAXWID(J), strdim + 21)
                Catch ex As Exception
                    MAXWID(J) = 76
                End Try
            Next
        Next
        Dim totwid As Integer
        If shade Then
            For J = 0 To UB1
                totwid = totwid + MAXWID(J)
            Next
        End If
        '.         ++++ Draw the tabular grid
        Dim myFont As Font
        If showheading Then
            sTmp = label
            g.DrawString(sTmp, f1, MVclr, yPit, xPit)
            xPit = xPit + 8.5 * cm / 2.54
        End If
        myFont = New Font(f1.FontFamily.Name, f1.Size, FontStyle.Bold)
        xRec = yPit
        tmpXC = CInt(yPit)
        Dim ycor As Integer
        ycor = CInt(xPit)
        Dim yHeight As Integer
        ' The measured height is rounded to a whole number when stored in rowHgt; for example,
        ' 18.6 gives a 19-unit pitch. boxHgt is first set to rowHgt + 17 and then replaced by the
        ' pitch, so boxes are exactly one row tall and touch.
        rowHgt = g.MeasureString("dy", f2).Height
        boxHgt = rowHgt + 17
        rowPitch = rowHgt
        boxHgt = rowPitch
        If shade Then
            If pageOrient Then
                yHeight = CInt(boxHgt * (kM + 1))
                g.FillRectangle(shadeBrush, tmpXC, ycor, totwid, yHeight)
            Else
                yHeight = CInt(((kdat - Math.Max(k1Title, kHeadings + 1)) + (kHeadings + 1)) * boxHgt)
                g.FillRectangle(shadeBrush, tmpXC, ycor, totwid, yHeight)
            End If
        End If
        For J = 0 To Jhead
            boxWid = MAXWID(J)
            boxHgt = rowPitch
            xRec = tmpXC
            yRec = xPit
            Dim itmpX As Integer
            If pageOrient Then
                For I = 0 To kM
                    yRow = yRec + rowPitch * I
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, True, f2, MVclr, drwPen)
                Next
            Else
                yRow = yRec
                g.DrawRectangle(drwPen, tmpXC, yRow, boxWid, boxHgt * (kHeadings + 1))
                For I = 0 To kHeadings
                    yRow = yRec + rowPitch * I
                    itmpX = CInt(xRec + 4)
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, False, myFont, MVclr, drwPen)
                Next
                For I = Math.Max(k1Title, kHeadings + 1) To kdat
                    yRow = yRec + rowPitch * I
                    myStr = valList(J, I)
                    DrawStringRectangle(g, myStr, tmpXC, yRow, boxHgt, boxWid, 0, 0, True, f2, MVclr, drwPen)
                Next
            End If

            tmpXC = tmpXC + MAXWID(J)

        Next
        Return CInt(yRow + boxHgt)
    End Function


End Module
