Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2

    ''' <summary>
    ''' Draws one data series onto the print page. It works out pixel scales from the sheet, maps
    ''' each (XArray(i), Yarray(i)) pair to page coordinates, then draws connecting segments,
    ''' optional markers through PrintMark, and optional text labels. XArray and Yarray must each
    ''' hold at least dataCounter + 1 entries, because the loops run from 0 to dataCounter
    ''' inclusive. Any exception, such as an index past the array end or a non-finite coordinate, is
    ''' absorbed by the empty Catch, which ends drawing for this series at that point without
    ''' reporting anything.
    ''' </summary>
    Public Sub PrintDataSeries(ByVal IsLogX As Boolean, ByVal Left As Double, ByVal Top As Double,
                               ByVal Width As Integer, ByVal Height As Integer, ByRef series As SeriesStyle,
                               ByRef Sheet As GraphSettings, ByRef XArray() As Double, ByRef Yarray() As Double, ByVal dataCounter As Integer,
                               ByRef pe As System.Drawing.Printing.PrintPageEventArgs)

        Dim g As Graphics = pe.Graphics
        'draw series
        Dim i As Integer
        Dim x_1 As Integer
        Dim y_1 As Integer
        Dim x_2 As Integer
        Dim y_2 As Integer
        Dim Q As Pen
        Dim scaleX As Double = Sheet.XScale
        Dim scaleY As Double = Sheet.YScale
        Dim dir As Integer
        Dim diry As Integer
        Dim xp As Double
        Dim yp As Double
        Dim lb As String
        ' Label font size comes from the resource float at index 5, and the same font is used for
        ' every label in both axis modes.
        Dim myFont As New Font("Lucida Console", CSng(BinaryResources.GetFloat(5)), FontStyle.Bold)
        Dim Blackcolor As New SolidBrush(Color.Black)
        Try
            If Sheet.ShowLegend = True Then
                ' When ShowLegend is set, the x scale is recomputed as Width less the resource
                ' margin at index 37, divided by the x range. It is stored back into Sheet so
                ' later calls that read Sheet.XScale use the same value; otherwise the stored
                ' scale is used as is. A zero x range gives an infinite scale.
                scaleX = (Width - BinaryResources.GetInt(37)) / (Math.Abs(Sheet.Xmax - Sheet.Xmin))
                If Sheet.LogXAxis Then
                    ' On a logarithmic x axis the divisor is the base-10 log of the range instead,
                    ' so with Xmin = 0 and Xmax = 1000 the usable width is split over 3 decades.
                    scaleX = (Width - BinaryResources.GetInt(37)) / (Math.Log(Math.Abs(Sheet.Xmax - Sheet.Xmin), 10))
                End If
                Sheet.XScale = scaleX
            End If
            If Sheet.ShowTicks = True Then
                If Sheet.DrawCurve = True Then
                    ' With DrawCurve set, the y scale is Height less the resource margin at index
                    ' 54, over the y range. The other branch uses a different numerator, so the
                    ' sign and size of scaleY depend on DrawCurve together with diry below.
                    scaleY = (Height - BinaryResources.GetInt(54)) / (Math.Abs(Sheet.Ymax - Sheet.Ymin))
                Else
                    scaleY = (BinaryResources.GetInt(1) - (Height - BinaryResources.GetInt(54))) / (Math.Abs(Sheet.Ymax - Sheet.Ymin))
                End If
                Sheet.YScale = scaleY
            End If
            ' dir and xp pick the edge that x is measured from: normally Xmin, or Xmax with dir =
            ' -1 when the axis is reversed. For example, with Xmax = 10 and scaleX = 5, a reversed
            ' point at X = 8 lands at Left + (8 - 10) * -1 * 5 = Left + 10.
            If Sheet.ReverseXAxis = False Then
                dir = BinaryResources.GetInt(0)
                xp = Sheet.Xmin
            Else
                dir = -1
                xp = Sheet.Xmax
            End If
            ' The same choice is made for y. With DrawCurve set, y is measured from Ymax, so Ymax
            ' = 100, Y = 40 and scaleY = 2 give Top + 120, which places larger values higher on
            ' the page.
            If Sheet.DrawCurve = False Then
                diry = BinaryResources.GetInt(0)
                yp = Sheet.Ymin
            Else
                diry = -1
                yp = Sheet.Ymax
            End If

            Q = series.LinePen
            ' The polyline starts from the point at resource index 1 of each array, so the first
            ' segment drawn by the loops below runs from that point to the point at index 0.
            ' Assigning the Double result to an Integer rounds it to the nearest whole pixel.
            x_2 = Left + (XArray(BinaryResources.GetInt(1)) - xp) * dir * scaleX
            If Sheet.LogXAxis Then
                ' On a log axis each x must be strictly greater than xp. A zero or negative
                ' difference makes the logarithm non-finite, the Integer conversion then throws,
                ' and the Catch takes over.
                x_2 = Left + (Math.Log(XArray(BinaryResources.GetInt(1)) - xp, 10)) * dir * scaleX
            End If
            y_2 = Top + (Yarray(BinaryResources.GetInt(1)) - yp) * diry * scaleY

            If Not Sheet.LogXAxis Then
                ' A LineWidth of 0 draws only connecting segments. Each pass draws from the
                ' previous point (x_2, y_2) to the current one, then makes the current point the
                ' new start.
                If series.LineWidth = 0 Then
                    For i = 0 To dataCounter
                        x_1 = Left + (XArray(i) - xp) * dir * scaleX
                        y_1 = Top + (Yarray(i) - yp) * diry * scaleY
                        g.DrawLine(Q, x_2, y_2, x_1, y_1)
                        x_2 = x_1
                        y_2 = y_1
                    Next
                End If

                ' Larger LineWidth values draw the same segments plus a marker at each point, with
                ' the first marker placed on the starting point before the loop. PrintMark reads
                ' LineWidth again to choose the marker shape.
                If series.LineWidth > BinaryResources.GetInt(1) Then
                    PrintMark(BinaryResources.GetInt(0), x_2, y_2, Width, Height, series, pe)
                    For i = 0 To dataCounter
                        x_1 = Left + (XArray(i) - xp) * dir * scaleX
                        y_1 = Top + (Yarray(i) - yp) * diry * scaleY
                        g.DrawLine(Q, x_2, y_2, x_1, y_1)
                        PrintMark(BinaryResources.GetInt(0), x_1, y_1, Width, Height, series, pe)
                        x_2 = x_1
                        y_2 = y_1
                    Next
                End If

                ' Labels depend on two flags: both set gives "(x,y)", only ShowDataLabels gives
                ' the y value, only ShowCaption gives the x value, and neither draws no text.
                ' Values are rounded to the digit count at resource index 3, and the text is
                ' shifted from the point by resource values 42 and 26.
                If series.ShowCaption = True And series.ShowDataLabels = True Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (XArray(i) - xp) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        lb = "(" & Math.Round(XArray(i), BinaryResources.GetInt(3)) & "," & Math.Round(Yarray(i), BinaryResources.GetInt(3)) & ")"
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                ElseIf series.ShowCaption = False And series.ShowDataLabels = True Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (XArray(i) - xp) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        ' The rounded Double is converted to text implicitly, which formats it
                        ' with the current culture.
                        lb = Math.Round(Yarray(i), BinaryResources.GetInt(3))
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                ElseIf series.ShowCaption And Not series.ShowDataLabels Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (XArray(i) - xp) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        lb = Math.Round(XArray(i), BinaryResources.GetInt(3)).ToString()
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                End If

            Else

                ' The same three drawing stages as the linear branch, except that every x position
                ' goes through the base-10 logarithm of its distance from xp. The y mapping is
                ' unchanged.
                If series.LineWidth = 0 Then
                    For i = 0 To dataCounter
                        x_1 = Left + (Math.Log(XArray(i) - xp, 10)) * dir * scaleX
                        y_1 = Top + (Yarray(i) - yp) * diry * scaleY
                        g.DrawLine(Q, x_2, y_2, x_1, y_1)
                        x_2 = x_1
                        y_2 = y_1
                    Next

                End If
                If series.LineWidth > BinaryResources.GetInt(1) Then
                    PrintMark(BinaryResources.GetInt(0), x_2, y_2, Width, Height, series, pe)
                    For i = 0 To dataCounter
                        x_1 = Left + (Math.Log(XArray(i) - xp, 10)) * dir * scaleX
                        y_1 = Top + (Yarray(i) - yp) * diry * scaleY
                        g.DrawLine(Q, x_2, y_2, x_1, y_1)
                        PrintMark(BinaryResources.GetInt(0), x_1, y_1, Width, Height, series, pe)
                        x_2 = x_1
                        y_2 = y_1
                    Next
                End If
                If series.ShowCaption = True And series.ShowDataLabels = True Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (Math.Log(XArray(i) - xp, 10)) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        lb = "(" & Math.Round(XArray(i), BinaryResources.GetInt(3)) & "," & Math.Round(Yarray(i), BinaryResources.GetInt(3)) & ")"
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                ElseIf series.ShowCaption = False And series.ShowDataLabels = True Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (Math.Log(XArray(i) - xp, 10)) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        lb = Math.Round(Yarray(i), BinaryResources.GetInt(3))
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                ElseIf series.ShowCaption And Not series.ShowDataLabels Then
                    For i = BinaryResources.GetInt(1) To dataCounter
                        x_2 = Left + (Math.Log(XArray(i) - xp, 10)) * dir * scaleX
                        y_2 = Top + (Yarray(i) - yp) * diry * scaleY
                        lb = Math.Round(XArray(i), BinaryResources.GetInt(3)).ToString()
                        g.DrawString(lb, myFont, Blackcolor, x_2 - BinaryResources.GetInt(42), y_2 - BinaryResources.GetInt(26))
                    Next
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws a marker and an optional label for a single point (X, Y), but only when the point lies
    ''' inside the sheet's x and y ranges, bounds included. x0 and y0 are the plot origin on the
    ''' page. X1 and X2 take the place of plot width and height when the scales are recomputed and
    ''' written back into Sheet.
    ''' </summary>
    Public Sub PrintMarkAtXY(ByRef e As PrintPageEventArgs, ByVal x0 As Integer, ByVal y0 As Integer, ByRef sereis As SeriesStyle, ByRef Sheet As GraphSettings, ByVal X As Double, ByVal Y As Double, ByRef X1 As Integer, ByRef X2 As Integer)

        Dim g As Graphics = e.Graphics
        Dim D As Integer = sereis.MarkerSize
        Dim MyPen As New Pen(Color.Black)
        ' The brush takes the series BackColor. It fills markers when UseBackColor is set and is
        ' also the brush for this method's label text.
        Dim myBrush As New SolidBrush(Color.Empty)
        myBrush.Color = sereis.BackColor
        MyPen.Width = BinaryResources.GetFloat(0)
        MyPen.DashStyle = BinaryResources.GetInt(1)
        MyPen.Color = sereis.LineColor

        Dim x_1 As Integer
        Dim y1 As Integer
        Dim x_2 As Integer
        Dim y2 As Integer
        Dim x3 As Integer
        Dim y3 As Integer
        ' xlist copies LineWidth and picks the marker shape in the Select Case after the Try
        ' block.
        Dim xlist As Integer = sereis.LineWidth
        Dim L As String
        Dim scaleX As Double
        Dim scaleY As Double
        Dim dir As Integer
        Dim diry As Integer

        Dim dx As Integer
        Dim dy As Integer

        Dim XASIX As Double
        Dim YASIX As Double

        'Draw points labels
        Dim myFont As New Font("Lucida Console", CSng(BinaryResources.GetFloat(5)), FontStyle.Bold)
        If (X <= Sheet.Xmax) And (X >= Sheet.Xmin) And (Y <= Sheet.Ymax) And (Y >= Sheet.Ymin) Then

            Try


                scaleX = Sheet.XScale
                scaleY = Sheet.YScale
                ' Scale recomputation mirrors PrintDataSeries on a linear x range, with X1 and X2
                ' in place of Width and Height.
                If (Sheet.ShowLegend) Then
                    scaleX = (X1 - BinaryResources.GetInt(37)) / Math.Abs(Sheet.Xmax - Sheet.Xmin)
                    Sheet.XScale = scaleX
                End If
                If (Sheet.ShowTicks) Then
                    If (Sheet.DrawCurve) Then
                        scaleY = (X2 - BinaryResources.GetInt(54)) / Math.Abs(Sheet.Ymax - Sheet.Ymin)
                    Else
                        scaleY = (BinaryResources.GetInt(1) - (X2 - BinaryResources.GetInt(54))) / Math.Abs(Sheet.Ymax - Sheet.Ymin)
                    End If
                    Sheet.YScale = scaleY
                End If
                If (Sheet.ReverseXAxis = False) Then
                    dir = BinaryResources.GetInt(0)
                    XASIX = Sheet.Xmin
                Else
                    dir = -1
                    XASIX = Sheet.Xmax
                End If
                If (Sheet.DrawCurve = False) Then
                    diry = BinaryResources.GetInt(0)
                    YASIX = Sheet.Ymin
                Else
                    diry = -1
                    YASIX = Sheet.Ymax
                End If
                ' From here on the series LinePen replaces the pen configured above, so the marker
                ' outlines below are drawn with it.
                MyPen = sereis.LinePen


                ' dx and dy are the point's page position, mapped exactly as in PrintDataSeries;
                ' the labels and marker shapes below are placed from them.
                dx = x0 + (X - XASIX) * dir * scaleX
                dy = y0 + (Y - YASIX) * diry * scaleY
                ' For larger LineWidth values DrawMark is also called, and the Select Case after
                ' the Try still draws its own shape for values 1 to 5.
                If sereis.LineWidth > BinaryResources.GetInt(1) Then

                    Call DrawMark(g, dx, dy, sereis)
                End If

                If sereis.ShowCaption = True And sereis.ShowDataLabels = True Then
                    dx = x0 + (X - XASIX) * dir * scaleX
                    dy = y0 + (Y - YASIX) * diry * scaleY
                    ' The first two label forms round to the digit count at resource index 2,
                    ' while the x-only form uses index 3.
                    L = "(" & Math.Round(X, BinaryResources.GetInt(2)) & "," & Math.Round(Y, BinaryResources.GetInt(2)) & ")"
                    g.DrawString(L, myFont, myBrush, dx - BinaryResources.GetInt(42), dy - BinaryResources.GetInt(26))
                ElseIf sereis.ShowCaption = False And sereis.ShowDataLabels = True Then
                    dx = x0 + (X - XASIX) * dir * scaleX
                    dy = y0 + (Y - YASIX) * diry * scaleY

                    L = Math.Round(Y, BinaryResources.GetInt(2))
                    g.DrawString(L, myFont, myBrush, dx - BinaryResources.GetInt(42), dy - BinaryResources.GetInt(26))
                ElseIf sereis.ShowCaption And Not sereis.ShowDataLabels Then
                    dx = x0 + (X - XASIX) * dir * scaleX
                    dy = y0 + (Y - YASIX) * diry * scaleY

                    L = Math.Round(X, BinaryResources.GetInt(3)).ToString()
                    g.DrawString(L, myFont, myBrush, dx - BinaryResources.GetInt(42), dy - BinaryResources.GetInt(26))
                End If
            Catch ex As Exception

            End Try

            ' Shape selection matches PrintMark: 0 draws nothing, 1 a plus sign, 2 an X, 3 a
            ' square, 4 a circle, 5 a triangle, and any other value draws nothing.
            Select Case xlist
                Case 0
                Case 1
                    'vertical
                    x_1 = dx - D / BinaryResources.GetDouble(11)
                    y1 = dy - D / BinaryResources.GetDouble(11)
                    If (sereis.UseBackColor) Then g.FillRectangle(myBrush, x_1, y1, D, D)
                    x3 = dx + D / BinaryResources.GetDouble(11)
                    y3 = dy + D / BinaryResources.GetDouble(11)
                    g.DrawLine(MyPen, dx, y1, dx, y3)
                    g.DrawLine(MyPen, x_1, dy, x3, dy)
                Case 2
                    x_1 = dx - D / BinaryResources.GetDouble(11)
                    y1 = dy - D / BinaryResources.GetDouble(11)
                    x3 = dx + D / BinaryResources.GetDouble(11)
                    y3 = dy + D / BinaryResources.GetDouble(11)
                    If (sereis.UseBackColor) Then g.FillRectangle(myBrush, x_1, y1, D, D)
                    g.DrawLine(MyPen, x_1, y1, x3, y3)
                    g.DrawLine(MyPen, x_1, y3, x3, y1)
                Case 3
                    x_1 = dx - D / BinaryResources.GetDouble(11)
                    y1 = dy - D / BinaryResources.GetDouble(11)
                    If (sereis.UseBackColor) Then g.FillRectangle(myBrush, x_1, y1, D, D)
                    g.DrawRectangle(MyPen, x_1, y1, D, D)
                Case 4
                    x_1 = dx - D / BinaryResources.GetDouble(11)
                    y1 = dy - D / BinaryResources.GetDouble(11)
                    If (sereis.UseBackColor) Then g.FillEllipse(myBrush, x_1, y1, D, D)
                    g.DrawEllipse(MyPen, x_1, y1, D, D)
                Case 5
                    Dim gPath As New GraphicsPath()

                    'define triangle between x1, y1, etc....
                    x_1 = dx
                    y1 = dy - D / BinaryResources.GetDouble(11)
                    x_2 = dx - D / BinaryResources.GetDouble(11)
                    y2 = dy + D / BinaryResources.GetDouble(11)
                    Try
                        gPath.AddLine(x_1, y1, x_2, y2)
                        x3 = dx + D / BinaryResources.GetDouble(11)
                        y3 = dy + D / BinaryResources.GetDouble(11)
                        gPath.AddLine(x_1, y1, x3, y3)
                        gPath.AddLine(x_2, y2, x3, y3)
                        If (sereis.UseBackColor) Then
                            g.FillPath(myBrush, gPath)
                        End If
                        g.DrawPath(MyPen, gPath)
                    Catch ex As Exception
                        L = ex.ToString
                        L = L
                    End Try

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Draws one marker at (x0, y0), with its shape chosen by Series.LineWidth and its size by
    ''' Series.MarkerSize. PrintDataSeries calls it for each plotted point, and both legend routines
    ''' call it for the two ends of each sample line.
    ''' </summary>
    Public Sub PrintMark(ByVal front As Boolean, ByVal x0 As Integer, ByVal y0 As Integer, ByVal Width As Integer, ByVal Height As Integer, ByRef Series As SeriesStyle, ByRef pe As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = pe.Graphics
        Dim D As Integer = Series.MarkerSize
        Dim MyPen As New Pen(Color.Black)
        Dim myBrush As New SolidBrush(Color.Empty)
        myBrush.Color = Series.BackColor
        ' Pen width and dash style come from resources, and the outline colour is the series
        ' LineColor.
        MyPen.Width = BinaryResources.GetFloat(0)
        MyPen.DashStyle = BinaryResources.GetInt(1)
        MyPen.Color = Series.LineColor

        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim x3 As Integer
        Dim y3 As Integer
        Dim xlist As Integer = Series.LineWidth
        Select Case xlist
            Case 0
            Case 1
                'vertical
                x1 = x0 - D / BinaryResources.GetDouble(11)
                y1 = y0 - D / BinaryResources.GetDouble(11)
                ' The background fill is drawn before the outline so the outline stays visible on
                ' top of it.
                If (Series.UseBackColor) Then g.FillRectangle(myBrush, x1, y1, D, D)
                x3 = x0 + D / BinaryResources.GetDouble(11)
                y3 = y0 + D / BinaryResources.GetDouble(11)
                g.DrawLine(MyPen, x0, y1, x0, y3)
                g.DrawLine(MyPen, x1, y0, x3, y0)
            Case 2
                x1 = x0 - D / BinaryResources.GetDouble(11)
                y1 = y0 - D / BinaryResources.GetDouble(11)
                x3 = x0 + D / BinaryResources.GetDouble(11)
                y3 = y0 + D / BinaryResources.GetDouble(11)
                If (Series.UseBackColor) Then g.FillRectangle(myBrush, x1, y1, D, D)
                g.DrawLine(MyPen, x1, y1, x3, y3)
                g.DrawLine(MyPen, x1, y3, x3, y1)
            Case 3
                x1 = x0 - D / BinaryResources.GetDouble(11)
                y1 = y0 - D / BinaryResources.GetDouble(11)
                If (Series.UseBackColor) Then g.FillRectangle(myBrush, x1, y1, D, D)
                g.DrawRectangle(MyPen, x1, y1, D, D)
            Case 4
                x1 = x0 - D / BinaryResources.GetDouble(11)
                y1 = y0 - D / BinaryResources.GetDouble(11)
                If (Series.UseBackColor) Then g.FillEllipse(myBrush, x1, y1, D, D)
                g.DrawEllipse(MyPen, x1, y1, D, D)
            Case 5
                ' The triangle's apex sits above the centre and its base below. Its three sides
                ' are added to one path so it can be filled as a single shape.
                Dim gPath As New GraphicsPath()

                'define triangle between x1, y1, etc....
                x1 = x0
                y1 = y0 - D / BinaryResources.GetDouble(11)
                x2 = x0 - D / BinaryResources.GetDouble(11)
                y2 = y0 + D / BinaryResources.GetDouble(11)
                gPath.AddLine(x1, y1, x2, y2)
                x3 = x0 + D / BinaryResources.GetDouble(11)
                y3 = y0 + D / BinaryResources.GetDouble(11)
                gPath.AddLine(x1, y1, x3, y3)
                gPath.AddLine(x2, y2, x3, y3)
                If (Series.UseBackColor) Then
                    g.FillPath(myBrush, gPath)
                End If
                g.DrawPath(MyPen, gPath)
        End Select
    End Sub

    ''' <summary>
    ''' Draws a boxed legend listing each series with a sample line, a marker at each end and its
    ''' title. When IsLogX is true, the sheet scales are recomputed as in the other routines and
    ''' stored in Sheet. Placement of the box depends only on Left, Top, Width, Height and
    ''' Sheet.SelectedIndex.
    ''' </summary>
    Public Sub PrintLegend(ByVal IsLogX As Boolean, ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Sheet As GraphSettings, ByVal series() As SeriesStyle, ByRef pe As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = pe.Graphics

        Dim L As Integer
        Dim T As Integer
        Dim X_1 As Integer
        Dim Y_1 As Integer
        Dim X_2 As Integer
        Dim MyPen As New Pen(Color.Black)
        Dim scaleX As Double = Sheet.XScale
        Dim scaleY As Double = Sheet.YScale
        Dim width2 As Integer
        Dim Height2 As Integer
        Dim myFont As New Font("Times New Roman", BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        Dim Blackcolor As New SolidBrush(Color.Black)
        Dim WHITEcolor As New SolidBrush(Color.White)
        ' m is the upper bound of the series array in the dimension given by resource index 1. The
        ' loops below list series from resource index 1 up to m inclusive.
        Dim m As Integer = series.GetUpperBound(BinaryResources.GetInt(1))

        If IsLogX = True Then
            If Sheet.ShowLegend Then
                scaleX = (Width - BinaryResources.GetInt(37)) / Math.Abs(Sheet.Xmax - Sheet.Xmin)
                Sheet.XScale = scaleX
            End If
            If Sheet.ShowTicks Then
                If Sheet.DrawCurve Then
                    scaleY = (Height - BinaryResources.GetInt(54)) / Math.Abs(Sheet.Ymax - Sheet.Ymin)
                Else
                    scaleY = (BinaryResources.GetInt(1) - (Height - BinaryResources.GetInt(54))) / Math.Abs(Sheet.Ymax - Sheet.Ymin)
                End If
                Sheet.YScale = scaleY
            End If
        Else
            scaleX = Sheet.XScale
            scaleY = Sheet.YScale
        End If

        Dim i As Integer

        ' The box width is the longest title length times a per-character width plus a fixed
        ' allowance, and never less than the starting value. The height grows by one row step per
        ' series plus padding.
        width2 = BinaryResources.GetInt(1)
        For i = BinaryResources.GetInt(1) To m
            width2 = Math.Max(width2, series(i).Title.Length * BinaryResources.GetInt(21) + BinaryResources.GetInt(174))
        Next
        Height2 = (m + BinaryResources.GetInt(0)) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)
        ' SelectedIndex 0 and 3 both place the box against the right edge at different heights.
        ' Any other value leaves L and T at 0, so the box is drawn at the page origin.
        Select Case Sheet.SelectedIndex
            Case 0
                L = Left + Width - width2 - BinaryResources.GetInt(54)
                If Sheet.DrawCurve Then
                    T = Top + BinaryResources.GetInt(290)
                Else
                    ' Without DrawCurve, the box's top is measured from Top minus Height rather
                    ' than from Top.
                    T = Top - Height + BinaryResources.GetInt(54) + BinaryResources.GetInt(21)
                End If
            Case 3
                L = Left + Width - width2 - BinaryResources.GetInt(54)
                If Sheet.DrawCurve Then
                    T = Top + Height - BinaryResources.GetInt(290) - Height2
                Else
                    T = Top - Height2 - BinaryResources.GetInt(290)
                End If
        End Select

        MyPen.Width = BinaryResources.GetFloat(2)
        ' The box is filled white first, so anything already drawn under that area is covered, and
        ' then outlined.
        g.FillRectangle(WHITEcolor, L, T, width2, Height2)
        g.DrawRectangle(MyPen, L, T, width2, Height2)
        X_1 = L + BinaryResources.GetInt(16)
        Y_1 = T + BinaryResources.GetInt(16)
        X_2 = L + BinaryResources.GetInt(71)
        ' Each row draws the sample line at mid-row height, a marker at both ends, and the title
        ' to the right, then moves down by the row step at resource index 26.
        For i = BinaryResources.GetInt(1) To m
            MyPen = series(i).LinePen
            g.DrawLine(series(i).LinePen, X_1, Y_1 + BinaryResources.GetInt(16), X_2, Y_1 + BinaryResources.GetInt(16))
            'Markstyle

            PrintMark(IsLogX, X_1, Y_1 + BinaryResources.GetInt(16), Width, Height, series(i), pe)
            PrintMark(IsLogX, X_2, Y_1 + BinaryResources.GetInt(16), Width, Height, series(i), pe)
            g.DrawString(series(i).Title, myFont, Blackcolor, X_2 + BinaryResources.GetInt(21), Y_1)
            Y_1 = Y_1 + BinaryResources.GetInt(26)
        Next
    End Sub

    ''' <summary>
    ''' Draws the same boxed legend as PrintLegend at a caller-given position: the left edge comes
    ''' from fontH and the top from Left2. The width uses different per-character and fixed sizes
    ''' and has a minimum from resource index 290.
    ''' </summary>
    Public Sub DrawLegendAtXYP(ByRef e As PrintPageEventArgs, ByVal left As Integer, ByVal top As Integer, ByRef sheet As GraphSettings, ByRef series() As SeriesStyle, ByRef fontH As Integer, ByVal Left2 As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Dim g As Graphics = e.Graphics
        Dim L As Integer
        Dim T As Integer
        Dim X_1 As Integer
        Dim Y_1 As Integer
        Dim X_2 As Integer
        Dim MyPen As New Pen(Color.Black)
        Dim myFont As New Font("Times New Roman", CSng(BinaryResources.GetFloat(5)), FontStyle.Bold)
        Dim Blackcolor As New SolidBrush(Color.Black)
        Dim WHITEcolor As New SolidBrush(Color.White)
        Dim m As Integer = series.GetUpperBound(BinaryResources.GetInt(1))

        Dim i As Integer, W As Integer, Height2 As Integer
        W = BinaryResources.GetInt(1)
        ' This loop starts at the literal index 1, so series(0) is neither measured nor listed.
        For i = 1 To m
            W = Math.Max(W, series(i).Title.Length * BinaryResources.GetInt(17) + BinaryResources.GetInt(76))
        Next
        W = Math.Max(W, BinaryResources.GetInt(290))
        Height2 = (m + BinaryResources.GetInt(0)) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)
        L = fontH
        T = Left2
        MyPen.Width = BinaryResources.GetFloat(2)
        g.FillRectangle(WHITEcolor, L, T, W, Height2)
        g.DrawRectangle(MyPen, L, T, W, Height2)
        X_1 = L + BinaryResources.GetInt(16)
        Y_1 = T + BinaryResources.GetInt(16)
        X_2 = L + BinaryResources.GetInt(71)
        For i = 1 To m
            MyPen = series(i).LinePen
            g.DrawLine(series(i).LinePen, X_1, Y_1 + BinaryResources.GetInt(16), X_2, Y_1 + BinaryResources.GetInt(16))
            'Markstyle
            PrintMark(BinaryResources.GetInt(1), X_1, Y_1 + BinaryResources.GetInt(16), Width, Height, series(i), e)
            PrintMark(BinaryResources.GetInt(1), X_2, Y_1 + BinaryResources.GetInt(16), Width, Height, series(i), e)
            g.DrawString(series(i).Title, myFont, Blackcolor, X_2 + BinaryResources.GetInt(21), Y_1)
            Y_1 = Y_1 + BinaryResources.GetInt(26)
        Next

    End Sub

    ''' <summary>
    ''' Draws the x axis for printing: the axis line, its centred title and, depending on sheet
    ''' flags, vertical grid lines, value labels at each major step and minor ticks between them.
    ''' Axis drawing happens only when ReverseXAxis is False.
    ''' </summary>
    Public Sub DrawXAxisP(ByRef e As PrintPageEventArgs, ByVal left As Double, ByVal top As Integer, ByRef sheet As GraphSettings, ByVal width As Integer, ByVal height As Integer)
        Dim g As Graphics = e.Graphics
        Dim MyPen As Pen
        Dim scaleX As Double = sheet.XScale
        Dim scaleY As Double = sheet.YScale
        Dim x_1 As Integer
        Dim y_1 As Integer
        Dim x_2 As Integer
        Dim y_2 As Integer
        Dim i As Double
        Dim j As Double
        Dim L As String
        Dim myFont As New Font("Times New Roman", BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))
        Dim Blackcolor As New SolidBrush(Color.Black)

        ' Scales are recomputed and written back into sheet under the same conditions and formulas
        ' as in PrintDataSeries on a linear axis.
        If (sheet.ShowLegend) Then
            scaleX = (width - BinaryResources.GetInt(37)) / (Math.Abs(sheet.Xmax - sheet.Xmin))
            sheet.XScale = scaleX
        End If
        If (sheet.ShowTicks) Then
            If (sheet.DrawCurve) Then
                scaleY = (height - BinaryResources.GetInt(54)) / (Math.Abs(sheet.Ymax - sheet.Ymin))
            Else
                scaleY = (BinaryResources.GetInt(1) - (height - BinaryResources.GetInt(54))) / (Math.Abs(sheet.Ymax - sheet.Ymin))
            End If
            sheet.YScale = scaleY
        End If
        MyPen = sheet.FramePen
        'Xasix
        If (sheet.ReverseXAxis = False) Then
            x_1 = left
            y_1 = top
            ' The axis spans the full x range at scaleX, starting at left, on the y coordinate
            ' top.
            x_2 = x_1 + Math.Abs(sheet.Xmax - sheet.Xmin) * scaleX
            y_2 = top
            g.DrawLine(MyPen, x_1, y_1, x_2, y_2)
            ' The title is centred by taking the axis midpoint and moving left by the label length
            ' times the resource value at index 2.
            g.DrawString(sheet.XLabel, myFont, Blackcolor, (x_1 + x_2) / BinaryResources.GetDouble(11) - sheet.XLabel.Length * BinaryResources.GetInt(2), y_1 - BinaryResources.GetInt(37))
            myFont = New Font("Times New Roman", BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))
            x_1 = left
            ' x_2 and y_2 are reused here as y coordinates. x_2 is the far end of full grid lines
            ' and y_2 the far end of short minor ticks, both measured from top using PlotWidth.
            x_2 = top + sheet.PlotWidth
            y_2 = top + sheet.PlotWidth / BinaryResources.GetDouble(11)


            ' Major steps run from Xmin to Xmax in increments of MinValue, which must be non-zero
            ' for the loop to advance. If no step lands exactly on Xmax, no label is drawn there.
            For j = sheet.Xmin To sheet.Xmax Step sheet.MinValue
                x_1 = left + (j - sheet.Xmin) * scaleX
                ' A grid line is drawn only when ShowFill is set, while a label is drawn at each
                ' major step when either ShowFill or ShowPoints is set.
                If (sheet.ShowFill) Then g.DrawLine(MyPen, x_1, y_1, x_1, x_2)
                If (sheet.ShowFill Or sheet.ShowPoints) Then
                    L = Math.Round(j, BinaryResources.GetInt(3))
                    g.DrawString(L, myFont, Blackcolor, x_1 - BinaryResources.GetInt(16), y_1 - BinaryResources.GetInt(42))
                End If

                ' Minor ticks are drawn only before the last major step. With MinValue = 10 and
                ' MaxValue = 2, the major step at j = 0 gets minor ticks at 2, 4, 6 and 8, and the
                ' tick at 10 is left to the next major step.
                If (sheet.AbsoluteLabels And j < sheet.Xmax) Then
                    For i = j + sheet.MaxValue To j + sheet.MinValue - sheet.MaxValue Step sheet.MaxValue
                        x_1 = left + (i - sheet.Xmin) * scaleX
                        g.DrawLine(MyPen, x_1, y_1, x_1, y_2)
                    Next
                End If
            Next

        End If
    End Sub

End Module
