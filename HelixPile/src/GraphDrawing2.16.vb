Partial Module GraphDrawing2

    ''' <summary>
    ''' Draws the two-dimensional array y as a grid starting at (t, r), where the first index picks
    ''' the column and the second picks the row. It returns the y coordinate of the bottom edge of
    ''' the last cell drawn, so the caller can place content below the table. Column widths and the
    ''' row step come from measuring every cell with f8. When f1 is False, only rows 0 to k and rows
    ''' Max(i, k + 1) to p are drawn.
    ''' </summary>
    Public Function DrawTableGR(ByRef g As Graphics, f1 As Boolean, ByRef i As Integer, ByRef p As Integer, ByRef k As Integer, ByRef t As Integer, ByRef r As Integer, ByRef y(,) As String, ByRef c As Boolean, ByRef label As String, ByVal oo As Integer, ByRef iu As Integer, ByVal labelFont As Font, ByVal f8 As Font, ByRef o9 As Boolean, ByRef cellBrushes() As Brush, ByRef fc As Color, ByRef l As Integer) As Integer
        Dim t1 As Integer = y.GetUpperBound(0)
        Dim p1 As Integer = y.GetUpperBound(1)
        Dim tmp As Integer = p1
        Dim nnn As Integer
        Dim x1 As Double = r
        Dim x As Double = t
        Dim p2 As New Pen(Color.Black)
        Dim yRow As Single
        Dim minH As Integer
        Dim p4 As Single
        Dim yRec As Single
        Dim boxHgt As Single
        Dim f, texts As String
        Dim sy As Single
        Dim s3 As New SolidBrush(Color.Black)
        Dim k2 As Integer
        Dim k3 As Integer
        Dim m As Integer
        Dim mw(t1) As Integer
        Dim rowHgtF As Double = iu / (t1 + 1)
        If (t1 + 1) * BinaryResources.GetInt(37) < iu Then rowHgtF = Math.Max(rowHgtF, BinaryResources.GetDouble(359))
        Dim fsz As SizeF
        Dim j9, mh, fw As Integer
        Dim f3 As Font
        Dim d2, sw2 As Integer
        ' Every cell is measured before anything is drawn, because each column needs the width of
        ' its widest cell and mh must end up as the tallest text height in the whole array.
        For k2 = 0 To t1
            For m = 0 To p1
                Try
                    fsz = g.MeasureString(y(k2, m), f8)
                    j9 = CInt(fsz.Width)
                    mh = CInt(Math.Max(mh, fsz.Height))
                    ' A column's width is its widest text plus that text's height, less a resource
                    ' offset, kept as a running maximum over the rows: cells 40 and 55 pixels wide
                    ' at height 12 leave the column at 55 + 12 minus the offset.
                    mw(k2) = CInt(Math.Max(mw(k2), j9 + fsz.Height - BinaryResources.GetFloat(3)))
                Catch ex As Exception
                    ' When a measurement throws, the column gets a fixed resource width, replacing
                    ' whatever width earlier rows had set.
                    mw(k2) = BinaryResources.GetInt(76)
                End Try
            Next
        Next
        ' fw, the total table width, is summed only when o9 is set; otherwise it stays 0, and the
        ' left shift of anchor modes 1 and 2 moves nothing.
        If o9 Then
            For k2 = 0 To t1
                fw += mw(k2)
            Next
        End If
        ' The optional caption is drawn at the start point with labelFont, and the table is moved
        ' down by a resource amount so the two do not overlap.
        If c Then
            f = label
            g.DrawString(f, labelFont, s3, x, x1)
            x1 = x1 + BinaryResources.GetDouble(288)
        End If
        ' f3 keeps labelFont's family and size with Regular style; it is used only for rows 0 to k
        ' when f1 is False.
        f3 = New Font(labelFont.FontFamily.ToString, labelFont.Size, FontStyle.Regular)
        p4 = x
        d2 = CInt(x)
        sw2 = CInt(x1)
        Dim zh As Integer
        ' ww is the vertical step between rows and also becomes boxHgt, the cell height, so rows
        ' touch each other; both scale with mh by a resource factor.
        Dim ww As Integer = CInt(mh * BinaryResources.GetDouble(502))
        Dim hh As Integer = CInt(mh * BinaryResources.GetDouble(286))
        boxHgt = ww
        ' zh, the table height used by anchor modes 2 and 3, is computed only when o9 is set. With
        ' f1 it spans rows 0 to tmp; otherwise, for k = 2, i = 5 and p = 7, it is (7 - 5 + 3) *
        ' boxHgt = 5 * boxHgt.
        If o9 Then
            If f1 Then
                zh = CInt(boxHgt * (tmp + 1))
            Else
                zh = CInt((p - Math.Max(i, k + 1) + (k + 1)) * boxHgt)
            End If
        End If
        ' l chooses how the table sits relative to the start point: 0 keeps it there, 1 moves it
        ' left by fw, 2 moves it left by fw and up by zh, and 3 moves it only up; any other value
        ' behaves like 0.
        Select Case l
            Case 1
                d2 = d2 - fw
            Case 2
                d2 = d2 - fw
                x1 = x1 - zh
            Case 3
                x1 = x1 - zh
            Case 0
        End Select
        ' Columns are drawn left to right: d2 advances by each column's width after that column is
        ' drawn, while yRec restarts at x1 so every column begins at the same top edge.
        For k3 = 0 To t1
            sy = mw(k3)
            p4 = d2
            yRec = x1
            ' With f1, all rows 0 to tmp are drawn at ww intervals with f8, and each cell is
            ' filled with the brush at its row index, so cellBrushes needs at least tmp + 1
            ' entries.
            If f1 Then
                For nnn = 0 To tmp
                    yRow = yRec + ww * nnn
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, yRow, boxHgt, sy, 0, 0, True, f8, s3, p2, True, cellBrushes(nnn))
                Next
            Else
                yRow = yRec
                ' Without f1, one outline is drawn around the header block of rows 0 to k before
                ' its cells are drawn inside it.
                g.DrawRectangle(p2, d2, yRow, sy, boxHgt * (k + 1))
                For nnn = 0 To k
                    yRow = yRec + ww * nnn
                    minH = CInt(p4 + hh)
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, yRow, boxHgt, sy, 0, 0, False, f3, s3, p2, True, cellBrushes(nnn))
                Next
                ' Rows are placed by their own index, so when i is greater than k + 1 the skipped
                ' rows leave an empty gap below the header block; cellBrushes must reach index p.
                For nnn = Math.Max(i, k + 1) To p
                    yRow = yRec + ww * nnn
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, yRow, boxHgt, sy, 0, 0, True, f8, s3, p2, True, cellBrushes(nnn))
                Next
            End If
            d2 = d2 + mw(k3)
        Next
        ' yRow still holds the last row of the last column, so adding boxHgt gives that cell's
        ' bottom edge.
        Return CInt(yRow + boxHgt)
    End Function


    ''' <summary>
    ''' Builds the series record that StringToDataSeries reads back, with fields in a fixed order.
    ''' Most fields end with cs.b, ShowCaption and UseBackColor end with vbTab, and the pen text
    ''' from PenToString comes last. Colors are stored as ARGB integers so Color.FromArgb can
    ''' restore them. Adding, removing or reordering a field here needs the same change in
    ''' StringToDataSeries.
    ''' </summary>
    Public Function DataSeriesSettingToString(ByRef series As SeriesStyle) As String
        Dim text, t1 As String
        text = text & series.ShowLine & cs.b
        text = text & series.BackColor.ToArgb & cs.b
        text = text & series.LineColor.ToArgb & cs.b
        text = text & series.MarkerSize & cs.b
        text = text & series.LineWidth & cs.b
        text = text & series.LineStyle & cs.b
        text = text & series.ShowCaption & vbTab
        text = text & series.ShowDataLabels & cs.b
        ' When read back, the title ends at the next cs.b, so a title containing a line break
        ' would be split across two fields.
        text = text & series.Title & cs.b
        text = text & series.UseBackColor & vbTab
        text = text & series.ShowSymbols & cs.b
        t1 = PenToString(series.LinePen)
        text = text & t1
        Return text
    End Function

    ''' <summary>
    ''' Parses a record written by DataSeriesSettingToString, starting at index f. It leaves f just
    ''' after the pen's closing d, so the caller can go on reading the next item from the same
    ''' string. A missing separator makes IndexOf return -1 and Substring throw, and that exception
    ''' passes to the caller.
    ''' </summary>
    Public Sub StringToDataSeries(ByRef series As SeriesStyle, ByRef bVis As String, ByRef f As Integer)
        Dim field As String
        Dim fn As Integer
        ' Each field runs from f up to the next separator; f then skips that separator, by 2 for
        ' the two-character cs.b and by 1 for vbTab.
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.ShowLine = CBool(field)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        Dim n As Integer
        n = CInt(field)
        series.BackColor = Color.FromArgb(n)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        n = CInt(field)
        series.LineColor = Color.FromArgb(n)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.MarkerSize = CInt(field)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.LineWidth = CInt(field)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.LineStyle = CInt(field)
        f = fn + 2
        ' ShowCaption and UseBackColor end at vbTab, matching the writer, so the step after each
        ' of them is 1 instead of 2.
        fn = bVis.IndexOf(vbTab, f)
        field = bVis.Substring(f, fn - f)
        series.ShowCaption = CBool(field)
        f = fn + 1
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.ShowDataLabels = CBool(field)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.Title = field
        f = fn + 2
        fn = bVis.IndexOf(vbTab, f)
        field = bVis.Substring(f, fn - f)
        series.UseBackColor = CBool(field)
        f = fn + 1
        fn = bVis.IndexOf(cs.b, f)
        field = bVis.Substring(f, fn - f)
        series.ShowSymbols = CBool(field)
        f = fn + 2
        Try
            ' The series gets a new black pen, which StringToPen then fills field by field, so the
            ' pen's properties come from the string rather than from the pen the series held
            ' before.
            series.LinePen = New Pen(Color.Black)
        Catch ex As Exception
            f = f
        End Try
        StringToPen(bVis, series.LinePen, f)
    End Sub


    ''' <summary>
    ''' Writes the pen as 18 fields in a fixed order, each followed by a.e except Width, which ends
    ''' with d; StringToPen reads them back in the same order. Numbers are formatted with the
    ''' current culture, and the CInt and CSng calls in StringToPen parse them with that culture
    ''' too.
    ''' </summary>
    Public Function PenToString(ByRef pen As Pen) As String
        Dim text As String
        text = text & pen.Alignment & a.e
        text = text & pen.Color.ToArgb & a.e
        ' When reading a custom cap property throws, 0 is written in its place; StringToPen
        ' compares such a field with cs.l and then leaves that cap property unchanged.
        Try
            text = text & pen.CustomEndCap.BaseCap.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomEndCap.BaseInset.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomEndCap.StrokeJoin.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomEndCap.WidthScale.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomStartCap.BaseCap.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomStartCap.BaseInset.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomStartCap.StrokeJoin.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        Try
            text = text & pen.CustomStartCap.WidthScale.ToString & a.e
        Catch es As Exception
            text = text & 0 & a.e
        End Try
        text = text & pen.DashCap & a.e
        text = text & pen.DashOffset & a.e
        text = text & pen.DashStyle & a.e
        text = text & pen.EndCap & a.e
        text = text & pen.LineJoin & a.e
        text = text & pen.MiterLimit & a.e
        text = text & pen.StartCap & a.e
        ' Width ends with d instead of a.e, which marks the end of the pen both for StringToPen
        ' and for the readers that call it.
        text = text & pen.Width & d
        Return text
    End Function

    ''' <summary>
    ''' Reads the fields written by PenToString into the given pen, which must already exist,
    ''' starting at f and leaving f just after the closing d. Each field is the text between f and
    ''' the next a.e, and f then moves one character past that tab.
    ''' </summary>
    Public Sub StringToPen(ByRef bVis As String, ByRef pen As Pen, ByRef f As Integer)
        Dim field As String
        Dim fn As Integer
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        ' Enum properties take the integer parsed from the field through VB's implicit conversion.
        pen.Alignment = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        Dim n As Integer
        n = CInt(field)
        pen.Color = Color.FromArgb(n)
        f = fn + 1

        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        ' A field equal to cs.l leaves the custom cap untouched; any other value is written into
        ' the pen's existing custom end or start cap.
        If field <> cs.l Then pen.CustomEndCap.BaseCap = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomEndCap.BaseInset = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomEndCap.StrokeJoin = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomEndCap.WidthScale = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomStartCap.BaseCap = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomStartCap.BaseInset = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomStartCap.StrokeJoin = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        If field <> cs.l Then pen.CustomStartCap.WidthScale = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.DashCap = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.DashOffset = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.DashStyle = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.EndCap = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.LineJoin = CInt(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.MiterLimit = CSng(field)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        field = bVis.Substring(f, fn - f)
        pen.StartCap = CInt(field)
        f = fn + 1
        ' The last field ends at d, which is two characters long, hence the step of 2 below.
        fn = bVis.IndexOf(d, f)
        field = bVis.Substring(f, fn - f)
        pen.Width = CSng(field)
        f = fn + 2
    End Sub

End Module
