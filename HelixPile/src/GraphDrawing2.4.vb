' Draws chart point markers, legend boxes and an X axis onto GDI+ surfaces. DrawMarkAtXY turns a
' data point into pixels from the ranges, direction flags and pixel-per-unit scales in
' GraphSettings, writes those scales back into the settings, and draws the marker and an optional
' coordinate label. DrawMark and both DrawSimpleMark overloads use the same integer shape table: 0
' draws nothing, 1 a plus, 2 an X, 3 a square, 4 a circle, 5 a triangle, each centred on the point
' and sized by the marker size. The legend routines size a white box from the series titles, then
' draw a sample line with end markers and the title for each series. DrawXAxis draws the axis,
' title and ticks, and rewrites step, range and scale fields of the shared settings, so later
' drawing with them sees the new values.
Imports System.Drawing.Drawing2D

Partial Module GraphDrawing2
    ''' <summary>
    ''' Plots one data point. Nothing is drawn unless both values lie inside the axis ranges. target
    ''' is late-bound and must expose CreateGraphics, Width and Height. The marker shape is read
    ''' from mark.LineWidth, so that property acts as the shape code here.
    ''' </summary>
    Sub DrawMarkAtXY(ByRef target As Object, ByVal originX As Integer, _
                    ByVal originY As Integer, ByRef mark As SeriesStyle, ByRef axis As GraphSettings, ByVal xValue As Double, ByVal yValue As Double)
        Dim canvas As System.Drawing.Graphics
        ' Labels and the shape block at the end draw on this Graphics, not on the one passed to
        ' DrawMark.
        canvas = target.CreateGraphics()

        Dim markSize As Integer
        markSize = mark.MarkerSize


        Dim markPen As New Pen(Color.Black)
        Dim backBrush As New SolidBrush(Color.Empty)
        backBrush.Color = mark.BackColor


        markPen.Width = 0
        markPen.DashStyle = DashStyle.Solid
        markPen.Color = mark.LineColor

        Dim x1, y1, x2, y2, x3, y3 As Integer
        ' Values 0 to 5 select a shape. There is no Case Else, so any other value draws no shape.
        Dim markType As Integer = mark.LineWidth
        Dim label As String
        Dim sptdv, sptdh As Double

        Dim dirX, dirY As Integer
        Dim startX, startY As Double

        Dim labelFont As System.Drawing.Font = New System.Drawing.Font("Times New Roman", 5, FontStyle.Regular)

        Dim markX, markY As Integer


        ' Bounds are inclusive and And evaluates all four tests. Example: with Xmin 0 and Xmax 10,
        ' xValue 10 is drawn and 10.01 is skipped.
        If (xValue <= axis.Xmax) And (xValue >= axis.Xmin) And (yValue <= axis.Ymax) And (yValue >= axis.Ymin) Then
            Try
                If axis.ShowLegend Then
                    ' Horizontal pixels per data unit: the width right of the origin, less a
                    ' 37-pixel margin, divided by the range. Example: Width 500, originX 63, range
                    ' 0..10 gives (500-63-37)/10 = 40. The value is stored in axis.XScale, which
                    ' DrawXAxis reads.
                    sptdh = ((target.Width - originX) - 37) / Math.Abs(axis.Xmax - axis.Xmin)
                    axis.XScale = sptdh
                End If
                If axis.ShowTicks Then

                    If axis.DrawCurve = True Then
                        ' With DrawCurve the scale is positive and measured downward from the
                        ' origin. Example: Height 400, originY 46, range 10 gives (400-46-54)/10 =
                        ' 30.
                        sptdv = ((target.Height - originY) - 54) / Math.Abs(axis.Ymax - axis.Ymin)
                    Else
                        ' Without DrawCurve the scale is negative whenever originY exceeds 54.
                        ' Example: originY 354 and range 10 give -(354-54)/10 = -30, so larger
                        ' values move up the screen.
                        sptdv = ((0 - (originY - 54)) / Math.Abs(axis.Ymax - axis.Ymin))
                    End If

                    axis.YScale = sptdv
                End If

                ' A reversed axis measures from Xmax with dirX -1. This keeps (xValue - startX) *
                ' dirX non-negative inside the range.
                If axis.ReverseXAxis = False Then
                    dirX = 1
                    startX = axis.Xmin
                Else
                    dirX = -1
                    startX = axis.Xmax
                End If
                ' Direction and scale sign combine as follows. Without DrawCurve: originY 354,
                ' Ymin 0, sptdv -30 and yValue 5 give 354 + 5*1*(-30) = 204. With DrawCurve:
                ' originY 46, Ymax 10, sptdv 30 and yValue 5 give 46 + (5-10)*(-1)*30 = 196.
                If axis.DrawCurve = False Then
                    dirY = 1
                    startY = axis.Ymin
                Else

                    dirY = -1
                    startY = axis.Ymax
                End If
                ' From here on, shapes are stroked with the series pen.
                markPen = mark.LinePen
                ' CInt rounds to the nearest integer, with halves going to the even neighbour.
                markX = CInt(originX + (xValue - startX) * dirX * sptdh)
                markY = CInt(originY + (yValue - startY) * dirY * sptdv)

                ' A positive shape code draws the marker through DrawMark. The Object target is
                ' converted to Graphics and written back through the ByRef parameter. If anything
                ' in this Try block throws, the exception is discarded and the remaining label
                ' steps are skipped.
                If mark.LineWidth > 0 Then
                    Dim markGraphics As Graphics = target
                    DrawMark(markGraphics, markX, markY, mark)

                    target = markGraphics
                End If
                ' With both flags set the label is "[x,y]" with 3 decimals. Data labels alone give
                ' y only, and a caption alone gives x with 2 decimals. With neither flag set, no
                ' label is drawn. Example: 1.23456 and 7 give "[1.235,7]".
                If mark.ShowCaption And mark.ShowDataLabels Then
                    markX = CInt(originX + (xValue - startX) * dirX * sptdh)
                    markY = CInt(originY + (yValue - startY) * dirY * sptdv)
                    label = "[" & Math.Round(xValue, 3) & "," & Math.Round(yValue, 3) & "]"
                    ' The text is painted with the series BackColor brush, at 42 px left of and 26
                    ' px above the point.
                    canvas.DrawString(label, labelFont, backBrush, markX - 42, markY - 26)
                ElseIf mark.ShowCaption = False And mark.ShowDataLabels Then
                    markX = CInt(originX + (xValue - startX) * dirX * sptdh)
                    markY = CInt(originY + (yValue - startY) * dirY * sptdv)
                    ' The rounded Double is converted implicitly to String.
                    label = Math.Round(yValue, 3)
                    canvas.DrawString(label, labelFont, backBrush, markX - 42, markY - 26)
                ElseIf mark.ShowCaption And mark.ShowDataLabels = False Then

                    markX = CInt(originX + (xValue - startX) * dirX * sptdh)
                    markY = CInt(originY + (yValue - startY) * dirY * sptdv)
                    label = Math.Round(xValue, 2).ToString

                    canvas.DrawString(label, labelFont, backBrush, markX - 42, markY - 26)
                End If
            Catch ex As Exception

            End Try
            ' This runs after the Try block, even when the block threw. It then uses whatever
            ' markX and markY were last assigned, which is zero if the exception came before they
            ' were computed.
            Select Case markType
                Case 0
                Case 1
                    ' Shapes are centred by half the size. Example: size 7 and markX 100 give x1 =
                    ' CInt(96.5) = 96 and x2 = CInt(103.5) = 104, because halves round to even.
                    x1 = CInt(markX - markSize / 2)
                    y1 = CInt(markY - markSize / 2)



                    ' The fill is painted before the strokes so the outline stays on top.
                    If mark.UseBackColor Then
                        canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                    End If
                    x2 = CInt(markX + markSize / 2) : y2 = CInt(markY + markSize / 2)

                    ' The plus sign is one vertical and one horizontal stroke through the centre.
                    canvas.DrawLine(markPen, markX, y1, markX, y2)
                    canvas.DrawLine(markPen, x1, markY, x2, markY)
                Case 2

                    x1 = CInt(markX - markSize / 2)
                    y1 = CInt(markY - markSize / 2)
                    x2 = CInt(markX + markSize / 2) : y2 = CInt(markY + markSize / 2)

                    If mark.UseBackColor Then
                        canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                    End If
                    ' The two diagonals of the square form an X.
                    canvas.DrawLine(markPen, x1, y1, x2, y2)
                    canvas.DrawLine(markPen, x1, y2, x2, y1)
                Case 3
                    x1 = CInt(markX - markSize / 2)
                    y1 = CInt(markY - markSize / 2)

                    If mark.UseBackColor Then
                        canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                    End If
                    canvas.DrawRectangle(markPen, x1, y1, markSize, markSize)
                Case 4
                    x1 = CInt(markX - markSize / 2)
                    y1 = CInt(markY - markSize / 2)


                    If mark.UseBackColor Then
                        canvas.FillEllipse(backBrush, x1, y1, markSize, markSize)
                    End If
                    ' The circle is inscribed in the size-by-size square at x1, y1.
                    canvas.DrawEllipse(markPen, x1, y1, markSize, markSize)
                Case 5


                    ' The triangle has its apex at top centre and its base corners at the bottom
                    ' left and right. The three sides go into one path, which is filled and then
                    ' outlined.
                    Dim trianglePath As New Drawing2D.GraphicsPath
                    x1 = markX
                    y1 = CInt(markY - markSize / 2)
                    x2 = CInt(markX - markSize / 2)
                    y2 = CInt(markY + markSize / 2)
                    Try
                        trianglePath.AddLine(x1, y1, x2, y2)
                        x3 = CInt(markX + markSize / 2)
                        y3 = CInt(markY + markSize / 2)
                        trianglePath.AddLine(x1, y1, x3, y3)
                        trianglePath.AddLine(x2, y2, x3, y3)

                        If mark.UseBackColor Then
                            canvas.FillPath(backBrush, trianglePath)
                        End If
                        canvas.DrawPath(markPen, trianglePath)
                    Catch ex As Exception
                        label = ex.ToString

                    End Try

            End Select
        End If


    End Sub
    ''' <summary>
    ''' Draws one marker centred on (x, y) on the given Graphics. The shape comes from
    ''' mark.LineWidth, the outline from LineColor, and the optional fill from BackColor.
    ''' DrawMarkAtXY and both legend routines call it.
    ''' </summary>
    Sub DrawMark(ByRef canvas As Graphics, ByVal x As Integer, _
             ByVal y As Integer, ByRef mark As SeriesStyle)

        Dim markSize As Integer
        markSize = mark.MarkerSize

        Dim markPen As New Pen(Color.Black)
        Dim backBrush As New SolidBrush(Color.Empty)
        backBrush.Color = mark.BackColor
        ' The pen width comes from the resource table, not from the series.
        markPen.Width = BinaryResources.GetFloat(0)
        markPen.DashStyle = DashStyle.Solid
        markPen.Color = mark.LineColor

        Dim x1, x2, y2, y1, x3, y3 As Integer
        Dim markType As Integer = mark.LineWidth
        Select Case markType
            Case 0
            Case 1
                ' Example: size 6 at x 50 gives x1 47 and x2 53, a 6-pixel span.
                x1 = CInt(x - markSize / 2)
                y1 = CInt(y - markSize / 2)

                If mark.UseBackColor Then
                    canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                End If
                x2 = CInt(x + markSize / 2) : y2 = CInt(y + markSize / 2)

                ' The plus sign is drawn here. With UseBackColor, the fill square above sits
                ' behind it.
                canvas.DrawLine(markPen, x, y1, x, y2)
                canvas.DrawLine(markPen, x1, y, x2, y)
            Case 2

                x1 = CInt(x - markSize / 2)
                y1 = CInt(y - markSize / 2)
                x2 = CInt(x + markSize / 2) : y2 = CInt(y + markSize / 2)

                If mark.UseBackColor Then
                    canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                End If
                ' The X is drawn corner to corner across the same bounding square.
                canvas.DrawLine(markPen, x1, y1, x2, y2)
                canvas.DrawLine(markPen, x1, y2, x2, y1)
            Case 3
                x1 = CInt(x - markSize / 2)
                y1 = CInt(y - markSize / 2)

                If mark.UseBackColor Then
                    canvas.FillRectangle(backBrush, x1, y1, markSize, markSize)
                End If
                ' The square outline is drawn after the optional fill.
                canvas.DrawRectangle(markPen, x1, y1, markSize, markSize)
            Case 4
                x1 = CInt(x - markSize / 2)
                y1 = CInt(y - markSize / 2)

                If mark.UseBackColor Then
                    canvas.FillEllipse(backBrush, x1, y1, markSize, markSize)
                End If
                ' Ellipse outline in the size-by-size box.
                canvas.DrawEllipse(markPen, x1, y1, markSize, markSize)
            Case 5

                ' Apex (x, y-size/2) and base corners (x±size/2, y+size/2).
                Dim trianglePath As New Drawing2D.GraphicsPath
                x1 = x
                y1 = CInt(y - markSize / 2)
                x2 = CInt(x - markSize / 2)
                y2 = CInt(y + markSize / 2)
                ' Exceptions from building or painting the path are caught and discarded, so the
                ' triangle is silently skipped.
                Try
                    trianglePath.AddLine(x1, y1, x2, y2)
                    x3 = CInt(x + markSize / 2)
                    y3 = CInt(y + markSize / 2)
                    trianglePath.AddLine(x1, y1, x3, y3)
                    trianglePath.AddLine(x2, y2, x3, y3)

                    If mark.UseBackColor Then
                        canvas.FillPath(backBrush, trianglePath)
                    End If
                    canvas.DrawPath(markPen, trianglePath)
                Catch ex As Exception

                    Dim s As String
                    s = ex.ToString

                End Try


        End Select


    End Sub
    ''' <summary>
    ''' Uses the same shape table as DrawMark, but the caller supplies the pen and brush.
    ''' _GraphicsPath is replaced on every call. Only the circle case adds its outline to that path,
    ''' so for other codes the caller receives an empty path.
    ''' </summary>
    Public Sub DrawSimpleMark(ByRef _g As Drawing.Graphics, ByRef x As Integer, ByRef y As Integer,
     ByRef _MarkType As Integer, ByRef _IsUseBackColor As Boolean, ByRef _MarkSize As Integer,
     ByRef _Markerper As Pen, ByRef _colorBrush As SolidBrush, ByRef _GraphicsPath As Drawing2D.GraphicsPath)
        Dim x1 As Integer
        Dim y1 As Integer
        Dim _x2 As Integer
        Dim y2 As Integer
        Dim _x3 As Integer
        Dim y3 As Integer

        Dim MrkType As Integer = _MarkType
        ' The caller's path is never reused; any earlier contents are dropped.
        _GraphicsPath = New GraphicsPath

        Select Case MrkType
            Case 0
            Case 1
                'Crose
                x1 = CInt(x - _MarkSize / 2)
                y1 = CInt(y - _MarkSize / 2)

                If _IsUseBackColor Then
                    ' The optional fill uses the caller's brush before the strokes.
                    _g.FillRectangle(_colorBrush, x1, y1, _MarkSize, _MarkSize)
                End If
                _x2 = CInt(x + _MarkSize / 2) : y2 = CInt(y + _MarkSize / 2)

                _g.DrawLine(_Markerper, x, y1, x, y2)
                _g.DrawLine(_Markerper, x1, y, _x2, y)
            Case 2

                x1 = CInt(x - _MarkSize / 2)
                y1 = CInt(y - _MarkSize / 2)
                _x2 = CInt(x + _MarkSize / 2) : y2 = CInt(y + _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillRectangle(_colorBrush, x1, y1, _MarkSize, _MarkSize)
                End If
                ' Diagonal strokes for the X shape.
                _g.DrawLine(_Markerper, x1, y1, _x2, y2)
                _g.DrawLine(_Markerper, x1, y2, _x2, y1)
            Case 3
                x1 = CInt(x - _MarkSize / 2)
                y1 = CInt(y - _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillRectangle(_colorBrush, x1, y1, _MarkSize, _MarkSize)
                End If
                _g.DrawRectangle(_Markerper, x1, y1, _MarkSize, _MarkSize)
            Case 4
                x1 = CInt(x - _MarkSize / 2)
                y1 = CInt(y - _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillEllipse(_colorBrush, x1, y1, _MarkSize, _MarkSize)
                End If
                _g.DrawEllipse(_Markerper, x1, y1, _MarkSize, _MarkSize)
                ' This is the only case that puts geometry into the returned path.
                _GraphicsPath.AddEllipse(x1, y1, _MarkSize, _MarkSize)
            Case 5

                ' The triangle is built in a local path, so it is not returned to the caller.
                Dim _GP As New Drawing2D.GraphicsPath
                x1 = x
                y1 = CInt(y - _MarkSize / 2)
                _x2 = CInt(x - _MarkSize / 2)
                y2 = CInt(y + _MarkSize / 2)
                Try
                    _GP.AddLine(x1, y1, _x2, y2)
                    _x3 = CInt(x + _MarkSize / 2)
                    y3 = CInt(y + _MarkSize / 2)
                    _GP.AddLine(x1, y1, _x3, y3)
                    _GP.AddLine(_x2, y2, _x3, y3)

                    If _IsUseBackColor Then
                        _g.FillPath(_colorBrush, _GP)
                    End If
                    _g.DrawPath(_Markerper, _GP)
                Catch ex As Exception

                    Dim s As String
                    s = ex.ToString
                End Try

        End Select


    End Sub
    ''' <summary>
    ''' Same shape table with fixed colours: an orange outline and a red fill when _IsUseBackColor
    ''' is set. The pen width comes from the resource table.
    ''' </summary>
    Public Sub DrawSimpleMark(ByRef _g As Drawing.Graphics, ByRef x As Integer, ByRef y As Integer,
                               ByRef _MarkType As Integer, ByRef _IsUseBackColor As Boolean, ByRef _MarkSize As Integer)
        Dim _Markerpen = New Pen(Color.Black)
        Dim _myBrush = New SolidBrush(Color.Empty)
        ' The Empty colour given to the constructor is overwritten here.
        _myBrush.Color = Color.Red


        _Markerpen.Width = BinaryResources.GetFloat(0)
        _Markerpen.DashStyle = DashStyle.Solid
        _Markerpen.Color = Color.Orange

        Dim _x1 As Integer
        Dim _y1 As Integer

        Dim _x2 As Integer
        Dim _y2 As Integer
        Dim _x3 As Integer
        Dim _y3 As Integer

        Dim MrkType As Integer = _MarkType

        ' Codes outside 0 to 5 draw nothing.
        Select Case MrkType
            Case 0
            Case 1
                'Crose
                _x1 = CInt(x - _MarkSize / 2)
                _y1 = CInt(y - _MarkSize / 2)

                If _IsUseBackColor Then
                    _g.FillRectangle(_myBrush, _x1, _y1, _MarkSize, _MarkSize)
                End If
                _x2 = CInt(x + _MarkSize / 2) : _y2 = CInt(y + _MarkSize / 2)

                _g.DrawLine(_Markerpen, x, _y1, x, _y2)
                _g.DrawLine(_Markerpen, _x1, y, _x2, y)
            Case 2

                _x1 = CInt(x - _MarkSize / 2)
                _y1 = CInt(y - _MarkSize / 2)
                _x2 = CInt(x + _MarkSize / 2) : _y2 = CInt(y + _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillRectangle(_myBrush, _x1, _y1, _MarkSize, _MarkSize)
                End If
                _g.DrawLine(_Markerpen, _x1, _y1, _x2, _y2)
                _g.DrawLine(_Markerpen, _x1, _y2, _x2, _y1)
            Case 3
                _x1 = CInt(x - _MarkSize / 2)
                _y1 = CInt(y - _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillRectangle(_myBrush, _x1, _y1, _MarkSize, _MarkSize)
                End If
                _g.DrawRectangle(_Markerpen, _x1, _y1, _MarkSize, _MarkSize)
            Case 4
                _x1 = CInt(x - _MarkSize / 2)
                _y1 = CInt(y - _MarkSize / 2)
                If _IsUseBackColor Then
                    _g.FillEllipse(_myBrush, _x1, _y1, _MarkSize, _MarkSize)
                End If
                _g.DrawEllipse(_Markerpen, _x1, _y1, _MarkSize, _MarkSize)
            Case 5

                Dim _GP As New Drawing2D.GraphicsPath
                ' Triangle vertices match those in DrawMark.
                _x1 = x
                _y1 = CInt(y - _MarkSize / 2)
                _x2 = CInt(x - _MarkSize / 2)
                _y2 = CInt(y + _MarkSize / 2)
                Try
                    _GP.AddLine(_x1, _y1, _x2, _y2)
                    _x3 = CInt(x + _MarkSize / 2)
                    _y3 = CInt(y + _MarkSize / 2)
                    _GP.AddLine(_x1, _y1, _x3, _y3)
                    _GP.AddLine(_x2, _y2, _x3, _y3)

                    If _IsUseBackColor Then
                        _g.FillPath(_myBrush, _GP)
                    End If
                    _g.DrawPath(_Markerpen, _GP)
                Catch ex As Exception
                    Dim s As String
                    s = ex.ToString
                End Try

        End Select
    End Sub
    ''' <summary>
    ''' Draws a legend box with one row per series. Its placement depends on axis.SelectedIndex:
    ''' only 0 and 3 are handled, and any other index leaves the box at the canvas origin (0, 0).
    ''' </summary>
    Sub DrawLegend(ByRef canvas As Graphics, ByVal originX As Integer, _
                   ByVal originY As Integer, ByRef axis As GraphSettings, ByRef marks() As SeriesStyle, _
                   ByRef plotWidth As Integer, ByRef plotHeight As Integer)

        Dim boxTop, boxLeft, lineEndX, idx, boxWidth, boxHeight, lineStartX, rowY As Integer
        Dim legendPen As Pen = New Pen(Color.Black)
        Dim legendFont As System.Drawing.Font = New System.Drawing.Font("Times New Roman", BinaryResources.GetFloat(5), FontStyle.Regular)

        Dim textBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim fillBrush As SolidBrush = New SolidBrush(Color.White)

        ' An empty array gives -1. Both loops are then skipped, and the box is only the padding
        ' height at the minimum width.
        Dim upper As Integer = marks.GetUpperBound(0)
        boxWidth = 1

        For idx = 0 To upper
            ' Width grows with the longest title: its character count times a per-character
            ' factor, plus padding.
            boxWidth = Math.Max(boxWidth, (marks(idx).Title.Length() * BinaryResources.GetInt(21) + BinaryResources.GetInt(76)))
        Next
        ' A resource-defined minimum width applies even when the titles are short.
        boxWidth = Math.Max(boxWidth, BinaryResources.GetInt(290))

        ':prüft bei der Legendenzeichnung ob sich ein String auch in der Legendenbox befindet

        boxHeight = (upper + 1) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)

        ' Index 0 anchors the box to the right edge of the plot and below the origin. Index 3 uses
        ' the same right anchor but places the box above it.
        Select Case axis.SelectedIndex
            Case 0
                boxLeft = originX + plotWidth - boxWidth - BinaryResources.GetInt(54)
                If axis.DrawCurve = True Then
                    boxTop = originY + BinaryResources.GetInt(290)
                Else
                    ' originY + (plotHeight - originY) reduces to plotHeight, plus the padding.
                    boxTop = originY + (plotHeight - originY) + BinaryResources.GetInt(21)
                End If
            Case 3
                boxLeft = originX + plotWidth - boxWidth - BinaryResources.GetInt(54)
                If axis.DrawCurve = True Then
                    boxTop = originY + plotHeight - BinaryResources.GetInt(290) - boxHeight
                Else
                    ' Without DrawCurve the box ends one padding step above originY.
                    boxTop = originY - boxHeight - BinaryResources.GetInt(21)
                End If
        End Select
        legendPen.Width = 2
        ' White fill first, then a 2-pixel black frame.
        canvas.FillRectangle(fillBrush, boxLeft, boxTop, boxWidth, boxHeight)
        canvas.DrawRectangle(legendPen, boxLeft, boxTop, boxWidth, boxHeight)

        ' Each row's sample line runs from lineStartX to lineEndX, a fixed offset below rowY. Its
        ' title starts right of lineEndX.
        lineStartX = boxLeft + BinaryResources.GetInt(16) : rowY = boxTop + BinaryResources.GetInt(16)
        lineEndX = boxLeft + BinaryResources.GetInt(71)
        For idx = 0 To upper
            legendPen = marks(idx).LinePen
            ' The sample line uses the series pen, so it matches the plotted curve.
            canvas.DrawLine(marks(idx).LinePen, lineStartX, rowY + BinaryResources.GetInt(16), lineEndX, rowY + BinaryResources.GetInt(16))
            ' The same marker is drawn at both ends of the sample line.
            DrawMark(canvas, lineStartX, rowY + BinaryResources.GetInt(16), marks(idx))
            DrawMark(canvas, lineEndX, rowY + BinaryResources.GetInt(16), marks(idx))
            canvas.DrawString(marks(idx).Title, legendFont, textBrush, lineEndX + BinaryResources.GetInt(21), rowY)
            ' Rows advance by the same step used for boxHeight, so every row fits inside the box.
            rowY = rowY + BinaryResources.GetInt(26)
        Next
        ':zeichnet die Legendenbox
    End Sub
    ''' <summary>
    ''' Lays out the legend like DrawLegend, but its top-left corner is legendX, legendY. The
    ''' per-character width factor uses resource 17 instead of 21.
    ''' </summary>
    Sub DrawLegendAtXY(ByRef canvas As Graphics, ByVal originX As Integer, _
                   ByVal originY As Integer, ByRef axis As GraphSettings, ByRef marks() As SeriesStyle, _
                   ByRef legendX As Integer, ByVal legendY As Integer)
        Dim boxLeft, boxTop, lineStartX, idx, lineEndX, rowY, boxHeight, boxWidth As Integer
        Dim legendPen As Pen = New Pen(Color.Black)
        Dim legendFont As System.Drawing.Font = New System.Drawing.Font("Times New Roman", BinaryResources.GetFloat(5), FontStyle.Regular)

        Dim textBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim fillBrush As SolidBrush = New SolidBrush(Color.White)

        Dim upper As Integer = marks.GetUpperBound(0)
        boxWidth = 1

        For idx = 0 To upper
            ' Width uses the longest title, then the minimum below.
            boxWidth = Math.Max(boxWidth, (marks(idx).Title.Length() * BinaryResources.GetInt(17) + BinaryResources.GetInt(76)))
        Next
        boxWidth = Math.Max(boxWidth, BinaryResources.GetInt(290))

        ':prüft bei der Legendenzeichnung ob sich ein String auch in der Legendenbox befindet

        boxHeight = (upper + 1) * BinaryResources.GetInt(26) + BinaryResources.GetInt(21)
        ' Caller coordinates are used as given, with no clipping to the plot.
        boxLeft = legendX
        boxTop = legendY
        legendPen.Width = 2

        canvas.FillRectangle(fillBrush, boxLeft, boxTop, boxWidth, boxHeight)
        canvas.DrawRectangle(legendPen, boxLeft, boxTop, boxWidth, boxHeight)

        lineStartX = boxLeft + BinaryResources.GetInt(16) : rowY = boxTop + BinaryResources.GetInt(16)
        lineEndX = boxLeft + BinaryResources.GetInt(71)
        ' Row drawing matches DrawLegend.
        For idx = 0 To upper
            legendPen = marks(idx).LinePen
            canvas.DrawLine(marks(idx).LinePen, lineStartX, rowY + BinaryResources.GetInt(16), lineEndX, rowY + BinaryResources.GetInt(16))
            DrawMark(canvas, lineStartX, rowY + BinaryResources.GetInt(16), marks(idx))
            DrawMark(canvas, lineEndX, rowY + BinaryResources.GetInt(16), marks(idx))
            canvas.DrawString(marks(idx).Title, legendFont, textBrush, lineEndX + BinaryResources.GetInt(21), rowY)
            rowY = rowY + BinaryResources.GetInt(26)
        Next
        ':zeichnet die Legendenbox
    End Sub
    ''' <summary>
    ''' Draws the X axis only when ReverseXAxis is false; otherwise it returns without drawing.
    ''' axis.MinValue serves as the major tick step and axis.MaxValue as the minor step. Both, and
    ''' Xmax and XScale, may be rewritten in the shared settings.
    ''' </summary>
    Sub DrawXAxis(ByRef canvas As Graphics, ByVal originX As Double, _
                      ByVal originY As Integer, ByRef axis As GraphSettings, ByRef titleFont As System.Drawing.Font, ByRef tickFont As System.Drawing.Font)
        Dim stepPixels, counter As Integer
        Dim tickX As Integer, tickEndY As Integer, minorTickEndY As Integer

        Dim scaleX As Double = axis.XScale
        Dim axisStartX, axisEndX, axisY, axisEndY As Integer
        Dim tickValue, minorValue As Double
        Dim textBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.Black)
        Dim axisPen As Pen = axis.FramePen

        If axis.ReverseXAxis = False Then
            axisStartX = CInt(originX)
            axisY = originY

            ' Axis length is the range times pixels per unit. Example: originX 63, range 10,
            ' XScale 40 gives axisEndX 463.
            axisEndX = CInt(axisStartX + Math.Abs(axis.Xmax - axis.Xmin) * scaleX)
            axisEndY = originY

            canvas.DrawLine(axisPen, axisStartX, axisY, axisEndX, axisEndY)
            Dim stringXTitle As String
            '------------------------------------------------------DrawSringXtitle
            ' Measure string. 
            Dim lengthX As Integer = axisEndX - axisStartX
            Dim widthX As Integer
            Dim heightX As Integer
            Try
                ' The title is measured with tickFont but drawn with titleFont. If it is wider
                ' than the axis, each space becomes a line break.
                widthX = canvas.MeasureString(axis.XLabel, tickFont).Width
                heightX = canvas.MeasureString(axis.XLabel, tickFont).Height
                If widthX > lengthX Then
                    Try
                        stringXTitle = axis.XLabel

                        stringXTitle = stringXTitle.Replace(" ", vbCrLf)
                        ' The title is centred on the axis midpoint: midpoint minus half the
                        ' measured title width.
                        canvas.DrawString(stringXTitle, titleFont, textBrush, ((axisStartX + axisEndX) / 2) - canvas.MeasureString(stringXTitle, titleFont).Width / 2, axisY - heightX * 5)

                    Catch
                    End Try
                Else
                    ' A single-line title is placed at a resource-defined multiple of the text
                    ' height relative to the axis.
                    canvas.DrawString(axis.XLabel, titleFont, textBrush, ((axisStartX + axisEndX) / 2) - canvas.MeasureString(axis.XLabel, titleFont).Width / 2, axisEndY - heightX * BinaryResources.GetDouble(706))
                End If

            Catch
            End Try


            ':Zeichnet den Titelpunkt der x-Axe(Die Mitte)
            tickX = CInt(originX)
            ' Major ticks end at originY + PlotWidth and minor ticks at half that distance.
            tickEndY = originY + axis.PlotWidth
            minorTickEndY = CInt(originY + axis.PlotWidth / 2)
            ' The wider of the Xmin and Xmax labels sets the minimum pixel spacing between major
            ' ticks.
            Dim lengthX_ As Integer = canvas.MeasureString(axis.Xmin.ToString(), tickFont).Width
            Dim lengthX_1 As Integer = canvas.MeasureString(axis.Xmax.ToString(), tickFont).Width

            Dim lengthXMax_ As Integer = Math.Max(lengthX_, lengthX_1)
            stepPixels = CInt(Math.Abs(axis.MinValue * scaleX))
            ':Die Pixelanzahl der Strecke von einer Limitierungs bis zur nächstgelegenen Limitierungs

            counter = 0
            ' Both steps double until the major step is at least as wide as a label, with at most
            ' three doublings (a factor of 8). Example: step 0.5 at scale 40 gives 20 px; with a
            ' 50-px label it becomes 40 px, then 80 px, leaving step 2.
            Do While lengthXMax_ > stepPixels
                stepPixels = stepPixels * 2
                axis.MinValue *= 2
                axis.MaxValue *= 2
                counter += 1
                If counter >= 3 Then
                    Exit Do
                End If
            Loop
            ' Xmax grows by the fractional part of range/step, times the step. Example: range
            ' 0..10 with step 4 gives (2.5-2)*4 = 2, so Xmax becomes 12. This runs on every call.
            axis.Xmax = (Math.Abs((axis.Xmax - axis.Xmin) / axis.MinValue) - Int((axis.Xmax - axis.Xmin) / axis.MinValue)) * axis.MinValue + axis.Xmax
            If counter > 0 Then
                ' After doubling, the scale is refit so the new range fills the original axis
                ' pixel length. A custom position moves to the pixel of data value |Xmin|.
                axis.XScale = lengthX / (axis.Xmax - axis.Xmin)
                If axis.HasCustomPosition = True Then
                    axis.CustomPosition.X = CInt(originX + Math.Abs(axis.Xmin) * axis.XScale)
                End If
                scaleX = axis.XScale
            End If

            ' The loop walks major ticks from Xmin by the major step. tickX keeps the last
            ' position drawn.
            For tickValue = axis.Xmin To axis.Xmax Step axis.MinValue
                ':zeichnet die Limitierungsstriche(unterhalb der X-Axe)
                tickX = CInt(originX + (tickValue - axis.Xmin) * scaleX)
                ' ShowFill draws major tick lines from the axis down to tickEndY.
                If axis.ShowFill = True Then
                    canvas.DrawLine(axisPen, tickX, axisEndY, tickX, tickEndY)
                End If


                ':Ermittelt ein Gitter auf der x-Achse
                If (axis.ShowFill = True) Or (axis.ShowPoints = True) Then
                    ' Labels show the value rounded to 2 decimals, offset by resource factors of
                    ' the text size.
                    stringXTitle = System.Math.Round(tickValue, 2)
                    Dim sizeTitle As SizeF
                    sizeTitle = canvas.MeasureString(stringXTitle, tickFont)
                    '"-------------------------------------------------------draw Bhohle Ticks of Xlable
                    canvas.DrawString(stringXTitle, tickFont, textBrush, tickX - BinaryResources.GetDouble(17) * sizeTitle.Width, axisEndY - sizeTitle.Height * BinaryResources.GetDouble(50))
                End If

                ' Minor ticks fill the gaps between majors, except after the last one. The loop
                ' starts one minor step past the tick and stops one minor step before the next, so
                ' majors are not redrawn. Example: major 2, minor 0.5 gives +0.5, +1.0, +1.5.
                If axis.AbsoluteLabels And tickValue < axis.Xmax Then
                    For minorValue = tickValue + axis.MaxValue To tickValue + axis.MinValue - axis.MaxValue Step axis.MaxValue
                        tickX = CInt(originX + (minorValue - axis.Xmin) * scaleX)
                        canvas.DrawLine(axisPen, tickX, axisEndY, tickX, minorTickEndY)
                    Next
                    ':Zeichnen die Sublimitierung(wenn vorhanden) über der X-Achse
                End If
            Next

            ' The axis line is redrawn up to the last tick position reached.
            canvas.DrawLine(axisPen, axisStartX, axisEndY, tickX, axisEndY)
            ':zeichnet die X-Axe mit der entsprechenen Breite
        End If
    End Sub
End Module
