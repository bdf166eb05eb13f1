Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Module FlowBoundaryHelpers
    ' The font of the grid values and shade scales, as the twins in MODwater draw them (Arial, 8 for the grid points).
    Private Const HillsRegular As String = "Arial"
    ''' <summary>
    ''' Only the grid point labels use this size; the shade scales take theirs from floatFontWidth
    ''' or FontMeasure.
    ''' </summary>
    Private Const GridfontSize As Single = 8
#Region "NEW NO CHANGE COLOR PEN"
    ''' <summary>
    ''' Marks one node of the flow grid with a small orange-red X and writes the value V beside it
    ''' in yellow. The node's world X and Y are mapped to pixels with ci and cj as the pixel origin
    ''' of the plot. The same mapping is used again in Draw_GridShade, so both layers line up.
    ''' </summary>
    Public Sub DrawGroundWaterGrid_Point(ByRef g As Drawing.Graphics, ByRef cc As FlowNode, ByRef scale As GraphDrawing2.GraphSettings, hmode As ProjectInfoHelper.ProjectInfo2, ByVal ci As Integer, ByVal cj As Integer, ByVal V As Double, ByVal decimalpoint As Integer)
        Dim xx, yy As Single, _PenColor As Color
        _PenColor = Color.OrangeRed
        Dim pc As New Pen(_PenColor)
        Dim brush As New SolidBrush(Color.Red)


        Dim _H_Scale As Double = scale.XScale
        Dim _V_Scale As Double = scale.YScale
        Dim HMode_ As Integer
        Dim X_Getmin_ As Double

        Dim font2 As Font = New Font(HillsRegular, GridfontSize, FontStyle.Regular)
        ' With a reversed X axis, distances are measured from Xmax and the sign is flipped, so
        ' larger X values move left on screen.
        If Not scale.ReverseXAxis Then
            HMode_ = 1
            X_Getmin_ = scale.Xmin
        Else
            HMode_ = -1
            X_Getmin_ = scale.Xmax
        End If

        Dim remove_exceedValue As Double = scale.DrawCurve

        pc.Width = 1
        Dim xi, yj As Integer

        ' The Double result is rounded to the nearest integer when it is assigned. For example, ci
        ' 100, XScale 10, Xmin 0 and cc.X 5 give xi 150. With the axis reversed and Xmax 20, the
        ' same node gives 100 + (5 - 20) * -1 * 10 = 250.
        xi = ci + (cc.X - X_Getmin_) * HMode_ * _H_Scale
        ' Screen Y grows downward, so Ymax maps to cj and lower world Y values land further down.
        yj = cj + (scale.Ymax - cc.Y) * _V_Scale

        ' These two diagonals, each 4 pixels across, form the X centred on the node.
        g.DrawLine(pc, xi - 2, yj - 2, xi + 2, yj + 2)
        g.DrawLine(pc, xi - 2, yj + 2, xi + 2, yj - 2)
        xx = xi + 2
        yy = yj + 2
        ' The brush is created red but switched to yellow before its only use, so the label is
        ' drawn yellow.
        brush.Color = Color.Yellow
        ' The rounded Double becomes text through an implicit conversion that follows the current
        ' culture. For example, V 12.3456 with decimalpoint 2 prints 12.35. Math.Round throws for
        ' a decimalpoint outside 0 to 15.
        g.DrawString(Math.Round(V, decimalpoint), font2, brush, xx, yy)

    End Sub
    ''' <summary>
    ''' Fills the part of one closed cell polygon whose interpolated value lies between
    ''' minOfSetPoints and maxOfSetPoints. _xArray, _yArray and _ValueArray give the vertices in
    ''' order. Each edge, including the closing edge from the last vertex back to the first, adds
    ''' exactly two points. Each point is either a vertex that lies inside the band or the crossing
    ''' found by GeometryHelpers.Find_InterValPoint at the min or max level. The collected points
    ''' are then joined into a path and filled with _PenColor.
    ''' </summary>
    Public Sub Draw_GridShade(ByRef g As Drawing.Graphics, ByRef minOfSetPoints As Double, ByRef maxOfSetPoints As Double, ByRef _xArray() As Double, _
                              ByRef _yArray() As Double, ByRef _ValueArray() As Double, _
                              ByVal _Xc As Integer, ByVal _Yc As Integer, _
                              ByRef _GridScale As GraphDrawing2.GraphSettings, _
                              ByRef _PenColor As Color)

        'sub này vẽ 1 overlap number
        Dim TransCoor As Double
        Dim MinOfSet, MaxOfSet As Double
        Dim MinOfSet2, MaxOfSet2 As Double
        ' numOfPoint is the upper bound, so there are numOfPoint + 1 vertices and as many edges.
        ' At two points per edge that is 2 * numOfPoint + 2 points, which fits indices 0 to 2 *
        ' numOfPoint + 1.
        Dim numOfPoint As Integer = _xArray.GetUpperBound(0) ' đây là index lớn nhất
        Dim gridPoly(0 To numOfPoint * 2 + 1) As Double
        Dim gridPoly_X(0 To numOfPoint * 2 + 1) As Double
        Dim gridPoly_Y(0 To numOfPoint * 2 + 1) As Double

        '________________________________________SHOW SHADE - 
        MinOfSet = Math.Min(minOfSetPoints, maxOfSetPoints)
        ' The ordered MinOfSet and MaxOfSet are used only in the both-inside tests. The crossing
        ' branches use the raw arguments, so those branches assume minOfSetPoints is not greater
        ' than maxOfSetPoints.
        MaxOfSet = Math.Max(minOfSetPoints, maxOfSetPoints)
        ' i2 is the index of the last point written. Starting it at -1 makes the first pair land
        ' at 0 and 1, and after all edges i2 + 1 is the point count.
        Dim i2 As Integer = -1
        Dim Value1, Value2 As Double

        Dim DrawBrush As SolidBrush
        ' These reads are overwritten inside the loop, but they still need at least two entries in
        ' _ValueArray. With fewer, an IndexOutOfRangeException is thrown.
        Value1 = _ValueArray(0)
        Value2 = _ValueArray(1)
        Dim Xmin_shade, Xmax_shade As Integer
        Dim Ymin_shade, Ymax_shade As Integer

        ' This loop covers the edges between consecutive vertices. The closing edge from the last
        ' vertex to vertex 0 is handled after it.
        Dim i3 As Integer = numOfPoint - 1 'Index cuối cùng của mảng nhỏ hơn
        For i4 = 0 To i3    'i4 biến chạy duyệt trong array nhỏ hơn
            Dim i5 As Integer

            i5 = i4 + 1 'index kế
            Value1 = _ValueArray(i4)
            Value2 = _ValueArray(i5)

            ' An edge whose ends are both strictly below min or both strictly above max adds
            ' nothing, since no part of it lies in the band.
            If Not ((Value1 < minOfSetPoints And Value2 < minOfSetPoints) Or (Value1 > maxOfSetPoints And Value2 > maxOfSetPoints)) Then
                ' When both ends are inside, both vertices are kept. A vertex shared with the next
                ' edge is therefore written twice, which only adds a zero-length segment to the
                ' path.
                If (Value1 >= MinOfSet) And (Value1 <= MaxOfSet) And (Value2 >= MinOfSet) And (Value2 <= MaxOfSet) Then

                    gridPoly_X(i2 + 1) = _xArray(i4)
                    gridPoly_Y(i2 + 1) = _yArray(i4)
                    gridPoly_X(i2 + 2) = _xArray(i5)
                    gridPoly_Y(i2 + 2) = _yArray(i5)
                    i2 = i2 + 2

                ElseIf (Value1 <= minOfSetPoints) And (Value2 >= minOfSetPoints) And (Value2 <= maxOfSetPoints) Then

                    ' The edge enters the band from below: the min-level crossing comes first,
                    ' then the inside end vertex.
                    GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                    gridPoly_X(i2 + 2) = _xArray(i5)
                    gridPoly_Y(i2 + 2) = _yArray(i5)
                    i2 = i2 + 2
                ElseIf (Value1 <= minOfSetPoints) And (Value2 >= maxOfSetPoints) Then

                    ' The edge passes through the whole band upward and gives two crossings, min
                    ' first and then max. For example, with min 4, max 10, Value1 2 and Value2 12,
                    ' this branch is taken.
                    GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                    GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))
                    i2 = i2 + 2
                ElseIf Value1 > maxOfSetPoints And Value2 <= minOfSetPoints Then

                    ' This is the downward pass through the band, so the max crossing is written
                    ' before the min crossing to keep the points in edge order.
                    GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                    GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))
                    i2 = i2 + 2

                ElseIf (Value1 >= minOfSetPoints) And (Value1 <= maxOfSetPoints) And (Value2 < minOfSetPoints) Then
                    '3) 1 nằm giữa giá trị trong khi 2 năm dưới Min
                    gridPoly_X(i2 + 1) = _xArray(i4)
                    gridPoly_Y(i2 + 1) = _yArray(i4)
                    ' The min crossing goes second, after the inside start vertex, so the outline
                    ' keeps following the edge direction.
                    GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))

                    i2 = i2 + 2
                ElseIf (Value1 >= minOfSetPoints) And (Value1 <= maxOfSetPoints) And (Value2 > maxOfSetPoints) Then
                    '4) 1 năm giữa giá trị còn 2 nằm trên MaX
                    gridPoly_X(i2 + 1) = _xArray(i4)
                    gridPoly_Y(i2 + 1) = _yArray(i4)
                    ' The edge leaves through the top: the inside start vertex is followed by the
                    ' max-level crossing.
                    GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))
                    i2 = i2 + 2
                ElseIf (Value1 > maxOfSetPoints) And (Value2 >= minOfSetPoints) And (Value2 <= maxOfSetPoints) Then

                    ' The edge enters from above: the max-level crossing is followed by the inside
                    ' end vertex.
                    GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i4), _yArray(i4), _ValueArray(i4), _xArray(i5), _yArray(i5), _ValueArray(i5), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                    gridPoly_X(i2 + 2) = _xArray(i5)
                    gridPoly_Y(i2 + 2) = _yArray(i5)
                    i2 = i2 + 2
                End If
            End If

        Next i4

        Dim i6, i7 As Integer
        i6 = numOfPoint
        i7 = 0

        ' This is the closing edge, from the last vertex (i6) back to vertex 0 (i7).
        Value1 = _ValueArray(i6)
        Value2 = _ValueArray(i7)
        ' This skip test uses <= and >=, while the loop above uses < and >. So a closing edge
        ' whose ends both sit exactly on a limit is skipped here. For example, with both values
        ' equal to min, the same edge inside the loop would keep both vertices.
        If Not ((Value1 <= minOfSetPoints And Value2 <= minOfSetPoints) Or (Value1 >= maxOfSetPoints And Value2 >= maxOfSetPoints)) Then  'Nếu 2 value nằm replace 2 phía thì ko thểm vào
            'VÒNG CUỐI CÙNG KO DEQUY ROUND CLOCKWISE TO DISPLAY SHADE
            If (Value1 >= MinOfSet) And (Value1 <= MaxOfSet) And (Value2 >= MinOfSet) And (Value2 <= MaxOfSet) Then

                gridPoly_X(i2 + 1) = _xArray(i6)
                gridPoly_Y(i2 + 1) = _yArray(i6)
                gridPoly_X(i2 + 2) = _xArray(i7)
                gridPoly_Y(i2 + 2) = _yArray(i7)
                i2 = i2 + 2

            ElseIf (Value1 <= minOfSetPoints) And (Value2 >= minOfSetPoints) And (Value2 <= maxOfSetPoints) Then

                GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                gridPoly_X(i2 + 2) = _xArray(i7)
                gridPoly_Y(i2 + 2) = _yArray(i7)
                i2 = i2 + 2

            ElseIf (Value1 <= minOfSetPoints) And (Value2 >= maxOfSetPoints) Then

                GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))

                i2 = i2 + 2

            ElseIf Value1 > maxOfSetPoints And Value2 <= minOfSetPoints Then

                GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))
                i2 = i2 + 2

            ElseIf (Value1 >= minOfSetPoints) And (Value1 <= maxOfSetPoints) And (Value2 < minOfSetPoints) Then

                gridPoly_X(i2 + 1) = _xArray(i6)
                gridPoly_Y(i2 + 1) = _yArray(i6)
                GeometryHelpers.Find_InterValPoint(minOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))

                i2 = i2 + 2

            ElseIf (Value1 >= minOfSetPoints) And (Value1 <= maxOfSetPoints) And (Value2 > maxOfSetPoints) Then

                gridPoly_X(i2 + 1) = _xArray(i6)
                gridPoly_Y(i2 + 1) = _yArray(i6)
                GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 2), gridPoly_Y(i2 + 2))
                i2 = i2 + 2
            ElseIf (Value1 > maxOfSetPoints) And (Value2 >= minOfSetPoints) And (Value2 <= maxOfSetPoints) Then

                GeometryHelpers.Find_InterValPoint(maxOfSetPoints, _xArray(i6), _yArray(i6), _ValueArray(i6), _xArray(i7), _yArray(i7), _ValueArray(i7), gridPoly_X(i2 + 1), gridPoly_Y(i2 + 1))
                gridPoly_X(i2 + 2) = _xArray(i7)
                gridPoly_Y(i2 + 2) = _yArray(i7)
                i2 = i2 + 2
            End If
        End If


        ' Filling needs at least two points, which means i2 of 1 or more. The inner check at i2 >=
        ' 1 repeats the same condition.
        If i2 > 0 Then
            Dim DrawBrush1 As SolidBrush
            DrawBrush1 = New SolidBrush(Color.Blue)
            Dim pcShade As New Pen(Color.Orange)

            pcShade.Width = 1

            Dim Hmode_ As Integer
            Dim Xmin_ As Double
            Dim Xmax_ As Double
            Dim Ymin_ As Double
            Dim Ymax_ As Double
            Dim Backtuong_ As Double


            Dim LX, LY As Double
            Dim hypo As Integer


            LX = _GridScale.XScale
            LY = _GridScale.YScale

            If Not _GridScale.ReverseXAxis Then
                Hmode_ = 1
                Xmin_ = _GridScale.Xmin
            Else
                Hmode_ = -1
                Xmin_ = _GridScale.Xmax
            End If
            Backtuong_ = _GridScale.DrawCurve


            Dim J1 As Integer
            Dim X_Start_pixel, Y_Start_pixel As Integer
            Dim X_Screen_Pixel_1, Y_Screen_Pixel_1 As Integer
            Dim X_Screen_Pixel_2, Y_Screen_Pixel_2 As Integer
            Dim _GraphicsPath As GraphicsPath = New GraphicsPath()
            ' The fill colour is the caller's _PenColor. The blue set when the brush was created
            ' is replaced before any drawing.
            DrawBrush1.Color = _PenColor
            pcShade.Color = Color.Pink
            If i2 >= 1 Then
                Dim ii As Integer
                ' The points are mapped to pixels as in DrawGroundWaterGrid_Point, with _Xc and
                ' _Yc as the origin.
                X_Start_pixel = _Xc + (gridPoly_X(0) - Xmin_) * Hmode_ * LX
                Y_Start_pixel = _Yc + (_GridScale.Ymax - gridPoly_Y(0)) * LY
                ' Each point is joined to the one before it. The consecutive AddLine calls build a
                ' single figure in the path.
                For ii = 1 To i2
                    X_Screen_Pixel_1 = _Xc + (gridPoly_X(ii) - Xmin_) * Hmode_ * LX
                    Y_Screen_Pixel_1 = _Yc + (_GridScale.Ymax - gridPoly_Y(ii)) * LY
                    _GraphicsPath.AddLine(X_Start_pixel, Y_Start_pixel, X_Screen_Pixel_1, Y_Screen_Pixel_1)
                    X_Start_pixel = X_Screen_Pixel_1
                    Y_Start_pixel = Y_Screen_Pixel_1
                Next

                ' This adds the segment from the last point back to the first. FillPath then fills
                ' with the path's default alternate fill mode, so parts that overlap themselves
                ' can be left unfilled.
                X_Start_pixel = _Xc + (gridPoly_X(i2) - Xmin_) * Hmode_ * LX
                Y_Start_pixel = _Yc + (_GridScale.Ymax - gridPoly_Y(i2)) * LY
                X_Screen_Pixel_1 = _Xc + (gridPoly_X(0) - Xmin_) * Hmode_ * LX
                Y_Screen_Pixel_1 = _Yc + (_GridScale.Ymax - gridPoly_Y(0)) * LY
                _GraphicsPath.AddLine(X_Start_pixel, Y_Start_pixel, X_Screen_Pixel_1, Y_Screen_Pixel_1)  'Vẽ cho xong đoan thằng cuối cung
                g.FillPath(DrawBrush1, _GraphicsPath)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws a vertical colour legend of drawingStep bands stacked down from Yc. Band colours step
    ''' evenly from (R1, G1, B1) toward (R2, G2, B2), and the bands are labelled with their starting
    ''' values. maxRange is written at the bottom and MeasureString above the bar. Any exception
    ''' ends the drawing silently through the Try.
    ''' </summary>
    Public Sub DrawShadeMeasure(ByRef g As Drawing.Graphics, ByRef Xc As Integer, ByRef Yc As Integer, ByRef _Width As Integer, ByRef _Height As Integer, ByRef minRange As Double, ByRef maxRange As Double, ByRef drawingStep As Integer, ByRef MeasureString As String, ByRef floatFontWidth As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer)


        Dim myPen As Pen
        Dim myBrush As SolidBrush
        myPen = New Pen(Drawing.Color.Black)
        myBrush = New SolidBrush(Drawing.Color.Red)
        Dim font2 As Font = New Font(HillsRegular, floatFontWidth)
        Dim B As SolidBrush
        B = New SolidBrush(Drawing.Color.Black)

        myBrush.Color = Color.FromArgb(R1, G1, B1)
        Dim yvalue As String
        Dim NumOfCods, sXc As Integer
        Dim spaceY As Integer
        Dim SubX, SubY As Integer
        Dim Ycount As Integer
        Dim Xm, Y4 As Integer
        Dim NumOfTempborders As Integer
        Dim ygrid As Double
        Dim ArraySteps As Double
        Dim deltaR, deltaG, deltaB As Double
        Dim R_, G_, B_ As Integer
        Dim DeHeight As Integer
        ' This Double division does not throw when drawingStep is 0. Inside the Try, CInt(_Height
        ' / 0) then overflows, so nothing is drawn.
        ArraySteps = (maxRange - minRange) / drawingStep
        Try
            NumOfCods = drawingStep
            Xm = Xc
            SubX = _Width
            ' Y4 is the X position of the labels, 16 pixels to the right of the bar.
            Y4 = Xm + _Width + 16
            ' The colour steps never reach the end colour. For example, R1 0, R2 255 and 5 steps
            ' give deltaR 51 and bands of red 0, 51, 102, 153 and 204.
            deltaR = (R2 - R1) / NumOfCods
            deltaG = (G2 - G1) / NumOfCods
            deltaB = (B2 - B1) / NumOfCods
            ' The band height is rounded, so the stacked bands can be shorter or taller than
            ' _Height. For example, height 200 with 8 steps gives 25 pixels per band.
            spaceY = CInt(_Height / NumOfCods)
            NumOfTempborders = 1
            ' Thin bands are labelled only every NumOfTempborders bands. For example, spaceY 25
            ' gives CInt(3.84) = 4, so every 4th band is labelled, while spaceY 5 gives min(11,
            ' 19.2) = 11.
            If spaceY < 26 Then
                NumOfTempborders = CInt(Math.Min(11, 96 / spaceY))
            End If
            ' Starting one below the interval makes band 0 labelled, and every NumOfTempborders-th
            ' band after it.
            Ycount = NumOfTempborders - 1
            For i3 = 0 To NumOfCods - 1

                R_ = CInt(R1 + deltaR * i3)
                G_ = CInt(G1 + deltaG * i3)
                B_ = CInt(B1 + deltaB * i3)
                ' Color.FromArgb throws for a component outside 0 to 255. Interpolated values stay
                ' in range only if both end colours are in range.
                myBrush.Color = Color.FromArgb(R_, G_, B_)
                sXc = Yc + spaceY * i3
                g.FillRectangle(myBrush, Xm, sXc, SubX, spaceY)
                g.DrawRectangle(myPen, Xm, sXc, SubX, spaceY)
                ' This is the value at the top edge of band i3, rounded to two decimals.
                yvalue = Math.Round(minRange + (i3 * ArraySteps), 2)

                Ycount = Ycount + 1

                If Ycount = NumOfTempborders Then
                    ' The label sits 16 pixels above the band's top edge, beside a 16-pixel tick
                    ' drawn from the bar's right edge.
                    g.DrawString(yvalue, font2, B, Y4, sXc - 16)
                    g.DrawLine(myPen, Xm + _Width, sXc, Xm + _Width + 16, sXc)
                    Ycount = 0
                End If
            Next i3
            ' The maxRange label is placed from _Height, not from the bottom of the last drawn
            ' band.
            yvalue = Math.Round(maxRange, 2)
            g.DrawString(yvalue, font2, B, Y4, Yc + _Height - 16)
            ' The title is placed 42 pixels above the bar and 16 pixels to its left.
            g.DrawString(MeasureString, font2, B, Xc - 16, Yc - 42)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Works like DrawShadeMeasure, except that bands whose rounded start value is at or below
    ''' LowLimit are recoloured. Their colour comes from GeometryHelpers.Find_VALinBetweenX, with
    ''' minRange paired with ColorLowLimit and LowLimit paired with ColorMaxLimit, one channel at a
    ''' time.
    ''' </summary>
    Public Sub DrawShadeMeasureWithLowerLimit(ByRef g As Drawing.Graphics, ByRef Xc As Integer, ByRef Yc As Integer, ByRef _Width As Integer, ByRef _Height As Integer, ByRef minRange As Double, ByRef maxRange As Double, ByRef drawingStep As Integer, ByRef MeasureString As String, ByRef floatFontWidth As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByRef LowLimit As Double, ByRef ColorLowLimit As Color, ByRef ColorMaxLimit As Color)


        Dim myPen As Pen
        Dim myBrush As SolidBrush
        myPen = New Pen(Drawing.Color.Black)
        myBrush = New SolidBrush(Drawing.Color.Red)
        Dim font2 As Font = New Font(HillsRegular, floatFontWidth)
        Dim B As SolidBrush
        B = New SolidBrush(Drawing.Color.Black)

        myBrush.Color = Color.FromArgb(R1, G1, B1)
        Dim yvalue As String
        Dim NumOfCods, sXc As Integer
        Dim spaceY As Integer
        Dim SubX, SubY As Integer
        Dim Ycount As Integer
        Dim Xm, Y4 As Integer
        Dim NumOfTempborders As Integer
        Dim ygrid As Double
        Dim ArraySteps As Double
        Dim deltaR, deltaG, deltaB As Double
        Dim R_, G_, B_ As Integer
        Dim DeHeight As Integer
        ArraySteps = (maxRange - minRange) / drawingStep
        Try
            NumOfCods = drawingStep
            Xm = Xc
            SubX = _Width
            Y4 = Xm + _Width + 16
            deltaR = (R2 - R1) / NumOfCods
            deltaG = (G2 - G1) / NumOfCods
            deltaB = (B2 - B1) / NumOfCods
            spaceY = CInt(_Height / NumOfCods)
            NumOfTempborders = 1
            If spaceY < 26 Then
                NumOfTempborders = CInt(Math.Min(11, 96 / spaceY))
            End If
            Ycount = NumOfTempborders - 1
            For i3 = 0 To NumOfCods - 1

                R_ = CInt(R1 + deltaR * i3)
                G_ = CInt(G1 + deltaG * i3)
                B_ = CInt(B1 + deltaB * i3)
                ' The comparison uses the value rounded the same way as the label. For example,
                ' min 0, max 10, 10 steps and LowLimit 3 recolour the bands starting at 0, 1, 2
                ' and 3.
                Dim Vari_ As Double = Math.Round(minRange + (i3 * ArraySteps), 2)
                If Vari_ <= LowLimit Then
                    R_ = CInt(GeometryHelpers.Find_VALinBetweenX(Vari_, minRange, ColorLowLimit.R, LowLimit, ColorMaxLimit.R))
                    G_ = CInt(GeometryHelpers.Find_VALinBetweenX(Vari_, minRange, ColorLowLimit.G, LowLimit, ColorMaxLimit.G))
                    B_ = CInt(GeometryHelpers.Find_VALinBetweenX(Vari_, minRange, ColorLowLimit.B, LowLimit, ColorMaxLimit.B))
                End If
                myBrush.Color = Color.FromArgb(R_, G_, B_)
                sXc = Yc + spaceY * i3
                g.FillRectangle(myBrush, Xm, sXc, SubX, spaceY)
                g.DrawRectangle(myPen, Xm, sXc, SubX, spaceY)

                yvalue = Math.Round(minRange + (i3 * ArraySteps), 2)
                Ycount = Ycount + 1
                If Ycount = NumOfTempborders Then
                    g.DrawString(yvalue, font2, B, Y4, sXc - 16)
                    g.DrawLine(myPen, Xm + _Width, sXc, Xm + _Width + 16, sXc)
                    Ycount = 0
                End If

            Next i3
            yvalue = Math.Round(maxRange, 2)
            g.DrawString(yvalue, font2, B, Y4, Yc + _Height - 16)
            g.DrawString(MeasureString, font2, B, Xc - 16, Yc - 42)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Draws a fixed legend running from 5 in steps of 0.5, with each band coloured by
    ''' UnitConversions.interpolatedColor for its start value. The labels use FontMeasure.
    ''' </summary>
    Public Sub DrawShadeMeasureWithInterColorUpperLimit1(ByRef g As Drawing.Graphics, ByRef Xc As Integer, ByRef Yc As Integer, ByRef _Width As Integer, ByRef _Height As Integer, ByRef maxValue As Double, ByRef MeasureString As String, ByRef floatFontWidth As Single, ByRef FontMeasure As Drawing.Font)


        Dim myPen As Pen
        Dim myBrush As SolidBrush
        myPen = New Pen(Drawing.Color.Black)
        myBrush = New SolidBrush(Drawing.Color.Red)
        Dim B As SolidBrush
        B = New SolidBrush(Drawing.Color.Black)

        Dim yvalue As String
        Dim NumOfCods, sXc As Integer
        Dim spaceY As Integer
        Dim SubX, SubY As Integer
        Dim Ycount As Integer
        Dim Xm, Y4 As Integer
        Dim NumOfTempborders As Integer
        Dim ygrid As Double
        Dim minRange As Double = 5
        Dim deltaCommon As Double = 0.5
        Dim DeHeight As Integer
        ' The scale is capped at 32.5 whatever maxValue is.
        Dim lowValue = Math.Min(maxValue, 32.5)
        Dim LowValue2 As Double
        Dim NumOfSteps As Integer
        ' For example, maxValue 20 gives (20 - 5) / 0.5 = 30 bands, and maxValue 50 gives 55.
        ' maxValue 5 gives 0 bands, so the band-height division overflows in CInt and the Try ends
        ' the drawing before anything is drawn.
        NumOfSteps = CInt((lowValue - minRange) / 0.5)
        Try
            NumOfCods = NumOfSteps
            Xm = Xc
            SubX = _Width
            Y4 = Xm + _Width + 16
            spaceY = CInt(_Height / NumOfCods)
            NumOfTempborders = 1
            If spaceY < 26 Then
                NumOfTempborders = CInt(Math.Min(11, 96 / spaceY))
            End If
            Ycount = NumOfTempborders - 1
            For i3 = 0 To NumOfCods - 1

                LowValue2 = Math.Round(minRange + (i3 * deltaCommon), 2)

                myBrush.Color = UnitConversions.interpolatedColor(LowValue2)
                sXc = Yc + spaceY * i3
                g.FillRectangle(myBrush, Xm, sXc, SubX, spaceY)
                g.DrawRectangle(myPen, Xm, sXc, SubX, spaceY)

                yvalue = Math.Round(minRange + (i3 * deltaCommon), 2)
                Ycount = Ycount + 1
                If Ycount = NumOfTempborders Then
                    g.DrawString(yvalue, FontMeasure, B, Y4, sXc - 16)

                    g.DrawLine(myPen, Xm + _Width, sXc, Xm + _Width + 16, sXc)
                    Ycount = 0

                End If

            Next i3
            ' The bottom label shows the scale end when maxValue is within the cap. Otherwise it
            ' shows "<" followed by maxValue.
            If maxValue <= 32.5 Then
                yvalue = Math.Round(lowValue, 2)
            Else
                yvalue = "<" & Math.Round(maxValue, 2)
            End If

            g.DrawString(yvalue, FontMeasure, B, Y4, Yc + _Height - 16)
            g.DrawString(MeasureString, FontMeasure, B, Xc - 16, Yc - 42)

        Catch ex As Exception

        End Try


    End Sub
#End Region


    ''' <summary>
    ''' Writes one Water element carrying an Operator attribute and Elev, Vary, X and Y child
    ''' elements, in that order. The numeric fields become text through implicit conversion, which
    ''' follows the current culture. The writer must be at a position where an element is allowed.
    ''' </summary>
    Public Sub WaterToXML(ByRef xmloutput As XmlWriter, ByRef _Water As FlowSettings, ByRef xmlopt As String)
        xmloutput.WriteStartElement("Water")
        xmloutput.WriteAttributeString("Operator", xmlopt)
        xmloutput.WriteElementString("Elev", _Water.Height)
        xmloutput.WriteElementString("Vary", _Water.Vary)
        xmloutput.WriteElementString("X", _Water.X)
        xmloutput.WriteElementString("Y", _Water.Y)
        xmloutput.WriteEndElement()
    End Sub
End Module
